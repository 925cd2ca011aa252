' Performs the editor's document file work on a RichTextBox that the caller owns, together with
' that caller's full file name, modified flag and bookmark array, which most document routines
' take ByRef and update in place. Creating, opening and closing first ask whether to save unsaved
' text, then clear or load the box. Saving writes the text and then the bookmarks through
' SalvaSegnalibri; loading reads the bookmarks back through LeggiSegnalibriDaFile after the text.
' A PDF is first converted or recognised, and the .txt with its base name is what gets read. The
' remaining members are stand-alone helpers for names, line-list files, folder sizes, temporary
' folder clean-up and forwards to System.IO.File.
Imports System.IO


#Region "Libreria per la gestione file vari"
Module File

    ''' <summary>
    ''' Asks whether to keep unsaved text, then empties the box for a fresh document. An unnamed
    ''' document is saved through the save-as dialog into a local name that is then discarded, while
    ''' a named one is rewritten in place under its name.
    ''' </summary>
    Public Sub NuovoDocumento(
        ByRef testo1 As RichTextBox,
        ByRef nomeFileCompletoPrecedente As String,
        ByRef FileModificato As Boolean,
        ByVal segnalibri() As String)


        ' VB's And binds tighter than Or, so the question comes up when the box holds text with no
        ' file name, or whenever the modified flag is set. For example, a named file that was
        ' opened and not edited skips the question, while an empty box flagged as modified still
        ' asks.
        If (testo1.Text <> "" And nomeFileCompletoPrecedente = "" Or FileModificato = True) Then                          'modifica gestita per controllare anche i nuovi documenti puliti
            Dim sn As New SiNo
            sn.sLabel = gsMsg_FileNonSalvatoSalvare
            sn.ShowDialog()
            ' Any sResult other than gsMsg_Si takes the Else branch, which discards the text
            ' without saving.
            If sn.sResult = gsMsg_Si Then
                Dim sNomeFileSalvato As String = ""
                Dim bSalvato As Boolean
                If nomeFileCompletoPrecedente = "" Then
                    bSalvato = SalvaFileConNomeDaRTBox(testo1, sNomeFileSalvato, segnalibri)
                Else
                    bSalvato = SalvaFileDaRTBox(testo1, nomeFileCompletoPrecedente, segnalibri)
                End If
                ' Once saved, the box is cleared for the new document. A save that fails or is
                ' cancelled keeps the text, which then asks again as unnamed text.
                If bSalvato Then
                    testo1.Clear()
                    testo1.Visible = True
                    testo1.Focus()
                End If
            Else
                testo1.Clear()
                testo1.Visible = True
                testo1.Focus()
            End If
        Else
            testo1.Clear()
            testo1.Visible = True
            testo1.Focus()

        End If
        ' These resets run on every path, so the caller never keeps the previous name or a set
        ' modified flag after this call.
        nomeFileCompletoPrecedente = ""
        FileModificato = False

    End Sub

    ''' <summary>
    ''' Asks whether to extract the whole PDF or a page range and hands the choice to
    ''' PDFService.processPDF. The While loop only goes round again through Continue While, when a
    ''' page prompt is cancelled, which brings the user back to the whole-or-range choice; escaping
    ''' that list returns False. The path argument is not changed here.
    ''' </summary>
    Private Function openPDFWithPDFService(ByRef nomeFileCompleto As String) As Boolean
        Dim mess As New Messaggio
        While (True)
            Dim sslo As New SelezionaStringaInLista
            sslo.sLabel = "Estrai il testo di: "
            Dim stringhe As New Generic.List(Of String)
            stringhe.Add("Intero documento")
            stringhe.Add("Un intervallo di pagine")
            sslo.stringhe = stringhe.ToArray
            sslo.ShowDialog()
            If sslo.escape Then
                Return False
            End If

            ' The code treats iResult 1, the second entry, as the page range; any other value
            ' takes the whole document.
            Dim iOption As Integer = sslo.iResult

            Dim paginaIniziale As Integer = 0
            Dim paginaFinale As Integer = 0
            If iOption = 1 Then
                Dim winPgIniziale As Winlucy.Dialogs.WinlucyRichiediStringa
                Do


                    ' The dialog starts at "1" and takes digits, but its value is still a string,
                    ' so it is parsed and range-checked below.
                    winPgIniziale = New Winlucy.Dialogs.WinlucyRichiediStringa("Pagina iniziale: ", "1", Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Numeri)

                    winPgIniziale.Text = "Pagina iniziale: "
                    winPgIniziale.ShowDialog()
                    If winPgIniziale.DialogResult = DialogResult.Cancel Then
                        Continue While
                    End If
                    ' A non-numeric entry makes TryParse leave the page at 0, so both kinds of bad
                    ' input end in the < 1 test and repeat only this prompt. For example, "abc" or
                    ' "0" asks for the start page again, while "3" moves on.
                    Dim successoIn As Boolean = False
                    paginaIniziale = 0
                    If Integer.TryParse(winPgIniziale.Value, paginaIniziale) Then
                        successoIn = True
                    End If
                    If paginaIniziale < 1 Then
                        successoIn = False
                    End If

                    If successoIn = False Then
                        mess.sLabel = "Valore di pagina non valido, prego riprovare"
                        mess.ShowDialog()
                        Continue Do
                    Else
                        Exit Do
                    End If
                Loop

                ' The end page must parse, be at least 1 and not lie below the start page; a bad
                ' value repeats only this prompt. With a start of 3, an end of 2 shows the order
                ' message and asks again, while 3 gives the one-page range 3 to 3.
                Do
                    Dim winPgFinale As New Winlucy.Dialogs.WinlucyRichiediStringa("Pagina finale: ", "")
                    winPgFinale.Text = "Pagina finale: "
                    winPgFinale.ShowDialog()
                    ' Cancelling here also restarts the outer loop, so a start page already
                    ' accepted has to be entered again.
                    If winPgFinale.DialogResult = DialogResult.Cancel Then
                        Continue While
                    End If
                    Dim successoFin As Boolean = False
                    paginaFinale = 0
                    If Integer.TryParse(winPgFinale.Value, paginaFinale) Then
                        successoFin = True
                    End If
                    If paginaFinale < 1 Then
                        successoFin = False
                    End If

                    If successoFin = False Then
                        mess.sLabel = "Valore di pagina non valido, prego riprovare"
                        mess.ShowDialog()
                        Continue Do
                    Else
                        If paginaIniziale > paginaFinale Then
                            mess.sLabel = "Il numero di pagina finale non può essere minore del numero di pagina iniziale!"
                            mess.ShowDialog()
                            Continue Do
                        End If
                        Exit Do
                    End If
                Loop

            End If


            Try

                If iOption = 1 Then
                    TalteVan.DocumentConverter.PDFService.processPDF(nomeFileCompleto, paginaIniziale, paginaFinale)
                Else
                    ' The whole-document case passes -1 and 1 as the page pair; the range case
                    ' passes the two validated pages.
                    TalteVan.DocumentConverter.PDFService.processPDF(nomeFileCompleto, -1, 1)
                End If

                ' True only means processPDF returned without throwing; any exception is shown
                ' with its message and gives False.
                Return True
            Catch ex As Exception
                mess.sLabel = "Impossibile convertire il file specificato. Errore: " & ex.Message
                mess.ShowDialog()
                Return False
            End Try

        End While
    End Function



    ''' <summary>
    ''' Asks to save unsaved text, lists the supported documents in gsCartellaDocumenti and loads
    ''' the chosen one into the box together with its bookmarks. It returns False on escape, an
    ''' empty list or a load error; after a load the caller's name is the chosen path, or the .txt
    ''' path for a PDF.
    ''' </summary>
    Public Function ApriDocumento(
        ByRef testo1 As RichTextBox,
        ByRef nomeFileCompleto As String,
        ByRef FileModificato As Boolean,
        ByRef segnalibri As String()) As Boolean


        'Legge e apre in rtb il testo contenuto in un file .txt
        Dim nomeFileSalvato As String = ""


        ' Same ask-to-save test as NuovoDocumento. The file list follows whether the save
        ' succeeded, failed or was cancelled.
        If (testo1.Text <> "" And nomeFileCompleto = "" Or FileModificato = True) Then                           'modifica gestita per controllare anche i nuovi documenti puliti
            Dim sn As New SiNo
            sn.sLabel = gsMsg_FileNonSalvatoSalvare
            sn.ShowDialog()
            If sn.sResult = gsMsg_Si Then
                If nomeFileCompleto = "" Then
                    SalvaFileConNomeDaRTBox(testo1, nomeFileSalvato, segnalibri)
                Else

                    SalvaFileDaRTBox(testo1, nomeFileCompleto, segnalibri)

                End If
            End If
        End If

        Dim messaggio As New Messaggio
        Dim ext As String = "" 'estensione file selezionato
        ' The caller's name is emptied before the list appears, so it holds a path again only once
        ' a file is chosen; an escape or an empty folder leaves it empty.
        nomeFileCompleto = "" 'nome completo (dir.+file+estensione)
        Dim files() As String = Directory.GetFiles(gsCartellaDocumenti)
        Dim oInfo As FileInfo
        Dim sslo As New SelezionaStringaInLista
        sslo.sLabel = gsMsg_FileSel
        Dim iIndex As Integer = 0
        Dim wordInstalled As Boolean = False
        ' Checked once and reused both to filter the list and in the .doc/.docx branch below.
        wordInstalled = CheckIfWORDIsInstalled()
        ' Directory.GetFiles lists only the top level of the folder, in no guaranteed order, and
        ' the list keeps that order. For a folder holding a.txt, b.docx and c.jpg, with no
        ' Word.Application key registered, the list holds only a.txt.
        For Each fileInpath As String In files
            oInfo = New FileInfo(fileInpath)
            If oInfo IsNot Nothing Then
                If oInfo.Extension.ToString.ToLower() = ".txt" Or oInfo.Extension.ToString.ToLower() = ".rtf" Or oInfo.Extension.ToString.ToLower() = ".bra" Then
                    ' ReDim Preserve grows the array by one slot for each accepted name, so iIndex
                    ' is both the count and the next free index.
                    ReDim Preserve sslo.stringhe(iIndex)
                    sslo.stringhe(iIndex) = oInfo.Name
                    iIndex = iIndex + 1
                ElseIf oInfo.Extension.ToString.ToLower() = ".doc" Or oInfo.Extension.ToString.ToLower() = ".docx" Then
                    If wordInstalled Then
                        ReDim Preserve sslo.stringhe(iIndex)
                        sslo.stringhe(iIndex) = oInfo.Name
                        iIndex = iIndex + 1
                    End If
                ElseIf oInfo.Extension.ToString.ToLower = ".pdf" Then
                    ReDim Preserve sslo.stringhe(iIndex)
                    sslo.stringhe(iIndex) = oInfo.Name
                    iIndex = iIndex + 1
                End If
            End If
        Next


        ' An iIndex of 0 means no file matched an accepted extension; the message reports that
        ' case and nothing is opened.
        If iIndex > 0 Then
            sslo.ShowDialog()
            If sslo.escape = True Then
                Return False
            End If
            Dim nomeFondamentaleFile As String = sslo.sResult


            If nomeFondamentaleFile = "" Then
                Return False
            End If
            ' The list holds bare names, so the full path is rebuilt from the folder, and this is
            ' the name the caller keeps.
            Dim nomeCompletoFile As String = gsCartellaDocumenti & "\" & nomeFondamentaleFile
            nomeFileCompleto = nomeCompletoFile


            ext = GetFileExtension(nomeFileCompleto).ToLower

            If ext.ToLower = ".rtf" Then
                Try
                    testo1.LoadFile(nomeCompletoFile, RichTextBoxStreamType.RichText)
                    FileModificato = False
                    ' Bookmarks are read only after LoadFile has succeeded, so a file that fails
                    ' to load leaves the bookmark array as it was.
                    LeggiSegnalibriDaFile(nomeCompletoFile.ToString, segnalibri, NOMEFILE_SEGNALIBRI) 'carica il vettore dei segnalibri associati al file caricato
                    Return True
                Catch ex As Exception
                    messaggio.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
                    messaggio.ShowDialog()
                    Return False
                End Try

            ElseIf ext.ToLower = ".txt" Or ext.ToLower = ".bra" Then
                Try

                    testo1.Text = LeggiTestoSemplice(nomeCompletoFile.ToString)
                    FileModificato = False
                    LeggiSegnalibriDaFile(nomeCompletoFile.ToString, segnalibri, NOMEFILE_SEGNALIBRI) 'carica il vettore dei segnalibri associati al file caricato
                    Return True
                Catch ex As Exception
                    messaggio.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
                    messaggio.ShowDialog()
                    Return False
                End Try
            ElseIf ext.ToLower() = ".pdf" Then
                Try

                    ' useScanner decides whether OCR is offered; without it the PDF always goes
                    ' through openPDFWithPDFService.
                    If useScanner Then
                        ' chiedo cosa fare con il PDF
                        Dim sslo2 As New SelezionaStringaInLista
                        sslo2.sLabel = "Come vuoi leggere il PDF?: "
                        Dim stringhe As New Generic.List(Of String)
                        stringhe.Add("Riconosci con FineReader ed estrai il testo")
                        stringhe.Add("Solo estrazione del testo")
                        sslo2.stringhe = stringhe.ToArray
                        sslo2.ShowDialog()
                        If sslo2.escape Then
                            Return False
                        End If


                        ' The second entry, plain text extraction, goes to openPDFWithPDFService
                        ' and jumps past the OCR call to the shared reading step. The first entry
                        ' runs OCR.
                        If sslo2.iResult = 1 Then
                            openPDFWithPDFService(nomeFileCompleto)
                            GoTo saltaControlloPDF
                        End If


                        ' The wait message goes into the box and to BrailleOutString and
                        ' SayString. DoEvents lets the box repaint before the long OCR call holds
                        ' the thread.
                        testo1.Text = gsMsg_ConversioneInCorsoAttendere
                        BrailleOutString(gsMsg_ConversioneInCorsoAttendere, Len(gsMsg_ConversioneInCorsoAttendere), False, 0, -1, -1)
                        SayString(gsMsg_ConversioneInCorsoAttendere, 1)
                        Application.DoEvents()
                        ' A result above 0 is treated as failure: a message is shown and False is
                        ' returned, with the caller's name still set to the .pdf path.
                        If FineReaderOcr.ProcessImage(nomeFileCompleto, False) > 0 Then 'Completamente Silenzioso solo message box in caso di errore
                            Dim internalMess As New Messaggio
                            internalMess.sLabel = gsMsg_ErroreDuranteElaborazione
                            internalMess.ShowDialog
                            Return False
                        End If
                    Else
                        openPDFWithPDFService(nomeFileCompleto)
                    End If

saltaControlloPDF:


                    ' Every path that reaches here reads a text file with the PDF's base name in
                    ' the same folder; for example, C:\Doc\report.pdf becomes C:\Doc\report.txt.
                    ' The caller keeps the .txt name, so later saves write the text file rather
                    ' than the PDF.
                    nomeFileCompleto = Path.ChangeExtension(nomeFileCompleto, ".txt")

                    ' This read runs whatever openPDFWithPDFService returned. If the .txt cannot
                    ' be read, the Catch returns False without a message, unlike the other
                    ' branches.
                    testo1.Text = LeggiTestoSemplice(nomeFileCompleto.ToString)

                    FileModificato = False
                    LeggiSegnalibriDaFile(nomeFileCompleto.ToString, segnalibri, NOMEFILE_SEGNALIBRI) 'carica il vettore dei segnalibri associati al file caricato
                    testo1.Focus()
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            ElseIf ext.ToLower = ".doc" Or ext.ToLower = ".docx" Then 'solo se WORD è installato
                If wordInstalled Then
                    Try
                        testo1.Text = gsMsg_ConversioneInCorsoAttendere
                        BrailleOutString(gsMsg_ConversioneInCorsoAttendere, Len(gsMsg_ConversioneInCorsoAttendere), False, 0, -1, -1)
                        SayString(gsMsg_ConversioneInCorsoAttendere, 1)
                        Application.DoEvents()
                        Dim strOut As String = ""
                        ' strOut receives the extracted text, and the box shows the wait message
                        ' until it is replaced here.
                        GetTextFromDocOrDocxFile(nomeFileCompleto, strOut)
                        testo1.Text = strOut
                        FileModificato = False
                        ' Bookmarks are looked up under the .doc/.docx path itself, and the caller
                        ' keeps that path as the document name.
                        LeggiSegnalibriDaFile(nomeCompletoFile.ToString, segnalibri, NOMEFILE_SEGNALIBRI) 'carica il vettore dei segnalibri associati al file caricato

                        Return True
                    Catch ex As Exception
                        messaggio.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
                        messaggio.ShowDialog()

                        Return False
                    End Try
                Else
                    Return True 'ormai il file word non lo ritrovo qui .....'senza messaggio
                End If
            Else
                messaggio.sLabel = gsMsg_FileFormatoNonGest
                messaggio.ShowDialog()
                Return False
            End If
        Else
            messaggio.sLabel = gsMsg_FileNoFileTxtRtf
            messaggio.ShowDialog()
            Return False
        End If


    End Function
    ''' <summary>
    ''' Looks for a Word.Application key under HKEY_CLASSES_ROOT; a missing key or any registry
    ''' error gives False.
    ''' </summary>
    Public Function CheckIfWORDIsInstalled() As Boolean
        Try
            If Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("Word.Application") Is Nothing Then
                Return (False)
            Else
                Return (True)
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads a path the caller has already chosen, with no save prompt and no file list. It also
    ''' restyles the box with the Lucida console font at giCharSize and with the giColoreTesto and
    ''' giColoreSfondo colours.
    ''' </summary>
    Public Function ApriDocumentoDaGestioneFile(ByRef testo1 As RichTextBox,
                                             ByRef nomeFileCompleto As String,
                                             ByRef FileModificato As Boolean,
                                             ByRef segnalibri As String()) As Boolean


        Dim messaggio As New Messaggio
        Dim ext As String = "" 'estensione file selezionato
        'nome completo già passato perché già fatta richiesta in gestione documenti
        ext = IO.Path.GetExtension(nomeFileCompleto)


        If ext.ToLower = ".rtf" Then
            Try
                testo1.LoadFile(nomeFileCompleto, RichTextBoxStreamType.RichText)
                ' Selecting everything before setting the Selection properties replaces the fonts
                ' and colours stored in the RTF across the whole text; DeselectAll then drops the
                ' selection.
                testo1.SelectAll()
                testo1.SelectionFont = New Font("Lucida console", giCharSize, FontStyle.Regular)
                testo1.SelectionBackColor = giColoreSfondo
                testo1.SelectionColor = giColoreTesto
                testo1.DeselectAll()

                FileModificato = False
                LeggiSegnalibriDaFile(nomeFileCompleto.ToString, segnalibri, NOMEFILE_SEGNALIBRI) 'carica il vettore dei segnalibri associati al file caricato
                Return True
            Catch ex As Exception
                messaggio.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
                messaggio.ShowDialog()

                Return False
            End Try

        ElseIf ext.ToLower = ".txt" Or ext.ToLower = ".bra" Then
            Try

                testo1.Text = LeggiTestoSemplice(nomeFileCompleto.ToString)
                ' Plain text carries no per-character formatting, so the control-wide Font and
                ' colours are set instead of the selection ones.
                testo1.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                testo1.ForeColor = giColoreTesto
                testo1.BackColor = giColoreSfondo
                FileModificato = False
                LeggiSegnalibriDaFile(nomeFileCompleto.ToString, segnalibri, NOMEFILE_SEGNALIBRI) 'carica il vettore dei segnalibri associati al file caricato
                Return True
            Catch ex As Exception
                messaggio.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
                messaggio.ShowDialog()

                Return False
            End Try
        ElseIf ext.ToLower = ".doc" Or ext.ToLower = ".docx" Then 'solo se WORD è installato

            ' CheckIfWORDIsInstalled runs on every call here, and when it gives False the call
            ' returns False with no message.
            If CheckIfWORDIsInstalled() Then

                Try
                    testo1.Text = gsMsg_ConversioneInCorsoAttendere
                    BrailleOutString(gsMsg_ConversioneInCorsoAttendere, Len(gsMsg_ConversioneInCorsoAttendere), False, 0, -1, -1)
                    SayString(gsMsg_ConversioneInCorsoAttendere, 1)
                    Application.DoEvents()
                    Dim strOut As String = ""
                    GetTextFromDocOrDocxFile(nomeFileCompleto, strOut)
                    testo1.Text = strOut
                    FileModificato = False
                    LeggiSegnalibriDaFile(nomeFileCompleto.ToString, segnalibri, NOMEFILE_SEGNALIBRI) 'carica il vettore dei segnalibri associati al file caricato
                    Return True

                Catch ex As Exception
                    messaggio.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
                    messaggio.ShowDialog()

                    Return False
                End Try
            Else
                Return False
            End If
        ElseIf ext.ToLower() = ".pdf" Then
            Try


                ' The PDF handling matches ApriDocumento's: OCR or text extraction, then the .txt
                ' with the same base name is read and becomes the caller's name.
                If useScanner Then


                    ' chiedo cosa fare con il PDF
                    Dim sslo2 As New SelezionaStringaInLista
                    sslo2.sLabel = "Come vuoi leggere il PDF?: "
                    Dim stringhe As New Generic.List(Of String)
                    stringhe.Add("Riconosci con FineReader ed estrai il testo")
                    stringhe.Add("Solo estrazione del testo")
                    sslo2.stringhe = stringhe.ToArray
                    sslo2.ShowDialog()
                    If sslo2.escape Then
                        Return False
                    End If

                    If sslo2.iResult = 1 Then
                        openPDFWithPDFService(nomeFileCompleto)
                        GoTo saltaControlloPDF
                    End If

                    testo1.Text = gsMsg_ConversioneInCorsoAttendere
                    BrailleOutString(gsMsg_ConversioneInCorsoAttendere, Len(gsMsg_ConversioneInCorsoAttendere), False, 0, -1, -1)
                    SayString(gsMsg_ConversioneInCorsoAttendere, 1)
                    Application.DoEvents()
                    If FineReaderOcr.ProcessImage(nomeFileCompleto, False) > 0 Then 'Completamente Silenzioso solo message box in caso di errore
                        Dim internalMess As New Messaggio
                        internalMess.sLabel = gsMsg_ErroreDuranteElaborazione
                        internalMess.ShowDialog
                        Return False
                    End If

                Else

                    openPDFWithPDFService(nomeFileCompleto)
                End If

