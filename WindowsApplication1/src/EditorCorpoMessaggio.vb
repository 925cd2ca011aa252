''' <summary>
''' Hosts a rich-text editor for composing a message body and turns its function keys and nested
''' list menus into editing, navigation, reading and closing actions. Closing through Ctrl+Enter or
''' the menus copies the text into sBody and sets WayOut to 1 to send, 2 for drafts or 0 to quit
''' without saving. Attachment paths picked from the menu accumulate in allegati and nallegati.
''' After each key release the caret's display line goes to BrailleOutString, and selection,
''' character or line changes go to SayString or SayCar. During auto-read,
''' UpdatePositionDuringAutoRead follows the reported offset, and StopAutoRead ends that mode before
''' most other commands.
''' </summary>
Public Class EditorCorpoMessaggio
    ''' <summary>
    ''' Full paths of the attachments chosen so far. It stays Nothing until the first pick and then
    ''' grows by exactly one slot per pick.
    ''' </summary>
    Public allegati() As String = Nothing
    ''' <summary>
    ''' Count of entries in allegati, which is also the index the next picked path is written to.
    ''' </summary>
    Public nallegati As Integer = 0
    ''' <summary>
    ''' Used only by the Shown handler to maximize the form when bFullScreen is set.
    ''' </summary>
    Private statoForm As New FormState
    ''' <summary>
    ''' Handed to the reading routines together with the two offsets below.
    ''' UpdatePositionDuringAutoRead does nothing while it is False, and StopAutoRead clears it.
    ''' </summary>
    Private autoReadMode As Boolean = False
    ''' <summary>
    ''' Base text offset added to each progress offset reported to UpdatePositionDuringAutoRead. For
    ''' example, a base of 120 and a reported offset of 15 put the caret at 135.
    ''' </summary>
    Private autoReadStartPosition As Integer = 0
    ''' <summary>
    ''' When the reported offset plus length reaches this value, UpdatePositionDuringAutoRead waits
    ''' for the synthesizer and then stops auto-read.
    ''' </summary>
    Private autoReadEndPosition As Integer = 0
    ''' <summary>
    ''' Line index of the caret's line as last computed. iCurrentVideoLineOld holds the last line
    ''' already handled, so a move onto a new line is announced once rather than on every key.
    ''' </summary>
    Private iCurrentVideoLine As Integer = 0
    Private iCurrentVideoLineOld As Integer = 0
    ''' <summary>
    ''' Last selected text seen. Speech happens only when it differs from sSelectedTextOld, so
    ''' repeated key releases with an unchanged selection stay silent.
    ''' </summary>
    Private sSelectedText As String = ""
    Private sSelectedTextOld As String = ""
    ''' <summary>
    ''' Editor text captured just before closing to send or save. Exiting without saving leaves it
    ''' unchanged.
    ''' </summary>
    Public sBody As String = ""
    ''' <summary>
    ''' How the form was closed: 1 send, 2 save as draft, 0 exit without saving or never set.
    ''' </summary>
    Public WayOut As Integer = 0

    Private Sub EditorCorpoMessaggio_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        iCurrentVideoLine = 0
        iCurrentVideoLineOld = 0
        Me.Text = gsMsg_CorpoDelMessaggio
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        TextEditor.ForeColor = giColoreTesto
        TextEditor.BackColor = giColoreSfondo
        TextEditor.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
        TextEditor.RightMargin = giAvailableWndWidth
        TextEditor.Focus()
    End Sub
    ''' <summary>
    ''' Selection marks set from the Modifica submenu. The start mark records the caret, and the end
    ''' mark selects from that mark up to the caret at that later moment.
    ''' </summary>
    Private inizioSelezione As Integer = 0
    Private fineSelezione As Integer = 0
    ''' <summary>
    ''' Passed to Trova and TrovaSuccessivo from both the F2/F3 keys and the Vai submenu.
    ''' </summary>
    Private stringaRicerca As String = ""

    ''' <summary>
    ''' Overwrites the tracked line. The next key release compares the value it recomputes against
    ''' iCurrentVideoLineOld, not against this one.
    ''' </summary>
    Public Sub SetCurrentVideoLine(l As Integer)
        iCurrentVideoLine = l
    End Sub
    Public Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function

    ''' <summary>
    ''' Character left of the caret and character at the caret, refreshed on key release and by
    ''' OnCRMoveCursorRtb. KeyPress runs before the matching KeyUp, so on Backspace previousCar
    ''' still holds the character about to be deleted, and that is what gets spoken.
    ''' </summary>
    Private previousCar As Char = Nothing
    Private currentCar As Char = Nothing
    ''' <summary>
    ''' These accessors expose previousCar and currentCar to outside code. OnCRMoveCursorRtb also
    ''' writes them through the setters.
    ''' </summary>
    Public Sub SetPreviousCar(c As Char)
        previousCar = c
    End Sub
    Public Function GetPreviousCar() As Char
        Return previousCar
    End Function
    Public Sub SetCurrentCar(c As Char)
        currentCar = c
    End Sub
    Public Function GetCurrentCar() As Char
        Return currentCar
    End Function

    ''' <summary>
    ''' Handles command keys before the editor sees them. Ctrl+Enter and the F2–F7 keys, Ctrl and
    ''' Alt all stop auto-read first. F9–F12 only adjust and announce synthesis volume or speed, so
    ''' reading keeps going.
    ''' </summary>
    Private Sub TextEditor_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles TextEditor.PreviewKeyDown
        Select Case e.KeyCode
            Case Keys.Return
                ' The test needs Ctrl alone: Ctrl+Shift+Enter does not match, and plain Enter
                ' falls through to ordinary editing.
                If e.Modifiers = Keys.Control Then
                    sBody = TextEditor.Text
                    WayOut = 1
                    Me.Close()
                    Exit Sub
                End If
            Case Keys.F2
                stopAutoRead()
                Trova(TextEditor, stringaRicerca)
            Case Keys.F3
                stopAutoRead()
                TrovaSuccessivo(TextEditor, stringaRicerca)
            Case Keys.F4
                stopAutoRead()
                Sostituisci(TextEditor)
            Case Keys.F5
                stopAutoRead()
                ' Pending window messages are pumped twice after stopping and once after starting
                ' the read from the caret to the end.
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                LeggiDalCursoreAllaFine(Me, TextEditor, 0, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                System.Windows.Forms.Application.DoEvents()
            Case Keys.F6
                stopAutoRead()
                VaiAllaFrasePrecedente(TextEditor)
            Case Keys.F7
                stopAutoRead()
                VaiAllaFraseSuccessiva(TextEditor)
            Case Keys.F9
                AbbassaVolumeSintesi()
                ' Announces the new volume value right after it changes, so the user hears the
                ' result of each press.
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
            ' Pressing Ctrl by itself only silences auto-read.
            Case Keys.ControlKey
                stopAutoRead()
            ' F1 and F8 are matched with an empty body, so they do nothing here.
            Case Keys.F1, Keys.F8
            ' Alt opens a chain of list dialogs. The loop condition is never met, so it ends only
            ' through Exit Sub. Continue Do, reached by Escape or gsMenu_Indietro in a submenu,
            ' shows the main menu again.
            Case Keys.Menu
                stopAutoRead()
                Do Until (1 = 0)
                    Dim q As New SelezionaStringaInLista
                    Dim r As String
                    q.sLabel = gsMsg_SelezionaSpazio
                    Dim i As Integer = 0
                    ' Copies the main menu entries into the dialog one slot at a time, growing the
                    ' array with ReDim Preserve and indexing the source by i.
                    For Each S As String In Elenco_Menu_Email_Edit_Nuovo_Messaggio
                        ReDim Preserve q.stringhe(i)
                        q.stringhe(i) = Elenco_Menu_Email_Edit_Nuovo_Messaggio(i)
                        i = i + 1
                    Next
                    q.ShowDialog()
                    q.Dispose()
                    ' Escape on the main menu leaves the handler entirely, unlike Escape in a
                    ' submenu.
                    If q.escape Then Exit Sub
                    r = q.sResult
                    ' A single dialog instance is shared by whichever submenu is chosen below.
                    Dim qq As New SelezionaStringaInLista
                    Select Case r
                        Case gsMenu_EmailMsgContinuaEditareMess
                            TextEditor.Focus()
                            Exit Sub
                        Case gsMenu_EmailMsgInviaMess
                            sBody = TextEditor.Text
                            WayOut = 1
                            Me.Close()
                            Exit Sub
                        Case gsMenu_EmailMsgSalvaInBozzeMess
                            sBody = TextEditor.Text
                            WayOut = 2
                            Me.Close()
                            Exit Sub
                        ' Builds two parallel arrays in the same order: file names for display in
                        ' q2.stringhe and full paths in the local allegati. Documents with six
                        ' extensions come first, then every file under the image folder, then
                        ' every file under the music folder, all including subfolders. The chosen
                        ' index maps straight to a path. With 3 documents and 2 images, index 4 is
                        ' the second image.
                        Case gsMenu_Inserisciallegato
                            Dim q2 As New SelezionaStringaInLista
                            q2.sLabel = gsMsg_SelAll
                            Dim lista As Collections.ObjectModel.ReadOnlyCollection(Of String) = FileIO.FileSystem.GetFiles(
                                gsCartellaDocumenti, _
                                FileIO.SearchOption.SearchAllSubDirectories, _
                                "*.rtf", "*.txt", "*.doc", "*.docx", "*.pdf", "*.xml")
                            Dim cartella As String
                            ' This local array shadows the public field, which is why the field is
                            ' later reached through Me.allegati.
                            Dim allegati() As String = Nothing
                            Dim i2 As Integer = 0
                            For Each cartella In lista
                                ReDim Preserve q2.stringhe(i2)
                                q2.stringhe(i2) = FileIO.FileSystem.GetName(cartella)
                                ReDim Preserve allegati(i2)
                                allegati(i2) = cartella.ToString()
                                i2 = i2 + 1
                            Next
                            lista = FileIO.FileSystem.GetFiles(
                                gsCartellaImmagini, _
                                FileIO.SearchOption.SearchAllSubDirectories, _
                                "*.*")
                            For Each cartella In lista
                                ReDim Preserve q2.stringhe(i2)
                                q2.stringhe(i2) = FileIO.FileSystem.GetName(cartella)
                                ReDim Preserve allegati(i2)
                                allegati(i2) = cartella.ToString()
                                i2 = i2 + 1
                            Next
                            lista = FileIO.FileSystem.GetFiles(
                                gsCartellaMusica, _
                                FileIO.SearchOption.SearchAllSubDirectories, _
                                "*.*")
                            For Each cartella In lista
                                ReDim Preserve q2.stringhe(i2)
                                q2.stringhe(i2) = FileIO.FileSystem.GetName(cartella)
                                ReDim Preserve allegati(i2)
                                allegati(i2) = cartella.ToString()
                                i2 = i2 + 1
                            Next
                            q2.ShowDialog()
                            q2.Dispose()
                            If q2.escape Then Exit Sub
                            Dim q2result As String = q2.sResult
                            Dim iRes As Integer = q2.iResult
                            Select Case r
                                Case ""
                                    Exit Sub
                            End Select
                            ' Appends the chosen path to the field. With one attachment already
                            ' stored, nallegati is 1, so the array grows to two slots, the path
                            ' goes to index 1, and the count becomes 2.
                            ReDim Preserve Me.allegati(nallegati)
                            Me.allegati(nallegati) = allegati(iRes)
                            nallegati = nallegati + 1
                            Exit Sub
                        ' Editing submenu. Each action ends the handler, while Escape or
                        ' gsMenu_Indietro goes back to the main menu.
                        Case gsMenu_Modifica
                            qq.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each S As String In Elenco_Menu_Editor_Modifica
                                ReDim Preserve qq.stringhe(i)
                                qq.stringhe(i) = Elenco_Menu_Editor_Modifica(i)
                                i = i + 1
                            Next
                            qq.ShowDialog()
                            qq.Dispose()
                            If qq.escape Then Continue Do
                            r = qq.sResult

                            Select Case r
                                ' Only stores the caret. For example, a start mark of 10 followed
                                ' by an end mark at caret 25 selects 15 characters from offset 10.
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
                                Case gsMenu_TuttoMaiuscolo
                                    TextEditor.Text = TextEditor.Text.ToUpper()
                                    Exit Sub
                                Case gsMenu_EliminaSillabazione
                                    ' The whole text is replaced by what CutFinalSeparators
                                    ' returns for it.
                                    TextEditor.Text = CutFinalSeparators(TextEditor.Text)
                                    Exit Sub
                                ' Joins lines that do not end in a period by editing the RTF
                                ' markup with two placeholder characters. For example, "uno\par
                                ' due.\par tre" becomes "uno due.\par tre", while \pard
                                ' paragraph-format words pass through untouched.
                                Case gsMenu_EliminaTuttiGliAcapoSenzaPuntoFermo
                                    Dim sTmp As String = ""
                                    sTmp = TextEditor.Rtf()
                                    ' Any ESC or NUL already in the markup is removed before that
                                    ' character becomes a placeholder, so the restore steps cannot
                                    ' turn it into markup.
                                    sTmp = sTmp.Replace(Chr(27), "")
                                    ' \pard starts with \par, so it is hidden first. Otherwise the
                                    ' general replacement would turn it into a space followed by a
                                    ' stray "d".
                                    sTmp = sTmp.Replace("\pard", Chr(27))
                                    sTmp = sTmp.Replace(Chr(0), "")
                                    ' A paragraph mark right after a period is hidden next, so the
                                    ' following replacement leaves it as a real break.
                                    sTmp = sTmp.Replace(".\par", Chr(0))
                                    ' Every remaining paragraph mark becomes a space, joining that
                                    ' line to the next.
                                    sTmp = sTmp.Replace("\par", " ")
                                    sTmp = sTmp.Replace(Chr(0), ".\par")
                                    sTmp = sTmp.Replace(Chr(27), "\pard")
                                    ' After the markup is reloaded, the whole text is reselected
                                    ' to restore the editor font and colours, the caret goes to
                                    ' the start, and the first line is announced.
                                    TextEditor.Rtf = Trim(sTmp)
                                    TextEditor.SelectAll()
                                    TextEditor.SelectionFont = New Font("Lucida console", giCharSize, FontStyle.Regular)
                                    TextEditor.SelectionBackColor = giColoreSfondo
                                    TextEditor.SelectionColor = giColoreTesto
                                    TextEditor.DeselectAll()
                                    TextEditor.SelectionStart = 0
                                    updateFirstRowOnBS()
                                    Exit Sub
                                Case gsMenu_Copia
                                    TextEditor.Copy()
                                    Exit Sub
                                Case gsMenu_Taglia
                                    TextEditor.Cut()
                                    Exit Sub
                                ' Inserts clipboard text at the caret by rebuilding Text,
                                ' reapplies font and colours, then moves the caret past the
                                ' inserted text. With the caret at 5, a length of 100 and 12
                                ' pasted characters, iDiff is 5 + 112 - 100 = 17. The caret is
                                ' moved only when iDiff is above 0 and below the last index. Any
                                ' exception leaves the handler without a message.
                                Case gsMenu_Incolla
                                    Try
                                        Dim sSource2 = System.Windows.Forms.Clipboard.GetText()
                                        Dim iDiff As Integer = 0
                                        Dim iStart As Integer = TextEditor.SelectionStart
                                        Dim iLen As Integer = TextEditor.TextLength
                                        If sSource2 <> "" Then
                                            TextEditor.Text = TextEditor.Text.Insert(TextEditor.SelectionStart, sSource2)
                                            Dim iLen2 As Integer = TextEditor.TextLength
                                            iDiff = iStart + iLen2 - iLen
                                            TextEditor.SelectAll()
                                            TextEditor.SelectionFont = New Font("Lucida console", giCharSize, FontStyle.Regular)
                                            TextEditor.ForeColor = giColoreTesto
                                            TextEditor.BackColor = giColoreSfondo
                                            TextEditor.DeselectAll()
                                            If iDiff > 0 And iDiff < TextEditor.TextLength - 1 Then
                                                TextEditor.SelectionStart = iDiff
                                                updateFirstRowOnBS()
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Exit Sub
                                Case gsMenu_InserisciData
                                    Dim iStart As Integer = TextEditor.SelectionStart
                                    ' Day, month and year are joined with "/" and without zero
                                    ' padding, so a single-digit day or month takes one character.
                                    ' The caret is placed right after the inserted text, and the
                                    ' text is spoken.
                                    Dim sDateTime As String = Date.Today.Day.ToString & "/" & Date.Today.Month.ToString & "/" & Date.Today.Year.ToString()
                                    TextEditor.Text = TextEditor.Text.Insert(TextEditor.SelectionStart, sDateTime)
                                    TextEditor.SelectionStart = iStart + Len(sDateTime)
                                    SayString(sDateTime, 1)
                                    Exit Sub
                                Case gsMenu_InserisciOra
                                    Dim iStart As Integer = TextEditor.SelectionStart
                                    ' Hour and minute are joined without padding, so 9 and 5 give
                                    ' "9:5".
                                    Dim sDateTime As String = TimeOfDay.Hour.ToString & ":" & TimeOfDay.Minute.ToString
                                    TextEditor.Text = TextEditor.Text.Insert(TextEditor.SelectionStart, sDateTime)
                                    TextEditor.SelectionStart = iStart + Len(sDateTime)
                                    SayString(sDateTime, 1)
                                    Exit Sub
                                Case gsMenu_Indietro
                                    Continue Do
                            End Select
                        ' Navigation submenu. Search, replace and sentence moves use the shared
                        ' helpers, while paragraph and page moves call methods of this form by
                        ' name.
                        Case gsMenu_Vai
                            qq.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each S As String In Elenco_Menu_Editor_Vai
                                ReDim Preserve qq.stringhe(i)
                                qq.stringhe(i) = Elenco_Menu_Editor_Vai(i)
                                i = i + 1
                            Next
                            qq.ShowDialog()
                            qq.Dispose()
                            If qq.escape Then Continue Do
                            r = qq.sResult
                            Select Case r
                                Case gsMenu_Trova
                                    Trova(TextEditor, stringaRicerca)
                                    Exit Sub
                                Case gsMenu_TrovaSuccessivo
                                    TrovaSuccessivo(TextEditor, stringaRicerca)
                                    Exit Sub
                                Case gsMenu_Sostituisci
                                    Sostituisci(TextEditor)
                                    Exit Sub
                                Case gsMenu_FrasePrec
                                    VaiAllaFrasePrecedente(TextEditor)
                                    Exit Sub
                                Case gsMenu_FraseSucc
                                    VaiAllaFraseSuccessiva(TextEditor)
                                    Exit Sub
                                Case gsMenu_ParagrafoPrec
                                    Call VaiAlParagrafoPrecedente()
                                    Exit Sub
                                Case gsMenu_ParagrafoSucc
                                    Call VaiAlParagrafoSuccessivo()
                                    Exit Sub
                                Case gsMenu_PaginaPrec
                                    Call VaiAllaPaginaPrecedente()
                                    Exit Sub
                                Case gsMenu_PaginaSucc
                                    Call VaiAllaPaginaSuccessiva()
                                    Exit Sub
                                Case gsMenu_Indietro
                                    Continue Do
                            End Select
                        ' Reading submenu. The two range reads stop any current read and pump
                        ' messages exactly as F5 does.
                        Case gsMenu_Leggi
                            qq.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each S As String In Elenco_Menu_Editor_Leggi
                                ReDim Preserve qq.stringhe(i)
                                qq.stringhe(i) = Elenco_Menu_Editor_Leggi(i)
                                i = i + 1
                            Next
                            qq.ShowDialog()
                            qq.Dispose()
                            If qq.escape Then Continue Do
                            r = qq.sResult
                            Select Case r
                                Case gsMenu_LeggiTestoSel
                                    LeggiIlTestoSelezionato(TextEditor)
                                    Exit Sub
                                Case gsMenu_LeggiDaInizioAlCursore
                                    stopAutoRead()
                                    System.Windows.Forms.Application.DoEvents()
                                    System.Windows.Forms.Application.DoEvents()
                                    LeggiDallInizioAlCursore(Me, TextEditor, 0, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                    System.Windows.Forms.Application.DoEvents()
                                    Exit Sub
                                Case gsMenu_LeggiDaCursoreAllaFine
                                    stopAutoRead()
                                    System.Windows.Forms.Application.DoEvents()
                                    System.Windows.Forms.Application.DoEvents()
                                    LeggiDalCursoreAllaFine(Me, TextEditor, 0, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                    System.Windows.Forms.Application.DoEvents()
                                    Exit Sub
                                Case gsMenu_LeggiFraseCorrente
                                    LeggiFraseCorrente(TextEditor)
                                    Exit Sub
                                Case gsMenu_Indietro
                                    Continue Do
                            End Select
                        ' Lists every entry of Elenco_Simboli_speciali by index while walking its
                        ' characters, then inserts the chosen entry at the caret. The caret
                        ' advances one position, which lands past a one-character symbol.
                        Case gsMenu_InserisciSimbolo
                            Dim q2 As New SelezionaStringaInLista
                            Dim r2 As String
                            q2.sLabel = gsMsg_InserisciSimbolo
                            Dim i2 As Integer = 0
                            For Each S As Char In Elenco_Simboli_speciali
                                Dim sSimbolo As String = S
                                ReDim Preserve q2.stringhe(i2)
                                q2.stringhe(i2) = Elenco_Simboli_speciali(i2)
                                i2 = i2 + 1
                            Next
                            q2.ShowDialog()
                            q2.Dispose()
                            If q2.escape = True Then Exit Sub
                            r2 = q2.sResult
                            Dim iStart As Integer = TextEditor.SelectionStart
                            TextEditor.Text = TextEditor.Text.Insert(iStart, r2)
                            TextEditor.SelectionStart = iStart + 1
                            TextEditor.Focus()
                            Exit Sub
                        ' Closes with WayOut 0 and leaves sBody unchanged.
                        Case gsMenu_EmailMsgEsciSenzaSalvareMess
                            WayOut = 0
                            Me.Close()
                    End Select
                    ' Any main menu result not handled above, including an empty one, ends the
                    ' handler here.
                    Exit Sub
                Loop
        End Select
    End Sub
    ''' <summary>
    ''' Announces the caret's display line. It asks getCurrentTesto1RowAtScreen for the line text
    ''' and positions, passes the positions to BrailleOutString relative to the line start, then
    ''' speaks the line. A line starting at 200 with a position of 205 yields a relative 5.
    ''' </summary>
    Private Sub updateFirstRowOnBS()
        Dim s As String = ""
        Dim iPos As Integer = -1
        Dim iLen As Integer = -1

        Dim iStart As Integer = TextEditor.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = TextEditor.GetLineFromCharIndex(iStart)

        Dim iPos2 As Integer = 0
        getCurrentTesto1RowAtScreen(TextEditor, iStart, iCurrentVideoLine, s, iPos2, iPos, iLen)
        BrailleOutString(s, Len(s), True, iPos2, iPos - iStart, iLen - iStart)
        SayString(s, 1)
    End Sub
    ''' <summary>
    ''' numCR is a 1-based cell within the caret's current line. A line starting at offset 40 with
    ''' numCR 3 targets offset 42. Nothing happens unless that offset lies between the line's first
    ''' and last character.
    ''' </summary>
    Public Sub OnCRMoveCursorRtb(ByVal numCR As Integer)
        Dim iStart As Integer = TextEditor.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = TextEditor.GetLineFromCharIndex(iStart)

        'trovo la posizione assoluta del CR ricercato
        Dim iCR As Integer = iStart + numCR - 1
        Dim s As String = ""
        Dim iPos As Integer = 0
        Dim iLen As Integer = -1
        Dim iPos2 As Integer = -1
        getCurrentTesto1RowAtScreen(TextEditor, iStart, iCurrentVideoLine, s, iPos, iLen, iPos2)
        'trovo la posizione assoluta del primo carattere della riga
        Dim iRigaStart As Integer = iStart
        'trovo la posizione assoluta dell'ultimo carattere della riga
        Dim iRigaEnd As Integer = iRigaStart + s.Length - 1

        'se il CR cercato è in riga, 
        If iCR >= iRigaStart And iCR <= iRigaEnd Then
            ' After the caret moves, the Braille line is refreshed with the cursor at cell numCR -
            ' 1, and both tracked characters are recomputed.
            TextEditor.SelectionStart = iStart + numCR - 1
            TextEditor.DeselectAll()
            BrailleOutString(s, Len(s), True, numCR - 1, -1, -1)
            Dim iPosizioneCorrente As Integer = TextEditor.SelectionStart

            ' There is no left neighbour at offset 0 and no current character at the end of the
            ' text, so the null char stands for them there.
            If iPosizioneCorrente > 0 And iPosizioneCorrente < TextEditor.TextLength Then
                setPreviousCar(TextEditor.Text.Substring(iPosizioneCorrente - 1, 1))
            Else
                setPreviousCar(vbNullChar)
            End If
            If iPosizioneCorrente >= 0 And iPosizioneCorrente < TextEditor.TextLength Then
                setCurrentCar(TextEditor.Text.Substring(iPosizioneCorrente, 1))
            Else
                setCurrentCar(vbNullChar)
            End If
            SayCar(currentCar)
        End If
    End Sub
    ''' <summary>
    ''' Double-click counterpart of OnCRMoveCursorRtb. It puts the caret on the addressed cell, then
    ''' selects the word GetParolaAlCursoreFromRTB finds there.
    ''' </summary>
    Public Sub OnCRDoubleClickRtb(ByVal numCR As Integer)
        Dim iStart As Integer = TextEditor.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = TextEditor.GetLineFromCharIndex(iStart)

        'trovo la posizione assoluta del CR ricercato
        Dim iCR As Integer = iStart + numCR - 1
        Dim s As String = ""
        Dim iPos As Integer = 0
        Dim iLen As Integer = -1
        Dim iPos2 As Integer = -1
        getCurrentTesto1RowAtScreen(TextEditor, iStart, iCurrentVideoLine, s, iPos, iLen, iPos2)
        'trovo la posizione assoluta del primo carattere della riga
        Dim iRigaStart As Integer = iStart
        'trovo la posizione assoluta dell'ultimo carattere della riga
        Dim iRigaEnd As Integer = iRigaStart + s.Length - 1

        'se il CR cercato è in riga, 
        If iCR >= iRigaStart And iCR <= iRigaEnd Then
            TextEditor.SelectionStart = iStart + numCR - 1
            Dim pos As Integer
            Dim lenParola As Integer
            Dim parola As String = ""
            GetParolaAlCursoreFromRTB(TextEditor, parola, pos, lenParola)
            ' lenParola is used as an inclusive end offset. With pos 42 and lenParola 46, five
            ' characters are selected, and nothing happens when the end lies before the start.
            If lenParola >= pos Then
                TextEditor.DeselectAll()
                TextEditor.Select(pos, lenParola - pos + 1)
                BrailleOutString(s, Len(s), True, lenParola - iStart, pos - iStart, lenParola - iStart)
                sSelectedText = TextEditor.SelectedText.ToString()
                ' As in KeyUp, the selection is spoken only when it differs from the last one
                ' announced.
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
    ''' <summary>
    ''' Any key combination that includes Alt is reported as already handled, so base command-key
    ''' processing never receives it.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        If ((keyData And Keys.Alt) <> 0) Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    ''' <summary>
    ''' Refreshes the tracked characters, the Braille line and the speech after each key release.
    ''' Mid is 1-based, so Mid at the caret index is the character left of the caret, and the next
    ''' index is the one at it. With "casa" and the caret at 3, previousCar is "s" and currentCar is
    ''' "a".
    ''' </summary>
    Private Sub TextEditor_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextEditor.KeyUp
        Dim iPosizioneCorrente As Integer = TextEditor.SelectionStart
        If iPosizioneCorrente > 0 And iPosizioneCorrente <= TextEditor.TextLength Then
            previousCar = Microsoft.VisualBasic.Mid(TextEditor.Text.ToString, iPosizioneCorrente, 1)
        Else
            previousCar = vbNullChar
        End If
        If iPosizioneCorrente >= 0 And iPosizioneCorrente <= TextEditor.TextLength Then
            currentCar = Microsoft.VisualBasic.Mid(TextEditor.Text.ToString, iPosizioneCorrente + 1, 1)
        Else
            currentCar = vbNullChar
        End If
        Dim iStart As Integer = TextEditor.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = TextEditor.GetLineFromCharIndex(iStart)
        Dim s As String = ""
        Dim iPos As Integer = 0
        Dim iPos2 As Integer = -1
        Dim iLen As Integer = -1
        getCurrentTesto1RowAtScreen(TextEditor, iStart, iCurrentVideoLine, s, iPos, iPos2, iLen)
        ' The positions from getCurrentTesto1RowAtScreen are made relative to the line start by
        ' subtracting iStart.
        BrailleOutString(s, Len(s), True, iPos, iPos2 - iStart, iLen - iStart)
        sSelectedText = TextEditor.SelectedText.ToString()
        ' A changed selection takes priority over any per-key feedback below, and on that path the
        ' line text is not spoken.
        If sSelectedText <> sSelectedTextOld Then
            sSelectedTextOld = sSelectedText
            If sSelectedText <> "" Then
                SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
            Else
                SayString(gsMsg_NienteSelezionato, 1)
            End If
            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
                Exit Sub
            End If
        Else
            ' Each key case that speaks and also lands on a new line records the line and exits.
            ' That keeps the generic line announcement at the end from speaking a second time.
            Select Case (e.KeyCode)
                Case Keys.Delete
                    ' After Delete, the character that moved under the caret is spoken. At the end
                    ' of the text, control falls through to the line check instead.
                    If currentCar <> ControlChars.NullChar Then
                        SayCar(currentCar)
                        Exit Sub
                    End If
                Case Keys.Home
                    ' Ctrl+Home announces the start of the document and plain Home the start of
                    ' the line. Shift variants stay silent here, because a selection they change
                    ' was already announced above.
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                        Else
                            SayString(gsMsg_InizioDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                                Exit Sub
                            End If
                        End If
                    ElseIf (Control.ModifierKeys And Keys.Shift) <> 0 Then
                    Else
                        SayString(gsMsg_InizioRiga, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                            Exit Sub
                        End If
                    End If
                Case Keys.End
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                        Else
                            SayString(gsMsg_FineDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                                Exit Sub
                            End If
                        End If
                    ElseIf (Control.ModifierKeys And Keys.Shift) <> 0 Then
                    Else
                        SayString(gsMsg_FineRiga, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                            Exit Sub
                        End If
                    End If
                ' Ctrl+Left or Ctrl+Right speaks the word from GetParolaCorrente. A plain arrow
                ' speaks the character now at the caret, unless the caret is at the end of the
                ' text.
                Case Keys.Right, Keys.Left
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                        Else
                            Dim parola As String = GetParolaCorrente(TextEditor)
                            Select Case parola
                                Case ""
                                Case Else
                                    SayString(parola, 1)
                                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                        iCurrentVideoLineOld = iCurrentVideoLine
                                        Exit Sub
                                    End If
                            End Select
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            If TextEditor.SelectionStart >= TextEditor.TextLength Then
                            End If
                        Else
                            If TextEditor.SelectionStart >= TextEditor.TextLength Then
                            Else
                                SayCar(TextEditor.Text(TextEditor.SelectionStart))
                                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                    iCurrentVideoLineOld = iCurrentVideoLine
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
            End Select
            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
                If s = "" Or s = vbCr Or Trim(s) = "" Or s = vbLf Then
                    SayString(gsMsg_RigaVuota, 1)
                Else
                    SayString(s, 1)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Per-character echo while typing. Any typed key stops auto-read first.
    ''' </summary>
    Private Sub TextEditor_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextEditor.KeyPress
        StopAutoRead()
        Dim c As Char
        ' Backspace speaks previousCar, which still holds the character left of the caret from the
        ' last key release, i.e. the one being erased.
        If e.KeyChar.ToString() = vbBack Then
            If previousCar <> "" Then
                Call SayCar(previousCar)
            End If
        Else
            c = e.KeyChar
            If echoCarattere = True Then
                SayCar(c)
            End If
            If echoParola = True Then
                ' Typing any of these eight separators completes a word, and when echoParola is on
                ' the word from GetParolaScritta is spoken unless it is empty.
                If c = "." Or c = "!" Or c = "?" Or c = " " Or c = "_" Or c = ";" Or c = "," Or c = ":" Then
                    Dim sWord As String = GetParolaScritta(TextEditor)
                    Select Case sWord
                        Case ""
                        Case Else
                            SayString(sWord, 1)
                    End Select
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Types c at the caret, replacing any selection. Text goes through CurrentControlRTB, which
    ''' this editor sets on Enter and GotFocus and clears on Leave and LostFocus. Any exception is
    ''' swallowed.
    ''' </summary>
    Public Sub OnScriviCarattere(ByVal c As String)
        Try
            StopAutoRead()
            ' Clearing the selection first makes the later insertion replace it.
            If TextEditor.SelectedText <> "" Then
                TextEditor.SelectedText = ""
            End If
            ' The line is computed before the edit and recomputed only after a Backspace, because
            ' that edit can move the caret onto the previous line.
            Dim iStart As Integer = TextEditor.GetFirstCharIndexOfCurrentLine()
            iCurrentVideoLine = TextEditor.GetLineFromCharIndex(iStart)
            Dim s As String = ""
            Dim iPos As Integer = 0
            iPos = CurrentControlRTB.SelectionStart
            If c = vbBack Then
                ' Backspace at offset 0 changes nothing. Otherwise the character before the caret
                ' is removed and the caret steps back one, so a caret at 7 ends at 6.
                If iPos > 0 Then
                    CurrentControlRTB.Text = CurrentControlRTB.Text.Remove(iPos - 1, 1)
                    CurrentControlRTB.SelectionStart = iPos - 1
                    iStart = TextEditor.GetFirstCharIndexOfCurrentLine()
                    iCurrentVideoLine = TextEditor.GetLineFromCharIndex(iStart)
                End If
            Else
                ' The character goes in at the caret and the caret moves after it, so inserting at
                ' 7 leaves the caret at 8.
                CurrentControlRTB.Text = CurrentControlRTB.Text.Insert(iPos, c)
                CurrentControlRTB.SelectionStart = iPos + 1
            End If
            Dim iPos2 As Integer = -1
            Dim iLen As Integer = -1
            ' iPos is reused here as an output of getCurrentTesto1RowAtScreen, replacing the caret
            ' offset it held before.
            getCurrentTesto1RowAtScreen(TextEditor, iStart, iCurrentVideoLine, s, iPos, iPos2, iLen)
            BrailleOutString(s, Len(s), True, iPos, iPos2 - iStart, iLen - iStart)
            If c = vbBack Then
                If previousCar <> "" Then
                    Call SayCar(previousCar)
                End If
            Else
                If echoCarattere = True Then
                    SayCar(c)
                End If
                If echoParola = True Then
                    If c = "." Or c = "!" Or c = "?" Or c = " " Or c = "_" Or c = ";" Or c = "," Or c = ":" Then
                        Dim sWord As String = GetParolaScritta(TextEditor)
                        Select Case sWord
                            Case ""
                            Case Else
                                SayString(sWord, 1)
                        End Select
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Enter and GotFocus register this editor and form in the shared globals. Leave and LostFocus
    ''' reset both to Nothing, so while focus is elsewhere OnScriviCarattere's text edit fails
    ''' inside its Try and the text is left as it was.
    ''' </summary>
    Private Sub TextEditor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditor.Enter
        CurrentControlRTB = TextEditor
        CurrentMe = Me
    End Sub
    Private Sub TextEditor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditor.GotFocus
        CurrentControlRTB = TextEditor
        CurrentMe = Me
    End Sub
    Private Sub TextEditor_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditor.LostFocus
        CurrentControlRTB = Nothing
        CurrentMe = Nothing
    End Sub
    Private Sub TextEditor_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditor.Leave
        CurrentControlRTB = Nothing
        CurrentMe = Nothing
    End Sub

    ''' <summary>
    ''' Progress callback for auto-read. The caret goes to the base offset plus iPos. In karaoke
    ''' mode the selection then extends up to the next whitespace, so with a base of 100, iPos 7 and
    ''' "ciao mondo" at 107, four characters are selected.
    ''' </summary>
    Public Sub UpdatePositionDuringAutoRead(iPos As Long, iLenght As Long)
        If autoReadMode = True Then
            Dim iCurrentPosition As Integer = autoReadStartPosition + CInt(iPos)
            If iCurrentPosition < TextEditor.Text.Length Then
                TextEditor.SelectionStart = iCurrentPosition
                If gbAutoReadModeKaraoke = True Then
                    Try
                        Dim iEndPosition As Integer = iCurrentPosition + 1
                        Do While iEndPosition < TextEditor.Text.Length
                            If (Char.IsWhiteSpace(CType(TextEditor.Text.Substring(iEndPosition, 1), Char))) Then
                                Exit Do
                            End If
                            iEndPosition += 1
                        Loop
                        TextEditor.Select(iCurrentPosition, iEndPosition - iCurrentPosition)
                    Catch ex As Exception
                    End Try
                End If
                ' The line index is recomputed from the reading position, and the Braille line is
                ' sent only when that line changes and useBraille is set.
                iCurrentVideoLine = TextEditor.GetLineFromCharIndex(iCurrentPosition)
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine
                    If useBraille Then
                        Dim s As String = ""
                        Dim iStart As Integer = TextEditor.GetFirstCharIndexOfCurrentLine()
                        Dim iPos2 As Integer = 0
                        Dim iPos3 As Integer = -1
                        Dim iLen As Integer = -1
                        getCurrentTesto1RowAtScreen(TextEditor, iStart, iCurrentVideoLine, s, iPos2, iPos3, iLen)
                        Application.DoEvents()
                        BrailleOutString(s, Len(s), True, iPos2, iPos3 - iStart, iLen - iStart)
                    End If
                End If
            End If
            ' The finishing test compares iPos + iLenght with autoReadEndPosition without adding
            ' the base offset. With an end of 50, iPos 45 and length 5, it fires. It then polls
            ' sintesi.WaitUntilDone(1) while pumping messages until that returns True, and only
            ' then stops.
            If CInt(iPos) + CInt(iLenght) >= autoReadEndPosition Then
                Do
                    System.Windows.Forms.Application.DoEvents()
                Loop Until sintesi.WaitUntilDone(1) = True
                stopAutoRead()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The stopAutoRead calls elsewhere resolve to this method, since Visual Basic names are
    ''' case-insensitive. It clears auto-read mode and, when useSpeech is on, calls StopSpeech.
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
    ''' Maximizes through statoForm once the form is first shown, and only when bFullScreen is set.
    ''' </summary>
    Private Sub EditorCorpoMessaggio_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If bFullScreen Then
            statoForm.Maximize(Me)
        End If
    End Sub

    ''' <summary>
    ''' Empty handler. Editing feedback comes from KeyUp, KeyPress and OnScriviCarattere instead.
    ''' </summary>
    Private Sub TextEditor_TextChanged(sender As Object, e As EventArgs) Handles TextEditor.TextChanged

    End Sub
End Class
