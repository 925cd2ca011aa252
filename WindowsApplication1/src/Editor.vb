' Shows a rich-text document and ties it to speech reading, page markers, scanning and serial-port
' buttons. The serial pin-change handlers send keystrokes with SendKeys, so button presses reach
' the same F-key routines as the keyboard, and a one-second timer drops extra pin changes while it
' is enabled. Load first creates an empty document, then replaces it with a requested file or a
' given string, and can start reading at once. Page markers of the form "-- Pagina N --" are
' found, inserted and renumbered with regular expressions over the editor text. Closing releases
' the button port and, for a limited time, waits for a running scan and recognition to clear its
' flag.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Editor
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' InitializeComponent is an override that first runs the base form's own setup and then adds
    ''' this form's two rich edits and the worker.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The components container is released only on an explicit Dispose, and the Finally
            ' block still lets the base form clean up if that throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeComponent()
        MyBase.InitializeComponent()
        Me.ZoomBox1.Hide()
        Me.TextEditor = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit
        Me.MessaggioRapido = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.SuspendLayout()
        '
        'TextEditor
        '
        Me.TextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextEditor.Location = New System.Drawing.Point(3, 3)
        Me.TextEditor.Margin = New System.Windows.Forms.Padding(0)
        Me.TextEditor.Name = "TextEditor"
        Me.TextEditor.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.TextEditor.Size = New System.Drawing.Size(786, 567)
        Me.TextEditor.TabIndex = 0
        Me.TextEditor.Text = ""
        '
        'MessaggioRapido
        '
        Me.MessaggioRapido.AccessibleRole = System.Windows.Forms.AccessibleRole.Text
        Me.MessaggioRapido.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessaggioRapido.Location = New System.Drawing.Point(3, 3)
        Me.MessaggioRapido.Name = "MessaggioRapido"
        Me.MessaggioRapido.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.MessaggioRapido.Size = New System.Drawing.Size(786, 567)
        Me.MessaggioRapido.TabIndex = 1
        Me.MessaggioRapido.Text = ""
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'Editor
        '
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.ControlBox = False
        Me.Controls.Add(Me.MessaggioRapido)
        Me.Controls.Add(Me.TextEditor)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Editor"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - Editor"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' This is the main editing surface, docked to fill the form's padded client area.
    ''' </summary>
    Friend WithEvents TextEditor As Winlucy.GUI.WinlucyRichedit
    ''' <summary>
    ''' It has the same dock and size as TextEditor, but Editor_Load hides it, so only TextEditor is
    ''' seen.
    ''' </summary>
    Friend WithEvents MessaggioRapido As Winlucy.GUI.WinlucyRichedit
    ''' <summary>
    ''' The worker is set up to report progress and to accept cancellation.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker

