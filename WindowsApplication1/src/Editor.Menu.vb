' Drives the editor's keyboard menu system from PressAlt. A top-level list dialog offers command
' groups, and each group opens a second list dialog whose choice runs one editor action. Choices
' are matched by comparing the returned text against menu constants or literal labels, so the
' entries in the Elenco_Menu_Editor lists and the Case values must agree exactly. Escape on a
' submenu, or its back entry, jumps to the label Ripeti and rebuilds the top menu, while escape on
' the top menu leaves. The actions share form state such as sNomeFileCorrente, bFileModificato,
' Segnalibri, the scan flags and the braille and mp3 globals, and nearly every action ends with
' Exit Sub.
#Region "Imports"

Imports System.IO
Imports System.Threading
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Speech
Imports Microsoft.Speech
Imports Microsoft.VisualBasic.FileIO
Imports System.Xml
Imports System.Runtime.InteropServices
Imports OpenPop.Pop3
Imports DMSInkjetLib.DMSInkjet
Imports Xceed.Document.NET
Imports Xceed.Words.NET
Imports WindowsApplication1.Winlucy.GUI
Imports WindowsApplication1.Winlucy.Dialogs
Imports WindowsApplication1.Winlucy.Scanner

#End Region

Partial Public Class Editor
    Inherits WinlucyForm

#Region "Subroutine del menu Editor"

    ''' <summary>
    ''' Runs one pass through the menu tree and performs at most one action. The GoTo jumps back to
    ''' Ripeti let the user step back out of a submenu without leaving the method.
    ''' </summary>
    Private Sub PressAlt()

        ' Automatic reading is stopped first, so it does not keep running while the menu dialogs
        ' are open.
        StopAutoRead()

