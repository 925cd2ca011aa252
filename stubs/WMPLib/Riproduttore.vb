' Stand-in for the playing engine of Windows Media Player (wmp.dll), shared by the windowless
' WindowsMediaPlayer and the AxWindowsMediaPlayer control: it keeps URL, play state, volume,
' position and playlist, drives one mpv process and reports the state changes a real player
' reports (Transitioning, Ready, Playing, Paused, Stopped, MediaEnded).
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions

Namespace WMPLib

    Friend Class Riproduttore
        Implements IWMPControls, IWMPSettings, IWMPPlaylistCollection

        ''' <summary>Set by the owner: they raise its events.</summary>
        Friend OnStato As Action(Of Integer)
        Friend OnErrore As Action(Of Object)
        Friend OnElemento As Action(Of Object)
        ''' <summary>Set by the owner: runs an action where its events belong (the UI thread).</summary>
        Friend Posta As Action(Of Action)
        ''' <summary>Set by a control: the window mpv draws video into, IntPtr.Zero for none.</summary>
        Friend Finestra As Func(Of IntPtr)

        Private ReadOnly _blocco As New Object
        Private ReadOnly _coda As New List(Of Action)
        Private _mpv As ProcessoMpv
        Private _url As String = ""
        Private _stato As WMPPlayState = WMPPlayState.wmppsUndefined
        Private _volume As Integer = 50
        Private _autoStart As Boolean = True
        Private _lista As New WMPPlaylist("")
        Private _indice As Integer = -1
        Private _media As WMPMedia
        Private _posizione As Double
        ''' <summary>A position asked for while the media was not open, below 0 for none.</summary>
        Private _richiesta As Double = -1
        ''' <summary>mpv holds (or is opening) the current media.</summary>
        Private _caricato As Boolean
        ''' <summary>mpv has opened it (file-loaded came).</summary>
        Private _pronto As Boolean
        Private _avvia As Boolean
        Private _inPausa As Boolean
        ''' <summary>loadfile commands whose start-file has not come yet: events until then are old.</summary>
        Private _attese As Integer
        ''' <summary>Counts the caller's commands, so that what follows an end knows if one came.</summary>
        Private _generazione As Integer

