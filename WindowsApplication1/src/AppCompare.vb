Class AppCompare : Implements IComparer

    Public Function Compare(ByVal xApp As Object, ByVal yApp As Object) As Integer Implements System.Collections.IComparer.Compare

        ' Nothing or an impossible date counts as equal to anything, so such entries get no
        ' fixed place in the sort.
        If xApp Is Nothing Then Return 0
        Dim x As APPUNTAMENTO = DirectCast(xApp, APPUNTAMENTO)
        ' Checked first so New Date is never built from a day like 31 February.
        If Not IsDate(x.anno & "/" & x.mese & "/" & x.giorno) Then Return 0
        Dim X_date As New Date(x.anno, x.mese, x.giorno, x.ora, x.minuti, 0)

        If yApp Is Nothing Then Return 0
        Dim y As APPUNTAMENTO = DirectCast(yApp, APPUNTAMENTO)
        If Not IsDate(y.anno & "/" & y.mese & "/" & y.giorno) Then Return 0
        Dim Y_date As New Date(y.anno, y.mese, y.giorno, y.ora, y.minuti, 0)

        Return Date.Compare(X_date, Y_date)

    End Function

End Class
