''' <summary>
''' Orders boxed Integer values for non-generic sorts by returning -1, 0 or 1; each argument must be
''' an Integer, since DirectCast throws on any other type.
''' </summary>
Friend Class IntegerCompare
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim retval As Integer
        Dim Integer1 As Integer
        Dim Integer2 As Integer

        Integer1 = DirectCast(x, Integer)
        Integer2 = DirectCast(y, Integer)

        If Integer1 = Integer2 Then
            retval = 0
        Else
            If Integer1 > Integer2 Then
                retval = 1
            Else
                retval = -1
            End If
        End If

        Return retval

    End Function
End Class