#Region "Stato e notifiche"

        Friend ReadOnly Property Stato As WMPPlayState
            Get
                Return _stato
            End Get
        End Property

        Private Sub CambiaStato(s As WMPPlayState)
            If _stato = s Then Exit Sub
            _stato = s
            Accoda(Sub() If OnStato IsNot Nothing Then OnStato(s))
        End Sub

        Private Sub Accoda(azione As Action)
            _coda.Add(azione)
        End Sub

        ''' <summary>Hands the queued events to the owner, outside the lock and in order.</summary>
        Private Sub Svuota()
            Dim azioni As Action()
            SyncLock _blocco
                azioni = _coda.ToArray()
                _coda.Clear()
            End SyncLock
            For Each a As Action In azioni
                Try
                    If Posta Is Nothing Then a() Else Posta(a)
                Catch
                End Try
            Next
        End Sub

        Private Sub Invia(ParamArray argomenti() As Object)
            If _mpv IsNot Nothing Then _mpv.Comando(argomenti)
        End Sub

#End Region

#Region "Media e playlist"

        Friend Property URL As String
            Get
                Return _url
            End Get
            Set(value As String)
                If value Is Nothing Then value = ""
                SyncLock _blocco
                    _generazione += 1
                    _url = value
                    _richiesta = -1
                    If value = "" Then
                        Scarica()
                        _lista = New WMPPlaylist("")
                        _indice = -1
                        _media = Nothing
                        _stato = WMPPlayState.wmppsUndefined
                    Else
                        _lista = LeggiLista(value)
                        CaricaElemento(0, _autoStart)
                    End If
                End SyncLock
                Svuota()
            End Set
        End Property

        Friend ReadOnly Property Media As IWMPMedia
            Get
                Return _media
            End Get
        End Property

        Friend Property Lista As IWMPPlaylist
            Get
                Return _lista
            End Get
            Set(value As IWMPPlaylist)
                Dim nuova As WMPPlaylist = TryCast(value, WMPPlaylist)
                If nuova Is Nothing Then
                    nuova = New WMPPlaylist("")
                    If value IsNot Nothing Then
                        For i As Integer = 0 To value.count - 1
                            nuova.appendItem(value.Item(i))
                        Next
                    End If
                End If
                SyncLock _blocco
                    _generazione += 1
                    _richiesta = -1
                    _lista = nuova
                    If nuova.count > 0 Then
                        _url = nuova.Elemento(0).sourceURL
                        CaricaElemento(0, _autoStart)
                    Else
                        Scarica()
                    End If
                End SyncLock
                Svuota()
            End Set
        End Property

        Public Function newPlaylist(bstrName As String, Optional bstrURL As String = "") As IWMPPlaylist Implements IWMPPlaylistCollection.newPlaylist
            Dim lista As WMPPlaylist = If(String.IsNullOrEmpty(bstrURL), New WMPPlaylist(bstrName), LeggiLista(bstrURL))
            lista.name = bstrName
            Return lista
        End Function

        ''' <summary>
        ''' A .wpl playlist (the SMIL Windows Media Player writes) gives its media/@src entries;
        ''' anything else is one media that mpv opens as it is (files, streams, .pls and .m3u).
        ''' </summary>
        Private Shared Function LeggiLista(url As String) As WMPPlaylist
            Dim lista As New WMPPlaylist("")
            If url.EndsWith(".wpl", StringComparison.OrdinalIgnoreCase) AndAlso Not url.Contains("://") Then
                Try
                    Dim file As String = ProcessoMpv.PercorsoLocale(url)
                    Dim cartella As String = Path.GetDirectoryName(file)
                    For Each m As Match In Regex.Matches(IO.File.ReadAllText(file), "<media\s[^>]*?src\s*=\s*(""([^""]*)""|'([^']*)')", RegexOptions.IgnoreCase)
                        Dim src As String = WebUtility.HtmlDecode(m.Groups(2).Value & m.Groups(3).Value)
                        Dim assoluto As Boolean = src.Contains("://") OrElse src.StartsWith("/") OrElse src.StartsWith("\") OrElse (src.Length > 1 AndAlso src(1) = ":"c)
                        If Not assoluto Then src = Path.Combine(cartella, src)
                        lista.appendItem(New WMPMedia(src))
                    Next
                Catch
                End Try
            End If
            If lista.count = 0 Then lista.appendItem(New WMPMedia(url))
            Return lista
        End Function

        ''' <summary>
        ''' Opens item i of the playlist in mpv, playing or held at its start. Without mpv the
        ''' item is only selected (Ready), and MediaError comes when it should play.
        ''' </summary>
        Private Sub CaricaElemento(i As Integer, avvia As Boolean)
            If i < 0 OrElse i >= _lista.count Then Exit Sub
            _indice = i
            _media = _lista.Elemento(i)
            _posizione = 0
            Dim inizio As Double = Math.Max(_richiesta, 0)
            _richiesta = -1
            Dim m As WMPMedia = _media
            Accoda(Sub() If OnElemento IsNot Nothing Then OnElemento(m))
            _caricato = False
            _pronto = False
            CambiaStato(WMPPlayState.wmppsTransitioning)
            If Not AvviaMpv() Then
                If avvia Then
                    Fallito()
                Else
                    CambiaStato(WMPPlayState.wmppsReady)
                End If
                Exit Sub
            End If
            _avvia = avvia
            _inPausa = False
            Invia("set_property", "pause", Not avvia)
            Invia("loadfile", ProcessoMpv.PercorsoLocale(m.sourceURL), "replace", "start=" & inizio.ToString("0.###", CultureInfo.InvariantCulture))
            _attese += 1
            _caricato = True
        End Sub

        Private Function AvviaMpv() As Boolean
            If _mpv IsNot Nothing AndAlso _mpv.Vivo Then Return True
            If _mpv IsNot Nothing Then _mpv.Termina()
            Dim f As IntPtr = IntPtr.Zero
            Try
                If Finestra IsNot Nothing Then f = Finestra()
            Catch
            End Try
            _attese = 0
            _mpv = ProcessoMpv.Avvia(_volume, f, AddressOf SuEvento, AddressOf SuFine)
            Return _mpv IsNot Nothing
        End Function

        ''' <summary>Leaves mpv idle, without media.</summary>
        Private Sub Scarica()
            If _caricato Then Invia("stop")
            _caricato = False
            _pronto = False
            _posizione = 0
        End Sub

        Friend Sub Chiudi()
            SyncLock _blocco
                _generazione += 1
                If _mpv IsNot Nothing Then _mpv.Termina()
                _mpv = Nothing
                _caricato = False
                _pronto = False
                _posizione = 0
                _richiesta = -1
                _stato = WMPPlayState.wmppsUndefined
                _coda.Clear()
            End SyncLock
        End Sub

