''' <summary>
''' Lets the user choose a speech voice from a list and hear each voice as it is selected. Load
''' fills ListBox1 from stringhe, skipping Nothing entries, selects iElemToSelect or the first row,
''' and announces it with the label. Each selection change assigns the voice at the same position in
''' sintesi.GetVoices, applies volume and speed again, and speaks the row in that voice. Braille and
''' zoom output happen whether or not the voice could be set. Enter stores the row's text and index
''' in sResult and iResult, Escape sets escape, and both close the form; PreviewKeyDown and KeyUp
''' make the arrows wrap.
''' </summary>
Public Class SelezionaSintesiInLista

    Dim statoForm As New FormState
    Public sLabel As String = ""
    Public sResult As String = ""
    Public iResult As Integer
    Public stringhe() As String
    Public escape As Boolean = False
    ' Posizione della voce su cui eseguire focus
    Public iElemToSelect As Integer = 0
    ''' <summary>
    ''' Set by PreviewKeyDown when Down is pressed on the last row and consumed by KeyUp, which then
    ''' selects the first row; primoElementoList1 does the same for Up on the first row.
    ''' </summary>
    Private ultimoElementoList1 As Boolean = False
    Private primoElementoList1 As Boolean = False

    Private Sub SelezionaSintesiInLista_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim numElementi As Integer
        Dim s As String

        ' Set before the early exits, so a caller sees -1 unless Enter picked a row.
        iResult = -1
        Label1.Text = sLabel
        ListBox1.Items.Clear()

        If stringhe Is Nothing Then Exit Sub
        numElementi = stringhe.Length
        If numElementi <= 0 Then Exit Sub

        For i = 0 To numElementi - 1
            If Not stringhe(i) Is Nothing Then ListBox1.Items.Add(stringhe(i))
        Next i
        ListBox1.Focus()

        ' Checked against the rows actually added, so an out-of-range value, e.g. 9 with 3 rows,
        ' selects row 0 instead.
        If iElemToSelect >= 0 And iElemToSelect < ListBox1.Items.Count Then
            ListBox1.SetSelected(iElemToSelect, True)
        Else
            ListBox1.SetSelected(0, True)
        End If

        s = Label1.Text & " " & ListBox1.SelectedItem.ToString
        BrailleOutString(s, Len(s), False, 0, -1, -1)
        SayString(s, 1)
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim sCurrentElement As String
        Dim s As String
        Dim bErroreVoce As Boolean

        ' Resetta i TextBox
        CurrentControlRTB_ReadOnly = Nothing
        CurrentControlRTB = Nothing
        CurrentControlTB = Nothing
        CurrentMe = Nothing


        ListBox1.AccessibleName = sLabel
        sCurrentElement = ListBox1.SelectedItem.ToString
        s = Label1.Text & " " & sCurrentElement
        WriteStringToZoom(s)
        BrailleOutString(s, Len(s), False, 0, -1, -1)

        ' Prova a settare la sintesi ed in caso di errore non dice nulla
        bErroreVoce = False
        Try
            ' The row index is used directly as a voice index, so stringhe must list the voices in
            ' the order GetVoices returns them; any exception, such as an index past the last
            ' voice, only suppresses speech for this row.
            sintesi.Voice = sintesi.GetVoices("", "").Item(Me.ListBox1.SelectedIndex)
        Catch ex As Exception
            bErroreVoce = True
        End Try
        If bErroreVoce = False Then
            ' Applied after the voice is assigned and before speaking, so the preview plays at
            ' volumeSintesi and velocitaSintesi.
            Speech.SetVolume(volumeSintesi)
            Speech.SetSpeechSpeed(velocitaSintesi)
            SayString(sCurrentElement, 1)
        End If

    End Sub

    Private Sub ListBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox1.KeyPress

        If e.KeyChar = ChrW(Keys.Enter) Then
            sResult = ListBox1.SelectedItem.ToString
            ' This index is the voice's position in GetVoices, as used when the row was selected.
            iResult = ListBox1.SelectedIndex
            Me.Close()
            Exit Sub

        ElseIf e.KeyChar = ChrW(Keys.Escape) Then
            escape = True
            Me.Close()
            Exit Sub
        End If
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, _
                                               ByVal keyData As System.Windows.Forms.Keys) _
                                               As Boolean
        ' Disabilita il tasto ALT
        If (keyData And Keys.Alt) <> 0 Then
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function

    Private Sub WriteStringToZoom(ByVal s As String)
        ZoomBox1.Text = s
    End Sub

    Private Sub ListBox1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyUp
        If Me.ListBox1 IsNot Nothing AndAlso Me.ListBox1.Items.Count > 0 Then
            Select Case e.KeyCode

                Case Keys.Down
                    ' With 4 rows, Down on row 3 sets the flag in PreviewKeyDown while the list
                    ' cannot move further, and on key release this selects row 0.
                    If Me.ultimoElementoList1 Then
                        Me.ultimoElementoList1 = False
                        Me.ListBox1.SetSelected(0, True)
                    End If

                Case Keys.Up
                    If Me.primoElementoList1 Then
                        Me.primoElementoList1 = False
                        Me.ListBox1.SetSelected(Me.ListBox1.Items.Count - 1, True)
                    End If

            End Select


        End If
    End Sub
    Private Sub ListBox1_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles ListBox1.PreviewKeyDown
        If Me.ListBox1 IsNot Nothing AndAlso Me.ListBox1.Items.Count > 0 Then
            Select Case e.KeyCode

                Case Keys.Down
                    ' Runs before the list moves, so SelectedIndex still shows the row where the
                    ' key was pressed.
                    If Me.ListBox1.SelectedIndex = Me.ListBox1.Items.Count - 1 Then
                        Me.ultimoElementoList1 = True
                    End If

                Case Keys.Up
                    If Me.ListBox1.SelectedIndex = 0 Then
                        Me.primoElementoList1 = True
                    End If

            End Select

        End If
    End Sub

    Private Sub SelezionaSintesiInLista_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' When bFullScreen is set, statoForm maximizes the form once it is first shown.
        If bFullScreen Then
            statoForm.Maximize(Me)
        End If
    End Sub
End Class
