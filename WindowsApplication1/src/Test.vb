''' <summary>
''' Loads a Daisy book from the relative folder vic\ at startup.
''' </summary>
Public Class Test
    Public Shared Sub Main()
        Dim dte As DaisyFile = New DaisyFile("vic\")
    End Sub

End Class
