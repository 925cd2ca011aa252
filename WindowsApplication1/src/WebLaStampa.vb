''' <summary>
''' Shows a newspaper edition, fetched through the GEDiClient library, in a read-only rich text box
''' (WebText) and makes it usable through speech and a braille display. When the form is shown it
''' runs GestisciLaStampa, a chain of modal lists (date, edition, section, article) that downloads
''' and unpacks the chosen edition and opens each article in a VisualizzaTesto dialog; the form
''' closes when that chain returns. Keyboard events on WebText drive the output: KeyUp speaks
''' characters, words, selections or whole rows, PreviewKeyDown maps function keys and the Menu key
''' to search, reading and saving commands, and the OnCR methods act on a cell position numCR of the
''' braille row. Automatic reading is shared state: the Common reading routines receive the autoRead
''' fields, UpdatePositionDuringAutoRead moves the caret as progress is reported, and StopAutoRead
''' ends it before other navigation. While WebText has focus the form publishes itself and the box
''' in shared globals.
''' </summary>
Public Class WebLaStampa
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm


    ''' <summary>
    ''' Used only by the Shown handler, to maximize the form when Common.bFullScreen is set.
    ''' </summary>
    Private statoForm As New FormState()
    ''' <summary>
    ''' Auto-read flag handed to the Common reading routines together with the two positions below;
    ''' UpdatePositionDuringAutoRead does nothing while it is False, and StopAutoRead clears it.
    ''' </summary>
    Private autoReadMode As Boolean = False
    ''' <summary>
    ''' Character index in WebText where the current automatic read begins; progress offsets given
    ''' to UpdatePositionDuringAutoRead are added to it, so offset 15 from start 200 puts the caret
    ''' at 215.
    ''' </summary>
    Private autoReadStartPosition As Integer = 0
    ''' <summary>
    ''' Compared with the reported offset plus length to detect the end of an automatic read; unlike
    ''' the start position, nothing is added to it first.
    ''' </summary>
    Private autoReadEndPosition As Integer = 0
    ''' <summary>
    ''' Zero-based WebText line holding the caret, recomputed by the key, cell-position and
    ''' auto-read handlers.
    ''' </summary>
    Private iCurrentVideoLine As Integer = 0
    ''' <summary>
    ''' Line last acknowledged to the user; a row is read aloud or re-sent to braille only when
    ''' iCurrentVideoLine differs from it, and each announcement copies the new line into it.
    ''' </summary>
    Private iCurrentVideoLineOld As Integer = 0
    ''' <summary>
    ''' Selected text seen by the latest handler, and the last one spoken; speech about a selection
    ''' happens only when the two differ, so repeated key releases over the same selection stay
    ''' silent.
    ''' </summary>
    Private sSelectedText As String = ""
    Private sSelectedTextOld As String = ""
    ''' <summary>
    ''' File name and modified flag passed to Common.SalvaDoc and Common.SalvaDocConNome; after a
    ''' successful save the name is shown in the title bar.
    ''' </summary>
    Private sNomeFileCorrente As String = ""
    Private bFileModificato As Boolean = False
    ''' <summary>
    ''' Selection marks set from the Modifica menu: the start mark stores the caret, and the end
    ''' mark stores the caret again and selects the text between the two.
    ''' </summary>
    Private inizioSelezione, fineSelezione As Integer
    ''' <summary>
    ''' Search text given to both Common.Trova and Common.TrovaSuccessivo, from the function keys
    ''' and from the Vai menu alike, so both paths share one search.
    ''' </summary>
    Private stringaRicerca As String = ""
    Private caricamentoCompletato As Boolean = False

    ''' <summary>
    ''' Applies the user's colours and the Lucida Console font at Common.giCharSize to the form and
    ''' to WebText; the save commands reapply these same values after temporarily changing them.
    ''' </summary>
    Private Sub WebLaStampa_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo

        WebText.ForeColor = giColoreTesto
        WebText.BackColor = giColoreSfondo
        WebText.Font = New Font("Lucida console", Common.giCharSize, FontStyle.Regular)
        WebText.RightMargin = giAvailableWndWidth

    End Sub

    ''' <summary>
    ''' Moves the caret to the numCR-th character (1-based) of the caret's row, then refreshes
    ''' braille and speech. The row text comes from Common.getCurrentTesto1RowAtScreen, and a
    ''' position outside it is ignored. Example: a row starting at index 120 with 40 characters
    ''' spans 120 to 159, so numCR 5 gives index 124 and braille cursor offset 4, while numCR 41
    ''' does nothing.
    ''' </summary>
    Public Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)

        Dim startCurrentRow As Integer = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(startCurrentRow)

        Dim positionCR = startCurrentRow + numCR - 1
        Dim CurrentRow As String = ""
        Dim StartBrailleRow As Integer = 0
        Dim positionStartRowOfBrailleCursor As Integer = -1
        Dim positionEndRowOfBrailleCursor As Integer = -1
        Common.getCurrentTesto1RowAtScreen(WebText, startCurrentRow, iCurrentVideoLine, CurrentRow, StartBrailleRow, positionStartRowOfBrailleCursor, positionEndRowOfBrailleCursor)
        Dim endRow As Integer = startCurrentRow + CurrentRow.Length - 1
        If positionCR >= startCurrentRow And positionCR <= endRow Then
            WebText.SelectionStart = startCurrentRow + numCR - 1
            WebText.DeselectAll()
            ' Cursor offset numCR - 1 is relative to the row start; both selection offsets are
            ' passed as -1, while the other callers pass row-relative positions there.
            Braille.BrailleOutString(CurrentRow, Len(CurrentRow), True, numCR - 1, -1, -1)
            ' Speech is handed the text from the new caret to the end of the document, not a
            ' single character.
            Speech.SayCar(WebText.Text.Substring(WebText.SelectionStart))
        End If

    End Sub
    ''' <summary>
    ''' Places the caret at cell numCR of the current row exactly as OnCRMoveCursorRtbReadOnly does,
    ''' then selects the word Common.GetParolaAlCursoreFromRTB finds there, shows it highlighted in
    ''' braille and speaks it.
    ''' </summary>
    Public Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)

        Dim startCurrentRow As Integer = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(startCurrentRow)

        Dim positionCR = startCurrentRow + numCR - 1
        'leggo la riga e seleziono la parola alla posizione x del notebook
        Dim CurrentRow As String = ""
        Dim StartBrailleRow As Integer = 0
        Dim positionStartRowOfBrailleCursor As Integer = -1
        Dim positionEndRowOfBrailleCursor As Integer = -1
        Common.getCurrentTesto1RowAtScreen(WebText, startCurrentRow, iCurrentVideoLine, CurrentRow, StartBrailleRow, positionStartRowOfBrailleCursor, positionEndRowOfBrailleCursor)
        Dim endRow As Integer = startCurrentRow + CurrentRow.Length - 1
        If positionCR >= startCurrentRow And positionCR <= endRow Then
            WebText.SelectionStart = startCurrentRow + numCR - 1
            Dim sParolaSelezionata As String = ""
            Dim positionStartWord As Integer
            Dim positionEndWord As Integer
            Common.GetParolaAlCursoreFromRTB(WebText, sParolaSelezionata, positionStartWord, positionEndWord)

            ' The word end is inclusive, so a word spanning 124 to 128 is selected with
            ' Select(124, 5); an end before the start means no word was found and nothing changes.
            If (positionEndWord >= positionStartWord) Then
                WebText.DeselectAll()
                WebText.Select(positionStartWord, positionEndWord - positionStartWord + 1)
                ' Braille offsets are relative to the row start: with the row at 120, the word
                ' above gives cursor and highlight end 8 and highlight start 4.
                Braille.BrailleOutString(CurrentRow, Len(CurrentRow), True, positionEndWord - startCurrentRow, positionStartWord - startCurrentRow, positionEndWord - startCurrentRow)
                sSelectedText = WebText.SelectedText.ToString()
                ' Speech happens only when the selection differs from the last one spoken, so
                ' picking the same word a second time is silent.
                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText
                    If sSelectedText <> "" Then

                        Speech.SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
                    Else
                        Speech.SayString(gsMsg_NienteSelezionato, 1)
                    End If

                    ' Recording the line as acknowledged keeps the next KeyUp from reading this
                    ' row aloud again.
                    If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Lets other code read or overwrite the tracked caret line; the next key, cell-position or
    ''' auto-read handler recomputes it from the caret anyway.
    ''' </summary>
    Public Sub SetCurrentVideoLine(l As Integer)

        iCurrentVideoLine = l

    End Sub
    Public Function GetCurrentVideoLine() As Integer

        Return iCurrentVideoLine

    End Function

    ''' <summary>
    ''' Sends the caret's row to braille and speaks it in full; GestisciLaStampa calls it right
    ''' after writing a status message into WebText, so the message is both shown in braille and
    ''' voiced.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()
        Dim startCurrentRow As Integer = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(startCurrentRow)
        Dim CurrentRow As String = ""
        Dim StartBrailleRow As Integer = 0
        Dim positionStartRowOfBrailleCursor As Integer = -1
        Dim positionEndRowOfBrailleCursor As Integer = -1
        Common.getCurrentTesto1RowAtScreen(WebText, startCurrentRow, iCurrentVideoLine, CurrentRow, StartBrailleRow, positionStartRowOfBrailleCursor, positionEndRowOfBrailleCursor)
        ' The highlight positions from the row lookup have the row start subtracted, making them
        ' row-relative as BrailleOutString receives them in the other handlers.
        Braille.BrailleOutString(CurrentRow, Len(CurrentRow), True, StartBrailleRow, positionStartRowOfBrailleCursor - startCurrentRow, positionEndRowOfBrailleCursor - startCurrentRow)
        Speech.SayString(CurrentRow, 1)
    End Sub
    ''' <summary>
    ''' Handles command keys before the text box processes them. Each search, reading and navigation
    ''' command first calls StopAutoRead, so an automatic read in progress no longer moves the caret
    ''' or talks over the result; the volume and speed keys leave a read running.
    ''' </summary>
    Private Sub WebText_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles WebText.PreviewKeyDown

        ' Index used to fill list dialogs; each menu build resets it to 0 before copying items.
        Dim i As Integer = 0
        Select Case e.KeyCode
            Case Keys.F2
                StopAutoRead()
                Common.Trova(WebText, stringaRicerca)

            Case Keys.F3
                StopAutoRead()
                Common.TrovaSuccessivo(WebText, stringaRicerca)

            Case Keys.F5
                StopAutoRead()
                ' The message pump runs twice after stopping speech before the new read from the
                ' caret begins, and once more after that call returns.
                Application.DoEvents()
                Application.DoEvents()
                Common.LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                Application.DoEvents()

            Case Keys.F6
                StopAutoRead()
                Common.VaiAllaFrasePrecedente(WebText)

            Case Keys.F7
                StopAutoRead()
                Common.VaiAllaFraseSuccessiva(WebText)

            ' F9 and F10 lower and raise the synthesis volume, F11 and F12 the speed; the new
            ' value from Common.volumeSintesi or Common.velocitaSintesi is spoken right after the
            ' change.
            Case Keys.F9
                Speech.AbbassaVolumeSintesi()
                Speech.SayString(Common.gsMsg_Volume & " " & Common.volumeSintesi, 0)

            Case Keys.F10
                Speech.AlzaVolumeSintesi()
                Speech.SayString(Common.gsMsg_Volume & " " & Common.volumeSintesi, 0)

            Case Keys.F11
                Speech.AbbassaVelocitaSintesi()
                Speech.SayString(Common.gsMsg_Velocita & " " & Common.velocitaSintesi, 0)

            Case Keys.F12
                Speech.AlzaVelocitaSintesi()
                Speech.SayString(Common.gsMsg_Velocita & " " & Common.velocitaSintesi, 0)

            ' Pressing Ctrl by itself only stops an automatic read.
            Case Keys.ControlKey
                StopAutoRead()

            ' The Menu key opens a modal main menu and then a submenu. Escaping a submenu or
            ' choosing Indietro in it shows the main menu again; an action, escape at the main
            ' menu, or Indietro there ends the loop; TornaAllaPagina refocuses the text box and
            ' Esci closes the form.
            Case Keys.Menu
                StopAutoRead()
                Do
                    Dim menuPrincipale As New SelezionaStringaInLista()
                    menuPrincipale.sLabel = Common.gsMsg_SelezionaSpazio
                    i = 0
                    ' The For Each only counts entries: items are copied by index, growing the
                    ' array one slot per item with ReDim Preserve, so the dialog shows them in
                    ' list order.
                    For Each _str As String In Common.Elenco_Menu_Internet_IlGazzettino
                        ReDim Preserve menuPrincipale.stringhe(i)
                        menuPrincipale.stringhe(i) = Common.Elenco_Menu_Internet_IlGazzettino(i)
                        i = i + 1
                    Next
                    menuPrincipale.ShowDialog()
                    If (menuPrincipale.escape) Then
                        Exit Do
                    Else
                        Dim selezioneTesto As String = menuPrincipale.sResult
                        Dim sottomenu As New SelezionaStringaInLista()
                        Select Case selezioneTesto
                            Case Common.gsMenu_TornaAllaPagina
                                WebText.Focus()
                                Exit Sub
                            Case Common.gsMenu_Indietro
                                Exit Do
                            Case Common.gsMenu_Documento
                                sottomenu.sLabel = Common.gsMsg_SelezionaSpazio
                                i = 0
                                For Each _str As String In Common.Elenco_Menu_Internet_IlGazzettino_Documento
                                    ReDim Preserve sottomenu.stringhe(i)
                                    sottomenu.stringhe(i) = Common.Elenco_Menu_Internet_IlGazzettino_Documento(i)
                                    i = i + 1
                                Next
                                sottomenu.ShowDialog()
                                If sottomenu.escape = False Then
                                    Dim selezione1Testo As String = sottomenu.sResult
                                    Select Case selezione1Testo
                                        Case Common.gsMenu_SalvaDocumento
                                            ' The whole text is switched to black on white at size
                                            ' 12 before the RichTextBox goes to Common.SalvaDoc;
                                            ' afterwards the screen colours, font size and right
                                            ' margin are restored whether or not the save
                                            ' succeeded.
                                            WebText.SelectAll()
                                            WebText.ForeColor = Color.Black
                                            WebText.BackColor = Color.White
                                            WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                            WebText.DeselectAll()
                                            WebText.SelectionStart = 0
                                            ' On success the title shows the masthead constant
                                            ' plus the saved file name; on failure only the
                                            ' masthead.
                                            If (Common.SalvaDoc(WebText, sNomeFileCorrente, bFileModificato, Nothing)) Then
                                                Me.Text = CStr(NOME_TESTATA_LA_STAMPA) & " - " & sNomeFileCorrente.ToString()
                                            Else
                                                Me.Text = CStr(NOME_TESTATA_LA_STAMPA)
                                            End If
                                            WebText.SelectAll()
                                            WebText.ForeColor = giColoreTesto
                                            WebText.BackColor = giColoreSfondo
                                            WebText.Font = New Font("Lucida console", Common.giCharSize, FontStyle.Regular)
                                            WebText.RightMargin = giAvailableWndWidth
                                            WebText.DeselectAll()
                                            WebText.SelectionStart = 0
                                            Exit Do
                                        ' Same reformat, save and restore sequence as the plain
                                        ' save, but through Common.SalvaDocConNome, which also
                                        ' receives the current name and modified flag.
                                        Case Common.gsMenu_SalvaDocumentoConNome
                                            WebText.SelectAll()
                                            WebText.ForeColor = Color.Black
                                            WebText.BackColor = Color.White
                                            WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                            WebText.DeselectAll()
                                            WebText.SelectionStart = 0
                                            If (Common.SalvaDocConNome(WebText, sNomeFileCorrente, bFileModificato, Nothing)) Then
                                                Me.Text = CStr(NOME_TESTATA_LA_STAMPA) & " - " & sNomeFileCorrente.ToString()
                                            Else
                                                Me.Text = CStr(NOME_TESTATA_LA_STAMPA)
                                            End If
                                            WebText.SelectAll()
                                            WebText.ForeColor = giColoreTesto
                                            WebText.BackColor = giColoreSfondo
                                            WebText.Font = New Font("Lucida console", Common.giCharSize, FontStyle.Regular)
                                            WebText.RightMargin = giAvailableWndWidth
                                            WebText.DeselectAll()
                                            WebText.SelectionStart = 0
                                            Exit Do
                                        ' The empty Indietro case leaves the Select without Exit
                                        ' Do, so the main menu appears again; any other choice not
                                        ' listed ends the menu.
                                        Case Common.gsMenu_Indietro
                                        Case Else
                                            Exit Do
                                    End Select
                                End If
                            Case Common.gsMenu_Modifica
                                sottomenu.sLabel = Common.gsMsg_SelezionaSpazio
                                i = 0
                                For Each _str As String In Common.Elenco_Menu_Internet_IlGazzettino_Modifica
                                    ReDim Preserve sottomenu.stringhe(i)
                                    sottomenu.stringhe(i) = Common.Elenco_Menu_Internet_IlGazzettino_Modifica(i)
                                    i = i + 1
                                Next
                                sottomenu.ShowDialog()
                                If sottomenu.escape = False Then
                                    Dim selezione2Testo As String = sottomenu.sResult
                                    Select Case selezione2Testo
                                        ' Only stores the caret as the selection start; nothing is
                                        ' selected until the end mark is set.
                                        Case Common.gsMenu_InizioSelezione
                                            inizioSelezione = WebText.SelectionStart
                                            Exit Do
                                        Case Common.gsMenu_FineSelezione
                                            ' Selects from the stored start to the current caret;
                                            ' if no start was marked in this form, inizioSelezione
                                            ' is still 0 and the selection begins at the top of
                                            ' the text.
                                            fineSelezione = WebText.SelectionStart
                                            WebText.Select(inizioSelezione, fineSelezione - inizioSelezione)
                                            Exit Do
                                        Case Common.gsMenu_SelezionaTutto
                                            WebText.SelectAll()
                                            Exit Do
                                        Case Common.gsMenu_Copia
                                            ' Copy acts on whatever is selected at that moment, so
                                            ' a selection from the marks or Seleziona tutto has to
                                            ' come first.
                                            WebText.Copy()
                                            Exit Do
                                        Case Common.gsMenu_Indietro
                                        Case Else
                                            Exit Do
                                    End Select
                                End If
                            Case Common.gsMenu_Vai
                                sottomenu.sLabel = Common.gsMsg_SelezionaSpazio
                                i = 0
                                For Each _str As String In Common.Elenco_Menu_Internet_IlGazzettino_Vai
                                    ReDim Preserve sottomenu.stringhe(i)
                                    sottomenu.stringhe(i) = Common.Elenco_Menu_Internet_IlGazzettino_Vai(i)
                                    i = i + 1
                                Next
                                sottomenu.ShowDialog()
                                If sottomenu.escape = False Then
                                    Dim selezione3Testo As String = sottomenu.sResult
                                    Select Case selezione3Testo
                                        ' Search and sentence moves receive the text box; the
                                        ' paragraph and page moves are called with no arguments.
                                        Case Common.gsMenu_Trova
                                            Common.Trova(WebText, stringaRicerca)
                                            Exit Do
                                        Case Common.gsMenu_TrovaSuccessivo
                                            Common.TrovaSuccessivo(WebText, stringaRicerca)
                                            Exit Do

                                        Case Common.gsMenu_FrasePrec
                                            Common.VaiAllaFrasePrecedente(WebText)
                                            Exit Do
                                        Case Common.gsMenu_FraseSucc
                                            Common.VaiAllaFraseSuccessiva(WebText)
                                            Exit Do
                                        Case Common.gsMenu_ParagrafoPrec
                                            Common.VaiAlParagrafoPrecedente()
                                            Exit Do
                                        Case Common.gsMenu_ParagrafoSucc
                                            Common.VaiAlParagrafoSuccessivo()
                                            Exit Do
                                        Case Common.gsMenu_PaginaPrec
                                            Common.VaiAllaPaginaPrecedente()
                                            Exit Do
                                        Case Common.gsMenu_PaginaSucc
                                            Common.VaiAllaPaginaSuccessiva()
                                            Exit Do
                                        Case Common.gsMenu_Indietro
                                        Case Else
                                            Exit Do
                                    End Select
                                End If
                            ' Reading the selection or the current sentence leaves an automatic
                            ' read running, while the two range reads stop it first and pump
                            ' messages exactly as F5 does.
                            Case Common.gsMenu_Leggi
                                sottomenu.sLabel = Common.gsMsg_SelezionaSpazio
                                i = 0
                                For Each _str As String In Common.Elenco_Menu_Internet_IlGazzettino_Leggi
                                    ReDim Preserve sottomenu.stringhe(i)
                                    sottomenu.stringhe(i) = Common.Elenco_Menu_Internet_IlGazzettino_Leggi(i)
                                    i = i + 1
                                Next
                                sottomenu.ShowDialog()
                                If sottomenu.escape = False Then
                                    Dim selezione2Testo As String = sottomenu.sResult
                                    Select Case selezione2Testo
                                        Case Common.gsMenu_LeggiTestoSel
                                            Common.LeggiIlTestoSelezionato(WebText)
                                            Exit Do
                                        Case Common.gsMenu_LeggiDaInizioAlCursore
                                            StopAutoRead()
                                            Application.DoEvents()
                                            Application.DoEvents()
                                            ' Reads from the document start to the caret, handing
                                            ' over the same auto-read fields that
                                            ' UpdatePositionDuringAutoRead later reads.
                                            Common.LeggiDallInizioAlCursore(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                            Application.DoEvents()
                                            Exit Do
                                        Case Common.gsMenu_LeggiDaCursoreAllaFine
                                            StopAutoRead()
                                            Application.DoEvents()
                                            Application.DoEvents()
                                            Common.LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                            Application.DoEvents()
                                            Exit Do
                                        Case Common.gsMenu_LeggiFraseCorrente
                                            Common.LeggiFraseCorrente(WebText)
                                            Exit Do
                                        Case Common.gsMenu_Indietro
                                        Case Else
                                            Exit Do
                                    End Select
                                End If
                            Case Common.gsMenu_Esci
                                ' After closing the form the handler leaves at once with Exit Sub
                                ' instead of returning to the menu loop.
                                Me.Close()
                                Exit Sub
                            Case Else
                                Exit Do
                        End Select
                    End If
                Loop
            ' A bare Alt and all other keys get no command here.
            Case Keys.Alt
            Case Else
        End Select

    End Sub
    ''' <summary>
    ''' Runs after every key release: refreshes the braille row, then picks one spoken message. A
    ''' changed selection is spoken with the selection message; otherwise Home, End, Left and Right
    ''' speak a position message, a word or a character, and a key that moved the caret to a new
    ''' line reads that whole line.
    ''' </summary>
    Private Sub WebText_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles WebText.KeyUp

        Dim startCurrentRow As Integer = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(startCurrentRow)
        Dim CurrentRow As String = ""
        Dim StartBrailleRow As Integer = 0
        Dim positionStartRowOfBrailleCursor As Integer = -1
        Dim positionEndRowOfBrailleCursor As Integer = -1
        Common.getCurrentTesto1RowAtScreen(WebText, startCurrentRow, iCurrentVideoLine, CurrentRow, StartBrailleRow, positionStartRowOfBrailleCursor, positionEndRowOfBrailleCursor)
        Braille.BrailleOutString(CurrentRow, Len(CurrentRow), True, StartBrailleRow, positionStartRowOfBrailleCursor - startCurrentRow, positionEndRowOfBrailleCursor - startCurrentRow)
        sSelectedText = WebText.SelectedText.ToString()
        ' Line tracking is updated inside the selection branch, so a selection that also changes
        ' line does not have its row read as well.
        If sSelectedText <> sSelectedTextOld Then
            sSelectedTextOld = sSelectedText
            If sSelectedText <> "" Then
                Speech.SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
            End If
            If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                iCurrentVideoLineOld = iCurrentVideoLine
            End If
        Else
            ' Each case below that speaks also copies the new line into iCurrentVideoLineOld,
            ' which makes the row check at the end of this branch skip reading the line; the Shift
            ' combinations speak nothing and leave that check to run.
            Select Case e.KeyCode
                Case Keys.Home
                    ' Control.ModifierKeys gives the live modifier state at release time,
                    ' independent of the modifiers stored in e.
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            'ctrl SHIFT+TASTO HOME
                        Else
                            Speech.SayString(Common.gsMsg_InizioDocumento, 1)
                            If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            'SHIFT+TASTO HOME
                        Else
                            Speech.SayString(Common.gsMsg_InizioRiga, 1)
                            If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If
                Case Keys.End
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            'SHIFT+CNTL+TASTO END
                        Else
                            Speech.SayString(Common.gsMsg_FineDocumento, 1)
                            If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            'SHIFT+TASTO END
                        Else
                            Speech.SayString(Common.gsMsg_FineRiga, 1)
                            If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If
                Case Keys.Left, Keys.Right
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            'SHIFT+Frecciadx oppure sinistra
                        Else
                            ' Ctrl+Left or Ctrl+Right speaks the word Common.GetParolaCorrente
                            ' returns; an empty result speaks nothing and leaves the line
                            ' unacknowledged, so a line change is then read in full below.
                            Dim parola As String = Common.GetParolaCorrente(WebText)
                            Select Case parola
                                Case ""
                                Case Else
                                    Speech.SayString(parola, 1)
                                    If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                                        iCurrentVideoLineOld = iCurrentVideoLine
                                    End If
                            End Select
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            'SHIFT+Frecciadx oppure sinistra
                        Else
                            ' The caret can sit after the last character, where there is nothing
                            ' to speak and indexing Text would throw.
                            If WebText.SelectionStart < WebText.TextLength Then
                                Speech.SayCar(WebText.Text(WebText.SelectionStart))
                                If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                                    iCurrentVideoLineOld = iCurrentVideoLine
                                End If
                            End If
                        End If
                    End If
            End Select
            If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                iCurrentVideoLineOld = iCurrentVideoLine

                ' Rows that are empty, a lone CR or LF, or only spaces are announced with
                ' gsMsg_RigaVuota instead of silence.
                If CurrentRow = "" Or CurrentRow = vbCr Or Trim(CurrentRow) = "" Or CurrentRow = vbLf Then
                    Speech.SayString(Common.gsMsg_RigaVuota, 1)
                Else
                    Speech.SayString(CurrentRow, 1)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Any key combination that includes Alt is reported as handled and never reaches the base
    ''' form's processing; all other keys go through MyBase.ProcessCmdKey unchanged.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        If (keyData And Keys.Alt) <> 0 Then
            'rimangono i normali comportamenti del menù
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function
    ''' <summary>
    ''' While WebText holds focus, the form and the box are published in CurrentMe and
    ''' CurrentControlRTB_ReadOnly; Enter and GotFocus both set them, so either event is enough.
    ''' </summary>
    Private Sub WebText_Enter(sender As Object, e As EventArgs) Handles WebText.Enter
        CurrentControlRTB_ReadOnly = WebText
        CurrentMe = Me
    End Sub
    Private Sub WebText_GotFocus(sender As Object, e As EventArgs) Handles WebText.GotFocus
        CurrentControlRTB_ReadOnly = WebText
        CurrentMe = Me
    End Sub
    ''' <summary>
    ''' LostFocus and Leave both reset the two globals to Nothing when the text box loses focus.
    ''' </summary>
    Private Sub WebText_LostFocus(sender As Object, e As EventArgs) Handles WebText.LostFocus
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub
    Private Sub WebText_Leave(sender As Object, e As EventArgs) Handles WebText.Leave
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub
    ''' <summary>
    ''' Takes progress offsets during an automatic read: iPos is relative to autoReadStartPosition
    ''' and iLenght is the length of the piece just reached. It moves the caret to follow the read,
    ''' highlights the current word in karaoke mode, sends the row to braille when the line changes,
    ''' and ends the read once the end position is reached.
    ''' </summary>
    Public Sub UpdatePositionDuringAutoRead(iPos As Long, iLenght As Long)

        If autoReadMode = True Then
            Dim pos As Integer = autoReadStartPosition + CInt(iPos)
            ' Positions at or past the end of the text leave the caret untouched, but the
            ' end-of-read check below still runs.
            If pos >= WebText.Text.Length Then
            Else
                WebText.SelectionStart = pos
                If Common.gbAutoReadModeKaraoke Then
                    Try
                        'seleziona la prossima parola (per dare il movimento al testo illuminato)
                        Dim nextChar As Integer = pos + 1
                        ' Scans from the character after pos to the next whitespace or the end of
                        ' the text; with "news item" starting at 215, the space at 219 gives
                        ' Select(215, 4). Any exception here only skips the highlight.
                        While nextChar < WebText.Text.Length
                            If Char.IsWhiteSpace(WebText.Text.Substring(nextChar, 1)) Then
                                Exit While
                            End If
                            nextChar = nextChar + 1
                        End While
                        WebText.Select(pos, nextChar - pos)
                    Catch ex As Exception

                    End Try
                End If
                ' The line is taken from pos, while the row lookup below starts from
                ' GetFirstCharIndexOfCurrentLine, which follows the caret just set.
                iCurrentVideoLine = WebText.GetLineFromCharIndex(pos)
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine
                    ' Braille is refreshed only on a line change and only when useBraille is set;
                    ' speech is not touched here.
                    If useBraille Then
                        Dim startCurrentRow As Integer = WebText.GetFirstCharIndexOfCurrentLine
                        Dim CurrentRow As String = ""
                        Dim StartBrailleRow As Integer = 0
                        Dim positionStartRowOfBrailleCursor As Integer = -1
                        Dim positionEndRowOfBrailleCursor As Integer = -1
                        Common.getCurrentTesto1RowAtScreen(WebText, startCurrentRow, iCurrentVideoLine, CurrentRow, StartBrailleRow, positionStartRowOfBrailleCursor, positionEndRowOfBrailleCursor)
                        Application.DoEvents()
                        Braille.BrailleOutString(CurrentRow, Len(CurrentRow), True, StartBrailleRow, positionStartRowOfBrailleCursor - startCurrentRow, positionEndRowOfBrailleCursor - startCurrentRow)
                    End If
                End If
            End If
            ' The end test adds no start offset: iPos plus iLenght is compared directly with
            ' autoReadEndPosition. When reached, the message pump keeps running until
            ' sintesi.WaitUntilDone(1) returns True, and only then is the read stopped.
            If CInt(iPos) + CInt(iLenght) >= autoReadEndPosition Then
                Do
                    Application.DoEvents()
                Loop Until sintesi.WaitUntilDone(1) = True
                StopAutoRead()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Clears the auto-read flag, so UpdatePositionDuringAutoRead ignores further progress, and
    ''' stops speech when useSpeech is set; with no read running it still stops any speech.
    ''' </summary>
    Public Sub StopAutoRead()
        If (autoReadMode) Then
            autoReadMode = False
        End If
        If useSpeech Then
            Speech.StopSpeech()
        End If
    End Sub

    ''' <summary>
    ''' Reads two length-prefixed strings, e-mail first and password second, each passed through
    ''' DecryptString, so the order must match SaveAccountSettingsGAZZETTINO. Returns False for a
    ''' missing file or any exception; if the second read fails, sEmail may already hold the first
    ''' value.
    ''' </summary>
    Private Function LoadAccountSettingsGAZZETTINO(ByRef sEmail As String, ByRef sPassword As String, nomefile As String) As Boolean

        Dim binReader As System.IO.BinaryReader = Nothing
        Try
            If System.IO.File.Exists(nomefile) = False Then
                Return False
            End If
            Dim fs As New System.IO.FileStream(nomefile, System.IO.FileMode.Open, IO.FileAccess.Read)
            binReader = New System.IO.BinaryReader(fs)
            sEmail = DecryptString(binReader.ReadString())
            sPassword = DecryptString(binReader.ReadString())

            ' Closing the BinaryReader also closes the FileStream it wraps.
            binReader.Close()
            Return True
        Catch ex As Exception
            ' binReader is still Nothing when the failure came before the reader was created, so
            ' there is nothing to close.
            If binReader IsNot Nothing Then
                binReader.Close()
            End If
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Replaces the file by deleting any existing copy and creating it with CreateNew, then writes
    ''' the encrypted e-mail and password as length-prefixed strings in the order
    ''' LoadAccountSettingsGAZZETTINO reads them. Any exception returns False.
    ''' </summary>
    Private Function SaveAccountSettingsGAZZETTINO(ByVal sEmail As String, ByVal sPassword As String, nomefile As String) As Boolean

        Dim binWriter As System.IO.BinaryWriter = Nothing
        Try
            If System.IO.File.Exists(nomefile) Then
                System.IO.File.Delete(nomefile)
            End If
            Dim fs As New System.IO.FileStream(nomefile, IO.FileMode.CreateNew, IO.FileAccess.ReadWrite)

            binWriter = New System.IO.BinaryWriter(fs)

            binWriter.Write(EncryptString(sEmail))
            binWriter.Write(EncryptString(sPassword))

            binWriter.Close()
            Return True
        Catch ex As Exception
            If binWriter IsNot Nothing Then
                binWriter.Close()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Looks a user up in two parallel arrays, comparing e-mail and password without regard to
    ''' case. The first e-mail match decides: its index when the password matches too, -2 when it
    ''' does not, even if a later entry has the same e-mail; -1 means no e-mail matched. Example:
    ''' e-mails {a, B}, sEmail "b" with the right password gives 1.
    ''' </summary>
    Private Function GetUserIndex(ByVal sEmail As String, ByVal sPasswrod As String, ByVal usersEmails As String(), ByVal usersPasswords As String()) As Integer

        For i As Integer = 0 To usersEmails.Count - 1
            If usersEmails(i).ToLower() = sEmail.ToLower() Then
                If usersPasswords(i).ToLower = sPasswrod.ToLower Then
                    Return i
                Else
                    Return -2
                End If
            End If
        Next

        Return -1

    End Function

    ''' <summary>
    ''' Paper identifier passed to every GEDiClient call, and the masthead shown in the window
    ''' title; both are typed Object, and the masthead is converted with CStr where text is needed.
    ''' </summary>
    Private GEDI_EPAPER_NAME As Object = "lastampa"
    Private NOME_TESTATA_LA_STAMPA As Object = "La Stampa"
    Private SNOME_FILE_TIMONE As String = "LAS-timone.xml"
    Private SITO_FTP_LA_STAMPA As String = "ftp://ftp.lastampa.it/nitf/"
    Private SITO_FTP_LA_STAMPA_USR_ID As String = "<FTP_USER_ID>"
    Private SITO_FTP_LA_STAMPA_PWD As String = "<FTP_PASSWORD>"
    ''' <summary>
    ''' Filled by GestisciLaStampa: edizioni for the chosen date, sezioni from the unpacked paper's
    ''' section keys, and articoli from the chosen section.
    ''' </summary>
    Dim edizioni As ArrayList
    Dim nomiFileEdizioni As ArrayList
    Dim sezioni As ArrayList
    Dim articoli As ArrayList

    ''' <summary>
    ''' Runs the whole browsing session as nested modal lists: date, edition, section, article.
    ''' Labels with GoTo give each list a back step: escaping a list returns to the previous one
    ''' with the earlier choice preselected through iElemToSelect, and escaping the date list closes
    ''' the form. Any exception ends the session with an error message showing ex.Message.
    ''' </summary>
    Private Sub GestisciLaStampa()

        Dim avviso As New Messaggio()
        Dim sn As New SiNo()
        Dim Messaggio As New Messaggio()

        Try
            ' Status messages are written into WebText and voiced by UpdateFirstRowOnBS before
            ' each slow network step.
            WebText.Text = Common.gsVerificaGiornaliDisponibiliAttendere
            UpdateFirstRowOnBS()

            Application.DoEvents()

            Dim dateList As ArrayList = Nothing
            Dim availableDates As ArrayList = Nothing

            Dim nowDate = DateTime.Now

            ' Dates are reversed from the order getAvailableDates returns; availableDates is built
            ' from the reversed list in the same order, so the index chosen in the list also
            ' indexes dateList.
            dateList = New ArrayList(TalteVan.Newspapers.GEDIClient.GEDiClient.getAvailableDates(GEDI_EPAPER_NAME))
            dateList.Reverse()
            availableDates = New ArrayList(dateList.ToArray().Select(Function(x)
                                                                         Dim dataGiornale As DateTime = Convert.ToDateTime(x)
                                                                         ' Format "D" is the long date pattern of the current
                                                                         ' culture; the entry for today's date gets "Oggi "
                                                                         ' in front of it.
                                                                         Dim testoData As String = dataGiornale.ToString("D")
                                                                         If dataGiornale.Date.Equals(nowDate.Date) Then
                                                                             testoData = "Oggi " & testoData
                                                                         End If
                                                                         Return testoData
                                                                     End Function).ToList())

            Dim selGiornale As New SelezionaStringaInLista()
            selGiornale.sLabel = Common.gsSelezionaGiornale
            Dim i As Integer = 0
            Dim _str As String = ""
            For Each _str In availableDates
                ReDim Preserve selGiornale.stringhe(i)
                selGiornale.stringhe(i) = availableDates(i)
                i = i + 1
            Next
            ' Position in the date list, restored as the preselection when the user comes back
            ' from the edition list.
            Dim iFirstSelection As Integer = -1
