' Test helper: starts WinLucy as its users do (Form1.Main), on a thread of its own and with a
' fresh data folder, and answers its windows as a user would: on a WinForms timer it waits for
' a window to become active and types the next answer into it (xdotool). An answer is text with
' {KEY} for named keys, or "@text" to pick the list entry that starts with text and press Enter;
' "Type>answer" gives the answer to the next window of that type.
' The almanac greeting shown at each start is passed by itself.
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Utente
    ''' <summary>The program's data folder, under the scratch HOME that tests/run sets.</summary>
    Public ReadOnly Dati As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Selvavio")
    Public ReadOnly Finestre As New List(Of String)
    Public Errore As Exception
    Private ReadOnly risposte As New Queue(Of String)
    ' Every run uses one UI thread, as the program's modules keep controls made on it.
    Private Shared ReadOnly lavori As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private Shared filo As Thread
    Private WithEvents orologio As System.Windows.Forms.Timer
    Private ultimo As Form
    Private attesa As Integer
    Private mancati As Integer
    ' the window answered last and its answer, for an Esc typed again (Tick)
    Private risposto As Form
    Private ultimaRisposta As String

    Public Sub New(registrato As Boolean)
        If Directory.Exists(Dati) Then Directory.Delete(Dati, True)
        Directory.CreateDirectory(Path.Combine(Dati, "Impostazioni"))
        Environment.SetEnvironmentVariable("WINLUCY_SPEECH_LOG", Path.Combine(Dati, "parlato.txt"))
        If registrato Then
            File.WriteAllText(Path.Combine(Dati, "Impostazioni", "datiUtente.xml"),
                "<Datiutente><Nome>Anna</Nome><Cognome>Rossi</Cognome><IndirizzoResidenza>Via Roma 1</IndirizzoResidenza>" &
                "<CapResidenza>00100</CapResidenza><ComuneResidenza>Roma</ComuneResidenza><ProvinciaResidenza>RM</ProvinciaResidenza>" &
                "<Codicefiscale>RSSNNA80A41H501X</Codicefiscale><Telefono>0612345678</Telefono><EmailServiziWL>anna@example.org</EmailServiziWL>" &
                "<Tipodisabilita>Cecità</Tipodisabilita><Sent>1</Sent></Datiutente>")
        End If
    End Sub

    ''' <summary>A free TCP port on 127.0.0.1, for a stand-in server a test starts.</summary>
    Public Shared Function PortaLibera() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim porta = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Return porta
    End Function

    ''' <summary>Waits, ten seconds at most, until a server that a test started listens on the port.</summary>
    Public Shared Sub AttendiPorta(porta As Integer)
        For i = 1 To 100
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", porta) : End Using
                Return
            Catch ex As Net.Sockets.SocketException
                Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>The messages that the mail stand-in, keeping its mail in cartella, received for an address (raw text).</summary>
    Public Shared Function Ricevuti(cartella As String, indirizzo As String) As String()
        Dim c = Path.Combine(cartella, indirizzo)
        Return If(Directory.Exists(c), Directory.GetFiles(c, "*.eml").OrderBy(Function(f) f).Select(Function(f) File.ReadAllText(f)).ToArray(), {})
    End Function

    ''' <summary>WinLucy.exe.config's settings (My.Settings), which tests point at the stand-ins.</summary>
    Public Shared ReadOnly Property Impostazioni As Configuration.ApplicationSettingsBase
        Get
            Return CType(Type.GetType("WindowsApplication1.My.MySettings, WinLucy").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        End Get
    End Property

    ''' <summary>What WinLucy has spoken so far, one string a line.</summary>
    Public Function Parlato() As String
        Dim f = Path.Combine(Dati, "parlato.txt")
        Return If(File.Exists(f), File.ReadAllText(f), "")
    End Function

    ''' <summary>Runs WinLucy until it ends, answering each newly active window with the next answer.</summary>
    Public Sub Usa(ParamArray answers As String())
        UsaSchermo(AddressOf WindowsApplication1.Form1.Main, answers)
    End Sub

    ''' <summary>The same for a screen of WinLucy that no menu opens by itself: apri shows it.</summary>
    Public Sub UsaSchermo(apri As Action, ParamArray answers As String())
        For Each a In answers : risposte.Enqueue(a) : Next
        If filo Is Nothing Then
            filo = New Thread(Sub()
                                  For Each lavoro In lavori.GetConsumingEnumerable()
                                      lavoro()
                                  Next
                              End Sub) With {.IsBackground = True}
            filo.SetApartmentState(ApartmentState.STA)
            filo.Start()
        End If
        Dim fatto As New ManualResetEventSlim()
        lavori.Add(Sub()
                       Try
                           orologio = New System.Windows.Forms.Timer With {.Interval = 250}
                           orologio.Start()
                           apri()
                       Catch ex As Exception
                           Errore = ex
                       Finally
                           orologio.Stop()
                           fatto.Set()
                       End Try
                   End Sub)
        If Not Attendi(fatto, 90) Then
            ' ends this run, so that the next test gets the UI thread
            Dim aperta = Application.OpenForms.Cast(Of Form).FirstOrDefault()
            If aperta IsNot Nothing Then aperta.BeginInvoke(New Action(AddressOf Application.Exit))
            Attendi(fatto, 10)
            Throw New TimeoutException("WinLucy still running; answered: " & String.Join(" | ", Finestre))
        End If
        If Errore IsNot Nothing Then Throw Errore
        Assert.True(risposte.Count = 0, "WinLucy ended before these answers: " & String.Join(" | ", risposte))
    End Sub

    ''' <summary>Waits for the run to end, at most the seconds given (a polling wait: Mono's timed waits were seen to overrun).</summary>
    Private Shared Function Attendi(fatto As ManualResetEventSlim, secondi As Integer) As Boolean
        Dim limite = DateTime.UtcNow.AddSeconds(secondi)
        Do Until fatto.IsSet OrElse DateTime.UtcNow > limite
            Thread.Sleep(200)
        Loop
        Return fatto.IsSet
    End Function

    Private Sub Tick(sender As Object, e As EventArgs) Handles orologio.Tick
        ' Mono leaves ActiveForm unset (or on the dialog before) when a dialog instance is shown
        ' again: the visible form that holds the keyboard focus is the one to answer. A window the
        ' window manager left unfocused (the greeting shown before the main window) is the last
        ' one opened; Focalizza focuses it, as a user's click would.
        Dim f As Form = If(Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso x.ContainsFocus), Form.ActiveForm)
        If f Is Nothing OrElse Not f.Visible Then f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible)
        If f Is Nothing OrElse risposte.Count = 0 Then Return
        If f IsNot ultimo Then
            ultimo = f
            attesa = 0
            Return
        End If
        attesa += 1
        If attesa < 3 Then Return
        ' The almanac greeting at every start is passed with Enter, as its text asks.
        Dim testo = f.Controls.Find("Testo", True).FirstOrDefault()
        If testo IsNot Nothing AndAlso testo.Text.Contains("per andare al menu principale") AndAlso Not Finestre.Contains("almanacco") Then
            Finestre.Add("almanacco")
            ultimo = Nothing
            Focalizza(f)
            Digita("{ENTER}")
            Return
        End If
        ' "Type>answer" waits for a window of that type: while the program works on, the busy
        ' window it leaves active gets nothing.
        Dim perTipo = Text.RegularExpressions.Regex.Match(risposte.Peek(), "^(\w+)>(.*)$")
        If perTipo.Success AndAlso f.GetType().Name <> perTipo.Groups(1).Value Then RipetiEsc(f) : Return
        Dim risposta = If(perTipo.Success, perTipo.Groups(2).Value, risposte.Peek())
        Dim lista = TryCast(f.ActiveControl, ListBox)
        Dim i = -1
        If risposta.StartsWith("@") Then
            i = If(lista Is Nothing, -1, lista.Items.Cast(Of Object).ToList().FindIndex(Function(x) x.ToString().StartsWith(risposta.Substring(1))))
            ' the list may not be there yet (a window still busy): it is waited for, ten seconds at most
            If i < 0 Then
                RipetiEsc(f)
                mancati += 1
                If mancati < 40 Then Return
                Errore = New InvalidOperationException(risposta & " is no entry of " & f.GetType().Name)
                risposte.Clear()
                Application.Exit()
                Return
            End If
        End If
        mancati = 0
        risposte.Dequeue()
        risposto = f
        ultimaRisposta = risposta
        Finestre.Add(f.GetType().Name & ": " & risposta)
        ultimo = Nothing
        If risposta.StartsWith("@") Then
            ' In a multi-selection list (the file manager's) setting SelectedIndex adds to the
            ' selection: the entry picked must be the only one, as after the arrow keys.
            If lista.SelectionMode <> SelectionMode.One Then lista.ClearSelected()
            lista.SelectedIndex = i
            risposta = "{ENTER}"
        End If
        Focalizza(f)
        Digita(risposta)
    End Sub

    ' Under load, Mono was seen to leave the first window of the start (the news) deaf to the keys
    ' and clicks of X, though it holds the focus. When the dialog answered with Esc is still there
    ' three seconds on, with no result, Esc is typed once more, as a user would; three seconds
    ' later it is closed, as its Esc does, so that the run goes on to the job under test.
    Private Sub RipetiEsc(f As Form)
        If f IsNot risposto OrElse Not f.Modal OrElse ultimaRisposta <> "{ESC}" OrElse f.DialogResult <> DialogResult.None Then Return
        If attesa = 12 Then
            Focalizza(f)
            Digita("{ESC}")
        ElseIf attesa = 24 Then
            mancati = 0
            f.Close()
        End If
    End Sub

    ' Gives the window the keyboard focus first, as a user's click would: keys typed before the
    ' window manager has focused a new window would go elsewhere.
    Private Shared Sub Focalizza(f As Form)
        Using p = Process.Start(New ProcessStartInfo("xdotool", "windowfocus --sync " & f.Handle.ToInt64()) With {.UseShellExecute = False})
            p.WaitForExit(3000)
        End Using
    End Sub

    ''' <summary>Types on the keyboard (X events through xdotool): text, and {KEY} for a named key.</summary>
    Public Shared Sub Digita(testo As String)
        Dim tasti As New Dictionary(Of String, String) From {{"ENTER", "Return"}, {"ESC", "Escape"}, {"DOWN", "Down"}, {"UP", "Up"}, {"TAB", "Tab"}, {"BS", "BackSpace"}, {"ALT", "Alt_L"}, {"F5", "F5"}}
        For Each parte In Text.RegularExpressions.Regex.Split(testo, "(\{[A-Z]+\})").Where(Function(p) p <> "")
            Dim info As New ProcessStartInfo("xdotool") With {.UseShellExecute = False}
            info.Arguments = If(parte.StartsWith("{"), "key " & tasti(parte.Trim("{"c, "}"c)), "type --delay 30 -- """ & parte & """")
            Using p = Process.Start(info)
                p.WaitForExit()
            End Using
        Next
    End Sub
End Class
