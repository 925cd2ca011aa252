' Downloads a dated newspaper archive from an FTP server, unpacks it, and turns its XML files into
' per-edition section lists and article arrays, which the user walks through in modal list dialogs
' (date, then edition, then section, then article) before each article opens in a text viewer. The
' same form drives the accessible reading of the read-only WebText box: it sends the caret line to
' Braille and speaks characters, words, lines or selections on key, routing and auto-read events.
' Shown runs the whole session synchronously: GestisciMessaggero calls
' GetNomiFileGiornaliSulSitoFTP, then GetSectionsAndPagesFromPagineXMLFile, then
' GetArticlesFromEdizione, and afterwards the local cache is deleted and the form closes. Sections
' must be loaded before articles, because each article's section name comes from a page-number
' lookup in the eleven *_Sections lists. Those lists and the matching *_Articles arrays are keyed
' by edition folder names such as "01_NAZIONALE".
Imports System
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.IO
Imports System.Media
Imports System.Xml
Imports System.Data

''' <summary>
''' The form derives from the application's shared form base and is used modally: its Shown handler
''' runs the complete browse session and then closes the window.
''' </summary>
Public Class WebIlMessaggero
    Inherits Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' Base FTP URL. The prefix, the date string and ".tar.gz" are appended to it directly, both
    ''' when checking which files exist and when downloading, so it must end with a slash.
    ''' </summary>
    Dim ServerIP As String = "ftp://203.0.113.10/"
    ''' <summary>
    ''' Used only in Shown, to maximize the window when bFullScreen is set.
    ''' </summary>
    Dim statoForm As New FormState

    'variabili per autoread
    Dim autoReadMode As Boolean = False
    ''' <summary>
    ''' The auto-read fields are handed to the reading helpers. UpdatePositionDuringAutoRead treats
    ''' autoReadStartPosition as the base offset for the positions it receives, and compares those
    ''' positions with autoReadEndPosition to decide when reading is finished.
    ''' </summary>
    Dim autoReadStartPosition As Integer = 0
    Dim autoReadEndPosition As Integer = 0

    ''' <summary>
    ''' The *Old copies hold the last line and the last selection already announced, so speech is
    ''' produced only when the caret changes line or the selection text changes.
    ''' </summary>
    Dim iCurrentVideoLine As Integer = 0
    Dim iCurrentVideoLineOld As Integer = 0
    Dim sSelectedText As String = ""
    Dim sSelectedTextOld As String = ""

    ''' <summary>
    ''' These are passed to SalvaDoc and SalvaDocConNome. After a successful save the window title
    ''' shows sNomeFileCorrente.
    ''' </summary>
    Dim sNomeFileCorrente As String = ""
    Dim bFileModificato As Boolean = False

    ''' <summary>
    ''' inizioSelezione is recorded by the "start selection" menu item and fineSelezione by the "end
    ''' selection" item; stringaRicerca is shared between Trova and TrovaSuccessivo so that "find
    ''' next" continues the last search.
    ''' </summary>
    Dim inizioSelezione As Integer = 0
    Dim fineSelezione As Integer = 0
    Dim stringaRicerca As String = ""
    Dim caricamentoCompletato As Boolean = False

    Private SIGLA_GIORNALE = "MES"
    Private NOME_TESTATA = "Il Messaggero"
    ''' <summary>
    ''' Parallel to EDIZIONI_MESSAGGERO_NOMI_CARTELLE: the display name at index z maps to the
    ''' folder name at the same index, for example index 5 "Viterbo" maps to "02_VITERBO". Both
    ''' arrays must keep the same length and order.
    ''' </summary>
    Private EDIZIONI_MESSAGGERO() As String = {"Nazionale", "Città di Roma", "Area Metropolitana", "Ostia", "Civitavecchia", "Viterbo", "Rieti", "Frosinone", "Latina", "Umbria", "Abruzzo"}
    Private EDIZIONI_MESSAGGERO_NOMI_CARTELLE() As String = {"01_NAZIONALE", "20_CITTA", "11_METROPOLIT", "19_METOSTIA", "10_CIV_VECCHIA", "02_VITERBO", "03_RIETI", "04_FROSINONE", "05_LATINA", "06_UMBRIA", "08_ABRUZZO"}

    ''' <summary>
    ''' Each list holds SEZIONE_GIORNALE_CGR items built from pagine.xml: one item per section name,
    ''' with the page numbers that belong to it. InitSections creates or clears all eleven lists.
    ''' </summary>
    Dim NAZIONALE_Sections As ArrayList
    Dim VITERBO_Sections As ArrayList
    Dim RIETI_Sections As ArrayList
    Dim FROSINONE_Sections As ArrayList
    Dim LATINA_Sections As ArrayList
    Dim UMBRIA_Sections As ArrayList
    Dim ABRUZZO_Sections As ArrayList
    Dim CIV_VECCHIA_Sections As ArrayList
    Dim METROPOLIT_Sections As ArrayList
    Dim METOSTIA_Sections As ArrayList
    Dim CITTA_Sections As ArrayList

    ''' <summary>
    ''' Articles of the edition being browsed, in the order they were read. GestisciMessaggero
    ''' resets all eleven arrays to Nothing before each reload, and its myIndexes values point into
    ''' them.
    ''' </summary>
    Dim NAZIONALE_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim VITERBO_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim RIETI_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim FROSINONE_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim LATINA_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim UMBRIA_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim ABRUZZO_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim CIV_VECCHIA_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim METROPOLIT_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim METOSTIA_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim CITTA_Articles() As ARTICOLO_GIORNALE_CGR = Nothing

    ''' <summary>
    ''' Applies the global text and background colours, font size and right margin to the form and
    ''' to WebText, so that wrapping matches the available width.
    ''' </summary>
    Private Sub WebIlMessaggero_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        WebText.ForeColor = giColoreTesto
        WebText.BackColor = giColoreSfondo
        WebText.Font = New System.Drawing.Font("Lucida console", giCharSize, FontStyle.Regular)
        WebText.RightMargin = giAvailableWndWidth
    End Sub

    ''' <summary>
    ''' Moves the caret to the 1-based cell numCR on the current line, provided that cell lies
    ''' inside the line, then refreshes Braille and speaks the character. For example, firstPos 100
    ''' and line "Hello" give iRealEnd 104; numCR 3 puts the caret at 102 and speaks "l", while
    ''' numCR 7 (position 106) is ignored.
    ''' </summary>
    Public Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)
        Dim firstPos As Integer
        Dim iRealStart As Integer
        Dim iRealEnd As Integer
        Dim strTesto1 As String = ""
        Dim sRiga As String = ""
        Dim iRealStart1 As Integer = -1, iRealEnd1 As Integer = -1
        Dim sScreenLine() As String = Nothing
        Dim sRigaOld As String = ""

        firstPos = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(firstPos)
        iRealStart = firstPos + numCR - 1
        ' Fills sRiga with the current screen line. The start and end outputs are not used here.
        getCurrentTesto1RowAtScreen(WebText, firstPos, iCurrentVideoLine, sRiga, 0, iRealStart1, iRealEnd1)
        iRealEnd = firstPos + sRiga.Length - 1
        If iRealStart >= firstPos And iRealStart <= iRealEnd Then
            WebText.SelectionStart = firstPos + numCR - 1
            WebText.DeselectAll()
            Braille.BrailleOutString(sRiga, Len(sRiga), True, numCR - 1, -1, -1)
            ' CChar of the remaining text takes its first character, which is the character now
            ' under the caret.
            Speech.SayCar(CChar(WebText.Text.Substring(WebText.SelectionStart)))
        End If
    End Sub

    ''' <summary>
    ''' Same cell-to-caret mapping as OnCRMoveCursorRtbReadOnly, but it selects the whole word at
    ''' the routed cell and announces it. Speech happens only when the selected text differs from
    ''' the last one announced.
    ''' </summary>
    Public Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)
        Dim firstPos As Integer
        Dim iRealStart As Integer
        Dim iRealEnd As Integer
        Dim sRiga As String = ""
        Dim iRealStart1 As Integer = -1, iRealEnd1 As Integer = -1


        firstPos = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(firstPos)
        iRealStart = firstPos + numCR - 1
        getCurrentTesto1RowAtScreen(WebText, firstPos, iCurrentVideoLine, sRiga, 0, iRealStart1, iRealEnd1)
        iRealEnd = firstPos + sRiga.Length - 1
        If iRealStart >= firstPos And iRealStart <= iRealEnd Then
            WebText.SelectionStart = firstPos + numCR - 1
            Dim sParola As String = "" : Dim iStartPosWord As Integer : Dim iEndPosWord As Integer
            ' Returns the word around the caret with absolute start and end indexes. The next
            ' check skips everything when the end falls before the start, which means no word was
            ' found.
            GetParolaAlCursoreFromRTB(WebText, sParola, iStartPosWord, iEndPosWord)
            If iEndPosWord >= iStartPosWord Then
                WebText.DeselectAll()
                WebText.Select(iStartPosWord, iEndPosWord - iStartPosWord + 1)
                ' The offsets are converted to positions within the line: the Braille cursor goes
                ' on the word's last character, and the selection marks span start to end.
                Braille.BrailleOutString(sRiga, Len(sRiga), True, iEndPosWord - firstPos, iStartPosWord - firstPos, iEndPosWord - firstPos)
                sSelectedText = WebText.SelectedText.ToString

                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText

                    If sSelectedText <> "" Then
                        SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
                    Else
                        SayString(gsMsg_NienteSelezionato, 1)
                    End If

                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub

    Public Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function

    ''' <summary>
    ''' Re-renders and speaks the caret line after WebText.Text has been replaced with a status
    ''' message, so Braille and speech users hear each progress step of GestisciMessaggero.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()
        Dim firstPos As Integer
        Dim iRealStart As Integer
        Dim iRealEnd As Integer
        Dim sRiga As String = ""
        Dim iPosizione As Integer = 0
        Dim iRealStart1 As Integer = -1, iRealEnd1 As Integer = -1
        firstPos = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(firstPos)
        ' Returns the line text, the caret offset within it and the absolute selection bounds. The
        ' bounds are turned into line offsets by subtracting firstPos for Braille.
        getCurrentTesto1RowAtScreen(WebText, firstPos, iCurrentVideoLine, sRiga, iPosizione, iRealStart1, iRealEnd1)

        Braille.BrailleOutString(sRiga, Len(sRiga), True, iPosizione, iRealStart1 - firstPos, iRealEnd1 - firstPos)
        Speech.SayString(sRiga, 1)
    End Sub

    ''' <summary>
    ''' Function keys are dispatched here before the text box handles them. Navigation and reading
    ''' keys stop auto-read first so new speech does not overlap it. F9 to F12 change the synthesis
    ''' volume or rate without stopping, and announce the new value. The Alt key (Keys.Menu) opens a
    ''' two-level menu.
    ''' </summary>
    Private Sub WebText_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles WebText.PreviewKeyDown
        Dim a As Integer = 0

        Select Case (e.KeyCode)
            ' F1, F4 and F8 fall through with no action.
            Case Keys.F1
            Case Keys.F2
                StopAutoRead()
                Trova(WebText, stringaRicerca)
            Case Keys.F3
                StopAutoRead()
                TrovaSuccessivo(WebText, stringaRicerca)
            Case Keys.F4
            Case Keys.F5
                StopAutoRead()
                ' Lets pending window messages run between stopping the current speech and
                ' starting the new read.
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
            Case Keys.F8
            Case Keys.F9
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
            Case Keys.ControlKey
                StopAutoRead()
            Case Keys.Menu
                StopAutoRead()
' Target of every GoTo xxx: when a submenu is cancelled or its back item is chosen, the top menu
' is rebuilt and shown again. The loop ends only when a leaf action runs or the top menu is
' cancelled.
xxx:            Dim scegliMenu As New SelezionaStringaInLista
                scegliMenu.sLabel = gsMsg_SelezionaSpazio
                a = 0
                For Each i As String In Elenco_Menu_Internet_IlGazzettino
                    ' The dialog's string array grows by one slot per entry, copied from the
                    ' shared menu list by index.
                    ReDim Preserve scegliMenu.stringhe(a)
                    scegliMenu.stringhe(a) = Elenco_Menu_Internet_IlGazzettino(a)
                    a = a + 1
                Next
                scegliMenu.ShowDialog()
                If scegliMenu.escape = True Then
                    Exit Select
                End If
                Dim sSel As String = scegliMenu.sResult
                Dim newScegliMenu As New SelezionaStringaInLista
                ' Each top-level choice opens its own submenu in newScegliMenu. Choosing the back
                ' item at this level simply closes the menu.
                Select Case sSel
                    Case gsMenu_TornaAllaPagina
                        WebText.Focus()
                        Exit Select
                    Case gsMenu_Indietro
                        Exit Select
                    Case gsMenu_Documento
                        newScegliMenu.sLabel = gsMsg_SelezionaSpazio
                        a = 0
                        For Each i As String In Elenco_Menu_Internet_IlGazzettino_Documento
                            ReDim Preserve newScegliMenu.stringhe(a)
                            newScegliMenu.stringhe(a) = Elenco_Menu_Internet_IlGazzettino_Documento(a)
                            a = a + 1
                        Next
                        newScegliMenu.ShowDialog()
                        If newScegliMenu.escape = True Then
                            GoTo xxx
                        End If
                        Dim sSel1 As String = newScegliMenu.sResult
                        Select Case sSel1
                            Case gsMenu_SalvaDocumento
                                ' Before the document is handed to SalvaDoc, the whole text is
                                ' switched to black on white in a 12-point font. The display
                                ' colours, size and margin are restored afterwards, whether or not
                                ' the save succeeded.
                                WebText.SelectAll()
                                WebText.ForeColor = System.Drawing.Color.Black
                                WebText.BackColor = System.Drawing.Color.White
                                WebText.Font = New System.Drawing.Font("Lucida console", 12, FontStyle.Regular)
                                WebText.DeselectAll()
                                WebText.SelectionStart = 0
                                ' On success the title becomes NOME_TESTATA, a dash and the saved
                                ' file name; otherwise only NOME_TESTATA.
                                If SalvaDoc(WebText, sNomeFileCorrente, bFileModificato, Nothing) Then
                                    Me.Text = CStr(NOME_TESTATA) & " - " & sNomeFileCorrente.ToString
                                Else
                                    Me.Text = CStr(NOME_TESTATA)
                                End If
                                WebText.SelectAll()
                                WebText.ForeColor = giColoreTesto
                                WebText.BackColor = giColoreSfondo
                                WebText.Font = New System.Drawing.Font("Lucida console", giCharSize, FontStyle.Regular)
                                WebText.RightMargin = giAvailableWndWidth
                                WebText.DeselectAll()
                                WebText.SelectionStart = 0
                                Exit Select
                            Case gsMenu_SalvaDocumentoConNome
                                WebText.SelectAll()
                                WebText.ForeColor = Drawing.Color.Black
                                WebText.BackColor = Drawing.Color.White
                                WebText.Font = New System.Drawing.Font("Lucida console", 12, FontStyle.Regular)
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
                                WebText.Font = New System.Drawing.Font("Lucida console", giCharSize, FontStyle.Regular)
                                WebText.RightMargin = giAvailableWndWidth
                                WebText.DeselectAll()
                                WebText.SelectionStart = 0
                                Exit Select
                            Case gsMenu_Indietro
                                GoTo xxx
                        End Select
                    Case gsMenu_Modifica
                        newScegliMenu.sLabel = gsMsg_SelezionaSpazio
                        a = 0
                        For Each i As String In Elenco_Menu_Internet_IlGazzettino_Modifica
                            ReDim Preserve newScegliMenu.stringhe(a)
                            newScegliMenu.stringhe(a) = Elenco_Menu_Internet_IlGazzettino_Modifica(a)
                            a = a + 1
                        Next
                        newScegliMenu.ShowDialog()
                        If newScegliMenu.escape = True Then
                            GoTo xxx
                        End If
                        Dim sSel1 As String = newScegliMenu.sResult
                        Select Case sSel1
                            Case gsMenu_InizioSelezione
                                ' Marks the caret position as the start. The end item then selects
                                ' from this start up to the caret, so start 10 and caret 25 select
                                ' 15 characters.
                                inizioSelezione = WebText.SelectionStart
                                Exit Select
                            Case gsMenu_FineSelezione
                                fineSelezione = WebText.SelectionStart
                                WebText.Select(inizioSelezione, fineSelezione - inizioSelezione)
                                Exit Select
                            Case gsMenu_SelezionaTutto
                                WebText.SelectAll()
                                Exit Select
                            Case gsMenu_Copia
                                WebText.Copy()
                                Exit Select
                            Case gsMenu_Indietro
                                GoTo xxx
                        End Select
                    Case gsMenu_Vai
                        newScegliMenu.sLabel = gsMsg_SelezionaSpazio
                        a = 0
                        For Each i As String In Elenco_Menu_Internet_IlGazzettino_Vai
                            ReDim Preserve newScegliMenu.stringhe(a)
                            newScegliMenu.stringhe(a) = Elenco_Menu_Internet_IlGazzettino_Vai(a)
                            a = a + 1
                        Next
                        newScegliMenu.ShowDialog()
                        If newScegliMenu.escape = True Then
                            GoTo xxx
                        End If
                        Dim sSel1 As String = newScegliMenu.sResult
                        Select Case sSel1
                            Case gsMenu_Trova
                                Trova(WebText, stringaRicerca)
                                Exit Select
                            Case gsMenu_TrovaSuccessivo
                                TrovaSuccessivo(WebText, stringaRicerca)
                                Exit Select
                            Case gsMenu_FrasePrec
                                VaiAllaFrasePrecedente(WebText)
                                Exit Select
                            Case gsMenu_FraseSucc
                                VaiAllaFraseSuccessiva(WebText)
                                Exit Select
                            Case gsMenu_ParagrafoPrec
                                VaiAlParagrafoPrecedente()
                                Exit Select
                            Case gsMenu_ParagrafoSucc
                                VaiAlParagrafoSuccessivo()
                                Exit Select
                            Case gsMenu_PaginaPrec
                                VaiAllaPaginaPrecedente()
                                Exit Select
                            Case gsMenu_PaginaSucc
                                VaiAllaPaginaSuccessiva()
                                Exit Select
                            Case gsMenu_Indietro
                                GoTo xxx
                        End Select
                    Case gsMenu_Leggi
                        newScegliMenu.sLabel = gsMsg_SelezionaSpazio
                        a = 0
                        For Each i As String In Elenco_Menu_Internet_IlGazzettino_Leggi
                            ReDim Preserve newScegliMenu.stringhe(a)
                            newScegliMenu.stringhe(a) = Elenco_Menu_Internet_IlGazzettino_Leggi(a)
                            a = a + 1
                        Next
                        newScegliMenu.ShowDialog()
                        If newScegliMenu.escape = True Then
                            GoTo xxx
                        End If
                        Dim sSel1 As String = newScegliMenu.sResult
                        Select Case sSel1
                            Case gsMenu_LeggiTestoSel
                                LeggiIlTestoSelezionato(WebText)
                                Exit Select
                            Case gsMenu_LeggiDaInizioAlCursore
                                StopAutoRead()
                                Application.DoEvents()
                                Application.DoEvents()
                                ' Reads from the beginning of the text to the caret, using the
                                ' same auto-read fields as F5.
                                LeggiDallInizioAlCursore(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                Application.DoEvents()
                            Case gsMenu_LeggiDaCursoreAllaFine
                                StopAutoRead()
                                Application.DoEvents()
                                Application.DoEvents()
                                LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                Application.DoEvents()
                            Case gsMenu_LeggiFraseCorrente
                                LeggiFraseCorrente(WebText)
                                Exit Select
                            Case gsMenu_Indietro
                                GoTo xxx
                        End Select
                    Case gsMenu_Esci
                        Me.Close()
                        Exit Select
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Runs on every key release. It always refreshes the Braille line, then chooses one spoken
    ''' message. A changed selection takes priority and ends the handler. Otherwise Home and End
    ''' announce start or end of line or document, Ctrl+Left or Ctrl+Right speaks the word, Left or
    ''' Right speaks the character, and every other key (or any Shift variant) reaches LeggiRiga.
    ''' </summary>
    Private Sub WebText_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WebText.KeyUp
        Dim firstPos As Integer
        Dim iRealStart As Integer
        Dim iRealEnd As Integer
        Dim sRiga As String = ""
        Dim iPosizione As Integer = 0
        Dim iRealStart1 As Integer = -1, iRealEnd1 As Integer = -1

        firstPos = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(firstPos)

        getCurrentTesto1RowAtScreen(WebText, firstPos, iCurrentVideoLine, sRiga, iPosizione, iRealStart1, iRealEnd1)

        Braille.BrailleOutString(sRiga, Len(sRiga), True, iPosizione, iRealStart1 - firstPos, iRealEnd1 - firstPos)

        sSelectedText = WebText.SelectedText.ToString


        ' Both inner branches exit, so any change in the selection, even one that clears it,
        ' suppresses the key-specific speech below. For example, pressing an arrow after a Shift
        ' selection empties the selection and produces no speech.
        If sSelectedText <> sSelectedTextOld Then
            sSelectedTextOld = sSelectedText

            If sSelectedText <> "" Then
                SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
            End If

            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
                Exit Sub
            Else
                Exit Sub
            End If

        End If


        Select Case (e.KeyCode)
            Case Keys.Home
                ' Control.ModifierKeys reports the modifiers still held when the key is released,
                ' which tells Ctrl and Shift combinations apart from plain keys.
                If (Control.ModifierKeys And Keys.Control) <> 0 Then
                    If (Control.ModifierKeys And Keys.Shift) = 0 Then
                        SayString(gsMsg_InizioDocumento, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                            Exit Sub
                        Else
                            Exit Sub
                        End If
                    Else
                        GoTo LeggiRiga
                    End If
                Else
                    If (Control.ModifierKeys And Keys.Shift) = 0 Then
                        SayString(gsMsg_InizioRiga, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                            Exit Sub
                        Else
                            Exit Sub
                        End If
                    Else
                        GoTo LeggiRiga
                    End If
                End If
            Case Keys.End
                If (Control.ModifierKeys And Keys.Control) <> 0 Then
                    If (Control.ModifierKeys And Keys.Shift) = 0 Then
                        SayString(gsMsg_FineDocumento, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                            Exit Sub
                        Else
                            Exit Sub
                        End If
                    Else
                        GoTo LeggiRiga
                    End If
                Else
                    If (Control.ModifierKeys And Keys.Shift) = 0 Then
                        SayString(gsMsg_FineRiga, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                            Exit Sub
                        Else
                            Exit Sub
                        End If
                    Else
                        GoTo LeggiRiga
                    End If
                End If
            Case Keys.Left, Keys.Right
                If (Control.ModifierKeys And Keys.Control) <> 0 Then
                    If (Control.ModifierKeys And Keys.Shift) = 0 Then
                        ' An empty word, for instance when the caret sits between spaces, falls
                        ' back to reading the line instead of speaking nothing.
                        Dim strParola As String = GetParolaCorrente(WebText)
                        Select Case (strParola)
                            Case ""
                                GoTo LeggiRiga
                            Case Else
                                SayString(strParola, 1)
                                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                    iCurrentVideoLineOld = iCurrentVideoLine
                                    Exit Sub
                                Else
                                    Exit Sub
                                End If
                        End Select
                    Else
                        GoTo LeggiRiga
                    End If
                Else
                    If (Control.ModifierKeys And Keys.Shift) = 0 Then
                        ' At the end of the text there is no character under the caret, so the
                        ' line is read instead.
                        If WebText.SelectionStart < WebText.TextLength Then
                            SayCar(WebText.Text(WebText.SelectionStart))
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                                Exit Sub
                            Else
                                Exit Sub
                            End If
                        Else
                            GoTo LeggiRiga
                        End If
                    Else
                        GoTo LeggiRiga
                    End If
                End If
            Case Else
' Reached by Case Else and by every GoTo LeggiRiga. The line is spoken only when the caret has
' moved to a different screen line. Lines that are empty, a lone CR or LF, or whitespace only are
' announced with gsMsg_RigaVuota.
LeggiRiga:
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine
                    If sRiga = "" Or sRiga = vbCr Or Trim(sRiga) = "" Or sRiga = vbLf Then
                        SayString(gsMsg_RigaVuota, 1)
                    Else
                        SayString(sRiga, 1)
                    End If
                    Exit Sub
                Else
                    Exit Sub
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Returns True for any key data that includes Alt, so the base form never processes Alt
    ''' combinations. All other keys go through normal processing.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If (keyData And Keys.Alt) <> 0 Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Enter and GotFocus both register this form and its text box in the globals, and Leave and
    ''' LostFocus both clear them, so whichever event fires first keeps the globals in step with the
    ''' focus.
    ''' </summary>
    Private Sub WebText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.Enter
        CurrentControlRTB_ReadOnly = WebText
        CurrentMe = Me
    End Sub

    Private Sub WebText_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.GotFocus
        CurrentControlRTB_ReadOnly = WebText
        CurrentMe = Me
    End Sub

    Private Sub WebText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.LostFocus
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub

    Private Sub WebText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.Leave
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub

    ''' <summary>
    ''' iPos and iLenght are positions relative to autoReadStartPosition. For example, start 200 and
    ''' iPos 15 put the caret at 215. In karaoke mode the word is selected up to the next
    ''' whitespace: with "casa rossa" at 215, the scan stops at the space at 219 and selects 4
    ''' characters.
    ''' </summary>
    Public Sub UpdatePositionDuringAutoRead(ByVal iPos As Long, ByVal iLenght As Long)

        If autoReadMode = True Then
            Dim iCurrentSelStart As Integer = autoReadStartPosition + CInt(iPos)
            If iCurrentSelStart < WebText.Text.Length Then
                WebText.SelectionStart = iCurrentSelStart
                If gbAutoReadModeKaraoke = True Then
                    ' Exceptions from the word selection are swallowed. The caret has already
                    ' moved, so the reading position is still shown.
                    Try
                        Dim i As Integer = iCurrentSelStart + 1
                        While i < WebText.Text.Length
                            If Char.IsWhiteSpace(CChar(WebText.Text.Substring(i, 1))) = True Then
                                Exit While
                            End If
                            i += 1
                        End While
                        WebText.Select(iCurrentSelStart, i - iCurrentSelStart)
                    Catch ex As Exception
                    End Try
                End If

                ' Braille is rewritten only when the spoken position enters a new line, which
                ' avoids redrawing the display for every word.
                iCurrentVideoLine = WebText.GetLineFromCharIndex(iCurrentSelStart)
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine
                    If useBraille Then
                        Dim firstPos As Integer
                        Dim iRealStart As Integer
                        Dim iRealEnd As Integer
                        Dim sRiga As String = ""
                        Dim iPosizione As Integer = 0
                        Dim iRealStart1 As Integer = -1, iRealEnd1 As Integer = -1
                        ' GetFirstCharIndexOfCurrentLine uses the caret that was just set, so the
                        ' line sent to Braille is the one being spoken.
                        firstPos = WebText.GetFirstCharIndexOfCurrentLine()
                        getCurrentTesto1RowAtScreen(WebText, firstPos, iCurrentVideoLine, sRiga, iPosizione, iRealStart1, iRealEnd1)
                        Application.DoEvents()
                        Braille.BrailleOutString(sRiga, Len(sRiga), True, iPosizione, iRealStart1 - firstPos, iRealEnd1 - firstPos)
                    End If
                End If
            End If

            ' iPos is used here without adding autoReadStartPosition, so autoReadEndPosition is
            ' compared in the same relative units. The loop pumps messages in 1 ms waits until the
            ' synthesizer reports it is done, then ends auto-read.
            If CInt(iPos) + CInt(iLenght) >= autoReadEndPosition Then
                Do
                    Application.DoEvents()
                Loop While sintesi.WaitUntilDone(1) = False
                StopAutoRead()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing the flag makes UpdatePositionDuringAutoRead ignore any later position reports.
    ''' Calling this when no reading is active only stops speech, and only if speech is enabled.
    ''' </summary>
    Public Sub StopAutoRead()
        If autoReadMode = True Then
            autoReadMode = False
        End If

        If useSpeech Then
            StopSpeech()
        End If
    End Sub

    ''' <summary>
    ''' Appends s unless an entry already equals it ignoring case. A Nothing array becomes a
    ''' one-element array. For example, {"a"} stays {"a"} when "A" is added, and becomes {"a","b"}
    ''' when "b" is added.
    ''' </summary>
    Private Sub AddStringToArrayIfNotPresent(ByVal s As String, ByRef stringArray() As String)
        Dim dwNum As Integer = 0
        If stringArray Is Nothing = False Then
            For i = 0 To stringArray.Count - 1
                If String.Compare(stringArray(i), s, True) = 0 Then
                    Exit Sub
                End If
            Next
            dwNum = stringArray.Count
        Else
            dwNum = 0
        End If

        ReDim Preserve stringArray(dwNum)

        stringArray(dwNum) = s

    End Sub

    Private Sub AddStringToArrayListIfNotPresent(ByVal s As String, ByRef stringArray As ArrayList)
        If stringArray Is Nothing Then
            stringArray = New ArrayList
            Exit Sub
        End If
        ' ArrayList.Contains uses default string equality, so this check is case-sensitive, unlike
        ' AddStringToArrayIfNotPresent.
        If stringArray.Contains(s) = False Then
            stringArray.Add(s)
        End If
    End Sub

    ''' <summary>
    ''' Appends one article by growing the array by one slot. Insertion order is kept, which the
    ''' myIndexes positions in GestisciMessaggero depend on.
    ''' </summary>
    Private Sub AddArticleToSection(ByVal a As ARTICOLO_GIORNALE_CGR, ByRef sectionArticles() As ARTICOLO_GIORNALE_CGR)
        Dim dwNum As Integer = 0
        If sectionArticles Is Nothing = False Then
            dwNum = sectionArticles.Count
        Else
            dwNum = 0
        End If
        ReDim Preserve sectionArticles(dwNum)
        sectionArticles(dwNum) = a
    End Sub

    ''' <summary>
    ''' Builds one article record and appends it to the article array chosen by the edition folder
    ''' name. Names that match none of the eleven cases are dropped without notice.
    ''' </summary>
    Private Sub AddArticolo(ByVal stestata As String, ByVal sDataInformatica As String, ByVal sEdizione As String, ByVal sSezione As String, ByVal sOcchiello As String, ByVal sTitolo As String, ByVal sSottotitolo As String, ByVal sTesto As String)
        Dim art As New ARTICOLO_GIORNALE_CGR
        art.Testata = stestata
        ' Characters 0 to 3 give the year, 4 to 5 the month and 6 to 7 the day, converted
        ' implicitly to integers. A shorter or non-numeric string throws, and the caller catches
        ' that for each article.
        art.DataGiornale = New Date(sDataInformatica.Substring(0, 4), sDataInformatica.Substring(4, 2), sDataInformatica.Substring(6, 2))
        art.Sezione = sSezione
        art.Occhiello = sOcchiello
        art.Titolo = sTitolo
        art.SottoTitolo = sSottotitolo
        art.Testo = sTesto

        Dim sE As String = sEdizione.ToUpper

        Select Case (sE)
            Case "01_NAZIONALE"
                Call AddArticleToSection(art, NAZIONALE_Articles)
                Exit Select
            Case "02_VITERBO"
                Call AddArticleToSection(art, VITERBO_Articles)
                Exit Select
            Case "03_RIETI"
                Call AddArticleToSection(art, RIETI_Articles)
                Exit Select
            Case "04_FROSINONE"
                Call AddArticleToSection(art, FROSINONE_Articles)
                Exit Select
            Case "05_LATINA"
                Call AddArticleToSection(art, LATINA_Articles)
                Exit Select
            Case "06_UMBRIA"
                Call AddArticleToSection(art, UMBRIA_Articles)
                Exit Select
            Case "08_ABRUZZO"
                Call AddArticleToSection(art, ABRUZZO_Articles)
                Exit Select
            Case "10_CIV_VECCHIA"
                Call AddArticleToSection(art, CIV_VECCHIA_Articles)
                Exit Select
            Case "11_METROPOLIT"
                Call AddArticleToSection(art, METROPOLIT_Articles)
                Exit Select
            Case "19_METOSTIA"
                Call AddArticleToSection(art, METOSTIA_Articles)
                Exit Select
            Case "20_CITTA"
                Call AddArticleToSection(art, CITTA_Articles)
                Exit Select
        End Select
    End Sub

    ''' <summary>
    ''' Reads every page folder directly under CARTELLA_MESSAGGERO\date\edition. For each folder,
    ''' titles.xml gives the page's edition and number (used to find its section) plus a Lista of
    ''' entries. Entries of type "Articolo" point through Link to an XML file in the same folder.
    ''' Returns False, after showing a message, if the edition folder is missing or any exception
    ''' reaches the outer handler; otherwise it returns True, even when no article was found.
    ''' </summary>
    Private Function GetArticlesFromEdizione(ByVal sDataInformatica As String, ByVal sEdizione As String) As Boolean
        Dim m As New Messaggio
        Try
            Dim sEdizionePath As String = CARTELLA_MESSAGGERO & "\" & sDataInformatica & "\" & sEdizione
            If Directory.Exists(sEdizionePath) = False Then
                Return False
            End If
            Dim List As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = FileIO.FileSystem.GetDirectories( _
    sEdizionePath, FileIO.SearchOption.SearchTopLevelOnly, _
    "*.*")
            For Each Subdirectory As String In List
                If Directory.Exists(Subdirectory) Then
                    Dim dsList As New DataSet
                    dsList.DataSetName = "SECTIONS"

                    Dim sPaginePath As String = Path.Combine(Subdirectory, "titles.xml")
                    ' FileMode.Open throws when a page folder has no titles.xml. The outer handler
                    ' then reports the error and the whole edition returns False.
                    Dim fileRead As New FileStream(sPaginePath, FileMode.Open)
                    Dim xmlReader As XmlReader
                    Try
                        ' With XmlResolver set to Nothing, the reader does not fetch external DTDs
                        ' or entities referenced by the file. The same setting is used for every
                        ' XML file this form reads.
                        xmlReader = New XmlTextReader(fileRead) With {.XmlResolver = Nothing}
                        dsList.ReadXml(xmlReader)
                        xmlReader.Close()
                    Finally
                        fileRead.Close()
                    End Try
                    If dsList.Tables.Contains("Page") Then
                        If dsList.Tables("Page").Rows.Count > 0 Then
                            If dsList.Tables("Page").Columns.Count > 0 Then
                                If dsList.Tables("Page").Columns.Contains("Edition") Then
                                    ' A folder is used only when its Page table has a row with an
                                    ' Edition value. The section list is chosen from this Edition
                                    ' field, while AddArticolo chooses the article array from the
                                    ' sEdizione parameter.
                                    If dsList.Tables("Page").Rows(0).Item("Edition") IsNot DBNull.Value Then
                                        Dim sEdizionePageTitles = CType(dsList.Tables("Page").Rows(0).Item("Edition"), String)
                                        ' Number is converted without a DBNull check. A missing
                                        ' value throws, and the outer handler ends the whole
                                        ' edition.
                                        Dim sNumero As String = CType(dsList.Tables("Page").Rows(0).Item("Number"), String)
                                        Dim sSezione As String = ""
                                        Dim sE As String = sEdizionePageTitles.ToUpper
                                        ' sSezione stays empty when the page number is not in the
                                        ' chosen section list. Such articles can never match a
                                        ' section picked by the user.
                                        Select Case (sE)
                                            Case "01_NAZIONALE"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(NAZIONALE_Sections, sNumero)
                                                Exit Select
                                            Case "02_VITERBO"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(VITERBO_Sections, sNumero)
                                                Exit Select
                                            Case "03_RIETI"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(RIETI_Sections, sNumero)
                                                Exit Select
                                            Case "04_FROSINONE"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(FROSINONE_Sections, sNumero)
                                                Exit Select
                                            Case "05_LATINA"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(LATINA_Sections, sNumero)
                                                Exit Select
                                            Case "06_UMBRIA"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(UMBRIA_Sections, sNumero)
                                                Exit Select
                                            Case "08_ABRUZZO"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(ABRUZZO_Sections, sNumero)
                                                Exit Select
                                            Case "10_CIV_VECCHIA"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(CIV_VECCHIA_Sections, sNumero)
                                                Exit Select
                                            Case "11_METROPOLIT"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(METROPOLIT_Sections, sNumero)
                                                Exit Select
                                            Case "19_METOSTIA"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(METOSTIA_Sections, sNumero)
                                                Exit Select
                                            Case "20_CITTA"
                                                sSezione = GetSezioneFromEdizioneAndPageNumber(CITTA_Sections, sNumero)
                                                Exit Select
                                        End Select

                                        If dsList.Tables.Contains("Lista") Then
                                            If dsList.Tables("Lista").Rows.Count > 0 Then
                                                For i As Integer = 0 To dsList.Tables("Lista").Rows.Count - 1
                                                    If dsList.Tables("Lista").Columns.Count > 0 Then
                                                        If dsList.Tables("Lista").Columns.Contains("Titolo") Then
                                                            If dsList.Tables("Lista").Rows(i).Item("Titolo") IsNot DBNull.Value = True Then
                                                                Dim sTitolo As String = CType(dsList.Tables("Lista").Rows(i).Item("Titolo"), String)
                                                                If dsList.Tables("Lista").Columns.Contains("Tipo") Then
                                                                    If dsList.Tables("Lista").Rows(i).Item("Tipo") IsNot DBNull.Value Then
                                                                        ' Only rows whose Tipo is exactly "Articolo" are
                                                                        ' loaded; other types are skipped.
                                                                        If CType(dsList.Tables("Lista").Rows(i).Item("Tipo"), String) = "Articolo" Then
                                                                            If dsList.Tables("Lista").Columns.Contains("Link") Then
                                                                                If dsList.Tables("Lista").Rows(i).Item("Link") IsNot DBNull.Value Then
                                                                                    Dim sLink As String = CType(dsList.Tables("Lista").Rows(i).Item("Link"), String)
                                                                                    Dim ds1 As New DataSet
                                                                                    ds1.DataSetName = "SECTIONS"
                                                                                    Dim file1Read As FileStream = Nothing
                                                                                    Try
                                                                                        Dim sArticlePath As String = Path.Combine(Subdirectory, sLink)
                                                                                        file1Read = New FileStream(sArticlePath, FileMode.Open)
                                                                                        Dim xml1Reader As XmlReader
                                                                                        xml1Reader = New XmlTextReader(file1Read) With {.XmlResolver = Nothing}
                                                                                        ds1.ReadXml(xml1Reader)
                                                                                        xml1Reader.Close()
                                                                                    Catch herr As Exception
                                                                                        If file1Read IsNot Nothing Then file1Read.Close()
                                                                                        Continue For
                                                                                    End Try

                                                                                    If ds1.Tables.Contains("Articolo") Then
                                                                                        If ds1.Tables("Articolo").Rows.Count > 0 Then
                                                                                            If ds1.Tables("Articolo").Columns.Count > 0 Then
                                                                                                If ds1.Tables("Articolo").Columns.Contains("Testo") Then
                                                                                                    If ds1.Tables("Articolo").Rows(0).Item("Testo") IsNot DBNull.Value Then

                                                                                                        Dim sTesto As String = CType(ds1.Tables("Articolo").Rows(0).Item("Testo"), String)
                                                                                                        ' Every text field goes through ConvertOldWords and
                                                                                                        ' then ConvertHtmlTags, in that order.
                                                                                                        sTitolo = ConvertOldWords(sTitolo)
                                                                                                        sTitolo = ConvertHtmlTags(sTitolo)
                                                                                                        sTesto = ConvertOldWords(sTesto)
                                                                                                        sTesto = ConvertHtmlTags(sTesto)

                                                                                                        Dim sOcchiello As String = ""
                                                                                                        If ds1.Tables("Articolo").Columns.Contains("Occhiello") Then
                                                                                                            If ds1.Tables("Articolo").Rows(0).Item("Occhiello") IsNot DBNull.Value Then
                                                                                                                sOcchiello = CType(ds1.Tables("Articolo").Rows(0).Item("Occhiello"), String)
                                                                                                                sOcchiello = ConvertOldWords(sOcchiello)
                                                                                                                sOcchiello = ConvertHtmlTags(sOcchiello)
                                                                                                            End If
                                                                                                        End If

                                                                                                        Dim sSottotitolo As String = ""
                                                                                                        If ds1.Tables("Articolo").Columns.Contains("Sottotitolo") Then
                                                                                                            If ds1.Tables("Articolo").Rows(0).Item("Sottotitolo") IsNot DBNull.Value Then
                                                                                                                sSottotitolo = CType(ds1.Tables("Articolo").Rows(0).Item("Sottotitolo"), String)
                                                                                                                sSottotitolo = ConvertOldWords(sSottotitolo)
                                                                                                                sSottotitolo = ConvertHtmlTags(sSottotitolo)
                                                                                                            End If
                                                                                                        End If
                                                                                                        ' A section named "meteo" in any letter case is
                                                                                                        ' stored under "OROSCOPO", so those articles are
                                                                                                        ' listed when the user picks a section with that
                                                                                                        ' name.
                                                                                                        If sSezione.ToLower = "meteo" Then
                                                                                                            sSezione = "OROSCOPO"
                                                                                                        End If

                                                                                                        ' A failure in AddArticolo, such as an unparsable
                                                                                                        ' date string, drops only this article.
                                                                                                        Try
                                                                                                            Call AddArticolo(NOME_TESTATA, sDataInformatica, sEdizione, sSezione, sOcchiello, sTitolo, sSottotitolo, sTesto)
                                                                                                        Catch herr As Exception
                                                                                                        End Try

                                                                                                    End If
                                                                                                Else
                                                                                                    ' Reached when the Articolo table has no Testo
                                                                                                    ' column at all. Such entries are kept only on a
                                                                                                    ' "copertina" section, with empty text and the title
                                                                                                    ' and other fields converted as above. A Testo
                                                                                                    ' column holding DBNull drops the entry.
                                                                                                    If sSezione.ToLower = "copertina" Then
                                                                                                        Dim sTesto As String = ""

                                                                                                        sTitolo = ConvertOldWords(sTitolo)
                                                                                                        sTitolo = ConvertHtmlTags(sTitolo)

                                                                                                        Dim sOcchiello As String = ""
                                                                                                        If ds1.Tables("Articolo").Columns.Contains("Occhiello") Then
                                                                                                            If ds1.Tables("Articolo").Rows(0).Item("Occhiello") IsNot DBNull.Value Then
                                                                                                                sOcchiello = CType(ds1.Tables("Articolo").Rows(0).Item("Occhiello"), String)
                                                                                                                sOcchiello = ConvertOldWords(sOcchiello)
                                                                                                                sOcchiello = ConvertHtmlTags(sOcchiello)
                                                                                                            End If
                                                                                                        End If

                                                                                                        Dim sSottotitolo As String = ""
                                                                                                        If ds1.Tables("Articolo").Columns.Contains("Sottotitolo") Then
                                                                                                            If ds1.Tables("Articolo").Rows(0).Item("Sottotitolo") IsNot DBNull.Value Then
                                                                                                                sSottotitolo = CType(ds1.Tables("Articolo").Rows(0).Item("Sottotitolo"), String)
                                                                                                                sSottotitolo = ConvertOldWords(sSottotitolo)
                                                                                                                sSottotitolo = ConvertHtmlTags(sSottotitolo)
                                                                                                            End If
                                                                                                        End If
                                                                                                        Try
                                                                                                            Call AddArticolo(NOME_TESTATA, sDataInformatica, sEdizione, sSezione, sOcchiello, sTitolo, sSottotitolo, sTesto)
                                                                                                        Catch herr As Exception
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
            Return True
        Catch ex As Exception
            m.sLabel = gsMsg_ErroreSpazio & ex.Message
            m.ShowDialog()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Checks today and the nine previous days, newest first (the counter stops the loop at 10).
    ''' For each date whose archive exists on the server, it appends the date string to the first
    ''' array and a readable label to the second. The two arrays stay index-aligned because each day
    ''' produces a distinct string for both.
    ''' </summary>
    Private Sub GetNomiFileGiornaliSulSitoFTP(ByVal sSiglaGiornale As String, ByRef sElencoNomiGiornaliSuFtp() As String, ByRef sElencoNomiGiornaliSuFtpFormatoUserFriendly() As String)
        Try
            Dim giorni As Integer = 10
            Dim bContinue As Boolean = True
            Dim d As Date = Date.Now
            Dim dStart As Date = d
            Dim SFILENAMEFORMATINF As String = ""
            Dim SFILENAMEFORMATGGG As String = ""
            Dim FILENAME As String = ""
            Dim i As Integer = 0
            Do
                SFILENAMEFORMATINF = Stringhe.GetDataInformatica(d)
                Call Common.Log(SFILENAMEFORMATINF)
                ' d equals dStart only on the first pass, so only today's label gets the
                ' gsOggiSpazio prefix.
                If d = dStart Then
                    SFILENAMEFORMATGGG = gsOggiSpazio & d.Day & " " & GetNomeMese(d.Month) & " " & d.Year
                Else
                    SFILENAMEFORMATGGG = d.Day & " " & GetNomeMese(d.Month) & " " & d.Year
                End If

                ' The remote name is the prefix, the date string and ".tar.gz", for example
                ' ServerIP & "MES" & date & ".tar.gz".
                FILENAME = ServerIP & sSiglaGiornale & SFILENAMEFORMATINF & ".tar.gz"
                Call Common.Log(FILENAME)
                If Ftp.CheckIfFtpFileExists(FILENAME, "<ftp-user>", "<ftp-password>") Then
                    Call Common.Log("Ftp File " & FILENAME & "exists")
                    AddStringToArrayIfNotPresent(SFILENAMEFORMATINF, sElencoNomiGiornaliSuFtp)
                    AddStringToArrayIfNotPresent(SFILENAMEFORMATGGG, sElencoNomiGiornaliSuFtpFormatoUserFriendly)
                Else
                    Call Common.Log("Ftp File " & FILENAME & "doesn't exists")
                End If
                d = d.AddDays(-1)
                i += 1
                If i = 10 Then
                    bContinue = False
                End If
            Loop While bContinue
        Catch ex As Exception
            ' Any exception discards both lists, and the caller then reports that no archive is
            ' available.
            sElencoNomiGiornaliSuFtp = Nothing
            sElencoNomiGiornaliSuFtpFormatoUserFriendly = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole session as nested dialog loops: date, edition, section, article. Cancelling a
    ''' dialog jumps back to the label of the level above and preselects the previous choice there;
    ''' cancelling the date list closes the form. Downloaded and extracted files are reused when
    ''' they already exist locally.
    ''' </summary>
    Private Sub GestisciMessaggero()
        Dim m As New Messaggio
        Dim sGiornaleComplete As String = ""
        Dim s As New SiNo
        Dim myMsg As New Messaggio
        Try
            WebText.Text = gsVerificaGiornaliDisponibiliAttendere
            Call UpdateFirstRowOnBS()
            Application.DoEvents()
            Dim sElencoNomiGiornaliSuFtp() As String = Nothing
            Dim sElencoNomiGiornaliSuFtpFormatoUserFriendly() As String = Nothing
            GetNomiFileGiornaliSulSitoFTP(SIGLA_GIORNALE, sElencoNomiGiornaliSuFtp, sElencoNomiGiornaliSuFtpFormatoUserFriendly)
            ' Nothing here means no archive was found in the ten-day window, or the server check
            ' failed.
            If sElencoNomiGiornaliSuFtp Is Nothing Then
                Call Common.Log("sElencoNomiGiornaliSuFtp nothing")
                myMsg.sLabel = gsNessunGiornaleDisponibile
                myMsg.ShowDialog()
                Exit Sub
            Else
                Call Common.Log("sElencoNomiGiornaliSuFtp ok")
            End If
            Dim scegliGiornale As New SelezionaStringaInLista
            scegliGiornale.sLabel = gsSelezionaGiornale
            Dim n As Integer = 0
            For Each d As String In sElencoNomiGiornaliSuFtpFormatoUserFriendly
                ReDim Preserve scegliGiornale.stringhe(n)
                scegliGiornale.stringhe(n) = sElencoNomiGiornaliSuFtpFormatoUserFriendly(n)
                n += 1
            Next
            Dim iSelectionIndex As Integer = -1
ReSelectGiornale:
            While 1
                ' On a return to this level, the previously chosen entry is preselected.
                If iSelectionIndex <> -1 Then scegliGiornale.iElemToSelect = iSelectionIndex
                Application.DoEvents()
                scegliGiornale.ShowDialog()
                If scegliGiornale.escape = True Then
                    Me.Close()
                    Exit Sub
                End If
                Dim sResult As String = scegliGiornale.sResult
                iSelectionIndex = scegliGiornale.iResult
                ' The dialog index also indexes sElencoNomiGiornaliSuFtp, since both arrays were
                ' filled together in the same order.
                Dim sGiornale As String = sElencoNomiGiornaliSuFtp(iSelectionIndex)
                Dim sGiornalinoCompleteWebsitesTarGzFileName As String = CARTELLA_MESSAGGERO & "\" & SIGLA_GIORNALE & sElencoNomiGiornaliSuFtp(iSelectionIndex) & ".tar.gz"
                ' The download happens only when the .tar.gz is not already cached. A failed
                ' download deletes any partial file, shows an error and closes the form.
                If File.Exists(sGiornalinoCompleteWebsitesTarGzFileName) = False Then
                    WebText.Text = gsScaricamentoGiornaleAttendere
                    Call UpdateFirstRowOnBS()
                    Application.DoEvents()
                    If Ftp.DownloadFileFtpByIpAndCredentials(sGiornalinoCompleteWebsitesTarGzFileName, ServerIP & SIGLA_GIORNALE & sElencoNomiGiornaliSuFtp(iSelectionIndex) & ".tar.gz", ServerIP, "<ftp-user>", "<ftp-password>") = False Then
                        myMsg.sLabel = gsMsg_ErroreRich
                        myMsg.ShowDialog()
                        Try
                            If File.Exists(sGiornalinoCompleteWebsitesTarGzFileName) = True Then
                                File.Delete(sGiornalinoCompleteWebsitesTarGzFileName)
                            End If
                        Catch ex As Exception

                        End Try
                        Me.Close()
                        Exit Sub
                    End If
                End If
                Dim sGiornalinoCompleteWebsitesTarFileName As String = CARTELLA_MESSAGGERO & "\" & SIGLA_GIORNALE & sElencoNomiGiornaliSuFtp(iSelectionIndex) & ".tar"
                ' Later steps read sGiornalinoCompleteWebsitesTarFileName, so decompression is
                ' expected to leave the .tar at that path. Both a False result and an exception
                ' end the session.
                If File.Exists(sGiornalinoCompleteWebsitesTarFileName) = False Then
                    Try
                        WebText.Text = gsEstrazioneSpazio & gsMsg_VirgolaSpazioAttendere
                        Call UpdateFirstRowOnBS()
                        Application.DoEvents()
                        If Tar.DecompressFileGZ(New FileInfo(sGiornalinoCompleteWebsitesTarGzFileName)) = False Then
                            myMsg.sLabel = "Errore nella decompressione del file. Premi invio"
                            myMsg.ShowDialog()
                            Exit Sub
                        End If

                    Catch ex As Exception
                        myMsg.sLabel = "Errore nella decompressione del file. Premi invio"
                        myMsg.ShowDialog()
                        Exit Sub
                    End Try
                End If
                Dim EDIZIONE_DA_ELABORARE As String = ""

                Dim scegliEdizione As New SelezionaStringaInLista
                scegliEdizione.sLabel = gsSelezionaArea

                n = 0

                For Each d As String In EDIZIONI_MESSAGGERO
                    ReDim Preserve scegliEdizione.stringhe(n)
                    scegliEdizione.stringhe(n) = EDIZIONI_MESSAGGERO(n)
                    n += 1
                Next

                Dim IndiceEdizione As Integer = -1
ReSelectEdizione:
                While 1
                    If IndiceEdizione <> -1 Then scegliEdizione.iElemToSelect = IndiceEdizione
                    Application.DoEvents()
                    scegliEdizione.ShowDialog()
                    If scegliEdizione.escape = True Then
                        GoTo ReSelectGiornale
                    End If
                    EDIZIONE_DA_ELABORARE = scegliEdizione.sResult
                    IndiceEdizione = scegliEdizione.iResult
                    ' Maps the chosen display name to its folder name, ignoring case. If nothing
                    ' matches, the display name is kept, no edition case below matches, and the
                    ' section list stays empty.
                    For z = 0 To EDIZIONI_MESSAGGERO.Count - 1
                        If EDIZIONE_DA_ELABORARE.ToLower = EDIZIONI_MESSAGGERO(z).ToLower Then
                            EDIZIONE_DA_ELABORARE = EDIZIONI_MESSAGGERO_NOMI_CARTELLE(z)
                        End If
                    Next
                    WebText.Text = gsEstrazioneSpazio & gsMsg_VirgolaSpazioAttendere
                    Call UpdateFirstRowOnBS()
                    Application.DoEvents()
                    ' The edition folder is extracted again every time an edition is chosen, even
                    ' if it was extracted before. A failure deletes the .tar and closes the form.
                    If Tar.ExtractAllFilesFromFolder(sGiornalinoCompleteWebsitesTarFileName, EDIZIONE_DA_ELABORARE) = False Then
                        myMsg.sLabel = gsErroreEstrazione
                        myMsg.ShowDialog()
                        Try
                            If File.Exists(sGiornalinoCompleteWebsitesTarFileName) = True Then
                                File.Delete(sGiornalinoCompleteWebsitesTarFileName)
                            End If
                        Catch ex As Exception

                        End Try
                        Me.Close()
                        Exit Sub
                    End If
                    ' pagine.xml is expected under the date folder's Website subfolder. That
                    ' folder name has no SIGLA_GIORNALE prefix, unlike the archive files.
                    Dim sWebsitesPagineXmlCompleteFileName As String = CARTELLA_MESSAGGERO & "\" & sElencoNomiGiornaliSuFtp(iSelectionIndex) & "\Website\pagine.xml"

                    If File.Exists(sWebsitesPagineXmlCompleteFileName) = False Then
                        Try
                            If Tar.ExtractFileFromTarFile(sGiornalinoCompleteWebsitesTarFileName, "pagine.xml") = False Then
                                myMsg.sLabel = "Errore nella decompressione del file. Premi invio"
                                myMsg.ShowDialog()
                                Exit Sub
                            End If

                        Catch ex As Exception
                            myMsg.sLabel = "Errore nella decompressione del file. Premi invio"
                            myMsg.ShowDialog()
                            Exit Sub
                        End Try
                    End If

                    ' Continues even if reading fails, as long as sections were loaded on an
                    ' earlier pass: a failed read leaves the old lists as they were, while a
                    ' failure after InitSections leaves them partly filled.
                    If GetSectionsAndPagesFromPagineXMLFile(sWebsitesPagineXmlCompleteFileName) = False AndAlso NAZIONALE_Sections Is Nothing Then
                        myMsg.sLabel = gsErroreElaborazioneDati
                        myMsg.ShowDialog()
                        Exit Sub
                    End If
                    Dim SEZIONE_DA_ELABORARE As String = ""
                    Dim scegliSezione As New SelezionaStringaInLista
                    scegliSezione.sLabel = gsSelezionaSezione
                    n = 0

                    ' Fills the section dialog from the list of the chosen edition. The loop
                    ' variable is not used; entries are copied by the running index n.
                    Select Case (EDIZIONE_DA_ELABORARE.ToUpper)
                        Case "01_NAZIONALE"
                            For Each a As SEZIONE_GIORNALE_CGR In NAZIONALE_Sections
                                ReDim Preserve scegliSezione.stringhe(n)
                                scegliSezione.stringhe(n) = CType(NAZIONALE_Sections(n), SEZIONE_GIORNALE_CGR).nomeSezione
                                n += 1
                            Next
                            Exit Select
                        Case "02_VITERBO"
                            For Each a As SEZIONE_GIORNALE_CGR In VITERBO_Sections
                                ReDim Preserve scegliSezione.stringhe(n)
                                scegliSezione.stringhe(n) = CType(VITERBO_Sections(n), SEZIONE_GIORNALE_CGR).nomeSezione
                                n += 1
                            Next
                            Exit Select
                        Case "03_RIETI"
                            For Each a As SEZIONE_GIORNALE_CGR In RIETI_Sections
                                ReDim Preserve scegliSezione.stringhe(n)
                                scegliSezione.stringhe(n) = CType(RIETI_Sections(n), SEZIONE_GIORNALE_CGR).nomeSezione
                                n += 1
                            Next
                            Exit Select
                        Case "04_FROSINONE"
                            For Each a As SEZIONE_GIORNALE_CGR In FROSINONE_Sections
                                ReDim Preserve scegliSezione.stringhe(n)
                                scegliSezione.stringhe(n) = CType(FROSINONE_Sections(n), SEZIONE_GIORNALE_CGR).nomeSezione
                                n += 1
                            Next
                            Exit Select
                        Case "05_LATINA"
                            For Each a As SEZIONE_GIORNALE_CGR In LATINA_Sections
                                ReDim Preserve scegliSezione.stringhe(n)
                                scegliSezione.stringhe(n) = CType(LATINA_Sections(n), SEZIONE_GIORNALE_CGR).nomeSezione
                                n += 1
                            Next
                            Exit Select
                        Case "06_UMBRIA"
                            For Each a As SEZIONE_GIORNALE_CGR In UMBRIA_Sections
                                ReDim Preserve scegliSezione.stringhe(n)
                                scegliSezione.stringhe(n) = CType(UMBRIA_Sections(n), SEZIONE_GIORNALE_CGR).nomeSezione
                                n += 1
                            Next
                            Exit Select
                        Case "08_ABRUZZO"
                            For Each a As SEZIONE_GIORNALE_CGR In ABRUZZO_Sections
                                ReDim Preserve scegliSezione.stringhe(n)
                                scegliSezione.stringhe(n) = CType(ABRUZZO_Sections(n), SEZIONE_GIORNALE_CGR).nomeSezione
                                n += 1
                            Next
                            Exit Select
                        Case "10_CIV_VECCHIA"
                            For Each a As SEZIONE_GIORNALE_CGR In CIV_VECCHIA_Sections
                                ReDim Preserve scegliSezione.stringhe(n)
                                scegliSezione.stringhe(n) = CType(CIV_VECCHIA_Sections(n), SEZIONE_GIORNALE_CGR).nomeSezione
                                n += 1
                            Next
                            Exit Select
                        Case "11_METROPOLIT"
                            For Each a As SEZIONE_GIORNALE_CGR In METROPOLIT_Sections
                                ReDim Preserve scegliSezione.stringhe(n)
                                scegliSezione.stringhe(n) = CType(METROPOLIT_Sections(n), SEZIONE_GIORNALE_CGR).nomeSezione
                                n += 1
                            Next
                            Exit Select
                        Case "19_METOSTIA"
                            For Each a As SEZIONE_GIORNALE_CGR In METOSTIA_Sections
                                ReDim Preserve scegliSezione.stringhe(n)
                                scegliSezione.stringhe(n) = CType(METOSTIA_Sections(n), SEZIONE_GIORNALE_CGR).nomeSezione
                                n += 1
                            Next
                            Exit Select
                        Case "20_CITTA"
                            For Each a As SEZIONE_GIORNALE_CGR In CITTA_Sections
                                ReDim Preserve scegliSezione.stringhe(n)
                                scegliSezione.stringhe(n) = CType(CITTA_Sections(n), SEZIONE_GIORNALE_CGR).nomeSezione
                                n += 1
                            Next
                            Exit Select
                    End Select
                    Dim IndiceSezione As Integer = -1
ReSelectSezione:
                    While 1
                        If IndiceSezione <> -1 Then scegliSezione.iElemToSelect = IndiceSezione
                        Application.DoEvents()
                        scegliSezione.ShowDialog()
                        If scegliSezione.escape = True Then
                            GoTo ReSelectEdizione
                        End If
                        SEZIONE_DA_ELABORARE = scegliSezione.sResult
                        IndiceSezione = scegliSezione.iResult
                        ' All article arrays are cleared and the edition is reloaded on every
                        ' section choice, so the arrays and myIndexes always describe the same
                        ' freshly read data.
                        NAZIONALE_Articles = Nothing
                        VITERBO_Articles = Nothing
                        RIETI_Articles = Nothing
                        FROSINONE_Articles = Nothing
                        LATINA_Articles = Nothing
                        UMBRIA_Articles = Nothing
                        ABRUZZO_Articles = Nothing
                        CIV_VECCHIA_Articles = Nothing
                        METROPOLIT_Articles = Nothing
                        METOSTIA_Articles = Nothing
                        CITTA_Articles = Nothing
                        ' The date string is passed as sDataInformatica; it names the extracted
                        ' date folder and is parsed as the article date.
                        If GetArticlesFromEdizione(sGiornale, EDIZIONE_DA_ELABORARE) = False Then
                            myMsg.sLabel = gsErroreElaborazioneDati
                            myMsg.ShowDialog()
                            Try
                                If File.Exists(sGiornalinoCompleteWebsitesTarFileName) = True Then
                                    File.Delete(sGiornalinoCompleteWebsitesTarFileName)
                                End If
                            Catch ex As Exception

                            End Try
                            Me.Close()
                            Exit Sub
                        End If
                        Dim sSezioneChoosen As String = ""

                        Dim myIndexes() As Integer = Nothing
                        Dim sElencoObjTitle As New SelezionaStringaInLista
                        sElencoObjTitle.sLabel = gsSelezionaArticolo

                        n = 0
                        Dim ii As Integer = 0
                        ' Lists the titles whose Sezione matches the chosen name, ignoring case.
                        ' myIndexes maps each list row back to its position in the full array:
                        ' sections [Cronaca, Sport, Cronaca] with "cronaca" chosen give two titles
                        ' and myIndexes {0, 2}. If() substitutes an empty array when none were
                        ' loaded.
                        Select Case (EDIZIONE_DA_ELABORARE.ToUpper)
                            Case "01_NAZIONALE"
                                For Each item As ARTICOLO_GIORNALE_CGR In If(NAZIONALE_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If item.Sezione.ToLower = SEZIONE_DA_ELABORARE.ToLower Then
                                        ReDim Preserve sElencoObjTitle.stringhe(n)
                                        sElencoObjTitle.stringhe(n) = item.Titolo
                                        ReDim Preserve myIndexes(n)
                                        myIndexes(n) = ii
                                        n += 1
                                    End If
                                    ii += 1
                                Next
                                Exit Select
                            Case "02_VITERBO"
                                For Each item As ARTICOLO_GIORNALE_CGR In If(VITERBO_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If item.Sezione.ToLower = SEZIONE_DA_ELABORARE.ToLower Then
                                        ReDim Preserve sElencoObjTitle.stringhe(n)
                                        sElencoObjTitle.stringhe(n) = item.Titolo
                                        ReDim Preserve myIndexes(n)
                                        myIndexes(n) = ii
                                        n += 1
                                    End If
                                    ii += 1
                                Next
                                Exit Select
                            Case "03_RIETI"
                                For Each item As ARTICOLO_GIORNALE_CGR In If(RIETI_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If item.Sezione.ToLower = SEZIONE_DA_ELABORARE.ToLower Then
                                        ReDim Preserve sElencoObjTitle.stringhe(n)
                                        sElencoObjTitle.stringhe(n) = item.Titolo
                                        ReDim Preserve myIndexes(n)
                                        myIndexes(n) = ii
                                        n += 1
                                    End If
                                    ii += 1
                                Next
                                Exit Select
                            Case "04_FROSINONE"
                                For Each item As ARTICOLO_GIORNALE_CGR In If(FROSINONE_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If item.Sezione.ToLower = SEZIONE_DA_ELABORARE.ToLower Then
                                        ReDim Preserve sElencoObjTitle.stringhe(n)
                                        sElencoObjTitle.stringhe(n) = item.Titolo
                                        ReDim Preserve myIndexes(n)
                                        myIndexes(n) = ii
                                        n += 1
                                    End If
                                    ii += 1
                                Next
                                Exit Select
                            Case "05_LATINA"
                                For Each item As ARTICOLO_GIORNALE_CGR In If(LATINA_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If item.Sezione.ToLower = SEZIONE_DA_ELABORARE.ToLower Then
                                        ReDim Preserve sElencoObjTitle.stringhe(n)
                                        sElencoObjTitle.stringhe(n) = item.Titolo
                                        ReDim Preserve myIndexes(n)
                                        myIndexes(n) = ii
                                        n += 1
                                    End If
                                    ii += 1
                                Next
                                Exit Select
                            Case "06_UMBRIA"
                                For Each item As ARTICOLO_GIORNALE_CGR In If(UMBRIA_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If item.Sezione.ToLower = SEZIONE_DA_ELABORARE.ToLower Then
                                        ReDim Preserve sElencoObjTitle.stringhe(n)
                                        sElencoObjTitle.stringhe(n) = item.Titolo
                                        ReDim Preserve myIndexes(n)
                                        myIndexes(n) = ii
                                        n += 1
                                    End If
                                    ii += 1
                                Next
                                Exit Select
                            Case "08_ABRUZZO"
                                For Each item As ARTICOLO_GIORNALE_CGR In If(ABRUZZO_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If item.Sezione.ToLower = SEZIONE_DA_ELABORARE.ToLower Then
                                        ReDim Preserve sElencoObjTitle.stringhe(n)
                                        sElencoObjTitle.stringhe(n) = item.Titolo
                                        ReDim Preserve myIndexes(n)
                                        myIndexes(n) = ii
                                        n += 1
                                    End If
                                    ii += 1
                                Next
                                Exit Select
                            Case "10_CIV_VECCHIA"
                                For Each item As ARTICOLO_GIORNALE_CGR In If(CIV_VECCHIA_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If item.Sezione.ToLower = SEZIONE_DA_ELABORARE.ToLower Then
                                        ReDim Preserve sElencoObjTitle.stringhe(n)
                                        sElencoObjTitle.stringhe(n) = item.Titolo
                                        ReDim Preserve myIndexes(n)
                                        myIndexes(n) = ii
                                        n += 1
                                    End If
                                    ii += 1
                                Next
                                Exit Select
                            Case "11_METROPOLIT"
                                For Each item As ARTICOLO_GIORNALE_CGR In If(METROPOLIT_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If item.Sezione.ToLower = SEZIONE_DA_ELABORARE.ToLower Then
                                        ReDim Preserve sElencoObjTitle.stringhe(n)
                                        sElencoObjTitle.stringhe(n) = item.Titolo
                                        ReDim Preserve myIndexes(n)
                                        myIndexes(n) = ii
                                        n += 1
                                    End If
                                    ii += 1
                                Next
                                Exit Select
                            Case "19_METOSTIA"
                                For Each item As ARTICOLO_GIORNALE_CGR In If(METOSTIA_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If item.Sezione.ToLower = SEZIONE_DA_ELABORARE.ToLower Then
                                        ReDim Preserve sElencoObjTitle.stringhe(n)
                                        sElencoObjTitle.stringhe(n) = item.Titolo
                                        ReDim Preserve myIndexes(n)
                                        myIndexes(n) = ii
                                        n += 1
                                    End If
                                    ii += 1
                                Next
                                Exit Select
                            Case "20_CITTA"
                                For Each item As ARTICOLO_GIORNALE_CGR In If(CITTA_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If item.Sezione.ToLower = SEZIONE_DA_ELABORARE.ToLower Then
                                        ReDim Preserve sElencoObjTitle.stringhe(n)
                                        sElencoObjTitle.stringhe(n) = item.Titolo
                                        ReDim Preserve myIndexes(n)
                                        myIndexes(n) = ii
                                        n += 1
                                    End If
                                    ii += 1
                                Next
                                Exit Select
                        End Select
                        ' stringhe is still Nothing only when no article matched, in which case
                        ' the section dialog is shown again.
                        If sElencoObjTitle.stringhe Is Nothing Then
                            myMsg.sLabel = "Nessun articolo trovato nella sezione " & SEZIONE_DA_ELABORARE & ". Premi invio."
                            myMsg.ShowDialog()
                            GoTo ReSelectSezione
                        End If
                        Dim IndiceArticolo As Integer = -1
                        ' After the viewer closes, the article list is shown again with the last
                        ' article preselected, until the user cancels back to the sections.
                        While 1
                            If IndiceArticolo <> -1 Then sElencoObjTitle.iElemToSelect = IndiceArticolo
                            Application.DoEvents()
                            sElencoObjTitle.ShowDialog()
                            If sElencoObjTitle.escape = True Then
                                GoTo ReSelectSezione
                            Else
                                IndiceArticolo = sElencoObjTitle.iResult
                                Dim art As New ARTICOLO_GIORNALE_CGR
                                Select Case (EDIZIONE_DA_ELABORARE.ToUpper)
                                    Case "01_NAZIONALE"
                                        ' myIndexes turns the dialog row into the article's
                                        ' position in the full edition array.
                                        art = NAZIONALE_Articles(myIndexes(IndiceArticolo))
                                        Exit Select
                                    Case "02_VITERBO"
                                        art = VITERBO_Articles(myIndexes(IndiceArticolo))
                                        Exit Select
                                    Case "03_RIETI"
                                        art = RIETI_Articles(myIndexes(IndiceArticolo))
                                        Exit Select
                                    Case "04_FROSINONE"
                                        art = FROSINONE_Articles(myIndexes(IndiceArticolo))
                                        Exit Select
                                    Case "05_LATINA"
                                        art = LATINA_Articles(myIndexes(IndiceArticolo))
                                        Exit Select
                                    Case "06_UMBRIA"
                                        art = UMBRIA_Articles(myIndexes(IndiceArticolo))
                                        Exit Select
                                    Case "08_ABRUZZO"
                                        art = ABRUZZO_Articles(myIndexes(IndiceArticolo))
                                        Exit Select
                                    Case "10_CIV_VECCHIA"
                                        art = CIV_VECCHIA_Articles(myIndexes(IndiceArticolo))
                                        Exit Select
                                    Case "11_METROPOLIT"
                                        art = METROPOLIT_Articles(myIndexes(IndiceArticolo))
                                        Exit Select
                                    Case "19_METOSTIA"
                                        art = METOSTIA_Articles(myIndexes(IndiceArticolo))
                                        Exit Select
                                    Case "20_CITTA"
                                        art = CITTA_Articles(myIndexes(IndiceArticolo))
                                        Exit Select
                                End Select
                                ' Builds the viewer text from the non-empty fields among
                                ' Occhiello, Titolo, SottoTitolo and Testo, each on its own line,
                                ' in that order.
                                Dim sArt As String = ""
                                If art.Occhiello <> "" Then
                                    sArt &= art.Occhiello & vbCrLf
                                End If
                                If art.Titolo <> "" Then
                                    sArt &= art.Titolo & vbCrLf
                                End If
                                If art.SottoTitolo <> "" Then
                                    sArt &= art.SottoTitolo & vbCrLf
                                End If
                                If art.Testo <> "" Then
                                    sArt &= art.Testo & vbCrLf
                                End If
                                Dim d As New VisualizzaTesto
                                d.sTestoDaVisualizzare = sArt
                                ' The viewer starts auto-reading according to the global
                                ' gbAutoReadMode setting.
                                d.bLetturaAutomatica = gbAutoReadMode
                                Application.DoEvents()
                                d.ShowDialog()
                            End If
                        End While
                    End While
                End While
            End While

        Catch ex As Exception
            ' Any unexpected exception in the session is shown to the user; control then returns
            ' to Shown, which cleans up and closes.
            myMsg.sLabel = gsMsg_ErroreSpazio & ex.Message
            myMsg.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' For each of iNGiorniFa days, starting from today and going back, it deletes the extracted
    ''' date folder and the .tar and .tar.gz archives. Errors on a single day are ignored. Called
    ''' with 10, this covers the same dates the FTP scan offers, so every archive cached in that
    ''' window is removed.
    ''' </summary>
    Private Sub EliminaGiornaliInLocaleFinoAGiorniFa(ByVal iNGiorniFa As Integer)
        Try
            Dim giorni As Integer = 10
            Dim bContinue As Boolean = True
            Dim d As Date = Date.Now
            Dim SFILENAMEFORMATINF As String = ""
            Dim sCartellaDaEliminare As String = ""
            Dim sFileTarDaEliminare As String = ""
            Dim sFileTargzDaEliminare As String = ""

            Dim i As Integer = 0
            Do
                SFILENAMEFORMATINF = Stringhe.GetDataInformatica(d)

                sFileTarDaEliminare = CARTELLA_MESSAGGERO & "\" & SIGLA_GIORNALE & SFILENAMEFORMATINF & ".tar"
                sFileTargzDaEliminare = CARTELLA_MESSAGGERO & "\" & SIGLA_GIORNALE & SFILENAMEFORMATINF & ".tar.gz"

                sCartellaDaEliminare = CARTELLA_MESSAGGERO & "\" & SFILENAMEFORMATINF

                Try
                    If System.IO.Directory.Exists(sCartellaDaEliminare) Then
                        My.Computer.FileSystem.DeleteDirectory(sCartellaDaEliminare, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    End If

                    If System.IO.File.Exists(sFileTarDaEliminare) Then
                        My.Computer.FileSystem.DeleteFile(sFileTarDaEliminare)
                    End If

                    If System.IO.File.Exists(sFileTargzDaEliminare) Then
                        My.Computer.FileSystem.DeleteFile(sFileTargzDaEliminare)
                    End If
                Catch ex As Exception

                End Try

                d = d.AddDays(-1)
                i += 1
                If i = iNGiorniFa Then
                    bContinue = False
                End If
            Loop While bContinue
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The browse session runs synchronously inside Shown. Once it returns, whether the user
    ''' cancelled or an error occurred, the cache of the last ten days is deleted and the form
    ''' closes.
    ''' </summary>
    Private Sub WebIlMessaggero_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If bFullScreen Then
            statoForm.Maximize(Me)
        End If
        Call GestisciMessaggero()
        Call EliminaGiornaliInLocaleFinoAGiorniFa(10)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Creates each of the eleven section lists, or clears it if it already exists, so a new
    ''' pagine.xml never mixes with sections from an earlier read. Returns False only if an
    ''' exception occurs.
    ''' </summary>
    Private Function InitSections() As Boolean
        Dim chtml As String = ""
        Try
            If NAZIONALE_Sections Is Nothing Then
                NAZIONALE_Sections = New ArrayList
            Else
                NAZIONALE_Sections.Clear()
            End If
            If VITERBO_Sections Is Nothing Then
                VITERBO_Sections = New ArrayList
            Else
                VITERBO_Sections.Clear()
            End If
            If RIETI_Sections Is Nothing Then
                RIETI_Sections = New ArrayList
            Else
                RIETI_Sections.Clear()
            End If
            If FROSINONE_Sections Is Nothing Then
                FROSINONE_Sections = New ArrayList
            Else
                FROSINONE_Sections.Clear()
            End If
            If LATINA_Sections Is Nothing Then
                LATINA_Sections = New ArrayList
            Else
                LATINA_Sections.Clear()
            End If
            If UMBRIA_Sections Is Nothing Then
                UMBRIA_Sections = New ArrayList
            Else
                UMBRIA_Sections.Clear()
            End If
            If ABRUZZO_Sections Is Nothing Then
                ABRUZZO_Sections = New ArrayList
            Else
                ABRUZZO_Sections.Clear()
            End If
            If CIV_VECCHIA_Sections Is Nothing Then
                CIV_VECCHIA_Sections = New ArrayList
            Else
                CIV_VECCHIA_Sections.Clear()
            End If
            If METROPOLIT_Sections Is Nothing Then
                METROPOLIT_Sections = New ArrayList
            Else
                METROPOLIT_Sections.Clear()
            End If
            If METOSTIA_Sections Is Nothing Then
                METOSTIA_Sections = New ArrayList
            Else
                METOSTIA_Sections.Clear()
            End If
            If CITTA_Sections Is Nothing Then
                CITTA_Sections = New ArrayList
            Else
                CITTA_Sections.Clear()
            End If
            Return True
        Catch herr As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds a page number to the edition's section that has exactly the same name, or appends a new
    ''' section holding just that page. For example, adding ("Cronaca","5"), ("Cronaca","6") and
    ''' ("Sport","7") gives Cronaca{5,6} and Sport{7}; a repeated page is not added twice. A Nothing
    ''' list is ignored.
    ''' </summary>
    Private Sub AddSectionAndPageNumber2Edition(ByRef Edition As ArrayList, ByVal sNomeSezione As String, ByVal sNumeroPagina As String)
        If Edition Is Nothing Then
            Exit Sub
        End If
        Dim s As New SEZIONE_GIORNALE_CGR
        s.nomeSezione = sNomeSezione

        Dim bAdded As Boolean = False

        For i = 0 To Edition.Count - 1
            If CType(Edition.Item(i), SEZIONE_GIORNALE_CGR).nomeSezione = sNomeSezione Then
                If CType(Edition.Item(i), SEZIONE_GIORNALE_CGR).NumeroPagineSezione.Contains(sNumeroPagina) = False Then
                    CType(Edition.Item(i), SEZIONE_GIORNALE_CGR).NumeroPagineSezione.Add(sNumeroPagina)
                End If
                bAdded = True
                Exit For
            End If
        Next

        If bAdded = False Then
            s.NumeroPagineSezione = New ArrayList
            s.NumeroPagineSezione.Add(sNumeroPagina)
            Edition.Add(s)
        End If

    End Sub

    ''' <summary>
    ''' Returns the name of the first section whose page list contains the number, compared as
    ''' strings, so "05" and "5" differ. With the example above, "6" gives "Cronaca" and "9" gives
    ''' "". An empty string also comes back for a Nothing list.
    ''' </summary>
    Private Function GetSezioneFromEdizioneAndPageNumber(ByVal Edition As ArrayList, ByVal sNumeroPagina As String) As String
        If Edition Is Nothing Then
            Return ""
        End If
        For d As Integer = 0 To Edition.Count - 1
            If CType(Edition.Item(d), SEZIONE_GIORNALE_CGR).NumeroPagineSezione.Contains(sNumeroPagina) = True Then
                Return CType(Edition.Item(d), SEZIONE_GIORNALE_CGR).nomeSezione
            End If
        Next
        Return ""

    End Function

    ''' <summary>
    ''' Loads pagine.xml into a DataSet and, for each Page row outside the "PUBBLICITA" section,
    ''' records its Sezione and Numero under the edition named in Edizione. If the file cannot be
    ''' read, it returns False before InitSections runs, so existing lists are kept. A missing table
    ''' or column, or a DBNull value, returns False with the lists partly filled.
    ''' </summary>
    Private Function GetSectionsAndPagesFromPagineXMLFile(ByVal sWebsitesPagineXmlCompleteFileName As String) As Boolean


        Dim ds As New DataSet
        Dim fileRead As FileStream = Nothing
        Dim xmlReader As XmlReader
        Dim sPageData As String = ""
        ds.DataSetName = "GIORNALINO"
        Try
            fileRead = New FileStream(sWebsitesPagineXmlCompleteFileName, FileMode.Open)
            xmlReader = New XmlTextReader(fileRead) With {.XmlResolver = Nothing}
            ds.ReadXml(xmlReader)
            xmlReader.Close()
        Catch ex As Exception
            If fileRead IsNot Nothing Then fileRead.Close()
            Return False
        End Try
        If InitSections() = False Then
            Return False
        End If
        Try
            For iPagine As Integer = 0 To ds.Tables("Page").Rows.Count - 1
                ' The Object fields are converted to String implicitly; a DBNull value throws here
                ' and is caught below.
                Dim sEdizionePageTitles As String = ds.Tables("Page").Rows(iPagine).Item("Edizione")
                Dim sNomeSezione As String = ds.Tables("Page").Rows(iPagine).Item("Sezione")
                Dim sNumeroPagina As String = ds.Tables("Page").Rows(iPagine).Item("Numero")
                ' The comparison is exact and case-sensitive, so only a section named exactly
                ' "PUBBLICITA" is skipped.
                If sNomeSezione <> "PUBBLICITA" Then
                    Dim sE As String = sEdizionePageTitles.ToUpper
                    Select Case (sE)
                        Case "01_NAZIONALE"
                            AddSectionAndPageNumber2Edition(NAZIONALE_Sections, sNomeSezione, sNumeroPagina)
                            Exit Select
                        Case "02_VITERBO"
                            AddSectionAndPageNumber2Edition(VITERBO_Sections, sNomeSezione, sNumeroPagina)
                            Exit Select
                        Case "03_RIETI"
                            AddSectionAndPageNumber2Edition(RIETI_Sections, sNomeSezione, sNumeroPagina)
                            Exit Select
                        Case "04_FROSINONE"
                            AddSectionAndPageNumber2Edition(FROSINONE_Sections, sNomeSezione, sNumeroPagina)
                            Exit Select
                        Case "05_LATINA"
                            AddSectionAndPageNumber2Edition(LATINA_Sections, sNomeSezione, sNumeroPagina)
                            Exit Select
                        Case "06_UMBRIA"
                            AddSectionAndPageNumber2Edition(UMBRIA_Sections, sNomeSezione, sNumeroPagina)
                            Exit Select
                        Case "08_ABRUZZO"
                            AddSectionAndPageNumber2Edition(ABRUZZO_Sections, sNomeSezione, sNumeroPagina)
                            Exit Select
                        Case "10_CIV_VECCHIA"
                            AddSectionAndPageNumber2Edition(CIV_VECCHIA_Sections, sNomeSezione, sNumeroPagina)
                            Exit Select
                        Case "11_METROPOLIT"
                            AddSectionAndPageNumber2Edition(METROPOLIT_Sections, sNomeSezione, sNumeroPagina)
                            Exit Select
                        Case "19_METOSTIA"
                            AddSectionAndPageNumber2Edition(METOSTIA_Sections, sNomeSezione, sNumeroPagina)
                            Exit Select
                        Case "20_CITTA"
                            AddSectionAndPageNumber2Edition(CITTA_Sections, sNomeSezione, sNumeroPagina)
                            Exit Select
                    End Select
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
End Class
