''' <summary>
''' Server e credenziali dell'ultimo invio FTP preparato (Libro Parlato Feltre li imposta prima di
''' caricare il file dei libri gratuiti scaricati). Membri condivisi, come li usano i chiamanti.
''' </summary>
Public NotInheritable Class FTPSettings

    Public Shared IP As String = ""
    Public Shared UserID As String = ""
    Public Shared Password As String = ""

    Private Sub New()
    End Sub

End Class
