''' <summary>
''' Lets the user pick one string from a list the caller supplies in public fields (stringhe,
''' sLabel, iElemToSelect, the look flags), which must be set before the form is shown because Load
''' and Shown read them. Shown fills the list and selects the starting item. Every selection is
''' echoed to the zoom box, speech and braille. Enter stores the choice in sResult and iResult and
''' sets DialogResult OK, and Escape sets escape and DialogResult Cancel. The justLoaded flag blocks
''' keys until Shown has run. Up and Down wrap at the ends through flags that PreviewKeyDown sets
''' and KeyUp consumes.
''' </summary>
Public Class SelezionaStringaInLista

#Region "Private Attributes"

    ''' <summary>
    ''' Set only by ActiveLogoLega and read in Shown, where it puts a centred copy of the LogoLega
    ''' resource behind the form.
    ''' </summary>
    Private bShowImmagineBackgroundPresentazioneLega As Boolean = False
    ''' <summary>
    ''' Stays True until Shown runs; while True, KeyDown suppresses keys and KeyPress swallows them,
    ''' so Enter or Escape cannot close the form before the list is filled.
    ''' </summary>
    Private justLoaded As Boolean = True
    Private statoForm As New FormState
#End Region

#Region "Public Attributes"
    Public bMostraBordo As Boolean = True
    Public sLabel As String = ""
    Public sResult As String = ""
    ''' <summary>
    ''' Shown sets this to -1 and only Enter changes it, so -1 after closing means nothing was
    ''' confirmed.
    ''' </summary>
    Public iResult As Integer
    ''' <summary>
    ''' Nothing entries are skipped when the list is filled, so iResult counts list rows, not array
    ''' slots: with {"a", Nothing, "c"}, choosing "c" gives iResult 1.
    ''' </summary>
    Public stringhe() As String

    ''' <summary>
    ''' Only Escape sets this; nothing in this class sets it back to False.
    ''' </summary>
    Public escape As Boolean = False
    ''' <summary>
    ''' An index outside the filled list falls back to the first row.
    ''' </summary>
    Public iElemToSelect As Integer = 0
    Public bTrasparente As Boolean = False
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Set by PreviewKeyDown when Down is pressed on the last row or Up on the first row, and
    ''' cleared by KeyUp when it wraps the selection.
    ''' </summary>
    Private ultimoElementoList1 As Boolean = False
    Private primoElementoList1 As Boolean = False

#End Region

#Region "Public Methods"
    'Aggiunta versione con icona
    Public Sub ActiveLogoLega()
        ' Takes effect only if called before the form is shown, because the flag is read in Shown.
        bShowImmagineBackgroundPresentazioneLega = True
    End Sub
#End Region

#Region "Friend Methods"
    Private Sub SelezionaStringaInLista_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' bTrasparente chooses between an opaque window and a half-transparent one at 0.5 opacity.
        If bTrasparente = False Then
            Me.AllowTransparency = False
            Me.Opacity = 100
        Else
            Me.AllowTransparency = True
            Me.Opacity = 0.5
        End If

        If bMostraBordo = False Then
            Me.ListBox1.BorderStyle = BorderStyle.None
            Me.ZoomBox1.BorderStyle = BorderStyle.None
        Else
            Me.ListBox1.BorderStyle = BorderStyle.Fixed3D
            Me.ZoomBox1.BorderStyle = BorderStyle.Fixed3D
        End If

        CurrentControlRTB_ReadOnly = Nothing
        CurrentControlRTB = Nothing
        CurrentControlTB = Nothing
        CurrentMe = Nothing

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Try
            ListBox1.AccessibleName = sLabel
            ' This local shadows the public sResult field, so moving through the list never
            ' changes Me.sResult; only Enter does.
            Dim sResult As String = ListBox1.SelectedItem.ToString
            ' The zoom box shows the label and the item on two lines. Speech gets the item with
            ' line breaks turned into spaces. Braille gets the label, a space and the item: label
            ' "Team" with item "A_B" gives zoom "Team", line break, "A B".
            WriteStringToZoom(Label1.Text + vbCrLf + sResult)
            sResult = sResult.Replace(vbCrLf, " ")
            SayString(sResult.ToString, 1)
            Dim sToBraille As String = Label1.Text + " " + sResult
            BrailleOutString(sToBraille, Len(sToBraille), False, 0, -1, -1)

            CurrentControlRTB_ReadOnly = Nothing
            CurrentControlRTB = Nothing
            CurrentControlTB = Nothing
            CurrentMe = Nothing
        Catch ex As Exception
            ' If no row is selected, SelectedItem is Nothing; the exception that follows is only
            ' logged.
            Log("Error" + ex.Message + " " + ex.StackTrace.ToString)
        End Try

    End Sub

    Private Sub ListBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox1.KeyPress
        If justLoaded Then
            e.Handled = True
            Exit Sub
        End If

        If e.KeyChar = vbCr Then
            ' Text and index are read from the current row, and setting DialogResult closes the
            ' form when it is shown as a dialog.
            Me.sResult = ListBox1.SelectedItem.ToString
            Me.iResult = ListBox1.SelectedIndex

            Me.DialogResult = Windows.Forms.DialogResult.OK
            e.Handled = True
        Else
            If e.KeyChar = ChrW(Keys.Escape) Then
                escape = True
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                e.Handled = True
            End If
        End If
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Any key combination with Alt is consumed here, so it never reaches the form's normal
        ' command-key handling.
        If (keyData And Keys.Alt) <> 0 Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub WriteStringToZoom(ByVal s As String)
        ZoomBox1.Text = s.Replace("_", " ")
    End Sub

    Private Sub ListBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyUp
        If ListBox1 Is Nothing Then Exit Sub
        If ListBox1.Items.Count = 0 Then Exit Sub

        ' The list does not move past its ends, so the selection is still on the edge row at
        ' KeyUp. With 3 rows on row 0, Up sets the flag in PreviewKeyDown and KeyUp then selects
        ' row 2.
        Select Case e.KeyCode
            Case Keys.Up
                If Not primoElementoList1 Then Exit Sub
                primoElementoList1 = False
                ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
            Case Keys.Down
                If Not ultimoElementoList1 Then Exit Sub
                ultimoElementoList1 = False
                ListBox1.SetSelected(0, True)
        End Select
    End Sub

    Private Sub ListBox1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles ListBox1.PreviewKeyDown
        If ListBox1 Is Nothing Then Exit Sub
        If ListBox1.Items.Count = 0 Then Exit Sub

        Select Case e.KeyCode
            Case Keys.Up
                If ListBox1.SelectedIndex <> 0 Then Exit Sub
                primoElementoList1 = True
            Case Keys.Down
                If ListBox1.SelectedIndex <> ListBox1.Items.Count - 1 Then Exit Sub
                ultimoElementoList1 = True
        End Select
    End Sub

    Private Sub SelezionaStringaInLista_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            If justLoaded Then justLoaded = False

            If bFullScreen Then statoForm.Maximize(Me)

            'Aggiunta versione con icona
            If bShowImmagineBackgroundPresentazioneLega Then
                Dim bitmap As Bitmap
                Try
                    Me.BackgroundImageLayout = ImageLayout.Center
                    ' The resource image is disposed at the end of Using, so a separate Bitmap
                    ' copy is kept as the background; if loading fails, the form simply has no
                    ' background image.
                    Using logoRes As Image = My.Resources.LogoLega
                        bitmap = New Bitmap(logoRes)
                    End Using
                    Me.BackgroundImage = bitmap
                Catch ex As Exception
                    'Do nothing
                End Try
            End If

            Me.iResult = -1
            Me.Label1.Text = Me.sLabel
            Me.ListBox1.Items.Clear()
            If Not Me.stringhe Is Nothing Then
                Dim nStringhe As Integer = Me.stringhe.Length
                If nStringhe > 0 Then
                    Dim i As Integer
                    For i = 0 To nStringhe - 1
                        If Me.stringhe(i) IsNot Nothing Then
                            Me.ListBox1.Items.Add(Me.stringhe(i))
                        End If
                    Next
                    Me.ListBox1.Focus()
                    ' If every entry was Nothing the list is empty, SetSelected(0) throws, and the
                    ' outer Catch only logs it.
                    If Me.iElemToSelect >= 0 And Me.iElemToSelect < Me.ListBox1.Items.Count Then
                        Me.ListBox1.SetSelected(Me.iElemToSelect, True)
                    Else
                        Me.ListBox1.SetSelected(0, True)
                    End If
                    Dim buf As String = Me.ListBox1.SelectedItem.ToString
                    WriteStringToZoom(Label1.Text + vbCrLf + buf)
                    buf = buf.Replace(vbCrLf, " ")
                    Dim s As String = Me.Label1.Text + " " + buf
                    ' Announces the label together with the starting item.
                    SayString(s, 1)
                    BrailleOutString(s, Len(s), False, 0, -1, -1)
                End If
            End If
        Catch ex As Exception
            Log("Error" + ex.Message + " " + ex.StackTrace.ToString)
        End Try
    End Sub

    Private Sub ListBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyDown
        ' Together with the KeyPress check, this stops keys that arrive before Shown.
        If justLoaded Then e.SuppressKeyPress = True
    End Sub

#End Region

End Class
