Class AppCompare : Implements IComparer

    Public Function Compare(ByVal xApp As Object, ByVal yApp As Object) As Integer Implements System.Collections.IComparer.Compare

        ' Nothing or an impossible date counts as Date.MinValue, so such entries come first,
        ' in a fixed place of the sort.
        Dim X_date As Date = Date.MinValue
        If xApp IsNot Nothing Then
            Dim x As APPUNTAMENTO = DirectCast(xApp, APPUNTAMENTO)
            ' Checked first so New Date is never built from a day like 31 February.
            If IsDate(x.anno & "/" & x.mese & "/" & x.giorno) Then X_date = New Date(x.anno, x.mese, x.giorno, x.ora, x.minuti, 0)
        End If

        Dim Y_date As Date = Date.MinValue
        If yApp IsNot Nothing Then
            Dim y As APPUNTAMENTO = DirectCast(yApp, APPUNTAMENTO)
            If IsDate(y.anno & "/" & y.mese & "/" & y.giorno) Then Y_date = New Date(y.anno, y.mese, y.giorno, y.ora, y.minuti, 0)
        End If

        Return Date.Compare(X_date, Y_date)

    End Function

End Class
