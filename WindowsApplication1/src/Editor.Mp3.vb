' Generates numbered audio files in the background and provides small editor helpers. A
' BackgroundWorker walks the text blocks in sBlocchiDiTesto. For each block it makes a WAV with
' Text2WaveFile, converts it with ConvertWav2Mp3 and deletes the WAV. Every progress text and
' dialog goes to the form thread through Invoke and the two delegate types. Mp3CreationComplete
' reports the outcome when the loop finishes, is cancelled or throws. When the form is shown it
' also wires timer and serial-port pin handlers for the button hardware, and other helpers sort
' the selected lines or show paragraph marks.
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Management

Imports System.Net.Sockets
Imports Microsoft.Win32

Imports System.Xml.Serialization
Imports System.Text.Encoding
Imports WindowsApplication1.Winlucy.CoreSpeech
Imports WindowsApplication1.Winlucy.GUI
Imports TalteVan

Partial Public Class Editor
    Inherits WinlucyForm


#Region "Declarations"

#End Region

#Region "Helpers"
    Private Sub TimerButtons_Tick(sender As Object, e As EventArgs)
        ' Counts ticks since a button press; once TEMPO_DI_ATTESA_PRESSIONE_TASTO ticks have
        ' passed, the timer is stopped and the counter reset so the next press starts from zero.
        tempoTrascorsoDaPressioneTasto = tempoTrascorsoDaPressioneTasto + 1
        If tempoTrascorsoDaPressioneTasto >= TEMPO_DI_ATTESA_PRESSIONE_TASTO Then
            With timerButtons
                .Stop()
                .Enabled = False
            End With
            tempoTrascorsoDaPressioneTasto = 0
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so it reaches controls only through Invoke; numMp3Files,
    ''' sBlocchiDiTesto, sNomeCartellaMp3Completo and sNomeMp3 are read here and must be set before
    ''' the worker starts.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim dlgErrore As New Messaggio

        Try
            For i = 0 To numMp3Files - 1
                Dim ttc As New ChangeTextsSafe(AddressOf ChangeTexts)
                Invoke(ttc, i + 1, numMp3Files)

                Dim sWavPath As String = ""
                ' Zero-pads the 1-based index to three digits: i=0 gives 001, i=9 gives 010, i=99
                ' gives 100, and from 1000 on the number simply grows longer.
                If i + 1 < 10 Then
                    sWavPath = Path.Combine(sNomeCartellaMp3Completo, sNomeMp3 & "00" & CStr(i + 1) & ".wav")
                ElseIf i + 1 < 100 Then
                    sWavPath = Path.Combine(sNomeCartellaMp3Completo, sNomeMp3 & "0" & CStr(i + 1) & ".wav")
                Else
                    sWavPath = Path.Combine(sNomeCartellaMp3Completo, sNomeMp3 & CStr(i + 1) & ".wav")
                End If

                Application.DoEvents()

                ' A failed step shows the error, hides the progress message and returns without
                ' calling Mp3CreationComplete; files already created stay on disk.
                If Text2WaveFile(sBlocchiDiTesto(i), sWavPath) = False Then
                    dlgErrore.sLabel = gsMsg_ErroreCreazioneFileAudio
                    Invoke(New MethodInvoker(Sub() dlgErrore.ShowDialog()))
                    Invoke(New MethodInvoker(Sub() MessaggioRapido.Visible = False))

                    Exit Sub
                End If

                Application.DoEvents()

                If ConvertWav2Mp3(sWavPath) = False Then
                    dlgErrore.sLabel = gsMsg_ErroreCreazioneFileAudio
                    Invoke(New MethodInvoker(Sub() dlgErrore.ShowDialog()))
                    Invoke(New MethodInvoker(Sub() MessaggioRapido.Visible = False))

                    Exit Sub
                End If

                Application.DoEvents()

                ' The WAV is only an intermediate file and is removed once its MP3 has been made.
                If File.Exists(sWavPath) Then
                    File.Delete(sWavPath)
                End If

                Application.DoEvents()

                ' Cancellation is checked only after a file is fully done, so the block in
                ' progress always completes first.
                If BackgroundWorker1.CancellationPending = True Then
                    Dim cmcc As New Mp3CreationCompleteSafe(AddressOf Mp3CreationComplete)
                    Invoke(cmcc, True)

                    Exit Sub
                End If
            Next

            ' Invoke waits for the delegate to return, so the completion dialog is closed before
            ' the progress message is hidden.
            Dim mcc As New Mp3CreationCompleteSafe(AddressOf Mp3CreationComplete)
            Invoke(mcc, False)
            Invoke(New MethodInvoker(Sub() MessaggioRapido.Visible = False))
        Catch ex As Exception
            ' Any exception shows the error dialog and then reports the run as cancelled.
            dlgErrore.sLabel = gsMsg_ErroreCreazioneFileAudio
            Invoke(New MethodInvoker(Sub() dlgErrore.ShowDialog()))
            Dim cmcc As New Mp3CreationCompleteSafe(AddressOf Mp3CreationComplete)
            Invoke(cmcc, True)
        End Try
    End Sub

    Public Delegate Sub ChangeTextsSafe(ByVal nFile As Integer, ByVal nFileTotali As Integer)
    ''' <summary>
    ''' Shows either the cancellation notice or the success message; it creates and shows dialogs,
    ''' so it must run on the UI thread, which the worker ensures through Invoke.
    ''' </summary>
    Private Sub Mp3CreationComplete(ByVal cancelled As Boolean)
        Dim dlgOk As New Messaggio

        If cancelled Then
            Dim dlgAnnullato As New Messaggio
            dlgAnnullato.sLabel = "Creazione mp3 annullata!"
            dlgAnnullato.ShowDialog()

            Exit Sub
        End If

        ' Imposto il messaggio al termine della creazione di tutti gli mp3
        dlgOk.sLabel = gsMsg_CreazioneFileAudioOk
        dlgOk.ShowDialog()
    End Sub

    Public Delegate Sub Mp3CreationCompleteSafe(ByVal cancelled As Boolean)
    Private Sub ChangeTexts(ByVal nFile As Integer, ByVal nFileTotali As Integer)
        ' The same text goes to the label and to the Braille output, with its full length passed
        ' to BrailleOutString; nFileTotali is not used here.
        Dim sTextToDisplay As String = "Creazione file" & CStr(nFile) & " in corso, attendere..."
        MessaggioRapido.Text = sTextToDisplay
        BrailleOutString(sTextToDisplay, sTextToDisplay.Length, False, 0, -1, -1)
    End Sub

    Private Sub Editor_Enter(sender As Object, e As EventArgs) Handles Me.Enter
    End Sub
    Private Sub Editor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    End Sub
    
    Private Sub Editor_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If bFullScreen Then
            statoForm.Maximize(Me)
        End If

        ' The pending phrase is spoken once and then cleared so a later call does not repeat it.
        If sStringToSay <> "" Then
            SayString(sStringToSay, 1)
            sStringToSay = ""
        End If

        ' Button hardware is set up only for the MAESTRO_PLUS or MAESTRO3 models; failures are
        ' only logged, so the editor still opens.
        If MAESTRO_PLUS Or MAESTRO3 Then
            Try
                AddHandler timer1.Elapsed, AddressOf Timer1_Tick
                If MAESTRO3 Then AddHandler timerButtons.Elapsed, AddressOf TimerButtons_Tick

                ' The serial port is opened only when comPortButton1 is Nothing; the PinChanged
                ' handler depends on the model, and MAESTRO_PLUS wins if both flags are set.
                If comPortButton1 Is Nothing Then
                    Try
                        Open_SerialPortPulsanteMaestroPlus()
                        Log("Add Handler MaestroPlusButtonPressed")
                        If MAESTRO_PLUS Then
                            AddHandler comPortButton1.PinChanged, AddressOf MaestroPlusButtonPressed
                        ElseIf MAESTRO3 Then
                            AddHandler comPortButton1.PinChanged, AddressOf Maestro3ButtonsPressed
                        End If
                        Log("Button manager loaded")
                    Catch ex As Exception
                        Log("Errore nell'apertura della porta seriale per la gestione pulsanti")
                    End Try
                End If
            Catch ex As Exception
                Log("Error loading Button manager")
            End Try
        End If
    End Sub
