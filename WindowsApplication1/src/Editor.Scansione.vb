' Scanning and recognition for the editor. Each public routine first acquires a page with
' FineReaderOcr.ScanImage, announcing progress on MessaggioRapido, on Braille and on Speech, and
' maps the scan failure codes 1 to 3 to a message. After a good scan the routine does one of the
' following: recognizes the page and appends its text to TextEditor; writes the image as a JPEG,
' which may also be sent to the shell Print verb; or writes the image as a PDF. The recognizing
' routines record each appended page's starting offset in posizioniInizialiPagineScansionate, and
' the voice-command page navigation reads those offsets to move the caret between pages.
' StartRecognition begins listening for one voice command unless speech recognition is off or
' automatic reading is running.
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.IO
Imports WindowsApplication1.Winlucy.Dialogs
Imports System.Web
Imports WindowsApplication1.Winlucy.GUI


Partial Public Class Editor
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' Re-announces the caret's line. It takes the offset of that line's first character and stores
    ''' the line index in the shared iCurrentVideoLine field. It then sends the row text, cursor and
    ''' highlighted range produced by getCurrentTesto1RowAtScreen to the Braille display and to
    ''' Speech.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()
        Dim nPrimoCarattere As Integer = TextEditor.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = TextEditor.GetLineFromCharIndex(nPrimoCarattere)
        Dim sRiga As String = ""
        Dim nCursore As Integer = 0
        Dim nInizio As Integer = -1
        Dim nFine As Integer = -1
        getCurrentTesto1RowAtScreen(TextEditor, nPrimoCarattere, iCurrentVideoLine, sRiga, nCursore, nInizio, nFine)
        ' nInizio and nFine are offsets in the whole text, so subtracting the row's first offset
        ' makes them row-relative. For example, a row starting at 120 with a range of 125 to 130
        ' is sent as 5 to 10.
        Braille.BrailleOutString(sRiga, Len(sRiga), True, nCursore, nInizio - nPrimoCarattere, nFine - nPrimoCarattere)
        Speech.SayString(sRiga, 1)
    End Sub

#Region "Scanning methods"
    ''' <summary>
    ''' Returns 0 when a page was appended or found blank, and 1 to 3 for scan failures. A positive
    ''' ProcessImage code is returned as it stands, and 1 is returned after an exception.
    ''' bScanningAndRecognitionInProgress is set to False before every return shown here.
    ''' </summary>
    Public Function ScansioneERiconoscimento() As Integer
        Dim nStartingPosition As Integer

        Dim nRes As Integer = 0
        Try


            ' The wait message is shown, brailled and spoken before ScanImage, which does not
            ' return until acquisition ends. DoEvents lets the label paint first.
            MessaggioRapido.Visible = True
            MessaggioRapido.Focus()
            MessaggioRapido.Text = gsMsg_AcquisizioneInCorsoAttendere
            Braille.BrailleOutString(gsMsg_AcquisizioneInCorsoAttendere, Len(gsMsg_AcquisizioneInCorsoAttendere), False, 0, -1, -1)
            Speech.SayString(gsMsg_AcquisizioneInCorsoAttendere, 1)
            Application.DoEvents()


            Dim sNomeFileImmagine As String = ""
            ' The path used by all later steps is whatever ScanImage leaves in sNomeFileImmagine,
            ' which starts empty.
            nRes = FineReaderOcr.ScanImage(sNomeFileImmagine, -1)
            MessaggioRapido.Focus()

            MessaggioRapido.Text = gsMsg_AcquisizioneInCorsoAttendere
            Braille.BrailleOutString(gsMsg_AcquisizioneInCorsoAttendere, Len(gsMsg_AcquisizioneInCorsoAttendere), False, 0, -1, -1)

            Application.DoEvents()
            ' Focus is brought back to this program's window before any result is reported.
            RiportaFocusSuWinLucyConClick()

            ' Only positive codes are treated as scan failures; zero and negative values go on to
            ' recognition.
            If nRes > 0 Then
                '1=scanner inesistente
                '2=scanner esistente e spento
                '3=errore durante la scansione

                Dim sMsg As String = ""
                ' A code outside 1 to 3 leaves sMsg empty, so only the trailing text of the dialog
                ' is shown.
                Select Case nRes
                    Case 1
                        sMsg = gsMenu_ImpostazioniScanner & " " & gsNomeScanner & gsSpazioNonInstallato
                    Case 2
                        sMsg = gsMenu_ImpostazioniScanner & " " & gsNomeScanner & gsSpazioNonCollegato
                    Case 3
                        sMsg = gsErroreScansione & gsNomeScanner
                End Select

                ' On MAESTRO_PLUS or MAESTRO3 the error stays on the non-modal MessaggioRapido and
                ' is spoken. Otherwise a modal Messaggio waits for the user to close it.
                If MAESTRO_PLUS Or MAESTRO3 Then

                    MessaggioRapido.Visible = True
                    MessaggioRapido.Focus()
                    MessaggioRapido.Text = sMsg
                    Braille.BrailleOutString(sMsg, Len(sMsg), False, 0, -1, -1)
                    Speech.SayString(sMsg, 1)
                    Application.DoEvents()
                Else
                    MessaggioRapido.Visible = False
                    Dim msg As New Messaggio
                    msg.sLabel = sMsg & gsMsg_PuntoSpazioPremiInvio
                    msg.ShowDialog()
                End If

                bScanningAndRecognitionInProgress = False
                Return nRes
            Else
                MessaggioRapido.Text = gsMsg_ConversioneInCorsoAttendere
                MessaggioBS(gsMsg_ConversioneInCorsoAttendere, False)
                Application.DoEvents()
                MessaggioRapido.Focus()
                ' The accuracy profile is loaded into Engine before every ProcessImage call, both
                ' here and in RiconoscimentoTestoDaFilePDFoImmagine.
                Engine.LoadPredefinedProfile("DocumentConversion_Accuracy")
                nRes = FineReaderOcr.ProcessImage(sNomeFileImmagine, False)

                ' A recognition failure returns its code without any message from this method.
                If nRes > 0 Then

                    MessaggioRapido.Visible = False
                    Application.DoEvents()
                    bScanningAndRecognitionInProgress = False
                    Return nRes
                End If



                MessaggioRapido.Visible = False
                Application.DoEvents()

                ' When the scanned file is missing, nRes is the non-positive ProcessImage result
                ' and is returned as it stands.
                If System.IO.File.Exists(sNomeFileImmagine) Then

                    ' The page start is recorded before the text changes. An empty editor records
                    ' 0; an editor holding 500 characters records 501.
                    If TextEditor.TextLength = 0 Then
                        aggiungiPosizioneInizioNuovaPaginaScansione(0)
                    Else
                        aggiungiPosizioneInizioNuovaPaginaScansione(TextEditor.TextLength + 1)
                    End If

                    ' Loading replaces the whole content, so the earlier pages are saved first
                    ' and joined back afterwards. The file at this path is read as plain text, so
                    ' after ProcessImage it must hold the recognized text.
                    Dim sVecchioTesto As String = TextEditor.Text
                    ' The old length marks where the new page begins and is later used as the
                    ' caret target.
                    nStartingPosition = TextEditor.TextLength
                    TextEditor.Text = LeggiTestoSemplice(sNomeFileImmagine)
                    ' A blank result puts the old text back and reports an empty page. The start
                    ' offset appended above stays in the list.
                    If Trim(TextEditor.Text) = "" Then
                        TextEditor.Text = sVecchioTesto
                        MessaggioBS(gsMsg_PaginaVuota, False)
                        Application.DoEvents()
                        TextEditor.Focus()
                        bScanningAndRecognitionInProgress = False
                        Return 0
                    End If
                    ' CutFinalSeparators is applied only to the new page. A non-empty earlier text
                    ' gets one CRLF between it and the new page.
                    If sVecchioTesto = "" Then
                        TextEditor.Text = CutFinalSeparators(TextEditor.Text)
                    Else
                        TextEditor.Text = sVecchioTesto & vbCrLf & CutFinalSeparators(TextEditor.Text)
                    End If

                    If readNewScannedPage Then
                        ' The caret moves only if the old length is less than the new length minus
                        ' one. For example, an old length of 500 needs a total above 501.
                        If nStartingPosition >= 0 And nStartingPosition < (TextEditor.TextLength - 1) Then
                            TextEditor.SelectionStart = nStartingPosition
                            ' When automatic reading after a scan is on, or on the MAESTRO
                            ' devices, reading runs from the new page's start to the end.
                            ' Otherwise only the first row is announced.
                            If gbStartAutoReadAfterScan Or MAESTRO_PLUS Or MAESTRO3 Then
                                LeggiDalCursoreAllaFine(Me, TextEditor, 0, autoReadMode, autoReadStartPosition, autoReadEndPosition)


                            Else
                                ' The caret moves one further only when the old text was
                                ' non-empty. For example, an old length of 0 gives 1, which is
                                ' below 2, so the caret stays at 0.
                                If nStartingPosition + 1 >= 2 And nStartingPosition + 1 < (TextEditor.TextLength - 1) Then TextEditor.SelectionStart = nStartingPosition + 1

                                UpdateFirstRowOnBS()
                            End If
                        End If
                    End If
                    TextEditor.Focus()
                Else

                    MessaggioRapido.Visible = False
                    bScanningAndRecognitionInProgress = False
                    Return nRes
                End If

            End If


        Catch ex As Exception

            MessaggioRapido.Visible = False
            ' The exception path also clears the flag, so a failed run cannot leave it set.
            bScanningAndRecognitionInProgress = False
            ' No page was added: the error is said and returned as ProcessImage's error code.
            Dim msgErrore As New Messaggio
            msgErrore.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
            msgErrore.ShowDialog()
            Return 1
        End Try

        bScanningAndRecognitionInProgress = False
        Return nRes
    End Function
    ''' <summary>
    ''' Scans a page and saves it as a JPEG in gsCartellaImmagini. It returns 0 when saved, 1 to 3
    ''' for scan failures, 4 when the name dialog is cancelled and 5 when the write fails. An outer
    ''' exception returns the current nRes. bScanningAndRecognitionInProgress is not changed here.
    ''' </summary>
    Public Function ScansioneESalvataggioImmagine() As Integer

        Dim nRes As Integer = 0
        Try


            MessaggioRapido.Visible = True
            MessaggioRapido.Focus()
            MessaggioRapido.Text = gsMsg_AcquisizioneInCorsoAttendere
            Braille.BrailleOutString(gsMsg_AcquisizioneInCorsoAttendere, Len(gsMsg_AcquisizioneInCorsoAttendere), False, 0, -1, -1)
            Speech.SayString(gsMsg_AcquisizioneInCorsoAttendere, 1)
            Application.DoEvents()


            Dim sNomeFileImmagine As String = ""
            nRes = FineReaderOcr.ScanImage(sNomeFileImmagine, -1)
            MessaggioRapido.Focus()

            MessaggioRapido.Text = gsMsg_AcquisizioneInCorsoAttendere
            Braille.BrailleOutString(gsMsg_AcquisizioneInCorsoAttendere, Len(gsMsg_AcquisizioneInCorsoAttendere), False, 0, -1, -1)

            Application.DoEvents()
            RiportaFocusSuWinLucyConClick()


            If nRes > 0 Then
                '1=scanner inesistente
                '2=scanner esistente e spento
                '3=errore durante la scansione

                Dim sMsg As String = ""
                Select Case nRes
                    Case 1
                        sMsg = gsMenu_ImpostazioniScanner & " " & gsNomeScanner & gsSpazioNonInstallato
                    Case 2
                        sMsg = gsMenu_ImpostazioniScanner & " " & gsNomeScanner & gsSpazioNonCollegato
                    Case 3
                        sMsg = gsErroreScansione & gsNomeScanner
                End Select

                If MAESTRO_PLUS Or MAESTRO3 Then

                    MessaggioRapido.Visible = True
                    MessaggioRapido.Focus()
                    MessaggioRapido.Text = sMsg
                    Braille.BrailleOutString(sMsg, Len(sMsg), False, 0, -1, -1)
                    Speech.SayString(sMsg, 1)
                    Application.DoEvents()
                Else
                    MessaggioRapido.Visible = False
                    Dim msg As New Messaggio
                    msg.sLabel = sMsg & gsMsg_PuntoSpazioPremiInvio
                    msg.ShowDialog()
                End If
                Return nRes
            Else

                Dim sNomeFileImmagineDestinazione As String = ""
                ' The name dialog and the message box are created once and reused on every pass of
                ' the loop.
                Dim sFileNameDialog As New WinlucyRichiediStringa(gsMsg_FileNomeDoc, "")
                Dim msg As New Messaggio

                sFileNameDialog.Text = gsMsg_FileSalvaCome

                ' The loop repeats until a file is written, the write fails or the dialog is
                ' cancelled. An invalid name, or declining to overwrite, asks for the name again.
                Do While True
                    sFileNameDialog.ShowDialog()
                    If sFileNameDialog.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                        Return 4
                    End If
                    sNomeFileImmagineDestinazione = sFileNameDialog.Value
                    If File.isValidFileName(sNomeFileImmagineDestinazione) = True Then

                        ' The typed name is joined to the images folder and ".jpeg" is appended,
                        ' so "pagina" becomes gsCartellaImmagini\pagina.jpeg. A name already
                        ' ending in .jpeg gets the extension twice.
                        sNomeFileImmagineDestinazione = Path.Combine(gsCartellaImmagini, sNomeFileImmagineDestinazione)

                        sNomeFileImmagineDestinazione &= ".jpeg"

                        If System.IO.File.Exists(sNomeFileImmagineDestinazione) Then
                            Dim sn As New SiNo
                            sn.sLabel = gsMsg_FileEsistenteSovr
                            sn.ShowDialog()
                            ' Only an answer equal to gsMsg_Si lets an existing file be
                            ' overwritten.
                            If sn.sResult <> gsMsg_Si Then
                                Continue Do
                            End If



                        End If
                        Dim img As FREngine.Image = Nothing
                        Try
                            ' The scanned file is reopened through Engine, and its ColorImage is
                            ' written as a colour JFIF JPEG to the chosen path.
                            img = Engine.PrepareAndOpenImage(sNomeFileImmagine, Nothing, Nothing, Nothing).ColorImage
                            img.WriteToFile(sNomeFileImmagineDestinazione, FREngine.ImageFileFormatEnum.IFF_JpegColorJfif, Nothing, Nothing)
                            img = Nothing


                            MessaggioRapido.Visible = False
                            msg.sLabel = gsMsg_FileSpazio & Path.GetFileName(sNomeFileImmagineDestinazione) & gsMsg_FileSalvato
                            msg.ShowDialog()
                            Return 0
                        Catch exException As Exception
                            img = Nothing

                            MessaggioRapido.Visible = False

                            msg.sLabel = gsMsg_ErroreSpazio & exException.Message & gsMsg_PuntoSpazioPremiInvio

                            msg.ShowDialog()
                            Return 5
                        End Try
                    Else
                        ' An invalid name is reported, and the loop shows the name dialog again.
                        MessaggioRapido.Visible = False
                        msg.sLabel = gsMsg_FileNomeNonValido
                        msg.ShowDialog()
                    End If
                Loop

            End If
        Catch ex As Exception
            ' Because nRes was 0 when the save branch was entered, an exception raised there
            ' returns 0.
            MessaggioRapido.Visible = False
            Return nRes
        End Try

    End Function


    ''' <summary>
    ''' Follows the same scan, name, overwrite and JPEG steps as ScansioneESalvataggioImmagine, then
    ''' asks the shell to print the saved file. It uses the same return codes: 0, 1 to 3, 4 and 5.
    ''' </summary>
    Public Function ScansioneEStampaImmagine() As Integer

        Dim nRes As Integer = 0
        Try


            MessaggioRapido.Visible = True
            MessaggioRapido.Focus()
            MessaggioRapido.Text = gsMsg_AcquisizioneInCorsoAttendere
            Braille.BrailleOutString(gsMsg_AcquisizioneInCorsoAttendere, Len(gsMsg_AcquisizioneInCorsoAttendere), False, 0, -1, -1)
            Speech.SayString(gsMsg_AcquisizioneInCorsoAttendere, 1)
            Application.DoEvents()


            Dim sNomeFileImmagine As String = ""
            nRes = FineReaderOcr.ScanImage(sNomeFileImmagine, -1)
            MessaggioRapido.Focus()

            MessaggioRapido.Text = gsMsg_AcquisizioneInCorsoAttendere
            Braille.BrailleOutString(gsMsg_AcquisizioneInCorsoAttendere, Len(gsMsg_AcquisizioneInCorsoAttendere), False, 0, -1, -1)

            Application.DoEvents()
            RiportaFocusSuWinLucyConClick()


            If nRes > 0 Then
                '1=scanner inesistente
                '2=scanner esistente e spento
                '3=errore durante la scansione

                Dim sMsg As String = ""
                Select Case nRes
                    Case 1
                        sMsg = gsMenu_ImpostazioniScanner & " " & gsNomeScanner & gsSpazioNonInstallato
                    Case 2
                        sMsg = gsMenu_ImpostazioniScanner & " " & gsNomeScanner & gsSpazioNonCollegato
                    Case 3
                        sMsg = gsErroreScansione & gsNomeScanner
                End Select

                If MAESTRO_PLUS Or MAESTRO3 Then

                    MessaggioRapido.Visible = True
                    MessaggioRapido.Focus()
                    MessaggioRapido.Text = sMsg
                    Braille.BrailleOutString(sMsg, Len(sMsg), False, 0, -1, -1)
                    Speech.SayString(sMsg, 1)
                    Application.DoEvents()
                Else
                    MessaggioRapido.Visible = False
                    Dim msg As New Messaggio
                    msg.sLabel = sMsg & gsMsg_PuntoSpazioPremiInvio
                    msg.ShowDialog()
                End If
                Return nRes
            Else

                Dim sNomeFileImmagineDestinazione As String = ""
                Dim sFileNameDialog As New WinlucyRichiediStringa(gsMsg_FileNomeDoc, "")
                Dim msg As New Messaggio

                sFileNameDialog.Text = gsMsg_FileSalvaCome

                Do While True
                    sFileNameDialog.ShowDialog()
                    If sFileNameDialog.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                        Return 4
                    End If
                    sNomeFileImmagineDestinazione = sFileNameDialog.Value
                    If File.isValidFileName(sNomeFileImmagineDestinazione) = True Then

                        sNomeFileImmagineDestinazione = Path.Combine(gsCartellaImmagini, sNomeFileImmagineDestinazione)

                        sNomeFileImmagineDestinazione &= ".jpeg"

                        If System.IO.File.Exists(sNomeFileImmagineDestinazione) Then
                            Dim sn As New SiNo
                            sn.sLabel = gsMsg_FileEsistenteSovr
                            sn.ShowDialog()
                            If sn.sResult <> gsMsg_Si Then
                                Continue Do
                            End If



                        End If
                        Dim img As FREngine.Image = Nothing
                        Try
                            img = Engine.PrepareAndOpenImage(sNomeFileImmagine, Nothing, Nothing, Nothing).ColorImage
                            img.WriteToFile(sNomeFileImmagineDestinazione, FREngine.ImageFileFormatEnum.IFF_JpegColorJfif, Nothing, Nothing)
                            img = Nothing
                            ' With UseShellExecute on, Start runs the "Print" verb of whatever
                            ' program is registered for .jpeg files. Start does not wait for
                            ' printing, and the Using block disposes only the Process object.
                            Using proc As Process = New Process
                            'avvio la stampa del file
                            With proc
                                .StartInfo.UseShellExecute = True
                                .StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                                .StartInfo.FileName = sNomeFileImmagineDestinazione
                                .StartInfo.Verb = "Print"
                                .StartInfo.CreateNoWindow = True
                                .Start()
                            End With
                            End Using

                            ' The confirmation names the saved file. Printing has only been
                            ' started at this point.
                            MessaggioRapido.Visible = False
                            msg.sLabel = gsMsg_FileSpazio & Path.GetFileName(sNomeFileImmagineDestinazione) & gsMsg_FileSalvato
                            msg.ShowDialog()
                            Return 0
                        Catch exException As Exception
                            img = Nothing

                            MessaggioRapido.Visible = False

                            msg.sLabel = gsMsg_ErroreSpazio & exException.Message & gsMsg_PuntoSpazioPremiInvio

                            msg.ShowDialog()
                            Return 5
                        End Try
                    Else
                        MessaggioRapido.Visible = False
                        msg.sLabel = gsMsg_FileNomeNonValido
                        msg.ShowDialog()
                    End If
                Loop

            End If
        Catch ex As Exception
            MessaggioRapido.Visible = False
            Return nRes
        End Try

    End Function

    ''' <summary>
    ''' Scans a page and writes the image, not recognized text, as a PDF in gsCartellaDocumenti. It
    ''' returns the same codes as ScansioneESalvataggioImmagine.
    ''' </summary>
    Public Function ScansioneESalvataggioPDF() As Integer

        Dim nRes As Integer = 0
        Try


            MessaggioRapido.Visible = True
            MessaggioRapido.Focus()
            MessaggioRapido.Text = gsMsg_AcquisizioneInCorsoAttendere
            Braille.BrailleOutString(gsMsg_AcquisizioneInCorsoAttendere, Len(gsMsg_AcquisizioneInCorsoAttendere), False, 0, -1, -1)
            Speech.SayString(gsMsg_AcquisizioneInCorsoAttendere, 1)
            Application.DoEvents()


            Dim sNomeFileImmagine As String = ""
            nRes = FineReaderOcr.ScanImage(sNomeFileImmagine, -1)
            MessaggioRapido.Focus()

            MessaggioRapido.Text = gsMsg_AcquisizioneInCorsoAttendere
            Braille.BrailleOutString(gsMsg_AcquisizioneInCorsoAttendere, Len(gsMsg_AcquisizioneInCorsoAttendere), False, 0, -1, -1)

            Application.DoEvents()

            RiportaFocusSuWinLucyConClick()


            If nRes > 0 Then
                '1=scanner inesistente
                '2=scanner esistente e spento
                '3=errore durante la scansione

                Dim sMsg As String = ""
                Select Case nRes
                    Case 1
                        sMsg = gsMenu_ImpostazioniScanner & " " & gsNomeScanner & gsSpazioNonInstallato
                    Case 2
                        sMsg = gsMenu_ImpostazioniScanner & " " & gsNomeScanner & gsSpazioNonCollegato
                    Case 3
                        sMsg = gsErroreScansione & gsNomeScanner
                End Select

                If MAESTRO_PLUS Or MAESTRO3 Then

                    MessaggioRapido.Visible = True
                    MessaggioRapido.Focus()
                    MessaggioRapido.Text = sMsg
                    Braille.BrailleOutString(sMsg, Len(sMsg), False, 0, -1, -1)
                    Speech.SayString(sMsg, 1)
                    Application.DoEvents()
                Else
                    MessaggioRapido.Visible = False
                    Dim msg As New Messaggio
                    msg.sLabel = sMsg & gsMsg_PuntoSpazioPremiInvio
                    msg.ShowDialog()
                End If
                Return nRes
            Else

                Dim sNomeFileImmagineDestinazione As String = ""
                Dim sFileNameDialog As New WinlucyRichiediStringa(gsMsg_FileNomeDoc, "")
                Dim msg As New Messaggio

                sFileNameDialog.Text = gsMsg_FileSalvaCome

                Do While True
                    sFileNameDialog.ShowDialog()
                    If sFileNameDialog.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                        Return 4
                    End If
                    sNomeFileImmagineDestinazione = sFileNameDialog.Value
                    If File.isValidFileName(sNomeFileImmagineDestinazione) = True Then

                        ' PDFs go to the documents folder rather than the images folder, and
                        ' ".pdf" is appended to the typed name.
                        sNomeFileImmagineDestinazione = Path.Combine(gsCartellaDocumenti, sNomeFileImmagineDestinazione)
                        'salvo il file come pdf
                        sNomeFileImmagineDestinazione &= ".pdf"

                        If System.IO.File.Exists(sNomeFileImmagineDestinazione) Then
                            Dim sn As New SiNo
                            sn.sLabel = gsMsg_FileEsistenteSovr
                            sn.ShowDialog()
                            If sn.sResult <> gsMsg_Si Then
                                Continue Do
                            End If
                        End If

                        Dim img As FREngine.Image = Nothing
                        Try
                            img = Engine.PrepareAndOpenImage(sNomeFileImmagine, Nothing, Nothing, Nothing).ColorImage
                            ' The image is written with the PDF format of the engine's image
                            ' writer.
                            img.WriteToFile(sNomeFileImmagineDestinazione, FREngine.ImageFileFormatEnum.IFF_PDF, Nothing, Nothing)
                            img = Nothing


                            MessaggioRapido.Visible = False

                            msg.sLabel = gsMsg_FileSpazio & Path.GetFileName(sNomeFileImmagineDestinazione) & gsMsg_FileSalvato
                            msg.ShowDialog()
                            Return 0
                        Catch exException As Exception
                            img = Nothing

                            MessaggioRapido.Visible = False

                            msg.sLabel = gsMsg_ErroreSpazio & exException.Message & gsMsg_PuntoSpazioPremiInvio

                            msg.ShowDialog()
                            ' A failed write returns 5 without asking for another name.
                            Return 5
                        End Try
                    Else
                        MessaggioRapido.Visible = False
                        msg.sLabel = gsMsg_FileNomeNonValido
                        msg.ShowDialog()
                    End If
                Loop
            End If



        Catch ex As Exception
            MessaggioRapido.Visible = False
            Return nRes
        End Try

    End Function

    ''' <summary>
    ''' Recognizes an existing file and appends it as a page, in the same way as
    ''' ScansioneERiconoscimento. Returns 0 on success or on a blank page, or the positive
    ''' ProcessImage code on failure, also when loading the recognized text fails. It does not
    ''' touch bScanningAndRecognitionInProgress.
    ''' </summary>
    Public Function RiconoscimentoTestoDaFilePDFoImmagine(ByVal sNomeFileCompleto As String) As Integer
        Dim nRes As Integer = 0
        Dim nStartingPosition As Integer
        Try

            MessaggioRapido.Visible = True
            MessaggioRapido.Focus()
            MessaggioRapido.Text = gsMsg_ConversioneInCorsoAttendere
            MessaggioBS(gsMsg_ConversioneInCorsoAttendere, False)
            Application.DoEvents()

            MessaggioRapido.Focus()
            Engine.LoadPredefinedProfile("DocumentConversion_Accuracy")
            ' The caller's file is processed directly, with no scan step. The same path is then
            ' read back as plain text below.
            nRes = FineReaderOcr.ProcessImage(sNomeFileCompleto, False)

            ' A recognition failure hides the progress label and returns the code without any
            ' message.
            If nRes > 0 Then

                MessaggioRapido.Visible = False
                Application.DoEvents()
                Return nRes
            End If



            MessaggioRapido.Visible = False
            Application.DoEvents()

            ' The page-append steps that follow match ScansioneERiconoscimento: record the start
            ' offset, join with CRLF, handle a blank page and position the caret.
            If System.IO.File.Exists(sNomeFileCompleto) Then
                If TextEditor.TextLength = 0 Then
                    aggiungiPosizioneInizioNuovaPaginaScansione(0)
                Else
                    aggiungiPosizioneInizioNuovaPaginaScansione(TextEditor.TextLength + 1)
                End If

                Dim sVecchioTesto As String = TextEditor.Text
                nStartingPosition = TextEditor.TextLength
                TextEditor.Text = LeggiTestoSemplice(sNomeFileCompleto)
                If Trim(TextEditor.Text) = "" Then
                    TextEditor.Text = sVecchioTesto
                    MessaggioBS(gsMsg_PaginaVuota, False)
                    Application.DoEvents()
                    TextEditor.Focus()
                    Return 0
                End If
                If sVecchioTesto = "" Then
                    TextEditor.Text = CutFinalSeparators(TextEditor.Text)
                Else
                    TextEditor.Text = sVecchioTesto & vbCrLf & CutFinalSeparators(TextEditor.Text)
                End If

                If readNewScannedPage Then
                    ' The caret is placed at the old length only while it lies below the new
                    ' length minus one.
                    If nStartingPosition >= 0 And nStartingPosition < (TextEditor.TextLength - 1) Then
                        TextEditor.SelectionStart = nStartingPosition
                        If gbStartAutoReadAfterScan Or MAESTRO_PLUS Or MAESTRO3 Then
                            LeggiDalCursoreAllaFine(Me, TextEditor, 0, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                        Else

                            ' The caret moves one further only when the earlier text was
                            ' non-empty.
                            If nStartingPosition + 1 >= 2 And nStartingPosition + 1 < (TextEditor.TextLength - 1) Then TextEditor.SelectionStart = nStartingPosition + 1

                            UpdateFirstRowOnBS()
                        End If
                    End If
                End If
                TextEditor.Focus()
            Else

                MessaggioRapido.Visible = False
                Return nRes
            End If

        Catch ex As Exception

            MessaggioRapido.Visible = False
            ' As in ScansioneERiconoscimento, the error is said and 1 is returned.
            Dim msgErrore As New Messaggio
            msgErrore.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
            msgErrore.ShowDialog()
            Return 1
        End Try

        Return nRes
    End Function
#End Region


    ''' <summary>
    ''' Starts listening for one spoken command. When speech recognition is disabled, or automatic
    ''' reading is active, it clears bRecognitionInProgress and returns. In the automatic-reading
    ''' case it first stops the reading, so a command request ends reading instead.
    ''' </summary>
    Public Sub StartRecognition()

        Try
            Log("StartRecognition")
            If useSpeechRecognition = False Then
                bRecognitionInProgress = False

                Return
            End If


            If autoReadMode Then
                StopAutoRead()
                'il riconoscimento vocale deve essere disabilitato anche quando il programma legge in automatico.
                bRecognitionInProgress = False
                Return
            End If
            ' The user's speech speed is saved, the prompt is spoken at medium speed, and the
            ' saved speed is restored.
            Dim nSpeed As Integer = Speech.GetSpeechSpeed
            Speech.SetMediumSpeed()
            Speech.SayString(gsMsg_MaestroCmd_DireComando, 0)

            Speech.SetSpeechSpeed(nSpeed)


            ' The command text and the elapsed-time counter are reset before timer1 starts ticking
            ' every 1000 ms.
            gsComandoRiconoscimentoVocale = ""
            tempoTrascorsoDaInizioRiconoscimentoVocale = 0

            With timer1
                .Interval = 1000
                .Start()
                .Enabled = True
            End With

            ' The counter is cleared again just before listening begins, so time spent starting
            ' the timer is not counted.
            tempoTrascorsoDaInizioRiconoscimentoVocale = 0
            StartRecognitionOneSentence()
        Catch ex As Exception
            ' Any failure leaves recognition marked as not in progress.
            bRecognitionInProgress = False
        End Try
    End Sub


    ''' <summary>
    ''' Appends one page start offset. A Nothing array becomes one element long; otherwise ReDim
    ''' Preserve grows it by one, so a length of 3 becomes 4 with pos at index 3. Offsets are
    ''' neither sorted nor de-duplicated.
    ''' </summary>
    Private Sub aggiungiPosizioneInizioNuovaPaginaScansione(ByVal pos As Integer)
        Dim n As Integer

        If posizioniInizialiPagineScansionate Is Nothing Then
            n = 0
        Else
            n = posizioniInizialiPagineScansionate.Length
        End If

        ReDim Preserve posizioniInizialiPagineScansionate(n)

        posizioniInizialiPagineScansionate(n) = pos

    End Sub


    ''' <summary>
    ''' Moves the caret to the start of the previous page. It finds the first recorded start, from
    ''' index 1 on, that is at or after the caret, and takes the start just before it. For example,
    ''' with starts 0, 501 and 1200, a caret at 800 goes to 501 and a caret at 501 goes to 0.
    ''' </summary>
    Private Sub IndietroDiUnaPaginaDaComandoVocale()

        Try

            Dim nPosizione As Integer = TextEditor.SelectionStart
            Dim nPosizioneFinale As Integer = -1
            If Not posizioniInizialiPagineScansionate Is Nothing Then

                For I = 1 To (posizioniInizialiPagineScansionate.Length - 1)
                    If nPosizione <= posizioniInizialiPagineScansionate(I) Then
                        nPosizioneFinale = posizioniInizialiPagineScansionate(I - 1)
                        Exit For
                    End If
                Next
                ' When the caret is past every start, or only one start exists, the last recorded
                ' start is used. With the starts above, a caret at 1500 goes to 1200.
                If nPosizioneFinale = -1 Then
                    nPosizioneFinale = posizioniInizialiPagineScansionate(posizioniInizialiPagineScansionate.Length - 1)
                End If
            End If
            ' The caret is changed only for targets from 0 to TextLength minus two, but the
            ' current row is announced in every case.
            If nPosizioneFinale >= 0 And nPosizioneFinale < TextEditor.TextLength - 1 Then TextEditor.SelectionStart = nPosizioneFinale
            UpdateFirstRowOnBS()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves the caret to the first recorded start strictly after it, skipping index 0. With starts
    ''' 0, 501 and 1200, a caret at 800 goes to 1200.
    ''' </summary>
    Private Sub AvantiDiUnaPaginaDaComandoVocale()
        Try

            Dim nPosizione As Integer = TextEditor.SelectionStart
            Dim nPosizioneFinale As Integer = -1
            If Not posizioniInizialiPagineScansionate Is Nothing Then
                For I = 1 To (posizioniInizialiPagineScansionate.Length - 1)
                    If nPosizione < posizioniInizialiPagineScansionate(I) Then
                        nPosizioneFinale = posizioniInizialiPagineScansionate(I)
                        Exit For
                    End If
                Next

            End If

            ' When no later start exists, the target stays -1, so the caret does not move. The
            ' current row is still announced.
            If nPosizioneFinale >= 0 And nPosizioneFinale < TextEditor.TextLength - 1 Then TextEditor.SelectionStart = nPosizioneFinale

            UpdateFirstRowOnBS()
        Catch ex As Exception
        End Try


    End Sub


End Class