saltaControlloPDF:


                nomeFileCompleto = Path.ChangeExtension(nomeFileCompleto, ".txt")

                testo1.Text = LeggiTestoSemplice(nomeFileCompleto.ToString)

                FileModificato = False
                LeggiSegnalibriDaFile(nomeFileCompleto.ToString, segnalibri, NOMEFILE_SEGNALIBRI) 'carica il vettore dei segnalibri associati al file caricato
                testo1.Focus()
                Return True
            Catch ex As Exception
                Return False
            End Try

        Else
            messaggio.sLabel = gsMsg_FileFormatoNonGest
            messaggio.ShowDialog()
            Return False
        End If

    End Function


    ''' <summary>
    ''' Saves under the current name, or asks for one when there is none. A copy of the name is
    ''' passed in, so the caller's value changes only once the outcome is known.
    ''' </summary>
    Public Function SalvaDocumento(
         ByRef testo1 As RichTextBox,
         ByRef nomeFileCompleto As String,
         ByRef FileModificato As Boolean,
         ByVal segnalibri As String()) As Boolean
        Dim esito As Boolean
        'salva rtb su file
        Dim nomeFileCompletoTemp As String = nomeFileCompleto

        If nomeFileCompleto = "" Then
            esito = SalvaFileConNomeDaRTBox(testo1, nomeFileCompletoTemp, segnalibri)
        Else
            esito = SalvaFileDaRTBox(testo1, nomeFileCompletoTemp, segnalibri)
        End If


        ' On success the caller gets the final name, which the save-as path may have just built,
        ' and the modified flag is cleared. On failure the name is emptied, so the next save asks
        ' for a name, and the modified flag is left as it was.
        If esito Then
            nomeFileCompleto = nomeFileCompletoTemp
            FileModificato = False
            Return True
        Else
            nomeFileCompleto = ""
            Return False
        End If

    End Function


    ''' <summary>
    ''' Always asks for a new name and format, even when the document already has one. The outcome
    ''' is handled as in SalvaDocumento, so a cancel also empties the caller's name.
    ''' </summary>
    Public Function SalvaDocumentoConNome(
         ByRef testo1 As RichTextBox,
         ByRef nomeFileCompleto As String,
         ByRef FileModificato As Boolean,
         ByVal segnalibri As String()) As Boolean
        Dim esito As Boolean
        'salva rtb su file
        Dim nomeFileCompletoTemp As String = nomeFileCompleto

        esito = SalvaFileConNomeDaRTBox(testo1, nomeFileCompletoTemp, segnalibri)
        If esito Then
            nomeFileCompleto = nomeFileCompletoTemp
            FileModificato = False
            Return True
        Else
            nomeFileCompleto = ""
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same ask-to-save test and end state as NuovoDocumento, except that the box does not take the
    ''' focus.
    ''' </summary>
    Public Sub ChiudiDocumento(
        ByRef testo1 As RichTextBox,
        ByRef nomeFileCompleto As String,
        ByRef FileModificato As Boolean,
        ByVal segnalibri As String())

        If (testo1.Text <> "" And nomeFileCompleto = "" Or FileModificato = True) Then                           'modifica gestita per controllare anche i nuovi documenti puliti
            Dim sn As New SiNo
            sn.sLabel = gsMsg_FileNonSalvatoSalvare
            sn.ShowDialog()
            If sn.sResult = gsMsg_Si Then

                Dim sNomeFileTempComodo As String = ""
                Dim bSalvato As Boolean

                If nomeFileCompleto = "" Then
                    bSalvato = SalvaFileConNomeDaRTBox(testo1, sNomeFileTempComodo, segnalibri)
                Else


                    bSalvato = SalvaFileDaRTBox(testo1, nomeFileCompleto, segnalibri)

                End If
                ' As in NuovoDocumento, only a document that was saved is cleared.
                If bSalvato Then
                    testo1.Clear()
                    testo1.Visible = True
                End If
            Else
                testo1.Clear()
                testo1.Visible = True
            End If
        Else
            testo1.Clear()
            testo1.Visible = True

        End If

        nomeFileCompleto = "" 'nome completo (dir.+file+estensione)
        FileModificato = False
    End Sub


    ''' <summary>
    ''' The storage format follows the extension of the given name. .rtf keeps formatting, while
    ''' .txt and .bra are written as plain text. Any other extension writes nothing and, like a
    ''' failed write, returns False.
    ''' </summary>
    Public Function SalvaFileDaRTBox(RtfTesto As RichTextBox, nomefilecompleto As String, segnalibri As String()) As Boolean

        ' GetFileExtension already lowers the extension, so ".RTF" and ".rtf" choose the same
        ' branch.
        Dim Estensione As String = GetFileExtension(nomefilecompleto)
        Dim messaggio As New Messaggio
        If Estensione.ToLower = ".rtf" Then
            Try
                RtfTesto.SaveFile(nomefilecompleto, RichTextBoxStreamType.RichText)

                ' Bookmarks are written only after the text was stored, so a failed text write
                ' saves no bookmarks. A bookmark failure still shows an error and returns False,
                ' although the text file has already been written.
                SalvaSegnalibri(nomefilecompleto, segnalibri, NOMEFILE_SEGNALIBRI)
            Catch ex As Exception
                messaggio.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
                messaggio.ShowDialog()
                Return False
            End Try
        ElseIf Estensione.ToLower = ".txt" Or Estensione.ToLower = ".bra" Then
            Try
                ScriviTestoSemplice(nomefilecompleto, RtfTesto.Text)
                SalvaSegnalibri(nomefilecompleto, segnalibri, NOMEFILE_SEGNALIBRI)
            Catch ex As Exception
                messaggio.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
                messaggio.ShowDialog()
                Return False
            End Try
        Else
            messaggio.sLabel = gsMsg_FileFormatoNonGest
            messaggio.ShowDialog()
            Return False
        End If
        ' The confirmation uses GetFileName, so it names the file without its folder or extension.
        messaggio.sLabel = gsMsg_FileSpazio & GetFileName(nomefilecompleto) & gsMsg_FileSalvato
        messaggio.ShowDialog()
        Return True
    End Function


    ''' <summary>
    ''' Asks for a bare name and a format, builds gsCartellaDocumenti\name+extension, confirms any
    ''' overwrite, and then writes the text followed by the bookmarks.
    ''' </summary>
    Public Function SalvaFileConNomeDaRTBox(RtfTesto As RichTextBox, ByRef nomefilecompleto As String, segnalibri As String()) As Boolean
        ' Cleared first, so cancelling the name prompt, entering an invalid name or escaping the
        ' format list hands back "".
        nomefilecompleto = ""
        Dim finestra As New Winlucy.Dialogs.WinlucyRichiediStringa(gsMsg_FileNomeDoc, "")
        Dim messaggio As New Messaggio
        finestra.Text = gsMsg_FileSalvaCome
        finestra.ShowDialog()

        If finestra.DialogResult = DialogResult.Cancel Then
            Return False
        End If
        Dim nomeFile As String = ""
        Dim Estenzione As String = ""
        nomeFile = finestra.value        'nome file senza estensione e senza cartella
        ' isValidFileName rejects only empty text and a few separator and wildcard characters. A
        ' name such as "nota.bak" passes and gets the chosen extension appended, giving
        ' "nota.bak.txt".
        If isValidFileName(nomeFile) Then
            Dim sslo As New SelezionaStringaInLista
            sslo.sLabel = gsMsg_FileSelFormato
            Dim iIndex As Integer = 0
            For Each s As String In FormatiFileSalvataggioEditor
                ReDim Preserve sslo.stringhe(iIndex)
                sslo.stringhe(iIndex) = s
                iIndex = iIndex + 1
            Next
            sslo.ShowDialog()
            If sslo.escape Then Return False
            ' The chosen entry is appended as it is, so FormatiFileSalvataggioEditor entries need
            ' the leading dot, as in ".txt". An entry other than .txt, .bra or .rtf returns False
            ' without writing.
            Dim sEstensione As String = sslo.sResult
            ' From here this path stays in nomefilecompleto even if the write below fails.
            nomefilecompleto = gsCartellaDocumenti & "\" & nomeFile & sEstensione  'estensione cartella e nome


            If IO.File.Exists(nomefilecompleto) Then
                Dim sno As New SiNo
                sno.sLabel = gsMsg_FileEsistenteSovr
                sno.ShowDialog()
                ' Any answer other than gsMsg_Si returns False and leaves the existing file as it
                ' was.
                If sno.sResult = gsMsg_Si Then
                    Try
                        If sEstensione.ToLower = ".txt" Or sEstensione.ToLower = ".bra" Then

                            ScriviTestoSemplice(nomefilecompleto, RtfTesto.Text)

                        ElseIf sEstensione.ToLower = ".rtf" Then

                            RtfTesto.SaveFile(nomefilecompleto, RichTextBoxStreamType.RichText)

                        Else

                            Return False
                        End If

                        SalvaSegnalibri(nomefilecompleto, segnalibri, NOMEFILE_SEGNALIBRI)

                    Catch ex As Exception


                        messaggio.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
                        messaggio.ShowDialog()

                        Return False
                    End Try
                    ' This message names the file as typed, while the new-file message below uses
                    ' GetFileName; for a name without dots both read the same.
                    messaggio.sLabel = gsMsg_FileSpazio & nomeFile & gsMsg_FileSalvato
                    messaggio.ShowDialog()
                    Return True
                Else
                    Return False
                End If

            End If
            ' Reached only when no file with this path exists, so the write creates it without
            ' asking.
            Try
                If sEstensione.ToLower = ".txt" Or sEstensione.ToLower = ".bra" Then

                    ScriviTestoSemplice(nomefilecompleto, RtfTesto.Text)

                ElseIf sEstensione.ToLower = ".rtf" Then

                    RtfTesto.SaveFile(nomefilecompleto, RichTextBoxStreamType.RichText)

                Else

                    Return False
                End If

                SalvaSegnalibri(nomefilecompleto, segnalibri, NOMEFILE_SEGNALIBRI)
            Catch ex As Exception


                messaggio.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
                messaggio.ShowDialog()

                Return False
            End Try
            messaggio.sLabel = gsMsg_FileSpazio & GetFileName(nomefilecompleto) & gsMsg_FileSalvato
            messaggio.ShowDialog()
            Return True
        Else
            messaggio.sLabel = gsMsg_FileNomeNonValido
            messaggio.ShowDialog()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Rejects an empty name and any of : * ? / \ | &lt; &gt; and the double quote, which is
    ''' written doubled inside the VB literal. For example, "nota 1" passes, while "a/b" and "x?"
    ''' fail.
    ''' </summary>
    Public Function isValidFileName(s As String) As Boolean

        If s = "" Then
            Return False
        End If
        If s.IndexOfAny(":*?/\|<>""".ToCharArray) <> -1 Then
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Takes the part after the last backslash (or slash, the separator of the paths the system
    ''' gives back on Linux) and cuts it at its first dot. For example, "C:\Doc\nota.txt" gives
    ''' "nota" and "C:\Doc\a.b.txt" gives "a".
    ''' </summary>
    Public Function GetFileName(s As String) As String 'ritorna il nome del file senza estensione e senza cartella
        If s = "" Then
            Return ""
        End If
        ' Forward slashes are turned into backslashes first, so a single scan for "\" covers both
        ' separators.
        s = s.Replace("/", "\")
        Dim pos As Integer = 1
        Dim pos2 As Integer = InStr(pos, s, "\", CompareMethod.Text)
        ' After the loop, pos is one past the last backslash, or 1 when there is none, so Mid
        ' returns only the last part of the path.
        Do While (pos2 <> 0)
            pos = pos2 + 1
            pos2 = InStr(pos, s, "\", CompareMethod.Text)
        Loop
        Dim ret As String = Mid(s, pos)
        ' pos3 is the first dot in the last part, and everything from it onward is cut, so
        ' "a.b.txt" keeps "a".
        Dim pos3 As Integer = InStr(1, ret, ".", CompareMethod.Text)
        ret = Mid(ret, 1, pos3 - 1)
        Return ret
    End Function
    ''' <summary>
    ''' Path.GetExtension keeps the dot and gives "" when there is no extension; "C:\Doc\Nota.TXT"
    ''' gives ".txt".
    ''' </summary>
    Public Function GetFileExtension(s As String) As String 'ritorna l'estensione di un file a partire dal nome file completo
        Return IO.Path.GetExtension(s).ToLower

    End Function
    ''' <summary>
    ''' Returns the text up to and including the last backslash. "C:\Doc\nota.txt" has backslashes
    ''' at 3 and 7, so pos ends at 8 and the result is "C:\Doc\". Only backslashes count here,
    ''' unlike in GetFileName.
    ''' </summary>
    Public Function GetFileDir(s As String) As String 'ritorna la cartella di un file a partire dal nome file completo
        If s = "" Then
            Return ""

        End If
        Dim pos As Integer = 1
        Dim pos2 As Integer = InStr(pos, s, "\", CompareMethod.Text)
        Do While (pos2 <> 0)
            pos = pos2 + 1
            pos2 = InStr(pos, s, "\", CompareMethod.Text)

        Loop
        ' A path with no backslash leaves pos at 1, and one whose only backslash is its first
        ' character leaves it at 2; both give "". So "nota.txt" and "\nota.txt" both return "".
        If pos - 1 > 1 Then
            Return Mid(s, 1, pos - 1)
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Returns True when the folder already exists or was created, and False only when
    ''' CreateDirectory throws.
    ''' </summary>
    Public Function CreateFolder(sNomeCartella As String) As Boolean
        'crea cartella
        If Directory.Exists(sNomeCartella) = False Then  'se non esiste la crea
            Try
                Directory.CreateDirectory(sNomeCartella)
            Catch ex As Exception
                Return False
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' Lowers s and removes every character the platform reports as invalid in a file name or a
    ''' path; "Rep/2.TXT" becomes "rep2.txt". If anything throws, s is left unchanged, because it is
    ''' assigned only at the end.
    ''' </summary>
    Public Sub ReplaceWrongCharsOnFileName(ByRef s As String)


        Try


            Dim invalidChars() As Char = IO.Path.GetInvalidFileNameChars
            Dim invalidPathChars() As Char = IO.Path.GetInvalidPathChars

            Dim sOut As String = LCase(s)
            For Each c As Char In invalidChars
                sOut = sOut.Replace(c, "")
            Next
            For Each c As Char In invalidPathChars
                sOut = sOut.Replace(c, "")
            Next

            s = sOut

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Lets the user delete a .txt, .rtf or .bra file from gsCartellaDocumenti, other than the open
    ''' one. Unlike ApriDocumento, it does not list .doc, .docx or .pdf files.
    ''' </summary>
    Public Function EliminaDocumento(nomeCompletoFileAperto As String) As Boolean
        Dim messaggio As New Messaggio

        Dim files() As String = Directory.GetFiles(gsCartellaDocumenti)
        Dim oInfo As FileInfo

        Dim sslo As New SelezionaStringaInLista
        sslo.sLabel = gsMsg_FileSel
        Dim iIndex As Integer = 0
        For Each fileInpath As String In files
            oInfo = New FileInfo(fileInpath)
            If oInfo IsNot Nothing And (oInfo.Extension.ToString.ToLower() = ".txt" Or oInfo.Extension.ToString.ToLower() = ".rtf" Or oInfo.Extension.ToString.ToLower() = ".bra") Then
                ReDim Preserve sslo.stringhe(iIndex)
                sslo.stringhe(iIndex) = oInfo.Name
                iIndex = iIndex + 1
            End If
        Next


        If iIndex > 0 Then
            sslo.ShowDialog()
            If sslo.escape Then Return False
            Dim sFileSel As String = sslo.sResult
            If sFileSel = "" Then Return False
            Dim nomecompletofile As String = gsCartellaDocumenti & "\" & sFileSel
            ' The open document is compared as an exact string with a path built the same way as
            ' in ApriDocumento: the folder, "\" and the listed name.
            If nomeCompletoFileAperto = nomecompletofile Then
                messaggio.sLabel = gsMsg_FileNonPuoiCancDocAp
                messaggio.ShowDialog()
                Return False
            Else
                Dim sno As New SiNo
                sno.sLabel = gsMsg_FileCancellare & sFileSel & "?"
                sno.ShowDialog()

                ' Declining returns True without deleting, so True here means no error rather than
                ' a deletion.
                If sno.sResult <> gsMsg_Si Then
                    Return True
                End If

            End If

            Try
                IO.File.Delete(nomecompletofile)
                messaggio.sLabel = gsMsg_FileEliminato
                messaggio.ShowDialog()
                Return (True)
            Catch ex As Exception
                messaggio.sLabel = gsMsg_FileImpossibileEliminare & sFileSel & "."
                messaggio.ShowDialog()

                Return (False)
            End Try

        Else
            messaggio.sLabel = gsMsg_FileNoFileTxtRtf
            messaggio.ShowDialog()

            Return False
        End If

    End Function

    ''' <summary>
    ''' Adds up the byte lengths of the files in DirPath and, unless told not to, of every subfolder
    ''' by recursion. An error stops the count for the folder where it happens but keeps what was
    ''' already added, and a missing DirPath gives 0. Errors in a subfolder are caught inside its
    ''' own call, so the parent keeps going.
    ''' </summary>
    Public Function GetFolderSize(ByVal DirPath As String,
        Optional ByVal IncludeSubFolders As Boolean = True) As Long
        ' Return the directory's size (in bytes) 
        Dim TotalSize As Long = 0
        Dim oDir_info As New System.IO.DirectoryInfo(DirPath)

        Try
            ' enumerate the files, adding to the total size
            For Each file_info As System.IO.FileInfo In oDir_info.GetFiles()
                TotalSize += file_info.Length
            Next file_info

            ' process subdirectories if requested
            If IncludeSubFolders Then
                ' enumerate all subdirectories, calling this routine as necessary
                For Each dir_info As System.IO.DirectoryInfo In oDir_info.GetDirectories
                    TotalSize += GetFolderSize(
                        dir_info.FullName, True)
                Next dir_info
            End If
        Catch ex As Exception
            ' swallow, most-probably access error as the reason for failure
        End Try

        Return TotalSize
    End Function

    ''' <summary>
    ''' Returns the file's lines as an array, or Nothing when the file is missing, cannot be read or
    ''' is empty, since the array is created only with the first line. ReadLine strips the line
    ''' ends, and StreamReader decodes as UTF-8 unless a byte-order mark says otherwise.
    ''' </summary>
    Public Function ReadArrayListFromTxtFile(sNomeFile As String) As String()
        Try
            If IO.File.Exists(sNomeFile) Then

                Dim objFilereader As New IO.StreamReader(sNomeFile)
                Dim sTxt As String = ""
                Dim arrText() As String = Nothing
                Dim i As Integer = 0
                Do
                    sTxt = objFilereader.ReadLine()
                    If sTxt IsNot Nothing Then
                        ' i gives each line read its own slot; it also steps once for the final
                        ' Nothing, which is never stored.
                        ReDim Preserve arrText(i)
                        arrText(i) = sTxt
                    End If
                    i += 1

                Loop Until sTxt Is Nothing
                objFilereader.Close()
                Return (arrText)
            Else
                Return (Nothing)
            End If
        Catch ex As Exception
            Return (Nothing)
        End Try

    End Function
    ''' <summary>
    ''' Writes one line per element, creating or overwriting the file in StreamWriter's default
    ''' UTF-8. A Nothing array throws inside the Try and gives False, and a Nothing element writes
    ''' an empty line.
    ''' </summary>
    Public Function SaveArrayList2TxtFile(sNomeFile As String, arrText As String()) As Boolean
        Try


            Dim objFilereader As New IO.StreamWriter(sNomeFile)
            For Each sTxt As String In arrText
                objFilereader.WriteLine(sTxt)
            Next
            objFilereader.Close()
            Return (True)
        Catch ex As Exception
            Return (False)
        End Try

    End Function

    ''' <summary>
    ''' Unlike the array version, the final Nothing from ReadLine is added before the loop tests it,
    ''' so the list always ends with one Nothing item. A two-line file gives three items, and an
    ''' empty file gives one.
    ''' </summary>
    Public Function ReadArrayListFromTxtFileAL(sNomeFile As String) As ArrayList
        Try
            If IO.File.Exists(sNomeFile) Then
                Dim objFilereader As New IO.StreamReader(sNomeFile)
                Dim sTxt As String = ""
                Dim arrText As New ArrayList
                Do
                    sTxt = objFilereader.ReadLine()
                    arrText.Add(sTxt)
                Loop Until sTxt Is Nothing
                objFilereader.Close()
                Return (arrText)
            Else
                Return (Nothing)
            End If
        Catch ex As Exception
            Return (Nothing)
        End Try

    End Function
    ''' <summary>
    ''' Each item is cast to String as it is written, so an item that is not a string ends in False.
    ''' Writing back a list read by ReadArrayListFromTxtFileAL adds an empty last line, from its
    ''' trailing Nothing.
    ''' </summary>
    Public Function SaveArrayList2TxtFileAL(sNomeFile As String, arrText As ArrayList) As Boolean

        Try
            Dim objFilereader As New IO.StreamWriter(sNomeFile)
            For Each sTxt As String In arrText
                objFilereader.WriteLine(sTxt)
            Next
            objFilereader.Close()
            Return (True)
        Catch ex As Exception
            Return (False)
        End Try

    End Function


    ''' <summary>
    ''' Tries to open the file for reading and writing with no sharing; any failure, including a
    ''' permissions error, counts as in use. A missing file returns False.
    ''' </summary>
    Public Function FileInUse(sFileName As String) As Boolean
        Dim r As Boolean = False
        If IO.File.Exists(sFileName) Then
            Try
                Using str As New FileStream( _
                    sFileName, FileMode.Open, _
                    FileAccess.ReadWrite, FileShare.None)

                End Using
            Catch
                r = True
            End Try
        End If
        Return r
    End Function

    ''' <summary>
    ''' Writes s followed by a line break, overwriting any existing file. The Finally closes the
    ''' writer a second time, which a StreamWriter accepts after the first Close.
    ''' </summary>
    Public Function SaveString2TmpPlainTextFile(sNomeFile As String, s As String) As Boolean

        Dim objFilereader As IO.StreamWriter = Nothing
        Try
            objFilereader = New IO.StreamWriter(sNomeFile)
            objFilereader.WriteLine(s)
            objFilereader.Close()
            Return (True)
        Catch ex As Exception
            Return (False)
        Finally
            If objFilereader IsNot Nothing Then
                objFilereader.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' A .txt or .bra document as RichTextBox's PlainText reads it on .NET: whole, in the system's
    ''' default encoding. Mono's LoadFile drops the last line break.
    ''' </summary>
    Public Function LeggiTestoSemplice(sNomeFile As String) As String
        ' ReadAllText still follows a byte-order mark at the start of the file over the encoding
        ' it is given.
        Return IO.File.ReadAllText(sNomeFile, System.Text.Encoding.Default)
    End Function

    ''' <summary>
    ''' Writes s as RichTextBox's PlainText does on .NET, in the system's default encoding. Mono's
    ''' SaveFile writes ASCII and breaks the lines where the screen wraps them.
    ''' </summary>
    Public Sub ScriviTestoSemplice(sNomeFile As String, s As String)
        ' GetBytes adds no byte-order mark, and WriteAllBytes creates or overwrites the file.
        IO.File.WriteAllBytes(sNomeFile, System.Text.Encoding.Default.GetBytes(s))
    End Sub

    ''' <summary>
    ''' Reads the whole file as UTF-7 into s and reports a read error as False instead of throwing
    ''' it.
    ''' </summary>
    Public Function LoadTmpPlainTextFile2String(sNomeFile As String, ByRef s As String) As Boolean

        Try
            s = IO.File.ReadAllText(sNomeFile, System.Text.Encoding.UTF7)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Matches the end of the last path part without regard to case, so "C:\Music\Song.MP3" is
    ''' True. .mid and .midi are checked separately because neither ends with the other.
    ''' </summary>
    Function isAnAudioFileName(sFileName As String) As Boolean
        Dim fullFilenameName As String = FileIO.FileSystem.GetName(sFileName)
        If fullFilenameName.ToLower.EndsWith(".mp3") Or fullFilenameName.ToLower.EndsWith(".wma") Or fullFilenameName.ToLower.EndsWith(".mid") Or fullFilenameName.ToLower.EndsWith(".midi") Or fullFilenameName.ToLower.EndsWith(".wave") Or fullFilenameName.ToLower.EndsWith(".wav") Then
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Same check as isAnAudioFileName, over the listed picture extensions; "scan.TIFF" is True and
    ''' "scan.tif.bak" is False.
    ''' </summary>
    Function isAPictureFileName(sFileName As String) As Boolean
        Dim fullFilenameName As String = FileIO.FileSystem.GetName(sFileName)
        If fullFilenameName.ToLower.EndsWith(".jpg") Or fullFilenameName.ToLower.EndsWith(".jpeg") Or fullFilenameName.ToLower.EndsWith(".bmp") Or fullFilenameName.ToLower.EndsWith(".png") Or fullFilenameName.ToLower.EndsWith(".gif") Or fullFilenameName.ToLower.EndsWith(".tif") Or fullFilenameName.ToLower.EndsWith(".tiff") Or fullFilenameName.ToLower.EndsWith(".jpe") Or fullFilenameName.ToLower.EndsWith(".jfif") Or fullFilenameName.ToLower.EndsWith(".dib") Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Empties the user's internet cache folder and then the cookies folder. In each, every
    ''' top-level subfolder is deleted with its contents, then every top-level file that FileInUse
    ''' does not report. Each item that fails is skipped on its own, but a failure while listing a
    ''' folder ends the whole routine, including the cookies part if it happens first.
    ''' </summary>
    Public Sub DeleteTemporaryInternetFiles()
        Try
            Dim dirPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.InternetCache)

            Dim folders As ObjectModel.ReadOnlyCollection(Of String) = FileIO.FileSystem.GetDirectories(dirPath, FileIO.SearchOption.SearchTopLevelOnly, "*.*")

            For Each folder As String In folders
                If (IO.Directory.Exists(folder)) Then
                    Try
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Catch ex As Exception
                        'Can't access some files or folders.
                    End Try
                End If
            Next

            Dim files As ObjectModel.ReadOnlyCollection(Of String) = FileIO.FileSystem.GetFiles(dirPath, FileIO.SearchOption.SearchTopLevelOnly, "*.*")

            For Each file As String In files
                ' FileInUse is checked first, so locked files are skipped before a delete is
                ' tried.
                If (IO.File.Exists(file) = True) And (FileInUse(file) = False) Then
                    Try
                        My.Computer.FileSystem.DeleteFile(file)
                    Catch ex As Exception
                        'Can't access some files or folders.
                    End Try
                End If
            Next

            dirPath = System.Environment.GetFolderPath(Environment.SpecialFolder.Cookies)

            folders = FileIO.FileSystem.GetDirectories(dirPath, FileIO.SearchOption.SearchTopLevelOnly, "*.*")

            For Each folder As String In folders
                If (IO.Directory.Exists(folder)) Then
                    Try
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Catch ex As Exception
                        'Can't access some files or folders.
                    End Try
                End If
            Next

            files = FileIO.FileSystem.GetFiles(dirPath, FileIO.SearchOption.SearchTopLevelOnly, "*.*")

            For Each file As String In files
                If (IO.File.Exists(file) = True) And (FileInUse(file) = False) Then
                    Try
                        My.Computer.FileSystem.DeleteFile(file)
                    Catch ex As Exception
                        'Can't access some files or folders.
                    End Try
                End If
            Next
        Catch ex As Exception
            'Can't access some files or folders.
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the folder in CARTELLA_GAZZETTINO itself, together with everything in it, and does
    ''' nothing when the folder is absent; errors are ignored.
    ''' </summary>
    Public Sub DeleteTemporaryGazzettinoFiles()
        Try

            If IO.Directory.Exists(CARTELLA_GAZZETTINO) Then
                Try
                    My.Computer.FileSystem.DeleteDirectory(CARTELLA_GAZZETTINO, FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch ex As Exception
                    'Can't access some files or folders.
                End Try
            End If
        Catch ex As Exception
            'Can't access some files or folders.
        End Try
    End Sub
    ''' <summary>
    ''' Same as DeleteTemporaryGazzettinoFiles, for the folder in CARTELLA_LASTAMPA.
    ''' </summary>
    Public Sub DeleteTemporaryLaStampaFiles()
        Try
            If IO.Directory.Exists(CARTELLA_LASTAMPA) Then
                Try
                    My.Computer.FileSystem.DeleteDirectory(CARTELLA_LASTAMPA, FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch ex As Exception
                    'Can't access some files or folders.
                End Try
            End If
        Catch ex As Exception
            'Can't access some files or folders.
        End Try
    End Sub
    ''' <summary>
    ''' Same as DeleteTemporaryGazzettinoFiles, for the folder in CARTELLA_ADIGE.
    ''' </summary>
    Public Sub DeleteTemporaryLAdigeFiles()
        Try
            If IO.Directory.Exists(CARTELLA_ADIGE) Then
                Try
                    My.Computer.FileSystem.DeleteDirectory(CARTELLA_ADIGE, FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch ex As Exception
                    'Can't access some files or folders.
                End Try
            End If
        Catch ex As Exception
            'Can't access some files or folders.
        End Try
    End Sub


    ''' <summary>
    ''' Same clean-up as DeleteTemporaryInternetFiles, applied to the user's temp folder and then to
    ''' Temp under the system's Windows folder. An error while listing the first folder stops the
    ''' second as well.
    ''' </summary>
    Public Sub DeleteTemporaryWindowsFiles()
        Try
            Dim dirPath As String = System.IO.Path.GetTempPath()

            Dim folders As ObjectModel.ReadOnlyCollection(Of String) = FileIO.FileSystem.GetDirectories(dirPath, FileIO.SearchOption.SearchTopLevelOnly, "*.*")

            For Each folder As String In folders
                If (IO.Directory.Exists(folder)) Then
                    Try
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Catch ex As Exception
                        'Can't access some files or folders.
                    End Try
                End If
            Next

            Dim files As ObjectModel.ReadOnlyCollection(Of String) = FileIO.FileSystem.GetFiles(dirPath, FileIO.SearchOption.SearchTopLevelOnly, "*.*")

            For Each file As String In files
                If (IO.File.Exists(file) = True) And (FileInUse(file) = False) Then
                    Try
                        My.Computer.FileSystem.DeleteFile(file)
                    Catch ex As Exception
                        'Can't access some files or folders.
                    End Try
                End If
            Next

            ' Path.Combine adds the separator, so a Windows folder of C:\Windows gives
            ' C:\Windows\Temp.
            dirPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Windows), "Temp")

            folders = FileIO.FileSystem.GetDirectories(dirPath, FileIO.SearchOption.SearchTopLevelOnly, "*.*")

            For Each folder As String In folders
                If (IO.Directory.Exists(folder)) Then
                    Try
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Catch ex As Exception
                        'Can't access some files or folders.
                    End Try
                End If
            Next

            files = FileIO.FileSystem.GetFiles(dirPath, FileIO.SearchOption.SearchTopLevelOnly, "*.*")

            For Each file As String In files
                If (IO.File.Exists(file) = True) And (FileInUse(file) = False) Then
                    Try
                        My.Computer.FileSystem.DeleteFile(file)
                    Catch ex As Exception
                        'Can't access some files or folders.
                    End Try
                End If
            Next
        Catch ex As Exception
            'Can't access some files or folders.
        End Try
    End Sub


    ''' <summary>
    ''' True only for an existing directory, and an existing file gives False. A path that does not
    ''' exist makes GetAttributes throw, so an error message is shown and False is returned.
    ''' </summary>
    Public Function CheckIfStringIsADirectory(s As String) As Boolean

        Try
            Directory.Exists(s)

            ' The Directory flag is tested with a bitwise And because the attributes combine
            ' several flags, such as Directory together with Hidden.
            If (IO.File.GetAttributes(s) And FileAttributes.Directory) = FileAttributes.Directory Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Dim mess As New Messaggio
            mess.sLabel = gsMsg_ErroreSpazio & ex.Message
            mess.ShowDialog()
            Return False
        End Try


    End Function




    ' The module's name hides System.IO.File: these members hand the calls on to it.
    Public Function Exists(path As String) As Boolean
        Return IO.File.Exists(path)
    End Function

    Public Sub Delete(path As String)
        IO.File.Delete(path)
    End Sub

    ''' <summary>
    ''' With the default overwrite of False, IO.File.Copy throws when dest already exists.
    ''' </summary>
    Public Sub Copy(source As String, dest As String, Optional overwrite As Boolean = False)
        IO.File.Copy(source, dest, overwrite)
    End Sub

    ''' <summary>
    ''' IO.File.Create truncates an existing file, and the caller must dispose of the returned
    ''' stream.
    ''' </summary>
    Public Function Create(path As String) As FileStream
        Return IO.File.Create(path)
    End Function

    ''' <summary>
    ''' Nothing selects the overload without an encoding, which follows a byte-order mark and
    ''' otherwise reads UTF-8; passing Nothing on to the encoding overload would throw.
    ''' </summary>
    Public Function ReadAllText(path As String, Optional encoding As Text.Encoding = Nothing) As String
        Return If(encoding Is Nothing, IO.File.ReadAllText(path), IO.File.ReadAllText(path, encoding))
    End Function

    Public Function ReadAllBytes(path As String) As Byte()
        Return IO.File.ReadAllBytes(path)
    End Function

    Public Sub WriteAllBytes(path As String, bytes As Byte())
        IO.File.WriteAllBytes(path, bytes)
    End Sub

End Module
#End Region
