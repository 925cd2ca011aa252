' Stand-in for the Windows Media Player COM interop (Interop.WMPLib.dll, the type library of
' wmp.dll): the windowless player WindowsMediaPlayer, its interfaces and WMPPlayState. Only the
' members WinLucy calls. The sound goes to Debian's mpv (see Riproduttore.vb and ProcessoMpv.vb).
Imports System.Threading
Imports System.Windows.Forms

Namespace WMPLib

    ''' <summary>
    ''' The player states, with the numbers Windows Media Player reports in PlayStateChange.
    ''' </summary>
    Public Enum WMPPlayState
        wmppsUndefined = 0
        wmppsStopped = 1
        wmppsPaused = 2
        wmppsPlaying = 3
        wmppsScanForward = 4
        wmppsScanReverse = 5
        wmppsBuffering = 6
        wmppsWaiting = 7
        wmppsMediaEnded = 8
        wmppsTransitioning = 9
        wmppsReady = 10
        wmppsReconnecting = 11
        wmppsLast = 12
    End Enum

    Public Interface IWMPMedia
        ReadOnly Property sourceURL As String
        ReadOnly Property name As String
        ''' <summary>Length in seconds; 0 while unknown (a stream, or media not opened yet).</summary>
        ReadOnly Property duration As Double
        ''' <summary>Length as "mm:ss" ("h:mm:ss" from one hour), "" while unknown.</summary>
        ReadOnly Property durationString As String
        ReadOnly Property isIdentical(pIWMPMedia As IWMPMedia) As Boolean
    End Interface

    Public Interface IWMPControls
        Sub play()
        Sub [stop]()
        Sub pause()
        Sub [next]()
        Sub previous()
        ''' <summary>Seconds from the start of the current media.</summary>
        Property currentPosition As Double
        ''' <summary>The position as "mm:ss" while playing or paused, else "".</summary>
        ReadOnly Property currentPositionString As String
    End Interface

    Public Interface IWMPSettings
        ''' <summary>0 to 100.</summary>
        Property volume As Integer
        ''' <summary>Whether setting URL (or a playlist) starts playing at once.</summary>
        Property autoStart As Boolean
    End Interface

    Public Interface IWMPPlaylist
        Property name As String
        ReadOnly Property count As Integer
        Function Item(lIndex As Integer) As IWMPMedia
        Sub appendItem(pIWMPMedia As IWMPMedia)
    End Interface

    Public Interface IWMPPlaylistCollection
        Function newPlaylist(bstrName As String, Optional bstrURL As String = "") As IWMPPlaylist
    End Interface

    Public Interface IWMPPlayer4
        Property URL As String
        ReadOnly Property playState As WMPPlayState
        ReadOnly Property controls As IWMPControls
        ReadOnly Property settings As IWMPSettings
        ReadOnly Property currentMedia As IWMPMedia
        Property currentPlaylist As IWMPPlaylist
        ReadOnly Property playlistCollection As IWMPPlaylistCollection
        Property enableContextMenu As Boolean
        Function newMedia(bstrURL As String) As IWMPMedia
        Sub close()
    End Interface

    ''' <summary>
    ''' The windowless player. Construction starts nothing and never throws: the mpv process starts
    ''' with the first media to open. Events are raised on the thread that created the player when
    ''' it has a WinForms message loop, else on the player's reading thread.
    ''' </summary>
    Public Class WindowsMediaPlayer
        Implements IWMPPlayer4, IDisposable

        Private ReadOnly _core As New Riproduttore
        Private _contesto As SynchronizationContext
        Private _menu As Boolean = True

        Public Event PlayStateChange(NewState As Integer)
        Public Event MediaError(pMediaObject As Object)

        Public Sub New()
            Ricorda()
            _core.OnStato = Sub(s) RaiseEvent PlayStateChange(s)
            _core.OnErrore = Sub(m) RaiseEvent MediaError(m)
            _core.Posta = AddressOf Posta
        End Sub

        ''' <summary>
        ''' Keeps the WinForms context of the calling thread, the first time there is one.
        ''' </summary>
        Private Sub Ricorda()
            If _contesto Is Nothing AndAlso TypeOf SynchronizationContext.Current Is WindowsFormsSynchronizationContext Then
                _contesto = SynchronizationContext.Current
            End If
        End Sub

        Private Sub Posta(azione As Action)
            If _contesto Is Nothing Then
                azione()
            Else
                _contesto.Post(Sub(o) azione(), Nothing)
            End If
        End Sub

        Public Property URL As String Implements IWMPPlayer4.URL
            Get
                Return _core.URL
            End Get
            Set(value As String)
                Ricorda()
                _core.URL = value
            End Set
        End Property

        Public ReadOnly Property playState As WMPPlayState Implements IWMPPlayer4.playState
            Get
                Return _core.Stato
            End Get
        End Property

        Public ReadOnly Property controls As IWMPControls Implements IWMPPlayer4.controls
            Get
                Ricorda()
                Return _core
            End Get
        End Property

        Public ReadOnly Property settings As IWMPSettings Implements IWMPPlayer4.settings
            Get
                Return _core
            End Get
        End Property

        Public ReadOnly Property currentMedia As IWMPMedia Implements IWMPPlayer4.currentMedia
            Get
                Return _core.Media
            End Get
        End Property

        Public Property currentPlaylist As IWMPPlaylist Implements IWMPPlayer4.currentPlaylist
            Get
                Return _core.Lista
            End Get
            Set(value As IWMPPlaylist)
                Ricorda()
                _core.Lista = value
            End Set
        End Property

        Public ReadOnly Property playlistCollection As IWMPPlaylistCollection Implements IWMPPlayer4.playlistCollection
            Get
                Return _core
            End Get
        End Property

        ''' <summary>Kept only: there is no context menu.</summary>
        Public Property enableContextMenu As Boolean Implements IWMPPlayer4.enableContextMenu
            Get
                Return _menu
            End Get
            Set(value As Boolean)
                _menu = value
            End Set
        End Property

        Public Function newMedia(bstrURL As String) As IWMPMedia Implements IWMPPlayer4.newMedia
            Return New WMPMedia(bstrURL)
        End Function

        ''' <summary>Ends playing and the mpv process; a later URL or play starts a new one.</summary>
        Public Sub close() Implements IWMPPlayer4.close
            _core.Chiudi()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _core.Chiudi()
        End Sub

    End Class

    ''' <summary>
    ''' The coclass name the code also creates (New WindowsMediaPlayerClass).
    ''' </summary>
    Public Class WindowsMediaPlayerClass
        Inherits WindowsMediaPlayer
    End Class

End Namespace
