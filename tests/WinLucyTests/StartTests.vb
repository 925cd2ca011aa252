''' <summary>
''' Drives WinLucy's start, registration, menus, manual and shutdown entries through Utente, each
''' test sending keys from the news window onward and then checking the speech log or files in the
''' user's data folder. A user built unregistered goes through registration first, and Esc there
''' ends WinLucy before datiUtente.xml is written. The shutdown test requires a marker in the first
''' shutdown command on PATH and a log path in the environment before any key is sent.
''' </summary>
Public Class StartTests
    ' In tests the news window comes first: the running version (the test runner's) differs from
    ' the site's; "{ESC}" closes it.

    <Fact>
    Public Sub S1_StartShowsAndSpeaksTheMainMenuThenEsciEndsIt()
        Dim u As New Utente(registrato:=True)
        u.Usa("{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Editor", u.Parlato())
        Assert.True(Directory.Exists(Path.Combine(u.Dati, "Rubrica")))
    End Sub

    <Fact>
    Public Sub S2_FirstRunRegistrationRefusesAnEmptyFieldAndSavesTheData()
        Dim u As New Utente(registrato:=False)
        ' An Enter with nothing typed comes before the first field's value, which must be refused
        ' and asked again; the other fields follow in order, with the disability type chosen by
        ' name.
        u.Usa("{ESC}", "{ENTER}", "{ENTER}", "Mario{ENTER}", "Rossi{ENTER}", "Via Roma 10{ENTER}", "00100{ENTER}", "Roma{ENTER}",
              "RM{ENTER}", "RSSMRA80A01H501U{ENTER}", "0612345678{ENTER}", "mario@example.org{ENTER}", "@Non vedente",
              "{ENTER}", "{ENTER}", "{ENTER}", "@Esci", "@Esci senza spegnere")
        Dim dati = File.ReadAllText(Path.Combine(u.Dati, "Impostazioni", "datiUtente.xml"))
        Assert.Contains("<Nome>Mario</Nome>", dati)
        Assert.Contains("<Sent>1</Sent>", dati)
        Assert.Contains("Richiesta avvenuta con successo", u.Parlato())
    End Sub

    <Fact>
    Public Sub S2_CancellingTheRegistrationClosesWinLucy()
        Dim u As New Utente(registrato:=False)
        ' The first Esc closes the news window and the second cancels registration, after which no
        ' registration file may exist.
        u.Usa("{ESC}", "{ESC}")
        Assert.False(File.Exists(Path.Combine(u.Dati, "Impostazioni", "datiUtente.xml")))
    End Sub

    <Fact>
    Public Sub S3_EnterOpensASubmenuAndEscGoesBack()
        Dim u As New Utente(registrato:=True)
        u.Usa("{ESC}", "@Strumenti", "{ESC}", "@Esci", "@Esci senza spegnere")
        ' the submenu's first entry, then the main menu again on its entry
        Assert.Matches("Aggiorna WinLucy\s+Strumenti 10di13", u.Parlato())
    End Sub

    <Fact>
    Public Sub S4_NewsOfAnotherVersionAreShownAtStart()
        Dim u As New Utente(registrato:=True)
        u.Usa("{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Novità di WinLucy", u.Parlato())
    End Sub

    <Fact>
    Public Sub Z14_AManualEntryShowsItsText()
        Dim u As New Utente(registrato:=True)
        u.Usa("{ESC}", "@Manuale", "@Licenza", "{ESC}", "{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Licenza", u.Parlato())
    End Sub

    <Fact>
    Public Sub Z15_SpegniAndRiavviaReachOnlyTheShutdownCommand()
        ' never the real command: the first shutdown on PATH must be the stand-in of stubs/bin
        Dim comando = Environment.GetEnvironmentVariable("PATH").Split(":"c).Select(Function(d) Path.Combine(d, "shutdown")).First(AddressOf File.Exists)
        Assert.Contains("Stand-in", File.ReadAllText(comando))
        Dim u As New Utente(registrato:=True)
        Dim registro = Path.Combine(u.Dati, "shutdown.log")
        ' Set before Usa, so the command WinLucy runs finds the log path in its environment.
        Environment.SetEnvironmentVariable("WINLUCY_SHUTDOWN_LOG", registro)
        u.Usa("{ESC}", "@Esci", "@Spegni il computer", "@Riavvia il computer", "@Esci senza spegnere")
        ' One line per entry chosen, in order, each with zero delay; leaving without shutting down
        ' adds none.
        Assert.Equal({"-s -t 00", "-r -t 00"}, File.ReadAllLines(registro))
    End Sub
End Class
