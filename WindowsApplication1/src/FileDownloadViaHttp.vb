' Downloads a file from an HTTP address to a local path inside a form, reporting progress on
' screen, through Braille and by speech. When the form is shown, the Shown handler deals with any
' existing local file by asking the user unless overwriting is allowed, then waiting until it is
' free and deleting it; it then announces the start and launches BackgroundWorker1. DoWork runs on
' the worker thread and copies the response into the file in 4096-byte chunks. It marshals each
' progress update to ChangeTexts, and the final outcome to DownloadComplete, through Invoke, so
' controls are touched only on the form's thread. Escape in the message box asks for confirmation
' and requests cancellation, which the loop polls between chunks; DownloadComplete closes the form
' and sets public flags recording how the download ended.
Imports System.Threading

Public Class FileDownloadViaHttp
    Inherits Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' Set to True when the user declines to download again a file that already exists, just before
    ''' the form closes without starting the worker.
    ''' </summary>
    Public bGiaScaricatoStopDownload As Boolean = False

    ''' <summary>
    ''' When greater than zero, replaces the server's ContentLength as the total used for
    ''' percentages and for choosing the speech cadence in ChangeTexts.
    ''' </summary>
    Public knownLength As Long
    Public sStartingDownloadMessage As String = gsMsg_AvvioDownloadPregoAttendere
    Public sDownloadMessage As String = gsMsg_DownloadFileInCorso
    ''' <summary>
    ''' Both this and bInitialMessageYN are ignored when bSilentDownload is True, which suppresses
    ''' the start message and the completion dialog anyway.
    ''' </summary>
    Public bFinalMessageYN As Boolean = True
    Public bInitialMessageYN As Boolean = True

    Private statoForm As New FormState
    Public bSilentDownload As Boolean = False
    ''' <summary>
    ''' When True, an existing local file is replaced without asking the user.
    ''' </summary>
    Public bOverwriteExistingFile As Boolean = False
    ''' <summary>
    ''' Set only on the cancelled path of DownloadComplete, which covers user cancellation and every
    ''' error path in DoWork.
    ''' </summary>
    Public cancelDownloading As Boolean = False
    ''' <summary>
    ''' Makes the download message be spoken once at 0 percent; DoWork resets it at the start of
    ''' each run.
    ''' </summary>
    Private zeroPercentoAnnunciato As Boolean = False

    ''' <summary>
    ''' Signatures matching ChangeTexts and DownloadComplete, so the worker thread can call them
    ''' through Invoke.
    ''' </summary>
    Delegate Sub ChangeTextsSafe(ByVal length As Long, ByVal position As Long, ByVal percent As Long, ByVal speed As Double)
    Delegate Sub DownloadCompleteSafe(ByVal cancelled As Boolean)

    ''' <summary>
    ''' Last percentage spoken aloud; ChangeTexts compares against it so the same threshold is not
    ''' announced twice.
    ''' </summary>
    Dim oldPercent As Long = 0

    ''' <summary>
    ''' Source URL and destination path; both must be set before the form is shown, because Shown
    ''' and DoWork read them.
    ''' </summary>
    Public sNomeFileCompletodiPathHttp As String = ""
    Public sNomeFileCompletodiPathLocale As String = ""
    Dim sNomeFileSenzaPathHttp As String = ""

    Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    Private Sub FileDownloadViaHttp_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        Me.MessaggioTesto.ForeColor = giColoreTesto
        Me.MessaggioTesto.BackColor = giColoreSfondo
    End Sub

    Private Sub FileDownloadViaHttp_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If bFullScreen Then statoForm.Maximize(Me)

        ' If the destination exists, the download goes ahead only when overwriting is allowed or
        ' the user confirms; Escape or No closes the form before the worker is started.
        If (System.IO.File.Exists(sNomeFileCompletodiPathLocale)) Then
            If Not bOverwriteExistingFile Then
                Dim doveroScaricarlo As New SiNo
                doveroScaricarlo.sLabel = "File già scaricato! Scaricarlo di nuovo?"
                doveroScaricarlo.defaultOption = False
                doveroScaricarlo.ShowDialog()
                If doveroScaricarlo.escape Then
                    Me.bGiaScaricatoStopDownload = True
                    Me.Close()
                    Exit Sub
                Else
                    If doveroScaricarlo.sResult = gsMsg_No Then
                        Me.bGiaScaricatoStopDownload = True
                        Me.Close()
                        Exit Sub
                    End If
                End If
            End If
            ' Polls every 100 ms, pumping messages so the form stays responsive, until
            ' File.FileInUse reports the file free; it deletes the file and then waits in the same
            ' way again.
            Dim attesa As Integer = 0
            Do While File.FileInUse(sNomeFileCompletodiPathLocale)
                Application.DoEvents()
                System.Threading.Thread.Sleep(100)
                attesa += 100
            Loop
            If (System.IO.File.Exists(sNomeFileCompletodiPathLocale)) Then
                System.IO.File.Delete(sNomeFileCompletodiPathLocale)
            End If
            attesa = 0
            Do While File.FileInUse(sNomeFileCompletodiPathLocale)
                Application.DoEvents()
                System.Threading.Thread.Sleep(100)
                attesa += 100
            Loop
        End If
        sNomeFileSenzaPathHttp = System.IO.Path.GetFileName(sNomeFileCompletodiPathHttp)
        sNomeFileSenzaPathHttp = sNomeFileSenzaPathHttp.Replace("_", " ")

        If bSilentDownload = False AndAlso bInitialMessageYN Then
            Dim messaggio As String = sStartingDownloadMessage
            Me.MessaggioTesto.Text = messaggio
            Braille.BrailleOutString(messaggio, messaggio.Length, False, 0, -1, -1)
            Speech.SayString(messaggio, 1)
        End If

        ' DoWork downloads only when the destination does not exist, so the deletion above has to
        ' complete before the worker starts.
        Me.BackgroundWorker1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Runs on the form's thread through Invoke. True arrives from user cancellation and from every
    ''' failure path, showing the cancellation notice; False shows the final message unless silent
    ''' or disabled. Both paths close the form.
    ''' </summary>
    Private Sub DownloadComplete(ByVal cancelled As Boolean)
        If cancelled Then
            Dim msg As Messaggio = New Messaggio
            msg.sLabel = gsMsg_DownlAnnullato
            msg.ShowDialog()
            Me.cancelDownloading = True
            Me.Close()
        Else
            If Not Me.bSilentDownload AndAlso bFinalMessageYN Then
                Dim msg As Messaggio = New Messaggio
                msg.sLabel = gsMsg_FineDownlPinoP
                msg.ShowDialog()
            End If
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs on the form's thread through Invoke. The label and Braille line are refreshed on every
    ''' call, while speech depends on size: above 50,000,000 bytes every change of percent is
    ''' spoken. For smaller files only crossings of 25, 50 and 75 are spoken; for example, with
    ''' oldPercent 20, percent 26 speaks "26 %", then 40 is silent and 51 is spoken.
    ''' </summary>
    Private Sub ChangeTexts(ByVal length As Long, ByVal position As Long, ByVal percent As Long, ByVal speed As Double)
        Try
            If Not Me.bSilentDownload Then
                Dim messaggio As String = "" & sDownloadMessage & " (" & percent & gsMsg_PercentoAttendere
                Me.MessaggioTesto.Text = messaggio
                Braille.BrailleOutString(messaggio, messaggio.Length, False, 0, -1, -1)


                If percent = 0 And Not zeroPercentoAnnunciato Then
                    zeroPercentoAnnunciato = True
                    Speech.SayString(sDownloadMessage, 0)
                End If
                If length > 50000000 Then
                    If Not (percent = oldPercent) Then
                        Speech.SayString(percent & " %", 1)
                        oldPercent = percent
                    End If
                Else
                    If ((percent >= 25 AndAlso oldPercent < 25) Or (percent >= 50 AndAlso oldPercent < 50) Or (percent >= 75 AndAlso oldPercent < 75)) Then
                        Speech.SayString(percent & " %", 1)
                        oldPercent = percent
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are logged, not rethrown, because an exception here would propagate through
            ' Invoke into the worker and end the download.
            Common.Log("Errore: Messaggio: " & vbCrLf & ex.Message & vbCrLf & "StackTrace: " & ex.StackTrace)
        End Try
    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        'background thread that downloads the requested file.


        Dim myHttpWebResponse As System.Net.HttpWebResponse = Nothing
        Try
            zeroPercentoAnnunciato = False
            Dim openLocation As String

            openLocation = sNomeFileCompletodiPathHttp


            'open an httpwebrequest and return the response.
            If Not (System.IO.File.Exists(sNomeFileCompletodiPathLocale)) Then

                Try 'try to instantiate a new download
                    ' Any failure while creating the request or getting the response shows an
                    ' error, then reports the download as cancelled.
                    Dim MyHttpWebRequest As System.Net.HttpWebRequest = DirectCast(System.Net.WebRequest.Create(New Uri(openLocation)), System.Net.HttpWebRequest)
                    myHttpWebResponse = DirectCast(MyHttpWebRequest.GetResponse(),  _
                        System.Net.HttpWebResponse)
                    Dim mystream As System.IO.Stream = myHttpWebResponse.GetResponseStream()

                Catch ex As Exception
                    Dim msgErro As New Messaggio
                    msgErro.sLabel = gsMsg_ErroreDownl
                    msgErro.ShowDialog()
                    Dim complDel As DownloadCompleteSafe = AddressOf Me.DownloadComplete
                    Me.Invoke(complDel, New Object() {True})
                    Exit Sub
                End Try

                ' HttpWebResponse.ContentLength is -1 when the server omits it, and then every
                ' computed percent is negative and clamped to 0 below.
                Dim length As Long = myHttpWebResponse.ContentLength
                If (knownLength > 0) Then length = knownLength

                Dim del As ChangeTextsSafe = AddressOf Me.ChangeTexts
                ' Initial report at 0 percent, so the one-time spoken announcement happens before
                ' the first chunk arrives.
                Me.Invoke(del, New Object() {length, 0, 0, 0})

                'begin reading 4kb at a time from the web response and write
                'it to the file.
                Dim saveFile As System.IO.FileStream = Nothing
                Try
                    ' FileMode.Create creates the file or truncates an existing one; an error here
                    ' reports the download as cancelled.
                    saveFile = New IO.FileStream(sNomeFileCompletodiPathLocale, IO.FileMode.Create)
                Catch ex As Exception
                    Dim msgErro As New Messaggio
                    msgErro.sLabel = gsMsg_ErroreScritt & sNomeFileCompletodiPathLocale & " " & ex.Message
                    msgErro.ShowDialog()

                    Dim complDel As DownloadCompleteSafe = AddressOf Me.DownloadComplete
                    Me.Invoke(complDel, New Object() {True})
                    Exit Sub
                End Try
                Dim iNewProgress As Long = 0
                Dim iOldProgress As Long = 0
                ' Each pass checks for cancellation, reads up to 4096 bytes, reports progress and
                ' writes; a read of 0 marks the end of the stream and is tested after the report,
                ' so the final percentage is shown.
                Do
                    'check to see if we need to break out and cancel the download.
                    If BackgroundWorker1.CancellationPending = True Then
                        Exit Do
                    End If
                    'dimension the bytes() array.
                    Dim bytes(4095) As Byte
                    Dim read As Integer
                    'read 4KB from the response stream.
                    Try
                        ' Read can return fewer than 4096 bytes, so only the count actually read
                        ' is added to progress and written.
                        read = myHttpWebResponse.GetResponseStream.Read(bytes, _
                            0, 4096)

                    Catch ex As Exception
                        Dim msgErro As New Messaggio
                        msgErro.sLabel = gsMsg_ErroreLett & ex.Message
                        msgErro.ShowDialog()
                        saveFile.Close()
                        myHttpWebResponse.Close()
                        ' On a read failure the partial file is deleted before reporting
                        ' cancelled.
                        System.IO.File.Delete(sNomeFileCompletodiPathLocale)
                        Dim complDel As DownloadCompleteSafe = AddressOf Me.DownloadComplete
                        Me.Invoke(complDel, New Object() {True})
                        Exit Sub
                    End Try
                    'increment the progress.
                    iNewProgress += read

                    ' Percent is bytes so far times 100 over the total, for example 50,000 of
                    ' 200,000 giving 25. With a length of 0 the division yields infinity, CLng
                    ' throws, and the previous value is kept; the result is clamped to 0–100
                    ' because knownLength may not match the bytes actually received.
                    Dim iOldProgressSaved As Long = iOldProgress
                    Try
                        'try, perché in alcuni casi contentlength = 0 e da errore, e questo interrompe un download normale
                        iOldProgress = CLng((iNewProgress * 100) / length)
                    Catch ex As Exception
                        iOldProgress = iOldProgressSaved
                    End Try
                    If iOldProgress > 100 Then iOldProgress = 100
                    If iOldProgress < 0 Then iOldProgress = 0

                    'Invoke the most recently created ChangeTexts delegate.
                    Me.Invoke(del, New Object() {length, iNewProgress, _
                                                 iOldProgress, 0})
                    'check to see if the stream is completed, and
                    'if it is get us out of here.
                    If read = 0 Then
                        Exit Do
                    Else  'If not then write the bytes to the file.
                        Try
                            saveFile.Write(bytes, 0, read)
                        Catch ex As Exception
                            saveFile.Close()
                            myHttpWebResponse.Close()
                            System.IO.File.Delete(sNomeFileCompletodiPathLocale)
                            ' The rethrow reaches the outer Catch, which shows the general error
                            ' and reports cancelled.
                            Throw
                        End Try

                    End If
                Loop 'otherwise it's time to get another 4KB chunk.

                'Close Response and FileStream object when finished.
                myHttpWebResponse.GetResponseStream.Close()
                ' Both streams are closed before the cancellation check, because the file cannot
                ' be deleted while still open.
                saveFile.Close()


                'Stop download and delete file if the user requested it
                If BackgroundWorker1.CancellationPending = True Then
                    ' A cancelled download leaves no partial file behind.
                    System.IO.File.Delete(sNomeFileCompletodiPathLocale)
                    Dim complDel As DownloadCompleteSafe = AddressOf Me.DownloadComplete
                    Me.Invoke(complDel, New Object() {True})
                Else

                    'if we got here, the download completed, call the most recent
                    'DownloadComplete delegate.
                    Dim complDel As DownloadCompleteSafe = AddressOf Me.DownloadComplete
                    Me.Invoke(complDel, New Object() {False})
                End If
            End If
        Catch ex As Exception
            ' Catches anything escaping the steps above, including the rethrown write error, and
            ' reports the download as cancelled.
            Dim msgErro As New Messaggio
            msgErro.sLabel = "Errore in download. Premi invio." & ex.Message
            msgErro.ShowDialog()
            Dim complDel As DownloadCompleteSafe = AddressOf Me.DownloadComplete
            Me.Invoke(complDel, New Object() {True})
        End Try
    End Sub

    ''' <summary>
    ''' Escape asks for confirmation and only the Si answer calls CancelAsync; the download actually
    ''' stops when the loop next checks CancellationPending, after the current chunk.
    ''' </summary>
    Private Sub MessaggioTesto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MessaggioTesto.KeyPress
        If (e.KeyChar = ChrW(Keys.Escape)) Then
            Dim SiNo As New SiNo
            SiNo.sLabel = gsMsg_AnnullareDownload
            SiNo.ShowDialog()
            If SiNo.escape Then Exit Sub
            If SiNo.sResult = gsMsg_No Then
            Else
                If SiNo.sResult = gsMsg_Si Then
                    Me.BackgroundWorker1.CancelAsync()
                End If
            End If
        End If
    End Sub

End Class
