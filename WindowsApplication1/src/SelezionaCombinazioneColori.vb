''' <summary>
''' Lets the user choose a colour combination from a list and previews each one in the zoom box.
''' Load fills ListBox1 from stringhe, skipping Nothing entries, selects iElemToSelect or the first
''' row, and announces it by braille and speech. Each selection change asks GetColorsFromCombination
''' for the colours of that row's index and repaints ZoomBox1 with them. Enter stores the row's text
''' and index in sResult and iResult, Escape sets escape, and both close the form. PreviewKeyDown
''' and KeyUp together make the arrow keys wrap between the first and last rows.
''' </summary>
Public Class SelezionaCombinazioneColori
    Dim statoForm As New FormState
    Public sLabel As String = ""
    Public sResult As String = ""
    Public iResult As Integer
    Public stringhe() As String
    Public escape As Boolean = False
    Public iElemToSelect As Integer = 0
    Private iForeColorSelected As System.Drawing.Color
    Private iBackColorSelected As System.Drawing.Color
    Private iEditColorSelected As System.Drawing.Color
    ''' <summary>
    ''' Set by PreviewKeyDown when Down is pressed on the last row and consumed by KeyUp, which then
    ''' jumps to the first row; primoElementoList1 does the same for Up on the first row.
    ''' </summary>
    Private ultimoElementoList1 As Boolean = False
    Private primoElementoList1 As Boolean = False

    Private Sub SelezionaCombinazioneColori_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim numElementi As Integer
        Dim s As String

        ' Indica che nessuna text box è attiva
        CurrentControlRTB_ReadOnly = Nothing
        CurrentControlRTB = Nothing
        CurrentControlTB = Nothing
        CurrentMe = Nothing
        ' Set before the early exits, so a caller sees -1 unless Enter picked a row.
        iResult = -1

        Me.ListBox1.Items.Clear()
        If stringhe Is Nothing Then Exit Sub
        numElementi = stringhe.Length
        If numElementi <= 0 Then Exit Sub

        ' Nothing entries are skipped, so a row's index matches its position in stringhe only when
        ' no earlier entry was Nothing.
        For i = 0 To numElementi - 1
            If Not stringhe(i) Is Nothing Then Me.ListBox1.Items.Add(stringhe(i))
        Next i
        Me.ListBox1.Focus()

        ' An index outside stringhe's range falls back to the first row; e.g. iElemToSelect = 7
        ' with 5 strings selects row 0.
        If iElemToSelect >= 0 And iElemToSelect < numElementi Then
            Me.ListBox1.SetSelected(iElemToSelect, True)
        Else
            Me.ListBox1.SetSelected(0, True)
        End If

        s = Me.Label1.Text & " " & Me.ListBox1.SelectedItem.ToString
        BrailleOutString(s, Len(s), False, 0, -1, -1)
        SayString(s, 1)

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim sCurrentElement As String
        Dim s As String

        ListBox1.AccessibleName = sLabel
        sCurrentElement = ListBox1.SelectedItem.ToString
        s = Me.Label1.Text & " " & sCurrentElement
        SayString(sCurrentElement, 1)
        BrailleOutString(s, Len(s), False, 0, -1, -1)
        ' Runs before WriteStringToZoom because the three fields passed here are the colours it
        ' paints the preview with.
        GetColorsFromCombination(ListBox1.SelectedIndex, _
                                        iForeColorSelected, _
                                        iBackColorSelected, _
                                        iEditColorSelected)
        WriteStringToZoom(s)


    End Sub

    Private Sub ListBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox1.KeyPress

        If e.KeyChar = ChrW(Keys.Enter) Then
            sResult = ListBox1.SelectedItem.ToString
            ' The list index is the same value given to GetColorsFromCombination, so it identifies
            ' the combination.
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
        ZoomBox1.ForeColor = iForeColorSelected
        ZoomBox1.BackColor = iBackColorSelected
        ZoomBox1.Text = s
    End Sub

    Private Sub ListBox1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyUp
        If Me.ListBox1 IsNot Nothing AndAlso Me.ListBox1.Items.Count > 0 Then
            Select Case e.KeyCode

                Case Keys.Down
                    ' With 5 rows, Down on row 4 sets the flag in PreviewKeyDown while the list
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

    Private Sub SelezionaCombinazioneColori_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' When bFullScreen is set, statoForm maximizes the form once it is first shown.
        If bFullScreen Then
            statoForm.Maximize(Me)
        End If
    End Sub
End Class