gestioneTestata:
            If (iFirstSelection <> -1) Then
                selGiornale.iElemToSelect = iFirstSelection
            End If
            Application.DoEvents()
            selGiornale.ShowDialog()
            If (selGiornale.escape = True) Then
                Me.Close()
            Else
                Dim testataTesto As String = selGiornale.sResult
                iFirstSelection = selGiornale.iResult

                ' The raw date value is taken by index from dateList, not from the displayed text.
                Dim testataDate As Object = dateList(iFirstSelection)


                'Recuperati tutti gli edizioni disponibili per quella data
                edizioni = New ArrayList(TalteVan.Newspapers.GEDIClient.GEDiClient.getAvailableEditions(testataDate, GEDI_EPAPER_NAME))

                Dim selectedEd As String = ""
                Dim selArea As New SelezionaStringaInLista()
                selArea.sLabel = Common.gsSelezionaArea
                i = 0
                _str = ""
                For Each _str In edizioni
                    ReDim Preserve selArea.stringhe(i)
                    selArea.stringhe(i) = _str
                    i = i + 1
                Next
                Dim iSecondSelection As Integer = -1
gestioneEdizione:
                If (iSecondSelection <> -1) Then
                    selArea.iElemToSelect = iSecondSelection
                End If
                Application.DoEvents()
                selArea.ShowDialog()
                If (selArea.escape = True) Then
                    ' Escape here returns to the date list, and the editions are fetched again for
                    ' whatever date is then chosen.
                    GoTo gestioneTestata
                End If

                selectedEd = selArea.sResult
                iSecondSelection = selArea.iResult


                WebText.Text = gsElaborazioneDati & Common.gsMsg_VirgolaSpazioAttendere
                UpdateFirstRowOnBS()
                Application.DoEvents()

                'carica il giornale nella cartella 
                Dim _gcartella As String = System.IO.Path.Combine(Common.CARTELLA_LASTAMPA, "latest")
                ' The latest folder is deleted and recreated before each download so
                ' ExtractToDirectory, which fails on files that already exist, starts from an
                ' empty folder.
                If (System.IO.Directory.Exists(_gcartella)) Then
                    System.IO.Directory.Delete(_gcartella, True)
                End If
                System.IO.Directory.CreateDirectory(_gcartella)

                Dim _gzipfile As String = System.IO.Path.Combine(_gcartella, "temp.zip")

                ' The zip is saved inside the same folder it is extracted into; loadNewsPaper then
                ' reads the unpacked folder with the fixed argument EP_1.
                TalteVan.Newspapers.GEDIClient.GEDiClient.downloadPaper(testataDate, GEDI_EPAPER_NAME, selectedEd, _gzipfile)
                System.IO.Compression.ZipFile.ExtractToDirectory(_gzipfile, _gcartella)

                Dim paper = TalteVan.Newspapers.GEDIClient.GEDIProcessor.loadNewsPaper(_gcartella, "EP_1")
                sezioni = New ArrayList(paper.Sections.Keys)

                ' The folder is removed as soon as the paper is loaded, so everything used
                ' afterwards comes from the returned paper object; coming back from the section
                ' list downloads the edition again.
                IO.Directory.Delete(_gcartella, True)

                Dim selectedSec As String = ""
                Dim selSezione As New SelezionaStringaInLista()
                selSezione.sLabel = Common.gsSelezionaSezione
                i = 0
                _str = ""
                For Each _str In sezioni
                    ReDim Preserve selSezione.stringhe(i)
                    selSezione.stringhe(i) = _str
                    i = i + 1
                Next
                Dim iThirdSelection As Integer = -1