' Target of every back-navigation jump. The top menu is rebuilt from scratch each time, so num and
' Menu start fresh.
Ripeti:

        Dim Menu As New SelezionaStringaInLista

        Menu.sLabel = gsMsg_SelezionaSpazio

        Dim num As Integer

        num = 0

        ' Copies the entries by position and grows Menu.stringhe by one slot each time with ReDim
        ' Preserve, so three entries end up at indices 0 to 2. The loop variable item is used only
        ' for counting.
        For Each item In Elenco_Menu_Editor

            ReDim Preserve Menu.stringhe(num)

            Menu.stringhe(num) = Elenco_Menu_Editor(num)

            num = num + 1

        Next

        Menu.ShowDialog()

        ' Escape on the top menu leaves PressAlt without doing anything.
        If Menu.escape Then

            Exit Sub

        End If

        Dim sTemp As String

        sTemp = Menu.sResult

        ' This single list dialog is shared by the submenu branches below, and each branch fills
        ' its own stringhe before showing it.
        Dim MenuPagine As New SelezionaStringaInLista

        ' Dispatch compares the returned text, so each Case must match the shown label character
        ' for character.
        Select Case sTemp

            Case gsMenu_TornaAllEditor

                TextEditor.Focus()

                Exit Sub

            ' These three cases use literal labels instead of menu constants, so they run only if
            ' the top list holds exactly these words.
            Case "Inserisci pagina"

                InsertPage()

                Exit Sub

            Case "Cerca pagina"

                ChangePage()

                Exit Sub

            Case "Aggiorna pagine"

                RefreshPages()

                Exit Sub

            Case gsMenu_Scansione

                MenuPagine.sLabel = gsMsg_SelezionaSpazio

                'Copio le stringhe nel menu delle pagine
                num = 0

                ' The scan submenu is its list plus one extra final entry added after the loop.
                ' With four list entries the array gets five slots, and the extra entry sits at
                ' index 4.
                For Each item In Elenco_Menu_Editor_Scansione

                    ReDim Preserve MenuPagine.stringhe(num)

                    MenuPagine.stringhe(num) = Elenco_Menu_Editor_Scansione(num)

                    num = num + 1

                Next

                ReDim Preserve MenuPagine.stringhe(num)

                MenuPagine.stringhe(num) = "Stampa copie"

                MenuPagine.ShowDialog()

                ' Escape here, as in the other submenus, goes back to the top menu instead of
                ' leaving.
                If MenuPagine.escape Then

                    GoTo Ripeti

                End If

                Dim sTemp2 As String

                sTemp2 = MenuPagine.sResult

                Select Case sTemp2

                    Case "Stampa copie"

                        ' When useScanner is off, the scanning choices return silently, with no
                        ' message.
                        If useScanner = False Then

                            Exit Sub

                        Else

                            ' On the first scan of the session, bFirstTimeScan is cleared. The
                            ' editor is emptied only when no file name is set, so a document
                            ' already loaded from disk keeps its text and the scan is added to it.
                            If bFirstTimeScan Then

                                ''Preparazione documento per accogliere le immagini

                                bFirstTimeScan = False

                                If sNomeFileCorrente = "" Then

                                    TextEditor.Text = ""

                                End If

                            End If

                            ' readNewScannedPage is set to the opposite of autoReadMode, so with
                            ' automatic reading on, the new page is not read separately.
                            If autoReadMode = False Then

                                readNewScannedPage = True

                            Else

                                readNewScannedPage = False

                            End If

                            bTableMode = False 'Sto scrivendo all'interno dell'editor

                            ScansioneEStampaImmagine()

                            Exit Sub

                        End If

                    ' Same preparation as the print case; then the scanned page goes through
                    ' ScansioneERiconoscimento with bTableMode False.
                    Case gsMenu_ScansioneERiconoscimento

                        If useScanner = False Then

                            Exit Sub

                        Else

                            If bFirstTimeScan Then

                                ''Preparazione documento per accogliere le immagini

                                bFirstTimeScan = False

                                If sNomeFileCorrente = "" Then

                                    TextEditor.Text = ""

                                End If

                            End If

                            If autoReadMode = False Then

                                readNewScannedPage = True

                            Else

                                readNewScannedPage = False

                            End If

                            bTableMode = False 'Sto scrivendo all'interno dell'editor

                            ScansioneERiconoscimento()

                            Exit Sub

                        End If

                    ' Identical to the previous case except that bTableMode is True, which
                    ' ScansioneERiconoscimento sees through the form state.
                    Case gsMenu_ScansioneERiconoscimentoTabella

                        If useScanner = False Then

                            Exit Sub

                        Else

                            If bFirstTimeScan Then

                                ''Preparazione documento per accogliere le immagini

                                bFirstTimeScan = False

                                If sNomeFileCorrente = "" Then

                                    TextEditor.Text = ""

                                End If

                            End If

                            If autoReadMode = False Then

                                readNewScannedPage = True

                            Else

                                readNewScannedPage = False

                            End If

                            bTableMode = True 'Sto scrivendo su una tabella

                            ScansioneERiconoscimento()

                            Exit Sub

                        End If

                    ' Saving to image or to PDF skips the useScanner check and the first-scan
                    ' preparation done in the cases above.
                    Case gsMenu_ScansioneESalvataggioImmagine

                        ScansioneESalvataggioImmagine()

                        Exit Sub

                    Case gsMenu_ScansioneESalvataggioPDF

                        ScansioneESalvataggioPDF()

                        Exit Sub

                    Case gsMenu_RiconoscimentoTestoDaFilePDFoImmagine

                        ' sNomeFile is declared outside the Try so that the chosen path is still
                        ' available for the recognition call after it.
                        Dim sNomeFile As String = ""

                        Try

                            Dim MenuPDFImmagine As New SelezionaStringaInLista

                            MenuPDFImmagine.sLabel = gsMsg_SelAll

                            ' Two arrays are filled in step. stringhe holds the bare file names
                            ' shown to the user, and stringhePerPercorsiFileImmagine holds the
                            ' full paths, so list entry i maps to path i. PDFs from
                            ' gsCartellaDocumenti come first, then every file from
                            ' gsCartellaImmagini, both searched through all subfolders.
                            Dim stringhePerPercorsiFileImmagine() As String = Nothing

                            Dim fileTrovati As ReadOnlyCollection(Of String) = FileIO.FileSystem.GetFiles(gsCartellaDocumenti, FileIO.SearchOption.SearchAllSubDirectories, "*.pdf")

                            num = 0

                            For Each sPercorsoFile As String In fileTrovati

                                ReDim Preserve MenuPDFImmagine.stringhe(num)

                                MenuPDFImmagine.stringhe(num) = FileIO.FileSystem.GetName(sPercorsoFile)

                                ReDim Preserve stringhePerPercorsiFileImmagine(num)

                                stringhePerPercorsiFileImmagine(num) = sPercorsoFile.ToString

                                num = num + 1

                            Next

                            ' Any file type in the image folder is listed. num carries on from the
                            ' PDF loop, so both sets share one index range.
                            fileTrovati = Microsoft.VisualBasic.FileIO.FileSystem.GetFiles(gsCartellaImmagini, FileIO.SearchOption.SearchAllSubDirectories, "*.*")

                            For Each sPercorsoFile As String In fileTrovati

                                ReDim Preserve MenuPDFImmagine.stringhe(num)

                                MenuPDFImmagine.stringhe(num) = FileIO.FileSystem.GetName(sPercorsoFile)

                                ReDim Preserve stringhePerPercorsiFileImmagine(num)

                                stringhePerPercorsiFileImmagine(num) = sPercorsoFile.ToString

                                num = num + 1

                            Next

                            MenuPDFImmagine.ShowDialog()

                            If MenuPDFImmagine.escape Then

                                Exit Sub

                            End If

                            ' iResult is the position of the chosen entry and picks the full path
                            ' from the parallel array, so two files with the same name in
                            ' different subfolders still resolve to different paths.
                            Dim numResult As Integer = MenuPDFImmagine.iResult

                            sNomeFile = stringhePerPercorsiFileImmagine(numResult)

                        Catch ex As Exception

                            ' Any failure while listing or choosing, such as a missing folder,
                            ' hides the quick message panel, reports ex.Message and leaves.
                            MessaggioRapido.Visible = False

                            Dim msg As New Messaggio

                            msg.sLabel = gsMsg_ErroreSpazio + ex.Message + gsMsg_PuntoSpazioPremiInvio

                            msg.ShowDialog()

                            Exit Sub

                        End Try

                        ' Reached only when a file was chosen without error.
                        RiconoscimentoTestoDaFilePDFoImmagine(sNomeFile)

                        Exit Sub

                    Case gsMenu_Indietro

                        GoTo Ripeti

                End Select

            Case gsMenu_Documento

                ' The document submenu is filled by position like the other submenus, with no
                ' extra entries.
                MenuPagine.sLabel = gsMsg_SelezionaSpazio

                'Copio le stringhe nel menu delle pagine
                num = 0

                For Each item In Elenco_Menu_Editor_Documento

                    ReDim Preserve MenuPagine.stringhe(num)

                    MenuPagine.stringhe(num) = Elenco_Menu_Editor_Documento(num)

                    num = num + 1

                Next

                MenuPagine.ShowDialog()

                If MenuPagine.escape Then

                    GoTo Ripeti

                End If

                Dim sTemp2 As String

                sTemp2 = MenuPagine.sResult

                Select Case sTemp2

                    Case gsMenu_NuovoDocumento '' chiede salva
                        ' NuovoDoc gets the editor, the current file name and the modified flag.
                        ' The window title is then reset to the new-document label.
                        NuovoDoc(Me.TextEditor, sNomeFileCorrente, bFileModificato)

                        Me.Text = gsMsg_EditorNuovoDocumento

                        Exit Sub

                    Case gsMenu_ApriDocumento '' chiede salva

                        Dim bFileAperto As Boolean

                        ' ApriDoc can fail by returning False or by throwing an exception. Both
                        ' are treated the same way, and the title falls back to the plain editor
                        ' label.
                        Try

                            bFileAperto = ApriDoc(Me.TextEditor, sNomeFileCorrente, bFileModificato, Segnalibri)

                        Catch ex As Exception

                            bFileAperto = False

                        End Try

                        If bFileAperto Then ''OK

                            ''MODIFICATO

                            TextEditor.SelectAll()

                            ' After a successful load, the whole text is restyled with the editor
                            ' font at giCharSize and the user's background and text colours,
                            ' replacing any formatting that came with the file.
                            TextEditor.SelectionFont = New Font("Lucida console", giCharSize, FontStyle.Regular)

                            TextEditor.SelectionBackColor = giColoreSfondo

                            TextEditor.SelectionColor = giColoreTesto

                            TextEditor.DeselectAll()

                            ''FINE MODIFICA

                            Me.Text = gsMsg_EditorTrattinoSpazio + sNomeFileCorrente.ToString

                            ' The caret is moved to the start before UpdateFirstRowOnBS runs, so
                            ' it works from the first row of the newly opened text.
                            TextEditor.SelectionStart = 0

                            UpdateFirstRowOnBS()

                        Else

                            Me.Text = gsMenu_Editor

                        End If

                        Exit Sub

                    Case gsMenu_SalvaDocumento

                        'MODIFICATO

                        TextEditor.SelectAll()

                        ' Before SalvaDoc, the editor is set to black on white with the base font.
                        ' After the call, the user's colours, font and RightMargin are applied
                        ' again. SalvaDoc receives the control itself, so it works with the
                        ' black-on-white state.
                        TextEditor.ForeColor = Color.Black
                        TextEditor.BackColor = Color.White
                        TextEditor.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)

                        TextEditor.DeselectAll()

                        TextEditor.SelectionStart = 0

                        ''FINE MODIFICA

                        Dim bFileSavato As Boolean

                        ' SalvaDoc gets sNomeFileCorrente and bFileModificato along with the
                        ' bookmarks. The title shows the file name only when the save succeeded.
                        bFileSavato = SalvaDoc(TextEditor, sNomeFileCorrente, bFileModificato, Segnalibri)

                        If bFileSavato Then 'OK

                            Me.Text = gsMsg_EditorTrattinoSpazio + sNomeFileCorrente.ToString

                        Else

                            Me.Text = gsMenu_Editor

                        End If

                        ''MODIFICATO

                        TextEditor.SelectAll()

                        ' The display settings are restored whatever the save outcome, including
                        ' RightMargin taken from giAvailableWndWidth.
                        TextEditor.ForeColor = giColoreTesto
                        TextEditor.BackColor = giColoreSfondo
                        TextEditor.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                        TextEditor.RightMargin = giAvailableWndWidth

                        TextEditor.DeselectAll()

                        TextEditor.SelectionStart = 0

                        ''FINE MODIFICA

                        Exit Sub

                    ' Same sequence as the plain save, except that SalvaDocConNome is called.
                    Case gsMenu_SalvaDocumentoConNome '' salva e SalvaCOME

                        'MODIFICATO

                        TextEditor.SelectAll()

                        TextEditor.ForeColor = Color.Black
                        TextEditor.BackColor = Color.White
                        TextEditor.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)

                        TextEditor.DeselectAll()

                        TextEditor.SelectionStart = 0

                        ''FINE MODIFICA

                        Dim bFileSavato As Boolean

                        bFileSavato = SalvaDocConNome(TextEditor, sNomeFileCorrente, bFileModificato, Segnalibri)

                        If bFileSavato Then 'OK

                            Me.Text = gsMsg_EditorTrattinoSpazio + sNomeFileCorrente.ToString

                        Else

                            Me.Text = gsMenu_Editor

                        End If

                        ''MODIFICATO

                        TextEditor.SelectAll()

                        TextEditor.ForeColor = giColoreTesto
                        TextEditor.BackColor = giColoreSfondo
                        TextEditor.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                        TextEditor.RightMargin = giAvailableWndWidth

                        TextEditor.DeselectAll()

                        TextEditor.SelectionStart = 0

                        ''FINE MODIFICA

                        Exit Sub

                    ' Closing wraps ChiudiDoc in the same black-on-white and restore steps used
                    ' for saving.
                    Case gsMenu_ChiudiDocumento

                        'MODIFICATO

                        TextEditor.SelectAll()

                        TextEditor.ForeColor = Color.Black
                        TextEditor.BackColor = Color.White
                        TextEditor.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)

                        TextEditor.DeselectAll()

                        TextEditor.SelectionStart = 0

                        ''FINE MODIFICA

                        ChiudiDoc(TextEditor, sNomeFileCorrente, bFileModificato, Segnalibri)

                        ' After closing, the title returns to the plain editor label, and further
                        ' down the scanned page start positions are cleared so that none carry
                        ' over to the next document.
                        Me.Text = gsMenu_Editor

                        ''MODIFICATO

                        TextEditor.SelectAll()

                        TextEditor.ForeColor = giColoreTesto
                        TextEditor.BackColor = giColoreSfondo
                        TextEditor.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                        TextEditor.RightMargin = giAvailableWndWidth

                        TextEditor.DeselectAll()

                        TextEditor.SelectionStart = 0

                        ''FINE MODIFICA

                        posizioniInizialiPagineScansionate = Nothing

                        Exit Sub

                    ' Deletes the file named by sNomeFileCorrente. The editor text and the stored
                    ' name are not touched here.
                    Case gsMenu_EliminaDocumento

                        File.EliminaDocumento(sNomeFileCorrente)

                        Exit Sub

                    Case gsMenu_Indietro

                        GoTo Ripeti

                End Select

            Case gsMenu_StampaInNero

                ' SelezionaDimensioneFontPerStampaInNero returns -1 on cancel. Any other value
                ' becomes the global font size for black print.
                Dim nDim As Integer = StampaInNero.SelezionaDimensioneFontPerStampaInNero()

                If nDim = -1 Then

                    Exit Sub

                Else

                    giFontSizeStampaInNero = nDim

                End If

                Dim numCopie As Integer = 0

                ' Integer.TryParse sets numCopie from the typed value whatever the dialog result,
                ' and sets it to 0 when the text is not a number.
                Dim msg1 As New WinlucyRichiediStringa("Numero copie: ", "", WinlucyRichiediStringa.InputType.Numeri)

                msg1.ShowDialog()

                If msg1.DialogResult = DialogResult.Cancel Then

                    numCopie = 0

                End If

                Integer.TryParse(msg1.Value, numCopie)

                Dim sNomeStampante As String

                ' An empty printer name ends the command. Otherwise the name is stored globally
                ' and the print settings are written to NOMEFILE_BLACK_PRINT_SETTINGS before
                ' printing.
                sNomeStampante = StampaInNero.SelezionaStampanteInNero()

                If sNomeStampante = "" Then

                    Exit Sub

                Else

                    gsNomeStampanteInNero = sNomeStampante

                    SaveBlackPrintSettings(NOMEFILE_BLACK_PRINT_SETTINGS)

                End If

                Dim msg As New Messaggio

                ' The whole editor text is sent, not the selection, and the returned Boolean picks
                ' the success or the error message.
                If StampaInNero.StampaTestoInNero(sNomeStampante, TextEditor.Text, numCopie) Then

                    msg.sLabel = gsMsg_StampaInNeroTestoInviatoAllaStampante + gsMsg_SpazioPremiInvio

                Else

                    msg.sLabel = gsMsg_StampaInNeroErroreInvioTestoAllaStampante + gsMsg_SpazioPremiInvio

                End If

                ' Focus is handed back to the main window before the result message opens.
                RiportaFocusSuWinLucyConClick()

                msg.ShowDialog()

                Exit Sub

            Case gsMenu_StampaInBraille

                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                'Stampa in Braille
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                StampaInBraille.LoadBraillePrintSettings(NOMEFILE_BRAILLE_PRINT_SETTINGS)

                ' Braille settings are loaded from NOMEFILE_BRAILLE_PRINT_SETTINGS first. Then the
                ' text is converted and paginated, and BraillePattern is checked. When it is
                ' Nothing, the command ends without a message.
                Dim msg As New Messaggio

                Dim TestoDaConvertire As String = TextEditor.Text

                Dim sErrore As String = ""

                Dim sTestoConvertito As String = ""

                StampaInBrailleTranscodifica.ConvertiStringaInBraille(TestoDaConvertire, sTestoConvertito, sErrore)

                StampaInBrailleImpaginazione.ImpaginaBraille(sTestoConvertito)

                If BraillePattern Is Nothing Then

                    Exit Sub

                End If

                Dim siNoStampa As New SiNo

                siNoStampa.sLabel = "Visualizzare l'anteprima di stampa braille?"

                siNoStampa.defaultOption = False

                siNoStampa.ShowDialog()

                ' Yes shows every pattern line joined with CR LF in a text viewer, No skips the
                ' preview, and escape ends the command.
                If siNoStampa.sResult = gsMsg_Si Then

                    Dim sVisualizzaTesto As String = ""

                    For Each stringa In BraillePattern

                        sVisualizzaTesto = sVisualizzaTesto + stringa + vbCrLf

                    Next

                    Dim Visualizza As New VisualizzaTesto

                    Visualizza.sTestoDaVisualizzare = sVisualizzaTesto

                    Visualizza.ShowDialog()

                ElseIf siNoStampa.escape Then

                    Exit Sub

                End If

                ' Both defaults cover the whole document, from page 1 to
                ' ginPagineTotaliStampaBraille.
                Dim nStampaDaPagina As Integer = 1

                Dim nStampaFinoAPagina As Integer = ginPagineTotaliStampaBraille

                Dim msg2 As WinlucyRichiediStringa

                Dim msg3 As WinlucyRichiediStringa