#End Region

#Region "Eventi di mpv"

        Private Sub SuEvento(p As ProcessoMpv, riga As String)
            SyncLock _blocco
                If p Is _mpv Then
                    Select Case ProcessoMpv.Campo(riga, "event")
                        Case "start-file"
                            If _attese > 0 Then _attese -= 1
                        Case "file-loaded"
                            If _attese = 0 AndAlso _caricato AndAlso Not _pronto Then
                                _pronto = True
                                If _richiesta >= 0 Then
                                    Invia("seek", _richiesta, "absolute")
                                    _posizione = _richiesta
                                    _richiesta = -1
                                End If
                                If _avvia Then
                                    CambiaStato(WMPPlayState.wmppsPlaying)
                                ElseIf _inPausa Then
                                    CambiaStato(WMPPlayState.wmppsPaused)
                                Else
                                    CambiaStato(WMPPlayState.wmppsReady)
                                End If
                            End If
                        Case "property-change"
                            Dim d As Double = ProcessoMpv.Numero(riga)
                            If _attese = 0 AndAlso _caricato AndAlso Not Double.IsNaN(d) Then
                                Select Case ProcessoMpv.Campo(riga, "name")
                                    Case "time-pos" : _posizione = d
                                    Case "duration" : If _media IsNot Nothing Then _media.Durata = d
                                End Select
                            End If
                        Case "end-file"
                            If _attese = 0 AndAlso _caricato Then
                                Select Case ProcessoMpv.Campo(riga, "reason")
                                    Case "eof"
                                        _caricato = False
                                        _pronto = False
                                        _posizione = 0
                                        CambiaStato(WMPPlayState.wmppsMediaEnded)
                                        Dim g As Integer = _generazione
                                        Accoda(Sub() DopoLaFine(g))
                                    Case "error"
                                        Fallito()
                                End Select
                            End If
                    End Select
                End If
            End SyncLock
            Svuota()
        End Sub

        ''' <summary>The media can't be played: MediaError for it, then Stopped.</summary>
        Private Sub Fallito()
            _caricato = False
            _pronto = False
            Dim m As WMPMedia = _media
            Accoda(Sub() If OnErrore IsNot Nothing Then OnErrore(m))
            CambiaStato(WMPPlayState.wmppsStopped)
        End Sub

        ''' <summary>
        ''' Runs after the MediaEnded handlers: unless one of them gave a command, the playlist goes
        ''' on with its next item, or the player stops after the last.
        ''' </summary>
        Private Sub DopoLaFine(g As Integer)
            SyncLock _blocco
                If g = _generazione Then
                    If _indice + 1 < _lista.count Then
                        CaricaElemento(_indice + 1, True)
                    Else
                        Invia("stop")
                        CambiaStato(WMPPlayState.wmppsStopped)
                    End If
                End If
            End SyncLock
            Svuota()
        End Sub

        ''' <summary>mpv went away by itself.</summary>
        Private Sub SuFine(p As ProcessoMpv)
            SyncLock _blocco
                If p Is _mpv Then
                    _mpv = Nothing
                    If _caricato Then Fallito()
                End If
            End SyncLock
            Svuota()
        End Sub

