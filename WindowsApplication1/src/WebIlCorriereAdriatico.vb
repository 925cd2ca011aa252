' Provides a read-only reader, driven by braille and speech, for a regional newspaper that is
' published on an FTP server as dated .tar.gz archives. When the form is shown, it lists the last
' ten dates that have an archive on the server. It then downloads and unpacks the chosen archive
' into a local folder and extracts the chosen edition. Next it builds that edition's
' section-to-page map from pagine.xml and loads articles from each page's titles.xml and the
' article files it links to. The user moves through a chain of list dialogs (date, edition,
' section, article), where Escape returns to the level above, and the chosen article opens in a
' text viewer. Key handlers on WebText keep the braille line and spoken feedback in step with the
' caret, auto-read callbacks move the caret as speech progresses, and on exit the local copies of
' the last ten days are deleted.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Data
Imports System.Xml
Imports System.Collections.ObjectModel
''' <summary>
''' Besides the caret and speech tracking fields, the form keeps five section lists and five article
''' arrays, one of each per edition, chosen by the upper-case edition folder name.
''' </summary>
Public Class WebIlCorriereAdriatico
    Inherits Winlucy.GUI.WinlucyForm


    ''' <summary>
    ''' Base FTP URL. Archive names are built by appending the newspaper prefix, an eight-character
    ''' date and .tar.gz, both for the existence check and for the download.
    ''' </summary>
    Private ServerIP As String = "ftp://203.0.113.10/"
    ''' <summary>
    ''' Used only in the Shown handler, to maximise the form when full-screen mode is on.
    ''' </summary>
    Private statoForm As New FormState
    ''' <summary>
    ''' Auto-read state, handed to the reading helpers together with the two positions below.
    ''' UpdatePositionDuringAutoRead acts only while it is True, and StopAutoRead sets it to False.
    ''' </summary>
    Private autoReadMode As Boolean = False
    ''' <summary>
    ''' Character offset where the current auto-read began. Progress offsets reported during reading
    ''' are added to it to find the caret position.
    ''' </summary>
    Private autoReadStartPosition As Integer = 0
    ''' <summary>
    ''' End marker for auto-read. Once the reported offset plus length reaches it, the form waits
    ''' for speech to finish and stops reading.
    ''' </summary>
    Private autoReadEndPosition As Integer = 0
    ''' <summary>
    ''' Line index of the caret, refreshed by the key-up, cursor and auto-read handlers.
    ''' iCurrentVideoLineOld holds the line last announced, and comparing the two decides whether a
    ''' line is spoken again.
    ''' </summary>
    Private iCurrentVideoLine As Integer = 0
    Private iCurrentVideoLineOld As Integer = 0
    ''' <summary>
    ''' Selection at the last key-up and its previous value. Speech is triggered only when they
    ''' differ, so holding a selection does not repeat it on every key.
    ''' </summary>
    Private sSelectedText As String = ""
    Private sSelectedTextOld As String = ""
    ''' <summary>
    ''' File name and modified flag passed to both save helpers. After a successful save, the window
    ''' title shows this name after the title prefix.
    ''' </summary>
    Private sNomeFileCorrente As String = ""
    Private bFileModificato As Boolean = False
    ''' <summary>
    ''' Marks set from the Modifica menu. The start mark stores the caret, and the end mark selects
    ''' from the stored start up to the caret.
    ''' </summary>
    Private inizioSelezione As Integer = 0
    Private fineSelezione As Integer = 0
    ''' <summary>
    ''' Search text shared by F2, F3 and the Vai menu, passed to Trova and TrovaSuccessivo.
    ''' </summary>
    Private stringaRicerca As String = ""
    Private caricamentoCompletato As Boolean = False

    ''' <summary>
    ''' Prefix of every archive name, on the server and on disk. It is declared without a type, so
    ''' it is an Object, and some uses wrap it in CStr.
    ''' </summary>
    Private SIGLA_GIORNALE = "CAD"
    ''' <summary>
    ''' Window title prefix, also stored as Testata in every article.
    ''' </summary>
    Private NOME_TESTATA = "Il Corriere Adriatico"

    ''' <summary>
    ''' Edition names shown in the edition list. The next array holds the folder name at the same
    ''' index, so both arrays must keep the same order and length.
    ''' </summary>
    Private EDIZIONI_CORRIERE_ADRIATICO As String() = {"Ancona", "Ascoli", "Fermo", "Macerata", "Pesaro"}
    Private EDIZIONI_CORRIERE_ADRIATICO_NOMI_CARTELLE As String() = {"ANCONA", "ASCOLI", "FERMO", "MACERATA", "PESARO"}
    ''' <summary>
    ''' Section lists per edition, holding SEZIONE_GIORNALE_CGR items that each carry their page
    ''' numbers. GetSectionsAndPagesFromPagineXMLFile rebuilds them, and they map a page number to a
    ''' section name.
    ''' </summary>
    Private ANCONA_Sections As ArrayList
    Private ASCOLI_Sections As ArrayList
    Private FERMO_Sections As ArrayList
    Private MACERATA_Sections As ArrayList
    Private PESARO_Sections As ArrayList
    ''' <summary>
    ''' Article arrays per edition, filled by AddArticolo. Nothing means no article is loaded; all
    ''' five are reset to Nothing before each load so articles are not appended twice.
    ''' </summary>
    Private ANCONA_Articles As ARTICOLO_GIORNALE_CGR() = Nothing
    Private ASCOLI_Articles As ARTICOLO_GIORNALE_CGR() = Nothing
    Private FERMO_Articles As ARTICOLO_GIORNALE_CGR() = Nothing
    Private MACERATA_Articles As ARTICOLO_GIORNALE_CGR() = Nothing
    Private PESARO_Articles As ARTICOLO_GIORNALE_CGR() = Nothing

    Private Sub WebIlCorriereAdriatico_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Applies the global text and background colours and the global character size in a
        ' fixed-pitch font. The right margin is set to giAvailableWndWidth, so lines wrap at that
        ' width.
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        Me.WebText.ForeColor = giColoreTesto
        Me.WebText.BackColor = giColoreSfondo
        Me.WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
        Me.WebText.RightMargin = giAvailableWndWidth
    End Sub

    ''' <summary>
    ''' Moves the caret to the numCR-th character (1-based) of the caret's line, shows the line on
    ''' braille with the cursor there and speaks from that point. Example: for a line starting at
    ''' offset 200 with 40 characters, numCR 5 gives 204 and is accepted (204 &lt;= 239), while
    ''' numCR 41 gives 240 and is ignored. A numCR of 0 or less fails the first comparison.
    ''' </summary>
    Public Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)
        Dim iStartRow As Integer
        Dim sTextRow As String
        Dim iStartColumn As Integer
        Dim iBoldStart As Integer = -1
        Dim iBoldEnd As Integer = -1
        Dim iEndRow As Integer

        iStartRow = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iStartRow)

        iEndRow = iStartRow + numCR - 1
        sTextRow = ""
        ' The helper fills in the row text, start column and bold bounds for the caret's line;
        ' only the length of the row text is used here, to bound numCR.
        getCurrentTesto1RowAtScreen(WebText, iStartRow, iCurrentVideoLine, sTextRow, iStartColumn, iBoldStart, iBoldEnd)
        If iEndRow >= iStartRow And iEndRow <= iStartRow + sTextRow.Length - 1 Then
            WebText.SelectionStart = iStartRow + numCR - 1
            WebText.DeselectAll()
            ' The braille cursor cell is numCR - 1 within the row, and both highlight arguments
            ' are -1.
            BrailleOutString(sTextRow, Len(sTextRow), True, numCR - 1, -1, -1)
            ' SayCar receives the whole text from the caret to the end.
            SayCar(WebText.Text.Substring(WebText.SelectionStart))
        End If
    End Sub

    ''' <summary>
    ''' Selects the word under the numCR-th character of the caret's line and shows it on braille
    ''' with the word bounds. The selection is announced only when it differs from the last one. It
    ''' uses the same bounds rule for numCR as OnCRMoveCursorRtbReadOnly.
    ''' </summary>
    Public Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)
        Dim iStartRow As Integer
        Dim sTextRow As String
        Dim iStartColumn As Integer
        Dim iBoldStart As Integer = -1
        Dim iBoldEnd As Integer = -1
        Dim iEndRow As Integer

        iStartRow = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iStartRow)

        iEndRow = iStartRow + numCR - 1
        sTextRow = ""
        getCurrentTesto1RowAtScreen(WebText, iStartRow, iCurrentVideoLine, sTextRow, iStartColumn, iBoldStart, iBoldEnd)

        If iEndRow >= iStartRow And iEndRow <= iStartRow + sTextRow.Length - 1 Then
            WebText.SelectionStart = iStartRow + numCR - 1
            Dim sCurrentWord As String = ""
            Dim iStartSel As Integer
            Dim iEndSel As Integer
            ' The returned bounds are treated as inclusive, hence the +1 when selecting: a word
            ' from 204 to 208 is selected as 5 characters from 204. If iEndSel is below iStartSel,
            ' nothing changes.
            GetParolaAlCursoreFromRTB(WebText, sCurrentWord, iStartSel, iEndSel)
            If iEndSel >= iStartSel Then
                WebText.DeselectAll()
                WebText.Select(iStartSel, iEndSel - iStartSel + 1)
                ' Braille offsets are made relative to the line start, with the cursor on the
                ' word's last character and the highlight from its first to its last character.
                BrailleOutString(sTextRow, Len(sTextRow), True, iEndSel - iStartRow, iStartSel - iStartRow, iEndSel - iStartRow)
                sSelectedText = WebText.SelectedText.ToString()
                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText
                    If sSelectedText <> "" Then
                        SayString(sSelectedText + gsMsg_SpazioSelezionato, 1)
                    Else
                        SayString(gsMsg_NienteSelezionato, 1)
                    End If
                    ' Only syncs the line tracker, so the next line-change check does not read
                    ' this line again.
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Accessors that let code outside the form set or read the caret line index used for
    ''' line-change announcements.
    ''' </summary>
    Public Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub
    Public Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function

    ''' <summary>
    ''' Re-reads the caret's line after WebText.Text has been replaced with a status message. The
    ''' line goes to braille, with bold bounds relative to the line start, and to speech, so each
    ''' progress message is both shown and heard.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()
        Dim iStartRow As Integer
        Dim sTextRow As String
        Dim iStartColumn As Integer
        Dim iBoldStart As Integer = -1
        Dim iBoldEnd As Integer = -1
        iStartRow = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iStartRow)
        sTextRow = ""
        getCurrentTesto1RowAtScreen(WebText, iStartRow, iCurrentVideoLine, sTextRow, iStartColumn, iBoldStart, iBoldEnd)
        BrailleOutString(sTextRow, Len(sTextRow), True, iStartColumn, iBoldStart - iStartRow, iBoldEnd - iStartRow)
        SayString(sTextRow, 1)
    End Sub


    ''' <summary>
    ''' Function-key shortcuts. Each navigation or reading key first calls StopAutoRead so that a
    ''' running auto-read cannot keep moving the caret. F9 to F12 change synthesis volume and speed
    ''' and then speak the new value, without stopping auto-read.
    ''' </summary>
    Private Sub WebText_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles WebText.PreviewKeyDown
        Dim i As Integer
        Select Case e.KeyCode
            Case Keys.F2
                StopAutoRead()
                Trova(WebText, stringaRicerca)
            Case Keys.F3
                StopAutoRead()
                TrovaSuccessivo(WebText, stringaRicerca)
            Case Keys.F5
                StopAutoRead()
                ' The message queue is processed twice after stopping and once after
                ' LeggiDalCursoreAllaFine returns, as in the two Leggi menu commands below.
                Application.DoEvents()
                Application.DoEvents()
                LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                Application.DoEvents()
            Case Keys.F6
                StopAutoRead()
                VaiAllaFrasePrecedente(WebText)
            Case Keys.F7
                StopAutoRead()
                VaiAllaFraseSuccessiva(WebText)
            Case Keys.F9
                ' The spoken value is read from the shared volumeSintesi or velocitaSintesi after
                ' the change.
                AbbassaVolumeSintesi()
                SayString(gsMsg_Volume & " " & volumeSintesi, 0)
            Case Keys.F10
                AlzaVolumeSintesi()
                SayString(gsMsg_Volume & " " & volumeSintesi, 0)
            Case Keys.F11
                AbbassaVelocitaSintesi()
                SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)
            Case Keys.F12
                AlzaVelocitaSintesi()
                SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)
            ' Ctrl on its own only stops auto-read and speech.
            Case Keys.ControlKey
                StopAutoRead()
            ' Alt opens a two-level menu inside a loop. Escape on the top list exits the Select on
            ' e.KeyCode and so leaves the handler, while Indietro or an unknown choice there
            ' leaves the loop. In a submenu, Escape exits the Select on s and Indietro exits the
            ' submenu's Select, so both redisplay the top list. An action ends the handler with
            ' Exit Sub.
            Case Keys.Menu
                StopAutoRead()
                Dim x As SelezionaStringaInLista
                Dim s As String = ""
                Do
                    x = New SelezionaStringaInLista
                    x.sLabel = gsMsg_SelezionaSpazio
                    i = 0
                    ' Each pass creates a fresh dialog and copies the shared top-level menu
                    ' strings into it by index; scelta only drives the loop.
                    For Each scelta In Elenco_Menu_Internet_IlGazzettino
                        ReDim Preserve x.stringhe(i)
                        x.stringhe(i) = Elenco_Menu_Internet_IlGazzettino(i)
                        i = i + 1
                    Next
                    x.ShowDialog()
                    If x.escape = True Then
                        Exit Select
                    End If
                    s = x.sResult
                    ' A new submenu dialog is created on every pass, so each submenu starts with
                    ' an empty list.
                    Dim x1 As New SelezionaStringaInLista
                    Select Case s
                        Case gsMenu_TornaAllaPagina
                            WebText.Focus()
                            Exit Sub
                        Case gsMenu_Indietro
                            Exit Do
                        Case gsMenu_Documento
                            x1.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each scelta In Elenco_Menu_Internet_IlGazzettino_Documento
                                ReDim Preserve x1.stringhe(i)
                                x1.stringhe(i) = Elenco_Menu_Internet_IlGazzettino_Documento(i)
                                i = i + 1
                            Next
                            x1.ShowDialog()
                            If x1.escape = True Then
                                Exit Select
                            End If
                            Select Case x1.sResult
                                ' The control switches to black on white at size 12 before saving
                                ' and then back to the screen colours, size and margin, so
                                ' SalvaDoc runs while the text shows print colours. The caret goes
                                ' back to the start of the text both times.
                                Case gsMenu_SalvaDocumento
                                    WebText.SelectAll()
                                    WebText.ForeColor = Color.Black
                                    WebText.BackColor = Color.White
                                    WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                    WebText.DeselectAll()
                                    WebText.SelectionStart = 0
                                    ' On success the title becomes the prefix plus the saved file
                                    ' name; otherwise only the prefix is shown.
                                    If SalvaDoc(WebText, sNomeFileCorrente, bFileModificato, Nothing) Then
                                        Me.Text = CStr(NOME_TESTATA) & " - " & sNomeFileCorrente.ToString
                                    Else
                                        Me.Text = CStr(NOME_TESTATA)
                                    End If
                                    WebText.SelectAll()
                                    WebText.ForeColor = giColoreTesto
                                    WebText.BackColor = giColoreSfondo
                                    WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                                    WebText.RightMargin = giAvailableWndWidth
                                    WebText.DeselectAll()
                                    WebText.SelectionStart = 0
                                    Exit Sub
                                ' Same sequence as SalvaDocumento, but through SalvaDocConNome,
                                ' which receives the same file-name and modified-flag variables.
                                Case gsMenu_SalvaDocumentoConNome
                                    WebText.SelectAll()
                                    WebText.ForeColor = Color.Black
                                    WebText.BackColor = Color.White
                                    WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                    WebText.DeselectAll()
                                    WebText.SelectionStart = 0
                                    If SalvaDocConNome(WebText, sNomeFileCorrente, bFileModificato, Nothing) Then
                                        Me.Text = CStr(NOME_TESTATA) & " - " & sNomeFileCorrente.ToString
                                    Else
                                        Me.Text = CStr(NOME_TESTATA)
                                    End If
                                    WebText.SelectAll()
                                    WebText.ForeColor = giColoreTesto
                                    WebText.BackColor = giColoreSfondo
                                    WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                                    WebText.RightMargin = giAvailableWndWidth
                                    WebText.DeselectAll()
                                    WebText.SelectionStart = 0
                                    Exit Sub
                                Case gsMenu_Indietro
                                    Exit Select
                                Case Else
                                    Exit Do
                            End Select
                        Case gsMenu_Modifica
                            x1.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each scelta In Elenco_Menu_Internet_IlGazzettino_Modifica
                                ReDim Preserve x1.stringhe(i)
                                x1.stringhe(i) = Elenco_Menu_Internet_IlGazzettino_Modifica(i)
                                i = i + 1
                            Next
                            x1.ShowDialog()
                            If x1.escape = True Then
                                Exit Select
                            End If
                            Select Case x1.sResult
                                ' Records the caret as the selection start. A later FineSelezione
                                ' selects from here to the caret.
                                Case gsMenu_InizioSelezione
                                    inizioSelezione = WebText.SelectionStart
                                    Exit Sub
                                Case gsMenu_FineSelezione
                                    fineSelezione = WebText.SelectionStart
                                    ' The length is the difference between the two marks: a start
                                    ' of 100 and a caret at 150 select 50 characters.
                                    WebText.Select(inizioSelezione, fineSelezione - inizioSelezione)
                                    Exit Sub
                                Case gsMenu_SelezionaTutto
                                    WebText.SelectAll()
                                    Exit Sub
                                Case gsMenu_Copia
                                    ' Copies the current selection, which may come from the marks
                                    ' above or from SelezionaTutto.
                                    WebText.Copy()
                                    Exit Sub
                                Case gsMenu_Indietro
                                    Exit Select
                                Case Else
                                    Exit Do
                            End Select
                        Case gsMenu_Vai
                            x1.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each scelta In Elenco_Menu_Internet_IlGazzettino_Vai
                                ReDim Preserve x1.stringhe(i)
                                x1.stringhe(i) = Elenco_Menu_Internet_IlGazzettino_Vai(i)
                                i = i + 1
                            Next
                            x1.ShowDialog()
                            If x1.escape = True Then
                                Exit Select
                            End If
                            Select Case x1.sResult
                                Case gsMenu_Trova
                                    Trova(WebText, stringaRicerca)
                                    Exit Sub
                                Case gsMenu_TrovaSuccessivo
                                    TrovaSuccessivo(WebText, stringaRicerca)
                                    Exit Sub
                                Case gsMenu_FrasePrec
                                    VaiAllaFrasePrecedente(WebText)
                                    Exit Sub
                                Case gsMenu_FraseSucc
                                    VaiAllaFraseSuccessiva(WebText)
                                    Exit Sub
                                Case gsMenu_ParagrafoPrec
                                    ' Paragraph and page moves use helpers that take no arguments,
                                    ' unlike the sentence moves, which receive WebText.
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
                                    Exit Select
                                Case Else
                                    Exit Do
                            End Select
                        Case gsMenu_Leggi
                            x1.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each scelta In Elenco_Menu_Internet_IlGazzettino_Leggi
                                ReDim Preserve x1.stringhe(i)
                                x1.stringhe(i) = Elenco_Menu_Internet_IlGazzettino_Leggi(i)
                                i = i + 1
                            Next
                            x1.ShowDialog()
                            If x1.escape = True Then
                                Exit Select
                            End If
                            Select Case x1.sResult
                                Case gsMenu_LeggiTestoSel
                                    LeggiIlTestoSelezionato(WebText)
                                    Exit Sub
                                ' Both directional reads stop any current reading first and
                                ' process pending messages around the start, as F5 does.
                                Case gsMenu_LeggiDaInizioAlCursore
                                    StopAutoRead()
                                    Application.DoEvents()
                                    Application.DoEvents()
                                    LeggiDallInizioAlCursore(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                    Application.DoEvents()
                                    Exit Sub
                                Case gsMenu_LeggiDaCursoreAllaFine
                                    StopAutoRead()
                                    Application.DoEvents()
                                    Application.DoEvents()
                                    LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                    Application.DoEvents()
                                    Exit Sub
                                Case gsMenu_LeggiFraseCorrente
                                    LeggiFraseCorrente(WebText)
                                    Exit Sub
                                Case gsMenu_Indietro
                                    Exit Select
                                Case Else
                                    Exit Do
                            End Select
                        Case gsMenu_Esci
                            ' Closes the form and leaves the loop; the handler does nothing
                            ' further.
                            Me.Close()
                            Exit Do
                        Case Else
                            Exit Do
                    End Select
                Loop
        End Select
    End Sub

    ''' <summary>
    ''' Speaks the row only when the caret is on a different line from the last announcement, and
    ''' records that line. A row that is empty, a lone CR or LF, or only whitespace is announced
    ''' with the empty-line message instead.
    ''' </summary>
    Private Sub LeggiRigaSeCambiata(ByVal sTextRow As String)
        If iCurrentVideoLine <> iCurrentVideoLineOld Then
            iCurrentVideoLineOld = iCurrentVideoLine
            If sTextRow = "" Or sTextRow = vbCr Or Trim(sTextRow) = "" Or sTextRow = vbLf Then
                SayString(gsMsg_RigaVuota, 1)
            Else
                SayString(sTextRow, 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs after every key released in WebText. It refreshes braille with the caret's line, then
    ''' speaks either the changed selection or, when the selection is unchanged, feedback chosen by
    ''' the key. Plain Home/End say start or end of line, Ctrl+Home/End start or end of document,
    ''' Ctrl+Left/Right the current word, and plain Left/Right the character at the caret. Shift
    ''' variants and all other keys read the line only if it changed.
    ''' </summary>
    Private Sub WebText_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WebText.KeyUp
        Dim iStartRow As Integer
        Dim sTextRow As String
        Dim iStartColumn As Integer
        Dim iBoldStart As Integer = -1
        Dim iBoldEnd As Integer = -1
        iStartRow = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iStartRow)
        sTextRow = ""
        getCurrentTesto1RowAtScreen(WebText, iStartRow, iCurrentVideoLine, sTextRow, iStartColumn, iBoldStart, iBoldEnd)
        BrailleOutString(sTextRow, Len(sTextRow), True, iStartColumn, iBoldStart - iStartRow, iBoldEnd - iStartRow)
        sSelectedText = WebText.SelectedText.ToString()
        ' A cleared selection also counts as a change: it is recorded without speech, and the
        ' key's own feedback is skipped on this key-up.
        If sSelectedText <> sSelectedTextOld Then
            sSelectedTextOld = sSelectedText
            If sSelectedText <> "" Then
                SayString(sSelectedText + gsMsg_SpazioSelezionato, 1)
            End If
            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
            End If
        Else
            Select Case e.KeyCode
                Case Keys.Home
                    ' Modifiers are read from Control.ModifierKeys at the time of the key-up, not
                    ' from e, so they reflect keys still held when this key is released.
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            LeggiRigaSeCambiata(sTextRow)
                        Else
                            SayString(gsMsg_InizioDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            LeggiRigaSeCambiata(sTextRow)
                        Else
                            SayString(gsMsg_InizioRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If
                ' End mirrors Home: Ctrl gives end of document, plain End gives end of line, and
                ' the Shift forms only read a changed line.
                Case Keys.End
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            LeggiRigaSeCambiata(sTextRow)
                        Else
                            SayString(gsMsg_FineDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            LeggiRigaSeCambiata(sTextRow)
                        Else
                            SayString(gsMsg_FineRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If

                Case Keys.Left, Keys.Right
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            LeggiRigaSeCambiata(sTextRow)
                        Else
                            ' With Ctrl, the word at the caret is spoken, and an empty word falls
                            ' back to reading the line if it changed.
                            Dim sWord As String = GetParolaCorrente(WebText)
                            Select Case sWord
                                Case ""
                                    LeggiRigaSeCambiata(sTextRow)
                                Case Else
                                    SayString(sWord, 1)
                                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                        iCurrentVideoLineOld = iCurrentVideoLine
                                    End If
                            End Select
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            LeggiRigaSeCambiata(sTextRow)
                        Else
                            ' At the end of the text there is no character to index, so the line
                            ' is read instead; this avoids indexing Chars at SelectionStart =
                            ' TextLength.
                            If WebText.SelectionStart >= WebText.TextLength Then
                                LeggiRigaSeCambiata(sTextRow)
                            Else
                                SayCar(WebText.Text.Chars(WebText.SelectionStart))
                                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                    iCurrentVideoLineOld = iCurrentVideoLine
                                End If
                            End If
                        End If
                    End If
                ' Up/Down, page keys and every other key only read the line when the caret changed
                ' line.
                Case Else
                    LeggiRigaSeCambiata(sTextRow)
            End Select
        End If
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' Any key combination that includes Alt is reported as handled, so the base form does not
        ' process it.
        If (keyData And Keys.Alt) <> 0 Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub WebText_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebText.Enter
        ' Enter and GotFocus publish this form and WebText in the shared globals, while Leave and
        ' LostFocus set both to Nothing, so they point here only while WebText has focus.
        CurrentControlRTB_ReadOnly = WebText
        CurrentMe = Me
    End Sub

    Private Sub WebText_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebText.GotFocus
        CurrentControlRTB_ReadOnly = WebText
        CurrentMe = Me
    End Sub

    Private Sub WebText_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebText.LostFocus
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub

    Private Sub WebText_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebText.Leave
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub

    ''' <summary>
    ''' Progress callback during auto-read. iPos is an offset from autoReadStartPosition, so a start
    ''' of 100 and an iPos of 10 put the caret at 110. The braille row is rewritten only when the
    ''' caret reaches a new line. When iPos plus iLenght reaches autoReadEndPosition, messages are
    ''' processed until the synthesiser reports done, and auto-read is stopped. Nothing happens
    ''' unless autoReadMode is True.
    ''' </summary>
    Public Sub UpdatePositionDuringAutoRead(ByVal iPos As Long, ByVal iLenght As Long)
        Dim iRealPos As Integer
        Dim iEndRealPos As Integer
        If autoReadMode = True Then
            iRealPos = CInt(Me.autoReadStartPosition + iPos)
            ' A position beyond the text is not applied, but the end check below still runs.
            If iRealPos < WebText.Text.Length Then
                WebText.SelectionStart = iRealPos
                If gbAutoReadModeKaraoke = True Then
                    ' Any exception while scanning or selecting the karaoke word is ignored, which
                    ' leaves the caret at iRealPos.
                    Try
                        iEndRealPos = iRealPos + 1
                        ' In karaoke mode the selection runs from the caret up to the next
                        ' whitespace; reading "casa mia" from offset 0 selects the four characters
                        ' of "casa". With no whitespace after it, the selection runs to the end of
                        ' the text.
                        While iEndRealPos < WebText.Text.Length
                            If Char.IsWhiteSpace(WebText.Text.Substring(iEndRealPos, 1)) Then
                                Exit While
                            Else
                                iEndRealPos = iEndRealPos + 1
                            End If
                        End While
                        WebText.Select(iRealPos, iEndRealPos - iRealPos)
                    Catch ex As Exception

                    End Try
                End If
                Dim iStartRow As Integer
                Dim sTextRow As String
                Dim iStartColumn As Integer
                Dim iBoldStart As Integer = -1
                Dim iBoldEnd As Integer = -1
                ' The line index comes from iRealPos; the braille row below is read from the
                ' caret, which sits at iRealPos or at the start of the karaoke selection.
                Me.iCurrentVideoLine = Me.WebText.GetLineFromCharIndex(iRealPos)
                If Me.iCurrentVideoLine <> Me.iCurrentVideoLineOld Then
                    ' Recording the new line means the braille row is sent once per line while
                    ' reading, not once per word.
                    Me.iCurrentVideoLineOld = Me.iCurrentVideoLine
                    If useBraille = True Then
                        iStartRow = WebText.GetFirstCharIndexOfCurrentLine()
                        sTextRow = ""
                        getCurrentTesto1RowAtScreen(WebText, iStartRow, iCurrentVideoLine, sTextRow, iStartColumn, iBoldStart, iBoldEnd)
                        Application.DoEvents()
                        BrailleOutString(sTextRow, Len(sTextRow), True, iStartColumn, iBoldStart - iStartRow, iBoldEnd - iStartRow)
                    End If
                End If
            End If
            ' The wait loop keeps the UI responsive while WaitUntilDone(1) is polled until it
            ' returns True. StopAutoRead then clears the mode so that later callbacks are ignored.
            If CInt(iPos + iLenght) >= autoReadEndPosition Then
                Do
                    Application.DoEvents()
                Loop Until sintesi.WaitUntilDone(1)
                StopAutoRead()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the auto-read flag, so UpdatePositionDuringAutoRead stops moving the caret, and stops
    ''' speech when speech output is enabled. Calling it when nothing is reading just leaves the
    ''' flag False.
    ''' </summary>
    Public Sub StopAutoRead()
        If autoReadMode = True Then
            autoReadMode = False
        End If
        If useSpeech = True Then
            StopSpeech()
        End If
    End Sub

    ''' <summary>
    ''' Appends s unless an equal string is already present, compared case-insensitively. A Nothing
    ''' array becomes a one-element array. The two FTP date lists are filled with this in step, and
    ''' the date dialog depends on their indexes matching.
    ''' </summary>
    Private Sub AddStringToArrayIfNotPresent(ByVal s As String, ByRef stringArray As String())
        Dim iCount As Integer = 0
        If Not stringArray Is Nothing Then
            For i As Integer = 0 To stringArray.Count - 1
                If String.Compare(stringArray(i), s, True) = 0 Then
                    Exit Sub
                End If
            Next
            iCount = stringArray.Count()
        Else
            iCount = 0
        End If
        ' iCount equals the old length, so ReDim to iCount adds exactly one slot at the end; every
        ' append copies the array.
        ReDim Preserve stringArray(iCount)
        stringArray(iCount) = s
    End Sub

    ''' <summary>
    ''' A Nothing list is replaced by a new empty list. An existing list gets s appended unless
    ''' Contains finds an equal item.
    ''' </summary>
    Private Sub AddStringToArrayListIfNotPresent(ByVal s As String, ByRef stringArray As ArrayList)
        If stringArray Is Nothing Then
            stringArray = New ArrayList()
        Else
            If Not stringArray.Contains(s) Then
                stringArray.Add(s)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Grows the array by one and stores a at the end, so articles keep the order in which the
    ''' pages and list rows were read. A Nothing array becomes a one-element array.
    ''' </summary>
    Private Sub AddArticleToSection(ByVal a As ARTICOLO_GIORNALE_CGR, ByRef sectionArticles As ARTICOLO_GIORNALE_CGR())
        Dim iCount As Integer = 0
        If Not sectionArticles Is Nothing Then
            iCount = sectionArticles.Count()
        Else
            iCount = 0
        End If
        ReDim Preserve sectionArticles(iCount)
        sectionArticles(iCount) = a
    End Sub


    ''' <summary>
    ''' Builds one article and appends it to the array of the edition named by sEdizione, compared
    ''' in upper case. Any other edition name drops the article.
    ''' </summary>
    Private Sub AddArticolo(stestata As String, sDataInformatica As String, sEdizione As String, sSezione As String, sOcchiello As String, _
                            sTitolo As String, sSottotitolo As String, sTesto As String)

        Dim a As ARTICOLO_GIORNALE_CGR = New ARTICOLO_GIORNALE_CGR()
        a.Testata = stestata
        ' sDataInformatica is read as eight digits: characters 0-3 are the year, 4-5 the month and
        ' 6-7 the day. Non-numeric text or an invalid date throws, which both callers catch and
        ' ignore, so that article is lost.
        a.DataGiornale = New Date(CInt(sDataInformatica.Substring(0, 4)), CInt(sDataInformatica.Substring(4, 2)), CInt(sDataInformatica.Substring(6, 2)))
        a.Sezione = sSezione
        a.Occhiello = sOcchiello
        a.Titolo = sTitolo
        a.SottoTitolo = sSottotitolo
        a.Testo = sTesto

        Select Case sEdizione.ToUpper
            Case "ANCONA"
                AddArticleToSection(a, ANCONA_Articles)
            Case "ASCOLI"
                AddArticleToSection(a, ASCOLI_Articles)
            Case "FERMO"
                AddArticleToSection(a, FERMO_Articles)
            Case "MACERATA"
                AddArticleToSection(a, MACERATA_Articles)
            Case "PESARO"
                AddArticleToSection(a, PESARO_Articles)
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Loads every article of one edition for one date. Each direct subfolder of the local
    ''' folder\date\edition path is a page with a titles.xml file. Its Page table gives the page's
    ''' edition and number, which select a section, and each Lista row of type Articolo links to an
    ''' article XML file in the same subfolder. Returns False when the edition folder is missing, or
    ''' when an error occurs outside the per-article handling, after showing the message.
    ''' </summary>
    Private Function GetArticlesFromEdizione(sDataInformatica As String, sEdizione As String) As Boolean

        Dim oMsg As Messaggio = New Messaggio()

        Try
            Dim sCartellaEdizione As String = CARTELLA_CORRIERE_ADRIATICO + "\" + sDataInformatica + "\" + sEdizione
            If Not System.IO.Directory.Exists(sCartellaEdizione) Then
                Return False
            End If
            Dim sDirectories As ReadOnlyCollection(Of String)
            ' Only direct subfolders are scanned; files lying in the edition folder itself are not
            ' read.
            sDirectories = Microsoft.VisualBasic.FileIO.FileSystem.GetDirectories(sCartellaEdizione, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, {"*.*"})
            For Each sDirectory As String In sDirectories
                If System.IO.Directory.Exists(sDirectory) Then
                    Dim ds As DataSet = New DataSet
                    ds.DataSetName = "SECTIONS"
                    Dim sTitlesXmlCompletePathFileName As String = System.IO.Path.Combine(sDirectory, "titles.xml")
                    ' A page folder without titles.xml makes FileStream throw, which ends the
                    ' whole load through the outer Catch.
                    Dim fs As New FileStream(sTitlesXmlCompletePathFileName, FileMode.Open)
                    Dim r As New XmlTextReader(fs)
                    ' With no resolver, the reader does not fetch DTDs or external entities that
                    ' the file refers to.
                    r.XmlResolver = Nothing
                    ds.ReadXml(r)
                    r.Close()
                    ' Each nested check guards against a missing table, a missing column or a null
                    ' value, and a page that fails any of them is skipped without a message.
                    If ds.Tables.Contains("Page") Then
                        If ds.Tables("Page").Rows.Count > 0 Then
                            If ds.Tables("Page").Columns.Count > 0 Then
                                If ds.Tables("Page").Columns.Contains("Edition") Then
                                    ' Only the first Page row is used. Its Edition value picks the
                                    ' section list in which Number is looked up, and an edition
                                    ' other than the five leaves sSezione empty.
                                    If ds.Tables("Page").Rows(0)("Edition") IsNot DBNull.Value Then
                                        Dim sCurEdition As String = CStr(ds.Tables("Page").Rows(0)("Edition"))
                                        Dim sNumeroPagina As String = CStr(ds.Tables("Page").Rows(0)("Number"))
                                        Dim sSezione As String = ""
                                        Select Case sCurEdition.ToUpper
                                            Case "ANCONA"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(ANCONA_Sections, sNumeroPagina)
                                            Case "ASCOLI"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(ASCOLI_Sections, sNumeroPagina)
                                            Case "FERMO"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(FERMO_Sections, sNumeroPagina)
                                            Case "MACERATA"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(MACERATA_Sections, sNumeroPagina)
                                            Case "PESARO"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(PESARO_Sections, sNumeroPagina)
                                        End Select
                                        If ds.Tables.Contains("Lista") Then
                                            If ds.Tables("Lista").Rows.Count > 0 Then
                                                ' Each Lista row is one entry on the page. Titles
                                                ' come from here, while the text, Occhiello and
                                                ' Sottotitolo come from the linked article file.
                                                For i As Integer = 0 To ds.Tables("Lista").Rows.Count - 1
                                                    If ds.Tables("Lista").Columns.Count > 0 Then
                                                        If ds.Tables("Lista").Columns.Contains("Titolo") Then
                                                            If ds.Tables("Lista").Rows(i)("Titolo") IsNot DBNull.Value Then
                                                                Dim sTitolo As String = CStr(ds.Tables("Lista").Rows(i)("Titolo"))
                                                                If ds.Tables("Lista").Columns.Contains("Tipo") Then
                                                                    If ds.Tables("Lista").Rows(i)("Tipo") IsNot DBNull.Value Then
                                                                        ' Rows of any other type are skipped.
                                                                        If CStr(ds.Tables("Lista").Rows(i)("Tipo")) = "Articolo" Then
                                                                            If ds.Tables("Lista").Columns.Contains("Link") Then
                                                                                If ds.Tables("Lista").Rows(i)("Link") IsNot DBNull.Value Then
                                                                                    Dim sLink As String = CStr(ds.Tables("Lista").Rows(i)("Link"))
                                                                                    Dim ds1 As DataSet = New DataSet
                                                                                    ds1.DataSetName = "SECTIONS"
                                                                                    Try
                                                                                        Dim sArticleXmlCompletePathFileName As String = System.IO.Path.Combine(sDirectory, sLink)
                                                                                        Dim fs1 As New FileStream(sArticleXmlCompletePathFileName, FileMode.Open)
                                                                                        Dim r1 As New XmlTextReader(fs1)
                                                                                        r1.XmlResolver = Nothing
                                                                                        ds1.ReadXml(r1)
                                                                                        r1.Close()
                                                                                    Catch ex As Exception
                                                                                        ' An unreadable or malformed article file skips only
                                                                                        ' this Lista row.
                                                                                        Continue For
                                                                                    End Try
                                                                                    ' Only the first Articolo row of the article file is
                                                                                    ' used; with no rows or no columns, nothing is
                                                                                    ' added.
                                                                                    If ds1.Tables.Contains("Articolo") Then
                                                                                        If ds1.Tables("Articolo").Rows.Count > 0 Then
                                                                                            If ds1.Tables("Articolo").Columns.Count > 0 Then
                                                                                                If ds1.Tables("Articolo").Columns.Contains("Testo") Then
                                                                                                    If ds1.Tables("Articolo").Rows(0)("Testo") IsNot DBNull.Value Then
                                                                                                        Dim sTesto As String = CStr(ds1.Tables("Articolo").Rows(0)("Testo"))
                                                                                                        ' Each text goes through ConvertOldWords and then
                                                                                                        ' ConvertHtmlTags, and the same order is used for
                                                                                                        ' the title, text, Occhiello and Sottotitolo.
                                                                                                        sTitolo = ConvertOldWords(sTitolo)
                                                                                                        sTitolo = ConvertHtmlTags(sTitolo)
                                                                                                        sTesto = ConvertOldWords(sTesto)
                                                                                                        sTesto = ConvertHtmlTags(sTesto)
                                                                                                        Dim sOcchiello As String = ""
                                                                                                        If ds1.Tables("Articolo").Columns.Contains("Occhiello") Then
                                                                                                            If ds1.Tables("Articolo").Rows(0)("Occhiello") IsNot DBNull.Value Then
                                                                                                                sOcchiello = CStr(ds1.Tables("Articolo").Rows(0)("Occhiello"))
                                                                                                                sOcchiello = ConvertOldWords(sOcchiello)
                                                                                                                sOcchiello = ConvertHtmlTags(sOcchiello)
                                                                                                            End If
                                                                                                        End If
                                                                                                        Dim sSottoTitolo As String = ""
                                                                                                        If ds1.Tables("Articolo").Columns.Contains("Sottotitolo") Then
                                                                                                            If ds1.Tables("Articolo").Rows(0)("Sottotitolo") IsNot DBNull.Value Then
                                                                                                                sSottoTitolo = CStr(ds1.Tables("Articolo").Rows(0)("Sottotitolo"))
                                                                                                                sSottoTitolo = ConvertOldWords(sSottoTitolo)
                                                                                                                sSottoTitolo = ConvertHtmlTags(sSottoTitolo)
                                                                                                            End If
                                                                                                        End If

                                                                                                        ' A section named meteo, in any letter case, is
                                                                                                        ' filed as OROSCOPO. sSezione keeps the new value,
                                                                                                        ' so later articles on the same page are filed the
                                                                                                        ' same way.
                                                                                                        If sSezione.ToLower = "meteo" Then
                                                                                                            sSezione = "OROSCOPO"
                                                                                                        End If
                                                                                                        Try
                                                                                                            ' Articles are stored under sEdizione, the folder
                                                                                                            ' the user chose, even though the section came from
                                                                                                            ' the page's own Edition value.
                                                                                                            AddArticolo(CStr(NOME_TESTATA), sDataInformatica, sEdizione, sSezione, sOcchiello, sTitolo, sSottoTitolo, sTesto)
                                                                                                        Catch ex As Exception

                                                                                                        End Try
                                                                                                    End If
                                                                                                Else
                                                                                                    ' Without a Testo column, only pages of the
                                                                                                    ' copertina section produce an article, with empty
                                                                                                    ' text and whatever title, Occhiello and Sottotitolo
                                                                                                    ' were found.
                                                                                                    If sSezione.ToLower = "copertina" Then
                                                                                                        Dim sTesto As String = ""
                                                                                                        sTitolo = ConvertOldWords(sTitolo)
                                                                                                        sTitolo = ConvertHtmlTags(sTitolo)
                                                                                                        Dim sOcchiello As String = ""
                                                                                                        If ds1.Tables("Articolo").Columns.Contains("Occhiello") Then
                                                                                                            If ds1.Tables("Articolo").Rows(0)("Occhiello") IsNot DBNull.Value Then
                                                                                                                sOcchiello = CStr(ds1.Tables("Articolo").Rows(0)("Occhiello"))
                                                                                                                sOcchiello = ConvertOldWords(sOcchiello)
                                                                                                                sOcchiello = ConvertHtmlTags(sOcchiello)
                                                                                                            End If
                                                                                                        End If
                                                                                                        Dim sSottoTitolo As String = ""
                                                                                                        If ds1.Tables("Articolo").Columns.Contains("Sottotitolo") Then
                                                                                                            If ds1.Tables("Articolo").Rows(0)("Sottotitolo") IsNot DBNull.Value Then
                                                                                                                sSottoTitolo = CStr(ds1.Tables("Articolo").Rows(0)("Sottotitolo"))
                                                                                                                sSottoTitolo = ConvertOldWords(sSottoTitolo)
                                                                                                                sSottoTitolo = ConvertHtmlTags(sSottoTitolo)
                                                                                                            End If
                                                                                                        End If
                                                                                                        Try
                                                                                                            AddArticolo(CStr(NOME_TESTATA), sDataInformatica, sEdizione, sSezione, sOcchiello, sTitolo, sSottoTitolo, sTesto)
                                                                                                        Catch ex As Exception

                                                                                                        End Try
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    End If

                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' Reached after every page folder was read, whether or not any article was added.
            Return True
        Catch ex As Exception
            oMsg.sLabel = gsMsg_ErroreSpazio + ex.Message
            oMsg.ShowDialog()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Asks the server whether an archive exists for today and for each of the nine previous days,
    ''' ten checks in all. Each date found is added as an eight-character string to the first array
    ''' and in readable form to the second, and today's readable entry gets the gsOggiSpazio prefix.
    ''' Dates without an archive are skipped, so if none is found both arrays stay as the caller
    ''' passed them. Any exception sets both arrays to Nothing.
    ''' </summary>
    Private Sub GetNomiFileGiornaliSulSitoFTP(ByVal sSiglaGiornale As String, ByRef sElencoNomiGiornaliSuFtp As String(), ByRef sElencoNomiGiornaliSuFtpFormatoUserFriendly As String())
        Try
            Dim bContinue As Boolean = True
            ' dataAttuale starts at the current local time and moves back one day per pass.
            Dim dataAttuale As Date = System.DateTime.Now
            Dim dataAttualeBackup As Date = dataAttuale
            Dim sDataInformatica As String = ""
            Dim sDataUserFriendly As String = ""
            Dim sCompleteFileNameToCheck = ""
            Dim iContatoreElementiTrovati As Integer = 0
            Do
                ' Controllo data attuale
                sDataInformatica = GetDataInformatica(dataAttuale)
                Log(sDataInformatica)

                ' Only the first pass matches, because dataAttuale moves back a day on every pass.
                If dataAttuale = dataAttualeBackup Then
                    sDataUserFriendly = gsOggiSpazio + CStr(dataAttuale.Day) + " " + GetNomeMese(dataAttuale.Month) + " " + CStr(dataAttuale.Year)
                Else
                    sDataUserFriendly = CStr(dataAttuale.Day) + " " + GetNomeMese(dataAttuale.Month) + " " + CStr(dataAttuale.Year)
                End If
                ' Logga data ciclata nel tentativo
                sCompleteFileNameToCheck = ServerIP + sSiglaGiornale + sDataInformatica + ".tar.gz"

                Log(sCompleteFileNameToCheck)

                ' A missing file only produces a log entry and does not stop the scan.
                If CheckIfFtpFileExists(sCompleteFileNameToCheck, "<FTP_USER>", "<FTP_PASSWORD>") Then
                    Log("Ftp File " & sCompleteFileNameToCheck & "exists")
                    AddStringToArrayIfNotPresent(sDataInformatica, sElencoNomiGiornaliSuFtp)
                    AddStringToArrayIfNotPresent(sDataUserFriendly, sElencoNomiGiornaliSuFtpFormatoUserFriendly)
                Else
                    Log("Ftp File " & sCompleteFileNameToCheck & "doesn't exists")
                End If

                ' Lasciare 20 giorni comporta un numero di download eccessivamente lungo
                ' La presenza di file non disponibili in quanto datati o ancora mancanti, rallenta
                ' notevolmente la richiesta. 
                ' E' quindi meglio ridurre il numero di giorni controllabili
                ' Giorni controllati = 10 anziché 20

                dataAttuale = dataAttuale.AddDays(-1)
                ' The counter counts passes, not files found, so the loop always ends after ten
                ' checks.
                iContatoreElementiTrovati += 1
                If iContatoreElementiTrovati = 10 Then
                    bContinue = False
                End If
            Loop While bContinue = True

        Catch ex As Exception
            ' On any exception both lists are dropped, and the caller then reports that no
            ' newspaper is available.
            sElencoNomiGiornaliSuFtp = Nothing
            sElencoNomiGiornaliSuFtpFormatoUserFriendly = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole session as nested dialog loops: date, edition, section, article. Escape on
    ''' the date list closes the form, and Escape on a lower list returns to the one above, reopened
    ''' on the previous choice through iElemToSelect. Download, decompression and pagine.xml
    ''' extraction are skipped when their output already exists locally. A failed download or tar
    ''' extraction deletes the file involved and closes the form.
    ''' </summary>
    Private Sub GestisciCorriereAdriatico()
        Dim oMsg As Messaggio = New Messaggio()
        Dim oSN As SiNo = New SiNo()
        Dim oMsgWait As Messaggio = New Messaggio()
        Dim sDataInformaticaGiornaleScelto As String = ""

        Try
            ' Status messages are written into WebText and announced through UpdateFirstRowOnBS,
            ' and the message queue is processed so they appear before the slow step.
            WebText.Text = gsVerificaGiornaliDisponibiliAttendere
            UpdateFirstRowOnBS()
            Application.DoEvents()

            Dim sGiornaliDisponibiliInFTP As String() = Nothing
            Dim sGiornaliDisponibiliInFTPFormatoAmbienteTestuale As String() = Nothing
            GetNomiFileGiornaliSulSitoFTP(CStr(SIGLA_GIORNALE), sGiornaliDisponibiliInFTP, sGiornaliDisponibiliInFTPFormatoAmbienteTestuale)
            ' A Nothing date list, whether no archive was found or an error occurred, leads
            ' straight to the no-newspaper message.
            If Not sGiornaliDisponibiliInFTP Is Nothing Then
                Log("sElencoNomiGiornaliSuFtp ok")
                Dim oSelezionaStringaInListaSpazio As SelezionaStringaInLista = New SelezionaStringaInLista
                oSelezionaStringaInListaSpazio.sLabel = gsSelezionaGiornale
                Dim kk As Integer = 0
                ' The dialog shows the readable dates, but the chosen index is used on the raw
                ' date array, which only works because both arrays were filled in step.
                For Each scelta As String In sGiornaliDisponibiliInFTPFormatoAmbienteTestuale
                    ReDim Preserve oSelezionaStringaInListaSpazio.stringhe(kk)
                    oSelezionaStringaInListaSpazio.stringhe(kk) = sGiornaliDisponibiliInFTPFormatoAmbienteTestuale(kk)
                    kk += 1
                Next
                ' iElemToSelect keeps the last chosen date so that the list reopens on it after
                ' returning from the edition level.
                Dim iElemToSelect As Integer = -1
                Dim iPosizioneInArray As Integer
                Do
                    If iElemToSelect <> -1 Then
                        oSelezionaStringaInListaSpazio.iElemToSelect = iElemToSelect
                    End If
                    Application.DoEvents()
                    oSelezionaStringaInListaSpazio.ShowDialog()
                    If oSelezionaStringaInListaSpazio.escape = True Then
                        ' Escape here closes the form; the Shown handler still runs its cleanup
                        ' afterwards.
                        Me.Close()
                        Exit Sub
                    Else
                        Dim sSpazioSelected As String = oSelezionaStringaInListaSpazio.sResult
                        iElemToSelect = oSelezionaStringaInListaSpazio.iResult
                        iPosizioneInArray = iElemToSelect

                        ' The raw date chosen here is used to build every local path and the
                        ' article load for this pass.
                        sDataInformaticaGiornaleScelto = sGiornaliDisponibiliInFTP(iPosizioneInArray)
                        Dim sCompleteFileName As String = CARTELLA_CORRIERE_ADRIATICO + "\" + SIGLA_GIORNALE + sGiornaliDisponibiliInFTP(iPosizioneInArray) + ".tar.gz"
                        ' An archive that is already on disk is reused without contacting the
                        ' server.
                        If System.IO.File.Exists(sCompleteFileName) = False Then
                            WebText.Text = gsScaricamentoGiornaleAttendere
                            UpdateFirstRowOnBS()
                            Application.DoEvents()
                            ' The download receives the local path, the full remote URL and the
                            ' base URL. On failure, any partial local file is deleted before the
                            ' form closes.
                            If DownloadFileFtpByIpAndCredentials(sCompleteFileName, CStr(ServerIP + SIGLA_GIORNALE + sGiornaliDisponibiliInFTP(iPosizioneInArray) + ".tar.gz"), ServerIP, "<FTP_USER>", "<FTP_PASSWORD>") = False Then
                                oMsg.sLabel = gsMsg_ErroreRich
                                oMsg.ShowDialog()
                                Try
                                    If System.IO.File.Exists(sCompleteFileName) = True Then
                                        System.IO.File.Delete(sCompleteFileName)
                                    End If
                                Catch ex As Exception

                                End Try
                                Me.Close()
                                Exit Sub
                            End If
                        End If
                        Dim sCompleteFileName1 As String = CARTELLA_CORRIERE_ADRIATICO + "\" + SIGLA_GIORNALE + sGiornaliDisponibiliInFTP(iPosizioneInArray) + ".tar"
                        ' The check looks for the .tar beside the .tar.gz; if that file exists,
                        ' decompression is skipped.
                        If System.IO.File.Exists(sCompleteFileName1) = False Then
                            Try
                                WebText.Text = gsEstrazioneSpazio + gsMsg_VirgolaSpazioAttendere
                                UpdateFirstRowOnBS()
                                Application.DoEvents()
                                ' A decompression failure only returns to the Shown handler, which
                                ' then deletes the local files and closes the form.
                                If DecompressFileGZ(New FileInfo(sCompleteFileName)) = False Then
                                    oMsg.sLabel = "Errore nella decompressione del file. Premi invio"
                                    oMsg.ShowDialog()
                                    Exit Sub
                                End If
                            Catch ex As Exception
                                oMsg.sLabel = "Errore nella decompressione del file. Premi invio"
                                oMsg.ShowDialog()
                                Exit Sub
                            End Try
                        End If
                        Dim sCartella As String = ""
                        Dim oSelezionaStringaInListaEdizioni As SelezionaStringaInLista = New SelezionaStringaInLista
                        oSelezionaStringaInListaEdizioni.sLabel = gsSelezionaArea
                        kk = 0
                        For Each scelta As String In EDIZIONI_CORRIERE_ADRIATICO
                            ReDim Preserve oSelezionaStringaInListaEdizioni.stringhe(kk)
                            oSelezionaStringaInListaEdizioni.stringhe(kk) = EDIZIONI_CORRIERE_ADRIATICO(kk)
                            kk += 1
                        Next
                        ' iEdizSelected reopens the edition list on the last choice.
                        Dim iEdizSelected = -1
                        Do
                            If iEdizSelected <> -1 Then
                                oSelezionaStringaInListaEdizioni.iElemToSelect = iEdizSelected
                            End If
                            Application.DoEvents()
                            oSelezionaStringaInListaEdizioni.ShowDialog()
                            If oSelezionaStringaInListaEdizioni.escape = True Then
                                Exit Do
                            Else
                                sCartella = oSelezionaStringaInListaEdizioni.sResult
                                iEdizSelected = oSelezionaStringaInListaEdizioni.iResult
                                Dim j As Integer
                                ' Maps the chosen display name back to its folder name by matching
                                ' on the same index, ignoring case. If nothing matches, sCartella
                                ' keeps the display text.
                                For j = 0 To EDIZIONI_CORRIERE_ADRIATICO.Count() - 1
                                    If sCartella.ToLower = EDIZIONI_CORRIERE_ADRIATICO(j).ToLower Then
                                        sCartella = EDIZIONI_CORRIERE_ADRIATICO_NOMI_CARTELLE(j)
                                    End If
                                Next
                                WebText.Text = gsEstrazioneSpazio + gsMsg_VirgolaSpazioAttendere
                                UpdateFirstRowOnBS()
                                Application.DoEvents()
                                ' Extracts the chosen edition's folder from the .tar, and does so
                                ' again each time an edition is chosen.
                                If ExtractAllFilesFromFolder(sCompleteFileName1, sCartella) = False Then
                                    oMsg.sLabel = gsErroreEstrazione
                                    oMsg.ShowDialog()
                                    Try
                                        If System.IO.File.Exists(sCompleteFileName1) = True Then
                                            System.IO.File.Delete(sCompleteFileName1)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Me.Close()
                                    Exit Sub
                                End If
                                ' pagine.xml is looked for under the local folder\date\Website,
                                ' and is extracted from the .tar only when it is missing.
                                Dim sWebSitesPagineXMLCompleteFileName = CARTELLA_CORRIERE_ADRIATICO + "\" + sGiornaliDisponibiliInFTP(iPosizioneInArray) + "\Website\pagine.xml"

                                If System.IO.File.Exists(sWebSitesPagineXMLCompleteFileName) = False Then
                                    Try
                                        If ExtractFileFromTarFile(sCompleteFileName1, "pagine.xml") = False Then
                                            oMsg.sLabel = "Errore nella decompressione del file. Premi invio"
                                            oMsg.ShowDialog()
                                            Exit Sub
                                        End If
                                    Catch ex As Exception
                                        oMsg.sLabel = "Errore nella decompressione del file. Premi invio"
                                        oMsg.ShowDialog()
                                        Exit Sub
                                    End Try
                                End If
                                ' Rebuilds all five section lists, and the list for the chosen
                                ' edition then fills the section dialog.
                                GetSectionsAndPagesFromPagineXMLFile(sWebSitesPagineXMLCompleteFileName)
                                Dim sSezione As String = ""
                                Dim oSelezionaStringaInListaSezioni As SelezionaStringaInLista = New SelezionaStringaInLista
                                oSelezionaStringaInListaSezioni.sLabel = gsSelezionaSezione
                                kk = 0
                                ' Only the chosen edition's sections are listed, in the order they
                                ' were first met in pagine.xml.
                                Select Case sCartella.ToUpper
                                    Case "ANCONA"
                                        For Each scelta As SEZIONE_GIORNALE_CGR In ANCONA_Sections
                                            ReDim Preserve oSelezionaStringaInListaSezioni.stringhe(kk)
                                            oSelezionaStringaInListaSezioni.stringhe(kk) = CType(ANCONA_Sections(kk), SEZIONE_GIORNALE_CGR).nomeSezione
                                            kk += 1
                                        Next
                                    Case "ASCOLI"
                                        For Each scelta As SEZIONE_GIORNALE_CGR In ASCOLI_Sections
                                            ReDim Preserve oSelezionaStringaInListaSezioni.stringhe(kk)
                                            oSelezionaStringaInListaSezioni.stringhe(kk) = CType(ASCOLI_Sections(kk), SEZIONE_GIORNALE_CGR).nomeSezione
                                            kk += 1
                                        Next
                                    Case "FERMO"
                                        For Each scelta As SEZIONE_GIORNALE_CGR In FERMO_Sections
                                            ReDim Preserve oSelezionaStringaInListaSezioni.stringhe(kk)
                                            oSelezionaStringaInListaSezioni.stringhe(kk) = CType(FERMO_Sections(kk), SEZIONE_GIORNALE_CGR).nomeSezione
                                            kk += 1
                                        Next
                                    Case "MACERATA"
                                        For Each scelta As SEZIONE_GIORNALE_CGR In MACERATA_Sections
                                            ReDim Preserve oSelezionaStringaInListaSezioni.stringhe(kk)
                                            oSelezionaStringaInListaSezioni.stringhe(kk) = CType(MACERATA_Sections(kk), SEZIONE_GIORNALE_CGR).nomeSezione
                                            kk += 1
                                        Next
                                    Case "PESARO"
                                        For Each scelta As SEZIONE_GIORNALE_CGR In PESARO_Sections
                                            ReDim Preserve oSelezionaStringaInListaSezioni.stringhe(kk)
                                            oSelezionaStringaInListaSezioni.stringhe(kk) = CType(PESARO_Sections(kk), SEZIONE_GIORNALE_CGR).nomeSezione
                                            kk += 1
                                        Next
                                End Select
                                ' iSectionSelected reopens the section list on the last choice.
                                Dim iSectionSelected = -1
                                Do
                                    If iSectionSelected <> -1 Then
                                        oSelezionaStringaInListaSezioni.iElemToSelect = iSectionSelected
                                    End If
                                    Application.DoEvents()
                                    oSelezionaStringaInListaSezioni.ShowDialog()
                                    If oSelezionaStringaInListaSezioni.escape = True Then
                                        Exit Do
                                    Else
                                        sSezione = oSelezionaStringaInListaSezioni.sResult
                                        iSectionSelected = oSelezionaStringaInListaSezioni.iResult
                                        ' Articles are reloaded from disk on every section choice.
                                        ' The arrays are cleared first because AddArticleToSection
                                        ' only appends.
                                        ANCONA_Articles = Nothing
                                        ASCOLI_Articles = Nothing
                                        FERMO_Articles = Nothing
                                        MACERATA_Articles = Nothing
                                        PESARO_Articles = Nothing
                                        ' A failed load deletes the .tar, so the next session
                                        ' decompresses the archive again, and then closes the
                                        ' form.
                                        If Not GetArticlesFromEdizione(sDataInformaticaGiornaleScelto, sCartella) Then
                                            oMsg.sLabel = gsErroreElaborazioneDati
                                            oMsg.ShowDialog()
                                            Try
                                                If System.IO.File.Exists(sCompleteFileName1) = True Then
                                                    System.IO.File.Delete(sCompleteFileName1)
                                                End If
                                            Catch ex As Exception

                                            End Try
                                            Me.Close()
                                            Exit Sub
                                        End If
                                        ' Maps a position in the title list to the article's index
                                        ' in the edition array, with sections compared ignoring
                                        ' case. Example: articles in sections [Cronaca, Sport,
                                        ' Cronaca] list the first and third titles with the map
                                        ' {0, 2}, so choosing the second title opens article 2.
                                        Dim IndexesOfArticlesinSelectedSection() As Integer = Nothing
                                        Dim oSelezionaStringaInListaArticoli As SelezionaStringaInLista = New SelezionaStringaInLista
                                        oSelezionaStringaInListaArticoli.sLabel = gsSelezionaArticolo
                                        kk = 0
                                        Select Case sCartella.ToUpper
                                            Case "ANCONA"
                                                Dim iArticleIndex = 0
                                                If ANCONA_Articles IsNot Nothing Then
                                                    For Each a As ARTICOLO_GIORNALE_CGR In ANCONA_Articles
                                                        If a.Sezione.ToLower = sSezione.ToLower Then
                                                            ReDim Preserve oSelezionaStringaInListaArticoli.stringhe(kk)
                                                            oSelezionaStringaInListaArticoli.stringhe(kk) = a.Titolo
                                                            ReDim Preserve IndexesOfArticlesinSelectedSection(kk)
                                                            IndexesOfArticlesinSelectedSection(kk) = iArticleIndex
                                                            kk += 1
                                                        End If
                                                        iArticleIndex = iArticleIndex + 1
                                                    Next
                                                End If
                                            Case "ASCOLI"
                                                Dim iArticleIndex = 0
                                                If ASCOLI_Articles IsNot Nothing Then
                                                    For Each a As ARTICOLO_GIORNALE_CGR In ASCOLI_Articles
                                                        If a.Sezione.ToLower = sSezione.ToLower Then
                                                            ReDim Preserve oSelezionaStringaInListaArticoli.stringhe(kk)
                                                            oSelezionaStringaInListaArticoli.stringhe(kk) = a.Titolo
                                                            ReDim Preserve IndexesOfArticlesinSelectedSection(kk)
                                                            IndexesOfArticlesinSelectedSection(kk) = iArticleIndex
                                                            kk += 1
                                                        End If
                                                        iArticleIndex = iArticleIndex + 1
                                                    Next
                                                End If
                                            Case "FERMO"
                                                Dim iArticleIndex = 0
                                                If FERMO_Articles IsNot Nothing Then
                                                    For Each a As ARTICOLO_GIORNALE_CGR In FERMO_Articles
                                                        If a.Sezione.ToLower = sSezione.ToLower Then
                                                            ReDim Preserve oSelezionaStringaInListaArticoli.stringhe(kk)
                                                            oSelezionaStringaInListaArticoli.stringhe(kk) = a.Titolo
                                                            ReDim Preserve IndexesOfArticlesinSelectedSection(kk)
                                                            IndexesOfArticlesinSelectedSection(kk) = iArticleIndex
                                                            kk += 1
                                                        End If
                                                        iArticleIndex = iArticleIndex + 1
                                                    Next
                                                End If
                                            Case "MACERATA"
                                                Dim iArticleIndex = 0
                                                If MACERATA_Articles IsNot Nothing Then
                                                    For Each a As ARTICOLO_GIORNALE_CGR In MACERATA_Articles
                                                        If a.Sezione.ToLower = sSezione.ToLower Then
                                                            ReDim Preserve oSelezionaStringaInListaArticoli.stringhe(kk)
                                                            oSelezionaStringaInListaArticoli.stringhe(kk) = a.Titolo
                                                            ReDim Preserve IndexesOfArticlesinSelectedSection(kk)
                                                            IndexesOfArticlesinSelectedSection(kk) = iArticleIndex
                                                            kk += 1
                                                        End If
                                                        iArticleIndex = iArticleIndex + 1
                                                    Next
                                                End If
                                            Case "PESARO"
                                                Dim iArticleIndex = 0
                                                If PESARO_Articles IsNot Nothing Then
                                                    For Each a As ARTICOLO_GIORNALE_CGR In PESARO_Articles
                                                        If a.Sezione.ToLower = sSezione.ToLower Then
                                                            ReDim Preserve oSelezionaStringaInListaArticoli.stringhe(kk)
                                                            oSelezionaStringaInListaArticoli.stringhe(kk) = a.Titolo
                                                            ReDim Preserve IndexesOfArticlesinSelectedSection(kk)
                                                            IndexesOfArticlesinSelectedSection(kk) = iArticleIndex
                                                            kk += 1
                                                        End If
                                                        iArticleIndex = iArticleIndex + 1
                                                    Next
                                                End If
                                        End Select
                                        ' When no article matches, stringhe stays Nothing, a
                                        ' message is shown and the section list comes back.
                                        If oSelezionaStringaInListaArticoli.stringhe Is Nothing Then
                                            oMsg.sLabel = "Nessun articolo trovato nella sezione " + sSezione + ". Premi invio."
                                            oMsg.ShowDialog()
                                        Else
                                            ' iArticleSelected reopens the title list on the
                                            ' article just read once the viewer closes.
                                            Dim iArticleSelected = -1
                                            Do
                                                If iArticleSelected <> -1 Then
                                                    oSelezionaStringaInListaArticoli.iElemToSelect = iArticleSelected
                                                End If
                                                Application.DoEvents()
                                                oSelezionaStringaInListaArticoli.ShowDialog()
                                                If oSelezionaStringaInListaArticoli.escape = True Then
                                                    Exit Do
                                                Else
                                                    iArticleSelected = oSelezionaStringaInListaArticoli.iResult
                                                    Dim oArticoloGiornaleCGR As ARTICOLO_GIORNALE_CGR = Nothing

                                                    Select Case sCartella.ToUpper
                                                        Case "ANCONA"
                                                            ' ElementAt picks the map entry for the chosen title
                                                            ' position, which indexes the edition's article
                                                            ' array.
                                                            oArticoloGiornaleCGR = ANCONA_Articles(IndexesOfArticlesinSelectedSection.ElementAt(iArticleSelected))
                                                        Case "ASCOLI"
                                                            oArticoloGiornaleCGR = ASCOLI_Articles(IndexesOfArticlesinSelectedSection.ElementAt(iArticleSelected))
                                                        Case "FERMO"
                                                            oArticoloGiornaleCGR = FERMO_Articles(IndexesOfArticlesinSelectedSection.ElementAt(iArticleSelected))
                                                        Case "MACERATA"
                                                            oArticoloGiornaleCGR = MACERATA_Articles(IndexesOfArticlesinSelectedSection.ElementAt(iArticleSelected))
                                                        Case "PESARO"
                                                            oArticoloGiornaleCGR = PESARO_Articles(IndexesOfArticlesinSelectedSection.ElementAt(iArticleSelected))
                                                    End Select

                                                    ' Each non-empty part goes on its own line, in the
                                                    ' order Occhiello, Titolo, SottoTitolo, Testo.
                                                    Dim sTextToShow As String = ""
                                                    If oArticoloGiornaleCGR.Occhiello <> "" Then
                                                        sTextToShow &= oArticoloGiornaleCGR.Occhiello & vbCrLf
                                                    End If
                                                    If oArticoloGiornaleCGR.Titolo <> "" Then
                                                        sTextToShow &= oArticoloGiornaleCGR.Titolo & vbCrLf
                                                    End If
                                                    If oArticoloGiornaleCGR.SottoTitolo <> "" Then
                                                        sTextToShow &= oArticoloGiornaleCGR.SottoTitolo & vbCrLf
                                                    End If
                                                    If oArticoloGiornaleCGR.Testo <> "" Then
                                                        sTextToShow &= oArticoloGiornaleCGR.Testo & vbCrLf
                                                    End If
                                                    ' A new viewer is created for each article and
                                                    ' receives the global auto-read setting.
                                                    Dim oVisualizzaTesto As VisualizzaTesto = New VisualizzaTesto()
                                                    oVisualizzaTesto.sTestoDaVisualizzare = sTextToShow
                                                    oVisualizzaTesto.bLetturaAutomatica = gbAutoReadMode
                                                    Application.DoEvents()
                                                    oVisualizzaTesto.ShowDialog()

                                                End If
                                            Loop
                                        End If
                                    End If
                                Loop
                            End If
                        Loop
                    End If
                Loop
            Else
                Log("sElencoNomiGiornaliSuFtp nothing")
                oMsg.sLabel = gsNessunGiornaleDisponibile
                oMsg.ShowDialog()
            End If
        Catch ex As Exception
            oMsg.sLabel = gsMsg_ErroreSpazio + ex.Message
            oMsg.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the local copies for today and the previous iNGiorniFa - 1 days: the extracted date
    ''' folder, the .tar and the .tar.gz. A failure on one day is ignored and the loop moves on to
    ''' the previous day. The loop ends only when the pass count equals iNGiorniFa, so callers pass
    ''' a positive count.
    ''' </summary>
    Private Sub EliminaGiornaliInLocaleFinoAGiorniFa(ByVal iNGiorniFa As Integer)
        Try
            Dim bContinue As Boolean = True
            Dim dataAttuale As Date = System.DateTime.Now
            Dim sDataInformatica As String = ""
            Dim sCartella As String = ""
            Dim sTarCompleteFileName As String = ""
            Dim sTarGzCompleteFileName As String = ""
            Dim iContatoreElementiTrovati As Integer = 0
            Do
                sDataInformatica = GetDataInformatica(dataAttuale)
                sTarCompleteFileName = CARTELLA_CORRIERE_ADRIATICO + "\" + SIGLA_GIORNALE + sDataInformatica + ".tar"
                sTarGzCompleteFileName = CARTELLA_CORRIERE_ADRIATICO + "\" + SIGLA_GIORNALE + sDataInformatica + ".tar.gz"
                sCartella = CARTELLA_CORRIERE_ADRIATICO + "\" + sDataInformatica
                Try
                    If System.IO.Directory.Exists(sCartella) = True Then
                        ' DeleteAllContents removes the date folder together with every extracted
                        ' edition and the Website folder holding pagine.xml.
                        My.Computer.FileSystem.DeleteDirectory(sCartella, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    End If
                    If System.IO.File.Exists(sTarCompleteFileName) Then
                        My.Computer.FileSystem.DeleteFile(sTarCompleteFileName)
                    End If
                    If System.IO.File.Exists(sTarGzCompleteFileName) Then
                        My.Computer.FileSystem.DeleteFile(sTarGzCompleteFileName)
                    End If
                Catch ex As Exception

                End Try
                dataAttuale = dataAttuale.AddDays(-1)
                iContatoreElementiTrovati += 1
                If iContatoreElementiTrovati = iNGiorniFa Then
                    bContinue = False
                End If
            Loop While bContinue = True

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The whole session runs inside this handler because every step is a modal dialog. When
    ''' GestisciCorriereAdriatico returns, the last ten days of local files are removed and the form
    ''' closes.
    ''' </summary>
    Private Sub WebIlCorriereAdriatico_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If bFullScreen = True Then
            statoForm.Maximize(Me)
        End If
        GestisciCorriereAdriatico()
        ' Eliminare tutti i giornali da locale, trattasi di rassegna stampa non archivio di giornali
        EliminaGiornaliInLocaleFinoAGiorniFa(10)
        Me.Close()

    End Sub

    ''' <summary>
    ''' Creates or empties the five section lists, so that a new pagine.xml read starts from empty
    ''' lists. Returns False only if this throws.
    ''' </summary>
    Private Function InitSections() As Boolean
        Try
            If ANCONA_Sections Is Nothing Then
                ANCONA_Sections = New ArrayList()
            Else
                ANCONA_Sections.Clear()
            End If

            If ASCOLI_Sections Is Nothing Then
                ASCOLI_Sections = New ArrayList()
            Else
                ASCOLI_Sections.Clear()
            End If

            If FERMO_Sections Is Nothing Then
                FERMO_Sections = New ArrayList()
            Else
                FERMO_Sections.Clear()
            End If

            If MACERATA_Sections Is Nothing Then
                MACERATA_Sections = New ArrayList()
            Else
                MACERATA_Sections.Clear()
            End If

            If PESARO_Sections Is Nothing Then
                PESARO_Sections = New ArrayList()
            Else
                PESARO_Sections.Clear()
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Adds sNumeroPagina to the section named sNomeSezione in this edition, matched exactly and
    ''' case-sensitively, and creates the section when it is absent. A repeated page is not added
    ''' twice, and a Nothing edition is ignored. Example: rows (Cronaca, 5), (Cronaca, 6), (Sport,
    ''' 30) give Cronaca {5, 6} and Sport {30}.
    ''' </summary>
    Private Sub AddSectionAndPageNumber2Edition(ByRef Edition As ArrayList, sNomeSezione As String, sNumeroPagina As String)
        If Not Edition Is Nothing Then
            Dim SezioneTemp As SEZIONE_GIORNALE_CGR = New SEZIONE_GIORNALE_CGR
            SezioneTemp.nomeSezione = sNomeSezione
            Dim bLoaded As Boolean = False
            For i As Integer = 0 To Edition.Count - 1
                If CType(Edition(i), SEZIONE_GIORNALE_CGR).nomeSezione = sNomeSezione Then
                    If CType(Edition(i), SEZIONE_GIORNALE_CGR).NumeroPagineSezione.Contains(sNumeroPagina) = False Then
                        CType(Edition(i), SEZIONE_GIORNALE_CGR).NumeroPagineSezione.Add(sNumeroPagina)
                    End If
                    bLoaded = True
                    Exit For
                End If
            Next
            If bLoaded = False Then
                ' A new section starts with its own page list holding just this page.
                SezioneTemp.NumeroPagineSezione = New ArrayList
                SezioneTemp.NumeroPagineSezione.Add(sNumeroPagina)
                Edition.Add(SezioneTemp)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns the name of the first section whose page list holds sNumeroPagina, or an empty
    ''' string when the edition is Nothing or no section has that page. Page numbers are compared as
    ''' exact strings, so 5 and 05 are different pages.
    ''' </summary>
    Private Function GetSezioneFromEdizioneAndPageNumber(Edition As ArrayList, sNumeroPagina As String) As String
        If Edition Is Nothing Then
            Return ""
        Else
            For i As Integer = 0 To Edition.Count - 1
                If CType(Edition(i), SEZIONE_GIORNALE_CGR).NumeroPagineSezione.Contains(sNumeroPagina) Then
                    Return CType(Edition(i), SEZIONE_GIORNALE_CGR).nomeSezione
                End If
            Next
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Reads pagine.xml and files each Page row under its edition, using the Edizione, Sezione and
    ''' Numero columns. Rows whose section is PUBBLICITA or INFORMAZIONE_PUBBLICITARIA are skipped.
    ''' Returns False if the file cannot be read, if the lists cannot be reset, or if a row is
    ''' missing a column or holds a null; in that last case the lists may be partly filled.
    ''' </summary>
    Private Function GetSectionsAndPagesFromPagineXMLFile(sWebsitesPagineXmlCompleteFileName As String) As Boolean
        Dim ds As DataSet = New DataSet
        ds.DataSetName = "GIORNALINO"
        Try
            Dim fs As New FileStream(sWebsitesPagineXmlCompleteFileName, FileMode.Open)
            Dim r As New XmlTextReader(fs)
            r.XmlResolver = Nothing
            ds.ReadXml(r)
            r.Close()
        Catch ex As Exception
            Return False
        End Try
        If InitSections() = False Then
            Return False
        Else
            Try
                ' A missing Page table or column, or a null value, throws here and returns False
                ' through the Catch.
                For i As Integer = 0 To ds.Tables("Page").Rows.Count - 1
                    Dim sCurEdition As String = CStr(ds.Tables("Page").Rows(i)("Edizione"))
                    Dim sCurSection As String = CStr(ds.Tables("Page").Rows(i)("Sezione"))
                    Dim sCurPageNumber As String = CStr(ds.Tables("Page").Rows(i)("Numero"))
                    ' Advertising pages never become sections, so their page numbers map to no
                    ' section name when articles are loaded.
                    If (sCurSection <> "PUBBLICITA" And sCurSection <> "INFORMAZIONE_PUBBLICITARIA") Then
                        ' Edition matching ignores case, while the section name keeps its original
                        ' case for the exact match in AddSectionAndPageNumber2Edition.
                        Select Case sCurEdition.ToUpper
                            Case "ANCONA"
                                AddSectionAndPageNumber2Edition(ANCONA_Sections, sCurSection, sCurPageNumber)
                            Case "ASCOLI"
                                AddSectionAndPageNumber2Edition(ASCOLI_Sections, sCurSection, sCurPageNumber)
                            Case "FERMO"
                                AddSectionAndPageNumber2Edition(FERMO_Sections, sCurSection, sCurPageNumber)
                            Case "MACERATA"
                                AddSectionAndPageNumber2Edition(MACERATA_Sections, sCurSection, sCurPageNumber)
                            Case "PESARO"
                                AddSectionAndPageNumber2Edition(PESARO_Sections, sCurSection, sCurPageNumber)
                        End Select
                    End If
                Next
                Return True
            Catch ex As Exception
                Return False
            End Try
        End If
    End Function

End Class