gestioneArticolo:

                If (iThirdSelection <> -1) Then
                    selSezione.iElemToSelect = iThirdSelection
                End If
                Application.DoEvents()
                selSezione.ShowDialog()
                If (selSezione.escape = True) Then
                    GoTo gestioneEdizione
                End If

                selectedSec = selSezione.sResult
                iThirdSelection = selSezione.iResult

                ' Sections are looked up by name, so sResult must be exactly one of the keys
                ' listed in selSezione.
                articoli = New ArrayList(paper.Sections(selectedSec).Articles)

                Dim selArticolo As New SelezionaStringaInLista()
                selArticolo.sLabel = Common.gsSelezionaArticolo
                i = 0
                ' selArticolo.stringhe is filled in articoli order, which lets iResult index articoli
                ' further down.
                For Each a As TalteVan.Newspapers.Model.Article In articoli
                    ReDim Preserve selArticolo.stringhe(i)
                    ' Untitled articles are listed by the first 30 characters of their content, or
                    ' all of it when shorter; a 120-character body shows characters 0 to 29.
                    If (a.Title <> "") Then
                        selArticolo.stringhe(i) = a.Title
                    Else
                        If a.Content.Length > 30 Then
                            selArticolo.stringhe(i) = a.Content.Substring(0, 30)
                        Else
                            selArticolo.stringhe(i) = a.Content
                        End If
                    End If
                    i = i + 1
                Next
                Dim iFourthSelection As Integer = -1

                ' The article loop only ends through escape, which jumps back to the section list;
                ' closing an article's viewer shows the list again with that article preselected.
                Do
                    If (iFourthSelection <> -1) Then
                        selArticolo.iElemToSelect = iFourthSelection
                    End If
                    Application.DoEvents()
                    selArticolo.ShowDialog()
                    If (selArticolo.escape = True) Then
                        GoTo gestioneArticolo
                    End If

                    iFourthSelection = selArticolo.iResult

                    ' iResult indexes articoli directly because the list was filled in that same
                    ' order.
                    Dim article As TalteVan.Newspapers.Model.Article = CType(articoli(iFourthSelection), TalteVan.Newspapers.Model.Article)
                    Dim textToViz As String = ""
                    textToViz = article.Content
                    'carico il document
                    Dim lettoreBlog As New VisualizzaTesto()
                    lettoreBlog.sTestoDaVisualizzare = textToViz
                    ' The viewer receives Common.gbAutoReadMode as its bLetturaAutomatica setting
                    ' along with the article content.
                    lettoreBlog.bLetturaAutomatica = Common.gbAutoReadMode
                    Application.DoEvents()

                    lettoreBlog.ShowDialog()
                Loop

            End If
        Catch ex As Exception
            ' Errors from any step, including download and unzip failures, end the session here;
            ' the Shown handler then closes the form.
            Messaggio.sLabel = gsMsg_ErroreSpazio & ex.Message
            Messaggio.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes locally stored daily archives under Common.CARTELLA_GAZZETTINO for 365 consecutive
    ''' days, starting iNGiorniFa days before today and moving one day further back on each pass.
    ''' For each day it removes the folder and the .zip named after that date as year, month and day
    ''' digits. Errors for a day are ignored so one locked item does not stop the sweep.
    ''' </summary>
    Private Sub EliminaGiornaliGazzettinoInLocaleDiAlmeno(ByVal iNGiorniFa As Integer)

        Dim gestisci As Boolean = True
        Dim sLaData As DateTime = DateTime.Now
        sLaData = sLaData.AddDays(0 - iNGiorniFa)
        Dim nomeDir As String = ""
        Dim nomeFile As String = ""
        Dim nomeArchivio As String = ""
        Dim num As Integer = 0
        Do

            ' Day and month are zero-padded by hand: day 5 of month 3 becomes the year followed by
            ' 0305.
            Dim g As String = sLaData.Day
            If (g.Length = 1) Then
                g = "0" & g
            End If
            Dim m As String = sLaData.Month
            If (m.Length = 1) Then
                m = "0" & m
            End If
            nomeDir = CStr(sLaData.Year) & m & g
            nomeFile = Common.CARTELLA_GAZZETTINO & "\" & nomeDir & ".zip"
            nomeArchivio = Common.CARTELLA_GAZZETTINO & "\" & nomeDir


            Try
                If (System.IO.Directory.Exists(nomeArchivio)) Then
                    My.Computer.FileSystem.DeleteDirectory(nomeArchivio, FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If
                If (System.IO.File.Exists(nomeFile)) Then
                    My.Computer.FileSystem.DeleteFile(nomeFile)
                End If
            Catch ex As Exception
            End Try
            sLaData = sLaData.AddDays(-1)
            num = num + 1
            ' After 365 passes the covered range runs from iNGiorniFa to iNGiorniFa + 364 days
            ' ago.
            If num = 365 Then
                gestisci = False
            End If

        Loop While gestisci

    End Sub
    ''' <summary>
    ''' Maximizes when Common.bFullScreen is set, then runs the browsing session synchronously
    ''' inside the Shown event; the form closes as soon as GestisciLaStampa returns, whether through
    ''' escape or an error.
    ''' </summary>
    Private Sub WebLaStampa_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        If Common.bFullScreen Then
            statoForm.Maximize(Me)
        End If
        GestisciLaStampa()
        Me.Close()
    End Sub

End Class
