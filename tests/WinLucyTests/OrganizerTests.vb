' The Organizer's jobs (O1 Rubrica, O2 Agenda) and the file manager (F1 Gestione file) of jobs.md,
' each started from the main menu as a user does, then the rules they rest on: required fields,
' contact sort and search, appointment date filtering, the Appuntamenti.dat records, rename and
' delete checks, and FileUnzip's rules for where the entries go.
Imports System.IO.Compression
Imports System.Xml.Linq
Imports WL = WindowsApplication1

''' <summary>
''' Each job test drives a fresh WinLucy start through its menus with key lists, then checks the
''' speech, the window record and the files the job left under u.Dati.
''' </summary>
Public Class OrganizerTests

#Region "O1, O2, F1: the jobs, as a user does them"

    <Fact>
    Public Sub O1_NuovoNominativoDopoUnCognomeVuoto_SalvatoInOrdineEPresenteAlRiavvio()
        Dim u = NuovoUtente()
        ' The first Enter leaves the surname empty and the second closes the message. After that
        ' the fields are filled in the order the prompts ask for them.
        u.Usa("{ESC}", "@Organizer", "@Rubrica", "@Nuovo nominativo", "{ENTER}", "{ENTER}",
              "Bianchi{ENTER}", "Luca{ENTER}", "Via Po 3{ENTER}", "10100{ENTER}", "Torino{ENTER}", "TO{ENTER}",
              "011223344{ENTER}", "3331234567{ENTER}", "luca@example.org{ENTER}", "{ENTER}", "Collega{ENTER}", "{ENTER}",
              "@Indietro", "{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Il cognome non può essere vuoto", u.Parlato())
        Dim contatti = Nominativi(u)
        ' The new contact sorts before the entry a new user already has, since "Bianchi" comes
        ' before "S.r.l. Unipersonale".
        Assert.Equal({"Bianchi", "S.r.l. Unipersonale"}, contatti.Select(Function(n) n.Element("Cognome").Value))
        ' The element order in the file is Nome first, then Cognome, then the remaining fields as
        ' in ScriviRubrica. The empty value is the secondary email left blank.
        Assert.Equal({"Luca", "Bianchi", "Via Po 3", "10100", "Torino", "TO", "011223344", "3331234567", "luca@example.org", "", "Collega"},
                     contatti(0).Elements().Select(Function(c) c.Value))

        ' WinLucy starts again on the same contacts file
        Dim rubrica = File.ReadAllBytes(Path.Combine(u.Dati, "Rubrica", "Rubrica.xml"))
        ' A second user gets only the bytes of the first user's file, so the contact it finds can
        ' only have come from Rubrica.xml.
        Dim u2 As New Utente(registrato:=True)
        File.WriteAllBytes(Path.Combine(Cartella(u2, "Rubrica"), "Rubrica.xml"), rubrica)
        ' Contacts are listed surname first, then name.
        u2.Usa("{ESC}", "@Organizer", "@Rubrica", "@Consulta rubrica", "@Bianchi Luca", "{ESC}", "{ESC}", "@Indietro", "{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Cognome: Bianchi", u2.Parlato())
    End Sub

    <Fact>
    Public Sub O2_NuovoAppuntamentoDopoUnaDescrizioneVuota_SalvatoNelFileEdElencatoDaOggi()
        Dim u As New Utente(registrato:=True)
        ' Next year keeps the appointment in the future whatever day the test runs, so "Tutti gli
        ' appuntamenti da oggi" must list it.
        Dim anno = Today.Year + 1
        ' Year and month are chosen by name. Enter takes the first day, which the file shows as 1.
        ' Then hour 10 and minute 30 are chosen, and an empty description followed by Enter gives
        ' the message before the text is typed.
        u.Usa("{ESC}", "@Organizer", "@Agenda", "@Nuovo appuntamento", "@" & anno, "@gennaio", "{ENTER}", "@10", "@30",
              "{ENTER}", "{ENTER}", "Dentista{ENTER}", "{ENTER}",
              "@Tutti gli appuntamenti da oggi", "{ESC}", "@Indietro", "{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Il testo non può essere vuoto", u.Parlato())
        Assert.Contains("1 gennaio " & anno & " ore 10:30 Dentista", u.Parlato())
        ' The agenda's data file is read back directly, to check the exact binary record the job
        ' wrote.
        Using r As New BinaryReader(File.OpenRead(Path.Combine(u.Dati, "Documenti", "Appuntamenti.dat")))
            ' The file holds six little-endian Int32 values in a row: the count (1), then day 1,
            ' month 1, the year, hour 10 and minute 30.
            Assert.Equal({1, 1, 1, anno, 10, 30}, Enumerable.Range(0, 6).Select(Function(i) r.ReadInt32()))
            ' ReadString reads the length-prefixed form that BinaryWriter.Write(String) produces.
            Assert.Equal("Dentista", r.ReadString())
            ' Ending exactly at the stream's length proves that nothing else was written after the
            ' single record.
            Assert.Equal(r.BaseStream.Length, r.BaseStream.Position)
        End Using
    End Sub

    <Fact>
    Public Sub F1_ApreUnTestoEUnSuono_CopiaIlTestoNellaMusicaEDiceDoveSiTrova()
        Dim u As New Utente(registrato:=True)
        ' Both folders are created first, so the file manager can list them and the copied file
        ' has somewhere to go.
        Dim documenti = Cartella(u, "Documenti"), musica = Cartella(u, "Musica")
        File.WriteAllText(Path.Combine(documenti, "spesa.txt"), "Pane e latte")
        ScriviWav(Path.Combine(musica, "campanello.wav"))
        ' The file is opened in the editor, copied and pasted back into its own folder, which is
        ' refused. It is then cut and copied again, the user moves to Musica, plays the WAV, opens
        ' another file's properties, and pastes there.
        u.Usa({"{ESC}", "@Gestione file", "@Vai ai documenti di WinLucy", "@spesa.txt", "{ALT}", "@Esci dall'editor",
               "{ALT}", "@Copia", "{ENTER}", "{ALT}", "@Incolla", "{ENTER}", "{ALT}", "@Dove mi trovo", "{ENTER}",
               "{DOWN}", "{UP}", "{ALT}", "@Taglia", "{ENTER}", "{DOWN}", "{UP}", "{ALT}", "@Copia", "{ENTER}", "{ESC}", "@Musica", "@campanello.wav", "{ESC}",
               "{ALT}", "@Proprietà", "{ENTER}", "{ALT}", "@Incolla", "{ENTER}", "{ALT}", "@Dove mi trovo", "{ENTER}"}.
              Concat(FinoAlMenu(musica)).Concat({"@Esci", "@Esci senza spegnere"}).ToArray())
        ' u.Finestre records "window: key" pairs, so this shows that the editor window received
        ' Alt.
        Assert.Contains("Editor: {ALT}", u.Finestre)
        Assert.Contains("Pane e latte", u.Parlato())
        Assert.Contains("MediaPlayer: {ESC}", u.Finestre)
        ' The copy in Musica carries the same text.
        Assert.Equal("Pane e latte", File.ReadAllText(Path.Combine(musica, "spesa.txt")))
        ' pasted into the folder it came from, the file is kept as it was; a copy after a cut keeps
        ' the original, and the properties of another file leave the copied one to paste
        Assert.Contains("Cambia la cartella di destinazione", u.Parlato())
        ' The original is still in Documenti, because the copy made after the cut took its place
        ' as the item to paste.
        Assert.Equal("Pane e latte", File.ReadAllText(Path.Combine(documenti, "spesa.txt")))
        Assert.Contains("Sei nella cartella " & documenti, u.Parlato())
        Assert.Contains("Sei nella cartella " & musica, u.Parlato())
    End Sub

