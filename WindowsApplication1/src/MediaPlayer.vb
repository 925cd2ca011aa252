' Plays audio files through a windowless Windows Media Player object, either every matching file
' under the music folder, one given file, or a radio source shown with station details, and
' reports the current item and progress through speech and Braille. Load fills ListaMusica and
' files in the same order and sets the first URL, and the keyboard handlers then drive PlayMusic,
' PauseMusic, StopMusic, NextSong and PreviousSong through the shared CurrentPlaying index. Timer1
' refreshes progress every 500 ms, PlayStateChange advances to the next file when one ends, and
' TimerListen pauses playback after the configured listening time.
Imports WMPLib
Imports WindowsApplication1.Winlucy.GUI

Public Class MediaPlayer
    Inherits WinlucyForm

    ''' <summary>
    ''' Public so the caller can set them before the form is shown; Load reads them to pick between
    ''' the radio layout and the track-list layout.
    ''' </summary>
    Public bRadioMode As Boolean = False, sNomeRadio As String = "", sGenereRadio As String = "", sBitRate As String = ""

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Used only by Shown to maximize the form when full-screen mode is on.
    ''' </summary>
    Private statoForm As FormState = New FormState()

    ''' <summary>
    ''' Windowless player object owned by this form.
    ''' </summary>
    Private WithEvents Player As WindowsMediaPlayer = New WindowsMediaPlayerClass
    ''' <summary>
    ''' Full paths, filled in Load by the folder scan or with the one given file. Their order
    ''' matches ListaMusica, so a list index picks the same track here.
    ''' </summary>
    Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of System.String)
    Dim titles As List(Of String) = New List(Of String)()

    ''' <summary>
    ''' Index into files of the track loaded in Player; next, previous and end-of-track all wrap it
    ''' within 0 to files.Count - 1.
    ''' </summary>
    Dim CurrentPlaying As Integer = 0
    Dim PreviouslyPlaying As Integer = 0
    ''' <summary>
    ''' inMenu is True while the Alt menu dialog is open, so updatePlayer stops writing progress to
    ''' Braille. nBrani counts the tracks Load adds to the list.
    ''' </summary>
    Dim inMenu As Boolean = False, nBrani As Integer = 0

    ''' <summary>
    ''' When not empty, Load lists and plays only this path instead of scanning the music folder.
    ''' </summary>
    Public sFileToOpen As String = ""

    Dim bCaricato As Boolean = False

    Private Sub MediaPlayer_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Mono raises Load again when the player hidden for background play is shown again; .NET
        ' raises it once, at the first show, so the track playing and its list are kept.
        If bCaricato Then Exit Sub
        bCaricato = True
        ' Clears the shared references to the previously focused control, so no other form's text
        ' control is treated as current while the player is up.
        Common.CurrentControlRTB_ReadOnly = Nothing
        Common.CurrentControlRTB = Nothing
        Common.CurrentControlTB = Nothing
        Common.CurrentMe = Nothing
        ' Marks the player as visible; updatePlayer only writes progress while this flag is False.
        Common.MediaPlayerNascosto = False

        ' Radio mode hides the track list and progress controls and shows five label/box pairs for
        ' station name, genre, bit rate, play state and volume.
        If bRadioMode Then

            ListaMusica.Visible = False
            TrackPosition.Visible = False
            TxtProgress.Visible = False
            ZoomBox1.Visible = False

            Label1.Visible = True
            Label2.Visible = True
            Label3.Visible = True
            Label4.Visible = True
            Label5.Visible = True
            TextBox1.Visible = True
            TextBox2.Visible = True
            TextBox3.Visible = True
            TextBox4.Visible = True
            TextBox5.Visible = True
            TextBox1.Text = sNomeRadio
            TextBox2.Text = sGenereRadio
            TextBox3.Text = sBitRate
        Else

            ListaMusica.Visible = True
            TrackPosition.Visible = True
            TxtProgress.Visible = True
            ZoomBox1.Visible = True

            Label1.Visible = False
            Label2.Visible = False
            Label3.Visible = False
            Label4.Visible = False
            Label5.Visible = False
            TextBox1.Visible = False
            TextBox2.Visible = False
            TextBox3.Visible = False
            TextBox4.Visible = False
            TextBox4.Visible = False
            TextBox5.Visible = False
        End If

        Me.ListaMusica.Items.Clear()

        ' A given file becomes a one-item list, so files(0) and list index 0 both refer to it.
        If sFileToOpen <> "" Then
            Me.ListaMusica.Items.Add(IO.Path.GetFileName(sFileToOpen))
            files = New System.Collections.ObjectModel.ReadOnlyCollection(Of System.String)({sFileToOpen})
            nBrani += 1
        Else
            ' If the configured music folder is gone, the default folder is used, created and
            ' saved to the folders settings before it is scanned.
            If IO.Directory.Exists(gsCartellaMusica) = False Then
                gsCartellaMusica = CARTELLA_MUSICA_DEFAULT
                Call File.CreateFolder(gsCartellaMusica)
                Call Common.SaveFoldersSettings(NOMEFILE_FOLDER_SETTINGS)
            End If
            ' Recursive scan for the listed extensions; each returned path is added to the list by
            ' its file name, so index i in the list and in files is the same track.
            files = FileIO.FileSystem.GetFiles(gsCartellaMusica, FileIO.SearchOption.SearchAllSubDirectories, "*.mp3", "*.wma", "*.wav", "*.wpl", "*.mp4", "*.cda")
            For Each elemento As String In files
                Me.ListaMusica.Items.Add(FileIO.FileSystem.GetName(elemento))
                nBrani += 1
            Next
        End If

        ' With no tracks there is nothing to load, so the form reports it and closes before any
        ' URL is set.
        If nBrani = 0 Then
            Dim mes As New Messaggio()
            mes.sLabel = gsMsg_NessunBrano
            Call mes.ShowDialog()
            Me.Close()
            Exit Sub
        End If

        Dim msg As String

        If bRadioMode Then
            TextBox4.Text = "Playing"
            TextBox5.Text = Player.settings.volume
            TextBox4.Focus()
            msg = TextBox4.Text + " " + sNomeRadio
            Call Braille.BrailleOutString(msg, Len(msg))
            Call Speech.SayString(msg, 1)
        Else
            ListaMusica.Focus()
            ' Selecting item 0 also raises SelectedIndexChanged, which announces the item once
            ' more.
            ListaMusica.SetSelected(0, True)
            msg = ListaMusica.SelectedItem.ToString
            Call Braille.BrailleOutString(msg, Len(msg))
            Call Speech.SayString(msg, 1)
        End If

        ' A single file starts on its own through autoStart, while a folder list only loads its
        ' first file and waits for the user to press play.
        If sFileToOpen <> "" Then
            Player.settings.autoStart = True
            Player.URL = sFileToOpen
        Else
            Player.settings.autoStart = False
            Player.URL = files(0)
        End If

        Player.enableContextMenu = False

        ' Drives updatePlayer twice a second to refresh the track bar and progress text.
        With Timer1
            .Interval = 500
            .Start()
            .Enabled = True
        End With

    End Sub

    ''' <summary>
    ''' Stops and releases the player so no sound continues once the form is gone.
    ''' </summary>
    Private Sub MediaPlayer_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Call StopMusic()
        Player.close()
    End Sub

    Private Sub MediaPlayer_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    Dim secondiTrascorsi As Integer = 0

    Private Sub StartTimerListen()
        ' A listening time of -1 disables the timer; otherwise the seconds counter restarts from 0
        ' at each start.
        If gi_ListenTime <> -1 Then
            With TimerListen
                .Interval = 1000
                .Start()
                .Enabled = True
                secondiTrascorsi = 0
            End With
        End If
    End Sub

    Private Sub StopTimerListen()
        If TimerListen.Enabled Then
            With TimerListen
                .Stop()
                .Enabled = False
            End With
        End If
    End Sub

    ''' <summary>
    ''' Plays the track at the first selected list index, so it relies on the list and files sharing
    ''' one order and on an item being selected.
    ''' </summary>
    Private Sub PlayMusic()
        GUIMode("Play")
        PreviouslyPlaying = CurrentPlaying
        CurrentPlaying = ListaMusica.SelectedIndices(0)
        Player.URL = files(CurrentPlaying)
        Call updatePlayer()
        Player.controls.play()
        StartTimerListen()
    End Sub

    ''' <summary>
    ''' Stops the listening timer first so a stopped track is not paused later by TimerListen.
    ''' </summary>
    Private Sub StopMusic()
        StopTimerListen()
        Player.controls.stop()
        GUIMode("Stopped")
    End Sub

    ''' <summary>
    ''' Toggles playback: from paused it resumes and restarts the listening count, and from any
    ''' other state it pauses and stops the count.
    ''' </summary>
    Private Sub PauseMusic()
        If Player.playState = WMPPlayState.wmppsPaused Then
            StartTimerListen()
            GUIMode("Play")
        Else
            StopTimerListen()
            GUIMode("Paused")
        End If
    End Sub

    Private Sub PreviousSong()
        StopMusic()
        PreviouslyPlaying = CurrentPlaying
        CurrentPlaying -= 1
        ' Wraps backwards: with 5 files, stepping back from index 0 gives 4.
        If (CurrentPlaying < 0) Then CurrentPlaying = files.Count - 1
        Player.URL = files(CurrentPlaying)
        Player.controls.play()
        StartTimerListen()
        Call updatePlayer()
        ' Moving the selection to the new track also announces it through SelectedIndexChanged.
        ListaMusica.SetSelected(CurrentPlaying, True)
    End Sub

    Private Sub NextSong()
        StopMusic()
        PreviouslyPlaying = CurrentPlaying
        ' Wraps forwards: with 5 files, (4 + 1) Mod 5 gives 0.
        CurrentPlaying = (CurrentPlaying + 1) Mod files.Count
        Player.URL = files(CurrentPlaying)
        Player.controls.play()
        StartTimerListen()
        updatePlayer()
        ListaMusica.SetSelected(CurrentPlaying, True)
    End Sub

    ''' <summary>
    ''' Only Play and Paused act on the player; Stopped does nothing here because StopMusic has
    ''' already stopped it.
    ''' </summary>
    Private Sub GUIMode(ByRef sGuiMode As System.String)

        Select Case (sGuiMode)
            Case "Play"
                Player.controls.play()
            Case "Paused"
                Player.controls.pause()
            Case "Stopped"

        End Select

    End Sub

    Private Sub SetVolume(v As Integer)
        Player.settings.volume = v
    End Sub

    Private Function GetVolume() As Integer
        Return Player.settings.volume
    End Function

    ''' <summary>
    ''' Step used for each volume change, the volume while the Alt menu is open, and the floor for
    ''' the Down key in the status box.
    ''' </summary>
    Const MINVOL As Integer = 10

    Private Sub VolumeUp()
        Dim vol As Integer = Player.settings.volume
        ' Adds one step while below 100, so 50 becomes 60.
        If (vol < 100) Then vol = vol + MINVOL
        Player.settings.volume = vol
    End Sub

    Private Sub VolumeDown()
        Dim vol As Integer = Player.settings.volume
        ' Takes one step off while above 0, so 50 becomes 40 and 0 stays 0.
        If (vol > 0) Then vol = vol - MINVOL
        Player.settings.volume = vol
    End Sub

    ''' <summary>
    ''' Any media error ends the session: the user confirms the message and the form closes.
    ''' </summary>
    Private Sub Player_MediaError(pMediaObject As Object) Handles Player.MediaError
        Dim mes As New Messaggio()
        mes.sLabel = "Errore nel Media Player. Premi Invio."
        Call mes.ShowDialog()
        Me.Close()
    End Sub

    Private Sub Player_PlayStateChange(NewState As Integer) Handles Player.PlayStateChange

        Try

            ' Static, so the value lasts across events; it starts False, so the Ready state that
            ' follows Load's first URL with autoStart off does not start playback.
            Static NextAllowed As Boolean = False

            Select (NewState)
                ' At the end of a track the next file is loaded and played, wrapping to the first
                ' after the last, and the list selection follows it.
                Case WMPPlayState.wmppsMediaEnded
                    PreviouslyPlaying = CurrentPlaying
                    CurrentPlaying = (CurrentPlaying + 1) Mod files.Count
                    NextAllowed = False
                    ' Assigning a URL raises further state changes; NextAllowed is False
                    ' meanwhile, and after this point it stays True, so later Ready states start
                    ' playback.
                    Player.URL = files(CurrentPlaying)
                    Player.controls.play()
                    NextAllowed = True
                    Call updatePlayer()
                    ListaMusica.SetSelected(CurrentPlaying, True)
                Case WMPPlayState.wmppsReady
                    If (NextAllowed = True) Then
                        Player.controls.play()
                    End If
            End Select

        Catch ex As Exception
        End Try

    End Sub

    Private Sub updatePlayer()

        Try
            ' Radio mode has no track bar or progress text to update.
            If bRadioMode = True Then Exit Sub
            If Player Is Nothing Then Exit Sub

            ' Update TrackBar
            With TrackPosition
                .Minimum = 0
                ' Duration and position are in seconds and rounded to integers: a 215.6 s track
                ' sets Maximum to 216 and a position of 12.3 s gives 12.
                .Maximum = CInt(Player.currentMedia.duration)
                Dim currentPos As Integer = CInt(Player.controls.currentPosition)
                ' The value is set only inside the bar's range, since the position can be outside
                ' it while media is still loading.
                If currentPos >= .Minimum And currentPos <= .Maximum Then
                    .Value = currentPos
                End If
            End With

            ' Update Text-Progress
            If (Player.currentMedia.durationString <> "00.00" Or Player.controls.currentPositionString <> "00.00") And (Player.currentMedia.durationString <> "" And Player.controls.currentPositionString <> "") Then
                ' Progress text reads position, then duration, for example "01:23 - 03:45".
                TxtProgress.Text = Player.controls.currentPositionString & " - " & Player.currentMedia.durationString
                ' No output while the Alt menu is open or the player is hidden for background
                ' play.
                If inMenu = False And MediaPlayerNascosto = False Then
                    Dim par1 As String = ListaMusica.SelectedItem.ToString
                    ' Pads the track name to a full Braille line so the Zoom text puts the
                    ' progress on its own line below.
                    If Len(par1) < lenRigaBraille Then
                        par1 &= Space(lenRigaBraille - Len(par1))
                    End If
                    Dim mes As String = par1 + " " + vbNewLine + TxtProgress.Text
                    Call WriteStringToZoom(mes)

                    ' With a 40-cell line the name is cut to 26 cells, then one space and a
                    ' 13-character progress such as "01:23 - 03:45" fill exactly 40 cells.
                    mes = Mid(par1, 1, lenRigaBraille - 14) & " " & TxtProgress.Text
                    Call Braille.BrailleOutString(mes, Len(mes))
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdatePlayerTimer(sender As Object, e As EventArgs) Handles Timer1.Tick

        Call updatePlayer()

    End Sub

    Private Sub ListaMusica_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ListaMusica.KeyPress

        ' Enter plays the selected item only when the selection index is inside the list.
        If e.KeyChar = ChrW(Keys.Enter) Then

            If (ListaMusica.Items.Count > 0 AndAlso (ListaMusica.SelectedIndex >= 0 And ListaMusica.SelectedIndex < ListaMusica.Items.Count)) Then
                PlayMusic()
            End If

        ElseIf e.KeyChar = ChrW(Keys.Escape) Then

            ' Escape while playing stops the track and re-announces the selection; Escape in any
            ' other state, paused included, closes the player.
            If (Player.playState = WMPPlayState.wmppsPlaying) Then
                If (ListaMusica.Items.Count > 0 AndAlso (ListaMusica.SelectedIndex >= 0 And ListaMusica.SelectedIndex < ListaMusica.Items.Count)) Then
                    StopMusic()
                    Dim msg As String = ListaMusica.SelectedItem.ToString
                    Call WriteStringToZoom(msg)
                    Call Speech.SayString(msg)
                    Call Braille.BrailleOutString(msg, Len(msg))
                End If
            Else
                Call StopMusic()
                Player.close()
                Me.Close()
                MyBase.Dispose()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs on every selection change, including those made by NextSong, PreviousSong and end of
    ''' track, so each new track is announced.
    ''' </summary>
    Private Sub ListaMusica_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListaMusica.SelectedIndexChanged
        Dim msg As String = ListaMusica.SelectedItem.ToString
        Call WriteStringToZoom(msg)
        Call Speech.SayString(msg)
        Call Braille.BrailleOutString(msg, Len(msg))
    End Sub


    Private Sub WriteStringToZoom(s As String)
    End Sub

    Private Sub MediaPlayer_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

    End Sub

    Private Sub MediaPlayer_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp

    End Sub

    ''' <summary>
    ''' Also handles the list and the status box, so these single-letter shortcuts work whichever control has focus.
    ''' </summary>
    Private Sub MediaPlayer_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown, ListaMusica.PreviewKeyDown, TextBox4.PreviewKeyDown

        ' ListaMusica_PreviewKeyDown and TextBox4_PreviewKeyDown also handle these controls'
        ' events, so both handlers run for a key there.
        Select Case e.KeyCode
            Case Keys.N
                VolumeDown()
            Case Keys.M
                VolumeUp()
            Case Keys.Z
                PreviousSong()
            Case Keys.X
                PlayMusic()
            Case Keys.C
                PauseMusic()
            Case Keys.V
                StopMusic()
            Case Keys.B
                NextSong()
            ' W and Y are caught but do nothing.
            Case Keys.W
            Case Keys.Y
        End Select

    End Sub

    ''' <summary>
    ''' Each activation moves the form to mpx and mpy, the position saved when it was hidden for
    ''' background play, so it comes back where it was.
    ''' </summary>
    Private Sub MediaPlayer_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Call Me.SetDesktopLocation(mpx, mpy)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean

        ' Any key combination that includes Alt is marked handled here, so the base form's
        ' command-key processing never sees it; other keys go on to the base class.
        If ((keyData And Keys.Alt) = Keys.Alt) Then
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If

    End Function

    ''' <summary>
    ''' Set in PreviewKeyDown when Up is pressed on the first item or Down on the last, and read by
    ''' KeyUp to wrap the selection.
    ''' </summary>
    Dim primoElementoListaMusica As Boolean = False, ultimoElementoListaMusica As Boolean = False

    Private Sub ListaMusica_KeyUp(sender As Object, e As KeyEventArgs) Handles ListaMusica.KeyUp

        If ListaMusica Is Nothing Then Exit Sub

        If ListaMusica.Items.Count <= 0 Then Exit Sub

        Select Case e.KeyCode

            Case Keys.Up
                ' With 5 items, Up on index 0 sets the flag in PreviewKeyDown, and KeyUp then
                ' selects index 4, giving wrap-around navigation.
                If primoElementoListaMusica Then
                    primoElementoListaMusica = False
                    ListaMusica.SetSelected(ListaMusica.Items.Count - 1, True)
                End If
            Case Keys.Down
                If ultimoElementoListaMusica Then
                    ultimoElementoListaMusica = False
                    ListaMusica.SetSelected(0, True)
                    Exit Sub
                End If
            Case Else


        End Select


    End Sub


    Private Sub ListaMusica_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles ListaMusica.PreviewKeyDown

        If ListaMusica Is Nothing Then Exit Sub
        If ListaMusica.Items.Count = 0 Then Exit Sub


        ' These keys are read only while the list has items.
        Select Case e.KeyCode
            Case Keys.F1

            ' Space toggles between pause and play.
            Case Keys.Space
                If Player Is Nothing Then Exit Sub
                Call PauseMusic()

            ' Only sets the flag; the wrap itself happens in KeyUp, after the list has handled the
            ' key.
            Case Keys.Up
                If ListaMusica.SelectedIndex = 0 Then
                    primoElementoListaMusica = True
                End If
            Case Keys.Down
                If ListaMusica.SelectedIndex = ListaMusica.Items.Count - 1 Then
                    ultimoElementoListaMusica = True
                End If

            ' F9 to F12 change the speech volume and rate and speak the new value.
            Case Keys.F9
                Speech.AbbassaVolumeSintesi()
                Speech.SayString(gsMsg_Volume & " " & volumeSintesi, 0)

            Case Keys.F10
                Speech.AlzaVolumeSintesi()
                Speech.SayString(gsMsg_Volume & " " & volumeSintesi, 0)

            Case Keys.F11
                Speech.AbbassaVelocitaSintesi()
                Speech.SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)

            Case Keys.F12
                Speech.AlzaVelocitaSintesi()
                Speech.SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)

            ' Control silences speech when speech output is on.
            Case Keys.ControlKey
                If useSpeech = True Then
                    Speech.StopSpeech()
                End If

            Case Keys.Menu

                ' The player volume drops to MINVOL while the menu is read aloud and is put back
                ' before any choice runs.
                Dim VolumeOriginale As Integer = GetVolume()
                SetVolume(MINVOL)
                Dim Sel As New SelezionaStringaInLista()
                Sel.sLabel = gsMsg_SelezionaSpazio
                ' Copies each menu entry into the dialog's array, growing it by one slot per
                ' entry.
                Dim k As Integer = 0
                For Each elemento As String In Elenco_Menu_MediaPlayer
                    ReDim Preserve Sel.stringhe(k)
                    Sel.stringhe(k) = Elenco_Menu_MediaPlayer(k)
                    k += 1
                Next
                ' Set before the modal dialog so updatePlayer does not write progress over the
                ' menu in Braille.
                inMenu = True
                Call Sel.ShowDialog()
                If Sel.escape Then
                    SetVolume(VolumeOriginale)
                    inMenu = False
                    Exit Sub
                End If
                ' Volume is restored before the chosen action, so volume up or down steps from the
                ' original level rather than from MINVOL.
                SetVolume(VolumeOriginale)
                inMenu = False

                Dim msg As String = Sel.sResult

                Select Case msg

                    Case gsMenu_MPBranoPrec : Call PreviousSong()
                    Case gsMenu_MPPlay : Call PlayMusic()
                    Case gsMenu_MPPausa : Call PauseMusic()
                    Case gsMenu_MPStop : Call StopMusic()
                    Case gsMenu_MPBranoSucc : Call NextSong()
                    Case gsMenu_MPAlzaVol : Call VolumeUp()
                    Case gsMenu_MPAbbassaVol : Call VolumeDown()

                    ' Background play saves the position for Activated, flags the player as hidden
                    ' and hides the form while the track keeps playing.
                    Case gsMenu_RiproduciInSottof
                        mpx = Me.Location.X
                        mpy = Me.Location.Y
                        MediaPlayerNascosto = True
                        Me.Visible = False
                        ' Mono leaves the owner disabled when a modal dialog is hidden.
                        If Me.Owner IsNot Nothing Then Me.Owner.Enabled = True

                    ' Exit stops and closes the player before closing the form.
                    Case gsMenu_Esci
                        Call StopMusic()
                        Player.close()
                        Me.Close()
                        MyBase.Dispose()

                End Select

                Exit Sub
        End Select

    End Sub

    Private Sub TimerListen_Tick(sender As Object, e As EventArgs) Handles TimerListen.Tick

        secondiTrascorsi += 1

        ' Counts ticks of one second; with a listening time of 30, the 31st tick calls PauseMusic,
        ' which pauses and stops this timer.
        If secondiTrascorsi = gi_ListenTime + 1 Then
            Call PauseMusic()
        End If
    End Sub

    ''' <summary>
    ''' Maximizes through FormState when the full-screen setting is on.
    ''' </summary>
    Private Sub MediaPlayer_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Common.bFullScreen Then
            statoForm.Maximize(Me)
        End If
    End Sub

    Private Sub TextBox4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox4.KeyPress

        If e.KeyChar = ChrW(Keys.Enter) Or e.KeyChar = ChrW(Keys.Space) Then

            ' In radio mode Enter or Space toggles pause, sets the status box to Pause or Playing
            ' and announces it with the station name.
            If bRadioMode = True Then
                If Player.playState = WMPPlayState.wmppsPlaying Then
                    Call PauseMusic()
                    Dim msg As String
                    TextBox4.Text = "Pause"
                    TextBox4.Focus()
                    msg = TextBox4.Text + " " + sNomeRadio
                    Call Braille.BrailleOutString(msg, Len(msg))
                    Call Speech.SayString(msg, 1)
                Else
                    Call PauseMusic()
                    Dim msg As String
                    TextBox4.Text = "Playing"
                    TextBox4.Focus()
                    msg = TextBox4.Text + " " + sNomeRadio
                    Call Braille.BrailleOutString(msg, Len(msg))
                    Call Speech.SayString(msg, 1)
                End If
            Else
                ' Outside radio mode Enter or Space in the status box plays the selected list
                ' item, as Enter does in the list.
                If ListaMusica.Items.Count > 0 AndAlso (ListaMusica.SelectedIndex >= 0 And ListaMusica.SelectedIndex < ListaMusica.Items.Count) Then
                    PlayMusic()
                End If
            End If

        ElseIf e.KeyChar = ChrW(Keys.Escape) Then
            ' Escape while playing pauses the radio or stops a track, and Escape while not playing
            ' closes the player.
            If Player.playState = WMPPlayState.wmppsPlaying Then
                If bRadioMode Then
                    Call PauseMusic()
                    TextBox4.Text = "Pause"
                    TextBox4.Focus()
                    Dim msg = TextBox4.Text + " " + sNomeRadio
                    Call Braille.BrailleOutString(msg, Len(msg))
                    Call Speech.SayString(msg, 1)
                Else
                    If ListaMusica.Items.Count > 0 AndAlso (ListaMusica.SelectedIndex >= 0 And ListaMusica.SelectedIndex < ListaMusica.Items.Count) Then
                        Call StopMusic()
                        Dim msg As String = ListaMusica.SelectedItem.ToString
                        Call WriteStringToZoom(msg)
                        Call Speech.SayString(msg)
                        Call Braille.BrailleOutString(msg, Len(msg))
                    End If
                End If
            Else
                Call StopMusic()
                Player.close()
                Me.Close()
                MyBase.Dispose()
            End If
        End If

    End Sub

    Private Sub TextBox4_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles TextBox4.PreviewKeyDown
        Select Case e.KeyCode
            Case Keys.Up
                VolumeUp()
                TextBox5.Text = Player.settings.volume
            Case Keys.Down
                ' Down lowers the volume only while it is above MINVOL, so from this box the
                ' lowest value reached is 10; at 20 it goes to 10 and then stays there.
                If Player.settings.volume > MINVOL Then
                    VolumeDown()
                    TextBox5.Text = Player.settings.volume
                End If
        End Select
    End Sub

End Class
