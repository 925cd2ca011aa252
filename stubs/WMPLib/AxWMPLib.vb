' Stand-in for the Windows Media Player ActiveX wrapper (AxInterop.WMPLib.dll): the control
' AxWindowsMediaPlayer, usable on a form, and its event argument classes. Only the members WinLucy
' calls. It plays through the same engine as WMPLib.WindowsMediaPlayer; video, when the control
' has a window, is drawn into it by mpv.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms
Imports WMPLib

Namespace AxWMPLib

    Public Class _WMPOCXEvents_PlayStateChangeEvent
        Public newState As Integer
        Public Sub New(newState As Integer)
            Me.newState = newState
        End Sub
    End Class

    Public Class _WMPOCXEvents_CurrentItemChangeEvent
        Public pdispMedia As Object
        Public Sub New(pdispMedia As Object)
            Me.pdispMedia = pdispMedia
        End Sub
    End Class

    Public Class _WMPOCXEvents_MediaErrorEvent
        Public pMediaObject As Object
        Public Sub New(pMediaObject As Object)
            Me.pMediaObject = pMediaObject
        End Sub
    End Class

    Public Class _WMPOCXEvents_KeyPressEvent
        Public nKeyAscii As Short
        Public Sub New(nKeyAscii As Short)
            Me.nKeyAscii = nKeyAscii
        End Sub
    End Class

    Public Class _WMPOCXEvents_KeyUpEvent
        Public nKeyCode As Short
        ''' <summary>1 Shift, 2 Ctrl, 4 Alt.</summary>
        Public nShiftState As Short
        Public Sub New(nKeyCode As Short, nShiftState As Short)
            Me.nKeyCode = nKeyCode
            Me.nShiftState = nShiftState
        End Sub
    End Class

    ''' <summary>
    ''' The player control. Events are raised on the UI thread (through the control's window, or
    ''' the WinForms context it was created in); none after it is disposed.
    ''' </summary>
    Public Class AxWindowsMediaPlayer
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _core As New Riproduttore
        Private ReadOnly _contesto As SynchronizationContext
        Private _ocx As AxHost.State
        Private _fullScreen As Boolean
        Private _uiMode As String = "full"

        Public Event PlayStateChange(sender As Object, e As _WMPOCXEvents_PlayStateChangeEvent)
        Public Event CurrentItemChange(sender As Object, e As _WMPOCXEvents_CurrentItemChangeEvent)
        Public Event MediaError(sender As Object, e As _WMPOCXEvents_MediaErrorEvent)
        Public Event KeyPressEvent(sender As Object, e As _WMPOCXEvents_KeyPressEvent)
        Public Event KeyUpEvent(sender As Object, e As _WMPOCXEvents_KeyUpEvent)

        Public Sub New()
            BackColor = Color.Black
            If TypeOf SynchronizationContext.Current Is WindowsFormsSynchronizationContext Then _contesto = SynchronizationContext.Current
            _core.OnStato = Sub(s) RaiseEvent PlayStateChange(Me, New _WMPOCXEvents_PlayStateChangeEvent(s))
            _core.OnElemento = Sub(m) RaiseEvent CurrentItemChange(Me, New _WMPOCXEvents_CurrentItemChangeEvent(m))
            _core.OnErrore = Sub(m) RaiseEvent MediaError(Me, New _WMPOCXEvents_MediaErrorEvent(m))
            _core.Posta = AddressOf Posta
            _core.Finestra = Function() If(IsHandleCreated AndAlso Not IsDisposed, Handle, IntPtr.Zero)
        End Sub

        Private Sub Posta(azione As Action)
            If IsDisposed Then Exit Sub
            Dim quando As Action = Sub() If Not IsDisposed Then azione()
            If IsHandleCreated Then
                BeginInvoke(quando)
            ElseIf _contesto IsNot Nothing Then
                _contesto.Post(Sub(o) quando(), Nothing)
            Else
                quando()
            End If
        End Sub

        ''' <summary>The designer's saved ActiveX state: kept, not used.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property OcxState As AxHost.State
            Get
                Return _ocx
            End Get
            Set(value As AxHost.State)
                _ocx = value
            End Set
        End Property

        ''' <summary>
        ''' Empty here, as is EndInit. In the real AxHost-based wrapper, this pair surrounds the
        ''' designer's property settings, and the ActiveX control is created from its saved
        ''' OcxState. Here nothing is held back or restored.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Property URL As String
            Get
                Return _core.URL
            End Get
            Set(value As String)
                _core.URL = value
            End Set
        End Property

        <Browsable(False)>
        Public ReadOnly Property Ctlcontrols As IWMPControls
            Get
                Return _core
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property settings As IWMPSettings
            Get
                Return _core
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property playState As WMPPlayState
            Get
                Return _core.Stato
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property currentMedia As IWMPMedia
            Get
                Return _core.Media
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property currentPlaylist As IWMPPlaylist
            Get
                Return _core.Lista
            End Get
            Set(value As IWMPPlaylist)
                _core.Lista = value
            End Set
        End Property

        <Browsable(False)>
        Public ReadOnly Property playlistCollection As IWMPPlaylistCollection
            Get
                Return _core
            End Get
        End Property

        Public Function newMedia(bstrURL As String) As IWMPMedia
            Return New WMPMedia(bstrURL)
        End Function

        ''' <summary>Kept only: mpv draws into the control's window as it is.</summary>
        Public Property fullScreen As Boolean
            Get
                Return _fullScreen
            End Get
            Set(value As Boolean)
                _fullScreen = value
            End Set
        End Property

        ''' <summary>Kept only: the control shows no buttons in any mode.</summary>
        Public Property uiMode As String
            Get
                Return _uiMode
            End Get
            Set(value As String)
                _uiMode = value
            End Set
        End Property

        Public Sub close()
            _core.Chiudi()
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            RaiseEvent KeyPressEvent(Me, New _WMPOCXEvents_KeyPressEvent(CShort(AscW(e.KeyChar))))
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            Dim stato As Short = 0
            If e.Shift Then stato = stato Or 1S
            If e.Control Then stato = stato Or 2S
            If e.Alt Then stato = stato Or 4S
            RaiseEvent KeyUpEvent(Me, New _WMPOCXEvents_KeyUpEvent(CShort(e.KeyCode), stato))
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            _core.Chiudi()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