#End Region

#Region "Rules: Rubrica"

    <Fact>
    Public Sub Rubrica_ElencaPerCognomeENome_ERicercaPerCittaTrovaSoloChiCiAbita()
        Dim u As New Utente(registrato:=True)
        ' There are three contacts: two share a surname but live in different cities, and two live
        ' in Torino.
        ScriviRubrica(u, {"Rossi", "Paolo", "Torino"}, {"Bianchi", "Luca", "Torino"}, {"Bianchi", "Anna", "Milano"})
        u.Usa("{ESC}", "@Organizer", "@Rubrica", "@Consulta rubrica", "{ESC}",
              "@Ricerca nominativo", "@Città", "torino{ENTER}", "{ESC}", "@Indietro", "{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        ' The order is by surname and then name, so the one in Milano comes first of three.
        Assert.Contains("Bianchi Anna 1di3", parlato)
        ' Only the speech after the search starts is kept. If "Ricerca per" were never spoken,
        ' IndexOf would return -1 and Substring would throw.
        Dim ricerca = parlato.Substring(parlato.IndexOf("Ricerca per"))
        ' Lower-case "torino" finds both contacts stored as "Torino", so the match ignores case.
        ' The search result has two entries.
        Assert.Contains("Bianchi Luca 1di2", ricerca)
        Assert.DoesNotContain("Bianchi Anna", ricerca)
    End Sub

    <Fact>
    Public Sub Rubrica_LaModificaAccettaICampiFacoltativiVuoti()
        Dim u As New Utente(registrato:=True)
        ScriviRubrica(u, {"Bianchi", "Luca", "Torino"})
        ' An Enter on a field keeps its current value. Four of them pass the fields before Città,
        ' and the Enters after "Asti" leave the rest as they were, which is empty here.
        u.Usa("{ESC}", "@Organizer", "@Rubrica", "@Modifica nominativo", "@Bianchi Luca", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}",
              "Asti{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}",
              "@Indietro", "{ESC}", "@Esci", "@Esci senza spegnere")
        ' Single fails if the edit added a contact instead of replacing the one chosen.
        Dim luca = Nominativi(u).Single()
        Assert.Equal("Asti", luca.Element("Città").Value)
        Assert.Equal("", luca.Element("Cellulare").Value)
    End Sub

    <Fact>
    Public Sub Rubrica_EliminaChiedeConferma_ELAutoreNonSiElimina()
        Dim u = NuovoUtente()
        u.Usa("{ESC}", "@Organizer", "@Rubrica", "@Nuovo nominativo", "Verdi{ENTER}", "Maria{ENTER}",
              "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}",
              "@Elimina nominativo", "@S.r.l.", "{ENTER}",
              "@Elimina nominativo", "@Verdi Maria", "@No", "{ENTER}",
              "@Elimina nominativo", "@Verdi Maria", "@Sì", "{ENTER}", "@Indietro", "{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Questo nominativo non può essere eliminato", u.Parlato())
        ' Only the preset contact is left, so the later Sì removed the new one and the earlier No
        ' had not.
        Assert.Equal({"S.r.l. Unipersonale"}, Nominativi(u).Select(Function(n) n.Element("Cognome").Value))
    End Sub

