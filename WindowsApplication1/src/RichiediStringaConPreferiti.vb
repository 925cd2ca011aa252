' Implements a dialog that asks for one line of text in a combo box preloaded with the strings in
' sListaPreferiti, and echoes caret moves, edits and selections to Braille, speech and a zoom box.
' The prompt in Label1 and the combo text are handled as one combined string: label, a space, then
' text. Caret and selection offsets are therefore shifted by the label length plus one before they
' reach Braille.BrailleOutString. Callers set sLabel, stringaDefault, sListaPreferiti and
' gotoStartText before showing the form, and Load copies them into the controls. Enter or Escape
' stores the text in sStringa and closes the form, and Escape also sets escape. RubCompare orders
' PERSONA_RUBRICA records.
Imports System.Runtime.InteropServices

Public Class RichiediStringaConPreferiti
    Inherits Winlucy.GUI.WinlucyForm
    ''' <summary>
    ''' Used here only on Shown, to maximize the form when bFullScreen is set.
    ''' </summary>
    Private statoForm As FormState = New FormState

    Public sStringa As String = ""
    Public escape As Boolean = False
    ''' <summary>
    ''' previousCar and currentCar hold the characters before and at the caret, or Chr(0) when there
    ''' is none. KeyUp and OnCRMoveCursorCb refresh them, and Backspace and Delete speak them.
    ''' </summary>
    Dim previousCar As Char = Chr(0)
    Dim currentCar As Char = Chr(0)
    Public sLabel As String = ""
    Public stringaDefault As String
    Public gotoStartText As Boolean = False
    Dim sSelectedText As String = ""
    ''' <summary>
    ''' Holds the last selection already handled, so speech fires only when the selection actually
    ''' changes and repeated key-ups over the same selection stay silent.
    ''' </summary>
    Dim sSelectedTextOld As String = ""
    Public sListaPreferiti() As String = Nothing

#Region "ComboBox1"
    ''' <summary>
    ''' Places the caret from numCR, which is treated as one more than an index into the combined
    ''' label-plus-text string. Positions that fall on the label or the separating space are
    ''' ignored.
    ''' </summary>
    Public Sub OnCRMoveCursorCb(numCR As Integer)


        Dim inizioRiga As Integer = Label1.Text.Length + 1
        Dim cursore As Integer = numCR - 1
        Dim stringa As String = ""
        stringa = Label1.Text.ToString + " " + ComboBox1.Text.ToString

        Dim fineRiga As Integer = stringa.Length - 1

        If cursore >= inizioRiga And cursore <= fineRiga Then
            ' Example: Label1 "Nome" gives inizioRiga 5, and text "abc" gives "Nome abc". With
            ' numCR 7, cursore is 6, inside 5..7, and SelectionStart becomes 7-5-1 = 1, which is
            ' 'b'.
            ComboBox1.SelectionStart() = numCR - inizioRiga - 1
            ComboBox1.SelectionLength = 0
            Braille.BrailleOutString(stringa, Len(stringa), True, numCR - 1)
            Dim numCar As Integer = ComboBox1.SelectionStart
            If numCar > 0 And numCar < ComboBox1.Text.Length Then
                SetPreviousCar(ComboBox1.Text.Substring(numCar - 1, 1))
            Else
                SetPreviousCar(Chr(0))
            End If
            ' The character under the caret is announced; Chr(0) is passed when the caret sits
            ' past the last character.
            If numCar >= 0 And numCar < ComboBox1.Text.Length Then
                SetCurrentCar(ComboBox1.Text.Substring(numCar, 1))
            Else
                SetCurrentCar(Chr(0))
            End If
            Speech.SayCar(currentCar)
        End If
    End Sub

    ''' <summary>
    ''' Selects the whole word under the position numCR, using the same offset mapping as
    ''' OnCRMoveCursorCb. The Braille cursor is placed at the word end and its selection range is
    ''' marked.
    ''' </summary>
    Public Sub OnCRDoubleClickCb(numCR As Integer)


        Dim inizioRiga As Integer = Label1.Text.Length + 1
        Dim cursore As Integer = numCR - 1
        Dim stringa As String = ""
        stringa = Label1.Text.ToString + " " + ComboBox1.Text.ToString

        Dim fineRiga As Integer = stringa.Length - 1

        If cursore >= inizioRiga And cursore <= fineRiga Then
            ComboBox1.SelectionStart() = numCR - inizioRiga - 1
            Dim testo As String = ComboBox1.Text
            Dim numCar As Integer = ComboBox1.SelectionStart
            Dim numWord As Integer = numCar
            ' Walks left to the word start and right to the word end. Example: in "ab cd" with the
            ' caret at 4 ('d'), numCar moves back to 3 and numWord stays 4, so Select(3, 2) picks
            ' "cd".
            If numCar < testo.Length AndAlso Not Char.IsWhiteSpace(testo(numCar)) Then
                Do While numCar > 0 AndAlso Not Char.IsWhiteSpace(testo(numCar - 1))
                    numCar -= 1
                Loop
                Do While numWord < testo.Length - 1 AndAlso Not Char.IsWhiteSpace(testo(numWord + 1))
                    numWord += 1
                Loop
            Else
                ' On whitespace or past the end, numWord ends below numCar, so nothing is selected
                ' or spoken.
                numWord = numCar - 1
            End If
            If numWord >= numCar Then
                ComboBox1.Select(numCar, numWord - numCar + 1)

                Braille.BrailleOutString(stringa, Len(stringa), True, inizioRiga + numWord, inizioRiga + numCar, inizioRiga + numWord)

                sSelectedText = ComboBox1.SelectedText.ToString
                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText
                    If sSelectedText <> "" Then
                        Speech.SayString(sSelectedText + Common.gsMsg_SpazioSelezionato)
                    Else
                        Speech.SayString(gsMsg_NienteSelezionato)
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Inserts c at the caret and moves the caret one place past it, then refreshes Braille and the
    ''' zoom box. It speaks c only when echoCarattere is on.
    ''' </summary>
    Public Sub OnScriviCarattere(c As String)

        Dim w As String = Label1.Text + " " + ComboBox1.Text

        Dim nn As Integer = 0
        nn = ComboBox1.SelectionStart

        ComboBox1.Text = ComboBox1.Text.Insert(nn, c)
        ComboBox1.SelectionStart = nn + 1
        w = Label1.Text + " " + ComboBox1.Text

        ' Caret index in the combined string. Example: label length 4 and SelectionStart 2 give 7.
        nn = Len(Label1.Text) + ComboBox1.SelectionStart + 1
        Braille.BrailleOutString(w, Len(w), True, nn)


        If echoCarattere Then
            Speech.SayCar(c)
        End If
        WriteStringToZoom(w)
    End Sub

#End Region

    Public Function GetLabel() As String
        Return Label1.Text.ToString
    End Function

    Public Function GetText() As String
        Return ComboBox1.Text.ToString
    End Function

    Public Sub SetTextSelectionStart(n As Integer)
        If n >= 0 And n <= ComboBox1.Text.Length Then
            ComboBox1.SelectionStart = n
        End If
    End Sub

    Public Function GetTextSelectionStart() As Integer
        Return ComboBox1.SelectionStart
    End Function

    ''' <summary>
    ''' Clears the shared current-control globals, then fills the controls from the public fields.
    ''' The whole default text is announced and shown once.
    ''' </summary>
    Private Sub RichiediStringa_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If sListaPreferiti IsNot Nothing Then
            For Each preferito As String In sListaPreferiti
                ComboBox1.Items.Add(preferito)
            Next
        End If
        CurrentControlRTB_ReadOnly = Nothing
        CurrentControlRTB = Nothing
        CurrentControlTB = Nothing
        CurrentControlCB = Nothing
        CurrentMe = Nothing

        Label1.Text = sLabel
        ComboBox1.AccessibleName = sLabel
        ComboBox1.Text = stringaDefault
        ComboBox1.SelectAll()
        ' Marking the full default text as the already-handled selection stops the first KeyUp
        ' from reading it again.
        sSelectedTextOld = ComboBox1.Text
        sSelectedText = ComboBox1.Text

        Dim stringa As String = Label1.Text + " " + ComboBox1.Text
        Dim nn As Integer
        If gotoStartText = True Then
            ComboBox1.Select(0, 0)
            System.Windows.Forms.SendKeys.SendWait("{HOME}")
            nn = 0
        Else
            ' Places the Braille cursor just after the text. Example: "Nome" and "abc" give 4+3+1
            ' = 8, the length of "Nome abc".
            nn = Len(Label1.Text) + Len(ComboBox1.Text) + 1
        End If
        Braille.BrailleOutString(stringa, Len(stringa), True, nn)
        Speech.SayString(stringa)
        WriteStringToZoom(stringa)
        ComboBox1.Focus()
    End Sub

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

    Private Sub ComboBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles ComboBox1.KeyUp

        ' Mid is 1-based, so Mid(text, numCar, 1) is the character before the caret and Mid(text,
        ' numCar + 1, 1) the one at it.
        Dim numCar As Integer = ComboBox1.SelectionStart
        If numCar > 0 And numCar <= ComboBox1.Text.Length Then
            SetPreviousCar(Mid(ComboBox1.Text.ToString, numCar, 1))
        Else
            SetPreviousCar(Chr(0))
        End If
        If numCar >= 0 And numCar <= ComboBox1.Text.Length Then
            SetCurrentCar(Mid(ComboBox1.Text.ToString, numCar + 1, 1))
        Else
            SetCurrentCar(Chr(0))
        End If

        Dim stringa As String = Label1.Text + " " + ComboBox1.Text
        Dim nn As Integer = Len(Label1.Text) + ComboBox1.SelectionStart + 1
        Dim selectionStart As Integer = -1
        Dim selectionEnd As Integer = -1

        ' Selection bounds are shifted by the label length plus one so they index the combined
        ' string sent to Braille.
        If ComboBox1.SelectionLength > 0 Then
            selectionStart = ComboBox1.SelectionStart
            selectionEnd = ComboBox1.SelectionStart + ComboBox1.SelectionLength()
            Braille.BrailleOutString(stringa, Len(stringa), True, nn, selectionStart + Len(Label1.Text) + 1, selectionEnd + Len(Label1.Text) + 1)
        Else
            Braille.BrailleOutString(stringa, Len(stringa), True, nn)
        End If
        WriteStringToZoom(stringa)

        sSelectedText = ComboBox1.SelectedText.ToString
        If sSelectedText <> sSelectedTextOld Then
            sSelectedTextOld = sSelectedText
            If sSelectedText <> "" Then
                Speech.SayString(sSelectedText + Common.gsMsg_SpazioSelezionato)
            End If
        Else
            ' When the selection is unchanged, a navigation or Delete key is answered by speaking
            ' the character at the caret. Home and End read the whole prompt and text.
            Select Case e.KeyCode
                Case Keys.Delete
                    If currentCar <> "" Then Speech.SayCar(currentCar)
                Case Keys.Up, Keys.Down
                    If ComboBox1.SelectionStart < ComboBox1.Text.Length Then Speech.SayCar(ComboBox1.Text(ComboBox1.SelectionStart))
                Case Keys.End
                    Speech.SayString(stringa)
                Case Keys.Home
                    Speech.SayString(stringa)
                Case Keys.Left, Keys.Right
                    If ComboBox1.SelectionStart < ComboBox1.Text.Length Then Speech.SayCar(ComboBox1.Text(ComboBox1.SelectionStart))

            End Select
        End If
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        ' On Backspace, previousCar still holds the character left of the caret from the last
        ' KeyUp, which is the one being erased.
        If e.KeyChar.ToString = ChrW(Keys.Back) Then
            If previousCar <> "" Then
                Speech.SayCar(previousCar)
            End If
        Else
            If e.KeyChar = ChrW(Keys.Enter) Then
                sStringa = ComboBox1.Text
                Me.Close()
            ElseIf e.KeyChar = ChrW(Keys.Escape) Then
                escape = True
                sStringa = ComboBox1.Text
                Me.Close()
            End If
            If echoCarattere Then
                Speech.SayCar(e.KeyChar)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any key combination containing Alt is reported as handled and never reaches base processing.
    ''' The Alt key itself still raises PreviewKeyDown on the combo.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Dim bValue As Boolean = False
        If (keyData And Keys.Alt) <> 0 Then
            bValue = True
        Else
            bValue = MyBase.ProcessCmdKey(msg, keyData)
        End If
        Return bValue

    End Function

    Private Sub WriteStringToZoom(ByVal s As String)
        ZoomBox1.Text = s
    End Sub

    Private Sub RichiediStringa_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown

    End Sub

    ''' <summary>
    ''' Pressing Alt alone (Keys.Menu) opens a SelezionaStringaInLista picker filled from
    ''' Elenco_Simboli_speciali. Unless it was escaped, the chosen string is inserted at the caret.
    ''' </summary>
    Private Sub ComboBox1_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles ComboBox1.PreviewKeyDown
        Select Case e.KeyCode
            Case Keys.Menu
                Dim f As SelezionaStringaInLista = New SelezionaStringaInLista
                f.sLabel = gsMsg_InserisciSimboloSpazio
                Dim i As Integer = 0
                For Each c As String In Elenco_Simboli_speciali
                    ' The array grows by one slot per item so f.stringhe ends with exactly as many
                    ' entries as the list.
                    ReDim Preserve f.stringhe(i)
                    f.stringhe(i) = Elenco_Simboli_speciali(i)
                    i = i + 1
                Next

                f.ShowDialog()
                If f.escape = False Then
                    Dim s As String = f.sResult
                    Dim nn As Integer = ComboBox1.SelectionStart
                    ComboBox1.Text = ComboBox1.Text.Insert(nn, s)
                    ComboBox1.SelectionStart = nn + 1
                    ComboBox1.Focus()
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Enter and GotFocus publish this combo and form in CurrentControlCB and CurrentMe, while the
    ''' combo has focus.
    ''' </summary>
    Private Sub ComboBox1_Enter(sender As Object, e As EventArgs) Handles ComboBox1.Enter
        CurrentControlCB = ComboBox1
        CurrentMe = Me
    End Sub

    Private Sub ComboBox1_GotFocus(sender As Object, e As EventArgs) Handles ComboBox1.GotFocus
        CurrentControlCB = ComboBox1
        CurrentMe = Me
    End Sub

    ''' <summary>
    ''' LostFocus and Leave clear both globals again, matching the reset done in Load.
    ''' </summary>
    Private Sub ComboBox1_LostFocus(sender As Object, e As EventArgs) Handles ComboBox1.LostFocus
        CurrentControlCB = Nothing
        CurrentMe = Nothing
    End Sub

    Private Sub ComboBox1_Leave(sender As Object, e As EventArgs) Handles ComboBox1.Leave
        CurrentControlCB = Nothing
        CurrentMe = Nothing
    End Sub

    Private Sub RichiediStringaConPreferiti_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If bFullScreen Then statoForm.Maximize(Me)
    End Sub

End Class

    ''' <summary>
    ''' Orders PERSONA_RUBRICA records by cognome, then by nome, ignoring case in both comparisons.
    ''' If either argument is Nothing it returns 0, treating the pair as equal.
    ''' </summary>
    Friend Class RubCompare : Implements IComparer
    Public Function Compare(ByVal xApp As Object, ByVal yApp As Object) _
    As Integer Implements IComparer.Compare
        If xApp IsNot Nothing Then
            Dim p1 = DirectCast(xApp, PERSONA_RUBRICA)
            Dim c1 = p1.cognome
            If yApp IsNot Nothing Then
                Dim p2 = DirectCast(yApp, PERSONA_RUBRICA)
                Dim c2 = p2.cognome
                Dim i As Integer = String.Compare(c1, c2, True)
                If i = 0 Then
                    Dim n1 = p1.nome
                    Dim n2 = p2.nome
                    Return String.Compare(n1, n2, True)
                Else
                    Return i
                End If

            End If
        End If
        Return 0
    End Function

End Class
