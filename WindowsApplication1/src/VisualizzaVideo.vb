' Plays a single Windows Media Video file in an embedded Windows Media Player control inside a
' form that closes itself when playback ends or Escape is pressed. The caller sets
' sNomeFileDaVisualizzare before showing the form. Load accepts only a .wmv extension and assigns
' it as the player URL. Shown starts playback, and each exit path closes and disposes the player.
Imports System.IO

Public Class VisualizzaVideo
    Dim statoForm As FormState = New FormState

    Private Sub AxWindowsMediaPlayer1_Enter(sender As Object, e As EventArgs) Handles AxWindowsMediaPlayer1.Enter

    End Sub
    Private Sub VisualizzaVideo_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo

        If sNomeFileDaVisualizzare <> "" Then

            ' The extension is lowercased before comparison, so ".WMV" is accepted too; any other
            ' extension clears the URL and closes the form.
            If File.GetFileExtension(sNomeFileDaVisualizzare).ToLower = ".wmv" Then
                Try
                    AxWindowsMediaPlayer1.URL = sNomeFileDaVisualizzare
                Catch ex As Exception
                    Me.Close()
                End Try
            Else
                AxWindowsMediaPlayer1.URL = ""
                Me.Close()
            End If
            Me.Text = gsMsg_LetturaSpazio + sNomeFileDaVisualizzare.ToString
        End If

    End Sub

    Private Sub VisualizzaVideo_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If bFullScreen = True Then statoForm.Maximize(Me)
        Try
            ' Playback starts only when Load set a URL, and player errors here are ignored.
            If AxWindowsMediaPlayer1.URL <> "" Then
                AxWindowsMediaPlayer1.Ctlcontrols.play()

            End If
        Catch ex As Exception

        End Try


    End Sub

    Public sNomeFileDaVisualizzare As String = ""

    ''' <summary>
    ''' Releases the player control when the form closes by any route, including the title bar.
    ''' </summary>
    Private Sub VisualizzaVideo_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            AxWindowsMediaPlayer1.close()
            AxWindowsMediaPlayer1.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub AxWindowsMediaPlayer1_PlayStateChange(sender As Object, e As AxWMPLib._WMPOCXEvents_PlayStateChangeEvent) Handles AxWindowsMediaPlayer1.PlayStateChange
        ' When the media ends, the player is released and the form closes without waiting for a
        ' key.
        If e.newState = WMPLib.WMPPlayState.wmppsMediaEnded Then
            Try
                AxWindowsMediaPlayer1.close()
                AxWindowsMediaPlayer1.Dispose()
            Catch ex As Exception

            End Try
            Me.Close()
        End If
    End Sub

    Private Sub AxWindowsMediaPlayer1_KeyPressEvent(sender As Object, e As AxWMPLib._WMPOCXEvents_KeyPressEvent) Handles AxWindowsMediaPlayer1.KeyPressEvent
        ' The KeyUp handler below checks the same key.
        If e.nKeyAscii = Keys.Escape Then
            Try
                AxWindowsMediaPlayer1.close()
                AxWindowsMediaPlayer1.Dispose()
            Catch ex As Exception

            End Try
            Me.Close()

        End If

    End Sub

    Private Sub AxWindowsMediaPlayer1_KeyUpEvent(sender As Object, e As AxWMPLib._WMPOCXEvents_KeyUpEvent) Handles AxWindowsMediaPlayer1.KeyUpEvent
        If e.nKeyCode = Keys.Escape Then
            Try
                AxWindowsMediaPlayer1.close()
                AxWindowsMediaPlayer1.Dispose()
            Catch ex As Exception

            End Try
            Me.Close()

        End If
    End Sub
End Class
