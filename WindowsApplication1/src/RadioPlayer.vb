' A keyboard-driven form that plays one file or stream through the Windows Media Player control
' and reports its state to the user through BrailleOutString and SayString. The caller sets
' sNomeRadio, sGenereRadio, sBitRate and sFileToOpen before showing the form. Load copies those
' values into the text boxes, applies the shared colors and starts playback when a file was given.
' PlayMusic and StopMusic keep TextBox4's status word in step with the player, and the key
' handlers read that word back when they announce the state. Volume moves in steps of MINVOL, and
' the Up and Down keys show the new value in TextBox5.
Imports WMPLib

Public Class RadioPlayer
    Public sNomeRadio As String = ""
    Public sGenereRadio As String = ""
    Public sBitRate As String = ""
    Dim statoForm As New FormState
    Private WithEvents Player As New WindowsMediaPlayer
    Public sFileToOpen As String = ""
    Const MINVOL = 10


    Private Sub RadioPlayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Assigning to a WithEvents field reattaches its Handles clauses, so MediaError events
        ' from this new instance still reach Player_MediaError.
        Player = New WindowsMediaPlayer
#Region "parametri"
        CurrentControlRTB_ReadOnly = Nothing : CurrentControlRTB = Nothing : CurrentControlTB = Nothing
        CurrentMe = Nothing
        MediaPlayerNascosto = False
        Label1.Visible = True : Label2.Visible = True : Label3.Visible = True : Label4.Visible = True : Label5.Visible = True
        TextBox1.Visible = True : TextBox2.Visible = True : TextBox3.Visible = True : TextBox4.Visible = True : TextBox5.Visible = True
        Label1.BackColor = giColoreSfondo : Label1.ForeColor = giColoreTesto
        Label2.BackColor = giColoreSfondo : Label2.ForeColor = giColoreTesto
        Label3.BackColor = giColoreSfondo : Label3.ForeColor = giColoreTesto
        Label4.BackColor = giColoreSfondo : Label4.ForeColor = giColoreTesto
        Label5.BackColor = giColoreSfondo : Label5.ForeColor = giColoreTesto
        TextBox1.Text = sNomeRadio : TextBox2.Text = sGenereRadio : TextBox3.Text = sBitRate
        TextBox1.BackColor = giColoreSfondo
        TextBox1.ForeColor = giColoreTesto
        TextBox2.BackColor = giColoreSfondo
        TextBox2.ForeColor = giColoreTesto
        TextBox3.BackColor = giColoreSfondo
        TextBox3.ForeColor = giColoreTesto
        TextBox4.BackColor = giColoreSfondo
        TextBox4.ForeColor = giColoreTesto
        TextBox5.BackColor = giColoreSfondo
        TextBox5.ForeColor = giColoreTesto
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        TextBox4.Text = "Starting"
        ' Shows the player's current volume before any key has changed it.
        TextBox5.Text = Player.settings.volume
        TextBox4.Focus()
        ' The announcement joins the status word and the station name, for example "Starting"
        ' followed by the name.
        Dim inKey As String = TextBox4.Text & " " & sNomeRadio
        BrailleOutString(inKey, Len(inKey))
        SayString(inKey)
#End Region
        ' With no file set, nothing is loaded and the status stays "Starting".
        If sFileToOpen <> "" Then
            Player.URL = sFileToOpen : PlayMusic()
        End If
        Player.enableContextMenu = False
    End Sub
    Private Sub PlayMusic()
        Player.controls.play()
        TextBox4.Text = "Playing"
    End Sub
    Private Sub StopMusic()
        Player.controls.stop()
        TextBox4.Text = "Paused"
    End Sub
    Private Sub SetVolume(ByVal v As Integer)
        Player.settings.volume = v
    End Sub
    Private Function GetVolume() As Integer
        Return Player.settings.volume
    End Function

    ''' <summary>
    ''' Adds MINVOL only while the volume is below 100, so 90 becomes 100 and 100 stays at 100.
    ''' </summary>
    Private Sub VolumeUp()
        Dim v As Integer = Player.settings.volume
        If v < 100 Then v += MINVOL
        Player.settings.volume = v
    End Sub
    ''' <summary>
    ''' Subtracts MINVOL only while the volume is above 0, so 10 becomes 0 and 0 stays at 0.
    ''' </summary>
    Private Sub VolumeDown()
        Dim v As Integer = Player.settings.volume
        If v > 0 Then v -= MINVOL
        Player.settings.volume = v
    End Sub
    Private Sub Player_MediaError(ByVal pMediaObject As Object) Handles Player.MediaError
        Dim msgErrore As New Messaggio : With msgErrore
            .sLabel = "Errore nel Media Player. Premi Invio."
        End With
        msgErrore.ShowDialog()
        Me.Close()
    End Sub

    ''' <summary>
    ''' This handler runs for keys on the form and on TextBox4, but these letter keys do not refresh
    ''' TextBox5.
    ''' </summary>
    Private Sub RadioPlayer_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown, TextBox4.PreviewKeyDown
        Select Case e.KeyCode
            Case Keys.N
                VolumeDown()
            Case Keys.M
                VolumeUp()
            Case Keys.X
                PlayMusic()
            Case Keys.C
                StopMusic()
        End Select
    End Sub

    Private Sub RadioPlayer_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Moves the form to the shared mpx, mpy position every time it is activated.
        Me.SetDesktopLocation(mpx, mpy)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Any key combination that includes Alt is reported as handled, so it never reaches the
        ' form's normal key processing.
        If (keyData And Keys.Alt) <> False Then Return True
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub RadioPlayer_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Maximizes through FormState only after the form is shown, and only when bFullScreen is
        ' set.
        If bFullScreen Then statoForm.Maximize(Me)
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        ' Enter or Space toggles playback: if the player is playing it stops, otherwise it starts,
        ' and then the new status is announced.
        If e.KeyChar = Chr(Keys.Enter) Or e.KeyChar = Chr(Keys.Space) Then
            If Player.playState = WMPPlayState.wmppsPlaying Then
                StopMusic()
                TextBox4.Focus()
                Dim inKey As String = TextBox4.Text & " " & sNomeRadio
                BrailleOutString(inKey, Len(inKey))
                SayString(inKey)
            Else
                PlayMusic()
                TextBox4.Focus()
                Dim inKey As String = TextBox4.Text & " " & sNomeRadio
                BrailleOutString(inKey, Len(inKey))
                SayString(inKey)
            End If
        ElseIf e.KeyChar = Chr(Keys.Escape) Then
            ' A first Escape only stops playback; when the player is not playing, Escape closes
            ' the player and the form.
            If Player.playState = WMPPlayState.wmppsPlaying Then
                StopMusic()
                TextBox4.Focus()
                Dim inKey As String = TextBox4.Text & " " & sNomeRadio
                BrailleOutString(inKey, Len(inKey))
                SayString(inKey)
            Else
                StopMusic()
                Player.close()
                Me.Close()
                MyBase.Dispose()
            End If
        End If
    End Sub

    Private Sub TextBox4_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles TextBox4.PreviewKeyDown
        Select Case e.KeyCode
            Case Keys.Up
                VolumeUp()
                ' Refreshed after each step so the box matches the player's setting.
                TextBox5.Text = Player.settings.volume
            Case Keys.Down
                ' Steps down only while the volume is above MINVOL, so from 20 it goes to 10 and
                ' then stops there.
                If Player.settings.volume > MINVOL Then VolumeDown() : TextBox5.Text = Player.settings.volume
        End Select
    End Sub

End Class
