Imports System.Globalization

' Newspapers and periodicals of the Internet menu (I8–I15). The FTP papers are read from the FTP
' stand-in (stubs/ftp, started here on a free port of 127.0.0.1, its editions dated from today);
' La Stampa, the periodicals and Marsilio Editori from the stand-in web server of tests/run.
Public Class ServerFtpGiornali
    Implements IDisposable

    ''' <summary>
    ''' The FTP server process, started in the constructor and owned by this fixture until Dispose
    ''' kills it.
    ''' </summary>
    Private ReadOnly server As Process

    ''' <summary>
    ''' Because NewspaperTests implements IClassFixture, xUnit builds this object once before the
    ''' first test of that class and disposes it after the last, so every test reads from the same
    ''' server and the same settings.
    ''' </summary>
    Public Sub New()
        ' The script is found by climbing three folders up from the test binaries' folder and then
        ' going into stubs/ftp. That only works while the output folder sits three levels below
        ' the project folder.
        Dim script = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "stubs", "ftp", "ftpserver.py"))
        ' Debian's python3, which has pyftpdlib
        Dim cartella = Path.Combine(Path.GetTempPath(), "ftp-" & Path.GetRandomFileName())
        ' Port 0 lets the operating system choose a free port. The root is a new random folder
        ' under the temp path, and the log sits beside it with the same name plus ".log". Standard
        ' output is redirected so that the next line can learn the chosen port.
        server = Process.Start(New ProcessStartInfo("/usr/bin/python3", String.Format("""{0}"" --port 0 --root ""{1}"" --log ""{1}.log""", script, cartella)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' This blocks until the server writes its first line. The port is that line's second word,
        ' split on single spaces, and it is kept as text because it is only joined into an
        ' address.
        Dim porta = server.StandardOutput.ReadLine().Split(" "c)(1)
        ' WinLucy.exe.config's FTP server addresses, pointed at the stand-in
        Dim impostazioni = Utente.Impostazioni
        impostazioni("ServerFtpGiornali") = "127.0.0.1:" & porta
        impostazioni("ServerFtpLAdige") = "127.0.0.1:" & porta
    End Sub

    ''' <summary>
    ''' Kill ends the process at once, and WaitForExit makes sure it has gone before the test run
    ''' continues.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        server.WaitForExit()
    End Sub
End Class