#End Region

#Region "Rules: Agenda"

    <Fact>
    Public Sub Agenda_AllAvvioElencaQuelliDiOggi_ETuttiDaOggiSaltaIPassati()
        Dim u As New Utente(registrato:=True)
        Dim oggi = Today, domani = Today.AddDays(1), ieri = Today.AddDays(-1)
        ' The four appointments are tomorrow at 8:00, yesterday at 9:00, today at 23:59 and today
        ' at 0:00.
        ScriviAppuntamenti(u, (domani.AddHours(8), "Colazione"), (ieri.AddHours(9), "Riunione"),
                           (oggi.AddHours(23).AddMinutes(59), "Telefonata"), (oggi, "Brindisi"))
        u.Usa("{ESC}", "{ESC}", "@Organizer", "@Agenda", "@Tutti gli appuntamenti da oggi", "{ESC}",
              "@Indietro", "{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        ' Today's list at the start of the Agenda includes the appointment at midnight. Hours and
        ' minutes are spoken without zero padding.
        Assert.Contains("Appuntamenti di oggi 0:0 Brindisi", parlato)
        ' Only the speech from the menu choice onward is checked.
        Dim daOggi = parlato.Substring(parlato.IndexOf("Tutti gli appuntamenti da oggi"))
        ' The 23:59 appointment is the first of two, the other being tomorrow's. So "da oggi" left
        ' out today's midnight entry, and the filter compares the time as well as the day.
        Assert.Contains(oggi.Day & " " & oggi.ToString("MMMM", New Globalization.CultureInfo("it-IT")) & " " & oggi.Year & " ore 23:59 Telefonata 1di2", daOggi)
        Assert.DoesNotContain("Riunione", daOggi)
        Assert.DoesNotContain("Brindisi", daOggi)
    End Sub

    <Fact>
    Public Sub Agenda_ConsultaUnAnnoSuccessivoDaGennaio()
        Dim u As New Utente(registrato:=True)
        Dim anno = Today.Year + 1
        ' The appointment is at 9:00, which is spoken "9:0", as the assert expects.
        ScriviAppuntamenti(u, (New Date(anno, 1, 1, 9, 0, 0), "Visita"))
        ' The year and month are picked by name, and Enter takes the first day listed.
        u.Usa("{ESC}", "@Organizer", "@Agenda", "@Consulta appuntamenti", "@" & anno, "@gennaio", "{ENTER}", "{ESC}",
              "{ESC}", "{ESC}", "{ESC}", "@Indietro", "{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Appuntamenti 9:0 Visita", u.Parlato())
    End Sub

    <Fact>
    Public Sub Agenda_ModificaSpostaLAppuntamento_EliminaToglieSoloQuelloScelto()
        Dim u As New Utente(registrato:=True)
        Dim anno = Today.Year + 1
        ' Two appointments share 18:00 on the same day, so the deletion has to pick one of them by
        ' its text.
        ScriviAppuntamenti(u, (New Date(anno, 2, 2, 9, 0, 0), "Dentista"), (New Date(anno, 2, 3, 18, 0, 0), "Cena"), (New Date(anno, 2, 3, 18, 0, 0), "Cinema"))
        ' an edit whose description is left empty, then cancelled, keeps the appointment; of two at
        ' the same minute, the one chosen is deleted
        u.Usa("{ESC}", "@Organizer", "@Agenda", "@Modifica appuntamento", "@3 febbraio", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}",
              "{BS}{ENTER}", "{ENTER}", "{ESC}", "{ENTER}",
              "@Modifica appuntamento", "@2 febbraio", "{ENTER}", "{ENTER}", "{ENTER}", "@11", "{ENTER}",
              "Dentista dal dottor Neri{ENTER}", "{ENTER}",
              "@Elimina appuntamento", "@3 febbraio " & anno & " ore 18:0 Cena", "{ENTER}", "@Indietro", "{ESC}", "@Esci", "@Esci senza spegnere")
        ' After the edit and the deletion, the file is read back to check which records remain and
        ' in what order.
        Using r As New BinaryReader(File.OpenRead(Path.Combine(u.Dati, "Documenti", "Appuntamenti.dat")))
            ' Two records are left out of three.
            Assert.Equal(2, r.ReadInt32())
            ' Each record is rebuilt as "day month year hour minute text". The edited appointment
            ' now comes after the untouched one, although it was first in the file, so saving an
            ' edit puts the record at the end.
            Assert.Equal({"3 2 " & anno & " 18 0 Cinema", "2 2 " & anno & " 11 0 Dentista dal dottor Neri"},
                         Enumerable.Range(0, 2).Select(Function(k) String.Join(" ", Enumerable.Range(0, 5).Select(Function(i) r.ReadInt32())) & " " & r.ReadString()).ToArray())
        End Using
    End Sub

