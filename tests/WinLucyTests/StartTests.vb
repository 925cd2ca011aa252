Public Class StartTests
    <Fact>
    Public Sub S1_StartShowsAndSpeaksTheMainMenuThenEsciEndsIt()
        Dim u As New Utente(registrato:=True)
        u.Usa("{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Editor", u.Parlato())
        Assert.True(Directory.Exists(Path.Combine(u.Dati, "Rubrica")))
    End Sub
End Class
