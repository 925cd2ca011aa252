' Stand-in for Windows Media Player's media and playlist objects (IWMPMedia, IWMPPlaylist of
' wmp.dll). A media knows its URL and its length; a playlist is a list of media.
Imports System.Collections.Generic
Imports System.IO

Namespace WMPLib

    Friend Class WMPMedia
        Implements IWMPMedia

        Private ReadOnly _url As String
        ''' <summary>Seconds; below 0 while not measured yet.</summary>
        Friend Durata As Double = -1

        Friend Sub New(url As String)
            _url = If(url, "")
        End Sub

        Public ReadOnly Property sourceURL As String Implements IWMPMedia.sourceURL
            Get
                Return _url
            End Get
        End Property

        Public ReadOnly Property name As String Implements IWMPMedia.name
            Get
                Try
                    Return Path.GetFileNameWithoutExtension(_url.Replace("\"c, "/"c))
                Catch
                    Return _url
                End Try
            End Get
        End Property

        ''' <summary>
        ''' A local file is measured the first time it is asked (as Windows Media Player reads the
        ''' file's header); a URL is known once mpv has opened it.
        ''' </summary>
        Public ReadOnly Property duration As Double Implements IWMPMedia.duration
            Get
                If Durata < 0 Then
                    If _url.Contains("://") Then Return 0
                    Durata = ProcessoMpv.Durata(_url)
                End If
                Return Durata
            End Get
        End Property

        Public ReadOnly Property durationString As String Implements IWMPMedia.durationString
            Get
                Dim d As Double = duration
                If d <= 0 Then Return ""
                Return Formatta(d)
            End Get
        End Property

        Public ReadOnly Property isIdentical(pIWMPMedia As IWMPMedia) As Boolean Implements IWMPMedia.isIdentical
            Get
                If pIWMPMedia Is Nothing Then Return False
                Return pIWMPMedia Is Me OrElse String.Equals(pIWMPMedia.sourceURL, _url, StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        ''' <summary>Seconds as Windows Media Player writes them: "03:25", or "1:02:03".</summary>
        Friend Shared Function Formatta(secondi As Double) As String
            If secondi < 0 Then secondi = 0
            Dim t As TimeSpan = TimeSpan.FromSeconds(Math.Floor(secondi))
            If t.TotalHours >= 1 Then
                Return String.Format("{0}:{1:00}:{2:00}", Math.Floor(t.TotalHours), t.Minutes, t.Seconds)
            End If
            Return String.Format("{0:00}:{1:00}", t.Minutes, t.Seconds)
        End Function

    End Class

    Friend Class WMPPlaylist
        Implements IWMPPlaylist

        Private ReadOnly _elementi As New List(Of WMPMedia)
        Private _nome As String

        Friend Sub New(nome As String)
            _nome = If(nome, "")
        End Sub

        Public Property name As String Implements IWMPPlaylist.name
            Get
                Return _nome
            End Get
            Set(value As String)
                _nome = value
            End Set
        End Property

        Public ReadOnly Property count As Integer Implements IWMPPlaylist.count
            Get
                SyncLock _elementi
                    Return _elementi.Count
                End SyncLock
            End Get
        End Property

        Public Function Item(lIndex As Integer) As IWMPMedia Implements IWMPPlaylist.Item
            Return Elemento(lIndex)
        End Function

        Friend Function Elemento(i As Integer) As WMPMedia
            SyncLock _elementi
                Return _elementi(i)
            End SyncLock
        End Function

        Public Sub appendItem(pIWMPMedia As IWMPMedia) Implements IWMPPlaylist.appendItem
            If pIWMPMedia Is Nothing Then Exit Sub
            Dim m As WMPMedia = TryCast(pIWMPMedia, WMPMedia)
            If m Is Nothing Then m = New WMPMedia(pIWMPMedia.sourceURL)
            SyncLock _elementi
                _elementi.Add(m)
            End SyncLock
        End Sub

    End Class

End Namespace
