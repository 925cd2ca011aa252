' Plays the chapters of a DaisyFile through a Windows Media Player object, or first lets the user
' pick a book folder. When no chapters are loaded, ListBox1 lists the subfolders of the start path
' and Enter loads the chosen one into the same DaisyFile. With chapters, ListBox1 shows book info
' plus four live status rows and ListBox2 lists chapter titles. The start, stop and pause methods
' share the updating flag as a guard, seek inside the chapter's audio file and restart a 750 ms
' timer that advances chapters and refreshes the status rows. Form-level keys map arrows, page
' keys and space onto seeking, chapter jumps, volume and pause.
Imports System.Diagnostics.CodeAnalysis
Imports System.Threading
Imports WMPLib
Imports System.IO
Imports WindowsApplication1.Winlucy.GUI
Imports WindowsApplication1.Winlucy.Dialogs
Imports WindowsApplication1.Winlucy

Namespace Winlucy.Dialogs
Partial Public Class DaisyPlayer

    ''' <summary>
    ''' Created in the constructor and left Nothing if creation fails; each use of it in this class
    ''' sits inside a Try, so calls on a missing player are swallowed instead of stopping the form.
    ''' </summary>
    Private WithEvents player As WindowsMediaPlayer = Nothing
    Private daisy As DaisyFile = Nothing
    ''' <summary>
    ''' The folder the form was opened on, kept apart from daisy.DaisyPath so DoExit1 can tell a
    ''' book picked from a subfolder from one opened at the start folder, and can put DaisyPath
    ''' back.
    ''' </summary>
    Private path As String = Nothing
    Private book As BookItem = Nothing
    ''' <summary>
    ''' Index into daisy.Chapters of the chapter loaded in the player; the time and title helpers
    ''' read it, and UpdateStatus corrects it from the book time.
    ''' </summary>
    Private chapterIndex As Integer = 0
    ''' <summary>
    ''' Snapshot of player.playState taken by UpdateData; IsPlaying, IsPaused and IsStopped read
    ''' this cached value, while IsMediaPlaying and IsMediaPaused query the player live.
    ''' </summary>
    Private currentState As WMPPlayState = WMPPlayState.wmppsUndefined
    ''' <summary>
    ''' ListBox1 row of the subfolder chosen in folder mode, reselected when DoExit1 returns to the
    ''' folder list.
    ''' </summary>
    Private subdirIndex As Integer = 0
    ''' <summary>
    ''' Set while a start, stop or pause method is working; any of them called while it is set
    ''' returns without doing anything.
    ''' </summary>
    Private updating As Boolean = False

    Public Sub New(ByVal d As DaisyFile, ByVal b As BookItem)
        Me.InitializeComponent()

        Me.daisy = d
        ' With no BookItem a placeholder is built: the author field takes the folder name of
        ' d.DaisyPath and the title gets the "-|-" marker that PopulateDaisy checks to show a
        ' single "Libro:" line instead of author and title.
        If b Is Nothing Then
            b = New BookItem
            b.Autore = New DirectoryInfo(d.DaisyPath).Name
            b.Titolo = "-|-"
        End If
        Me.book = b
        path = daisy.DaisyPath
        Try
            Me.player = New WindowsMediaPlayer()
            ' With autoStart off, assigning URL in the start methods does not begin playback, so
            ' the seek to the chapter start happens before play is called.
            Me.player.settings.autoStart = False
        Catch
            player = Nothing
        End Try

    End Sub

    Private Sub DaisyPlayer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An empty chapter list means no book was loaded at the given path, so the form opens in
        ' folder-picking mode.
        If daisy.Chapters.Count = 0 Then
            PopulateFolder()
        Else
            PopulateDaisy()
        End If
    End Sub

    ''' <summary>
    ''' Folder mode: ListBox1 gets the names of the immediate subfolders of path in the order
    ''' GetDirectories returns them, and ListBox2 is emptied and disabled since there are no
    ''' chapters to list.
    ''' </summary>
    Private Sub PopulateFolder()
        Me.ListBox1.BeginUpdate()
        Me.ListBox1.Items.Clear()
        Dim di As DirectoryInfo = New DirectoryInfo(path)
        Dim diArr As DirectoryInfo() = di.GetDirectories()
        Dim dri As DirectoryInfo
        For Each dri In diArr
            Me.ListBox1.Items.Add(dri.Name)
        Next dri
        Me.ListBox1.EndUpdate()
        Me.ListBox1.Focus()
        If Me.ListBox1.Items.Count > 0 Then Me.ListBox1.SetSelected(0, True)

        Me.ListBox2.Items.Clear()
        Me.ListBox2.Enabled = False
    End Sub

    ''' <summary>
    ''' Book mode: ListBox1 gets four info rows at indexes 0 to 3, and ListBox2 gets the chapter
    ''' titles in the same order as daisy.Chapters, so a ListBox2 index equals a chapterIndex.
    ''' </summary>
    Private Sub PopulateDaisy()
        Me.ListBox1.BeginUpdate()
        Me.ListBox1.Items.Clear()
        If book.Titolo = "-|-" Then
            Me.ListBox1.Items.Add("Libro: " & book.Autore)
            Me.ListBox1.Items.Add("Titolo: ")
        Else
            Me.ListBox1.Items.Add("Autore: " & book.Autore)
            Me.ListBox1.Items.Add("Titolo: " & book.Titolo)
        End If
        Me.ListBox1.Items.Add("Capitoli: " & daisy.Chapters.Count.ToString())
        Me.ListBox1.Items.Add("Durata: " & Me.FormatTime(daisy.GetDaisyLength()))
        ' These four blank rows reserve indexes 4 to 7, which UpdateCurrentInfos overwrites with
        ' position, chapter, chapter length and chapter time.
        Me.ListBox1.Items.Add("")
        Me.ListBox1.Items.Add("")
        Me.ListBox1.Items.Add("")
        Me.ListBox1.Items.Add("")
        Me.ListBox1.EndUpdate()
        Me.ListBox1.Focus()
        Me.ListBox1.SetSelected(0, True)
        Me.UpdateCurrentInfos()

        Me.ListBox2.Enabled = True
        Me.ListBox2.BeginUpdate()
        Me.ListBox2.Items.Clear()
        For Each chapter As DaisyChapter In Me.daisy.Chapters
            Me.ListBox2.Items.Add(chapter.Title)
        Next chapter
        Me.ListBox2.EndUpdate()
        ' Selecting row 0 throws on an empty list; the Try ignores that case.
        Try
            Me.ListBox2.SetSelected(0, True)
        Catch
        End Try
    End Sub

    Private Sub Listbox1KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox1.KeyPress
        Select Case e.KeyChar
            Case ControlChars.Cr : Me.DoEnter1()
            Case ChrW(Keys.Escape) : Me.DoExit1()
        End Select
    End Sub

    Private Sub ListBox1Enter(ByVal l As WinlucyListbox, ByVal s As String) Handles ListBox1.EnterCommand
        Me.DoEnter1()
    End Sub
    ''' <summary>
    ''' Acts only in folder mode. The subfolder path is built as path &amp; name &amp; "\", so path
    ''' is expected to end with a separator; for example path "C:\Libri\" and row "Book1" give
    ''' "C:\Libri\Book1\". If LoadDaisy finds no chapters there, DaisyPath is set back to path and a
    ''' message is shown while the folder list stays.
    ''' </summary>
    Private Sub DoEnter1()
        If daisy.Chapters.Count > 0 Then Exit Sub
        If Me.ListBox1.SelectedItem IsNot Nothing Then
            subdirIndex = Me.ListBox1.SelectedIndex
            Dim f As String = path & Me.ListBox1.SelectedItem.ToString() & "\"
            daisy.LoadDaisy(f)
            If daisy.Chapters.Count > 0 Then
                Me.PopulateDaisy()
                Me.StartPlayer(0)
            Else
                daisy.DaisyPath = path
                Dim msg As New Messaggio
                msg.sLabel = "Nessun libro trovato. Previ invio."
                msg.ShowDialog()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Escape backs out one level. With no book, or with a book opened at path itself, the form
    ''' closes; with a book picked from a subfolder, playback stops and the chapters are cleared, so
    ''' the Count = 0 checks elsewhere treat the form as being in folder mode again, and the earlier
    ''' subfolder is reselected.
    ''' </summary>
    Protected Sub DoExit1()
        If daisy.Chapters.Count = 0 Then
            Me.Close()
            Exit Sub
        End If
        Me.StopPlayer()
        ' DaisyPath still equal to path means the book was not chosen from the subfolder list, so
        ' there is no folder list to go back to.
        If daisy.DaisyPath = Me.path Then
            Me.Close()
            Exit Sub
        End If
        daisy.Chapters.Clear()
        daisy.DaisyPath = Me.path
        Me.PopulateFolder()
        Me.ListBox1.SetSelected(subdirIndex, True)
    End Sub

    Private Sub Listbox2KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox2.KeyPress
        Select Case e.KeyChar
            Case ControlChars.Cr : Me.DoEnter2()
            Case ChrW(Keys.Escape) : Me.DoExit2()
        End Select
    End Sub

    Protected Sub DoEnter2()
        If Me.ListBox2.SelectedItem IsNot Nothing Then Me.StartPlayer(Me.ListBox2.SelectedIndex)
    End Sub
    Protected Sub DoExit2()
        Me.DoExit1()
    End Sub

    ''' <summary>
    ''' The Try covers a player that was never created.
    ''' </summary>
    Private Sub DaisyPlayer_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            Me.player.close()
        Catch
            ' Do nothing.
        End Try
    End Sub

    ''' <summary>
    ''' Playback of the first chapter starts on Shown, after Load has filled both lists; in folder
    ''' mode nothing starts.
    ''' </summary>
    Private Sub DaisyPlayer_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            If daisy.Chapters.Count = 0 Then Exit Sub
            Me.StartPlayer(0)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each 750 ms tick drives chapter auto-advance and the refresh of the status rows.
    ''' </summary>
    Private Sub StartTimer()
        With Me.Timer1
            .Interval = 750
            .Start()
            .Enabled = True
        End With
    End Sub
    Private Sub StopTimer()
        Try
            Me.Timer1.Stop()
        Catch
        End Try
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' The cached state still says playing while the live player no longer does, for
            ' example when the file has ended, so the next chapter is started unless this is the
            ' last one. The cached value is read before UpdateData refreshes it, so it is the
            ' state from the previous tick.
            If Me.IsPlaying() And Not Me.IsMediaPlaying() And chapterIndex + 1 < daisy.Chapters.Count Then Me.StartPlayer(chapterIndex + 1)
        Catch
        End Try
        Me.UpdateData()
        Me.UpdateStatus()
    End Sub

    ''' <summary>
    ''' Stops the timer and player, loads the chapter's first part (DaisyPath &amp; Parts(0).Audio),
    ''' seeks to ChapterStart and plays. WaitUntilPlaying blocks for up to about a second.
    ''' </summary>
    Private Sub StartPlayer(ByVal i As Integer)
        If updating Then Exit Sub
        If i >= daisy.Chapters.Count Then Exit Sub
        updating = True
        ' Stop player.
        Try
            StopTimer()
            player.controls.stop()
        Catch
        End Try
        ' Start player.
        Try
            Me.player.URL = daisy.DaisyPath & daisy.Chapters(i).Parts(0).Audio
            Me.player.controls.currentPosition = daisy.Chapters(i).ChapterStart()
            Me.player.controls.play()
            Me.WaitUntilPlaying()
            ' chapterIndex and the ListBox2 selection change only if every step before them
            ' succeeded; otherwise the previous chapter stays current.
            Me.chapterIndex = i
            Me.ListBox2.SetSelected(chapterIndex, True)
            Me.StartTimer()
        Catch
        End Try
        updating = False
        Me.UpdateData()
        Me.UpdateStatus()
    End Sub
    ''' <summary>
    ''' Same as StartPlayer with an offset seek: p &gt;= 0 counts from ChapterStart, a negative p
    ''' from ChapterEnd. For example, ChapterStart 120, ChapterEnd 300 and p = -10 seek to 290 in
    ''' the file.
    ''' </summary>
    Private Sub StartPlayerAt(ByVal i As Integer, ByVal p As Double)
        ' p: 0+ = forward, 0- = backwards.
        If updating Then Exit Sub
        If i >= daisy.Chapters.Count Then Exit Sub
        updating = True
        ' Stop player.
        Try
            StopTimer()
            player.controls.stop()
        Catch
        End Try
        ' Start player.
        Try
            Me.player.URL = daisy.DaisyPath & daisy.Chapters(i).Parts(0).Audio
            If p >= 0 Then
                Me.player.controls.currentPosition = daisy.Chapters(i).ChapterStart() + p
            Else
                Me.player.controls.currentPosition = daisy.Chapters(i).ChapterEnd() + p
            End If
            Me.player.controls.play()
            Me.WaitUntilPlaying()
            Me.chapterIndex = i
            Me.ListBox2.SetSelected(chapterIndex, True)
            Me.StartTimer()
        Catch
        End Try
        updating = False
        Me.UpdateData()
        Me.UpdateStatus()
    End Sub
    ''' <summary>
    ''' Same as StartPlayer but pauses, so a paused player stays paused across a chapter change.
    ''' Pause is sent only if WaitUntilPlaying saw playback within its wait. The timer is restarted
    ''' anyway, so the status rows keep refreshing.
    ''' </summary>
    Private Sub StartPaused(ByVal i As Integer)
        If updating Then Exit Sub
        If i >= daisy.Chapters.Count Then Exit Sub
        updating = True
        ' Stop player.
        Try
            StopTimer()
            player.controls.stop()
        Catch
        End Try
        ' Start player.
        Try
            Me.player.URL = daisy.DaisyPath & daisy.Chapters(i).Parts(0).Audio
            Me.player.controls.currentPosition = daisy.Chapters(i).ChapterStart()
            Me.player.controls.play()
            If Me.WaitUntilPlaying() Then Me.player.controls.pause()
            Me.chapterIndex = i
            Me.ListBox2.SetSelected(chapterIndex, True)
            Me.StartTimer()
        Catch
        End Try
        updating = False
        Me.UpdateData()
        Me.UpdateStatus()
    End Sub
    ''' <summary>
    ''' Combines the offset seek of StartPlayerAt with the pause of StartPaused.
    ''' </summary>
    Private Sub StartPausedAt(ByVal i As Integer, ByVal p As Double)
        ' p: 0+ = forward, 0- = backwards.
        If updating Then Exit Sub
        If i >= daisy.Chapters.Count Then Exit Sub
        updating = True
        ' Stop player.
        Try
            StopTimer()
            player.controls.stop()
        Catch
        End Try
        ' Start player.
        Try
            Me.player.URL = daisy.DaisyPath & daisy.Chapters(i).Parts(0).Audio
            If p >= 0 Then
                Me.player.controls.currentPosition = daisy.Chapters(i).ChapterStart() + p
            Else
                Me.player.controls.currentPosition = daisy.Chapters(i).ChapterEnd() + p
            End If
            Me.player.controls.play()
            If Me.WaitUntilPlaying() Then Me.player.controls.pause()
            Me.chapterIndex = i
            Me.ListBox2.SetSelected(chapterIndex, True)
            Me.StartTimer()
        Catch
        End Try
        updating = False
        Me.UpdateData()
        Me.UpdateStatus()
    End Sub

    ''' <summary>
    ''' The timer is not restarted here, so auto-advance stops. The 200 ms sleep comes before
    ''' UpdateData re-reads playState.
    ''' </summary>
    Private Sub StopPlayer()
        If updating Then Exit Sub
        updating = True
        Try
            StopTimer()
            player.controls.stop()
        Catch
        End Try
        Thread.Sleep(200)
        updating = False
        Me.UpdateData()
        Me.UpdateStatus()
    End Sub
    ''' <summary>
    ''' Toggles the pause: playing or scanning pauses, paused resumes. A stopped or other state is
    ''' left alone, so Space does not start a stopped book.
    ''' </summary>
    Private Sub PausePlayer()
        If updating Then Exit Sub
        updating = True
        Try
            Select Case Me.player.playState
                Case WMPPlayState.wmppsPlaying : Me.player.controls.pause()
                Case WMPPlayState.wmppsScanForward : Me.player.controls.pause()
                Case WMPPlayState.wmppsScanReverse : Me.player.controls.pause()
                Case WMPPlayState.wmppsPaused : Me.player.controls.play()
            End Select
        Catch
        End Try
        Thread.Sleep(200)
        updating = False
        Me.UpdateData()
        Me.UpdateStatus()
    End Sub

    Private Function IsPlaying() As Boolean
        Return (currentState = WMPPlayState.wmppsPlaying)
    End Function
    ''' <summary>
    ''' Returns False when reading the state throws, since stat stays wmppsUndefined.
    ''' </summary>
    Private Function IsMediaPlaying() As Boolean
        Dim stat As WMPPlayState = WMPPlayState.wmppsUndefined
        Try
            stat = player.playState
        Catch
        End Try
        Return (stat = WMPPlayState.wmppsPlaying)
    End Function
    ''' <summary>
    ''' Polls ten times at 100 ms, so it gives up after about one second and blocks the UI thread
    ''' throughout.
    ''' </summary>
    Private Function WaitUntilPlaying() As Boolean
        ' Return true if media is playing.
        For i As Integer = 1 To 10
            Thread.Sleep(100)
            If Me.IsMediaPlaying() Then Return True
        Next i
        Return False
    End Function
    Private Function IsPaused() As Boolean
        Return (currentState = WMPPlayState.wmppsPaused)
    End Function
    Private Function IsMediaPaused() As Boolean
        Dim stat As WMPPlayState = WMPPlayState.wmppsUndefined
        Try
            stat = player.playState
        Catch
        End Try
        Return (stat = WMPPlayState.wmppsPaused)
    End Function
    Private Function IsStopped() As Boolean
        Return (currentState = WMPPlayState.wmppsStopped)
    End Function

    ''' <summary>
    ''' If reading the state throws, currentState keeps its previous value.
    ''' </summary>
    Private Sub UpdateData()
        Try
            currentState = player.playState
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' While playing, the overall book time is mapped back to a chapter by GetDaisyPosition, so
    ''' chapterIndex and the ListBox2 selection follow the playback position without restarting the
    ''' player. DoEvents then lets queued input and painting run.
    ''' </summary>
    Private Sub UpdateStatus()
        If Me.IsPlaying() Then
            Dim i As Integer = chapterIndex
            Dim j As Integer = 0
            Dim p As Double = Me.GetCurrentBookTime()
            ' -1 comes from the Catch in GetCurrentBookTime; the status rows are then left as they
            ' were.
            If p = -1 Then Exit Sub
            Me.daisy.GetDaisyPosition(p, i, j)
            If i <> Me.chapterIndex Then
                Me.chapterIndex = i
                Me.SetListIndex2(i)
            End If
        End If
        Me.UpdateCurrentInfos()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Rewrites rows 4 to 7 of ListBox1. Position and chapter time are shown while playing, with "
    ''' (Pausa)" while paused, "(Fermo)" when stopped, and as bare labels in any other state.
    ''' </summary>
    Private Sub UpdateCurrentInfos()
        Dim s1 As String = "Posizione: "
        Dim s2 As String = "Capitolo: " & Me.GetCurrentChapterTitle()
        Dim s3 As String = "Tempo totale: " & Me.FormatTime(Me.GetCurrentChapterLength())
        Dim s4 As String = "Tempo attuale: "
        If Me.IsPlaying() Then
            s1 &= Me.FormatTime(Me.GetCurrentBookTime())
            s4 &= Me.FormatTime(Me.GetCurrentChapterTime())
        ElseIf Me.IsPaused() Then
            s1 &= Me.FormatTime(Me.GetCurrentBookTime()) & " (Pausa)"
            s4 &= Me.FormatTime(Me.GetCurrentChapterTime()) & " (Pausa)"
        ElseIf Me.IsStopped() Then
            s1 &= "(Fermo)"
            s4 &= "(Fermo)"
        End If
        Me.ListBox1.BeginUpdateEx()
        Me.UpdateLine(4, s1)
        Me.UpdateLine(5, s2)
        Me.UpdateLine(6, s3)
        Me.UpdateLine(7, s4)
        Me.ListBox1.EndUpdateEx()
    End Sub
    ''' <summary>
    ''' Assigns only when the text differs, so an unchanged row is not rewritten on each tick; an
    ''' index past the end of the list is ignored by the Try.
    ''' </summary>
    Private Sub UpdateLine(ByVal index As Integer, ByVal text As String)
        Try
            If Me.ListBox1.Items(index) <> text Then Me.ListBox1.Items(index) = text
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Book time is the file position minus the chapter's start in its file plus the chapter's
    ''' start in the whole book. For example, position 250, ChapterStart 200 and GetDaisyStart 3600
    ''' give 3650 seconds.
    ''' </summary>
    Private Function GetCurrentBookTime() As Double
        Try
            Return (Me.player.controls.currentPosition - daisy.Chapters(chapterIndex).ChapterStart() + Me.daisy.GetDaisyStart(chapterIndex))
        Catch
            Return -1
        End Try
    End Function
    Private Function GetCurrentChapterTitle() As String
        Try
            Return daisy.Chapters(chapterIndex).Title
        Catch
            Return ""
        End Try
    End Function
    Private Function GetCurrentChapterLength() As Double
        Try
            Return daisy.Chapters(chapterIndex).ChapterLength()
        Catch
            Return 0.0#
        End Try
    End Function
    ''' <summary>
    ''' Time into the current chapter; for example position 250 and ChapterStart 200 give 50.
    ''' </summary>
    Private Function GetCurrentChapterTime() As Double
        Try
            Return (Me.player.controls.currentPosition - daisy.Chapters(chapterIndex).ChapterStart())
        Catch
            Return 0.0#
        End Try
    End Function
    ''' <summary>
    ''' Splits seconds into whole hours, minutes and seconds with Int and drops leading zero units:
    ''' 45.7 gives "45", 125 gives "2:05" and 3725 gives "1:02:05".
    ''' </summary>
    Private Function FormatTime(ByVal time As Double) As String
        Dim sTime As String
        Dim h As Double = Int(time / 3600)
        time -= h * 3600
        Dim m As Double = Int(time / 60)
        Dim s As Double = Int(time - (m * 60))
        If h = 0 And m = 0 Then
            sTime = s.ToString()
        ElseIf h = 0 Then
            sTime = m.ToString() & ":" & s.ToString("00")
        Else
            sTime = h.ToString() & ":" & m.ToString("00") & ":" & s.ToString("00")
        End If
        FormatTime = sTime
    End Function
    Private Sub SetListIndex2(ByVal c As Integer)
        ' Ignores indexes outside the list and the row that is already selected.
        If c >= 0 And c < ListBox2.Items.Count And Not (c = ListBox2.SelectedIndex) Then
            ListBox2.SetSelected(c, True)
        End If
    End Sub

    Private Sub Player_PlayStateChange(ByVal NewState As Integer)
        Select Case NewState
            Case WMPPlayState.wmppsStopped
            Case WMPPlayState.wmppsMediaEnded
        End Select
    End Sub

    ''' <summary>
    ''' Does nothing at the last chapter. chapterIndex moves first, and the cached state picks how
    ''' the new chapter starts: playing restarts play, paused restarts paused, and otherwise only
    ''' the selection and status rows move.
    ''' </summary>
    Private Sub NextChapter()
        If chapterIndex + 1 >= daisy.Chapters.Count Then Exit Sub
        Try
            chapterIndex += 1
            If Me.IsPlaying() Then
                Me.StartPlayer(chapterIndex)
            ElseIf Me.IsPaused() Then
                Me.StartPaused(chapterIndex)
            Else
                Me.ListBox2.SetSelected(chapterIndex, True)
                Me.UpdateCurrentInfos()
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of NextChapter; does nothing on an empty book or at the first chapter.
    ''' </summary>
    Private Function BackChapter() As Boolean
        If daisy.Chapters.Count = 0 Then Exit Function
        If chapterIndex - 1 < 0 Then Exit Function
        Try
            chapterIndex -= 1
            If Me.IsPlaying() Then
                Me.StartPlayer(chapterIndex)
            ElseIf Me.IsPaused() Then
                Me.StartPaused(chapterIndex)
            Else
                Me.ListBox2.SetSelected(chapterIndex, True)
                Me.UpdateCurrentInfos()
            End If
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Used when seeking back past a chapter's start: it moves to the previous chapter and resumes
    ''' 10 seconds before its ChapterEnd, so rewinding carries on across the boundary.
    ''' </summary>
    Private Function BackChapterLast() As Boolean
        If daisy.Chapters.Count = 0 Then Exit Function
        If chapterIndex - 1 < 0 Then Exit Function
        Try
            chapterIndex -= 1
            If Me.IsPlaying() Then
                Me.StartPlayerAt(chapterIndex, -10)
            ElseIf Me.IsPaused() Then
                Me.StartPausedAt(chapterIndex, -10)
            Else
                Me.ListBox2.SetSelected(chapterIndex, True)
                Me.UpdateCurrentInfos()
            End If
        Catch
        End Try
    End Function

    Private Sub LettoreLibriDaisy_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.SaveBookmark()
    End Sub
    Public Sub LoadBookmark()

    End Sub
    Public Sub SaveBookmark()

    End Sub

    ''' <summary>
    ''' Ctrl+Left and Ctrl+Right jump chapters, plain Left and Right seek 10 seconds, PageUp and
    ''' PageDown change volume, and Space toggles pause. Left and Right with any other modifier mix
    ''' are still marked handled and suppressed without action.
    ''' </summary>
    Public Sub DaisyPlayer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                If e.Control And Not (e.Alt Or e.Shift) Then
                    Me.BackChapter()
                ElseIf Not (e.Control Or e.Alt Or e.Shift) Then
                    Me.Backward()
                End If
                e.Handled = True
                e.SuppressKeyPress = True
            Case Keys.Right
                If e.Control And Not (e.Alt Or e.Shift) Then
                    Me.NextChapter()
                ElseIf Not (e.Control Or e.Alt Or e.Shift) Then
                    Me.Forward()
                End If
                e.Handled = True
                e.SuppressKeyPress = True
            Case Keys.PageDown
                Me.VolumeDown()
                e.Handled = True
                e.SuppressKeyPress = True
            Case Keys.PageUp
                Me.VolumeUp()
                e.Handled = True
                e.SuppressKeyPress = True
            Case Keys.Space
                Me.PausePlayer()
                e.Handled = True
                e.SuppressKeyPress = True
            Case Else
        End Select
    End Sub

    Private Sub SetVolume(ByVal v As Integer)
        Try
            player.settings.volume = v
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reports 100 if the volume cannot be read.
    ''' </summary>
    Private Function GetVolume() As Integer
        Try
            Return player.settings.volume
        Catch
            Return 100
        End Try
    End Function

    ''' <summary>
    ''' Steps of 5, clamped to 100; VolumeDown below clamps at 0.
    ''' </summary>
    Private Sub VolumeUp()
        Dim v As Integer = Me.GetVolume() + 5
        If v > 100 Then v = 100
        Me.SetVolume(v)
    End Sub

    Private Sub VolumeDown()
        Dim v As Integer = Me.GetVolume() - 5
        If v < 0 Then v = 0
        Me.SetVolume(v)
    End Sub

    ''' <summary>
    ''' Jumps 10 seconds while that stays before the duration of the whole loaded file; the limit is
    ''' that duration, not ChapterEnd. For example, position 95 with duration 100 moves to the next
    ''' chapter instead.
    ''' </summary>
    Private Sub Forward()
        Try
            Dim position As Double = player.controls.currentPosition
            Dim max As Double = player.currentMedia.duration
            If position + 10 < max Then
                position += 10
                player.controls.currentPosition = position
            Else
                Me.NextChapter()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' For example, position 25 goes to 15, while position 8 moves to the end of the previous
    ''' chapter via BackChapterLast; in the first chapter nothing happens.
    ''' </summary>
    Private Sub Backward()
        Try
            Dim position As Double = player.controls.currentPosition

            If position - 10 > 0 Then
                position -= 10
                player.controls.currentPosition = position
            Else
                Me.BackChapterLast()
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