#Region "Variabili"
    Public sLinguaVoceAttuale As String = "IT"
    Private timer1 As New System.Timers.Timer
    ''' <summary>
    ''' Set before a button handler calls StartRecognition, so a second press cannot start another
    ''' one; it is reset to False if starting throws.
    ''' </summary>
    Public bRecognitionInProgress As Boolean = False
    ''' <summary>
    ''' Set by the Ring button when a scan starts; Editor_FormClosing waits for it to become False
    ''' again.
    ''' </summary>
    Public bScanningAndRecognitionInProgress As Boolean = False
    ''' <summary>
    ''' One-shot flag: PressF1 scans only when the Ring button set it, and it clears the flag first.
    ''' </summary>
    Public bStartScan As Boolean = False
    Private tempoTrascorsoDaPressioneTasto As Integer = 0
    ''' <summary>
    ''' While enabled, this timer makes Maestro3ButtonsPressed return at once, so one press that
    ''' changes several pins acts only once.
    ''' </summary>
    Private timerButtons As New System.Timers.Timer
    Private Const TEMPO_DI_ATTESA_PRESSIONE_TASTO As Integer = 2
    Private posizioniInizialiPagineScansionate() As Integer = Nothing
    Dim statoForm As FormState = New FormState()
    Private sNomeMp3 As String = ""
    Private sNomeCartellaMp3Completo As String = ""
    Private blockTextSize As Integer = 4096
    Private sBlocchiDiTesto() As String = Nothing
    Private numMp3Files As Integer = 0

    Private tempoTrascorsoDaInizioRiconoscimentoVocale As Integer = 0
    ''' <summary>
    ''' Set when a scan starts outside auto-read mode and cleared when it starts during auto-read.
    ''' </summary>
    Private readNewScannedPage As Boolean = False

    ''' <summary>
    ''' These three are handed to Common.LeggiDalCursoreAllaFine on every read, and autoReadMode
    ''' also decides readNewScannedPage for a new scan.
    ''' </summary>
    Private autoReadMode As Boolean = False
    Private autoReadStartPosition As Integer = 0
    Private autoReadEndPosition As Integer = 0

    ''' <summary>
    ''' Reset to 0 in Editor_Load; other code reads and sets it through SetCurrentVideoLine and
    ''' GetCurrentVideoLine.
    ''' </summary>
    Private iCurrentVideoLine As Integer = 0
    Private iCurrentVideoLineOld As Integer = 0

    Private previousCar As Char = Nothing
    Private currentCar As Char = Nothing

    Private sSelectedText As String = ""
    Private sSelectedTextOld As String = ""

    Private sNomeFileCorrente As String = ""
    Private bFileModificato As Boolean = False

    Private inizioSelezione As Integer = 0
    Private fineSelezione As Integer = 0

    Private stringaRicerca As String = ""

    ''' <summary>
    ''' A VB array bound is inclusive, so there are NUMERO_SEGNALIBRI + 1 slots: index 0 holds the
    ''' file name text, and slots 1 and up start as "-1".
    ''' </summary>
    Private Segnalibri(Common.NUMERO_SEGNALIBRI) As String
    Private numSegnalibri As Integer = 0
    Private iSegnalibroCorrente As Integer = -1

    ''' <summary>
    ''' The caller fills these before the form loads; a non-empty sFileToOpen wins over
    ''' sStringToShow, and bStartWithAutoRead applies only to the string case.
    ''' </summary>
    Public sFileToOpen As String = ""
    Public sStringToShow As String = ""
    Public bStartWithAutoRead As Boolean = False
    ''' <summary>
    ''' Cleared by the first F8 scan, which empties the editor at that moment if no file name is
    ''' set.
    ''' </summary>
    Public bFirstTimeScan As Boolean = True
    Public sStringToSay As String = ""