#End Region

#Region "Methods"
    Private Sub SortLines(ByVal bReverse As Boolean)
        Dim s As String = TextEditor.SelectedText.Trim
        ' Skips the selection's leading whitespace so pos lands on the first character of the
        ' trimmed text, which is n characters long. Example: selection "  b\na " starting at 10
        ' gives pos 12 and n 3, and it is replaced by "a\nb\n".
        Dim pos As Integer = TextEditor.SelectionStart + TextEditor.SelectedText.Length - TextEditor.SelectedText.TrimStart.Length
        Dim n As Integer = s.Length

        If s.Length = 0 Then
            Exit Sub
        End If

        Dim lines() As String = s.Split(vbLf)

        If lines Is Nothing Then Exit Sub

        Array.Sort(lines)

        If bReverse Then Array.Reverse(lines)

        Dim textToInsert As String = ""
        For Each line_string In lines
            textToInsert = textToInsert & line_string & vbLf
        Next

        ' Each sorted line is followed by a vbLf, so the replacement ends with a line break even
        ' when the selection did not.
        TextEditor.Text = TextEditor.Text.Remove(pos, n)
        TextEditor.Text = TextEditor.Text.Insert(pos, textToInsert)
    End Sub

    Private Sub MostraGliACapo(ByVal bMostra As Boolean)
        If bMostra Then
            ' Inserts a pilcrow before each line feed; hiding removes only pilcrows directly
            ' before a line feed, so the two calls undo each other.
            TextEditor.Text = TextEditor.Text.Replace(vbLf, "¶" & vbLf)
        Else
            TextEditor.Text = TextEditor.Text.Replace("¶" & vbLf, vbLf)
        End If
    End Sub
#End Region
End Class
