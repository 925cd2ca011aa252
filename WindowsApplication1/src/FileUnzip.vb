' Unpacks a zip archive on a background worker while a small window reports progress on screen, on
' a Braille display and through speech. The caller fills the archive path and, if wanted, the
' force-folder flag before the form is shown. Shown starts the worker, which reads the central
' directory, picks a target folder next to the archive and extracts the entries one by one. Each
' progress step and the final result are marshalled back to the UI thread through Invoke to
' ChangeTexts and UnZipComplete, and UnZipComplete closes the form. The public fields errore,
' cancelUnZipping and sNomePathLocaleFinaleLibro carry the outcome.
Option Strict Off
Option Explicit On
Imports System.IO
Imports Microsoft.VisualBasic.Strings
Public Class FileUnzip


    Dim statoForm As New FormState
    ''' <summary>
    ''' Set to True only by UnZipComplete on the cancelled path; nothing in this class reads it.
    ''' </summary>
    Public cancelUnZipping As Boolean = False
    Public Delegate Sub UnZipCompleteSafe(ByVal cancelled As Boolean, ByVal nFile As Integer, ByVal nFileTotali As Integer)
    Public Delegate Sub ChangeTextsSafe(ByVal nFile As Integer, ByVal nFileTotali As Integer)

    ''' <summary>
    ''' Full local path of the archive to unpack; it must be set before the form is shown, because
    ''' the worker starts from Shown.
    ''' </summary>
    Public sNomeFileZIPCompletodiPathLocale As String = ""
    ''' <summary>
    ''' 0 after a run that reached the end of the loop, 1 after any exception in the worker.
    ''' </summary>
    Public errore As Integer = 0
    ''' <summary>
    ''' When True and no entry has a directory part, the files go into a new folder named after the
    ''' archive instead of loose beside it.
    ''' </summary>
    Public bForceCreateFolderIfAllFilesInRoot As Boolean = False
    ''' <summary>
    ''' Taken from the first entry's directory unless it already holds a value; e.g. target C:\books
    ''' and first entry title\a.txt give C:\books\title, and a root-level first entry gives C:\books
    ''' itself.
    ''' </summary>
    Public sNomePathLocaleFinaleLibro As String = ""
    
    Private Sub FileUnzip_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'colori
        Me.ForeColor = Common.giColoreTesto
        Me.BackColor = Common.giColoreSfondo

        'colori
        Me.MessaggioTesto.ForeColor = Common.giColoreTesto
        Me.MessaggioTesto.BackColor = Common.giColoreSfondo

    End Sub

    Private Sub FileUnzip_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim sMessaggioTesto As String

        If Common.bFullScreen Then
            statoForm.Maximize(Me)
        End If

        'lettore/sintetizzatore in background
        sMessaggioTesto = Common.gsEstrazioneSpazio + Common.gsMsg_FileSpazio + Common.gsMsg_SpazioInCorsoAttendere
        Me.MessaggioTesto.Text = sMessaggioTesto
        Braille.BrailleOutString(sMessaggioTesto, Len(sMessaggioTesto), False, 0, -1, -1)
        Speech.SayString(sMessaggioTesto, 1)

        ' Extraction starts only once the form is visible, so the opening announcement comes
        ' before the first progress message.
        Me.BackgroundWorker1.RunWorkerAsync()

    End Sub

    Private Sub MessaggioTesto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MessaggioTesto.KeyPress

    End Sub
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Dim cambiaTestoSafe As New ChangeTextsSafe(AddressOf ChangeTexts)
        Dim unZipComplete As New UnZipCompleteSafe(AddressOf Me.UnZipComplete)
        Dim nFile As Integer
        Dim nFileTotali As Integer
        Dim zip As ZipStorer = Nothing
        Dim sMyFolder As String
        Dim dir As List(Of ZipStorer.ZipFileEntry)
        Dim sNomeFileCompletoPathLocaleFinale As String
        Dim isAllFilesInZipInRootFolders As Boolean

        Try
            sMyFolder = ""
            zip = ZipStorer.Open(sNomeFileZIPCompletodiPathLocale, IO.FileAccess.Read)
            dir = zip.ReadCentralDir
            Dim msg As New Messaggio

            If bForceCreateFolderIfAllFilesInRoot Then

                'Vedo se tutti gli eBook nello zip sono nella root
                'Se ci sono sottocartelle creo solo il path, se non c'è alcuna sottocartella creo anche una sottocartella col nome del file zippato senza estensione.
                isAllFilesInZipInRootFolders = True
                ' A single entry with a directory part is enough to turn the flag off, so a
                ' dedicated folder is made only for a flat archive.
                For Each zfe As ZipStorer.ZipFileEntry In dir
                    If Path.GetDirectoryName(zfe.FilenameInZip) <> "" Then
                        isAllFilesInZipInRootFolders = False
                    End If
                Next
                If isAllFilesInZipInRootFolders Then
                    sMyFolder = IO.Path.Combine(IO.Path.GetDirectoryName(sNomeFileZIPCompletodiPathLocale), IO.Path.GetFileNameWithoutExtension(sNomeFileZIPCompletodiPathLocale))

                    ' Directory.Delete is called without the recursive flag, so it succeeds only
                    ' on an empty folder; a non-empty one throws and sends control to the Catch
                    ' block.
                    If IO.Directory.Exists(sMyFolder) Then
                        IO.Directory.Delete(sMyFolder)
                    End If
                    IO.Directory.CreateDirectory(sMyFolder)
                Else
                    'The folder is already ok
                    sMyFolder = Path.GetDirectoryName(sNomeFileZIPCompletodiPathLocale)
                End If
            Else
                sMyFolder = Path.GetDirectoryName(sNomeFileZIPCompletodiPathLocale)
            End If

            ' nFile counts from 1 so the value sent to ChangeTexts is the position of the entry
            ' being extracted.
            nFile = 1
            nFileTotali = dir.Count
            For Each entry As ZipStorer.ZipFileEntry In dir
                If sNomePathLocaleFinaleLibro = "" Then
                    sNomePathLocaleFinaleLibro = IO.Path.Combine(sMyFolder, Path.GetDirectoryName(entry.FilenameInZip))
                End If
                ' Invoke blocks the worker until ChangeTexts has run on the UI thread, so progress
                ' messages arrive in order.
                Me.Invoke(cambiaTestoSafe, New Object() {nFile, nFileTotali})
                Application.DoEvents()
                sNomeFileCompletoPathLocaleFinale = IO.Path.Combine(sMyFolder, entry.FilenameInZip.ToString)
                ' An entry is written only if its resolved path stays inside the target folder and
                ' no file of that name exists yet; existing files are kept as they are.
                If IsInsideFolder(sMyFolder, sNomeFileCompletoPathLocaleFinale) AndAlso Not IO.File.Exists(sNomeFileCompletoPathLocaleFinale) Then
                    zip.ExtractFile(entry, sNomeFileCompletoPathLocaleFinale)
                End If
                nFile += 1
            Next

            ' After the loop nFile is one past the entry count, e.g. 5 entries leave nFile at 6,
            ' so the nFile >= nFileTotali test in UnZipComplete holds; an empty archive gives 1 >=
            ' 0.
            Me.Invoke(unZipComplete, New Object() {False, nFile, nFileTotali})
            errore = 0
        Catch ex As Exception
            errore = 1
            ' The error dialog is shown on the UI thread and, because Invoke waits, it is
            ' dismissed before UnZipComplete reports the run as cancelled.
            Me.Invoke(New MethodInvoker(Sub()
                                            Dim msg1 As New Messaggio
                                            msg1.sLabel = Common.gsMsg_ErroreDecomprPinoP
                                            msg1.ShowDialog(Me)
                                        End Sub))
            Me.Invoke(unZipComplete, New Object() {True, nFile, nFileTotali})
            If zip IsNot Nothing Then zip.Close()
            Return
        End Try


        If zip IsNot Nothing Then zip.Close()

    End Sub


    ''' <summary>
    ''' Both paths are made absolute and a separator is appended to the base, so for base C:\a the
    ''' path C:\ab\x.txt does not match while C:\a\x.txt does; the comparison ignores case, and an
    ''' empty folder means the current directory.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal sFolder As String, ByVal sPath As String) As Boolean
        Dim sBase As String = Path.GetFullPath(If(String.IsNullOrEmpty(sFolder), ".", sFolder))
        If Not sBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then sBase &= Path.DirectorySeparatorChar.ToString()
        Dim sFull As String = Path.GetFullPath(sPath)
        Return sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Runs on the UI thread; a run that is neither cancelled nor finished leaves the form open.
    ''' </summary>
    Public Sub UnZipComplete(ByVal cancelled As Boolean, ByVal nFile As Integer, ByVal nFileTotali As Integer)
        Dim msg As Messaggio

        If cancelled Then
            msg = New Messaggio
            msg.sLabel = Common.gsMsg_DecomprPinoPAnnullata
            msg.ShowDialog()
            errore = 1
            cancelUnZipping = True
            Me.Close()
            Return
        End If

        ' The worker passes the count one past the last entry, so this branch is taken after every
        ' completed loop.
        If nFile >= nFileTotali Then
            errore = 0
            msg = New Messaggio
            msg.sLabel = Common.gsMsg_FineDecomprPinoP
            msg.ShowDialog()
            'termine del lavoro ed uscita
            Me.Close()
            Return
        End If

    End Sub

    Public Sub ChangeTexts(ByVal nFile As Integer, ByVal nFileTotali As Integer)
        Dim sMessaggioTesto As String
        Dim step_ As Integer

        ' The on-screen text and Braille line are refreshed for every entry, while speech is
        ' throttled below.
        sMessaggioTesto = Common.gsMsg_DecomprFileSpazio + CStr(nFile) + Common.gsMsg_SpazioDiSpazio + CStr(nFileTotali) + Common.gsMsg_VirgolaSpazioAttendere
        MessaggioTesto.Text = sMessaggioTesto
        Braille.BrailleOutString(sMessaggioTesto, Len(sMessaggioTesto), False, 0, -1, -1)
        If nFile = 1 Then
            Speech.SayString(sMessaggioTesto, 0)
            Application.DoEvents()
        Else
            ' CInt rounds half to even, so 25 files give a step of 2 (spoken at 2, 4 … 18), 35
            ' files give 4 (spoken at 4 … 32), and fewer than 6 files give 0, which nFile never
            ' equals, so only the first message is spoken.
            step_ = CInt(nFileTotali / 10)
            If (nFile = step_ Or _
                nFile = step_ * 2 Or _
                nFile = step_ * 3 Or _
                nFile = step_ * 4 Or _
                nFile = step_ * 5 Or _
                nFile = step_ * 6 Or _
                nFile = step_ * 7 Or _
                nFile = step_ * 8 Or _
                nFile = step_ * 9) Then

                Speech.SayString(CStr(nFile), 0)
                Application.DoEvents()
            End If
        End If


    End Sub

End Class
