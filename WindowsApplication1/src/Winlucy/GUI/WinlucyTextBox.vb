' Makes a text box speak and show on a braille display whatever the user's actions reach, with an
' optional label control whose text is placed before the box text. Key, click and focus handlers
' set the text to announce and restart a short single-shot timer. When the timer fires it speaks
' that text, or the character or selection at the caret, then sends label plus text, caret and
' selection to Braille and copies the text into the parent form's zoom box. OnCRMoveCursorTb and
' OnCRDoubleClickTb turn a braille cell position back into a caret position.
Imports System.Speech.Synthesis
Imports System.Speech.Recognition

Namespace Winlucy.GUI
Public Class WinlucyTextbox : Inherits TextBox

    ''' <summary>
    ''' Suffix added to the spoken description when the box gets focus or the user presses Up or
    ''' Down.
    ''' </summary>
    Private controlType As String = " editazione"
    Private iLabel As Control = Nothing
    ''' <summary>
    ''' Pending single-shot timer; AddTimer replaces it, so only the last of several quick events is
    ''' announced.
    ''' </summary>
    Private timerSel As Timer = Nothing
    Private noSpeechNext As Boolean = False
    ''' <summary>
    ''' Text to speak once on the next tick instead of the character at the caret; an empty string
    ''' means none.
    ''' </summary>
    Private yesSpeechNext As String = ""


    ''' <summary>
    ''' Creates an empty label of its own, so iLabel is never Nothing after this constructor.
    ''' </summary>
    Public Sub New()
        Font = New Font("Tahoma", 20, FontStyle.Regular, GraphicsUnit.Point)
        BackColor = Common.giColoreSfondo
        ForeColor = Common.giColoreTesto
        iLabel = New WinlucyLabel
        iLabel.Text = ""
    End Sub

    Public Sub New(ByRef aLabel As WinlucyLabel)
        MyBase.New()
        Font = New Font("Tahoma", 20, FontStyle.Regular, GraphicsUnit.Point)
        BackColor = Common.giColoreSfondo
        ForeColor = Common.giColoreTesto
        iLabel = aLabel
    End Sub

    Private Sub recognizer_SpeechRecognized(ByVal sender As Object, ByVal e As System.Speech.Recognition.SpeechRecognizedEventArgs)
        Me.Text = Me.Text & e.Result.Text & " "
    End Sub

    ''' <summary>
    ''' Turns a braille cell index into a caret position. With label "Nome" (4 chars) and numCR 10,
    ''' iTBPos is 10-4-2 = 4. With numCR 3 it is -3, so the caret goes to 0 and the label is spoken.
    ''' </summary>
    Public Sub OnCRMoveCursorTb(ByVal numCR As Integer)

        Dim iTBPos As Integer = numCR - iLabel.Text.Length - 2

        If iTBPos < 0 Then
            iTBPos = 0
            Speech.SayString(iLabel.Text, 1)
        End If

        Me.Select(iTBPos, 0)
        AddTimer()
    End Sub

    Public Sub OnCRDoubleClickTb(ByVal numCR As Integer)

        Dim iTBPos As Integer = numCR - iLabel.Text.Length - 2

        If iTBPos < 0 Then
            iTBPos = 0
            Speech.SayString(iLabel.Text, 1)
            Me.Select(iTBPos, 0)
        Else
            ' A cell inside the text selects the whole word there instead of only placing the
            ' caret.
            SelectWordAt(iTBPos)
        End If
        AddTimer()
    End Sub

    Public Function SelectCurrentWord() As Boolean
        Return SelectWordAt(SelectionStart)
    End Function

    ''' <summary>
    ''' Expands from index in both directions over letters and apostrophes. In "l'acqua va" with
    ''' index 3, it scans back to 0 and forward to 6, then selects 7 characters. Returns False, with
    ''' the caret at index, when index is on a non-letter.
    ''' </summary>
    Public Function SelectWordAt(ByVal index As Integer) As Boolean

        Dim s As String = Text
        Dim indBegin As Integer

        ' Guards the isLetter calls below, which would read past the string.
        If index < 0 Or index >= s.Length Then
            Return False
        End If

        If Not isLetter(s, index) Then
            Me.Select(index, 0)
            Return False
        End If

        indBegin = index
        Do While indBegin > 0
            If Not isLetter(s, indBegin - 1) Then
                Exit Do
            End If
            indBegin -= 1
        Loop

        Dim indEnd As Integer = index
        Do While indEnd < s.Length - 1
            If Not isLetter(s, indEnd + 1) Then
                Exit Do
            End If
            indEnd += 1
        Loop

        Me.Select(indBegin, indEnd - indBegin + 1)
        Return True

    End Function

    Private Function isLetter(ByRef s As String, ByVal indx As Integer) As Boolean
        Return Char.IsLetter(s, indx) OrElse s.Substring(indx, 1) = "'"
    End Function

    ''' <summary>
    ''' Braille positions are one-based and shifted by the label length. With label length 4,
    ''' SelectionStart 2 and SelectionLength 3, the cursor is 7 and the marked range runs from 7 to
    ''' 10. Passing -1 means no range.
    ''' </summary>
    Private Sub UpdateAll()
        Dim s As String = GetTextString(False)
        Dim bcurs As Integer
        If iLabel Is Nothing Then
            bcurs = SelectionStart + 1
        Else
            bcurs = Len(iLabel.Text) + SelectionStart + 1
        End If

        If SelectionLength > 0 Then
            Dim bstart As Integer = SelectionStart
            Dim bend As Integer = SelectionStart + SelectionLength
            Dim lblLen As Integer = If(iLabel Is Nothing, 0, Len(iLabel.Text))
            Braille.BrailleOutString(s, Len(s), True, bcurs, bstart + lblLen + 1, bend + lblLen + 1)
        Else
            Braille.BrailleOutString(s, Len(s), True, bcurs, -1, -1)
        End If
        ' If the parent is not a WinlucyForm, TryCast gives Nothing and the exception is
        ' swallowed.
        Try
            TryCast(Me.Parent, WinlucyForm).ZoomBox1.Text = Me.Text
            TryCast(Me.Parent, WinlucyForm).ZoomBox1.Refresh()
        Catch ex As Exception
            'siccome va in crash con la memo, gestisco l'eccezione
        End Try

    End Sub

    Private Sub AddTimer()
        If Not timerSel Is Nothing Then
            RemoveTimer()
        End If
        timerSel = New Timer
        timerSel.Interval = 50
        AddHandler timerSel.Tick, AddressOf timerTick
        timerSel.Start()
    End Sub

    Private Sub RemoveTimer()
        If Not timerSel Is Nothing Then
            timerSel.Stop()
            RemoveHandler timerSel.Tick, AddressOf timerTick
            timerSel.Dispose()
            timerSel = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The timer is removed first, so each AddTimer produces exactly one tick.
    ''' </summary>
    Private Sub timerTick(ByVal sender As Object, ByVal e As EventArgs)
        RemoveTimer()
        If Not Me.Focused Then
            Return
        End If

        ' Branch order matters: queued text wins over the default of reading the caret character
        ' or the selection.
        If noSpeechNext Then
            noSpeechNext = False
            UpdateAll()
        ElseIf yesSpeechNext <> "" Then
            Speech.SayString(yesSpeechNext, 1)
            yesSpeechNext = ""
            UpdateAll()
        Else
            If SelectionLength = 0 Then
                Dim arg As String = Text
                If SelectionStart >= arg.Length Then
                    ' The caret is at the end of the text, so a fixed word is spoken instead of a
                    ' character.
                    Speech.SayString("vuoto", 1)
                Else
                    Speech.SayString(arg(SelectionStart), 1)
                End If
            Else
                Speech.SayString(SelectedText, 1)
            End If
            UpdateAll()
        End If
    End Sub

    ''' <summary>
    ''' For the two message codes checked, an empty string is spoken before normal processing.
    ''' </summary>
    Public Overrides Function PreProcessMessage(ByRef m As System.Windows.Forms.Message) As Boolean
        If m.Msg = 256 Or m.Msg = 260 Then
            Speech.SayString("", 1)
        End If
        Return (MyBase.PreProcessMessage(m))
    End Function

    Private Sub wTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick
        If Not Me.Focused Then
            Return
        End If
        AddTimer()
    End Sub

    ''' <summary>
    ''' Registers this box in the Common globals and queues its full description for the first tick.
    ''' </summary>
    Private Sub wTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        Global.WindowsApplication1.Common.CurrentMe = Me
        Global.WindowsApplication1.Common.CurrentControlTB = Me
        yesSpeechNext = GetTextString(True)
        AddTimer()
    End Sub

    Private Function GetTextString(withControlType As Boolean) As String
        Dim sResult As String = ""
        If Not iLabel Is Nothing Then
            sResult = iLabel.Text & " " & Text
        Else
            sResult = Text
        End If
        If (withControlType) Then
            sResult += controlType
        End If
        Return sResult
    End Function

    ''' <summary>
    ''' Up and Down are swallowed, so the caret does not move and the whole line is read again.
    ''' </summary>
    Private Sub wTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Up, Keys.Down
                yesSpeechNext = GetTextString(True)
                AddTimer()
                e.Handled = True
                e.SuppressKeyPress = True
            Case Keys.Return, Keys.Home, Keys.Left, Keys.Right, Keys.Delete
                AddTimer()
            Case Keys.Back
                ' KeyDown runs before the deletion, so this captures the character about to be
                ' erased. At the start of the text, getPrevChar returns "" and the tick reads the
                ' caret character instead.
                yesSpeechNext = getPrevChar()
                AddTimer()
            Case Keys.Select, Keys.Print, Keys.Execute, Keys.Snapshot, Keys.Insert
        End Select
    End Sub

    ''' <summary>
    ''' The Menu key opens a list of special symbols. The chosen string is inserted at the caret,
    ''' and the caret is put one position after the insertion point.
    ''' </summary>
    Private Sub TextBox1_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs) Handles MyBase.PreviewKeyDown
        Select Case e.KeyCode
            Case Keys.Menu
                Dim selDialog As New SelezionaStringaInLista

                selDialog.sLabel = Common.gsMsg_InserisciSimboloSpazio
                Dim I As Integer = 0
                For Each c As Char In Common.Elenco_Simboli_speciali
                    ReDim Preserve selDialog.stringhe(I)
                    selDialog.stringhe(I) = Common.Elenco_Simboli_speciali(I)
                    I += 1
                Next
                selDialog.ShowDialog()
                If Not selDialog.escape Then
                    Dim s As String = selDialog.sResult
                    Dim p As Integer = SelectionStart
                    Text = MyBase.Text.Insert(p, s)
                    SelectionStart = p + 1
                    Me.Focus()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Chars(-1) throws when the caret is at 0; the Catch turns that into an empty string.
    ''' </summary>
    Private Function getPrevChar() As String
        Try
            Return Text.Chars(SelectionStart - 1)
        Catch
            Return ""
        End Try
    End Function

    Private Sub wTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Only printable characters, code 32 and above, are queued for speech; control keys are
        ' handled in KeyDown.
        If Asc(e.KeyChar) >= 32 Then
            yesSpeechNext = e.KeyChar
            AddTimer()
        End If
    End Sub

    ''' <summary>
    ''' The label whose text is placed before the box text in speech and braille and sets the offset
    ''' used for cell positions.
    ''' </summary>
    Public Property LabelControl() As Control
        Get
            Return iLabel
        End Get
        Set(ByVal value As Control)
            iLabel = value
        End Set
    End Property

End Class
End Namespace
