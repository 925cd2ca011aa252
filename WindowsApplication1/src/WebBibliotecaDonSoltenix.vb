' Runs a library form: the user picks a book from a saved reading history or searches the online
' catalogue through BibliotecaTORVEVOClient, the book is downloaded, and its text opens in a modal
' VisualizzaTesto viewer. The usual path is Shown → selezionaLibro → (mkRicerca → ricercaLibro) →
' apriLibro → viewer → Close → FormClosing. The shared fields openedBook, books and
' iPosizioneLetta carry the chosen book, the history and the viewer's final caret between these
' steps. FormClosing then writes the history file back, capped at 20 entries. While the form is
' open, its own read-only box Testo gets the accessibility handling: braille output of the current
' line, speech of characters, words and lines, function-key commands, an Alt menu, and position
' callbacks during automatic reading.
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Speech
Imports WindowsApplication1.Braille
Imports WindowsApplication1.Speech
Imports System.Web.Script.Serialization
Imports TalteVan

Public Class WebBibliotecaDonSoltenix
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm
    ''' <summary>
    ''' Used only to maximize the form when bFullScreen is set at Shown.
    ''' </summary>
    Dim statoForm As New FormState
    ''' <summary>
    ''' Set when Ctrl goes down in Testo; Testo_KeyUp checks it when Ctrl is released and then
    ''' clears the clipboard.
    ''' </summary>
    Dim isCtrllDown = False
    Public bLetturaAutomatica As Boolean = False
    ''' <summary>
    ''' History read from NOMEFILE_BIBLIOTECA and reversed, so index 0 is the entry most recently
    ''' appended by FormClosing; stays Nothing when no history file exists.
    ''' </summary>
    Dim books As List(Of Book)
    ''' <summary>
    ''' Passed with the two positions below to Common's reading routines;
    ''' UpdatePositionDuringAutoRead does nothing while this is False.
    ''' </summary>
    Dim autoReadMode As Boolean = False
    ''' <summary>
    ''' Base offset added to each position reported during automatic reading, because reading may
    ''' start mid-text rather than at offset 0.
    ''' </summary>
    Dim autoReadStartPosition As Integer = 0
    Dim autoReadEndPosition As Integer = 0
    Public sNomeFileDaVisualizzare As String = ""
    Public sRisorsaDaVisualizzare As String = ""
    Public sTestoDaVisualizzare As String = "Questo è un testo di prova"
    ''' <summary>
    ''' Line index of the caret in Testo, recomputed by nearly every handler before braille output.
    ''' </summary>
    Dim iCurrentVideoLine As Integer = 0
    ''' <summary>
    ''' Last line that was announced or shown; a line is spoken in full only when iCurrentVideoLine
    ''' differs from this value.
    ''' </summary>
    Dim iCurrentVideoLineOld As Integer = 0
    ''' <summary>
    ''' The previous selection, so a selection is spoken only when it changes and not on every key
    ''' release.
    ''' </summary>
    Dim sSelectedText As String = ""
    Dim sSelectedTextOld As String = ""
    ''' <summary>
    ''' Written only through SetStartSel/SetEndSel; OnCRDoubleClickRtbReadOnly declares locals with
    ''' the same names, which hide these fields there.
    ''' </summary>
    Dim inizioSelezione As Integer = 0
    Dim fineSelezione As Integer = 0
    ''' <summary>
    ''' The book being read; FormClosing saves history only when this is set.
    ''' </summary>
    Dim openedBook As TalteVan.Book
    ' The viewer's caret when it closed, where reading of openedBook stopped; -1 until the book is shown.
    Dim iPosizioneLetta As Integer = -1
    ''' <summary>
    ''' Search string handed to Common.Trova and Common.TrovaSuccessivo, kept here so F3 repeats the
    ''' last F2 search.
    ''' </summary>
    Dim stringaRicerca As String = ""
    ''' <summary>
    ''' Set only when Esc is typed in Testo, just before the form closes.
    ''' </summary>
    Public escape As Boolean = False

    ''' <summary>
    ''' Applies the global text and background colours and empties the box; the book text is set
    ''' later, in Shown.
    ''' </summary>
    Private Sub WebBibliotecaDonSoltenix_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.ForeColor = Common.giColoreTesto
        Me.BackColor = Common.giColoreSfondo
        Testo.Clear()
    End Sub

    ''' <summary>
    ''' Moves the caret to cell numCR (1-based) of the current line, then refreshes braille with the
    ''' cursor on that cell and speaks from the caret.
    ''' </summary>
    Public Sub OnCRMoveCursorRtbReadOnly(numCR As Integer)

        'posiziono il cursore all'inizio della riga calcolata
        Dim firstLineOffset As Integer = Testo.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = Testo.GetLineFromCharIndex(firstLineOffset)
        ' Example: the line starts at offset 40 and numCR is 3, so the target is 42; it is
        ' accepted only if it falls on the text of that same line.
        Dim charIndexFinale As Integer = firstLineOffset + numCR - 1
        Dim sTestoVideoRiga1 As String = ""
        Dim iOffsetDeltaVideo As Integer = 0
        Dim iPosPrimaParolaSelezionata As Integer = -1
        Dim iPosUltimaParolaSelezionata As Integer = -1
        Common.getCurrentTesto1RowAtScreen(Testo, firstLineOffset, iCurrentVideoLine, sTestoVideoRiga1, iOffsetDeltaVideo, iPosPrimaParolaSelezionata, iPosUltimaParolaSelezionata)
        Dim lastLineOffset As Integer = firstLineOffset + sTestoVideoRiga1.Length - 1
        ' A cell past the end of the line's text is ignored, so the caret never jumps onto another
        ' line.
        If charIndexFinale >= firstLineOffset And charIndexFinale <= lastLineOffset Then
            Testo.SelectionStart = firstLineOffset + numCR - 1
            Testo.DeselectAll()
            ' The braille cursor is line-relative (numCR - 1), while SelectionStart is an absolute
            ' offset.
            Braille.BrailleOutString(sTestoVideoRiga1, Len(sTestoVideoRiga1), True, numCR - 1, -1, -1)
            Speech.SayCar(Testo.Text.Substring(Testo.SelectionStart))
        End If
    End Sub

    ''' <summary>
    ''' Same cell-to-offset mapping as OnCRMoveCursorRtbReadOnly, but it selects the whole word
    ''' under that cell, shows the selection on braille and speaks it.
    ''' </summary>
    Public Sub OnCRDoubleClickRtbReadOnly(numCR As Integer)

        'posiziono il cursore all'inizio della riga calcolata
        Dim firstLineOffset As Integer = Testo.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = Testo.GetLineFromCharIndex(firstLineOffset)

        'controllo che il cursore si trovi nelle posizioni della riga corrente
        Dim charIndexFinale As Integer = firstLineOffset + numCR - 1
        Dim sTestoVideoRiga1 As String = ""
        Dim iOffsetDeltaVideo As Integer = 0
        Dim iPosPrimaParolaSelezionata As Integer = -1
        Dim iPosUltimaParolaSelezionata As Integer = -1
        Common.getCurrentTesto1RowAtScreen(Testo, firstLineOffset, iCurrentVideoLine, sTestoVideoRiga1, iOffsetDeltaVideo, iPosPrimaParolaSelezionata, iPosUltimaParolaSelezionata)
        Dim lastLineOffset As Integer = firstLineOffset + sTestoVideoRiga1.Length - 1
        ' These locals hide the class fields of the same name, so the values passed to
        ' SetStartSel/SetEndSel play no part here.
        Dim inizioSelezione As Integer
        Dim fineSelezione As Integer
        If charIndexFinale >= firstLineOffset And charIndexFinale <= lastLineOffset Then
            Testo.SelectionStart = firstLineOffset + numCR - 1
            Dim sStringaSintetizzata As String = ""
            Common.GetParolaAlCursoreFromRTB(Testo, sStringaSintetizzata, inizioSelezione, fineSelezione)
            ' The word bounds come back inclusive; fineSelezione below inizioSelezione means no
            ' word, and then nothing is selected.
            If fineSelezione >= inizioSelezione Then
                Testo.DeselectAll()
                Testo.Select(inizioSelezione, fineSelezione - inizioSelezione + 1)
                ' Example: the line starts at 40 and the word spans 45..48, so Select(45, 4) is
                ' called and braille gets cursor 8 with a selection from 5 to 8.
                Braille.BrailleOutString(sTestoVideoRiga1, Len(sTestoVideoRiga1), True, fineSelezione - firstLineOffset, inizioSelezione - firstLineOffset, fineSelezione - firstLineOffset)
                sSelectedText = Testo.SelectedText.ToString()
                ' Speaks only when the selected text differs from the last one spoken, so
                ' repeating the action on the same word stays silent.
                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText
                    If sSelectedText <> "" Then
                        Speech.SayString(sSelectedText & Common.gsMsg_SpazioSelezionato, 1)
                    Else
                        Speech.SayString(Common.gsMsg_NienteSelezionato, 1)
                    End If
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Lets outside code set the line index that the next refresh compares with
    ''' iCurrentVideoLineOld.
    ''' </summary>
    Public Sub SetCurrentVideoLine(l As Integer)
        iCurrentVideoLine = l
    End Sub

    Public Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function

    ''' <summary>
    ''' Store selection bounds in the fields; no shown method reads them back.
    ''' </summary>
    Public Sub SetStartSel(n As Integer)
        inizioSelezione = n
    End Sub

    Public Sub SetEndSel(n As Integer)
        fineSelezione = n
    End Sub

    ''' <summary>
    ''' Any key combination that includes Alt is reported as handled, so the base form never
    ''' processes it.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        If (keyData And Keys.Alt) <> 0 Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Function keys give search, reading, sentence navigation and voice settings; Alt (Keys.Menu)
    ''' opens the text menu. Every command that moves or reads first stops any reading in progress.
    ''' </summary>
    Private Sub Testo_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Testo.PreviewKeyDown
        Dim iCounter As Integer = 0


        Select Case e.KeyCode
            Case Keys.F2 'Ricerca 
                StopAutoRead()
                Common.Trova(Testo, stringaRicerca)
            Case Keys.F3 'Ripeti riscerca
                StopAutoRead()
                Common.TrovaSuccessivo(Testo, stringaRicerca)
            ' Enter acts exactly like F5 and reads from the caret to the end.
            Case Keys.Return
                StopAutoRead()
                ' The DoEvents calls let pending messages run after the stop and before a new
                ' reading starts.
                Application.DoEvents()
                Application.DoEvents()
                Common.LeggiDalCursoreAllaFine(Me, Testo, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                Application.DoEvents()
            Case Keys.F5 'Lettura dal cursore alla fine
                StopAutoRead()
                Application.DoEvents()
                Application.DoEvents()
                Common.LeggiDalCursoreAllaFine(Me, Testo, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                Application.DoEvents()
            Case Keys.F6 'Frase precedente
                StopAutoRead()
                Common.VaiAllaFrasePrecedente(Testo)
            Case Keys.F7 'Frase successiva
                StopAutoRead()
                Common.VaiAllaFraseSuccessiva(Testo)
            ' F9–F12 change synthesis volume or speed and speak the new value; they do not stop
            ' automatic reading.
            Case Keys.F9 'Volume meno
                AbbassaVolumeSintesi()
                SayString(Common.gsMsg_Volume & " " & volumeSintesi, False)
            Case Keys.F10 'Volume più
                AlzaVolumeSintesi()
                SayString(Common.gsMsg_Volume & " " & volumeSintesi, False)
            Case Keys.F11 'Velocità meno
                AbbassaVelocitaSintesi()
                SayString(Common.gsMsg_Velocita & " " & velocitaSintesi, False)
            Case Keys.F12 'Velocità più
                AlzaVelocitaSintesi()
                SayString(Common.gsMsg_Velocita & " " & velocitaSintesi, False)
            ' Pressing Ctrl alone only silences speech.
            Case Keys.ControlKey
                StopAutoRead()
                Exit Sub
            ' The menu loops: Esc on the main list or "back" or Esc in a submenu shows the main
            ' list again, while a chosen command runs and leaves the sub.
            Case Keys.Menu
                'Menu principale del programma
                StopAutoRead()
                While True
                    Dim sh As New SelezionaStringaInLista()
                    sh.sLabel = Common.gsMsg_SelezionaSpazio
                    iCounter = 0
                    For Each Str As String In Common.Elenco_Menu_VisualizzaTesto
                        ' The print entry is left out of the list. iCounter still advances for it,
                        ' so later strings keep their indexes in Elenco_Menu_VisualizzaTesto.
                        If Str <> Common.gsMenu_StampaInNero Then
                            ReDim Preserve sh.stringhe(iCounter)
                            sh.stringhe(iCounter) = Common.Elenco_Menu_VisualizzaTesto(iCounter)
                        End If
                        iCounter = iCounter + 1
                    Next
                    sh.ShowDialog()
                    ' Esc on the main list ends the loop with no action.
                    If sh.escape Then
                        Exit While
                    End If
                    Dim shVisualizzaTesto As New SelezionaStringaInLista()
                    Select Case sh.sResult
                        Case Common.gsMenu_Visualizza_TornaAlTesto
                            Testo.Focus()
                            Exit Sub
                        Case Common.gsMenu_Vai
                            shVisualizzaTesto.sLabel = Common.gsMsg_SelezionaSpazio
                            iCounter = 0
                            For Each Str As String In Common.Elenco_Menu_VisualizzaTesto_Vai
                                ReDim Preserve shVisualizzaTesto.stringhe(iCounter)
                                shVisualizzaTesto.stringhe(iCounter) = Common.Elenco_Menu_VisualizzaTesto_Vai(iCounter)
                                iCounter = iCounter + 1
                            Next
                            shVisualizzaTesto.ShowDialog()
                            If shVisualizzaTesto.escape = False Then
                                Select Case shVisualizzaTesto.sResult
                                    Case Common.gsMenu_Trova
                                        Common.Trova(Testo, stringaRicerca)
                                        Exit Sub
                                    Case Common.gsMenu_TrovaSuccessivo
                                        Common.TrovaSuccessivo(Testo, stringaRicerca)
                                        Exit Sub
                                    Case Common.gsMenu_FrasePrec
                                        Common.VaiAllaFrasePrecedente(Testo)
                                        Exit Sub
                                    Case Common.gsMenu_FraseSucc
                                        Common.VaiAllaFraseSuccessiva(Testo)
                                        Exit Sub
                                    Case Common.gsMenu_ParagrafoPrec
                                        Common.VaiAlParagrafoPrecedente()
                                        Exit Sub
                                    Case Common.gsMenu_ParagrafoSucc
                                        Common.VaiAlParagrafoSuccessivo()
                                        Exit Sub
                                    Case Common.gsMenu_PaginaPrec
                                        Common.VaiAllaPaginaPrecedente()
                                        Exit Sub
                                    Case Common.gsMenu_PaginaSucc
                                        Common.VaiAllaPaginaSuccessiva()
                                        Exit Sub
                                    ' An empty case: "back" falls out of the inner Select and the
                                    ' While loop shows the main menu again.
                                    Case Common.gsMenu_Indietro

                                    Case Else
                                        Exit Sub
                                End Select
                            End If
                        Case Common.gsMenu_Leggi
                            shVisualizzaTesto.sLabel = Common.gsMsg_SelezionaSpazio
                            iCounter = 0
                            For Each Str As String In Common.Elenco_Menu_VisualizzaTesto_Leggi
                                ReDim Preserve shVisualizzaTesto.stringhe(iCounter)
                                shVisualizzaTesto.stringhe(iCounter) = Common.Elenco_Menu_VisualizzaTesto_Leggi(iCounter)
                                iCounter = iCounter + 1
                            Next
                            shVisualizzaTesto.ShowDialog()
                            ' Comparing the Boolean with 0 is the same test as = False.
                            If shVisualizzaTesto.escape = 0 Then
                                Select Case shVisualizzaTesto.sResult
                                    Case Common.gsMenu_LeggiTestoSel
                                        Common.LeggiIlTestoSelezionato(Testo)
                                        Exit Sub
                                    Case Common.gsMenu_LeggiDaInizioAlCursore
                                        StopAutoRead()
                                        Application.DoEvents()
                                        Application.DoEvents()
                                        Common.LeggiDallInizioAlCursore(Me, Testo, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                        Application.DoEvents()
                                        Exit Sub
                                    Case Common.gsMenu_LeggiDaCursoreAllaFine
                                        StopAutoRead()
                                        Application.DoEvents()
                                        Application.DoEvents()
                                        Common.LeggiDalCursoreAllaFine(Me, Testo, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                        Application.DoEvents()
                                        Exit Sub
                                    Case Common.gsMenu_LeggiFraseCorrente
                                        Common.LeggiFraseCorrente(Testo)
                                        Exit Sub
                                    Case Common.gsMenu_Indietro

                                    Case Else
                                        Exit Sub
                                End Select
                            End If
                        ' Closes the form, so FormClosing saves the history if a book was shown.
                        Case Common.gsMenu_Esci
                            Me.Close()
                            Exit While
                        Case Else
                            Exit While
                    End Select
                End While
        End Select

    End Sub

    ''' <summary>
    ''' Only records Ctrl; all other feedback happens on key release.
    ''' </summary>
    Private Sub Testo_KeyDown(sender As Object, e As KeyEventArgs) Handles Testo.KeyDown
        If e.KeyCode = Keys.ControlKey Then
            isCtrllDown = True
        End If
    End Sub

    ''' <summary>
    ''' After any key release, refreshes braille for the caret line. It then speaks a changed
    ''' selection or, when the selection is unchanged, announces the effect of the key.
    ''' </summary>
    Private Sub Testo_KeyUp(sender As Object, e As KeyEventArgs) Handles Testo.KeyUp
        ' Releasing Ctrl after it was seen going down empties the clipboard.
        If e.KeyCode = Keys.ControlKey And isCtrllDown Then
            Clipboard.Clear()
        End If
        Dim firstLineOffset As Integer = Testo.GetFirstCharIndexOfCurrentLine()
        Dim sTestoVideoRiga1 As String = ""
        Dim iOffsetDeltaVideo As Integer = 0
        Dim iPosPrimaParolaSelezionata As Integer = -1
        Dim iPosUltimaParolaSelezionata As Integer = -1

        iCurrentVideoLine = Testo.GetLineFromCharIndex(firstLineOffset)

        Common.getCurrentTesto1RowAtScreen(Testo, firstLineOffset, iCurrentVideoLine, sTestoVideoRiga1, iOffsetDeltaVideo, iPosPrimaParolaSelezionata, iPosUltimaParolaSelezionata)
        ' The first and last selected positions come back absolute; subtracting the line start
        ' makes them line-relative for the display.
        Braille.BrailleOutString(sTestoVideoRiga1, Len(sTestoVideoRiga1), True, iOffsetDeltaVideo, iPosPrimaParolaSelezionata - firstLineOffset, iPosUltimaParolaSelezionata - firstLineOffset)

        sSelectedText = Testo.SelectedText.ToString()
        ' When the selection has changed, only the selection is spoken; the key-specific messages
        ' below are skipped.
        If sSelectedText <> sSelectedTextOld Then
            sSelectedTextOld = sSelectedText
            If sSelectedText <> "" Then
                Speech.SayString(sSelectedText & Common.gsMsg_SpazioSelezionato, 1)
            End If

            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
            End If
        Else
            Select Case e.KeyCode
                Case Keys.Home 'Home = Prima riga
                    ' ModifierKeys And Keys.Control is nonzero when Ctrl is held, and VB turns
                    ' nonzero into True.
                    If Control.ModifierKeys And Keys.Control Then
                        If Control.ModifierKeys And Keys.Shift Then
                            'Selezione del porzione di testo che inizia dal cursore e termina all'inizio del documento
                        Else
                            Speech.SayString(Common.gsMsg_InizioDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        If Control.ModifierKeys And Keys.Shift Then
                            'Selezione del porzione di testo che inizia dal cursore e termina all'inizio della riga
                        Else
                            Speech.SayString(Common.gsMsg_InizioRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If

                Case Keys.End
                    If Control.ModifierKeys And Keys.Control Then
                        If Control.ModifierKeys And Keys.Shift Then
                            'Selezione del porzione di testo che inizia dal cursore e termina alla fine del documento
                        Else
                            Speech.SayString(Common.gsMsg_FineDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        If Control.ModifierKeys And Keys.Shift Then
                            'Selezione del porzione di testo che inizia dal cursore e termina alla fine della riga
                        Else
                            Speech.SayString(Common.gsMsg_FineRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If

                Case Keys.Left, Keys.Right
                    If Control.ModifierKeys And Keys.Control Then
                        If Control.ModifierKeys And Keys.Shift Then
                            'Selezione del porzione di testo che inizia dal cursore e termina nella parola iniziale successiva
                        Else
                            ' Ctrl+Left/Right speaks the word now at the caret; an empty word is
                            ' not spoken.
                            Dim sParola As String = Common.GetParolaCorrente(Testo)
                            If Not sParola = "" Then
                                Speech.SayString(sParola, 1)
                                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                    iCurrentVideoLineOld = iCurrentVideoLine
                                End If
                            End If

                        End If
                    Else
                        If Control.ModifierKeys And Keys.Shift Then
                            'Selezione del porzione di testo che inizia dal cursore
                        Else
                            ' The guard keeps Text(SelectionStart) in range when the caret sits
                            ' after the last character.
                            If Not Testo.SelectionStart >= Testo.TextLength Then
                                Speech.SayCar(Testo.Text(Testo.SelectionStart))
                                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                    iCurrentVideoLineOld = iCurrentVideoLine
                                End If
                            End If
                        End If
                    End If
            End Select

            ' The Home/End/Left/Right branches already copy the line into iCurrentVideoLineOld
            ' after speaking. This block therefore mostly fires for other keys, such as Up/Down or
            ' the Shift variants, and reads the new line in full.
            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
                ' A line that is empty, only a line break or only whitespace is announced with the
                ' empty-line message instead of being spoken.
                If sTestoVideoRiga1 = "" Or sTestoVideoRiga1 = vbCr Or Trim(sTestoVideoRiga1) = "" Or sTestoVideoRiga1 = vbLf Then
                    Speech.SayString(Common.gsMsg_RigaVuota, 1)
                Else
                    Speech.SayString(sTestoVideoRiga1, 1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends the caret line to braille and speaks it; used to announce the loading message and the
    ''' initial line at Shown.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()
        Dim firstLineOffset As Integer = Testo.GetFirstCharIndexOfCurrentLine()
        Dim sTestoVideoRiga1 As String = ""
        Dim iOffsetDeltaVideo As Integer = 0
        Dim iPosPrimaParolaSelezionata As Integer = -1
        Dim iPosUltimaParolaSelezionata As Integer = -1

        iCurrentVideoLine = Testo.GetLineFromCharIndex(firstLineOffset)

        Common.getCurrentTesto1RowAtScreen(Testo, firstLineOffset, iCurrentVideoLine, sTestoVideoRiga1, iOffsetDeltaVideo, iPosPrimaParolaSelezionata, iPosUltimaParolaSelezionata)
        Braille.BrailleOutString(sTestoVideoRiga1, Len(sTestoVideoRiga1), True, iOffsetDeltaVideo, iPosPrimaParolaSelezionata - firstLineOffset, iPosUltimaParolaSelezionata - firstLineOffset)
        SayString(sTestoVideoRiga1, 1)
    End Sub


    ''' <summary>
    ''' Any character typed in Testo stops reading. Esc also marks escape and closes the form.
    ''' </summary>
    Private Sub Testo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Testo.KeyPress
        StopAutoRead()
        If e.KeyChar = ChrW(Keys.Escape) Then
            escape = True
            Me.Close()

        End If
    End Sub

    ''' <summary>
    ''' At form level, Enter and Esc both close the form; unlike Testo_KeyPress, this path does not
    ''' set escape.
    ''' </summary>
    Private Sub WebBibliotecaDonSoltenix_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            'La tastiera Braille da questo comando, bypassiamo il ricaricamento del form
            Me.Close()
            Return
        End If
        If e.KeyChar = ChrW(Keys.Escape) Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Publishes this box and form in the shared CurrentControlRTB_ReadOnly and CurrentMe.
    ''' </summary>
    Private Sub Testo_Enter(sender As Object, e As EventArgs) Handles Testo.Enter
        CurrentControlRTB_ReadOnly = Testo
        CurrentMe = Me
    End Sub

    Private Sub Testo_GotFocus(sender As Object, e As EventArgs) Handles Testo.GotFocus
        CurrentControlRTB_ReadOnly = Testo
        CurrentMe = Me
    End Sub

    ''' <summary>
    ''' LostFocus and Leave both reset the shared references, so they point here only while Testo
    ''' has focus.
    ''' </summary>
    Private Sub Testo_LostFocus(sender As Object, e As EventArgs) Handles Testo.LostFocus
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub

    Private Sub Testo_Leave(sender As Object, e As EventArgs) Handles Testo.Leave
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub

    ''' <summary>
    ''' Progress callback for automatic reading: iPos is the offset of the spoken part relative to
    ''' where reading began. The caret follows it, and braille follows when the line changes.
    ''' </summary>
    Sub UpdatePositionDuringAutoRead(iPos As Long, iLenght As Long)
        If Not autoReadMode Then
            Return
        End If
        Dim iNewpos As Integer = autoReadStartPosition + iPos 'Se sono in modalità lettura automatica li aggiungo la posizione, perché le frasi da leggere potrebbero non iniziare dall'inizio del testo.
        If iNewpos < Testo.Text.Length Then

            Testo.SelectionStart = iNewpos

            ' Karaoke mode selects from the caret up to the next whitespace. Example: start 100,
            ' iPos 5 gives caret 105; with "casa mia" there, the scan stops at 109 and Select(105,
            ' 4) highlights "casa".
            If gbAutoReadModeKaraoke Then
                Try
                    Dim iPos1 = iNewpos + 1
                    While iPos1 < Testo.Text.Length
                        If Char.IsWhiteSpace(Testo.Text.Substring(iPos1, 1)) Then
                            Exit While
                        End If
                        iPos1 += 1
                    End While
                    Testo.Select(iNewpos, iPos1 - iNewpos)
                Catch ex As Exception
                    'forse Testo.Text potrebbe essere vuoto.
                    'Niente panico
                End Try

            End If

            ' Braille is redrawn only when the spoken position enters a new line, not on every
            ' word.
            iCurrentVideoLine = Testo.GetLineFromCharIndex(iNewpos)
            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
                If useBraille Then
                    Dim firstLineOffset As Integer = Testo.GetFirstCharIndexOfCurrentLine()

                    Dim sTestoVideoRiga1 As String = ""
                    Dim iOffsetDeltaVideo As Integer = 0
                    Dim iPosPrimaParolaSelezionata As Integer = -1
                    Dim iPosUltimaParolaSelezionata As Integer = -1
                    Common.getCurrentTesto1RowAtScreen(Testo, firstLineOffset, iCurrentVideoLine, sTestoVideoRiga1, iOffsetDeltaVideo, iPosPrimaParolaSelezionata, iPosUltimaParolaSelezionata)
                    Application.DoEvents()
                    Braille.BrailleOutString(sTestoVideoRiga1, Len(sTestoVideoRiga1), True, iOffsetDeltaVideo, iPosPrimaParolaSelezionata - firstLineOffset, iPosUltimaParolaSelezionata - firstLineOffset)
                End If
            End If
        End If
        ' Once the reported chunk reaches autoReadEndPosition, the handler waits for synthesis to
        ' finish, polling WaitUntilDone(1) while pumping messages, and then stops reading.
        If (CInt(iPos) + CInt(iLenght)) >= autoReadEndPosition Then
            Do
                Application.DoEvents() 'Fondamentale per evitare deadlock per attesa sincrona.
            Loop While Not sintesi.WaitUntilDone(1)

            StopAutoRead()
        End If

    End Sub

    ''' <summary>
    ''' Clears the auto-read flag and stops speech when speech is enabled; it can be called even
    ''' when nothing is playing.
    ''' </summary>
    Sub StopAutoRead()
        If autoReadMode Then
            autoReadMode = False
        End If
        If useSpeech Then
            StopSpeech()
        End If
    End Sub

    ''' <summary>
    ''' Runs the book selection first; that path shows the viewer and closes the form when a book is
    ''' opened. The rest formats Testo and starts either reading or a braille refresh.
    ''' </summary>
    Private Sub WebBibliotecaDonSoltenix_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        selezionaLibro()
        'Elimino gli ultimi spazi prima dell'a-capo, che causano disagio durante la lettura automatica
        Testo.Text = Regex.Replace(Testo.Text, vbCrLf, vbLf)
        ' A line break after any character other than whitespace or . ? !, followed by whitespace
        ' (other breaks included), becomes one break. "a\n\nb" becomes "a\nb".
        Testo.Text = Regex.Replace(Testo.Text, "([^\s.?!])\n[\s]+", "$1" & vbLf)
        ' A break right after an ASCII letter becomes a space and joins wrapped lines, while
        ' breaks after . ? ! stay, so "fine.\nPoi" is kept.
        Testo.Text = Regex.Replace(Testo.Text, "([A-Za-z])\n", "$1 ")
        ' Selecting all before setting colours and font applies them to the whole box.
        Testo.SelectAll()
        Testo.ForeColor = giColoreTesto
        Testo.BackColor = giColoreSfondo
        Testo.Font = New Drawing.Font("Lucida console", giCharSize, FontStyle.Regular)
        Testo.RightMargin = giAvailableWndWidth
        Testo.DeselectAll()
        If Not IsNothing(openedBook) Then
            ' The book's saved position, or 0 when the user chose not to resume. The book itself was
            ' read in the viewer, which started there; this box holds only the loading message, so
            ' the caret stays within it.
            Testo.SelectionStart = openedBook.position
        End If
        Testo.Focus()

        ' The form is maximized only when bFullScreen is set.
        If bFullScreen Then
            statoForm.Maximize(Me)
        End If

        ' With bLetturaAutomatica set, reading starts from the caret at once; otherwise the caret
        ' line is only shown and spoken.
        If bLetturaAutomatica Then
            StopAutoRead()
            Application.DoEvents()
            Application.DoEvents()
            Common.LeggiDalCursoreAllaFine(Me, Testo, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
            Application.DoEvents()
        Else
            UpdateFirstRowOnBS()
        End If
    End Sub

    ''' <summary>
    ''' Chooses a book: with no history file it goes straight to search, otherwise it offers "new
    ''' search" or one of the saved books. Any exception is shown in a message, and then the form
    ''' closes.
    ''' </summary>
    Private Sub selezionaLibro()
        Try
            ' With no history file, a cancelled search leaves openedBook Nothing and the form
            ' closes.
            If Not File.Exists(Common.NOMEFILE_BIBLIOTECA) Then
                mkRicerca()
                If IsNothing(openedBook) Then
                    Me.Close()
                End If
                Exit Sub
            End If

            Dim sLibri = New List(Of String)
            sLibri.Add("Effettua una nuova ricerca")
            books = BibliotecaTORVEVOClient.ConvertByteArrayToObject(File.ReadAllBytes(Common.NOMEFILE_BIBLIOTECA))
            ' FormClosing appends the latest book at the end, so reversing lists the most recent
            ' first.
            books.Reverse()
            books.ForEach((Sub(b) sLibri.Add("Leggi: " + b.title + " di: " + b.author)))
            Dim sh1 As New SelezionaStringaInLista()
            sh1.sLabel = "Bentornato in Biblioteca, cosa vuoi fare? "
            Dim iCounter As Integer = 1
            ReDim Preserve sh1.stringhe(0)
            For Each Str As String In sLibri
                ReDim Preserve sh1.stringhe(iCounter)
                sh1.stringhe(iCounter) = Str
                iCounter = iCounter + 1
            Next
            Dim iResult As Integer = -1
            Application.DoEvents()
            sh1.ShowDialog()
            If sh1.escape Then
                'L'utente ha premuto Esc
                Me.Close()
                Exit Sub
            End If
            iResult = sh1.iResult
            If iResult = -1 Then
                'L'utente ha premuto Esc
                Me.Close()
                Exit Sub
            ElseIf iResult = 0 Then
                ' A new search that ends without a book calls selezionaLibro again and shows the
                ' history menu once more.
                mkRicerca()
                If IsNothing(openedBook) Then
                    selezionaLibro()
                End If
            Else
                iResult -= 1 'L'offset 0 corrisponde al menu
                openedBook = books(iResult)
                apriLibro()
            End If

        Catch ex As Exception
            ' Errors from reading the file, the client or the dialogs all end here with the
            ' exception text.
            Dim msg As New Messaggio
            msg.sLabel = ex.Message
            msg.ShowDialog()

            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Opens the book chosen in the search, if any; on cancel openedBook keeps its previous value.
    ''' </summary>
    Private Sub mkRicerca()
        Dim b = ricercaLibro()
        If Not IsNothing(b) Then
            openedBook = b
            apriLibro()
        End If
    End Sub

    ''' <summary>
    ''' Sets the starting position (resume or 0), downloads the book by its id and turns it into
    ''' plain text. It then shows the text in the modal viewer and closes this form once the viewer
    ''' returns.
    ''' </summary>
    Private Sub apriLibro()

        If Not IsNothing(books) Then
            ' Relies on Book equality to find openedBook in the history. Only then is the user
            ' asked whether to resume, otherwise the position stays as it is.
            If books.Contains(openedBook) Then
                Dim si = New SiNo
                si.sLabel = "Vuoi proseguire la lettura di " + openedBook.title + " da dove avevi interrotto?"
                si.ShowDialog()
                Dim rispostaSi As Boolean = False
                If si.sResult = Common.gsMsg_Si Then
                    rispostaSi = True
                End If

                If rispostaSi Then
                    ' A book from the search may be a different instance than the history entry,
                    ' so the saved position is copied from the matching history entry.
                    openedBook.position = books(books.IndexOf(openedBook)).position
                Else
                    openedBook.position = 0
                End If
            End If
        End If


        ' Only the formats "txt" and "rtf" (case-insensitive) are handled. For any other format
        ' nothing is shown, iPosizioneLetta stays -1 and no history is written.
        If openedBook.format.ToLower() = "txt" Then
            Dim book As String = ""
            ' The download repeats until it gives non-empty text, and the loading message is shown
            ' again on each try.
            While book.Length = 0
                Testo.Text = "Caricamento del libro in corso, attendere..."
                UpdateFirstRowOnBS()
                Application.DoEvents()
                Testo.Text = ""
                ' StreamReader decodes the bytes with its default encoding detection.
                Dim stream As New MemoryStream(BibliotecaTORVEVOClient.downloadBook(openedBook.id))
                Dim reader = New StreamReader(stream)
                book = reader.ReadToEnd()
            End While

            Dim v = New VisualizzaTesto
            v.sTestoDaVisualizzare = book
            v.iPosizioneCursore = openedBook.position
            v.bLetturaAutomatica = Common.gbAutoReadMode
            Application.DoEvents()
            ' The viewer is modal; this form closes only after the viewer returns, and the history
            ' then records the viewer's caret.
            v.ShowDialog()
            iPosizioneLetta = v.Testo.SelectionStart
            Me.Close()
        ElseIf openedBook.format.ToLower() = "rtf" Then
            Dim book As String = ""
            While book.Length = 0
                Testo.Text = "Caricamento del libro in corso, attendere..."
                UpdateFirstRowOnBS()
                Application.DoEvents()
                Dim stream As New MemoryStream(BibliotecaTORVEVOClient.downloadBook(openedBook.id))
                Dim reader = New StreamReader(stream)
                ' An unshown RichTextBox parses the RTF, and only its plain Text is kept.
                Dim rich = New RichTextBox
                rich.Rtf = reader.ReadToEnd()
                book = rich.Text
            End While


            Dim v = New VisualizzaTesto
            v.sTestoDaVisualizzare = book
            v.iPosizioneCursore = openedBook.position
            v.bLetturaAutomatica = Common.gbAutoReadMode
            Application.DoEvents()
            v.ShowDialog()
            iPosizioneLetta = v.Testo.SelectionStart
            Me.Close()
        End If


    End Sub


    ''' <summary>
    ''' Asks for title, author and category, queries the catalogue and returns the chosen Book. On
    ''' Esc or cancel at any step it shows "search cancelled" and returns Nothing.
    ''' </summary>
    Private Function ricercaLibro() As Book

        Dim msg As New Messaggio
        msg.sLabel = "Ricerca annullata. Premi invio."

        Dim autore As String
        Dim titolo As String
        ' These placeholders prefill the input boxes; left as they are, or emptied, they mean no
        ' filter.
        autore = "Cerca tutti gli autori"
        titolo = "Cerca tutti i titoli"
        Dim category As String
        category = Nothing

        'Chiediamo il titolo del libro
        Dim inputBox = New Winlucy.Dialogs.WinlucyRichiediStringa("Specifica il titolo: ", titolo)
        inputBox.Text = "Prova"
        inputBox.ShowDialog()
        If inputBox.DialogResult = DialogResult.Cancel Then
            msg.ShowDialog()
            Return Nothing
        Else
            titolo = inputBox.Value
        End If


        'Chiediamo l'autore da cercare
        Dim inputBox2 = New Winlucy.Dialogs.WinlucyRichiediStringa("Specifica l'autore: ", autore)
        inputBox2.ShowDialog()
        If inputBox2.DialogResult = DialogResult.Cancel Then
            msg.ShowDialog()
            Return Nothing
        Else
            autore = inputBox2.Value
        End If

        'Chiediamo la categoria del libro
        Dim lc = BibliotecaTORVEVOClient.getGenres()
        Dim shc = New SelezionaStringaInLista
        shc.sLabel = "Scegli la categoria: "
        Dim iCounter As Integer = 1
        ReDim Preserve shc.stringhe(0)
        shc.stringhe(0) = "Cerca in tutte le categorie"
        For Each Str As KeyValuePair(Of String, String) In lc
            ReDim Preserve shc.stringhe(iCounter)
            shc.stringhe(iCounter) = Str.Value
            iCounter = iCounter + 1
        Next
        Dim iResult As Integer = -1
        Application.DoEvents()
        shc.ShowDialog()
        If shc.escape Then
            msg.ShowDialog()
            Return Nothing
        End If
        iResult = shc.iResult
        ' Menu index 0 means all categories, so index n maps to lc(n - 1). Example: picking index
        ' 3 sends the key of lc(2).
        If iResult > 0 Then
            category = lc(iResult - 1).Key
        End If

        If autore = "Cerca tutti gli autori" Or autore.Length = 0 Then
            autore = Nothing
        End If
        If titolo = "Cerca tutti i titoli" Or titolo.Length = 0 Then
            titolo = Nothing
        End If
        ' This local hides the books field, so search results never replace the history list used
        ' by apriLibro.
        Dim books As List(Of Book)
        ' In VB a String compared with = Nothing is True for both Nothing and "", so this tests
        ' that no criterion is set.
        If titolo = Nothing And autore = Nothing And category = Nothing Then
            Dim msg2 = New Messaggio
            msg2.sLabel = "Deve essere impostato almeno un criterio di ricerca. Premi invio per ripetere la ricerca."
            msg2.ShowDialog()
            ' Each retry restarts from the title prompt; the user leaves the loop only by entering
            ' a criterion or cancelling.
            Return ricercaLibro()

        Else
            books = BibliotecaTORVEVOClient.bookSearch(titolo, autore, category)

            If books.Count = 0 Then
                Dim msg3 = New Messaggio
                msg3.sLabel = "Nessun risultato trovato, riprovare applicando altri criteri di ricerca."
                msg3.ShowDialog()
                Return ricercaLibro()
            Else
                Dim sh2 As New SelezionaStringaInLista()
                sh2.sLabel = "Risultati trovati: " & books.Count
                Dim iCounter2 As Integer = 0
                For Each Str As Book In books
                    ReDim Preserve sh2.stringhe(iCounter2)
                    sh2.stringhe(iCounter2) = Str.title + " di: " + Str.author
                    iCounter2 = iCounter2 + 1
                Next
                Dim iResult2 As Integer = -1
                Application.DoEvents()
                sh2.ShowDialog()
                If sh2.escape Then
                    'L'utente ha premuto Esc
                    msg.ShowDialog()
                    Return Nothing
                Else


                    iResult2 = sh2.iResult
                    ' The list index matches books because the result strings are added in the
                    ' same order.
                    Return books(iResult2)
                End If
            End If
        End If


    End Function


    ''' <summary>
    ''' Saves openedBook with the viewer's final caret as its position, moving it to the end of the
    ''' history file. Returns early when no book was opened or shown.
    ''' </summary>
    Private Sub WebBibliotecaDonSoltenix_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If IsNothing(openedBook) Then
            Return
        End If
        ' Nothing is recorded when the book was not shown in the viewer, e.g. after a failed download.
        If iPosizioneLetta < 0 Then
            Return
        End If
        ' The file is read again instead of using the books field, which was reversed for display.
        Dim library = New List(Of Book)
        If File.Exists(Common.NOMEFILE_BIBLIOTECA) Then
            library = BibliotecaTORVEVOClient.ConvertByteArrayToObject(File.ReadAllBytes(Common.NOMEFILE_BIBLIOTECA))
        End If
        ' Removing any equal entry before appending keeps one entry per book, and the book moves
        ' to the newest end.
        If library.Contains(openedBook) Then
            library.Remove(openedBook)
        End If
        ' The saved position is the caret offset in the viewer's text. On the next opening the
        ' viewer starts there.
        openedBook.position = iPosizioneLetta

        library.Add(openedBook)
        ' Only the 20 newest entries are kept. Example: 21 entries give GetRange(1, 20), which
        ' drops the oldest at index 0.
        If library.Count > 20 Then
            library = library.GetRange(library.Count - 20, 20)
        End If
        ' Overwrites the whole history file with the trimmed list.
        File.WriteAllBytes(Common.NOMEFILE_BIBLIOTECA, BibliotecaTORVEVOClient.ConvertObjectToByteArray(library))
    End Sub

End Class