#End Region

#Region "IWMPControls"

        Public Sub play() Implements IWMPControls.play
            SyncLock _blocco
                _generazione += 1
                Select Case _stato
                    Case WMPPlayState.wmppsPlaying
                    Case WMPPlayState.wmppsTransitioning
                        _avvia = True
                        _inPausa = False
                        Invia("set_property", "pause", False)
                    Case Else
                        If _pronto Then
                            Invia("set_property", "pause", False)
                            CambiaStato(WMPPlayState.wmppsPlaying)
                        ElseIf _lista.count > 0 Then
                            CaricaElemento(Math.Max(_indice, 0), True)
                        End If
                End Select
            End SyncLock
            Svuota()
        End Sub

        Public Sub pause() Implements IWMPControls.pause
            SyncLock _blocco
                _generazione += 1
                Select Case _stato
                    Case WMPPlayState.wmppsPlaying
                        Invia("set_property", "pause", True)
                        CambiaStato(WMPPlayState.wmppsPaused)
                    Case WMPPlayState.wmppsTransitioning
                        _avvia = False
                        _inPausa = True
                        Invia("set_property", "pause", True)
                End Select
            End SyncLock
            Svuota()
        End Sub

        ''' <summary>Stops and goes back to the start; play opens the media again.</summary>
        Public Sub [stop]() Implements IWMPControls.stop
            SyncLock _blocco
                _generazione += 1
                Scarica()
                _richiesta = -1
                If _stato <> WMPPlayState.wmppsUndefined Then CambiaStato(WMPPlayState.wmppsStopped)
            End SyncLock
            Svuota()
        End Sub

        Public Sub [next]() Implements IWMPControls.next
            Salta(1)
        End Sub

        Public Sub previous() Implements IWMPControls.previous
            Salta(-1)
        End Sub

        Private Sub Salta(passo As Integer)
            SyncLock _blocco
                _generazione += 1
                Dim i As Integer = _indice + passo
                If i >= 0 AndAlso i < _lista.count Then
                    _richiesta = -1
                    CaricaElemento(i, _autoStart OrElse _stato = WMPPlayState.wmppsPlaying)
                End If
            End SyncLock
            Svuota()
        End Sub

        Public Property currentPosition As Double Implements IWMPControls.currentPosition
            Get
                If _richiesta >= 0 Then Return _richiesta
                Select Case _stato
                    Case WMPPlayState.wmppsPlaying, WMPPlayState.wmppsPaused, WMPPlayState.wmppsReady
                        Return _posizione
                End Select
                Return 0
            End Get
            Set(value As Double)
                If value < 0 Then value = 0
                SyncLock _blocco
                    If _pronto Then
                        Invia("seek", value, "absolute")
                        _posizione = value
                    Else
                        _richiesta = value
                    End If
                End SyncLock
            End Set
        End Property

        Public ReadOnly Property currentPositionString As String Implements IWMPControls.currentPositionString
            Get
                If _stato = WMPPlayState.wmppsPlaying OrElse _stato = WMPPlayState.wmppsPaused Then Return WMPMedia.Formatta(currentPosition)
                Return ""
            End Get
        End Property

#End Region

#Region "IWMPSettings"

        Public Property volume As Integer Implements IWMPSettings.volume
            Get
                Return _volume
            End Get
            Set(value As Integer)
                SyncLock _blocco
                    _volume = Math.Max(0, Math.Min(100, value))
                    Invia("set_property", "volume", _volume)
                End SyncLock
            End Set
        End Property

        Public Property autoStart As Boolean Implements IWMPSettings.autoStart
            Get
                Return _autoStart
            End Get
            Set(value As Boolean)
                _autoStart = value
            End Set
        End Property

#End Region

    End Class

End Namespace
