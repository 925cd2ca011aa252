' Restores the uncompressed archive files from their .gz copies in CARTELLA_OBVEZA, announcing the
' start on screen, on the braille display and by speech, then showing progress. Loading the form
' either closes it at once, when every listed file is present, or starts BackgroundWorker1, which
' decompresses each missing file in list order. The worker never touches controls directly; it
' passes ChangeTexts and UnZipComplete to Me.Invoke to run on the UI thread, and UnZipComplete
' closes the form after the last file or on cancel or error. Escape in the message box asks for
' confirmation and requests cancellation, which the worker checks before each file.
Imports System.IO
Imports System.IO.Compression
Imports WindowsApplication1.Winlucy.Dialogs

Public Class ObveZaUnzip
    Inherits Winlucy.GUI.WinlucyForm


    ''' <summary>
    ''' Used by the Shown handler to maximize the form in full-screen mode.
    ''' </summary>
    Private statoForm As New FormState
    ''' <summary>
    ''' Set to True only by the cancelled branch of UnZipComplete, which is taken for a user cancel,
    ''' a missing .gz and any error in the worker, so a caller can tell after the form closes
    ''' whether the files were completed.
    ''' </summary>
    Public cancelUnZipping As Boolean = False

    Private Sub ObveZaUnzip_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.ForeColor = Common.giColoreTesto
        Me.BackColor = Common.giColoreSfondo
        Me.messaggioTesto.ForeColor = Common.giColoreTesto
        Me.messaggioTesto.BackColor = Common.giColoreSfondo


        If Not EsistonoTuttiIObveZaFiles() Then

            Me.messaggioTesto.Text = Common.gsMsg_AvvioDecomprPinoP
            Braille.BrailleOutString(Common.gsMsg_AvvioDecomprPinoP, Len(Common.gsMsg_AvvioDecomprPinoP), False, 0, -1, -1)
            Speech.SayString(Common.gsMsg_AvvioDecomprPinoP, 1)

            Me.BackgroundWorker1.RunWorkerAsync()

        Else
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Delegate types matching ChangeTexts and UnZipComplete, so the worker thread can hand them to
    ''' Me.Invoke with their arguments.
    ''' </summary>
    Public Delegate Sub ChangeTextsSafe(ByVal nFile As Integer, ByVal nFileTotali As Integer)
    Public Delegate Sub UnZipCompleteSafe(ByVal cancelled As Boolean, nFile As Integer, nFileTotali As Integer)

    ''' <summary>
    ''' Runs on the UI thread after each file and on failure. With cancelled False it closes the
    ''' form only when nFile equals nFileTotali: with 3 missing files it is called with 1 of 3, 2 of
    ''' 3 and 3 of 3, and only the last call shows the end message and closes.
    ''' </summary>
    Public Sub UnZipComplete(ByVal cancelled As Boolean, nFile As Integer, nFileTotali As Integer)

        If cancelled Then
            Dim messaggio As New Messaggio() With {.sLabel = Common.gsMsg_DecomprPinoPAnnullata}
            messaggio.ShowDialog()
            cancelUnZipping = True
            Me.Close()
            Exit Sub
        End If

        If nFile = nFileTotali Then

            Dim messaggio As New Messaggio() With {.sLabel = Common.gsMsg_FineDecomprPinoP}
            messaggio.ShowDialog()

            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' For the second of five files the label reads the prefix, 2, the "of" text, 5, then the wait
    ''' text.
    ''' </summary>
    Public Sub ChangeTexts(ByVal nFile As Integer, ByVal nFileTotali As Integer)
        Dim sMsg As String
        sMsg = Common.gsMsg_DecomprFileSpazio & CType(nFile, String) & Common.gsMsg_SpazioDiSpazio & CType(nFileTotali, String) & Common.gsMsg_VirgolaSpazioAttendere
        Me.messaggioTesto.Text = sMsg
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim nFileMancanti As Integer
        Dim nFile As Integer
        Try

            ' Counting first gives the total used in progress messages and in UnZipComplete's test
            ' for the last file; the second pass handles only the files still missing.
            nFileMancanti = 0
            For Each sFile As String In Common.ElencoObveZaFile
                If Not File.Exists(Path.Combine(Common.CARTELLA_OBVEZA, sFile)) Then
                    nFileMancanti += 1
                End If
            Next

            If nFileMancanti > 0 Then

                nFile = 1
                Dim nFileTotali As Integer = nFileMancanti

                Dim updateChangeTextsSafe As New ChangeTextsSafe(AddressOf ChangeTexts)
                Dim updateUnZipCompleteSafe As New UnZipCompleteSafe(AddressOf UnZipComplete)

                For Each sFile As String In Common.ElencoObveZaFile
                    ' Cancellation is checked once per listed name, before any work on it, so a
                    ' file already being decompressed is finished before a cancel takes effect.
                    If Me.BackgroundWorker1.CancellationPending Then
                        Me.Invoke(updateUnZipCompleteSafe, True, nFile, nFileTotali)
                        Exit Sub
                    End If

                    Dim fullString As String = Path.Combine(Common.CARTELLA_OBVEZA, sFile)
                    If Not File.Exists(fullString) Then

                        ' Each missing file is expected at the same path plus .gz; if that is
                        ' absent, the error is shown and the run ends as cancelled, leaving files
                        ' already restored in place.
                        Dim sFileGz As String = fullString & ".gz"

                        If Not File.Exists(sFileGz) Then
                            Me.Invoke(New System.Windows.Forms.MethodInvoker(Sub()
                                                                                  Dim messaggio As New Messaggio() With {.sLabel = Common.gsMsg_ErroreDecomprPinoP}
                                                                                  messaggio.ShowDialog(Me)
                                                                              End Sub))
                            Me.Invoke(updateUnZipCompleteSafe, True, nFile, nFileTotali)
                            Exit Sub
                        End If

                        Dim fi As New FileInfo(sFileGz)

                        Me.Invoke(updateChangeTextsSafe, nFile, nFileTotali)
                        ' Decompress runs on the worker thread between the two Invokes, so the
                        ' progress text is shown while it works and UnZipComplete sees this file's
                        ' number afterwards.
                        Decompress(fi)
                        Me.Invoke(updateUnZipCompleteSafe, False, nFile, nFileTotali)

                        ' Only files actually decompressed advance nFile, so it stays in step with
                        ' nFileMancanti.
                        nFile += 1

                    End If
                Next
            End If
        Catch ex As Exception
            Me.Invoke(New System.Windows.Forms.MethodInvoker(Sub()
                                                                  Dim messaggio As New Messaggio() With {.sLabel = Common.gsMsg_ErroreDecomprPinoP}
                                                                  messaggio.ShowDialog(Me)
                                                              End Sub))

            ' The total passed here is nFileMancanti, but with cancelled True UnZipComplete
            ' ignores both counts.
            Dim updateUnZipCompleteSafe As New UnZipCompleteSafe(AddressOf UnZipComplete)
            Me.Invoke(updateUnZipCompleteSafe, True, nFile, nFileMancanti)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing unless the file ends in ".gz". Writes the output next to the source, replacing
    ''' any file with that name. On an exception the partial output is removed and the exception
    ''' passes to the caller.
    ''' </summary>
    Public Sub Decompress(ByVal fi As FileInfo)

        Dim origName As String = Nothing
        Try

            If fi.Extension.ToString <> ".gz" Then
                Exit Sub
            End If


            'Get the stream of the source file.
            Using inFile As FileStream = fi.OpenRead()

            'Get original file name, for example "example.doc" from example.doc.gz.
            Dim curFile As String = fi.FullName
            ' Removing the extension from the full name gives the output path, e.g. dir\a.dat.gz
            ' becomes dir\a.dat; origName is set before the output is created, so the Catch can
            ' delete a partly written file.
            origName = curFile.Remove(curFile.Length - fi.Extension.Length)


            'Create the decompressed file.
            Using outFile As FileStream = File.Create(origName)

            'Decompress the file to the original file.
            Dim gzStream As New GZipStream(inFile, CompressionMode.Decompress)
            gzStream.CopyTo(outFile)

            'Close the streams.
            inFile.Close()
            outFile.Close()
            End Using
            End Using
        Catch ex As Exception
            If origName IsNot Nothing AndAlso File.Exists(origName) Then
                File.Delete(origName)
            End If
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Only Escape reacts, and only a Si answer requests cancellation; Escape on the confirmation
    ''' or a No answer leaves the worker running.
    ''' </summary>
    Private Sub messaggioTesto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles messaggioTesto.KeyPress
        If e.KeyChar = Chr(Keys.Escape) Then
            Dim objDialogo As New SiNo()
            objDialogo.sLabel = Common.gsMsg_AnnullareDecomprPinoP
            objDialogo.ShowDialog()
            If objDialogo.escape Then
            Else
                If objDialogo.sResult = Common.gsMsg_No Then
                ElseIf objDialogo.sResult = Common.gsMsg_Si Then
                    Me.BackgroundWorker1.CancelAsync()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' In full-screen mode the form is maximized through statoForm once it is first displayed.
    ''' </summary>
    Private Sub ObveZaUnzip_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If Common.bFullScreen Then
            statoForm.Maximize(Me)
        End If
    End Sub

End Class
