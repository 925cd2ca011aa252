' Hosts a read-only rich text box that lets a user pick a publication from a TORVEVOPapersClient
' provider, choose an issue, download it and open its text in a separate viewer, with speech and
' braille feedback throughout. When the form is shown, GestisciLaStampa runs the whole title →
' issue → download loop synchronously, and the form closes as soon as that loop returns. Key
' handlers and the OnCR* callbacks share the caret, line and selection tracking fields, so speech
' and braille output are sent only when something actually changes. Auto-read progress arrives
' through UpdatePositionDuringAutoRead until StopAutoRead clears autoReadMode.
Imports System.IO
Imports System.Speech.Synthesis
Imports Microsoft.Speech.Synthesis
Imports WindowsApplication1.Common
Imports TalteVan
Imports Xceed.Document.NET
Imports Xceed.Words.NET

Public Class WebPeriodiciTORVEVO

    ''' <summary>
    ''' Chosen at construction; decides whether books are merged into the title list and whether
    ''' issues are downloaded as RTF (ISSUU) or DOCX (WEBSITE).
    ''' </summary>
    Private provider As TORVEVOPapersClient.PAPER_PROVIDERS

    Public Sub New(ByVal provider As TORVEVOPapersClient.PAPER_PROVIDERS)

        InitializeComponent()

        'Conservo provider passato come argomento
        Me.provider = provider

    End Sub

    ''' <summary>
    ''' Used only in the Shown handler, to maximize the form when bFullScreen is set.
    ''' </summary>
    Private statoForm As FormState = New FormState
    ''' <summary>
    ''' Index of the last issue chosen in the edition list, preselected the next time that list is
    ''' shown; -1 means none. It is a field, so it keeps its value when the user returns to the
    ''' title list and picks another title.
    ''' </summary>
    Private selectedItem As Object = -1
    ' modalità lettura automatica
    Private autoReadMode As Boolean = False
    ' Start position of the next portion to auto read
    Private autoReadStartPosition As Integer = 0 ' inizio stringa visualizzata in quel momento in max, può diventare sempre più grande
    ' End position of the next portion to auto read
    Private autoReadEndPosition As Integer = 0      ' default fine stringa visualizzata in quel momento
    ''' <summary>
    ''' Visual line (wrapped line, as returned by GetLineFromCharIndex) holding the caret; compared
    ''' with iCurrentVideoLineOld so a line is spoken or sent to braille only when the caret reaches
    ''' a different line.
    ''' </summary>
    Private iCurrentVideoLine As Integer = 0
    Private iCurrentVideoLineOld As Integer = 0
    ''' <summary>
    ''' Current and last-announced selection text; the selection is spoken only when the two differ,
    ''' so repeated key-ups with an unchanged selection stay silent.
    ''' </summary>
    Private sSelectedText As String = ""
    Private sSelectedTextOld As String = ""
    ' Nome file completo
    Private sNomeFileCorrente As String = ""
    ' Variabile che tiene traccia delle modifiche apportate con l'editor
    ' Se è a True le modifiche non sono state salvate
    ' Se è a False non ci sono modifiche da salvare
    Private bFileModificato As Boolean = False
    ' inizio e fine selezione
    Private inizioSelezione As Integer = 0
    ''' <summary>
    ''' fineSelezione is taken from the caret when the end-of-selection menu item is chosen, and the
    ''' text from inizioSelezione up to it is then selected.
    ''' </summary>
    Private fineSelezione As Integer = 0
    ''' <summary>
    ''' Search text shared by F2/F3 and the Trova menu items, so "find next" continues the last
    ''' search.
    ''' </summary>
    Private stringaRicerca As String = ""
    ' variabile che mi dice se ilcompletamento del caricamento dell'oggetto è stato completato
    Private caricamentoCompletato As Boolean = False

    ''' <summary>
    ''' Applies the user's global colours and font size; RightMargin sets the wrap width, and every
    ''' visual line number used below depends on it.
    ''' </summary>
    Private Sub WebPeriodiciTORVEVO_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        ' Setting For RichTextBox
        WebText.ForeColor = giColoreTesto
        WebText.BackColor = giColoreSfondo
        WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
        WebText.RightMargin = giAvailableWndWidth
    End Sub

    ''' <summary>
    ''' Moves the caret to the braille cell numCR (1-based) of the current visual line. Example:
    ''' line starts at char 100 and is 40 chars long, numCR = 5 → selStart 104, which is inside
    ''' 100..139, so the caret moves there, braille shows cursor cell 4 and the character from the
    ''' caret is spoken. Cells past the line end are ignored.
    ''' </summary>
    Public Sub OnCRMoveCursorRtbReadOnly(numCR As Integer)
        Dim firstCharIndex As Integer = Me.WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = Me.WebText.GetLineFromCharIndex(firstCharIndex)
        Dim selStart As Integer = firstCharIndex + numCR - 1
        Dim sRiga As String = ""
        Dim iPosizioneCursoreDestro As Integer = 0
        Dim iPrimaParolaInizio As Integer = -1
        Dim iPrimaParolaFine As Integer = -1
        ' Fills sRiga with the text of the current visual line plus the caret and first-word
        ' offsets used by the braille output.
        getCurrentTesto1RowAtScreen(WebText, firstCharIndex, iCurrentVideoLine, sRiga, iPosizioneCursoreDestro, iPrimaParolaInizio, iPrimaParolaFine)
        ' Despite its name, this holds the index of the last character of the current line, the
        ' upper bound for a valid cell.
        Dim firstCharIndexOfLastLine As Integer = firstCharIndex + sRiga.Length - 1
        If (selStart >= firstCharIndex And selStart <= firstCharIndexOfLastLine) Then
            Me.WebText.SelectionStart = firstCharIndex + numCR - 1
            Me.WebText.DeselectAll()
            BrailleOutString(sRiga, Len(sRiga), True, numCR - 1, -1, -1)
            SayCar(Me.WebText.Text.Substring(Me.WebText.SelectionStart))
        End If
    End Sub

    ''' <summary>
    ''' Selects the word under the double-clicked braille cell. Same bounds check as
    ''' OnCRMoveCursorRtbReadOnly; GetParolaAlCursoreFromRTB returns an inclusive start/end pair, so
    ''' start 104 and end 108 select 5 characters. Braille offsets are made line-relative by
    ''' subtracting firstCharIndex.
    ''' </summary>
    Public Sub OnCRDoubleClickRtbReadOnly(numCR As Integer)
        Dim firstCharIndex As Integer = Me.WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = Me.WebText.GetLineFromCharIndex(firstCharIndex)
        Dim selStart As Integer = firstCharIndex + numCR - 1
        Dim sRiga As String = ""
        Dim iPosizioneCursoreDestro As Integer = 0
        Dim iPrimaParolaInizio As Integer = -1
        Dim iPrimaParolaFine As Integer = -1
        getCurrentTesto1RowAtScreen(WebText, firstCharIndex, iCurrentVideoLine, sRiga, iPosizioneCursoreDestro, iPrimaParolaInizio, iPrimaParolaFine)
        Dim firstCharIndexOfLastLine As Integer = firstCharIndex + sRiga.Length - 1
        Dim selectionStart As Integer
        Dim selectionEnd As Integer
        If (selStart >= firstCharIndex And selStart <= firstCharIndexOfLastLine) Then
            Me.WebText.SelectionStart = firstCharIndex + numCR - 1
            Dim parola As String = ""
            GetParolaAlCursoreFromRTB(WebText, parola, selectionStart, selectionEnd)
            ' A returned end below the start means no word was found, and the selection is left
            ' untouched.
            If selectionEnd >= selectionStart Then
                Me.WebText.DeselectAll()
                Me.WebText.Select(selectionStart, selectionEnd - selectionStart + 1)
                BrailleOutString(sRiga, Len(sRiga), True, selectionEnd - firstCharIndex, selectionStart - firstCharIndex, selectionEnd - firstCharIndex)

                sSelectedText = Me.WebText.SelectedText.ToString()
                ' Speaks the selection, or a "nothing selected" message, only when it differs from
                ' the last one announced.
                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText
                    If sSelectedText <> "" Then
                        SayString(sSelectedText + gsMsg_SpazioSelezionato, 1)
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

    ''' <summary>
    ''' Public accessors that let other code read and set the tracked visual line.
    ''' </summary>
    Public Sub SetCurrentVideoLine(l As Integer)
        iCurrentVideoLine = l
    End Sub

    Public Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function

    ''' <summary>
    ''' Re-reads the caret's visual line and sends it to both braille and speech; GestisciLaStampa
    ''' calls it right after writing a status message into WebText so the message is announced.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()
        Dim firstCharIndex As Integer = Me.WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = Me.WebText.GetLineFromCharIndex(firstCharIndex)
        Dim sRiga As String = ""
        Dim iPosizioneCursoreDestro As Integer = 0
        Dim iPrimaParolaInizio As Integer = -1
        Dim iPrimaParolaFine As Integer = -1
        getCurrentTesto1RowAtScreen(WebText, firstCharIndex, iCurrentVideoLine, sRiga, iPosizioneCursoreDestro, iPrimaParolaInizio, iPrimaParolaFine)
        ' The first-word bounds come back as absolute character indexes and are turned into
        ' offsets within the line here.
        BrailleOutString(sRiga, Len(sRiga), True, iPosizioneCursoreDestro, iPrimaParolaInizio - firstCharIndex, iPrimaParolaFine - firstCharIndex)
        SayString(sRiga, 1)
    End Sub

    ''' <summary>
    ''' Function keys run the reading and navigation commands. Every command that moves the caret or
    ''' starts reading first stops any auto-read in progress; the volume and speed keys (F9–F12) do
    ''' not stop it and announce the new value.
    ''' </summary>
    Private Sub WebText_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles WebText.PreviewKeyDown
        Select Case e.KeyCode
            Case Is = Keys.F2
                StopAutoRead()
                Trova(WebText, stringaRicerca)
            Case Is = Keys.F3
                StopAutoRead()
                TrovaSuccessivo(WebText, stringaRicerca)
            Case Is = Keys.F5
                StopAutoRead()
                ' Pumps pending messages twice after the stop, before the new reading starts from
                ' the caret.
                Application.DoEvents()
                Application.DoEvents()
                LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                Application.DoEvents()
            Case Is = Keys.F6
                StopAutoRead()
                VaiAllaFrasePrecedente(WebText)
            Case Is = Keys.F7
                StopAutoRead()
                VaiAllaFraseSuccessiva(WebText)
            Case Is = Keys.F9
                AbbassaVolumeSintesi()
                SayString(gsMsg_Volume & " " & volumeSintesi, 0)
            Case Is = Keys.F10
                AlzaVolumeSintesi()
                SayString(gsMsg_Volume & " " & volumeSintesi, 0)
            Case Is = Keys.F11
                AbbassaVelocitaSintesi()
                SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)
            Case Is = Keys.F12
                AlzaVelocitaSintesi()
                SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)
            ' Pressing Ctrl on its own only interrupts auto-read.
            Case Is = Keys.ControlKey
                StopAutoRead()
            ' Alt opens a two-level menu built from string lists. Choosing a command either
            ' returns from the handler or leaves the loop. Escape or "Indietro" inside a submenu
            ' leaves that submenu's Select without exiting, so the loop shows the top menu again.
            ' Escape, "Indietro" or an unknown item at the top level ends the loop.
            Case Is = Keys.Menu
                StopAutoRead()
                Dim i As Integer = 0
                While True
                    ' A new dialog is built on every pass, and its string array is grown one
                    ' element at a time from the menu list.
                    Dim frmSelSt As SelezionaStringaInLista = New SelezionaStringaInLista()
                    frmSelSt.sLabel = gsMsg_SelezionaSpazio
                    i = 0
                    For Each stringa As String In Elenco_Menu_Internet_IlGazzettino
                        ReDim Preserve frmSelSt.stringhe(i)
                        frmSelSt.stringhe(i) = Elenco_Menu_Internet_IlGazzettino(i)
                        i = i + 1
                    Next
                    frmSelSt.ShowDialog()
                    If frmSelSt.escape Then
                        Exit While
                    End If
                    Dim retStr As String = frmSelSt.sResult
                    Dim frmSelSt1 As SelezionaStringaInLista = New SelezionaStringaInLista()
                    Select Case retStr
                        Case gsMenu_TornaAllaPagina
                            WebText.Focus()
                            Return
                        Case gsMenu_Indietro
                            Exit While
                        Case gsMenu_Documento
                            frmSelSt1.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each stringa As String In Elenco_Menu_Internet_IlGazzettino_Documento
                                ReDim Preserve frmSelSt1.stringhe(i)
                                frmSelSt1.stringhe(i) = Elenco_Menu_Internet_IlGazzettino_Documento(i)
                                i = i + 1
                            Next
                            frmSelSt1.ShowDialog()
                            If frmSelSt1.escape Then
                            Else
                                Select Case frmSelSt1.sResult
                                    Case gsMenu_SalvaDocumento
                                        ' For saving, the whole text is switched to black on white
                                        ' in 12-point, SalvaDoc is called, and the user's colours,
                                        ' size and wrap width are then applied again. The window
                                        ' title shows the file name only when the save reports
                                        ' success.
                                        WebText.SelectAll()
                                        WebText.ForeColor = Color.Black
                                        WebText.BackColor = Color.White
                                        WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                        WebText.DeselectAll()
                                        WebText.SelectionStart = 0
                                        If SalvaDoc(WebText, sNomeFileCorrente, bFileModificato, Nothing) Then
                                            Me.Text = "Edizioni Biblioteca Aurora" + " - " + sNomeFileCorrente.ToString
                                        Else
                                            Me.Text = "Edizioni Biblioteca Aurora"
                                        End If
                                        WebText.SelectAll()
                                        WebText.ForeColor = giColoreTesto
                                        WebText.BackColor = giColoreSfondo
                                        WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                                        WebText.RightMargin = giAvailableWndWidth
                                        WebText.DeselectAll()
                                        WebText.SelectionStart = 0
                                        Exit While
                                    Case gsMenu_SalvaDocumentoConNome
                                        WebText.SelectAll()
                                        WebText.ForeColor = Color.Black
                                        WebText.BackColor = Color.White
                                        WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                        WebText.DeselectAll()
                                        WebText.SelectionStart = 0
                                        If SalvaDocConNome(WebText, sNomeFileCorrente, bFileModificato, Nothing) Then
                                            Me.Text = "Edizioni Biblioteca Aurora" + " - " + sNomeFileCorrente.ToString
                                        Else
                                            Me.Text = "Edizioni Biblioteca Aurora"
                                        End If
                                        WebText.SelectAll()
                                        WebText.ForeColor = giColoreTesto
                                        WebText.BackColor = giColoreSfondo
                                        WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                                        WebText.RightMargin = giAvailableWndWidth
                                        WebText.DeselectAll()
                                        WebText.SelectionStart = 0
                                        Exit While
                                    Case gsMenu_Indietro
                                    Case Else
                                        Exit While
                                End Select
                            End If
                        Case gsMenu_Modifica
                            frmSelSt1.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each stringa As String In Elenco_Menu_Internet_IlGazzettino_Modifica
                                ReDim Preserve frmSelSt1.stringhe(i)
                                frmSelSt1.stringhe(i) = Elenco_Menu_Internet_IlGazzettino_Modifica(i)
                                i = i + 1
                            Next
                            frmSelSt1.ShowDialog()
                            If frmSelSt1.escape Then
                            Else
                                Select Case frmSelSt1.sResult
                                    ' Marks the caret position as the selection start; nothing is
                                    ' selected until the end is marked.
                                    Case gsMenu_InizioSelezione
                                        inizioSelezione = WebText.SelectionStart
                                        Return
                                    Case gsMenu_FineSelezione
                                        fineSelezione = WebText.SelectionStart
                                        ' Selects from the recorded start to the current caret.
                                        WebText.Select(inizioSelezione, fineSelezione - inizioSelezione)
                                        Return
                                    Case gsMenu_SelezionaTutto
                                        WebText.SelectAll()
                                        Return
                                    Case gsMenu_Copia
                                        WebText.Copy()
                                        Return
                                    Case gsMenu_Indietro
                                    Case Else
                                        Exit While
                                End Select
                            End If
                        Case gsMenu_Vai
                            frmSelSt1.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each stringa As String In Elenco_Menu_Internet_IlGazzettino_Vai
                                ReDim Preserve frmSelSt1.stringhe(i)
                                frmSelSt1.stringhe(i) = Elenco_Menu_Internet_IlGazzettino_Vai(i)
                                i = i + 1
                            Next
                            frmSelSt1.ShowDialog()
                            If frmSelSt1.escape Then
                            Else
                                Select Case frmSelSt1.sResult
                                    Case gsMenu_Trova
                                        Trova(WebText, stringaRicerca)
                                        Return
                                    Case gsMenu_TrovaSuccessivo
                                        TrovaSuccessivo(WebText, stringaRicerca)
                                        Return
                                    Case gsMenu_FrasePrec
                                        VaiAllaFrasePrecedente(WebText)
                                        Return
                                    Case gsMenu_FraseSucc
                                        VaiAllaFraseSuccessiva(WebText)
                                        Return
                                    Case gsMenu_ParagrafoPrec
                                        VaiAlParagrafoPrecedente()
                                        Return
                                    Case gsMenu_ParagrafoSucc
                                        VaiAlParagrafoSuccessivo()
                                        Return
                                    Case gsMenu_PaginaPrec
                                        VaiAllaPaginaPrecedente()
                                        Return
                                    Case gsMenu_PaginaSucc
                                        VaiAllaPaginaSuccessiva()
                                        Return
                                    Case gsMenu_Indietro
                                    Case Else
                                        Exit While
                                End Select
                            End If
                        Case gsMenu_Leggi
                            frmSelSt1.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each stringa As String In Elenco_Menu_Internet_IlGazzettino_Leggi
                                ReDim Preserve frmSelSt1.stringhe(i)
                                frmSelSt1.stringhe(i) = Elenco_Menu_Internet_IlGazzettino_Leggi(i)
                                i = i + 1
                            Next
                            frmSelSt1.ShowDialog()
                            If frmSelSt1.escape Then
                            Else
                                Select Case frmSelSt1.sResult
                                    Case gsMenu_LeggiTestoSel
                                        LeggiIlTestoSelezionato(WebText)
                                        Return
                                    Case gsMenu_LeggiDaInizioAlCursore
                                        StopAutoRead()
                                        Application.DoEvents()
                                        Application.DoEvents()
                                        ' Both reading commands follow the F5 pattern: stop, pump
                                        ' messages, then hand the auto-read fields to the reading
                                        ' routine.
                                        LeggiDallInizioAlCursore(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                        Application.DoEvents()
                                        Return
                                    Case gsMenu_LeggiDaCursoreAllaFine
                                        StopAutoRead()
                                        Application.DoEvents()
                                        Application.DoEvents()
                                        LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                        Application.DoEvents()
                                        Return
                                    Case gsMenu_LeggiFraseCorrente
                                        LeggiFraseCorrente(WebText)
                                        Return
                                    Case gsMenu_Indietro
                                    Case Else
                                        Exit While
                                End Select
                            End If
                        Case gsMenu_Esci
                            ' Closes the form; the remaining steps in the Shown handler still run
                            ' after GestisciLaStampa returns.
                            Me.Close()
                            Return
                        Case Else
                            Exit While
                    End Select
                End While
        End Select
    End Sub
    ''' <summary>
    ''' After every key, refreshes braille for the caret line. It then either announces a changed
    ''' selection, or, if the selection is unchanged, speaks feedback for the key. Branches that
    ''' speak something also set iCurrentVideoLineOld, so the line announcement at the end happens
    ''' only for keys not handled above (for example Up/Down). Shift combinations are silent here,
    ''' because the selection check covers them.
    ''' </summary>
    Private Sub WebText_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WebText.KeyUp
        Dim firstCharIndex As Integer = Me.WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = Me.WebText.GetLineFromCharIndex(firstCharIndex)
        Dim sRiga As String = ""
        Dim iPosizioneCursoreDestro As Integer = 0
        Dim iPrimaParolaInizio As Integer = -1
        Dim iPrimaParolaFine As Integer = -1
        getCurrentTesto1RowAtScreen(WebText, firstCharIndex, iCurrentVideoLine, sRiga, iPosizioneCursoreDestro, iPrimaParolaInizio, iPrimaParolaFine)

        BrailleOutString(sRiga, Len(sRiga), True, iPosizioneCursoreDestro, iPrimaParolaInizio - firstCharIndex, iPrimaParolaFine - firstCharIndex)

        sSelectedText = Me.WebText.SelectedText.ToString()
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
                Case Is = Keys.Right, Keys.Left
                    ' ModifierKeys reads the live modifier state at key-up, not the state stored
                    ' in e.
                    If (ModifierKeys And Keys.Control) Then
                        If (ModifierKeys And Keys.Shift) Then
                        Else
                            ' Ctrl+Left/Right speaks the word reached; an empty word is not spoken
                            ' and leaves the line tracking unchanged, so the new line is then read
                            ' out below.
                            Dim parola As String = GetParolaCorrente(WebText)
                            Select Case parola
                                Case Is = ""
                                Case Else
                                    SayString(parola, 1)
                                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                        iCurrentVideoLineOld = iCurrentVideoLine
                                    End If
                            End Select
                        End If
                    Else
                        If (ModifierKeys And Keys.Shift) Then
                            If (Me.WebText.SelectionStart >= Me.WebText.TextLength) Then
                            Else
                            End If
                        Else
                            ' Plain Left/Right speaks the character at the caret; at the end of
                            ' the text nothing is spoken. Example: Right moves onto a new line →
                            ' its first character is spoken, the line tracking is updated, and the
                            ' full line is not read.
                            If (Me.WebText.SelectionStart >= Me.WebText.TextLength) Then
                            Else
                                SayCar(Me.WebText.Text(Me.WebText.SelectionStart))
                                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                    iCurrentVideoLineOld = iCurrentVideoLine
                                End If
                            End If
                        End If
                    End If
                Case Is = Keys.Home
                    If (ModifierKeys And Keys.Control) Then
                        If (ModifierKeys And Keys.Shift) Then
                        Else
                            SayString(gsMsg_InizioDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        If (ModifierKeys And Keys.Shift) Then
                        Else
                            SayString(gsMsg_InizioRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If
                Case Is = Keys.End
                    If (ModifierKeys And Keys.Control) Then
                        If (ModifierKeys And Keys.Shift) Then
                        Else
                            SayString(gsMsg_FineDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        If (ModifierKeys And Keys.Shift) Then
                        Else
                            SayString(gsMsg_FineRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If
            End Select
            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
                ' Lines that are empty, a lone CR or LF, or only whitespace are announced with the
                ' empty-line message rather than read.
                If sRiga = "" Or sRiga = vbCr Or Trim(sRiga) = "" Or sRiga = vbLf Then
                    SayString(gsMsg_RigaVuota, 1)
                Else
                    SayString(sRiga, 1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any key combination containing Alt is reported as handled and never reaches the base
    ''' processing.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' Alt+Invio non traslitta altrimenti ritorno a capo displayer
        If ((keyData And Keys.Alt) <> 0) Then
            Return True
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    ''' <summary>
    ''' While the text box holds focus, it and this form are published in the shared Common fields;
    ''' Leave and LostFocus set both back to Nothing, so code reading them sees no read-only box
    ''' once focus moves away.
    ''' </summary>
    Private Sub WebText_Enter(sender As Object, e As EventArgs) Handles WebText.Enter
        Common.CurrentControlRTB_ReadOnly = Me.WebText
        Common.CurrentMe = Me
    End Sub

    Private Sub WebText_GotFocus(sender As Object, e As EventArgs) Handles WebText.GotFocus
        Common.CurrentControlRTB_ReadOnly = Me.WebText
        Common.CurrentMe = Me
    End Sub
    Private Sub WebText_LostFocus(sender As Object, e As EventArgs) Handles WebText.LostFocus
        Common.CurrentControlRTB_ReadOnly = Nothing
        Common.CurrentMe = Nothing
    End Sub

    Private Sub WebText_Leave(sender As Object, e As EventArgs) Handles WebText.Leave
        Common.CurrentControlRTB_ReadOnly = Nothing
        Common.CurrentMe = Nothing
    End Sub

    ''' <summary>
    ''' Called with the offset and length of the portion being spoken. Example:
    ''' autoReadStartPosition 200 and iPos 15 put the caret at 215. Updates are ignored once
    ''' autoReadMode is False.
    ''' </summary>
    Public Sub UpdatePositionDuringAutoRead(iPos As Long, iLenght As Long)

        If (autoReadMode) Then

            Dim iStartReadPosition As Integer = autoReadStartPosition + CType(iPos, Integer)

            If (iStartReadPosition < WebText.Text.Length) Then

                WebText.SelectionStart = iStartReadPosition

                ' In karaoke mode the word being spoken is highlighted: the scan runs from the
                ' next character up to the first whitespace or the end of the text. Example:
                ' "mondo " at 215 selects 5 characters. Exceptions from this highlighting are
                ' discarded.
                If Common.gbAutoReadModeKaraoke Then
                    Try
                        Dim i As Integer = iStartReadPosition + 1
                        While (i < WebText.Text.Length)
                            If Char.IsWhiteSpace(WebText.Text.Substring(i, 1)) Then
                                Exit While
                            End If
                            i = i + 1
                        End While
                        WebText.Select(iStartReadPosition, i - iStartReadPosition)
                    Catch ex As Exception
                    End Try
                End If

                iCurrentVideoLine = WebText.GetLineFromCharIndex(iStartReadPosition)

                ' Braille is refreshed only when speech crosses onto a different visual line, and
                ' only when braille output is enabled.
                If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                    iCurrentVideoLineOld = iCurrentVideoLine
                    If (useBraille = True) Then
                        Dim firstCharIndex As Integer = WebText.GetFirstCharIndexOfCurrentLine()
                        Dim sRiga As String = ""
                        Dim iPosizioneCursoreDestro As Integer = 0
                        Dim iPrimaParolaInizio As Integer = -1
                        Dim iPrimaParolaFine As Integer = -1
                        getCurrentTesto1RowAtScreen(WebText, firstCharIndex, iCurrentVideoLine, sRiga, iPosizioneCursoreDestro, iPrimaParolaInizio, iPrimaParolaFine)
                        Application.DoEvents()
                        BrailleOutString(sRiga, Len(sRiga), True, iPosizioneCursoreDestro, iPrimaParolaInizio - firstCharIndex, iPrimaParolaFine - firstCharIndex)
                    End If
                End If

            End If

            ' When the reported portion reaches autoReadEndPosition, messages are pumped until the
            ' synthesizer reports that it has finished, in 1 ms waits, and reading is then
            ' stopped.
            If (CInt(iPos) + CInt(iLenght) >= autoReadEndPosition) Then
                Do
                    Application.DoEvents()
                Loop While (Not sintesi.WaitUntilDone(1))
                StopAutoRead()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Clearing autoReadMode makes later UpdatePositionDuringAutoRead calls do nothing; speech is
    ''' stopped only when speech output is enabled.
    ''' </summary>
    Public Sub StopAutoRead()
        If (autoReadMode) Then
            autoReadMode = False
        End If
        If (useSpeech) Then
            StopSpeech()
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole session. It loads titles, lets the user pick one (or uses the only title
    ''' directly), loads its issues, and lets the user pick one. The issue is downloaded into a
    ''' freshly emptied folder, converted to plain text and shown modally in VisualizzaTesto, after
    ''' which the issue list is shown again. Escape in the issue list returns to the titles, or ends
    ''' the flow when there was just one title. Escape in the title list closes the form. Any
    ''' exception is reported in a message box and ends the flow.
    ''' </summary>
    Private Sub GestisciLaStampa()

        Dim msgBox As Messaggio = New Messaggio
        Dim siNoBox As SiNo = New SiNo()
        Dim msg As Messaggio = New Messaggio()

        Try

            WebText.Text = "Verifica titoli disponibili, prego attendere..."
            UpdateFirstRowOnBS()
            System.Windows.Forms.Application.DoEvents()

            Dim strFoundedPaper As String = ""

            Dim cli As TORVEVOPapersClient = New TORVEVOPapersClient(provider)

            Dim idArray As ArrayList = Nothing
            Dim textArray As ArrayList = Nothing
            Dim titles As Dictionary(Of String, String) = Nothing
            ' If this throws, the exception is passed on to the outer handler, which reports it
            ' before the flow ends.
            Try
                titles = cli.getAvailableTitles()
            Catch ex1 As Exception
                Throw
            End Try

            If (provider = TORVEVOPapersClient.PAPER_PROVIDERS.ISSUU) Then

                ' Books are appended to the titles. ToLookup groups duplicate keys, and First
                ' keeps the earlier entry, so a title wins over a book with the same ID instead of
                ' ToDictionary throwing.
                titles = titles.Concat(cli.getAvailableBooks()).ToLookup(
                    Function(x) x.Key, Function(x) x.Value). _
                        ToDictionary(Function(g) g.Key, Function(g) g.First)

            End If

            ' Keys and Values of the same dictionary enumerate in matching order, so index i of
            ' idArray is the ID for the label at index i of textArray and of the dialog list.
            idArray = New ArrayList(titles.Keys)
            textArray = New ArrayList(titles.Values)

            ' Recupero l'elenco dei titoli di pubblicazione
            Dim sTitolo As String = ""

            Dim frmSelSt As SelezionaStringaInLista = New SelezionaStringaInLista()
            frmSelSt.sLabel = "Seleziona il titolo:"
            Dim i As Integer = 0
            Dim stringa As String = ""
            For Each stringa In textArray
                ReDim Preserve frmSelSt.stringhe(i)
                frmSelSt.stringhe(i) = textArray(i)
                i = i + 1
            Next

            Dim iTitoloSelezionato As Integer = -1
            Dim mostraSempre As Boolean = False

            While (True)

                ' With exactly one title no dialog is shown, and mostraSempre makes escape or an
                ' empty issue list end the whole flow instead of returning to a title list that
                ' was never displayed.
                If (idArray.Count = 1) Then
                    strFoundedPaper = idArray(0)
                    sTitolo = textArray(0)
                    mostraSempre = True
                Else

                    If iTitoloSelezionato <> -1 Then frmSelSt.iElemToSelect = iTitoloSelezionato

                    System.Windows.Forms.Application.DoEvents()

                    frmSelSt.ShowDialog()
                    If frmSelSt.escape Then
                        ' hanno premuto escape quindi è l'uscita da parte dell'utente
                        Me.Close()
                        Return
                    End If

                    sTitolo = frmSelSt.sResult

                    iTitoloSelezionato = frmSelSt.iResult

                    ' The dialog's iResult indexes idArray in the same order the labels were
                    ' added.
                    strFoundedPaper = idArray(iTitoloSelezionato)

                End If

                ' Carico l'elenco delle edizioni a partire dal titolo
                Dim labelListaEdizioni As String = "Seleziona numero: "
                Dim lista As ArrayList = New ArrayList(cli.getAvailablePapers(strFoundedPaper))

                ' IDs beginning with "book" (any case) keep the order returned and use the title
                ' as the list label; all other issue lists are reversed before display.
                If (strFoundedPaper.ToLower().StartsWith("book")) Then
                    labelListaEdizioni = sTitolo + ": "
                Else
                    lista.Reverse()
                End If

                If (lista.Count = 0) Then
                    ' Non ho trovato giornali disponibili
                    msg.sLabel = gsNessunGiornaleDisponibile
                    msg.ShowDialog()
                    ' Without the early return, a single-title source with no issues would reload
                    ' the same empty list forever; with several titles the loop goes back to the
                    ' title list.
                    If mostraSempre Then Return
                Else
                    ' Compongo l'elenco delle edizioni disponibili
                    Dim fsEd As SelezionaStringaInLista = New SelezionaStringaInLista()
                    fsEd.sLabel = labelListaEdizioni
                    Dim iStr As Integer = 0
                    Dim s As String = ""

                    If (strFoundedPaper.ToLower().StartsWith("book")) Then

                        ' Each paper entry is read late-bound by key ("no", "year", "id"), so the
                        ' client must return items indexable by these names.
                        For Each paper As Object In lista
                            ReDim Preserve fsEd.stringhe(iStr)
                            fsEd.stringhe(iStr) =
                                "" &
                                paper("no") & "a parte"
                            iStr = iStr + 1
                        Next

                    Else
                        For Each paper As Object In lista
                            ReDim Preserve fsEd.stringhe(iStr)
                            fsEd.stringhe(iStr) =
                                sTitolo & " numero " &
                                paper("no") & " anno " &
                                paper("year")
                            iStr = iStr + 1
                        Next
                    End If

                    While (True)

                        If (selectedItem <> -1) Then fsEd.iElemToSelect = selectedItem

                        System.Windows.Forms.Application.DoEvents()


                        fsEd.ShowDialog()
                        If (fsEd.escape) Then
                            If mostraSempre Then
                                Return
                            Else
                                Exit While
                            End If
                        End If

                        selectedItem = fsEd.iResult
                        ' The issue ID is taken from the same index the user picked in the
                        ' displayed (possibly reversed) list.
                        Dim idPaper = lista(fsEd.iResult)("id")

                        WebText.Text = gsElaborazioneDati & gsMsg_VirgolaSpazioAttendere
                        UpdateFirstRowOnBS()
                        System.Windows.Forms.Application.DoEvents()


                        ' Path.Combine with a single argument returns it unchanged. The whole
                        ' folder is deleted recursively and recreated before every download, so
                        ' anything else stored in CARTELLA_RIVISTE_TORVEVO is lost and only the latest
                        ' issue's temporary file is left.
                        Dim paperfolder As String = Path.Combine(CARTELLA_RIVISTE_TORVEVO)

                        If (Directory.Exists(paperfolder)) Then Directory.Delete(paperfolder, True)
                        Directory.CreateDirectory(paperfolder)

                        Dim strText As String = ""

                        ' ISSUU issues arrive as RTF and are turned into plain text by loading
                        ' them into a throwaway RichTextBox and reading its Text.
                        If (provider = TORVEVOPapersClient.PAPER_PROVIDERS.ISSUU) Then
                            Dim rtfFile As String = Path.Combine(paperfolder, "temp.rtf")

                            cli.downloadPaper(idPaper, rtfFile)

                            Dim rtbHelper As System.Windows.Forms.RichTextBox = New RichTextBox()
                            s = File.ReadAllText(rtfFile)
                            rtbHelper.Rtf = s
                            strText = rtbHelper.Text
                            rtbHelper.Dispose()

                        ElseIf (provider = TORVEVOPapersClient.PAPER_PROVIDERS.WEBSITE) Then

                            ' WEBSITE issues arrive as a Word file. Each DocX paragraph is
                            ' prefixed with two line breaks and the pieces are joined into one
                            ' string. Any other provider leaves strText empty.
                            Dim pdfFile As String = Path.Combine(paperfolder, "temp.docx")

                            cli.downloadPaper(idPaper, pdfFile)

                            Dim docx As Xceed.Words.NET.DocX = Xceed.Words.NET.DocX.Load(pdfFile)
                            strText = String.Concat(docx.Paragraphs.Select(Function(sectionArticle) vbNewLine + vbNewLine + sectionArticle.Text).ToArray())
                            docx.Dispose()


                        End If

                        ' The viewer gets the plain text and the global auto-read setting;
                        ' ShowDialog blocks until it closes, and the issue list is then shown
                        ' again.
                        Dim visualizza As VisualizzaTesto = New VisualizzaTesto()
                        visualizza.sTestoDaVisualizzare = strText
                        visualizza.bLetturaAutomatica = gbAutoReadMode
                        System.Windows.Forms.Application.DoEvents()
                        ' Carico il testo nel form di visualizzazione
                        visualizza.ShowDialog()

                    End While

                End If
            End While

        Catch e As Exception
            ' Every failure in the flow, including one rethrown from getAvailableTitles, ends here
            ' with the exception message shown to the user.
            msg.sLabel = gsMsg_ErroreSpazio + e.Message
            msg.ShowDialog()
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' The form exists only to host the flow: it maximizes if full-screen is configured, runs
    ''' GestisciLaStampa to completion, then closes itself.
    ''' </summary>
    Private Sub WebPeriodiciTORVEVO_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        If (bFullScreen) Then
            statoForm.Maximize(Me)
        End If

        GestisciLaStampa()

        Me.Close()

    End Sub
End Class
