''' <summary>
''' Asks a yes/no question. Load colours the form with the global colours, puts sLabel in the label
''' and adds gsMsg_Si then gsMsg_No. Shown preselects one of them by defaultOption and announces it.
''' Enter copies the chosen text into sResult, clears escape and closes; Escape sets escape and
''' closes. No DialogResult is set, so callers read sResult and escape after the form closes.
''' </summary>
Public Class SiNo
#Region "Private Attributes"
    Private statoForm As New FormState
#End Region

#Region "Public Attributes"
    Public sLabel As String = ""
    Public sResult As String = ""
    Public escape As Boolean = False
    ''' <summary>
    ''' True preselects row 0 (gsMsg_Si); False preselects row 1 (gsMsg_No).
    ''' </summary>
    Public defaultOption As Boolean = True
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' True until Shown runs; while True, KeyDown and KeyPress swallow keys, so the dialog cannot
    ''' close early.
    ''' </summary>
    Private justLoaded As Boolean = True
#End Region

#Region "Friend Methods"
    Private Sub SiNo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Colora form
        CurrentControlRTB_ReadOnly = Nothing
        CurrentControlRTB = Nothing
        CurrentControlTB = Nothing
        CurrentMe = Nothing
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        ZoomBox1.ForeColor = giColoreTesto
        ZoomBox1.BackColor = giColoreSfondo
        Label1.ForeColor = giColoreTesto
        Label1.BackColor = giColoreSfondo
        ListBox1.ForeColor = giColoreTesto
        ListBox1.BackColor = giColoreSfondo

        ' sLabel is read once here, so it must be set before the form is loaded.
        Label1.Text = sLabel
        ListBox1.Items.Clear()
        ' Adding order fixes row 0 as yes and row 1 as no, which defaultOption relies on.
        ListBox1.Items.Add(gsMsg_Si)
        ListBox1.Items.Add(gsMsg_No)
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' This local shadows the public field, so selection changes never set sResult. Speech gets
        ' only the item, while zoom and braille get the label, a space and the item.
        Dim sResult As String = ListBox1.SelectedItem.ToString
        Dim sToZoom As String = Label1.Text + " " + ListBox1.SelectedItem.ToString
        ZoomBox1.Text = sToZoom
        SayString(sResult, 1)

        BrailleOutString(sToZoom, Len(sToZoom), False, 0, -1, -1)
    End Sub

    Private Sub ListBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox1.KeyPress
        If justLoaded Then
            e.Handled = True
            Exit Sub
        End If

        If e.KeyChar = vbCr Then
            escape = False
            sResult = ListBox1.SelectedItem.ToString
            Me.Close()
            Exit Sub
        End If

        ' Keys other than Enter and Escape are ignored here.
        If e.KeyChar <> ChrW(Keys.Escape) Then Exit Sub
        escape = True
        Me.Close()
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Any key combination with Alt is consumed before normal command-key handling.
        If (keyData And Keys.Alt) <> 0 Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub WriteStringToZoom(ByVal s As String)
        ZoomBox1.Text = s
    End Sub

    Private Sub SiNo_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If justLoaded Then justLoaded = False

        If bFullScreen Then statoForm.Maximize(Me)

        ListBox1.Focus()
        If defaultOption Then
            ListBox1.SetSelected(0, True)
        Else
            ListBox1.SetSelected(1, True)
        End If

        ' Unlike a later selection change, the first announcement also speaks the label.
        Dim sToSpeak As String = Label1.Text + " " + ListBox1.SelectedItem.ToString
        BrailleOutString(sToSpeak, Len(sToSpeak), False, 0, -1, -1)
        SayString(sToSpeak, 1)
        WriteStringToZoom(sToSpeak)
    End Sub

    Private Sub ListBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyDown
        If justLoaded Then e.SuppressKeyPress = True
    End Sub
#End Region
End Class
