' Cultura (C1–C5, C7, C8) from the main menu, against the stand-in web server's book services
' (stubs/webserver/sites/cultura.py and data/): each test answers the screens as a user would.
Public Class CulturaTests
    ' The answers at start (the news window; Utente passes the almanac greeting) and at the end.
    Private Shared ReadOnly Avvio As String() = {"{ESC}", "@Cultura"}
    ''' <summary>
    ''' After each test's own answers, Escape leaves the screen it ended on, then the main menu's
    ''' exit and its "without shutting down" choice close the program.
    ''' </summary>
    Private Shared ReadOnly Fine As String() = {"{ESC}", "@Esci", "@Esci senza spegnere"}

    ''' <summary>
    ''' Builds one array, start answers then the test's answers then the end answers, and passes it
    ''' to Utente.Usa in that order, so each test lists only the screens of its own service.
    ''' </summary>
    Private Shared Sub Usa(u As Utente, ParamArray risposte As String())
        u.Usa(Avvio.Concat(risposte).Concat(Fine).ToArray())
    End Sub

    ''' <summary>
    ''' Types "cas" in Treccani's word search, opens "caso" and then "casa" from the list, and backs
    ''' out with Escape before the common end answers.
    ''' </summary>
    <Fact>
    Public Sub C1_TreccaniListsTheWordsThatStartWithTheTextAndShowsAnEntry()
        Dim u As New Utente(registrato:=True)
        Usa(u, "@Vocabolario Treccani", "{ENTER}", "@Ricerca Parola", "cas{ENTER}", "@caso", "{ESC}", "@casa", "{ESC}",
            "{ESC}", "{ESC}", "{ESC}")
        ' both headwords of the placeholder dictionary that start with "cas", and an entry with its
        ' abbreviations written out
        Assert.Contains("2 trovati casa", u.Parlato())
        Assert.Contains("caso sostantivo maschile", u.Parlato())
    End Sub

    <Fact>
    Public Sub C2_SoltenixFindsDownloadsAndShowsABookThenOffersItAgainFromTheHistory()
        Dim u As New Utente(registrato:=True)
        ' read down to the last line; taken up again from there, the history keeps the place (the end
        ' of the text, 81); then a plain-text book
        Usa(u, "@La Biblioteca di Don Soltenix", "{ENTER}", "pirandello{ENTER}", "@Cerca in tutte le categorie", "@Novelle per un anno",
            "VisualizzaTesto>{DOWN}", "{ESC}",
            "@La Biblioteca di Don Soltenix", "@Leggi: Novelle per un anno", "@Sì", "VisualizzaTesto>{ESC}",
            "@La Biblioteca di Don Soltenix", "@Effettua una nuova ricerca", "{ENTER}", "pirandello{ENTER}", "@Cerca in tutte le categorie", "@Il fu Mattia Pascal",
            "VisualizzaTesto>{ESC}")
        ' Two results for "pirandello" across all categories: the novellas and the novel opened
        ' later.
        Assert.Contains("Risultati trovati: 2", u.Parlato())
        Assert.Contains("La giara. Testo segnaposto della novella.", u.Parlato())
        Assert.Contains("Bentornato in Biblioteca", u.Parlato())
        Dim storia = File.ReadAllText(Path.Combine(u.Dati, "Impostazioni", "biblio.wlc"))
        ' The regex stays inside the JSON object of that title, because [^}]* cannot cross a
        ' closing brace, and captures the digits after "position". The value must be 81, the place
        ' where reading stopped.
        Assert.Equal("81", Text.RegularExpressions.Regex.Match(storia, """title"":""Novelle per un anno""[^}]*""position"":(\d+)").Groups(1).Value)
        Assert.Contains("""title"":""Il fu Mattia Pascal""", storia)
    End Sub

    ''' <summary>
    ''' An empty criterion is refused first; then "zzz" reaches the search and gets no title back.
    ''' </summary>
    <Fact>
    Public Sub C2_SoltenixAsksForACriterionAndReportsATitleTheLibraryHasNot()
        Dim u As New Utente(registrato:=True)
        ' no criterion at all, then a title nobody has: the library (reached with a valid token)
        ' answers "not found"
        Usa(u, "@La Biblioteca di Don Soltenix", "{ENTER}", "{ENTER}", "@Cerca in tutte le categorie", "{ENTER}",
            "zzz{ENTER}", "{ENTER}", "@Cerca in tutte le categorie", "Messaggio>{ENTER}")
        Assert.Contains("Deve essere impostato almeno un criterio di ricerca", u.Parlato())
        Assert.Contains("Nessun titolo trovato", u.Parlato())
    End Sub

    ''' <summary>
    ''' Logs in with a new account, searches the author "verga", downloads the second hit, and
    ''' declines the final yes/no question.
    ''' </summary>
    <Fact>
    Public Sub C3_FeltreLogsInFindsAnAuthorAndDownloadsAndUnpacksTheAudiobook()
        Dim u As New Utente(registrato:=True)
        Usa(u, "@Libro Parlato Feltre", "@Login", "{ENTER}", "@Sì", "anna@example.org{ENTER}", "Lettura2024{ENTER}",
            "@Ricerca per Autore", "verga{ENTER}", "@Verga Giovanni. I Malavoglia", "{ENTER}", "@Sì",
            "Messaggio>{ENTER}", "Messaggio>{ENTER}", "SiNo>@No", "{ESC}", "{ESC}", "{ESC}")
        Assert.Contains("2 trovati Verga Giovanni. I Malavoglia 1 MB", u.Parlato())
        ' The audiobook is unpacked into a folder named after the lowercased list entry, size
        ' included.
        Assert.True(File.Exists(Path.Combine(u.Dati, "Audiolibri", "verga giovanni. i malavoglia 1 mb", "01.mp3")))
        ' the account is kept, encrypted
        Dim account = File.ReadAllBytes(Path.Combine(u.Dati, "Impostazioni", "accFeltre.wlc"))
        ' The saved account file, read as UTF-8, must not contain the password as plain text.
        Assert.DoesNotContain("Lettura2024", Text.Encoding.UTF8.GetString(account))
    End Sub

    <Fact>
    Public Sub C3_FeltreRefusesAWrongPasswordAndDropsTheAccountWhenAsked()
        ' After the failed login, "Sì" answers the question that follows; the test then checks
        ' that no account file is kept.
        Dim u As New Utente(registrato:=True)
        Usa(u, "@Libro Parlato Feltre", "@Login", "{ENTER}", "@Sì", "anna@example.org{ENTER}", "sbagliata{ENTER}",
            "Messaggio>{ENTER}", "@Sì", "{ENTER}", "{ESC}")
        Assert.Contains("Login fallito per l'account anna@example.org", u.Parlato())
        Assert.False(File.Exists(Path.Combine(u.Dati, "Impostazioni", "accFeltre.wlc")))
    End Sub

    <Fact>
    Public Sub C3_AFreeAudiobookIsDownloadedAndItsNameUploadedByFtp()
        ' the FTP stand-in (Debian's pyftpdlib) with the account the program uploads with
        Dim cartella = Path.Combine(Path.GetTempPath(), "ftp-" & Path.GetRandomFileName())
        Directory.CreateDirectory(cartella)
        ' A free port is taken first, so the FTP server and the program's setting use the same
        ' number.
        Dim porta = Utente.PortaLibera()
        ' pyftpdlib is started on loopback with write permission (-w) and the temporary folder as
        ' its root, so uploaded files land where the test can read them.
        Dim ftp = Process.Start(New ProcessStartInfo("/usr/bin/python3", String.Format("-m pyftpdlib -i 127.0.0.1 -p {0} -w -u YOUR_FTP_USER -P YOUR_FTP_PASSWORD -d ""{1}""", porta, cartella)) With {.UseShellExecute = False, .RedirectStandardError = True})
        Try
            ' Waits until the port accepts connections, so the program cannot try to upload before
            ' the server is listening.
            Utente.AttendiPorta(porta)
            Dim impostazioni = Utente.Impostazioni
            ' The setting is changed before the Utente is created, so the program under test
            ' connects to this local server.
            impostazioni("ServerFtpLibroParlato") = "127.0.0.1:" & porta
            Dim u As New Utente(registrato:=True)
            Usa(u, "@Libro Parlato Feltre", "@Audiolibri gratuiti", "anna@example.org{ENTER}", "SelezionaStringaInLista>@De Amicis Edmondo. Cuore",
                "@Sì", "Messaggio>{ENTER}", "Messaggio>{ENTER}", "SelezionaStringaInLista>{ESC}", "{ESC}")
            Assert.True(File.Exists(Path.Combine(u.Dati, "Audiolibri", "de amicis edmondo cuore", "01.mp3")))
            ' The upload is a text file named after the account's e-mail, and it must list the
            ' name of the zip that was downloaded.
            Assert.Contains("de amicis edmondo cuore.zip", File.ReadAllText(Path.Combine(cartella, "anna@example.org.txt")))
        Finally
            ' Finally stops the server even when an assert fails, and WaitForExit makes sure the
            ' process has ended before the test returns.
            ftp.Kill()
            ftp.WaitForExit()
        End Try
    End Sub

    <Fact>
    Public Sub C4_UiciRefusesAWrongPasswordThenFindsDownloadsAndPlaysADaisyBook()
        Dim u As New Utente(registrato:=True)
        Usa(u, "@Libro Parlato UICI", "@Cerca per autore", "anna.rossi{ENTER}", "sbagliata{ENTER}", "Messaggio>{ENTER}",
            "{ENTER}", "Uici2024{ENTER}", "calvino{ENTER}", "@Calvino Italo - Le città invisibili", "@Sì", "Messaggio>{ENTER}",
            "DaisyPlayer>{DOWN}{DOWN}", "{TAB}", "{TAB}", "{TAB}", "{TAB}", "{TAB}", "{TAB}", "{TAB}", "{TAB}", "{ESC}", "{ESC}", "{ESC}")
        ' The wrong password is reported first; the second attempt with the right one goes on to
        ' the search.
        Assert.Contains("Nome utente o password errati.", u.Parlato())
        ' the player's summary of the book it read from ncc.html and the SMIL files
        Assert.Contains("Capitoli: 2", u.Parlato())
        ' its chapter list, come back to with Tab, follows the play into the second chapter, which
        ' starts 3 s into the same mp3
        Assert.Contains("Le città e il desiderio 2di2", u.Parlato())
        Assert.True(File.Exists(Path.Combine(u.Dati, "Audiolibri", "calvino italo - le città invisibili", "ncc.html")))
    End Sub

    <Fact>
    Public Sub C4_ADaisyBookIsReadFromItsNccAndSmilFiles()
        Dim libro = Path.Combine(Path.GetTempPath(), "daisy-" & Path.GetRandomFileName())
        Directory.CreateDirectory(libro)
        ' The two headings, h1 and h2, give the chapters their levels 1 and 2; each link points to
        ' a par in its own SMIL file.
        File.WriteAllText(Path.Combine(libro, "ncc.html"),
            "<?xml version=""1.0"" encoding=""utf-8""?><html xmlns=""http://www.w3.org/1999/xhtml""><head><title>Libro</title></head><body>" &
            "<h1 id=""c1""><a href=""a.smil#p1"">Primo</a></h1><h2 id=""c2""><a href=""b.smil#p2"">Secondo</a></h2></body></html>")
        ' Chapter one has two clips, 0–2.5 s and 2.5–4 s, so its length is 4.0.
        File.WriteAllText(Path.Combine(libro, "a.smil"), "<smil><body><seq><par id=""p1""><audio src=""l.mp3"" clip-begin=""npt=0.000s"" clip-end=""npt=2.500s""/>" &
            "<audio src=""l.mp3"" clip-begin=""npt=2.500s"" clip-end=""npt=4.000s""/></par></seq></body></smil>")
        ' Chapter two runs from 4.0 s to 10.5 s, so the whole book ends at 10.5 s.
        File.WriteAllText(Path.Combine(libro, "b.smil"), "<smil><body><seq><par id=""p2""><audio src=""l.mp3"" clip-begin=""npt=4.000s"" clip-end=""npt=10.5s""/></par></seq></body></smil>")
        Dim daisy As New WindowsApplication1.DaisyFile(libro & Path.DirectorySeparatorChar)
        Assert.Equal({"Primo", "Secondo"}, daisy.Chapters.Select(Function(c) c.Title))
        Assert.Equal({1, 2}, daisy.Chapters.Select(Function(c) c.Level))
        ' The third argument of Assert.Equal is the number of decimal places to compare.
        Assert.Equal(4.0, daisy.Chapters(0).ChapterLength(), 3)
        Assert.Equal(10.5, daisy.GetDaisyLength(), 3)
        Dim capitolo, parte As Integer
        ' Position 3.0 s falls in chapter 0 (0–4 s) and in its second clip (2.5–4 s), so the
        ' expected outputs are 0 and 1.
        Assert.True(daisy.GetDaisyPosition(3.0, capitolo, parte))
        Assert.Equal(0, capitolo)
        Assert.Equal(1, parte)
    End Sub

    <Fact>
    Public Sub C5_TelebookSearchesTheCatalogueAndTurnsTheDownloadedBookIntoRtf()
        Dim u As New Utente(registrato:=True)
        Usa(u, "@Libri in formato elettronico", "@Telebook", "{ENTER}", "@Sì", "anna.rossi{ENTER}", "Telebook2024{ENTER}",
            "@Materia", "narrativa{ENTER}", "{ESC}", "@Autore", "collodi{ENTER}", "{ESC}",
            "@Titolo", "promessi{ENTER}", "@Manzoni", "@Sì", "Messaggio>{ENTER}", "{ESC}", "{ESC}", "{ESC}")
        ' the listagz lines matched by subject, author and title
        Assert.Contains("3 trovati Manzoni, Alessandro. I promessi sposi", u.Parlato())
        Assert.Contains("1 trovato Collodi, Carlo. Le avventure di Pinocchio", u.Parlato())
        Dim rtf = Path.Combine(u.Dati, "Documenti", "manzoni, alessandro. i promessi sposi.rtf")
        Assert.Contains("{\b I promessi sposi}", File.ReadAllText(rtf))
        ' After the book is turned into RTF, no .bz2 file of the same name may remain beside it.
        Assert.False(File.Exists(Path.ChangeExtension(rtf, ".bz2")))
    End Sub

    <Fact>
    Public Sub C7_ObvezaDownloadsAndUnpacksItsFilesThenStopsAtTheAccessDatabase()
        Dim u As New Utente(registrato:=True)
        Usa(u, "@Obveza", "{ENTER}", "@Sì", "Messaggio>{ENTER}", "@Salute", "{ENTER}")
        ' The second argument of Assert.True names the file in the failure message, so a failure
        ' shows which one is missing.
        For Each f In {"Obveza.mdb", "Salu.dat", "Rice.dat", "Dizio1.dat", "Eco.dat"}
            Assert.True(File.Exists(Path.Combine(u.Dati, "Obveza", f)), f)
        Next
        ' Mono has no OleDb: the category's search ends at the database
        Assert.Contains("Errore accesso al database", u.Parlato())
    End Sub

    <Fact>
    Public Sub C7_AnArticleIsTakenFromItsTarWithItsAccents()
        ' a one-entry tar (512-byte header: name, octal size at 124) of text in code page 850
        Dim testo As Byte() = {80, 101, 114, 99, 104, 130, 32, 99, 111, 115, 141, 32, 112, 105, 151, 13, 10} ' "Perché così più"
        ' 2048 zero bytes: a 512-byte header, then the data at 512; the zeros after the data also
        ' end the archive.
        Dim tar(2047) As Byte
        Text.Encoding.ASCII.GetBytes("SALU0001.TXT").CopyTo(tar, 0)
        ' The size is written in octal and padded to 11 digits: 17 bytes gives "00000000021" at
        ' offset 124.
        Text.Encoding.ASCII.GetBytes(Convert.ToString(testo.Length, 8).PadLeft(11, "0"c)).CopyTo(tar, 124)
        testo.CopyTo(tar, 512)
        Dim archivio = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".tar")
        File.WriteAllBytes(archivio, tar)
        Dim articolo = WindowsApplication1.Tar.ExtractFileFromTarFileAsString(archivio, "SALU0001.TXT")
        ' StartsWith is used because the text ends with CR LF; the accents are only right after
        ' CorreggiAccenti has converted the text.
        Assert.StartsWith("Perché così più", WindowsApplication1.ObveZa.CorreggiAccenti(articolo))
    End Sub

    <Fact>
    Public Sub C8_TheBibleShowsAChapterWithItsVersesNumbered()
        Dim u As New Utente(registrato:=True)
        Usa(u, "@La Sacra Bibbia Cei", "@I libri della Bibbia", "@Antico Testamento", "@Libri Poetici", "@Salmi", "@Capitolo 23",
            "{ESC}", "{ESC}", "{ESC}", "{ESC}", "{ESC}", "{ESC}")
        ' Every verse is preceded by its number and a dot, and the first verse also carries the
        ' book and chapter.
        Assert.Contains("1.Salmi, capitolo 23: testo segnaposto del primo versetto. 2.Testo segnaposto del secondo versetto. 3.Fine", u.Parlato())
    End Sub
End Class
