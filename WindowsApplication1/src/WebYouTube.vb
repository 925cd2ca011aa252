' Plays YouTube search results in an embedded Windows Media Player control, controlled from a
' keyboard hook instead of the player's own buttons. When the form is shown, it asks for search
' text with RichiestaCosaRicerca and runs RicercaInYouTube until a search ends with a video
' playing. RicercaInYouTube fills parallel arrays of titles and ids, lets the user pick one
' through SelectNameAmongResults, and passes the id to playVideo, which resolves a stream URL or
' builds a playlist. Key-up events adjust volume, seek and pause, and left Alt opens a command
' menu. The dialog flags make the hook ignore keys while a modal dialog is open.
Imports System.Windows.Forms
Imports TalteVan
Imports TalteVan.WebYouTube
Public Class WebYouTube
    Inherits Winlucy.GUI.WinlucyForm
    ''' <summary>
    ''' Holds the last search text. RichiestaCosaRicerca sets it, and RicercaInYouTube's not-found
    ''' message reuses it.
    ''' </summary>
    Private sCosa As String = ""
    Private source As String = ""
    ''' <summary>
    ''' Records whether the player was full screen before the Alt menu turned full screen off, so
    ''' PlayPause can restore it. Stop clears it.
    ''' </summary>
    Private wasFullScreen As Object = False
    ''' <summary>
    ''' Titles and ids are built from the same result list in the same order, so index i of one
    ''' matches index i of the other. SelectNameAmongResults relies on this to turn the chosen index
    ''' into an id.
    ''' </summary>
    Private elencoNomi() As String = Nothing
    Private elencoNomiUrlDest() As String = Nothing
    ''' <summary>
    ''' Index last chosen in the results list, used to preselect it when the list reopens. -1 means
    ''' none, and a new search from the menu resets it.
    ''' </summary>
    Private iElementSelected As Integer = -1
    ''' <summary>
    ''' True only after playVideo has loaded a playlist. It adds next/previous to the menu and lets
    ''' item changes append further pages.
    ''' </summary>
    Private inPlayList As Object = False
    ''' <summary>
    ''' While True, the next Escape key-up is swallowed once instead of closing the form. It starts
    ''' True and is set again when the Alt menu is left with Escape.
    ''' </summary>
    Private skipnextesc As Object = True
    Private sPlaylistUrl As String
    ''' <summary>
    ''' False while a search or video load is in progress, True once it finishes.
    ''' </summary>
    Private caricamentoCompletato As Boolean = False
    ''' <summary>
    ''' These three flags are True only while the matching modal dialog is open. kbHook_KeyUp
    ''' ignores every key while any of them is set.
    ''' </summary>
    Private menuOpened As Boolean = False
    Private ricercaOpened As Boolean = False
    Private elencoRisultatiOpened As Boolean = False
    ''' <summary>
    ''' Starts at 1 for a new playlist and grows by 5 for each extra page fetched. playlistToken
    ''' holds the next page's token and is Nothing for single videos.
    ''' </summary>
    Private playlistStart As Object = 1
    Private playlistToken As String = Nothing
    Public WithEvents kbHook As New KeyboardHook
    Private statoForm As New FormState
    ''' <summary>
    ''' Disposed and recreated each time the Alt menu opens, so no entries from an earlier menu
    ''' carry over.
    ''' </summary>
    Private dSelezionaStringaInLista1 As New SelezionaStringaInLista
    Private videoURL As String

    Private Sub kbHook_KeyUp(ByVal Key As Keys) Handles kbHook.KeyUp
        ' The empty branch drops all keys while a dialog is open or while playback runs hidden in
        ' the background.
        If menuOpened Or ricercaOpened Or elencoRisultatiOpened Or YoutubeNascosto Then

        Else
            Dim l As Integer = 0
            Select Case Key
                Case Keys.Up
                    ' Arrow keys and Space do nothing until the player panel is visible, that is,
                    ' until a video has been chosen.
                    If Not panBrowser.Visible Then Exit Sub
                    VolumeUp()
                Case Keys.Down
                    If Not panBrowser.Visible Then Exit Sub
                    VolumeDown()
                Case Keys.Left
                    If Not panBrowser.Visible Then Exit Sub
                    Rew()
                Case Keys.Right
                    If Not panBrowser.Visible Then Exit Sub
                    Ffw()
                Case Keys.Space
                    If Not panBrowser.Visible Then Exit Sub
                    PlayPause()
                Case Keys.Escape
                    If skipnextesc Then
                        skipnextesc = False
                        Exit Sub
                    Else
                        Me.Close()
                        Me.Dispose()
                    End If
                Case Keys.LMenu
                    ' Full screen is turned off so the menu dialog can be seen, and the previous
                    ' state is saved for PlayPause.
                    wasFullScreen = wmPlayer.fullScreen
                    wmPlayer.fullScreen = False
                    dSelezionaStringaInLista1.Dispose()
                    dSelezionaStringaInLista1 = New SelezionaStringaInLista
                    dSelezionaStringaInLista1.sLabel = gsMsg_SelezionaSpazio
                    l = 0
                    For Each s In Common.Elenco_Menu_Internet_YouTube
                        ReDim Preserve dSelezionaStringaInLista1.stringhe(l)
                        dSelezionaStringaInLista1.stringhe(l) = s
                        l += 1
                    Next
                    ' Next and previous are inserted at positions 3 and 4. A menu A,B,C,D becomes
                    ' A,B,C,Next,Prev,D.
                    If inPlayList = True Then
                        Dim sList As System.Collections.Generic.List(Of String) = dSelezionaStringaInLista1.stringhe.ToList
                        sList.Insert(3, gsMenu_MPBranoSucc)
                        sList.Insert(4, gsMenu_MPBranoPrec)
                        dSelezionaStringaInLista1.stringhe = sList.ToArray
                    End If
                    menuOpened = True
                    dSelezionaStringaInLista1.ShowDialog()
                    menuOpened = False
                    ' Leaving the menu with Escape arms skipnextesc, so that Escape key-up is not
                    ' also taken as a request to close the player.
                    If dSelezionaStringaInLista1.escape Then
                        skipnextesc = True
                        Exit Sub
                    End If
                    Dim sScelta = dSelezionaStringaInLista1.sResult
                    Select Case sScelta
                        Case gsMenu_MPPlayPausa
                            PlayPause()
                        Case gsMenu_MPStop
                            wmPlayer.Ctlcontrols.stop()
                            wasFullScreen = False
                        Case gsMenu_MPSkipFW
                            Ffw()
                        Case gsMenu_MPSkipBW
                            Rew()
                        Case gsMenu_MPBranoPrec
                            wmPlayer.Ctlcontrols.previous()
                        Case gsMenu_MPBranoSucc
                            wmPlayer.Ctlcontrols.next()
                        ' Background playback hides the form and sets YoutubeNascosto. That flag
                        ' mutes the key handler, stops PlayStateChange from forcing full screen,
                        ' and keeps the hook alive in FormClosing.
                        Case gsMenu_RiproduciInSottof
                            wmPlayer.fullScreen = False
                            YoutubeNascosto = True
                            wmPlayer.Ctlcontrols.play()
                            Me.Visible = False
                            ' Mono leaves the owner disabled when a modal dialog is hidden.
                            If Me.Owner IsNot Nothing Then Me.Owner.Enabled = True
                        Case gsMenu_MPAbbassaVol
                            VolumeDown()
                        Case gsMenu_MPAlzaVol
                            VolumeUp()
                        Case gsMenu_NuovaRicerca
                            ' Repeats the prompt until a search starts playback. Cancelling the
                            ' prompt shows a message and closes the form.
                            iElementSelected = -1
                            Do
                                If Not RichiestaCosaRicerca() Then
                                    Dim dMsg As New Messaggio
                                    dMsg.sLabel = gsMsg_RicercaAnnullata
                                    dMsg.ShowDialog()
                                    Me.Close()
                                    Me.Dispose()
                                    Exit Sub
                                End If
                            Loop While Not RicercaInYouTube(sCosa)

                        ' Reopens the existing results without searching again, then plays the
                        ' choice just as RicercaInYouTube does.
                        Case gsMenu_ElencoRisultati
                            Dim dUrdDest As String = ""
                            SelectNameAmongResults(dUrdDest)
                            Me.videoURL = dUrdDest
                            Log("SelectNameAmongResults ok")
                            If dUrdDest <> "" Then
                                Me.caricamentoCompletato = False
                                wmPlayer.Ctlcontrols.stop()
                                Me.playVideo(dUrdDest)
                                Me.caricamentoCompletato = True
                                Me.panBrowser.Visible = True
                            End If
                        Case gsMenu_Esci
                            Me.Close()
                            Me.Dispose()
                    End Select
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Steps the volume by 10, for example 80 to 90 to 100. At 100 or more it is written back
    ''' unchanged.
    ''' </summary>
    Private Sub VolumeUp()
        Dim iVol As Integer = wmPlayer.settings.volume
        If iVol < 100 Then iVol += 10
        wmPlayer.settings.volume = iVol
    End Sub

    ''' <summary>
    ''' Steps the volume down by 10, for example 80 to 70. At 0 it is written back unchanged.
    ''' </summary>
    Private Sub VolumeDown()

        Dim iVol As Integer = wmPlayer.settings.volume
        If iVol > 0 Then iVol -= 10
        wmPlayer.settings.volume = iVol

    End Sub

    ''' <summary>
    ''' Jumps forward 2% of the media length. For a 300 s video at 100 s, the step is 6 and the
    ''' target 106 s. A target past the end leaves the position unchanged.
    ''' </summary>
    Private Sub Ffw()
        Dim duration = wmPlayer.currentMedia.duration
        Dim iDuration As Integer = duration * 2 / 100
        iDuration = wmPlayer.Ctlcontrols.currentPosition + iDuration
        If iDuration <= duration Then
            wmPlayer.Ctlcontrols.currentPosition = iDuration
        End If
    End Sub

    ''' <summary>
    ''' Jumps back 1.5% of the length. For 300 s, 4.5 converts to the Integer 4, so from 100 s the
    ''' target is 96 s. A target of 0 or less is ignored, so near the start nothing moves.
    ''' </summary>
    Private Sub Rew()
        Dim iDuration As Integer = wmPlayer.currentMedia.duration * 1.5 / 100
        iDuration = wmPlayer.Ctlcontrols.currentPosition - iDuration
        If iDuration > 0 Then
            wmPlayer.Ctlcontrols.currentPosition = iDuration
        End If
    End Sub

    ''' <summary>
    ''' Toggles on the current play state. Resuming also restores full screen if it was on before
    ''' the Alt menu.
    ''' </summary>
    Private Sub PlayPause()
        If wmPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then
            wmPlayer.Ctlcontrols.pause()
        Else
            wmPlayer.Ctlcontrols.play()
            If wasFullScreen Then
                wmPlayer.fullScreen = True
            End If
        End If
    End Sub


    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' The player fills the panel, and its built-in controls are hidden because keys drive it.
        Me.wmPlayer.Dock = DockStyle.Fill
        wmPlayer.uiMode = "none"
        wmPlayer.settings.volume = 80
        panBrowser.Controls.Add(wmPlayer)

    End Sub

    Private Sub WebYouTube_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        ' Stays hidden until a video starts; the arrow keys and Space check this visibility.
        panBrowser.Visible = False

    End Sub


    ''' <summary>
    ''' Clears the dialog flags. The hook is released only when the form is not hidden for
    ''' background playback.
    ''' </summary>
    Private Sub WebYouTube_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        menuOpened = False
        ricercaOpened = False
        elencoRisultatiOpened = False
        If Not YoutubeNascosto Then
            kbHook.unHook()
            kbHook = Nothing
            statoForm = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Mono raises Shown inside ShowDialog before its message loop runs, where the Dispose of the
    ''' handler below ends WinLucy; as in .NET, it is raised from the loop.
    ''' </summary>
    Protected Overrides Sub OnShown(e As EventArgs)
        ' Posting the base call through BeginInvoke makes Shown handlers run from the message
        ' queue, not directly inside ShowDialog.
        BeginInvoke(New MethodInvoker(Sub() MyBase.OnShown(e)))
    End Sub

    ''' <summary>
    ''' Maximizes the form if requested, then runs the prompt and search loop. Any exception is
    ''' logged, shown with its stack trace, and closes the form.
    ''' </summary>
    Private Sub WebYouTube_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim dMsg As New Messaggio
        Try
            If bFullScreen = True Then
                statoForm.Maximize(Me)
            End If
            Dim dMsg2 As New Messaggio
            Do
                If Not RichiestaCosaRicerca() Then
                    dMsg2.sLabel = gsMsg_RicercaAnnullata
                    dMsg2.ShowDialog()
                    Me.Close()
                    Me.Dispose()
                    Exit Sub
                End If
            Loop While Not RicercaInYouTube(sCosa)
        Catch ex As Exception
            Log(ex.StackTrace.ToString)
            dMsg.sLabel = gsMsg_ErroreSpazio & ex.Message & ex.StackTrace.ToString
            dMsg.ShowDialog()
            Me.Close()
            Me.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Richiede la stringa da cercare in YouTube
    ''' </summary>
    ''' <returns>True se ok, false se annullato</returns>
    ''' <remarks></remarks>
    Private Function RichiestaCosaRicerca() As Boolean
        sCosa = ""

        Dim dMsg As New Messaggio
        Dim dCosa As RichiediStringaConPreferiti
        ' Asks again after empty input. Escape returns False, and non-empty text returns True with
        ' sCosa set.
        Do
            dCosa = New RichiediStringaConPreferiti
            dCosa.sLabel = gsMsg_CosaCerchi
            If sCosa <> "" Then
                dCosa.stringaDefault = sCosa
            End If

            ricercaOpened = True

            dCosa.ShowDialog()

            ricercaOpened = False
            If (dCosa.escape) Then
                Return False
            End If
            sCosa = dCosa.sStringa
            If sCosa <> "" Then
                Return True
            End If


            dMsg.sLabel = gsMsg_StringaVuotaNonValida
            dMsg.ShowDialog()
        Loop

    End Function


    ''' <summary>
    ''' Ricerca la stringa "s" in youtube
    ''' </summary>
    ''' <param name="s">La Stringa da cercare</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RicercaInYouTube(s As String) As Boolean

        Log("RicercaInYouTube")

        ' Previous results are cleared so a failed search leaves no stale list behind.
        elencoNomi = Nothing
        elencoNomiUrlDest = Nothing


        Try
            Dim sMsgCaricare = gsMsg_CaricamentoInCorso
            ' Loading is announced through both speech and braille before the network call.
            Speech.SayString(sMsgCaricare, 1)
            Braille.BrailleOutString(sMsgCaricare, Len(sMsgCaricare), False, 0, -1, -1)
            caricamentoCompletato = False
            ' Asks the service for up to 100 results.
            Dim youtubelist = YouTubeService.searchInYoutube(s, 100)
            Dim bIsNothing As Boolean = False
            If IsNothing(youtubelist) Then
                bIsNothing = True
            End If
            If Not bIsNothing Then
                Me.elencoNomi = (From t In youtubelist Select t.Title).ToArray
                Me.elencoNomiUrlDest = (From t In youtubelist Select t.Id).ToArray
            End If
            caricamentoCompletato = True
            ' No list, or an empty one, shows not-found and returns False, so the caller's loop
            ' asks for new text.
            If bIsNothing OrElse elencoNomi.Length = 0 Then
                Dim dRicerca As New Messaggio
                dRicerca.sLabel = sCosa & " " & gsMsg_NonTrovato
                dRicerca.ShowDialog()
                Return False
            End If
            Log("IsThereAnyResults true")

            Dim dUrdDest As String = ""
            SelectNameAmongResults(dUrdDest)
            Me.videoURL = dUrdDest
            Log("SelectNameAmongResults ok")
            ' True only when a video was chosen and its load started. Escape in the list returns
            ' False, which sends the caller back to the prompt.
            If dUrdDest <> "" Then
                Speech.SayString(sMsgCaricare, 1)
                Braille.BrailleOutString(sMsgCaricare, Len(sMsgCaricare), False, 0, -1, -1)
                caricamentoCompletato = False
                wmPlayer.Ctlcontrols.stop()
                Me.playVideo(dUrdDest)
                caricamentoCompletato = True
                Me.panBrowser.Visible = True
                Return True
            End If
            Return False
        Catch ex As Exception
            Log(ex.StackTrace.ToString)
            Dim dMsg As New Messaggio
            dMsg.sLabel = ex.Message & ex.StackTrace.ToString
            dMsg.ShowDialog()
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Returns the chosen id through destUrl. It is "" on escape, no results or missing ids. On an
    ''' exception, destUrl is left as the caller passed it and the error is only logged.
    ''' </summary>
    Public Sub SelectNameAmongResults(ByRef destUrl As String)
        Try

            Dim dSeleziona As New SelezionaStringaInLista
            dSeleziona.sLabel = gsMsg_SelezionaSpazio
            Dim i = 0
            For i = 0 To elencoNomi.Length - 1
                ReDim Preserve dSeleziona.stringhe(i)
                dSeleziona.stringhe(i) = elencoNomi(i)
            Next
            If elencoNomi.Length > 0 Then
                ' Preselects the previously chosen index when it is in range.
                If iElementSelected <> -1 And iElementSelected < elencoNomi.Length - 1 Then
                    dSeleziona.iElemToSelect = iElementSelected
                End If
                elencoRisultatiOpened = True
                dSeleziona.ShowDialog()
                elencoRisultatiOpened = False
                If dSeleziona.escape Then
                    destUrl = ""
                    dSeleziona.Dispose()
                    Exit Sub
                End If
                Dim stringaScelta = dSeleziona.sResult
                Dim iScelto = dSeleziona.iResult
                iElementSelected = iScelto
                If elencoNomiUrlDest IsNot Nothing Then
                    ' The chosen index is looked up in the id array built in the same order as the
                    ' titles.
                    destUrl = elencoNomiUrlDest(dSeleziona.iResult)
                Else
                    destUrl = ""
                End If
                dSeleziona.Dispose()
            Else
                destUrl = ""
            End If
        Catch ex As Exception
            Log(ex.StackTrace.ToString)
        End Try
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' Any key combination with Alt is reported as handled, so the form itself does no Alt
        ' processing. Left Alt reaches the hook's menu instead.
        If keyData And Keys.Alt Then
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function

    Private Sub wmPlayer_PlayStateChange(sender As Object, e As AxWMPLib._WMPOCXEvents_PlayStateChangeEvent) Handles wmPlayer.PlayStateChange
        ' Each switch to Playing forces full screen unless playback is hidden in the background.
        If (e.newState = WMPLib.WMPPlayState.wmppsPlaying And Not YoutubeNascosto) Then
            wmPlayer.fullScreen = True
        End If

    End Sub


    Private Sub wmPlayer_CurrentItemChange(sender As Object, e As AxWMPLib._WMPOCXEvents_CurrentItemChangeEvent) Handles wmPlayer.CurrentItemChange
        ' In playlist mode, each item change may append the next page of videos.
        If inPlayList Then
            populatePlaylist()
        End If
    End Sub

    ''' <summary>
    ''' Runs only when the current media is the last playlist item and a next-page token exists. It
    ''' fetches that page with the saved playlist id and token, resolves each video id to a stream
    ''' URL one at a time, and appends them in order. Errors are only logged.
    ''' </summary>
    Private Async Sub populatePlaylist()

        Dim sList As IEnumerable(Of String) = Nothing
        Dim playlist = wmPlayer.currentPlaylist

        Dim lastIndex As Integer = wmPlayer.currentPlaylist.count - 1
        Dim last = wmPlayer.currentPlaylist.Item(lastIndex)
        Try
            If wmPlayer.currentMedia.isIdentical(last) And playlistToken IsNot Nothing Then
                Dim videoListPage As PlayListPageResult = YouTubeService.getPlaylistVideos(sPlaylistUrl, Me.playlistToken)
                playlistStart += 5
                Me.playlistToken = videoListPage.nexttoken
                sList = (From t In videoListPage.pageVideos Select t.Id)
            End If
            If sList IsNot Nothing Then
                For Each s As String In sList
                    Dim realurl = Await YouTubeService.getVideoinfos(s)
                    playlist.appendItem(wmPlayer.newMedia(realurl))
                Next
            End If
        Catch ex As Exception
            Log(ex.StackTrace.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' An id starting with the "playlist|" marker is treated as a playlist. Its first page is
    ''' fetched with an empty token, each video is resolved in order into a new playlist, and that
    ''' playlist becomes current. Because this is an Async Sub, callers continue as soon as the
    ''' first Await yields.
    ''' </summary>
    Private Async Sub playVideo(ByVal sUrlDest As String)

        If sUrlDest.Contains("playlist|") Then
            Try
                Dim videoListPage As PlayListPageResult = YouTubeService.getPlaylistVideos(sUrlDest.Replace("playlist|", ""), "")
                Dim sList As IEnumerable(Of String)
                sUrlDest = sUrlDest.Replace("playlist|", "")
                playlistStart = 1
                Me.playlistToken = videoListPage.nexttoken
                Me.sPlaylistUrl = sUrlDest.Clone()
                sList = (From t In videoListPage.pageVideos Select t.Id)
                Dim playlist = wmPlayer.playlistCollection.newPlaylist("temp")
                For Each s As String In sList
                    Dim realurl = Await YouTubeService.getVideoinfos(s)
                    playlist.appendItem(wmPlayer.newMedia(realurl))
                Next
                wmPlayer.currentPlaylist = (playlist)
                inPlayList = True
            Catch ex As Exception
                Log(ex.StackTrace.ToString)
                Dim dMsg As New Messaggio
                dMsg.sLabel = ex.Message & ex.StackTrace.ToString
                dMsg.ShowDialog()
            End Try
        Else
            ' A single video clears the token, so populatePlaylist will not fetch pages for it.
            Me.playlistToken = Nothing
            Dim url As Object = Nothing
            Try
                ' Resolves the video id to a playable stream URL before it is handed to the
                ' player.
                url = Await YouTubeService.getVideoinfos(sUrlDest)
            Catch ex As Exception
                Dim dMsg As New Messaggio
                dMsg.sLabel = ex.Message & ex.StackTrace.ToString
                dMsg.ShowDialog()
            End Try
            wmPlayer.URL = url
            inPlayList = False
        End If

    End Sub


End Class