' Cancelling the start page asks for confirmation. Any answer other than Yes creates the dialog
' again and asks for the page once more.
Verifica2:
                msg2 = New WinlucyRichiediStringa("Stampa da pagina:", 1, WinlucyRichiediStringa.InputType.Numeri)

                msg2.Text = "Stampa da pagina:"

                msg2.MinValue = 1

                msg2.MaxValue = ginPagineTotaliStampaBraille

                msg2.ShowDialog()

                If msg2.DialogResult = DialogResult.Cancel Then

                    siNoStampa.sLabel = "Sicuri di voler uscire?"

                    siNoStampa.defaultOption = False

                    siNoStampa.ShowDialog()

                    If siNoStampa.sResult = gsMsg_Si Then

                        Exit Sub

                    End If

                    GoTo Verifica2

                End If

                nStampaDaPagina = msg2.Value

Verifica3:

                ' The end-page dialog uses the chosen start page as MinValue, so the range cannot
                ' run backwards. Cancelling it is confirmed the same way as for the start page.
                msg3 = New WinlucyRichiediStringa("a pagina:", ginPagineTotaliStampaBraille, WinlucyRichiediStringa.InputType.Numeri)

                msg3.Text = "a pagina:"

                msg3.MinValue = nStampaDaPagina

                msg3.MaxValue = ginPagineTotaliStampaBraille

                msg3.ShowDialog()

                If msg3.DialogResult = DialogResult.Cancel Then

                    siNoStampa.sLabel = "Sicuri di voler uscire?"

                    siNoStampa.defaultOption = False

                    siNoStampa.ShowDialog()

                    If siNoStampa.sResult = gsMsg_Si Then

                        Exit Sub

                    End If

                    GoTo Verifica3

                End If

                nStampaFinoAPagina = msg3.Value

                ' ginPagineTotaliStampaBraille is overwritten with the number of pages to print,
                ' so pages 3 to 5 give 3. The slicing below and the later printing use this count,
                ' not the document total.
                ginPagineTotaliStampaBraille = nStampaFinoAPagina - nStampaDaPagina + 1

                siNoStampa.sLabel = gsMsg_VerrannoStampateSpazio + CStr(nStampaFinoAPagina - nStampaDaPagina + 1) + gsMsg_SpazioPagineInBrailleContinuare

                siNoStampa.defaultOption = True

                siNoStampa.ShowDialog()

                If siNoStampa.sResult = gsMsg_No Or siNoStampa.escape Then

                    Exit Sub

                Else

                    Dim TempBraillePattern() As String = Nothing

                    Dim num1 As Integer = (nStampaDaPagina - 1) * ginRighePerPaginaStampaBraille

                    Dim num2 As Integer = num1 + (ginPagineTotaliStampaBraille * ginRighePerPaginaStampaBraille) - 1

                    Dim indice As Integer = 0

                    ' The whole range must lie inside BraillePattern. Otherwise a data-processing
                    ' error message is shown and nothing is printed.
                    If num1 >= 0 And num2 >= 0 And num1 < BraillePattern.Length And num2 < BraillePattern.Length Then

                        For num = num1 To num2

                            ReDim Preserve TempBraillePattern(indice)

                            TempBraillePattern(indice) = BraillePattern(num)

                            indice = indice + 1

                        Next

                    Else

                        Dim msg4 As New Messaggio

                        msg4.sLabel = gsErroreElaborazioneDati

                        msg4.ShowDialog()

                        Exit Sub

                    End If

                    ' BraillePattern is shrunk to the number of copied lines and overwritten, so
                    ' from here on it holds only the selected pages.
                    ReDim Preserve BraillePattern(TempBraillePattern.Length - 1)

                    For num = 0 To TempBraillePattern.Length - 1

                        BraillePattern(num) = TempBraillePattern(num)

                    Next

                End If

                ' The ink pattern is built from the trimmed pattern. Then the configured printer
                ' type selects a character-table conversion, and a type not listed in the Select
                ' runs no conversion.
                StampaInBrailleTranscodifica.CreateInkPatternFromBraillePattern()

                Select Case gsTipoStampanteBraille

                    Case "ViewPlus"

                        StampaInBraille.ConvertBraillePatternToItalianTableViewPlus()

                    Case "Enabling technologies"

                        StampaInBraille.ConvertBraillePatternToItalianTableGeneric()

                    Case "Nippon Lanvono Gemini Super"

                        StampaInBraille.ConvertBraillePatternToItalianTableGeminiSuper()

                    Case "Harpo Mountbatten"

                        StampaInBraille.ConvertBraillePatternToItalianTableIndex()

                    Case "Braillo"

                        StampaInBraille.ConvertBraillePatternToItalianTableGeneric()

                    Case "Index"

                        StampaInBraille.ConvertBraillePatternToItalianTableIndex()

                    Case "Generic"

                        StampaInBraille.ConvertBraillePatternToItalianTableGeneric()

                End Select

                ' The result code selects the outcome: 0 shows the sent message, 1 shows the send
                ' error, and -1 ends without any message.
                Dim iEsitoStampa As Integer = StampaInBraille.StampaTestoInBraille(gsNomeStampanteBraille)

                If iEsitoStampa = 0 Then

                    msg.sLabel = gsMsg_StampaInNeroTestoInviatoAllaStampante + gsMsg_SpazioPremiInvio

                ElseIf iEsitoStampa = 1 Then

                    msg.sLabel = gsMsg_StampaInNeroErroreInvioTestoAllaStampante + gsMsg_SpazioPremiInvio

                ElseIf iEsitoStampa = -1 Then

                    Exit Sub

                End If


                RiportaFocusSuWinLucyConClick()

                msg.ShowDialog()

                Exit Sub

            Case gsMenu_Modifica

                MenuPagine.sLabel = gsMsg_SelezionaSpazio

                ' stringhe gets Count + 1 slots, one more than the list holds, to fit the "Tutto
                ' minuscolo" entry inserted right after "Tutto maiuscolo". Items after that point
                ' move down by one position.
                ReDim Preserve MenuPagine.stringhe(Elenco_Menu_Editor_Modifica.Count)

                'Copio le stringhe nel menu delle pagine
                num = 0

                For Each item In Elenco_Menu_Editor_Modifica

                    If item.Equals("Tutto maiuscolo") Then

                        MenuPagine.stringhe(num) = item

                        MenuPagine.stringhe(num + 1) = "Tutto minuscolo"

                        num = num + 2

                    Else

                        MenuPagine.stringhe(num) = item

                        num = num + 1

                    End If

                Next

                MenuPagine.ShowDialog()

                If MenuPagine.escape Then

                    GoTo Ripeti

                End If

                Dim sTemp2 As String

                sTemp2 = MenuPagine.sResult

                Select Case sTemp2

                    ' InizioSelezione only records the caret position. FineSelezione then selects
                    ' from that mark to the current caret, so a mark at 10 and a caret at 25
                    ' select 15 characters.
                    Case gsMenu_InizioSelezione

                        inizioSelezione = TextEditor.SelectionStart

                        Exit Sub

                    Case gsMenu_FineSelezione

                        fineSelezione = TextEditor.SelectionStart

                        TextEditor.Select(inizioSelezione, fineSelezione - inizioSelezione)

                        Exit Sub

                    Case gsMenu_SelezionaTutto

                        TextEditor.SelectAll()

                        Exit Sub

                    ' The case changes work on the whole text, not on the selection.
                    Case gsMenu_TuttoMaiuscolo

                        TextEditor.Text = TextEditor.Text.ToUpper

                        Exit Sub

                    Case "Tutto minuscolo"

                        TextEditor.Text = TextEditor.Text.ToLower

                        Exit Sub

                    Case gsMenu_EliminaSillabazione 'stringhe spezzettate

                        TextEditor.Text = Stringhe.CutFinalSeparators(TextEditor.Text)

                        Exit Sub

                    Case gsMenu_EliminaTuttiGliAcapoSenzaPuntoFermo

                        ' The edit works on the text's own line breaks: Mono's RTF puts a line
                        ' break before each "\par" and loses the characters beyond its code page.
                        Dim sNew As String = TextEditor.Text

                        Dim sTestoUnito As String = ""

                        ' Chr(0) is the placeholder below: any such characters already in the
                        ' text are removed first.
                        sTestoUnito = sNew.Replace(vbNullChar, "")

                        ' Line breaks that follow a full stop are hidden behind Chr(0) so
                        ' they survive the next step. For example, "uno⏎due.⏎tre" ends up
                        ' as "uno due.⏎tre".
                        sTestoUnito = sTestoUnito.Replace("." & vbLf, vbNullChar)

                        ' Every other line break becomes a space, which joins lines not ending in a
                        ' full stop. Breaks after "!", "?" or ":" are joined too, because only "."
                        ' is protected.
                        sTestoUnito = sTestoUnito.Replace(vbLf, " ")

                        sTestoUnito = sTestoUnito.Replace(vbNullChar, "." & vbLf)

                        TextEditor.Text = sTestoUnito

                        ' The text is set anew, so the editor font, background and text colour
                        ' are applied again to the whole text.
                        TextEditor.SelectAll()

                        TextEditor.SelectionFont = New Font("Lucida console", giCharSize, FontStyle.Regular)   'per eventuale stringa centrale

                        TextEditor.SelectionBackColor = giColoreSfondo

                        TextEditor.SelectionColor = giColoreTesto

                        TextEditor.DeselectAll()

                        TextEditor.SelectionStart = 0

                        UpdateFirstRowOnBS()

                        Exit Sub

                    ' SortLines takes a descending flag: False sorts the selected lines in
                    ' ascending order, True in descending order.
                    Case "Ordina righe selezionate in modo ascendente"

                        SortLines(False)

                        Exit Sub

                    Case "Ordina righe selezionate in modo discendente"

                        SortLines(True)

                        Exit Sub

                    ' MostraGliACapo gets True to show line breaks and False to hide them.
                    Case "Mostra gli a capo"

                        MostraGliACapo(True)

                        Exit Sub

                    Case "Nascondi gli a capo"

                        MostraGliACapo(False)

                        Exit Sub

                    Case gsMenu_Copia

                        TextEditor.Copy()

                        Exit Sub

                    Case gsMenu_Taglia

                        TextEditor.Cut()

                        Exit Sub

                    Case gsMenu_Incolla

                        Try

                            ' Any exception while reading or inserting the clipboard text is
                            ' swallowed by the catch below, so the paste then simply does nothing.
                            Dim sTextFromClipboard As String = Clipboard.GetText

                            'Recupera la stringa che è stata copiata negli Appunti

                            Dim nPosizioneDopoIncollato As Integer = 0

                            Dim nStartSelection = TextEditor.SelectionStart

                            Dim textlength As Integer = TextEditor.TextLength

                            If Not sTextFromClipboard = "" Then

                                ' The paste rewrites the whole Text with the clipboard string
                                ' inserted at the caret, then restyles everything with the editor
                                ' font and colours.
                                TextEditor.Text = TextEditor.Text.Insert(TextEditor.SelectionStart, sTextFromClipboard)

                                Dim newTextLength As Integer = TextEditor.TextLength

                                ' The caret target is the old caret plus the growth in length.
                                ' With the caret at 10, a length of 50 and five characters pasted,
                                ' the length becomes 55 and the target is 15.
                                nPosizioneDopoIncollato = nStartSelection + newTextLength - textlength

                                TextEditor.SelectAll()

                                TextEditor.SelectionFont = New Font("Lucida console", giCharSize, FontStyle.Regular) 'per eventuale stringa centrale

                                TextEditor.ForeColor = giColoreTesto

                                TextEditor.BackColor = giColoreSfondo

                                TextEditor.DeselectAll()

                                ' The caret is set only when that target is above 0 and before the
                                ' last character; otherwise it is not moved here.
                                If nPosizioneDopoIncollato > 0 And nPosizioneDopoIncollato < TextEditor.TextLength - 1 Then

                                    TextEditor.SelectionStart = nPosizioneDopoIncollato 'inserisce il cursore alla fine della stringa copiata

                                    UpdateFirstRowOnBS()

                                End If

                            End If

                        Catch ex2 As Exception

                            'Conversione non riuscita, anche perché l'appunti contiene un'immagine o
                            'perché qualcun alto ha usato Appunti per copiare

                        End Try

                        Exit Sub

                    Case gsMenu_InserisciData

                        Dim sTemp11 As String

                        Dim nCursorPosition As Integer = TextEditor.SelectionStart

                        ' The date is day/month/year from Today without zero padding, so a
                        ' single-digit day or month takes one digit. The caret goes after the
                        ' inserted text, and the text is spoken.
                        sTemp11 = Today.Day.ToString + "/" + Today.Month.ToString + "/" + Today.Year.ToString

                        TextEditor.Text = TextEditor.Text.Insert(TextEditor.SelectionStart, sTemp11)

                        TextEditor.SelectionStart = nCursorPosition + Len(sTemp11)

                        Speech.SayString(sTemp11, 1)

                        Exit Sub

                    Case gsMenu_InserisciOra

                        Dim sTemp11 As String

                        Dim nCursorPosition As Integer = TextEditor.SelectionStart

                        ' Hour and minute are also unpadded, so a minute below ten has one digit.
                        sTemp11 = TimeOfDay.Hour.ToString + ":" + TimeOfDay.Minute.ToString

                        TextEditor.Text = TextEditor.Text.Insert(TextEditor.SelectionStart, sTemp11)

                        TextEditor.SelectionStart = nCursorPosition + Len(sTemp11)

                        Speech.SayString(sTemp11, 1)

                        Exit Sub

                    Case gsMenu_Indietro

                        GoTo Ripeti

                End Select

                Exit Sub

            Case gsMenu_Vai

                MenuPagine.sLabel = gsMsg_SelezionaSpazio

                'Copio le stringhe nel menu delle pagine
                num = 0

                For Each item In Elenco_Menu_Editor_Vai

                    ReDim Preserve MenuPagine.stringhe(num)

                    MenuPagine.stringhe(num) = Elenco_Menu_Editor_Vai(num)

                    num = num + 1

                Next

                MenuPagine.ShowDialog()

                If MenuPagine.escape Then

                    GoTo Ripeti

                End If

                Dim sTemp2 As String

                sTemp2 = MenuPagine.sResult

                Select Case sTemp2

                    ' Trova receives stringaRicerca as well as the editor, and TrovaSuccessivo
                    ' receives the same field to carry on from the last match.
                    Case gsMenu_Trova 'imposta la stringa di ricerca

                        Common.Trova(TextEditor, stringaRicerca)

                        Exit Sub

                    Case gsMenu_TrovaSuccessivo 'riparte dall'ultima posizione

                        Common.TrovaSuccessivo(TextEditor, stringaRicerca)

                        Exit Sub

                    Case gsMenu_Sostituisci

                        Common.Sostituisci(TextEditor)

                        Exit Sub

                    Case gsMenu_FrasePrec

                        VaiAllaFrasePrecedente(TextEditor)

                        Exit Sub

                    Case gsMenu_FraseSucc

                        VaiAllaFraseSuccessiva(TextEditor)

                        Exit Sub

                    Case gsMenu_ParagrafoPrec
                        VaiAlParagrafoPrecedente()

                        Exit Sub

                    Case gsMenu_ParagrafoSucc

                        VaiAlParagrafoSuccessivo()

                        Exit Sub

                    Case gsMenu_PaginaPrec

                        VaiAllaPaginaPrecedente()

                        Exit Sub

                    Case gsMenu_PaginaSucc

                        VaiAllaPaginaSuccessiva()

                        Exit Sub

                    Case gsMenu_Indietro

                        GoTo Ripeti

                End Select

                Exit Sub

            Case gsMenu_Leggi

                MenuPagine.sLabel = gsMsg_SelezionaSpazio

                'Copio le stringhe nel menu delle pagine
                num = 0

                For Each item In Elenco_Menu_Editor_Leggi

                    ReDim Preserve MenuPagine.stringhe(num)

                    MenuPagine.stringhe(num) = Elenco_Menu_Editor_Leggi(num)

                    num = num + 1

                Next

                MenuPagine.ShowDialog()

                If MenuPagine.escape Then

                    GoTo Ripeti

                End If

                Dim sTemp2 As String

                sTemp2 = MenuPagine.sResult

                Select Case sTemp2

                    Case gsMenu_LeggiTestoSel

                        LeggiIlTestoSelezionato(TextEditor)

                        Exit Sub

                    ' Both range readers get the form, the editor, a start value of 0 and the
                    ' auto-read fields autoReadMode, autoReadStartPosition and
                    ' autoReadEndPosition.
                    Case gsMenu_LeggiDaInizioAlCursore

                        LeggiDallInizioAlCursore(Me, TextEditor, 0, autoReadMode, autoReadStartPosition, autoReadEndPosition)

                        Exit Sub

                    Case gsMenu_LeggiDaCursoreAllaFine

                        LeggiDalCursoreAllaFine(Me, TextEditor, 0, autoReadMode, autoReadStartPosition, autoReadEndPosition)

                        Exit Sub

                    Case gsMenu_LeggiFraseCorrente

                        LeggiFraseCorrente(TextEditor)

                        Exit Sub

                    Case gsMenu_Indietro

                        GoTo Ripeti

                End Select

            Case gsMenu_Segnalibri

                MenuPagine.sLabel = gsMsg_SelezionaSpazio

                'Copio le stringhe nel menu delle pagine
                num = 0

                For Each item In Elenco_Menu_Editor_Segnalibri

                    ReDim Preserve MenuPagine.stringhe(num)

                    MenuPagine.stringhe(num) = Elenco_Menu_Editor_Segnalibri(num)

                    num = num + 1

                Next

                MenuPagine.ShowDialog()

                If MenuPagine.escape Then

                    GoTo Ripeti

                End If

                Dim sTemp2 As String

                sTemp2 = MenuPagine.sResult

                Select Case sTemp2

                    ' Setting a bookmark, like deleting one, is followed by compacting and sorting
                    ' the list and writing it to NOMEFILE_SEGNALIBRI under the current file name,
                    ' so the saved set matches the list in memory.
                    Case gsMenu_ImpostaSegnalibro

                        ImpostaSegnalibro(TextEditor.SelectionStart)

                        CompattaEOrdinaSegnalibri()

                        Xml.SalvaSegnalibri(sNomeFileCorrente, Segnalibri, NOMEFILE_SEGNALIBRI)

                        Exit Sub

                    Case gsMenu_VaAlSegnalibro

                        VaiAlSegnalibro()

                        Exit Sub

                    Case gsMenu_VaAlSegnalibroPrec

                        VaiAlSegnalibroPrecedente()

                        Exit Sub

                    Case gsMenu_VaAlSegnalibroSucc

                        VaiAlSegnalibroSuccessivo()

                        Exit Sub

                    Case gsMenu_EliminaSegnalibro

                        EliminaSegnalibro()

                        CompattaEOrdinaSegnalibri()

                        Xml.SalvaSegnalibri(sNomeFileCorrente, Segnalibri, NOMEFILE_SEGNALIBRI)

                        Exit Sub

                    Case gsMenu_Indietro

                        GoTo Ripeti

                End Select

            Case gsMenu_InserisciSimbolo

                Dim formSimboli As New SelezionaStringaInLista

                formSimboli.sLabel = gsMsg_InserisciSimboloSpazio

                num = 0

                ' Symbols are copied by position like the menu entries, each converted to String
                ' with CType.
                For Each item As String In Elenco_Simboli_speciali

                    ReDim Preserve formSimboli.stringhe(num)

                    formSimboli.stringhe(num) = CType(Elenco_Simboli_speciali(num), String)

                    num = num + 1

                Next

                formSimboli.ShowDialog()

                ' On escape nothing is inserted, and the method falls through to its end.
                If Not formSimboli.escape Then

                    Dim sSimboloPerInserimento As String = formSimboli.sResult

                    Dim posizione As Integer = TextEditor.SelectionStart

                    TextEditor.Text = TextEditor.Text.Insert(posizione, sSimboloPerInserimento)

                    ' The caret moves one character past the insertion point, which places it
                    ' after a one-character symbol.
                    TextEditor.SelectionStart = posizione + 1

                    TextEditor.Focus()

                    Exit Sub

                End If

            Case gsMenu_CreaMp3

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Creazione di mp3
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                Dim sTesto As String
                ' The text for the audio files is the editor text passed through
                ' CutFinalSeparators. An empty result skips the whole command.
                sTesto = Stringhe.CutFinalSeparators(TextEditor.Text)

                Dim msgMp3 As New Messaggio

                If Not sTesto = "" Then

