' The Editor's jobs (E1-E9 of jobs.md), each started from the main menu's "Editor" and its Alt menu
' as a user does, then the rules they rest on: page renumbering, the bookmark file, braille
' transcoding and pagination per printer type.
Imports System.Drawing
Imports System.IO.Compression
Imports System.Text
Imports WL = WindowsApplication1

''' <summary>
''' Each test gets a new registered Utente and writes its input files under u.Dati. It then drives
''' the program with one Usa call, a sequence of keys and menu entries, and checks the files left on
''' disk or the text gathered by Parlato.
''' </summary>
Public Class EditorTests

#Region "E1-E9: the jobs, as a user does them"

    <Fact>
    Public Sub E1_ApreUnDocxLoSalvaConNomeComeTestoEdEliminaUnAltroDocumento()
        ' Three inputs are prepared: a Word document built by ScriviDocx, a text file to be
        ' deleted, and the same UTF-8 bytes written as both .txt and .bra.
        Dim u As New Utente(registrato:=True)
        Dim doc = Cartella(u, "Documenti")
        ScriviDocx(Path.Combine(doc, "verbale.docx"), "Verbale della riunione", "Presenti tre soci.")
        File.WriteAllText(Path.Combine(doc, "spesa.txt"), "Pane e latte")
        ' an Italian text, UTF-8 as the machine's texts are, keeps every letter when opened and saved
        Dim citta = Encoding.UTF8.GetBytes("Perché la città è più bella a maggio." & vbLf & "àèéìòù €" & vbLf)
        File.WriteAllBytes(Path.Combine(doc, "citta.txt"), citta)
        File.WriteAllBytes(Path.Combine(doc, "citta.bra"), citta)
        ' a Word document is not saved in its own format: it is said, and saved as text by name
        u.Usa("{ESC}", "@Editor", "{ALT}", "@Documento", "@Apri documento", "@verbale.docx", "{ALT}", "@Documento", "@Salva documento", "{ENTER}",
              "{ALT}", "@Documento", "@Salva documento con nome", "verbale{ENTER}", "@.txt", "{ENTER}",
              "{ALT}", "@Documento", "@Elimina documento", "@spesa.txt", "@Sì", "{ENTER}",
              "{ALT}", "@Documento", "@Apri documento", "@citta.txt", "{ALT}", "@Documento", "@Salva documento", "{ENTER}",
              "{ALT}", "@Documento", "@Apri documento", "@citta.bra", "{ALT}", "@Documento", "@Salva documento", "{ENTER}",
              "{ALT}", "@Esci dall'editor", "@Esci", "@Esci senza spegnere")
        ' Saving the .docx in place only produces this message; the "save as" step that follows
        ' writes verbale.txt, whose two lines are the document's two paragraphs.
        Assert.Contains("Formato di file non gestito", u.Parlato())
        Assert.Equal({"Verbale della riunione", "Presenti tre soci."}, Righe(Path.Combine(doc, "verbale.txt")))
        Assert.False(File.Exists(Path.Combine(doc, "spesa.txt")))
        Assert.Contains("Perché la città è più bella", u.Parlato())
        ' Whole byte arrays are compared, so a byte order mark, a changed line ending or a
        ' different encoding on save would fail here for either extension.
        Assert.Equal(citta, File.ReadAllBytes(Path.Combine(doc, "citta.txt")))
        Assert.Equal(citta, File.ReadAllBytes(Path.Combine(doc, "citta.bra")))
    End Sub

    <Fact>
    Public Sub E2_InseriscePaginePoiCercaUnaPaginaCheNonCe()
        Dim u As New Utente(registrato:=True)
        ' Only two pages exist when page 7 is searched, so the search must fail and speak "Pagina
        ' non trovata"; the extra Enter closes that message.
        u.Usa("{ESC}", "@Editor", "{ALT}", "@Inserisci pagina", "Primo capitolo.{ENTER}", "{ALT}", "@Inserisci pagina", "Secondo capitolo.",
              "{ALT}", "@Cerca pagina", "7{ENTER}", "{ENTER}",
              "{ALT}", "@Documento", "@Salva documento con nome", "capitoli{ENTER}", "@.txt", "{ENTER}",
              "{ALT}", "@Esci dall'editor", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Pagina non trovata", u.Parlato())
        ' Page markers stand on their own lines and are numbered 1 and 2 in insertion order; Righe
        ' drops blank lines, so any empty line between marker and text is not checked.
        Assert.Equal({"-- Pagina 1 --", "Primo capitolo.", "-- Pagina 2 --", "Secondo capitolo."}, Righe(Path.Combine(u.Dati, "Documenti", "capitoli.txt")))
    End Sub

    <Fact>
    Public Sub E3_OrdinaLeRigheEPortaTuttoInMaiuscolo()
        Dim u As New Utente(registrato:=True)
        ' Only the first line lacks a full stop before its break; the last line has no break after
        ' it at all.
        File.WriteAllText(Path.Combine(Cartella(u, "Documenti"), "righe.txt"), "riga uno" & vbLf & "riga due." & vbLf & "riga tre più €")
        ' The three typed lines are selected, sorted ascending and then upper-cased, which gives
        ' ARANCE, BANANE, PERE.
        u.Usa("{ESC}", "@Editor", "pere{ENTER}banane{ENTER}arance",
              "{ALT}", "@Modifica", "@Seleziona tutto", "{ALT}", "@Modifica", "@Ordina righe selezionate in modo ascendente",
              "{ALT}", "@Modifica", "@Tutto maiuscolo",
              "{ALT}", "@Documento", "@Salva documento con nome", "frutta{ENTER}", "@.txt", "{ENTER}",
              "{ALT}", "@Documento", "@Apri documento", "@righe.txt", "{ALT}", "@Modifica", "@Elimina tutti gli a capo senza punto fermo",
              "{ALT}", "@Documento", "@Salva documento", "{ENTER}",
              "{ALT}", "@Esci dall'editor", "@Esci", "@Esci senza spegnere")
        Assert.Equal({"ARANCE", "BANANE", "PERE"}, Righe(Path.Combine(u.Dati, "Documenti", "frutta.txt")))
        ' This compares the whole text, not Righe: the break after "riga uno" becomes a space, the
        ' one after "riga due." stays a vbLf, and "€" survives the save.
        Assert.Equal("riga uno riga due." & vbLf & "riga tre più €", File.ReadAllText(Path.Combine(u.Dati, "Documenti", "righe.txt")))
    End Sub

    <Fact>
    Public Sub E4_TrovaUnaParolaESostituisceDaLiAllaFine()
        Dim u As New Utente(registrato:=True)
        ' The text is a single line with two occurrences of "gatto"; Sostituisci is answered with
        ' the search word, the new word and a final Enter.
        u.Usa("{ESC}", "@Editor", "Il gatto dorme. Il gatto mangia.",
              "{ALT}", "@Vai", "@Trova", "gatto{ENTER}",
              "{ALT}", "@Vai", "@Sostituisci", "gatto{ENTER}", "cane{ENTER}", "{ENTER}",
              "{ALT}", "@Documento", "@Salva documento con nome", "animali{ENTER}", "@.txt", "{ENTER}",
              "{ALT}", "@Esci dall'editor", "@Esci", "@Esci senza spegnere")
        ' The replacement reports its count in speech, here 2 for the two occurrences.
        Assert.Contains("2 volte", u.Parlato())
        ' the line found is spoken, also when it is the last one
        Assert.Contains("Il gatto dorme. Il gatto mangia.", u.Parlato())
        Assert.Equal({"Il cane dorme. Il cane mangia."}, Righe(Path.Combine(u.Dati, "Documenti", "animali.txt")))
    End Sub

    <Fact>
    Public Sub E5_ImpostaUnSegnalibroCheResta_NelFileDeiSegnalibri_ERiportaLiAllaRiapertura()
        Dim u As New Utente(registrato:=True)
        Dim diario = Path.Combine(Cartella(u, "Documenti"), "diario.txt")
        ' "Primo giorno." is 13 characters plus vbLf, so the single {DOWN} puts the caret at
        ' offset 14, the start of the second line; that is the value expected in the bookmark
        ' file.
        File.WriteAllText(diario, "Primo giorno." & vbLf & "Secondo giorno al mare." & vbLf & "Terzo giorno." & vbLf)
        u.Usa("{ESC}", "@Editor", "{ALT}", "@Documento", "@Apri documento", "@diario.txt", "{DOWN}",
              "{ALT}", "@Segnalibri", "@Imposta segnalibro", "{ENTER}",
              "{ALT}", "@Esci dall'editor", "@Esci", "@Esci senza spegnere")
        ' Segnalibri.xml: one row per document, its name and the caret positions of its bookmarks
        Dim xml = File.ReadAllText(Path.Combine(u.Dati, "Documenti", "Segnalibri.xml"))
        ' Only bookmark 1 was set, at 14; bookmark 2, never set, holds -1.
        Assert.Matches("<NomeFile>[^<]*diario\.txt</NomeFile>\s*<Segnalibro1>14</Segnalibro1>\s*<Segnalibro2>-1</Segnalibro2>", xml)

        ' the next time the document is opened (WinLucy started again) its bookmark is listed and taken
        Dim documenti = Directory.GetFiles(Path.GetDirectoryName(diario)).ToDictionary(Function(f) Path.GetFileName(f), Function(f) System.IO.File.ReadAllBytes(f))
        u = New Utente(registrato:=True)
        For Each d In documenti
            System.IO.File.WriteAllBytes(Path.Combine(Cartella(u, "Documenti"), d.Key), d.Value)
        Next
        u.Usa("{ESC}", "@Editor", "{ALT}", "@Documento", "@Apri documento", "@diario.txt",
              "{ALT}", "@Segnalibri", "@Vai al segnalibro", "@Segnalibro numero 1",
              "{ALT}", "@Leggi", "@Leggi frase corrente",
              "{ALT}", "@Esci dall'editor", "@Esci", "@Esci senza spegnere")
        ' The spoken line joins the bookmark number, the caret offset 14 and the text from that
        ' offset on.
        Assert.Contains("Segnalibro numero 1, posizione 14 Secondo giorno", u.Parlato())
        Assert.Matches("Leggi frase corrente\s[\s\S]*Secondo giorno al mare", u.Parlato())
    End Sub

    <Fact>
    Public Sub E6_StampaInNeroDueCopieSullaStampanteScelta()
        Dim u As New Utente(registrato:=True)
        ' Jobs already in the queue folder are counted first, so Skip(prima) keeps only the jobs
        ' this test produces.
        Dim prima = Stampati("Stampante").Length
        u.Usa("{ESC}", "@Editor", "Lettera per il condominio",
              "{ALT}", "@Stampa in nero", "@14", "2{ENTER}", "@Stampante", "{ENTER}",
              "{ALT}", "@Esci dall'editor", "@No", "@Esci", "@Esci senza spegnere")
        ' AttendiStampati polls for up to 15 seconds; if fewer jobs arrive, the count assert below
        ' fails.
        Dim lavori = AttendiStampati("Stampante", prima + 2).Skip(prima).ToArray()
        Assert.Equal(2, lavori.Length)
        Assert.Contains("Lettera per il condominio", TestoPostScript(lavori(0)))
        ' Two copies reach the queue as two job files with identical bytes.
        Assert.Equal(File.ReadAllBytes(lavori(0)), File.ReadAllBytes(lavori(1)))
        Assert.Contains("Testo inviato alla stampante", u.Parlato())
    End Sub

    <Fact>
    Public Sub E7_StampaInBrailleLePagineScelteSullEmbosser_DopoUnaPaginaCheNonCe()
        Dim u As New Utente(registrato:=True)
        ' Generic embosser, 20 cells per row, 4 rows per page and no page numbers, so the sentence
        ' fills exactly two pages.
        ImpostaStampaBraille(u, "Generic", 20, 4, False)
        u.Usa("{ESC}", "@Editor", "Anna ha 12 anni e vive a Roma con il suo gatto nero che dorme sempre sul divano di casa.",
              "{ALT}", "@Stampa in braille", "@No", "2{ENTER}", "9{ENTER}", "{BS}2{ENTER}", "@Sì", "@Embosser", "{ENTER}",
              "{ALT}", "@Esci dall'editor", "@No", "@Esci", "@Esci senza spegnere")
        ' With only two pages and a start page of 2, the end page 9 is rejected with this range
        ' message; {BS} erases the 9 and 2 is typed in its place.
        Assert.Contains("Devi inserire un numero da 2 a 2", u.Parlato())
        ' page 1 ends "dorme sempre sul di-"; page 2 alone went to the embosser: 4 rows of 20 cells
        Dim lavoro = AttendiStampati("Embosser", 1).Last()
        ' The single job holds page 2 only: its one text row is padded to 20 cells, three blank
        ' rows of 20 spaces follow, every row ends with CR LF, and no form feed appears since no
        ' page precedes it.
        Assert.Equal("vano di casa.       " & vbCrLf & String.Concat(Enumerable.Repeat(Space(20) & vbCrLf, 3)), System.IO.File.ReadAllText(lavoro))
    End Sub

    <Fact>
    Public Sub E8_CreaGliMp3DiUnDocumentoLungoUnoPerBloccoSenzaDiscoRimovibile()
        Dim u As New Utente(registrato:=True)
        ' The sentence is 59 characters long, so 80 copies make 4720 characters.
        Dim frase = "Questa e una frase del libro che si ascolta in automobile. "
        File.WriteAllText(Path.Combine(Cartella(u, "Documenti"), "libro.txt"), String.Concat(Enumerable.Repeat(frase, 80)))
        u.Usa("{ESC}", "@Editor", "{ALT}", "@Documento", "@Apri documento", "@libro.txt",
              "{ALT}", "@Crea mp3", "libro{ENTER}", "@Sì", "Messaggio>{ENTER}", "@No",
              "{ALT}", "@Esci dall'editor", "@Esci", "@Esci senza spegnere")
        ' 80 sentences of 59 characters: a block of about 4096 characters and the rest, two MP3 files;
        ' with no removable drive the copy is only asked about (and declined)
        Dim cartellaMp3 = Path.Combine(u.Dati, "Mp3", "libro")
        Assert.Equal({"libro001.mp3", "libro002.mp3"}, Directory.GetFiles(cartellaMp3).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        For Each mp3 In Directory.GetFiles(cartellaMp3)
            Dim b = File.ReadAllBytes(mp3)
            ' Each file must be over 10000 bytes and start with an MPEG audio frame sync: first
            ' byte FF and the top three bits of the second byte set.
            Assert.True(b.Length > 10000 AndAlso b(0) = &HFF AndAlso (b(1) And &HE0) = &HE0, mp3)
        Next
        Assert.Contains("Copiare gli mp3", u.Parlato(), StringComparison.OrdinalIgnoreCase)
    End Sub

    <Fact>
    Public Sub E9_DaDietroLaLicenzaScansionaERiconosceUnaPaginaEUnImmagine()
        Dim u As New Utente(registrato:=True)
        ' One sheet waits on the scanner glass for the scan step; a separate PNG in Immagini is
        ' the input for the recognition-from-file step.
        Dim vetro = ScannerConFogli(u, "Il gatto dorme sul divano")
        ScriviPagina(Path.Combine(Cartella(u, "Immagini"), "cartello.png"), "Vietato fumare in sala")
        ' Finally clears the engine, the scanner flag and the environment variable and deletes the
        ' glass folder even when Usa throws.
        Try
            MotoreOcrCaricato(u)
            u.Usa("{ESC}", "@Editor", "{ALT}", "@Scansione", "@Scansione e riconoscimento testo",
                  "{ALT}", "@Scansione", "@Riconoscimento testo da file PDF o immagine", "@cartello.png",
                  "{ALT}", "@Documento", "@Salva documento con nome", "scansione{ENTER}", "@.txt", "{ENTER}",
                  "{ALT}", "@Esci dall'editor", "@Esci", "@Esci senza spegnere")
        Finally
            MotoreOcrScaricato(vetro)
        End Try
        Dim testo = File.ReadAllText(Path.Combine(u.Dati, "Documenti", "scansione.txt"))
        Assert.Contains("gatto dorme sul divano", testo)
        Assert.Contains("Vietato fumare", testo)
    End Sub

#End Region

#Region "Branches and mistakes"

    <Fact>
    Public Sub E1_UnPdfSiApreConPdftotextAncheSoloPerUnIntervalloDiPagine()
        Dim u As New Utente(registrato:=True)
        Dim doc = Cartella(u, "Documenti")
        ' A three-page PDF, one line of text per page, is built by ScriviPdf.
        ScriviPdf(Path.Combine(doc, "opuscolo.pdf"), "Prima pagina", "Seconda pagina", "Terza pagina")
        u.Usa("{ESC}", "@Editor", "{ALT}", "@Documento", "@Apri documento", "@opuscolo.pdf",
              "@Un intervallo di pagine", "2{ENTER}", "3{ENTER}",
              "{ALT}", "@Esci dall'editor", "@Esci", "@Esci senza spegnere")
        ' The converted text is saved beside the PDF with the .txt extension and must hold pages 2
        ' and 3 only.
        Dim testo = File.ReadAllText(Path.Combine(doc, "opuscolo.txt"))
        Assert.Contains("Seconda pagina", testo)
        Assert.Contains("Terza pagina", testo)
        Assert.DoesNotContain("Prima", testo)
    End Sub

    <Fact>
    Public Sub E1_SalvaConNomeSenzaNomeNonScriveNullaPoiSalvaNelFormatoScelto_NuovoEChiudiSalvanoESvuotano()
        Dim u As New Utente(registrato:=True)
        ' a new document and closing one each save the unsaved text when asked, then start empty
        u.Usa("{ESC}", "@Editor", "Caro Luca ti scrivo",
              "{ALT}", "@Documento", "@Salva documento con nome", "{ENTER}", "{ENTER}",
              "{ALT}", "@Documento", "@Salva documento con nome", "lettera{ENTER}", "@.bra", "{ENTER}",
              "{ALT}", "@Documento", "@Nuovo documento", "Saluti", "{ALT}", "@Documento", "@Nuovo documento", "@Sì", "saluti{ENTER}", "@.txt", "{ENTER}",
              "Fine", "{ALT}", "@Documento", "@Chiudi documento", "@Sì", "fine{ENTER}", "@.txt", "{ENTER}",
              "Ultima", "{ALT}", "@Documento", "@Salva documento con nome", "ultima{ENTER}", "@.txt", "{ENTER}",
              "{ALT}", "@Esci dall'editor", "@Esci", "@Esci senza spegnere")
        ' The first "save as" is confirmed with an empty name, so it must speak this message and
        ' write no file.
        Assert.Contains("Nome del file non valido", u.Parlato())
        Dim doc = Path.Combine(u.Dati, "Documenti")
        ' The ordinal sort puts the upper-case "Segnalibri.xml" before the lower-case names; an
        ' exact list of five files proves that the empty name wrote nothing.
        Assert.Equal({"Segnalibri.xml", "fine.txt", "lettera.bra", "saluti.txt", "ultima.txt"}, Directory.GetFiles(doc).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray())
        Assert.Equal({"Caro Luca ti scrivo"}, Righe(Path.Combine(doc, "lettera.bra")))
        Assert.Equal({"Saluti"}, Righe(Path.Combine(doc, "saluti.txt")))
        Assert.Equal({"Fine"}, Righe(Path.Combine(doc, "fine.txt")))
        Assert.Equal({"Ultima"}, Righe(Path.Combine(doc, "ultima.txt")))
    End Sub

    <Fact>
    Public Sub E2_UnaPaginaInseritaRinumeraLeSeguentiAncheQuandoCambianoDiCifre()
        Dim u As New Utente(registrato:=True)
        Dim libro = Path.Combine(Cartella(u, "Documenti"), "libro.txt")
        ' Ten pages, each a marker line followed by "Testo n"; pages 9 to 11 later cross from one
        ' digit to two.
        File.WriteAllText(libro, String.Concat(Enumerable.Range(1, 10).Select(Function(i) "-- Pagina " & i & " --" & vbLf & "Testo " & i & vbLf)))
        ' {DOWN}{DOWN} sets the caret on the third line, the "-- Pagina 2 --" marker, where the
        ' new page is inserted.
        u.Usa("{ESC}", "@Editor", "{ALT}", "@Documento", "@Apri documento", "@libro.txt", "{DOWN}{DOWN}",
              "{ALT}", "@Inserisci pagina", "{ALT}", "@Documento", "@Salva documento", "{ENTER}",
              "{ALT}", "@Esci dall'editor", "@Esci", "@Esci senza spegnere")
        ' Expected result: page 1 unchanged, a new empty page 2 (its empty line is dropped by
        ' Righe), then the old pages 2 to 10 as pages 3 to 11, each still with its own text.
        Dim attese As New List(Of String) From {"-- Pagina 1 --", "Testo 1", "-- Pagina 2 --"}
        For i = 2 To 10
            attese.Add("-- Pagina " & (i + 1) & " --")
            attese.Add("Testo " & i)
        Next
        Assert.Equal(attese.ToArray(), Righe(libro))
    End Sub

    <Fact>
    Public Sub E9_SenzaLicenzaFineReaderLEditorNonOffreLaScansione()
        Dim u As New Utente(registrato:=True)
        u.Usa("{ESC}", "@Editor", "{ALT}", "@Esci dall'editor", "@Esci", "@Esci senza spegnere")
        ' the Alt menu has its 14 entries, none of them Scansione
        Assert.Contains("Torna all'editor 1di14 (elenco)", u.Parlato())
        Assert.DoesNotContain("Scansione", u.Parlato())
    End Sub

    <Fact>
    Public Sub E9_SalvaLaScansioneComeImmagineEComePdfPoiRiconosceIlPdf()
        Dim u As New Utente(registrato:=True)
        ' Two sheets lie on the glass: one for the image save and one for the PDF save.
        Dim vetro = ScannerConFogli(u, "Prima riga del libro", "Capitolo primo del romanzo")
        Try
            MotoreOcrCaricato(u)
            ' after these saves no control of the Editor has the focus under Mono (the hidden message box
            ' had it): Tab brings it back to the text
            u.Usa("{ESC}", "@Editor", "{ALT}", "@Scansione", "@Scansione e salvataggio immagine", "foto{ENTER}", "{ENTER}",
                  "{TAB}{ALT}", "@Scansione", "@Scansione e salvataggio PDF", "romanzo{ENTER}", "{ENTER}",
                  "{TAB}{ALT}", "@Scansione", "@Riconoscimento testo da file PDF o immagine", "@romanzo.pdf",
                  "{ALT}", "@Esci dall'editor", "@No", "@Esci", "@Esci senza spegnere")
        Finally
            MotoreOcrScaricato(vetro)
        End Try
        ' The image is saved under Immagini with the .jpeg extension; FF D8 is the JPEG
        ' start-of-image marker.
        Dim jpeg = File.ReadAllBytes(Path.Combine(u.Dati, "Immagini", "foto.jpeg"))
        Assert.True(jpeg(0) = &HFF AndAlso jpeg(1) = &HD8)
        Dim pdf = Path.Combine(u.Dati, "Documenti", "romanzo.pdf")
        Assert.StartsWith("%PDF", File.ReadAllText(pdf))
        ' Recognising the saved PDF writes its text beside it with the .txt extension.
        Assert.Contains("Capitolo primo del romanzo", File.ReadAllText(Path.ChangeExtension(pdf, ".txt")))
    End Sub

    <Fact>
    Public Sub E6_IlCorpoDelCarattereSceltoDecideQuantePagineEsconoDallaStampante()
        Dim u As New Utente(registrato:=True)
        ' The sentence is 42 characters long, so the file holds 630 characters.
        File.WriteAllText(Path.Combine(Cartella(u, "Documenti"), "avviso.txt"), String.Concat(Enumerable.Repeat("Riunione di condominio giovedi alle nove. ", 15)))
        Dim prima = Stampati("Stampante").Length
        u.Usa("{ESC}", "@Editor", "{ALT}", "@Documento", "@Apri documento", "@avviso.txt",
              "{ALT}", "@Stampa in nero", "@72", "{ENTER}", "@Stampante", "{ENTER}",
              "{ALT}", "@Stampa in nero", "@8", "{ENTER}", "@Stampante", "{ENTER}",
              "{ALT}", "@Esci dall'editor", "@Esci", "@Esci senza spegnere")
        ' Two jobs are expected, in print order: the first at 72 points and the second at 8
        ' points.
        Dim lavori = AttendiStampati("Stampante", prima + 2).Skip(prima).ToArray()
        ' The page count of each job is read from its PostScript "%%Pages:" comment.
        Dim pagine = lavori.Select(Function(l) CInt(System.Text.RegularExpressions.Regex.Match(File.ReadAllText(l), "%%Pages: (\d+)").Groups(1).Value)).ToArray()
        ' At 72 points the 630 characters need more than three pages, while at 8 points they fit
        ' on one.
        Assert.True(pagine(0) > 3 AndAlso pagine(1) = 1, String.Join(",", pagine))
    End Sub

#End Region

#Region "Braille transcoding and pagination, per printer type"

    <Fact>
    Public Sub TrascodificaBraille_SegnaMaiuscoleENumeriETieneAllineatoIlNero()
        Dim brl = "", ink = ""
        ' The ink string is an output that stays aligned with the braille one.
        WL.StampaInBrailleTranscodifica.ConvertiStringaInBraille("Anna ha 12 anni, vive a Roma dal 3B.", brl, ink)
        ' "$" precedes a capital and "#" precedes a run of digits; a capital right after a digit,
        ' as in "3B", gets its own "$" and is written in lower case.
        Assert.Equal("$Anna ha #12 anni, vive a $Roma dal #3$b.", brl)
        ' Each sign the braille adds becomes a space in front of the word in the ink string, so
        ' both strings are 41 characters long and every word ends at the same column.
        Assert.Equal(" Anna ha  12 anni, vive a  Roma dal   3B.", ink)
    End Sub

    <Fact>
    Public Sub ImpaginazioneBraille_RigheDellaLarghezzaPagineIntereNumeroInTestaESillabazione()
        ' Rows of 12 cells, 3 rows per page, with page numbers on.
        Impagina("uno due tre quattro cinque sei sette otto nove dieci undici dodici tredici quattordici", 12, 3, True)
        ' BraillePattern holds only whole pages, so its row count is always a multiple of the rows
        ' per page.
        Assert.Equal(0, WL.Common.BraillePattern.Length Mod 3)
        Assert.Equal(WL.Common.BraillePattern.Length \ 3, WL.Common.ginPagineTotaliStampaBraille)
        Assert.True(WL.Common.BraillePattern.All(Function(r) r.Length = 12))
        For p = 0 To WL.Common.ginPagineTotaliStampaBraille - 1
            ' Each page's first row is "#" and the page number, right-aligned to 12 cells; for
            ' page 1 that is ten spaces then "#1".
            Assert.Equal(("#" & (p + 1)).PadLeft(12), WL.Common.BraillePattern(p * 3))
        Next
        ' a word that does not fit is cut between syllables
        Assert.Contains(WL.Common.BraillePattern, Function(r) r.TrimEnd().EndsWith("-"))
        ' Dropping each page's number row, hyphens and spaces must give back the words in order,
        ' so hyphenation neither loses nor repeats any letter.
        Dim testo = String.Concat(WL.Common.BraillePattern.Where(Function(r, i) i Mod 3 <> 0)).Replace("-", "").Replace(" ", "")
        Assert.Equal("unoduetrequattrocinqueseisetteottonovedieciundicidodicitrediciquattordici", testo)
        ' a word longer than a row keeps the row before it
        Impagina("ciao precipitevolissimevolmente", 12, 3, False)
        ' Without page numbers every row carries text, so the whole pattern is joined and checked.
        Assert.Equal("ciaoprecipitevolissimevolmente", String.Concat(WL.Common.BraillePattern).Replace("-", "").Replace(" ", ""))
    End Sub

    <Fact>
    Public Sub StampantiBraille_GenericEIndex_RigheConCrLfEUnSaltoPaginaTraLePagine()
        ' "$Roma ha #3 ponti. $Fine." in rows of 8, 2 rows a page: "ponti" and "Fine" cut between syllables
        Dim generic = FileBraille("Generic", "Roma ha 3 ponti. Fine.", 8, 2)
        ' Generic writes the signs as the transcoding gives them but the letters in lower case,
        ' pads every row to 8 cells with CR LF after it, and puts a form feed (12) before every
        ' page after the first.
        Assert.Equal("$roma ha" & vbCrLf & "#3 pon- " & vbCrLf & ChrW(12) & "ti. $fi-" & vbCrLf & "ne.     " & vbCrLf, Encoding.ASCII.GetString(generic))
        ' Index: numbers as the letters a-j, a kept full stop as 4, the capital sign as "."
        Dim index = FileBraille("Index", "Roma ha 3 ponti. Fine.", 8, 2)
        ' Index differs only in the characters used; the row padding, the CR LF and the form feed
        ' are the same as for Generic.
        Assert.Equal(".roma ha" & vbCrLf & "#c pon- " & vbCrLf & ChrW(12) & "ti4 .fi-" & vbCrLf & "ne4     " & vbCrLf, Encoding.ASCII.GetString(index))
        ' "g." is an abbreviation, the full stop after "kg" is not
        Assert.Equal("#3 kg.  " & vbCrLf & "        " & vbCrLf, Encoding.ASCII.GetString(FileBraille("Generic", "3 kg.", 8, 2)))
    End Sub

    <Fact>
    Public Sub StampantiBraille_ViewPlus_IntestazioneConFoglioRigheETabellaDeiPunti()
        ' ViewPlus with rows of 10 cells and pages of 2 rows.
        Dim b = FileBraille("ViewPlus", "Ciao", 10, 2)
        ' 1B 41 45, 1B 4C 45, sheet width 11 in, sheet length 11 in (half inches from 40), 2 rows
        Assert.Equal(New Byte() {&H1B, &H41, &H45, &H1B, &H4C, &H45, &H1B, &H53, &H56, &H1B, &H54, &H56, &H1B, &H51}, b.Take(14).ToArray())
        ' then 256 dot patterns: "a" (61) is dot 1, "$" (24) dots 4 and 6, the capital sign
        Dim tabella = b.Skip(14 + 1).Take(256 * 4).ToArray()
        ' Each entry holds the bytes 1B 2B, the character code and that character's dot byte.
        Assert.Equal(New Byte() {&H1B, &H2B, &H61, &H1}, tabella.Skip(&H61 * 4).Take(4).ToArray())
        Assert.Equal(New Byte() {&H1B, &H2B, &H24, &H28}, tabella.Skip(&H24 * 4).Take(4).ToArray())
        ' The file ends with the rows: two rows of 10 cells plus CR LF, so 2 × 12 = 24 bytes.
        Assert.Equal("$ciao     " & vbCrLf & "          " & vbCrLf, Encoding.ASCII.GetString(b, b.Length - 24, 24))
    End Sub

    <Fact>
    Public Sub StampantiBraille_GeminiSuper_PerOgniPaginaUnBloccoInNeroDaInkjetLibEUnoInBraille()
        ' Gemini Super with rows of 10 cells and pages of 2 rows: "Ciao Roma" needs "ro-" and
        ' "ma", so both rows are filled.
        Dim b = FileBraille("Nippon Lanvono Gemini Super", "Ciao Roma", 10, 2)
        ' Only the first 7 bytes of the header are checked; bytes 7 to 32 are not.
        Assert.Equal(New Byte() {1, &H1E, 0, &H1B, &H1B, &H43, &H20}, b.Take(7).ToArray())
        ' the page: its ink block (02 00, 2 rows) with the dots InkjetLib draws for "CIAO RO-" and "MA",
        ' then its braille block (02 01, 2 rows, each row after its length with CR LF), then 03
        Assert.Equal(New Byte() {2, 0, 2}, b.Skip(33).Take(3).ToArray())
        ' The braille block is 2, 1, the row count 2, then each row preceded by its length byte 12
        ' (10 cells plus CR LF), and a final 3. The 12 before "ma" is therefore a length byte, not
        ' a form feed.
        Dim braille = {2, 1, 2, 12}.Select(Function(x) CByte(x)).Concat(Encoding.ASCII.GetBytes(".ciao .ro-" & vbCrLf & ChrW(12) & "ma        " & vbCrLf & ChrW(3))).ToArray()
        Assert.Equal(braille, b.Skip(b.Length - braille.Length).ToArray())
        ' The ink bytes lie between offset 36 and the braille block; their exact content comes
        ' from InkjetLib, so the test only requires more than 100 bytes that are not all zero.
        Dim inchiostro = b.Skip(36).Take(b.Length - braille.Length - 36).ToArray()
        Assert.True(inchiostro.Length > 100 AndAlso inchiostro.Any(Function(x) x <> 0), inchiostro.Length.ToString())
    End Sub

#End Region

#Region "Helpers"

    Private Shared Function Cartella(u As Utente, nome As String) As String
        ' CreateDirectory does nothing when the folder already exists, so calling this twice for
        ' the same name is harmless.
        Dim s = Path.Combine(u.Dati, nome)
        Directory.CreateDirectory(s)
        Return s
    End Function

    ''' <summary>The non-empty lines of a saved document.</summary>
    Private Shared Function Righe(file As String) As String()
        ' RemoveEmptyEntries drops blank lines and the empty piece after a final newline, so
        ' callers compare text lines only, whatever line ending was used.
        Return System.IO.File.ReadAllText(file).Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>A .docx with one paragraph per line, the parts Word writes for text.</summary>
    Private Shared Sub ScriviDocx(file As String, ParamArray paragrafi As String())
        ' Only the three parts needed for text are written: the content types, the package
        ' relationship to word/document.xml, and the body with one w:p per paragraph. Paragraph
        ' text is inserted into the XML as is, so it must not hold characters XML reserves.
        Using z = ZipFile.Open(file, ZipArchiveMode.Create)
            ' The writer is closed before the lambda returns, because a ZipArchive in Create mode
            ' allows only one open entry at a time.
            Dim parte = Sub(nome As String, xml As String)
                            Using w As New StreamWriter(z.CreateEntry(nome).Open())
                                w.Write(xml)
                            End Using
                        End Sub
            parte("[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/word/document.xml"" ContentType=""application/vnd.openxmlformats-officedocument.wordprocessingml.document.main+xml""/></Types>")
            parte("_rels/.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""word/document.xml""/></Relationships>")
            parte("word/document.xml", "<w:document xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main""><w:body>" &
                  String.Concat(paragrafi.Select(Function(p) "<w:p><w:r><w:t>" & p & "</w:t></w:r></w:p>")) & "</w:body></w:document>")
        End Using
    End Sub

    ''' <summary>A PDF with one line of Helvetica text per page.</summary>
    Private Shared Sub ScriviPdf(file As String, ParamArray pagine As String())
        ' Objects are numbered from 1 in list order: 1 is the catalog, 2 the page tree and 3 the
        ' font; page i gets object 4 + 2i and its content stream 5 + 2i, which is what the Kids
        ' list references.
        Dim oggetti As New List(Of String) From {
            "<< /Type /Catalog /Pages 2 0 R >>",
            "<< /Type /Pages /Kids [" & String.Join(" ", pagine.Select(Function(p, i) (4 + 2 * i) & " 0 R")) & "] /Count " & pagine.Length & " >>",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>"}
        For Each p In pagine
            Dim flusso = "BT /F1 14 Tf 72 720 Td (" & p & ") Tj ET"
            ' At this point the list already holds Count objects, so this page becomes object
            ' Count + 1 and its stream Count + 2; for the first page, Count is 3, giving objects 4
            ' and 5.
            oggetti.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Resources << /Font << /F1 3 0 R >> >> /Contents " & (oggetti.Count + 2) & " 0 R >>")
            ' /Length counts characters, which equals bytes only because the file is written as
            ' ASCII; page text must be ASCII and must not contain unbalanced parentheses.
            oggetti.Add("<< /Length " & flusso.Length & " >>" & vbLf & "stream" & vbLf & flusso & vbLf & "endstream")
        Next
        Dim sb As New StringBuilder("%PDF-1.4" & vbLf)
        Dim posizioni As New List(Of Integer)
        For i = 0 To oggetti.Count - 1
            ' The StringBuilder length before each object is that object's byte offset, since
            ' every character is one ASCII byte; the xref table uses these offsets.
            posizioni.Add(sb.Length)
            sb.Append((i + 1) & " 0 obj" & vbLf & oggetti(i) & vbLf & "endobj" & vbLf)
        Next
        Dim xref = sb.Length
        ' Entry 0 is the head of the free list; each entry line is exactly 20 bytes: 10-digit
        ' offset, space, 5-digit generation, space, flag, space and LF.
        sb.Append("xref" & vbLf & "0 " & (oggetti.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
        For Each p In posizioni
            sb.Append(p.ToString("D10") & " 00000 n " & vbLf)
        Next
        ' startxref gives the byte offset where the "xref" keyword starts, recorded before the
        ' table was appended.
        sb.Append("trailer << /Size " & (oggetti.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
        System.IO.File.WriteAllText(file, sb.ToString(), Encoding.ASCII)
    End Sub

    ''' <summary>A printed page: a line of large black text on white, as a scanner gives it.</summary>
    Private Shared Sub ScriviPagina(file As String, testo As String)
        ' A wide, short white image with 44-point black text, saved as PNG; Using disposes the
        ' bitmap, the graphics object and the font.
        Using bmp As New Bitmap(1600, 220), g = Graphics.FromImage(bmp), f As New Font("DejaVu Sans", 44)
            g.Clear(Color.White)
            g.DrawString(testo, f, Brushes.Black, 30, 70)
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>The stand-in scanner chosen in the settings, with these pages on its glass (stubs/FREngine).</summary>
    Private Shared Function ScannerConFogli(u As Utente, ParamArray pagine As String()) As String
        ' File.Create does not create folders, so Impostazioni must already exist under u.Dati;
        ' the file holds a length-prefixed string and a Boolean.
        Using w As New BinaryWriter(System.IO.File.Create(Path.Combine(u.Dati, "Impostazioni", "scan.wlc")))
            w.Write("stand-in scanner")
            w.Write(False)
        End Using
        ' A GUID-named folder under the temp path keeps the sheets of each call apart.
        Dim vetro = Path.Combine(Path.GetTempPath(), "vetro-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(vetro)
        For i = 0 To pagine.Length - 1
            ' Sheets are named foglio0, foglio1, … in the order they are given.
            ScriviPagina(Path.Combine(vetro, "foglio" & i & ".png"), pagine(i))
        Next
        ' The variable is process-wide; MotoreOcrScaricato sets it back to Nothing.
        Environment.SetEnvironmentVariable("WINLUCY_SCANNER_IN", vetro)
        Return vetro
    End Function

    ''' <summary>
    ''' Behind the FineReader licence check (Form1.InitFineReader, which stays in force): the state it
    ''' leaves when the engine is loaded, an engine in Common.Engine and the scanner in use. Once the
    ''' user has left the Editor the scanner is put away again: at exit the program would unload the
    ''' engine calling GC.WaitForPendingFinalizers in FormClosing, which under Mono's Application.Exit
    ''' (it holds its list of forms, which a closed dialog's finalizer needs) never returns.
    ''' </summary>
    Private Shared Sub MotoreOcrCaricato(u As Utente)
        WL.Common.Engine = New FREngine.Engine()
        WL.Common.useScanner = True
        ' The task is not awaited: it checks the spoken text every 200 ms, for at most 3 minutes,
        ' for "Esci dall'editor". An IOException from Parlato is ignored and the check is retried
        ' on the next pass.
        Threading.Tasks.Task.Run(Sub()
                                     Dim fine = DateTime.Now.AddMinutes(3)
                                     Do Until DateTime.Now > fine
                                         Try
                                             If u.Parlato().Contains("Esci dall'editor") Then Exit Do
                                         Catch ex As IOException
                                         End Try
                                         Threading.Thread.Sleep(200)
                                     Loop
                                     ' useScanner is cleared when the phrase appears or when the 3
                                     ' minutes run out, whichever comes first.
                                     WL.Common.useScanner = False
                                 End Sub)
    End Sub

    Private Shared Sub MotoreOcrScaricato(vetro As String)
        WL.Common.Engine = Nothing
        WL.Common.useScanner = False
        Environment.SetEnvironmentVariable("WINLUCY_SCANNER_IN", Nothing)
        ' Deleting recursively removes the sheet images together with the folder.
        Directory.Delete(vetro, True)
    End Sub

    ''' <summary>The braille print settings a user sets in Impostazioni, Stampa in braille.</summary>
    Private Shared Sub ImpostaStampaBraille(u As Utente, tipo As String, caratteri As Integer, righe As Integer, numeriPagina As Boolean)
        ' BinaryWriter writes no field names, so only this order and these types define the file:
        ' Integer cells per row, Integer rows per page, printer name, Single sheet width and
        ' length, Boolean page numbers, and printer type. The Impostazioni folder must already
        ' exist.
        Using w As New BinaryWriter(System.IO.File.Create(Path.Combine(u.Dati, "Impostazioni", "stampaBraille.wlc")))
            w.Write(caratteri) : w.Write(righe) : w.Write("Embosser") : w.Write(11.0F) : w.Write(11.0F) : w.Write(numeriPagina) : w.Write(tipo)
        End Using
    End Sub

    ''' <summary>The jobs the stand-in printer queue has written (stubs/printers), oldest first.</summary>
    Private Shared Function Stampati(coda As String) As String()
        ' Print jobs appear in out/<queue> inside the folder that contains the path given in
        ' CUPS_SERVER.
        Dim cartella = Path.Combine(Path.GetDirectoryName(Environment.GetEnvironmentVariable("CUPS_SERVER")), "out", coda)
        ' A queue that has printed nothing yet has no folder, which counts as zero jobs.
        If Not Directory.Exists(cartella) Then Return New String() {}
        ' Dot-files are skipped; sorting by last write time and then by name keeps the order
        ' stable when two jobs share a timestamp.
        Return New DirectoryInfo(cartella).GetFiles().Where(Function(f) Not f.Name.StartsWith(".")).OrderBy(Function(f) f.LastWriteTimeUtc).ThenBy(Function(f) f.Name).Select(Function(f) f.FullName).ToArray()
    End Function

    Private Shared Function AttendiStampati(coda As String, quanti As Integer) As String()
        ' The loop polls every 200 ms for up to 15 seconds and then returns whatever is there,
        ' leaving the count check to the caller.
        Dim fine = DateTime.Now.AddSeconds(15)
        Do While Stampati(coda).Length < quanti AndAlso DateTime.Now < fine
            Threading.Thread.Sleep(200)
        Loop
        Return Stampati(coda)
    End Function

    ''' <summary>The text of a PostScript job, as ghostscript's ps2ascii reads it.</summary>
    Private Shared Function TestoPostScript(file As String) As String
        ' ps2ascii must be on PATH; the path is quoted to allow spaces, and stdout is read to the
        ' end before WaitForExit so a full pipe cannot block the child process.
        Using p = Process.Start(New ProcessStartInfo("ps2ascii", """" & file & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim s = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return s
        End Using
    End Function

    ''' <summary>The Editor's steps of "Stampa in braille" up to the pages (transcoding, pagination).</summary>
    Private Shared Sub Impagina(testo As String, caratteri As Integer, righe As Integer, numeriPagina As Boolean)
        ' These shared Common fields are what pagination reads; clearing BraillePattern stops
        ' pages from an earlier call from surviving into this one.
        WL.Common.ginCarPerRigaStampaBraille = caratteri
        WL.Common.ginRighePerPaginaStampaBraille = righe
        WL.Common.gbPageNumber = numeriPagina
        WL.Common.BraillePattern = Nothing
        Dim brl = ""
        ' A literal is passed for the ink output, so that result is discarded; only the braille
        ' string is paginated.
        WL.StampaInBrailleTranscodifica.ConvertiStringaInBraille(testo, brl, "")
        WL.StampaInBrailleImpaginazione.ImpaginaBraille(brl)
    End Sub

    ''' <summary>The file the Editor sends to the embosser for a printer type (Editor.Menu and StampaTestoInBraille).</summary>
    Private Shared Function FileBraille(tipo As String, testo As String, caratteri As Integer, righe As Integer) As Byte()
        ' Common state is reset first, then the printer type and the 11-inch sheet are set,
        ' because the raw writers read these shared fields.
        WL.Common.winlucyInitialization()
        WL.Common.gsTipoStampanteBraille = tipo
        WL.Common.giLarghezzaFoglioStampaBrailleInPollici = 11
        WL.Common.giLunghezzaFoglioStampaBrailleInPollici = 11
        Impagina(testo, caratteri, righe, False)
        ' The ink pattern is built from the paginated braille before any raw file is written.
        WL.StampaInBrailleTranscodifica.CreateInkPatternFromBraillePattern()
        Dim file = Path.GetTempFileName()
        Try
            Dim ok As Boolean
            ' Each branch converts the pattern to that printer's character table and then writes
            ' its raw file; any type not named here, such as the Gemini Super type, takes the last
            ' branch.
            Select Case tipo
                Case "Generic"
                    WL.StampaInBraille.ConvertBraillePatternToItalianTableGeneric()
                    ok = WL.StampaInBraille.CreaFileRawGENERIC(file)
                Case "Index"
                    WL.StampaInBraille.ConvertBraillePatternToItalianTableIndex()
                    ok = WL.StampaInBraille.CreaFileRawIndex(file)
                Case "ViewPlus"
                    WL.StampaInBraille.ConvertBraillePatternToItalianTableViewPlus()
                    ok = WL.StampaInBraille.CreaFileRawEmBraille(file)
                Case Else
                    WL.StampaInBraille.ConvertBraillePatternToItalianTableGeminiSuper()
                    ok = WL.StampaInBraille.CreaFileRawGeminiSuper(file)
            End Select
            Assert.True(ok, tipo)
            ' The bytes are read before Finally deletes the temporary file, which is removed
            ' whether the assert passes or fails.
            Return System.IO.File.ReadAllBytes(file)
        Finally
            System.IO.File.Delete(file)
        End Try
    End Function

#End Region

End Class