#End Region

    ''' <summary>
    ''' Each serial line maps to an action: Ring starts a scan through F1, CTS starts or interrupts
    ''' reading, DSR jumps to the start of the text, and CD starts voice recognition.
    ''' </summary>
    Private Sub Maestro3ButtonsPressed(ByVal sender As Object, ByVal e As System.IO.Ports.SerialPinChangedEventArgs)
        Try
            Common.Log("Maestro3ButtonsPressed!")
            ' The first event arms a 1000 ms timer and resets the elapsed counter; any event that
            ' arrives while the timer is still enabled is ignored.
            If Not timerButtons.Enabled Then
                timerButtons.Interval = 1000
                timerButtons.Start()
                timerButtons.Enabled = True
                tempoTrascorsoDaPressioneTasto = 0
            Else
                Return
            End If
            Select Case e.EventType
                Case IO.Ports.SerialPinChange.Ring
                    Try
                        Common.Log("RING = Pulsante Start Scan")
                        ' bStartScan is set before F1 is sent so PressF1 knows the key came from
                        ' the button; the in-progress flag stops a second Ring from queuing
                        ' another scan.
                        If Not bScanningAndRecognitionInProgress Then
                            bScanningAndRecognitionInProgress = True
                            bStartScan = True
                            Common.bTableMode = False
                            SendKeys.SendWait("{F1}")
                        End If
                    Catch ex As Exception
                        ' Clearing the flag on failure lets a later Ring press try again.
                        bScanningAndRecognitionInProgress = False
                    End Try
                Case IO.Ports.SerialPinChange.CtsChanged
                    'È cambiato lo stato del segnale CTS  --> Pulsante Reading start stop
                    Try
                        Common.Log("Segnale CTS = Pulsante Reading start stop")
                        ' Only the SpeechLib voice is checked here; with .NET speech, or with no
                        ' synthesizer, this button does nothing.
                        If Common.useSpeech AndAlso Not Common.USEDOTNETSPEECH AndAlso Common.sintesi IsNot Nothing Then
                            If Common.sintesi.Status.RunningState = SpeechLib.SpeechRunState.SRSEIsSpeaking Then
                                ' While the voice is speaking, a lone Control keystroke is sent;
                                ' otherwise F5 starts reading from the caret.
                                SendKeys.SendWait("^")
                            Else
                                SendKeys.SendWait("{F5}")
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Case IO.Ports.SerialPinChange.DsrChanged
                    Try
                        Common.Log("Segnale DSR = Pulsante Text Beginning")
                        ' Ctrl+Home is sent so the caret moves to the start of the text, just as
                        ' it would from the keyboard.
                        SendKeys.SendWait("^{HOME}")
                    Catch ex As Exception
                    End Try
                Case IO.Ports.SerialPinChange.CDChanged
                    Try
                        Common.Log("Segnale CD = Pulsante controllo vocale")
                        If bRecognitionInProgress Then
                            Common.Log("bRecognitionInProgress=TRUE")
                        Else
                            Common.Log("bRecognitionInProgress=FALSE")
                        End If
                        ' Recognition starts only if none is already running, and a throw from
                        ' StartRecognition clears the flag so the next press can retry.
                        If Not bRecognitionInProgress Then
                            bRecognitionInProgress = True
                            StartRecognition()
                        End If
                    Catch ex As Exception
                        bRecognitionInProgress = False
                    End Try
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Every pin change on this port starts voice recognition, with the same guard and reset on
    ''' failure as the CD case in Maestro3ButtonsPressed.
    ''' </summary>
    Private Sub MaestroPlusButtonPressed(ByVal sender As Object, ByVal e As System.IO.Ports.SerialPinChangedEventArgs)
        Try
            Common.Log("MaestroPlusButtonPressed!")
            If bRecognitionInProgress Then
                Common.Log("bRecognitionInProgress=TRUE")
            Else
                Common.Log("bRecognitionInProgress=FALSE")
            End If
            If Not bRecognitionInProgress Then
                bRecognitionInProgress = True
                StartRecognition()
            End If
        Catch ex As Exception
            bRecognitionInProgress = False
        End Try
    End Sub

    ''' <summary>
    ''' Picks COM3 or COM4, whichever the port list gives first, and opens it at 9600 baud, 8 data
    ''' bits, no parity, one stop bit and RTS handshaking; if neither name is listed, the previous
    ''' Common.sPortNumberButton1 is kept.
    ''' </summary>
    Public Function Open_SerialPortPulsanteMaestroPlus() As Boolean
        ' Ottenimento numero porta seriale (se installato PHOENIX o MAESTRO originale)
        Dim portNames() As String = IO.Ports.SerialPort.GetPortNames
        ' individuazione delle porte Seriali installate
        For Each port As String In portNames
            ' The names are lowercased, so "COM3" and "com3" both match.
            If port.ToLower = "com3" Then
                Common.sPortNumberButton1 = "COM3"
                Exit For
            ElseIf port.ToLower = "com4" Then
                Common.sPortNumberButton1 = "COM4"
                Exit For
            End If
        Next
        Common.Log("Apertura seriale x pulsante Maestro 2")
        Try
            ' The port object is created once and reused; if it is already open, True is returned
            ' without setting it up again.
            If Common.comPortButton1 Is Nothing Then
                Common.comPortButton1 = New System.IO.Ports.SerialPort()
            ElseIf Common.comPortButton1.IsOpen Then
                Common.Log("Seriale già aperta!")
                Return True
            End If
            With Common.comPortButton1
                .PortName = Common.sPortNumberButton1
                .BaudRate = 9600
                .DataBits = 8
                .Parity = IO.Ports.Parity.None
                .StopBits = IO.Ports.StopBits.One
                Common.Log("Handshake RTS")
                .Handshake = IO.Ports.Handshake.RequestToSend
                Common.Log("ok")
            End With
            ' Any failure here, such as a missing or busy port, is caught below, logged with its
            ' stack trace, and gives False.
            Common.comPortButton1.Open()
            Common.Log("Seriale aperta con successo!")
            Return True
        Catch exp As Exception
            Common.Log("Errore: Messaggio: " & vbCrLf & exp.Message & vbCrLf & "StackTrace: " & exp.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the port was closed or was not open; any exception, including one from a
    ''' port object that was never created, is logged and gives False.
    ''' </summary>
    Public Function Close_SerialPortPulsanteMaestroPlus() As Boolean
        Common.Log("Chiusura seriale x pulsante Maestro 2")
        Try
            If Common.comPortButton1.IsOpen Then
                Common.comPortButton1.Close()
            End If
            Common.Log("Seriale chiusa con successo!")
            Return True
        Catch exp As Exception
            Common.Log("Errore: Messaggio: " & vbCrLf & exp.Message & vbCrLf & "StackTrace: " & exp.StackTrace)
            Return False
        End Try
    End Function

    Private Sub Editor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MessaggioRapido.Visible = False
        ' Bookmarks are reset on every load: slot 0 gets a placeholder name and every other slot
        ' gets "-1".
        Segnalibri(0) = "Nome file non definito"
        For i = 1 To Common.NUMERO_SEGNALIBRI
            Segnalibri(i) = "-1"
        Next

        iCurrentVideoLine = 0
        iCurrentVideoLineOld = 0

        sNomeFileCorrente = ""
        bFileModificato = False

        ' An empty document is always created first, so a failed file open still leaves a usable
        ' blank editor.
        NuovoDoc(TextEditor, sNomeFileCorrente, bFileModificato)

        Me.Text = Common.gsMsg_EditorNuovoDocumento
        TextEditor.RightMargin = Common.giAvailableWndWidth

        If sFileToOpen <> "" Then
            sNomeFileCorrente = sFileToOpen
            ' If the open fails, the title falls back to the editor menu text and the blank
            ' document stays.
            If File.ApriDocumentoDaGestioneFile(TextEditor, sNomeFileCorrente, bFileModificato, Segnalibri) Then
                Me.Text = Common.gsMsg_EditorTrattinoSpazio & sFileToOpen.ToString
                ' SelectAll, then DeselectAll, then a caret at 0 leaves nothing selected and the
                ' caret at the start.
                TextEditor.SelectAll()
                TextEditor.DeselectAll()
                TextEditor.SelectionStart = 0
                UpdateFirstRowOnBS()
            Else
                Me.Text = Common.gsMenu_Editor
            End If
        ElseIf sStringToShow <> "" Then
            TextEditor.Text = sStringToShow
            ' The string is shown in a fixed-pitch font at the configured size and colours;
            ' setting the font again on the full selection makes every existing character use it.
            Dim newFont As New Drawing.Font("Lucida console", Common.giCharSize, Drawing.FontStyle.Regular)
            TextEditor.Font = newFont
            TextEditor.RightMargin = Common.giAvailableWndWidth
            TextEditor.BackColor = Common.giColoreSfondo
            TextEditor.ForeColor = Common.giColoreTesto
            TextEditor.SelectAll()
            TextEditor.SelectionFont = newFont
            TextEditor.DeselectAll()
            TextEditor.SelectionStart = 0

            ' With auto-read, any running read is stopped and pending messages are processed
            ' before reading starts from the caret; otherwise only the first row is updated.
            If bStartWithAutoRead Then
                StopAutoRead()
                Application.DoEvents()
                Application.DoEvents()
                Common.LeggiDalCursoreAllaFine(Me, TextEditor, 0, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                Application.DoEvents()
            Else
                UpdateFirstRowOnBS()
            End If
        End If

        Common.Log("Set focus on text editor")
        ' The form is made visible before Focus is called, because a control on a hidden form
        ' cannot take focus.
        Me.Visible = True
        TextEditor.Focus()
    End Sub

    Private Sub Editor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' This cleanup runs only when Maestro hardware is in use.
        If Common.MAESTRO_PLUS Or Common.MAESTRO3 Then
            Try
                Close_SerialPortPulsanteMaestroPlus()
                System.Threading.Thread.Sleep(1000)
                ' Dropping the object makes the next Open_SerialPortPulsanteMaestroPlus build a
                ' new SerialPort.
                Common.comPortButton1 = Nothing
                ' attesa del completamento del thrad Scan+Riconoscimento (vocale o testo)
                Dim i As Integer = 0
                ' The wait is at most 600 passes of 50 ms, about 30 seconds, and messages are
                ' processed between sleeps so work on the UI thread can finish; after that,
                ' closing goes on even if the flag is still set.
                While bScanningAndRecognitionInProgress And i < 10 * 60
                    Application.DoEvents()
                    Threading.Thread.Sleep(50)
                    Application.DoEvents()
                    i = i + 1
                End While
            Catch exp As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' These plain accessors let code outside the form read and set the video line and character
    ''' fields.
    ''' </summary>
    Public Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub

    Public Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function

    Public Sub SetPreviousCar(ByVal c As Char)
        previousCar = c
    End Sub

    Public Function GetPreviousCar() As Char
        Return previousCar
    End Function

    Public Sub SetCurrentCar(ByVal c As Char)
        currentCar = c
    End Sub

    Public Function GetCurrentCar() As Char
        Return currentCar
    End Function

#Region "Inserimento pagine"
    ''' <summary>
    ''' Cerca il numero di pagina cui appartiene il cursore.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckPageNumber() As Integer
        '-- Pagina 10 --
        Dim pageNumber As Integer = 0

        ' Only the text before the caret is searched, and the highest marker number there is
        ' returned, or 0 if there is none. Example: markers 1, 5 and 2 before the caret give 5.
        Dim selectionPosition As Integer
        selectionPosition = TextEditor.SelectionStart

        Dim stringToSearch As String = TextEditor.Text

        Dim pattern As String = "-- Pagina (\d+) --"

        Dim regex As New System.Text.RegularExpressions.Regex(pattern)

        Dim matches As System.Text.RegularExpressions.MatchCollection = _
            regex.Matches(stringToSearch.Substring(0, selectionPosition))

        For Each myMatch As System.Text.RegularExpressions.Match In matches
            If (Me.GetPageNumber(myMatch.Value) > pageNumber) Then
                pageNumber = Me.GetPageNumber(myMatch.Value)
            End If
        Next

        Return pageNumber

    End Function

    ''' <summary>
    ''' With the caret at the end of the text, this returns an empty string.
    ''' </summary>
    Private Function GetTestoDopoCursore() As String
        Dim i As Integer = TextEditor.SelectionStart
        Return TextEditor.Text.Substring(i, (TextEditor.TextLength - i))
    End Function

    Private Function GetTestoPrimaCursore() As String
        Dim i As Integer = TextEditor.SelectionStart
        Return TextEditor.Text.Substring(0, i)
    End Function

    ''' <summary>
    ''' Ripristina la numerazione delle pagine
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshPageNumber(ByVal i As Integer)
        ' The text is split at the caret; markers before it keep their numbers and only those
        ' after it are renumbered.
        Dim sTestoDopo As String = Me.GetTestoDopoCursore()
        Dim sTestoPrima As String = Me.GetTestoPrimaCursore()

        Dim pattern As String = "-- Pagina (\d+) --"
        Dim regex As New System.Text.RegularExpressions.Regex(pattern)
        Dim matches As System.Text.RegularExpressions.MatchCollection =
            regex.Matches(sTestoDopo)
        Dim numeroPagina As Integer = i
        ' Markers after the caret are numbered in order from i, whatever numbers they had before.
        ' A new number with more or fewer digits moves the markers after it.
        Dim scarto As Integer = 0
        For Each myMatch As System.Text.RegularExpressions.Match In matches
            Dim originalString As String = "-- Pagina " + numeroPagina.ToString + " --"
            sTestoDopo = sTestoDopo.Remove(myMatch.Index + scarto, myMatch.Value.Length)
            sTestoDopo = sTestoDopo.Insert(myMatch.Index + scarto, originalString)
            ' Example: replacing "-- Pagina 9 --" with "-- Pagina 10 --" adds one character, so
            ' scarto becomes 1 and each later match index, which was taken from the unchanged
            ' text, is shifted by 1.
            scarto += originalString.Length - myMatch.Value.Length
            numeroPagina += 1
        Next

        ' Assigning Text replaces the whole content, so the caret is put back at the split point
        ' afterwards.
        TextEditor.Text = sTestoPrima + sTestoDopo
        TextEditor.SelectionStart = sTestoPrima.Length
    End Sub

    ''' <summary>
    ''' Takes the third space-separated word: "-- Pagina 10 --" splits into "--", "Pagina", "10" and
    ''' "--", which gives 10.
    ''' </summary>
    Private Function GetPageNumber(ByVal s As String) As Integer
        '-- Pagina 10 --
        Return Convert.ToInt32(s.Split(" "c)(2))
    End Function

    ''' <summary>
    ''' Inserisce le vuoce "-- Pagina x --" dove x è il numero della pagina. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InsertPage()
        ' Example: with "-- Pagina 3 --" as the highest marker before the caret, "-- Pagina 4 --"
        ' and a line break are inserted, the caret ends up after them, and the markers that follow
        ' are renumbered from 5.
        Dim numeroPagina As Integer = CheckPageNumber()
        ' A zero length makes the marker an insertion rather than a replacement of selected text.
        TextEditor.SelectionLength = 0
        TextEditor.SelectedText = "-- Pagina " + _
            (numeroPagina + 1).ToString + " --" + vbCrLf
        Me.RefreshPageNumber(numeroPagina + 2)
    End Sub

    Private Sub RefreshPages()
        Dim sTestoDopo As String = Me.GetTestoDopoCursore()
        Dim sTestoPrima As String = Me.GetTestoPrimaCursore()

        Dim pattern As String = "-- Pagina (\d+) --"
        Dim regex As New System.Text.RegularExpressions.Regex(pattern)
        Dim matches As System.Text.RegularExpressions.MatchCollection = _
            regex.Matches(sTestoDopo)
        ' Works like RefreshPageNumber, but numbering starts at one more than the highest marker
        ' before the caret.
        Dim iPageNumber As Integer = CheckPageNumber() + 1
        ' A new number with more or fewer digits moves the markers after it.
        Dim scarto As Integer = 0
        For Each myMatch As System.Text.RegularExpressions.Match In matches
            Dim originalString As String = "-- Pagina " + iPageNumber.ToString + " --"
            sTestoDopo = sTestoDopo.Remove(myMatch.Index + scarto, myMatch.Value.Length)
            sTestoDopo = sTestoDopo.Insert(myMatch.Index + scarto, originalString)
            scarto += originalString.Length - myMatch.Value.Length
            iPageNumber += 1
        Next

        TextEditor.Text = sTestoPrima + sTestoDopo
        TextEditor.SelectionStart = sTestoPrima.Length

    End Sub

    ''' <summary>
    ''' Permette all'utente di scegliere la pagina a cui posizionarsi. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ChangePage()
        ' The not-found message is built in advance and shown only when no marker has the
        ' requested number.
        Dim m As New Messaggio
        m.sLabel = "Pagina non trovata."
        Dim n As New Winlucy.Dialogs.WinlucyRichiediStringa("Numero pagina: ", "",
                                                    Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Numeri)

        n.ShowDialog()

        ' Nothing happens on Cancel or an empty answer. A number with no marker shows the
        ' "Pagina non trovata." message and leaves the caret where it was.
        If n.DialogResult <> System.Windows.Forms.DialogResult.Cancel AndAlso n.Value <> "" Then
            ' TrovaPosizionePagina has no declared return type, so its result is an Object and is
            ' converted with CInt.
            Dim index As Integer = CInt(TrovaPosizionePagina(CInt(n.Value)))
            If index = -1 Then
                m.ShowDialog()
            Else
                ' The caret is placed at the first character of the marker.
                TextEditor.SelectionStart = index
            End If
        End If

    End Sub

    ''' <summary>
    ''' Trova la posizione nel testo del numero di pagina
    ''' </summary>
    ''' <param name="i"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TrovaPosizionePagina(ByVal i As Integer)
        '-- Pagina (\d+) --
        Dim pattern As String = "-- Pagina (\d+) --"
        ' The whole text is searched, and the start index of the first marker whose number equals
        ' i is returned, or -1 if none matches.
        Dim regex As New System.Text.RegularExpressions.Regex(pattern)
        Dim matches As System.Text.RegularExpressions.MatchCollection =
            regex.Matches(TextEditor.Text)
        For Each myMatch As System.Text.RegularExpressions.Match In matches
            Dim searchString As String = myMatch.Value
            Dim searchStringPosition As Integer = myMatch.Index
            If Me.GetPageNumber(searchString) = i.ToString Then
                Return searchStringPosition
            End If
        Next
        Return -1
    End Function