' Name prompt loop: cancel leaves. An invalid name, or a folder that already exists under
' CARTELLA_MP3, shows a message and asks again, with sNomeMp3 keeping the last name typed as the
' default.
creaMp3:

                    Dim Risposta As New WinlucyRichiediStringa(gsMsg_NomeFileMp3, sNomeMp3)

                    Risposta.Text = gsMenu_CreaMp3

                    Risposta.ShowDialog()

                    If Risposta.DialogResult = DialogResult.Cancel Then

                        Exit Sub

                    Else

                        sNomeMp3 = Risposta.Value

                    End If

                    If Not File.isValidFileName(sNomeMp3) Then

                        msgMp3.sLabel = gsMsg_NomeNonValido

                        msgMp3.ShowDialog()

                        GoTo creaMp3

                    Else

                        sNomeCartellaMp3Completo = Path.Combine(CARTELLA_MP3, sNomeMp3)

                        If Not Directory.Exists(sNomeCartellaMp3Completo) Then

                        Else

                            msgMp3.sLabel = sNomeMp3 + gsMsg_SpazioGiaEsistente

                            msgMp3.ShowDialog()

                            GoTo creaMp3

                        End If


                    End If

                    ' The output folder is created before the text is split, and the command ends
                    ' if it cannot be created.
                    If File.CreateFolder(sNomeCartellaMp3Completo) Then
                        'Create a folder into which texts to convert
                    Else

                        msgMp3.sLabel = gsMsg_ErroreCreazioneCartella

                        msgMp3.ShowDialog()

                        Exit Sub

                    End If

                    'SCOMPOSIZIONE TESTO

                    Dim indiceTestoComplessivo As Integer = 0
                    Dim indiceBlocchiDiTesto As Integer = 0

                    ' Splits sTesto into sBlocchiDiTesto, and each block becomes one audio file. A
                    ' block starts at indiceTestoComplessivo and is stretched past blockTextSize
                    ' characters to a break point, found by scanning from the block's last
                    ' standard character.
                    Do While indiceTestoComplessivo < sTesto.Length

                        ReDim Preserve sBlocchiDiTesto(indiceBlocchiDiTesto)

                        ' The text is split only when more than one standard block remains.
                        ' Otherwise the rest of the text becomes the final block.
                        If indiceTestoComplessivo + blockTextSize - 1 < sTesto.Length Then

                            'il testo complessivo è maggiore del blocco standard -> spezza

                            'Trova il carattere di spaziatura successivo

                            Dim indiceCarattereDiSeparazione As Integer = 0

                            Dim indiceCarattereSuccessivoBloccoStandard As Integer = indiceTestoComplessivo + blockTextSize - 1

                            Dim flagTrovato As Boolean = False

                            ' The first 100 characters scanned end the search only at . ! ? ; or
                            ' :, and from the 101st onward any white space ends it.
                            ' indiceCarattereDiSeparazione counts the characters scanned,
                            ' including the one found.
                            Do While indiceCarattereSuccessivoBloccoStandard < sTesto.Length And flagTrovato = False

                                Dim carattere As Char = sTesto.Substring(indiceCarattereSuccessivoBloccoStandard, 1)

                                If indiceCarattereDiSeparazione < 100 Then

                                    If carattere = "." Or carattere = "!" Or carattere = "?" Or carattere = ";" Or carattere = ":" Then

                                        flagTrovato = True

                                    End If

                                Else

                                    If Char.IsWhiteSpace(carattere) Then

                                        flagTrovato = True

                                    End If

                                End If

                                indiceCarattereSuccessivoBloccoStandard = indiceCarattereSuccessivoBloccoStandard + 1

                                indiceCarattereDiSeparazione += 1

                            Loop

                            ' The block length is blockTextSize + count − 1, so the break
                            ' character is included. With blockTextSize 1000 and start 0, the scan
                            ' begins at 999, and a full stop at 1004 gives count 6. The block is
                            ' then 1005 characters, indices 0 to 1004, and the next block starts
                            ' at 1005.
                            If flagTrovato Then

                                'trovato un carattere di separazione

                                sBlocchiDiTesto(indiceBlocchiDiTesto) = sTesto.Substring(indiceTestoComplessivo, blockTextSize + indiceCarattereDiSeparazione - 1)

                                indiceTestoComplessivo += blockTextSize + indiceCarattereDiSeparazione - 1

                            Else

                                'Non trovato un carattere speciale di spaziatura

                                sBlocchiDiTesto(indiceBlocchiDiTesto) = sTesto.Substring(indiceTestoComplessivo, blockTextSize)

                                ' When no break point turns up before the end of the text, the
                                ' block is cut at exactly blockTextSize characters and splitting
                                ' continues from there.
                                indiceTestoComplessivo = indiceTestoComplessivo + blockTextSize

                            End If


                        Else

                            'il testo rimanente è minore del blocco standard
                            'Carica tutto il testo rimanente

                            sBlocchiDiTesto(indiceBlocchiDiTesto) = sTesto.Substring(indiceTestoComplessivo)

                            indiceTestoComplessivo = sTesto.Length 'esci
                        End If

                        indiceBlocchiDiTesto = indiceBlocchiDiTesto + 1

                    Loop

                    ' numMp3Files equals the number of blocks. The user confirms before any audio
                    ' is made, and declining removes the newly created folder, which has no files
                    ' in it yet.
                    numMp3Files = indiceBlocchiDiTesto

                    Dim Scelta As New SiNo

                    Scelta.sLabel = gsMsg_VerrannoCreatiSpazio + CStr(numMp3Files) + gsMsg_SpazioFileMp3Continuare

                    Scelta.ShowDialog()

                    If Scelta.sResult = gsMsg_No Or Scelta.escape = True Then

                        If Directory.Exists(sNomeCartellaMp3Completo) Then

                            Directory.Delete(sNomeCartellaMp3Completo)

                        End If

                        Exit Sub

                    End If

                    ' Any exception during audio creation or copying shows the audio error message
                    ' and ends the command.
                    Try

                        For num = 0 To numMp3Files - 1

                            ' Progress is shown on screen, sent to the braille display and spoken.
                            ' The pause and DoEvents give the interface and speech time to update
                            ' before the conversion starts.
                            Dim sMessaggioCreazioneMp3 As String = gsMsg_CreazioneMp3Spazio + CStr(num + 1) + gsMsg_SpazioDiSpazio + CStr(numMp3Files) + gsMsg_VirgolaSpazioAttendere

                            MessaggioRapido.Text = sMessaggioCreazioneMp3 + vbCrLf

                            MessaggioRapido.Visible = True

                            Braille.BrailleOutString(sMessaggioCreazioneMp3, Len(sMessaggioCreazioneMp3), False, 0, -1, -1)

                            Speech.SayString(sMessaggioCreazioneMp3, 0)

                            Thread.Sleep(500)

                            Application.DoEvents()

                            'Creazione Wav

                            Dim sNomeFileWavCompleto As String = ""

                            ' File numbers are padded to three digits: block 7 gives name007.wav,
                            ' block 42 gives name042.wav and block 123 gives name123.wav.
                            If num + 1 < 10 Then

                                sNomeFileWavCompleto = Path.Combine(sNomeCartellaMp3Completo, sNomeMp3 + "00" + CStr(num + 1) + ".wav")

                            ElseIf num + 1 < 100 Then

                                sNomeFileWavCompleto = Path.Combine(sNomeCartellaMp3Completo, sNomeMp3 + "0" + CStr(num + 1) + ".wav")

                            Else

                                sNomeFileWavCompleto = Path.Combine(sNomeCartellaMp3Completo, sNomeMp3 + CStr(num + 1) + ".wav")

                            End If

                            ' Each block becomes a wav file, which Mp3.ConvertWav2Mp3 converts to
                            ' mp3 before the wav is deleted. A failure at either step stops the
                            ' loop and leaves the files made so far in the folder.
                            Application.DoEvents()

                            'Creazione wav

                            If Not Speech.Text2WaveFile(sBlocchiDiTesto(num), sNomeFileWavCompleto) Then

                                msgMp3.sLabel = gsMsg_ErroreCreazioneFileAudio

                                msgMp3.ShowDialog()

                                MessaggioRapido.Visible = False

                                Exit Sub

                            End If

                            Application.DoEvents()

                            'Converto Wav in Mp3

                            If Not Mp3.ConvertWav2Mp3(sNomeFileWavCompleto) Then

                                msgMp3.sLabel = gsMsg_ErroreCreazioneFileAudio

                                msgMp3.ShowDialog()

                                MessaggioRapido.Visible = False

                                Exit Sub

                            End If

                            Application.DoEvents()

                            If IO.File.Exists(sNomeFileWavCompleto) Then

                                IO.File.Delete(sNomeFileWavCompleto)

                            End If

                            Application.DoEvents()

                        Next

                        MessaggioRapido.Visible = False

                        msgMp3.sLabel = gsMsg_CreazioneFileAudioOk

                        msgMp3.ShowDialog()

                        'MODIFICA FEBBRAIO 2021
                        'TOLTO IL CICLO IF PER RILEVARE L'INSERIMENTO DI CHIAVETTA USB

                        Dim daPuntoDiDomanda As Boolean = False

                        ' Looks for removable drives. Each ready removable drive is offered in
                        ' turn: escape ends, Yes copies to it and ends, and No moves on to the
                        ' next drive. When no drive was offered, the user is asked whether to
                        ' copy, and Yes shows a not-found message and scans again.
                        Do

                            Dim drives() As DriveInfo = DriveInfo.GetDrives()

                            For Each drive As DriveInfo In drives

                                If drive.IsReady AndAlso drive.DriveType = DriveType.Removable Then

                                    daPuntoDiDomanda = True

                                    Dim msgCopiaSuDisco As New SiNo

                                    msgCopiaSuDisco.sLabel = gsMsg_CopiareGliMp3SuDiscoRimovSpazio + drive.Name + " " + drive.VolumeLabel.ToString + "?"

                                    msgCopiaSuDisco.ShowDialog()

                                    If msgCopiaSuDisco.escape Then

                                        Exit Sub

                                    ElseIf msgCopiaSuDisco.sResult = gsMsg_Si Then

                                        'Copia MP3 su chiavetta o disco

                                        'Verifica se c'è spazio sufficiente nella chiavetta o nel disco

                                        Dim fileDaLeggere As ReadOnlyCollection(Of String) = Microsoft.VisualBasic.FileIO.FileSystem.GetFiles(sNomeCartellaMp3Completo, FileIO.SearchOption.SearchTopLevelOnly, "*.mp3")

                                        ' Collects the mp3 files at the top level of the output
                                        ' folder and adds up their sizes. If the drive's free
                                        ' space is below that total, nothing is copied.
                                        Dim fileMp3DaCopiare() As String = Nothing

                                        Dim contatore As Integer = 0

                                        For Each fileMp3 As String In fileDaLeggere

                                            If IO.File.Exists(fileMp3) Then

                                                ReDim Preserve fileMp3DaCopiare(contatore)

                                                fileMp3DaCopiare(contatore) = fileMp3

                                                contatore = contatore + 1

                                            End If

                                        Next

                                        Dim spazioOccupato As Long = 0

                                        For i As Integer = 0 To fileMp3DaCopiare.Count - 1

                                            Dim fileOrigine As String = fileMp3DaCopiare(i)

                                            If System.IO.File.Exists(fileOrigine) Then

                                                Dim f As New System.IO.FileInfo(fileOrigine)

                                                spazioOccupato = spazioOccupato + f.Length

                                            End If

                                        Next

                                        If drive.TotalFreeSpace < spazioOccupato Then

                                            ' Copia non eseguita per spazio insufficiente

                                            msgMp3.sLabel = gsMsg_SpazioInsufficientePerLaCopiaSuDisco + drive.Name + " " + drive.VolumeLabel.ToString + gsMsg_SpazioPremiInvio

                                            msgMp3.ShowDialog()

                                            Exit Sub

                                        End If

                                        'Scrittura su disco

                                        Dim contaFileTrasferiti As Integer = 0

                                        ' Files are copied to the drive root under their own
                                        ' names. An existing file prompts for overwrite: escape
                                        ' ends the command, No skips that file, and Yes copies
                                        ' over it. contaFileTrasferiti counts the copies made.
                                        For i As Integer = 0 To fileMp3DaCopiare.Count - 1

                                            Dim fileOrigine As String = fileMp3DaCopiare(i)

                                            Dim fileDestinazione As String = Path.Combine(drive.Name, Path.GetFileName(fileOrigine))

                                            If System.IO.File.Exists(fileOrigine) Then

                                                If System.IO.File.Exists(fileDestinazione) Then

                                                    'Un file con lo stesso nome è già presente nella chiavetta o nel disco rigido rimovibile

                                                    Dim sOverwriteExistingFile As New SiNo

                                                    sOverwriteExistingFile.sLabel = gsMsg_FileSpazio + System.IO.Path.GetFileName(fileDestinazione) + gsMsg_SpazioGiaEsistenteSovrascrivere

                                                    sOverwriteExistingFile.defaultOption = True

                                                    sOverwriteExistingFile.ShowDialog()

                                                    If sOverwriteExistingFile.escape Then

                                                        Exit Sub

                                                    ElseIf sOverwriteExistingFile.sResult = gsMsg_Si Then

                                                        'Sovrascrivere

                                                        MessaggioRapido.Visible = True

                                                        MessaggioRapido.Text = gsMsg_CopiaFileSpazio + Path.GetFileName(fileDestinazione) + gsMsg_SpazioInCorsoAttendere

                                                        MessaggioBS(gsMsg_CopiaFileSpazio + Path.GetFileName(fileDestinazione) + gsMsg_SpazioInCorsoAttendere, False)

                                                        Application.DoEvents()

                                                        My.Computer.FileSystem.CopyFile(fileMp3DaCopiare(i), fileDestinazione, True)

                                                        contaFileTrasferiti = contaFileTrasferiti + 1

                                                    End If

                                                Else

                                                    MessaggioRapido.Visible = True

                                                    MessaggioRapido.Text = gsMsg_CopiaFileSpazio + Path.GetFileName(fileDestinazione) + gsMsg_SpazioInCorsoAttendere

                                                    MessaggioBS(gsMsg_CopiaFileSpazio + Path.GetFileName(fileDestinazione) + gsMsg_SpazioInCorsoAttendere, False)

                                                    Application.DoEvents()

                                                    My.Computer.FileSystem.CopyFile(fileMp3DaCopiare(i), fileDestinazione, True)

                                                    contaFileTrasferiti = contaFileTrasferiti + 1

                                                End If

                                            End If

                                        Next

                                        MessaggioRapido.Visible = False

                                        ' With nothing copied the command ends silently. Otherwise
                                        ' the count selects the singular or the plural message.
                                        If contaFileTrasferiti = 0 Then

                                            'Non ci sono file mp3 nella cartella coorispondente al libro

                                            Exit Sub

                                        Else

                                            'Copiati dei file con successo

                                            If contaFileTrasferiti = 1 Then

                                                msgMp3.sLabel = contaFileTrasferiti.ToString + " " + gsMsg_Elemento + gsMsg_SpazioIncollato + gsMsg_SpazioPremiInvio

                                            Else

                                                msgMp3.sLabel = contaFileTrasferiti.ToString + " " + gsMsg_Elementi + gsMsg_SpazioIncollati + gsMsg_SpazioPremiInvio

                                            End If

                                        End If

                                        msgMp3.ShowDialog()

                                        Exit Sub

                                    End If

                                End If

                            Next

                            ' daPuntoDiDomanda is set as soon as any removable drive has been
                            ' offered, so declining every drive ends the loop instead of asking
                            ' again.
                            If daPuntoDiDomanda Then

                                Exit Do

                            End If

                            Dim domanda As New SiNo

                            domanda.sLabel = gsMsg_CopiareGliMp3SuDiscoRimovPuntoDiDomanda

                            domanda.ShowDialog()

                            If domanda.escape Or domanda.sResult = gsMsg_No Then

                                Exit Sub

                            ElseIf domanda.sResult = gsMsg_Si Then

                                'Ripeti il messaggio

                                msgMp3.sLabel = gsMsg_ChiavettaNonTrovata

                                msgMp3.ShowDialog()

                                If msgMp3.escape Then

                                    Exit Sub

                                Else

                                    '''Continua il ciclo

                                End If

                            Else

                                Exit Sub

                            End If

                        Loop

                    Catch ex As Exception

                        msgMp3.sLabel = gsMsg_ErroreCreazioneFileAudio

                        msgMp3.ShowDialog()

                        Exit Sub

                    End Try

                End If

            ' Leaving the editor clears the scanned page start positions before ChiudiEdEsci runs.
            Case gsMenu_EsciDallEditor

                posizioniInizialiPagineScansionate = Nothing

                ChiudiEdEsci()

        End Select

        Exit Sub


    End Sub

#End Region

End Class