#End Region

#Region "Rules: Gestione file, FileUnzip"

    <Fact>
    Public Sub GestioneFile_RinominaSuUnNomeCheCeGiaVieneRifiutato()
        Dim u As New Utente(registrato:=True)
        Dim documenti = Cartella(u, "Documenti")
        ' The folder is listed first. The rename first tries "torta.txt", which is refused because
        ' that file exists, and then "Dolci", which succeeds. The asserts show it was the folder
        ' that was renamed.
        Directory.CreateDirectory(Path.Combine(documenti, "Ricette"))
        File.WriteAllText(Path.Combine(documenti, "torta.txt"), "Farina e uova")
        u.Usa({"{ESC}", "@Gestione file", "@Vai ai documenti di WinLucy", "{ALT}", "@Rinomina", "torta.txt{ENTER}", "{ENTER}",
               "Dolci{ENTER}", "{ENTER}"}.Concat(FinoAlMenu(documenti)).Concat({"@Esci", "@Esci senza spegnere"}).ToArray())
        Assert.Contains("File torta.txt già esistente", u.Parlato())
        Assert.True(Directory.Exists(Path.Combine(documenti, "Dolci")))
        Assert.False(Directory.Exists(Path.Combine(documenti, "Ricette")))
        Assert.Equal("Farina e uova", File.ReadAllText(Path.Combine(documenti, "torta.txt")))
    End Sub

    <Fact>
    Public Sub GestioneFile_TagliaSpostaIlFile_EliminaChiedeConfermaEConNoLoTiene_NuovaCartella()
        Dim u As New Utente(registrato:=True)
        Dim documenti = Cartella(u, "Documenti"), musica = Cartella(u, "Musica")
        File.WriteAllText(Path.Combine(documenti, "lettera.txt"), "Cara Anna")
        ' The file is cut, pasted into Musica, and then deleted there after a No and then a Sì.
        ' Finally a new folder is made in Musica.
        u.Usa({"{ESC}", "@Gestione file", "@Vai ai documenti di WinLucy", "{ALT}", "@Taglia", "{ENTER}", "{ESC}", "@Musica",
               "{ALT}", "@Incolla", "{ENTER}", "{ALT}", "@Elimina", "@No", "{ALT}", "@Elimina", "@Sì", "{ENTER}",
               "{ALT}", "@Nuova cartella", "Archivio{ENTER}", "{ENTER}"}.
              Concat(FinoAlMenu(musica)).Concat({"@Esci", "@Esci senza spegnere"}).ToArray())
        Assert.Contains("1 elemento incollato", u.Parlato())
        Assert.False(File.Exists(Path.Combine(documenti, "lettera.txt")))
        ' The file is gone from both folders: the cut moved it and the Sì deleted it.
        Assert.False(File.Exists(Path.Combine(musica, "lettera.txt")))
        Assert.True(Directory.Exists(Path.Combine(musica, "Archivio")))
    End Sub

    <Fact>
    Public Sub FileUnzip_EstraeAccantoAlloZip_TenendoIFileCheCiSonoGiaESaltandoLeVociFuoriCartella()
        Dim u As New Utente(registrato:=True)
        Dim audiolibri = Cartella(u, "Audiolibri")
        Dim zip = Path.Combine(audiolibri, "Verga.zip")
        Using z = ZipFile.Open(zip, ZipArchiveMode.Create)
            ' "../fuori.txt" points above the folder the zip is extracted into.
            For Each voce In {"Verga/01.mp3", "Verga/02.mp3", "../fuori.txt"}
                Using w As New StreamWriter(z.CreateEntry(voce).Open())
                    w.Write("contenuto di " & voce)
                End Using
            Next
        End Using
        ' An existing 02.mp3 lets the test check that extraction does not overwrite a file already
        ' there.
        Directory.CreateDirectory(Path.Combine(audiolibri, "Verga"))
        File.WriteAllText(Path.Combine(audiolibri, "Verga", "02.mp3"), "già scaricato")
        ' Starting errore at -1 means the later assert of 0 shows that the dialog really set it.
        Dim errore = -1, cartellaLibro = ""
        u.UsaSchermo(Sub()
                         ' the strings and the font size that the start gives a new user
                         WL.Common.LoadLanguageStrings("IT", 1040)
                         WL.Common.giCharSize = 42
                         ' The dialog extracts the zip whose full local path is given here.
                         Dim f As New WL.FileUnzip With {.sNomeFileZIPCompletodiPathLocale = zip}
                         f.ShowDialog()
                         errore = f.errore
                         cartellaLibro = f.sNomePathLocaleFinaleLibro
                     End Sub, "Messaggio>{ENTER}")
        Assert.Equal(0, errore)
        ' The book's folder is the zip's folder plus the top folder of the entries.
        Assert.Equal(Path.Combine(audiolibri, "Verga"), cartellaLibro)
        Assert.Equal("contenuto di Verga/01.mp3", File.ReadAllText(Path.Combine(audiolibri, "Verga", "01.mp3")))
        Assert.Equal("già scaricato", File.ReadAllText(Path.Combine(audiolibri, "Verga", "02.mp3")))
        ' Taken from the Audiolibri folder, "../" would land in u.Dati, so this checks the exact
        ' place the outside entry would have gone.
        Assert.False(File.Exists(Path.Combine(u.Dati, "fuori.txt")))
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>
    ''' A user without contacts. Each start of WinLucy is a process of its own, while the tests start
    ''' it many times in one: the contacts another start left in memory are dropped, as a new
    ''' process would have none when it writes the first Rubrica.xml.
    ''' </summary>
    Private Shared Function NuovoUtente() As Utente
        WL.Rubrica.gContacts = Nothing
        ' The count is reset together with the array, so the two agree when WinLucy next starts.
        WL.Rubrica.nContacts = 0
        Return New Utente(registrato:=True)
    End Function

    Private Shared Function Cartella(u As Utente, nome As String) As String
        ' Directory.CreateDirectory does nothing if the folder exists, so the helper serves both
        ' before and after WinLucy has made the folder.
        Dim s = Path.Combine(u.Dati, nome)
        Directory.CreateDirectory(s)
        Return s
    End Function

    ''' <summary>
    ''' Esc goes up one folder at a time to "/", then to the drive list, and closes the file manager
    ''' there: the keys that bring the user from folder back to the main menu.
    ''' </summary>
    Private Shared Function FinoAlMenu(cartella As String) As String()
        ' Only '/' is split on, so the paths are Unix-style. For example, "/tmp/a/Musica" has
        ' three parts, giving five Escs: three up to "/", one to the drive list and one to close.
        Return Enumerable.Repeat("{ESC}", cartella.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries).Length + 2).ToArray()
    End Function

    Private Shared Function Nominativi(u As Utente) As List(Of XElement)
        ' The contacts come back in the order they appear in the file, which is the order the O1
        ' test checks.
        Return XDocument.Load(Path.Combine(u.Dati, "Rubrica", "Rubrica.xml")).Root.Elements("Nominativi").ToList()
    End Function

    ''' <summary>Rubrica.xml with the given (cognome, nome, città) contacts, other fields empty.</summary>
    Private Shared Sub ScriviRubrica(u As Utente, ParamArray contatti As String()())
        ' This field order is the element order the O1 test reads. "_x0020_" stands for a space in
        ' an element name, as XmlConvert encodes it.
        Dim campi = {"Nome", "Cognome", "Indirizzo", "Cap", "Città", "Provincia", "Telefono", "Cellulare", "Email_x0020_principale", "Email_x0020_secondaria", "Note"}
        ' Each contact array holds the surname at 0, the name at 1 and the city at 2. Every other
        ' field gets an empty string.
        Dim rubrica As New XElement("Rubrica", contatti.Select(Function(c) New XElement("Nominativi", campi.Select(Function(n) New XElement(n,
            If(n = "Cognome", c(0), If(n = "Nome", c(1), If(n = "Città", c(2), ""))))))))
        rubrica.Save(Path.Combine(Cartella(u, "Rubrica"), "Rubrica.xml"))
    End Sub

    ''' <summary>Appuntamenti.dat as Agenda writes it: the count, then day, month, year, hour, minute and text.</summary>
    Private Shared Sub ScriviAppuntamenti(u As Utente, ParamArray appuntamenti As (Quando As Date, Cosa As String)())
        ' File.Create replaces any earlier file.
        Using w As New BinaryWriter(File.Create(Path.Combine(Cartella(u, "Documenti"), "Appuntamenti.dat")))
            ' The count comes first, as an Int32.
            w.Write(appuntamenti.Length)
            For Each a In appuntamenti
                ' The order is day, month, year, hour, minute, the same order the reads in the O2
                ' and edit tests expect.
                For Each n In {a.Quando.Day, a.Quando.Month, a.Quando.Year, a.Quando.Hour, a.Quando.Minute}
                    w.Write(n)
                Next
                ' The text is written as a length-prefixed UTF-8 string, which
                ' BinaryReader.ReadString reads back.
                w.Write(a.Cosa)
            Next
        End Using
    End Sub

    ''' <summary>A quarter of a second of silence, 8 kHz mono PCM.</summary>
    Private Shared Sub ScriviWav(file As String)
        ' 2000 data bytes at 8000 one-byte samples per second make a quarter of a second.
        Dim dati = 2000
        Using w As New BinaryWriter(IO.File.Create(file))
            ' The RIFF size counts everything after that field: 36 header bytes plus the data.
            w.Write("RIFF".ToCharArray()) : w.Write(36 + dati) : w.Write("WAVEfmt ".ToCharArray()) : w.Write(16)
            ' These are the PCM fields: format 1, one channel, 8000 Hz, 8000 bytes per second, one
            ' byte per sample frame and 8 bits per sample.
            w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(8000) : w.Write(8000) : w.Write(CShort(1)) : w.Write(CShort(8))
            ' Unsigned 8-bit PCM is centred at 128, so every sample is silence.
            w.Write("data".ToCharArray()) : w.Write(dati) : w.Write(Enumerable.Repeat(CByte(128), dati).ToArray())
        End Using
    End Sub

#End Region

End Class