#End Region

#Region "Routine gestione tastiera"

    Private Sub PressF1() ' Scansione
        ' Acts only on Maestro hardware and only when the Ring button set bStartScan, so a plain
        ' F1 key press does nothing here.
        If Common.MAESTRO_PLUS Or Common.MAESTRO3 Then
            If bStartScan Then
                bStartScan = False
                If Not autoReadMode Then
                    readNewScannedPage = True
                Else
                    readNewScannedPage = False
                End If
                ScansioneERiconoscimento()
            End If
        End If
    End Sub

    Private Sub PressF2() ' Trova
        StopAutoRead()
        ' F2 and F3 share the stringaRicerca field, and each first stops any auto-read.
        Common.Trova(TextEditor, stringaRicerca)
    End Sub

    Private Sub PressF3() ' Trova successivo
        StopAutoRead()
        Common.TrovaSuccessivo(TextEditor, stringaRicerca)
    End Sub

    Private Sub PressF4() ' Sostituisci
        StopAutoRead()
        ' Any auto-read is stopped before replacing.
        Common.Sostituisci(TextEditor)
    End Sub

    Private Sub PressF5() ' Lettura continua (dal cursore)
        ' With an empty document, a spoken message is given instead of reading.
        If TextEditor.Text.Length = 0 Then
            Speech.SayString(Common.gsMsg_MaestroNessunTestoDaLeggere, 1)
            Exit Sub
        End If
        ' Pending messages are processed after the stop so that reading restarts cleanly from the
        ' current caret.
        StopAutoRead()
        Application.DoEvents()
        Application.DoEvents()
        Common.LeggiDalCursoreAllaFine(Me, TextEditor, 0, autoReadMode, autoReadStartPosition, autoReadEndPosition)
        Application.DoEvents()
    End Sub

    Private Sub PressF6() ' Leggi frase precedente
        StopAutoRead()
        ' The caret is moved to the start of the sentence that Common finds, and reading then
        ' restarts from there.
        Dim i = Common.TrovaInizioFrasePrecedente(TextEditor) ' Trovo inizio frase precedente
        TextEditor.SelectionStart = i
        StopAutoRead()
        Application.DoEvents()
        Application.DoEvents()
        Common.LeggiDalCursoreAllaFine(Me, TextEditor, 0, autoReadMode, autoReadStartPosition, autoReadEndPosition)
        Application.DoEvents()
    End Sub

    Private Sub PressF7() ' Leggi frase successiva
        StopAutoRead()
        ' Same as PressF6, but it moves forward to the start of the next sentence.
        Dim i = Common.TrovaInizioFraseSuccessiva(TextEditor) ' Trovo inizio frase successiva
        TextEditor.SelectionStart = i
        StopAutoRead()
        Application.DoEvents()
        Application.DoEvents()
        Common.LeggiDalCursoreAllaFine(Me, TextEditor, 0, autoReadMode, autoReadStartPosition, autoReadEndPosition)
        Application.DoEvents()
    End Sub

    Private Sub PressF8(ByVal e As PreviewKeyDownEventArgs) ' Scansiona
        StopAutoRead()
        Application.DoEvents()
        ' Nothing happens unless a scanner is in use.
        If Common.useScanner Then
            If bFirstTimeScan Then
                bFirstTimeScan = False
                If sNomeFileCorrente = "" Then
                    TextEditor.Text = ""
                End If
            End If
            If Not autoReadMode Then
                readNewScannedPage = True
            Else
                readNewScannedPage = False
            End If
            ' Only Ctrl alone turns on table mode; plain F8, or Ctrl together with another
            ' modifier, turns it off.
            If (e.Modifiers = Keys.Control) Then
                Common.bTableMode = True
            Else
                Common.bTableMode = False
            End If
            ScansioneERiconoscimento()
        End If
    End Sub

    Private Sub PressF9() ' Abbassa volume
        ' Each volume or speed step changes the synthesizer and then speaks the new value held in
        ' Common.
        Speech.AbbassaVolumeSintesi()
        Speech.SayString(Common.gsMsg_Volume & " " & Common.volumeSintesi, 0)
    End Sub

    Private Sub PressF10() ' Alza volume
        Speech.AlzaVolumeSintesi()
        Speech.SayString(Common.gsMsg_Volume & " " & Common.volumeSintesi, 0)
    End Sub

    Private Sub PressF11() ' Abbassa velocità
        Speech.AbbassaVelocitaSintesi()
        Speech.SayString(Common.gsMsg_Velocita & " " & Common.velocitaSintesi, 0)
    End Sub

#End Region

End Class