''' <summary>
''' The constructor takes no fixture argument. The fixture is still created first, and that matters
''' for its side effect on the FTP settings.
''' </summary>
Public Class NewspaperTests
    Implements IClassFixture(Of ServerFtpGiornali)

    ' A list answer given only to the list window, not to the paper's window while it works.
    Private Shared Function Lista(risposta As String) As String
        ' The text before ">" names the window the answer is meant for, the same form as the
        ' "VisualizzaTesto>", "Form1>" and "Messaggio>" keys used in these tests.
        Return "SelezionaStringaInLista>" & risposta
    End Function

    ' Anna, registered, who has switched off the almanac greeting at start (Impostazioni, Almanacco).
    Private Shared Function Lettrice() As Utente
        Dim u As New Utente(registrato:=True)
        ' File.WriteAllBytes creates no folders, so this relies on the Impostazioni folder already
        ' existing under u.Dati when the user is built. The file is written before WinLucy starts,
        ' so the first start already finds it.
        File.WriteAllBytes(Path.Combine(u.Dati, "Impostazioni", "almanac.wlc"), {0})
        Return u
    End Function

    ' The date as the FTP papers list it, n days before today.
    Private Shared Function Giorno(n As Integer) As String
        ' With the it-IT culture, "d MMMM yyyy" gives the day without a leading zero, the month
        ' name in lower-case Italian and a four-digit year. n = 0 is today and n = 1 is yesterday,
        ' which is how I10, I11 and I13 use it.
        Return Date.Today.AddDays(-n).ToString("d MMMM yyyy", New CultureInfo("it-IT"))
    End Function

    <Fact>
    Public Sub I8_LaStampaReadsAnArticleOfTodaysEdition()
        Dim u = Lettrice()
        ' The keys go down through edition, page group, section and article. Then four list Escs
        ' climb back up, and "Form1>{ESC}" leaves the submenu before the user exits.
        u.Usa("{ESC}", "@Internet", "@La Stampa", Lista("@Oggi"), Lista("@Torino"), Lista("@Primo piano"), Lista("@Il Piemonte"),
              "VisualizzaTesto>{ESC}", Lista("{ESC}"), Lista("{ESC}"), Lista("{ESC}"), Lista("{ESC}"), "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        ' the article without its byline, its quote moved to the end
        Assert.Contains("La Regione stanzia cento milioni per i treni dei pendolari.", parlato)
        ' The quote is expected straight after text ending in "settembre.", which shows that it
        ' was moved after the body.
        Assert.Contains("settembre. «Più treni, meno auto»", parlato)
        Assert.DoesNotContain("Mario Bianchi", parlato)
    End Sub

    <Fact>
    Public Sub I9_IlGazzettinoReadsAnArticleOfTodaysEditionWithItsAccents()
        Dim u = Lettrice()
        u.Usa("{ESC}", "@Internet", "@Il Gazzettino", Lista("@Oggi"), Lista("@Nazionale"), Lista("@Città"), Lista("@Treviso più verde"),
              "VisualizzaTesto>{ESC}", Lista("{ESC}"), Lista("{ESC}"), Lista("{ESC}"), Lista("{ESC}"), "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        ' the article's file (città1.xml) came out of the tar; PIEMME INTERA pages make no section
        Assert.Contains("Treviso più verde Piantati mille alberi in città, anche lungo le mura.", parlato)
        ' "1di2" is the spoken position in a list, here the first of two entries.
        Assert.Contains("Primo Piano 1di2", parlato)
        ' the edition read is removed when the paper closes
        Assert.False(Directory.Exists(Path.Combine(u.Dati, "Giornali", "IlGazzettino", Date.Today.ToString("yyyyMMdd"))))
    End Sub

    <Fact>
    Public Sub I9_AGazzettinoSectionChosenAgainListsItsArticlesOnce()
        Dim u = Lettrice()
        ' The same section is opened, left with Esc, and opened again.
        u.Usa("{ESC}", "@Internet", "@Il Gazzettino", Lista("@Oggi"), Lista("@Udine"), Lista("@Primo Piano"), Lista("{ESC}"), Lista("@Primo Piano"),
              Lista("{ESC}"), Lista("{ESC}"), Lista("{ESC}"), Lista("{ESC}"), "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        ' The second listing still has one entry. Had the articles been added to the list a second
        ' time, it would be spoken as "1di2", which the next line rules out.
        Assert.Contains("Udine, il castello illuminato 1di1", parlato)
        Assert.DoesNotContain("Udine, il castello illuminato 1di2", parlato)
    End Sub

    <Fact>
    Public Sub I10_IlMessaggeroReadsAnArticleOfYesterdaysEdition()
        Dim u = Lettrice()
        ' Yesterday's entry is picked by its spoken text, built from the same format the paper
        ' lists.
        u.Usa("{ESC}", "@Internet", "@Il Messaggero", Lista("@" & Giorno(1)), Lista("@Nazionale"), Lista("@Cultura"), Lista("@Riapre"),
              "VisualizzaTesto>{ESC}", Lista("{ESC}"), Lista("{ESC}"), Lista("{ESC}"), Lista("{ESC}"), "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Riapre il teatro Argentina Il restauro è finito: si comincia con Goldoni.", u.Parlato())
    End Sub

    <Fact>
    Public Sub I11_IlMattinoWithNoEditionTodayOffersTheEarlierDays()
        Dim u = Lettrice()
        ' Enter with no choice takes the first entry of the edition list, which the asserts show
        ' to be yesterday's.
        u.Usa("{ESC}", "@Internet", "@Il Mattino", Lista("{ENTER}"), Lista("@Nazionale"), Lista("@Primo Piano"), Lista("@Il Vesuvio"),
              "VisualizzaTesto>{ESC}", Lista("{ESC}"), Lista("{ESC}"), Lista("{ESC}"), Lista("{ESC}"), "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        ' yesterday's edition is the first of the list, and no "Oggi" entry is offered
        Assert.Contains(Giorno(1) & " 1di2", parlato)
        ' Today's entry would be spoken as "Oggi " followed by the date, as I13 shows at the
        ' L'Adige check. Its absence means that no edition of today is offered.
        Assert.DoesNotContain("Oggi " & Giorno(0), parlato)
        Assert.Contains("Napoli Il Vesuvio da oggi più vicino Nuova navetta dalla stazione al cratere", parlato)
    End Sub

    <Fact>
    Public Sub I12_IlCorriereAdriaticoReadsAnArticleOfTheAnconaEdition()
        Dim u = Lettrice()
        u.Usa("{ESC}", "@Internet", "@Il Corriere Adriatico", Lista("@Oggi"), Lista("@Ancona"), Lista("@Cronaca"), Lista("@Conero"),
              "VisualizzaTesto>{ESC}", Lista("{ESC}"), Lista("{ESC}"), Lista("{ESC}"), Lista("{ESC}"), "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Conero, sentieri riaperti Dopo le frane si torna a camminare", u.Parlato())
    End Sub

    <Fact>
    Public Sub I13_LAdigeReadsAnArticleOfItsZip()
        Dim u = Lettrice()
        ' the editions of today and yesterday are found; each of the eight days before has its error box
        Dim giorniSenza = Enumerable.Repeat("Messaggio>{ENTER}", 8)
        ' The parts are concatenated into one array: the opening keys, the answers to the error
        ' boxes, and then the list keys.
        u.Usa({"{ESC}", "@Internet", "@L'Adige"}.Concat(giorniSenza).Concat({Lista("@Oggi"), Lista("@Sport"), Lista("@Aquila"),
              "VisualizzaTesto>{ESC}", Lista("{ESC}"), Lista("{ESC}"), Lista("{ESC}"), "Form1>{ESC}", "@Esci", "@Esci senza spegnere"}).ToArray())
        Dim parlato = u.Parlato()
        Assert.Contains("Oggi " & Giorno(0) & " 1di2", parlato)
        ' The two spaces between the title and the text are part of the spoken string this assert
        ' requires.
        Assert.Contains("Aquila Basket, vittoria in rimonta  Ottanta a settantotto alla BLM Group Arena.", parlato)
    End Sub

    <Fact>
    Public Sub I14_PeriodicalsOpenTheirRtfAndDocxIssues()
        Dim u = Lettrice()
        ' "Form1>@..." picks the second periodical from the main window's menu without leaving the
        ' Internet menu.
        u.Usa("{ESC}", "@Internet", "@Fondazione Lucia Zalbera", Lista("@Notiziario della Fondazione"), Lista("@Notiziario della Fondazione Lucia Zalbera numero 1"),
              "VisualizzaTesto>{ESC}", Lista("{ESC}"), Lista("{ESC}"),
              "Form1>@Lega del Filo d'Oro", Lista("@Notiziario della Lega del Filo d'Oro numero 4"), "VisualizzaTesto>{ESC}", Lista("{ESC}"),
              "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        Assert.Contains("Notiziario numero 1 del 2024 Nuovi corsi di braille per adulti a Vicenza.", parlato)
        Assert.Contains("A Osimo il nuovo centro per persone sordocieche.", parlato)
    End Sub

    <Fact>
    Public Sub I15_MarsilioEditoriOpensAnRtfBook()
        Dim u = Lettrice()
        u.Usa("{ESC}", "@Internet", "@Marsilio Editori", Lista("@Venezia"), "VisualizzaTesto>{ESC}", Lista("{ESC}"),
              "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        Assert.Contains("Capitolo primo: il suono delle campane di San Marco.", parlato)
        ' The absence of the RTF control word shows that the issue was converted to text rather
        ' than spoken raw.
        Assert.DoesNotContain("\rtf", parlato)
    End Sub

    <Fact>
    Public Sub TarExtractionKeepsTheAccentsOfNamesAndTextsAndOnlyTheChosenEdition()
        ' A random folder keeps parallel or repeated runs apart. It is deleted at the end of the
        ' test.
        Dim cartella = Path.Combine(Path.GetTempPath(), "tar-" & Path.GetRandomFileName())
        Dim sorgente = Path.Combine(cartella, "sorgente")
        Dim articolo = "<Articolo><Testo>Perché è già così</Testo></Articolo>"
        ' The edition folder holds two page groups and a Website folder, so the extraction can be
        ' seen to take one group and leave the other.
        Directory.CreateDirectory(Path.Combine(sorgente, "20240101", "PG-VE", "1"))
        Directory.CreateDirectory(Path.Combine(sorgente, "20240101", "PG-UD", "1"))
        Directory.CreateDirectory(Path.Combine(sorgente, "20240101", "Website"))
        ' Both the file name and the text carry accented letters, so the test can check that they
        ' come through unchanged.
        File.WriteAllText(Path.Combine(sorgente, "20240101", "PG-VE", "1", "città.xml"), articolo)
        File.WriteAllText(Path.Combine(sorgente, "20240101", "PG-UD", "1", "udine.xml"), articolo)
        File.WriteAllText(Path.Combine(sorgente, "20240101", "Website", "pagine.xml"), "<Pagine/>")
        Dim tarFile = Path.Combine(cartella, "GAZ20240101.tar")
        ' With -C and "./20240101", the archive stores relative entries. The tar itself is written
        ' into cartella, beside sorgente and not inside it, so whatever the extraction writes into
        ' cartella cannot be confused with the source files.
        Using p = Process.Start(New ProcessStartInfo("tar", String.Format("-C ""{0}"" -cf ""{1}"" ./20240101", sorgente, tarFile)) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using

        ' Only entries under the PG-VE folder are asked for here. True is the success result.
        Assert.True(WindowsApplication1.Tar.ExtractAllFilesFromFolder(tarFile, "PG-VE"))
        Assert.True(WindowsApplication1.Tar.ExtractFileFromTarFile(tarFile, "pagine.xml"))

        ' The article turns up under cartella, the tar's own folder, keeping its full relative
        ' path and its exact accented content.
        Assert.Equal(articolo, File.ReadAllText(Path.Combine(cartella, "20240101", "PG-VE", "1", "città.xml")))
        ' The other page group was never written, which shows that only the requested folder came
        ' out.
        Assert.False(Directory.Exists(Path.Combine(cartella, "20240101", "PG-UD")))
        ' The single file extracted by name keeps its folder path too.
        Assert.True(File.Exists(Path.Combine(cartella, "20240101", "Website", "pagine.xml")))
        Directory.Delete(cartella, True)
    End Sub
End Class
