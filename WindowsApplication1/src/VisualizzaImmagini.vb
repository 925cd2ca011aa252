' Shows a keyboard-driven slideshow of the images in the configured picture folder and its
' subfolders, or of one file when sFileToOpen is set before loading. Load fills the shared files
' collection and the nImmagini count, Shown displays the first picture, and KeyUp moves
' indiceCorrente with wraparound before calling LoadImage. LoadImage replaces the PictureBox
' image, disposes the previous one, and announces the file name through speech and braille output.
' If no image is found, a message is shown and the form closes.
Imports System.Collections.ObjectModel
Imports System.IO

Public Class VisualizzaImmagini
    Dim statoForm As FormState = New FormState

    Private Sub VisualizzatoreImmagini_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Common.CurrentControlRTB_ReadOnly = Nothing
        Common.CurrentControlRTB = Nothing
        Common.CurrentControlTB = Nothing
        Common.CurrentMe = Nothing
        Common.MediaPlayerNascosto = False


        ListaImmagini.Items.Clear()
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        ListaImmagini.ForeColor = giColoreTesto
        ListaImmagini.BackColor = giColoreSfondo
        Try
            ' A single requested file takes priority over scanning the folder, and it becomes a
            ' one-item files collection so that navigation and LoadImage work the same way.
            If sFileToOpen <> "" Then
                ListaImmagini.Items.Add(IO.Path.GetFileName(sFileToOpen))
                files = New ReadOnlyCollection(Of String)({sFileToOpen})
                nImmagini = nImmagini + 1
            Else
                ' The search covers all subfolders and every extension listed, and list order
                ' follows the order of files.
                files = FileIO.FileSystem.GetFiles(gsCartellaImmagini, FileIO.SearchOption.SearchAllSubDirectories, "*.jpg", "*.jpeg", "*.bmp", "*.png", "*.gif", "*.tif", "*.tiff", "*.jpe", "*.jfif", "*.dib")
                For Each foundFile As String In files

                    ListaImmagini.Items.Add(FileIO.FileSystem.GetName(foundFile))
                    nImmagini = nImmagini + 1
                Next
            End If
        Catch ex As Exception

        End Try
        ' If the search itself throws, the exception is swallowed above, nImmagini stays 0, and
        ' the user gets the same empty-folder message.
        If nImmagini = 0 Then
            Dim msg As New Messaggio
            msg.sLabel = gsMsg_NessunaImmagineInCartella
            msg.ShowDialog()
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Holds full paths, and indiceCorrente indexes it in the range 0 to nImmagini - 1.
    ''' </summary>
    Dim files As ReadOnlyCollection(Of String)

    Public sFileToOpen As String = ""

    Private nImmagini As Integer = 0
    Private indiceCorrente As Integer = 0

    Private Sub LoadImage(ByVal sFileName As String)
        Try

            ' The old image is saved before assigning the new one so that it can be disposed,
            ' which keeps images from piling up in memory as the user browses.
            Dim oldImage As Image = PictureBox1.Image
            PictureBox1.Image = Image.FromFile(sFileName)
            If oldImage IsNot Nothing Then oldImage.Dispose()
            ' The spoken name comes from files(indiceCorrente), so callers must set the index
            ' before calling.
            Dim s As String = FileIO.FileSystem.GetName(files(indiceCorrente))
            s = s.Replace(".jpg", "")
            s = s.Replace(".jpeg", "")
            s = s.Replace(".bmp", "")
            s = s.Replace(".png", "")
            s = s.Replace(".gif", "")
            ' ".tiff" is removed before ".tif", and ".jpeg" before ".jpe"; for "foto.tiff" the
            ' reverse order would leave "fotof".
            s = s.Replace(".tiff", "")
            s = s.Replace(".tif", "")
            s = s.Replace(".jpe", "")
            s = s.Replace(".jfif", "")
            s = s.Replace(".dib", "")
            s = s.Replace(".JPG", "")
            s = s.Replace(".JPEG", "")
            s = s.Replace(".BMP", "")
            s = s.Replace(".PNG", "")
            s = s.Replace(".GIF", "")
            s = s.Replace(".TIFF", "")
            s = s.Replace(".TIF", "")
            s = s.Replace(".JPE", "")
            s = s.Replace(".JFIF", "")
            s = s.Replace(".DIB", "")
            SayString(s, 1)
            BrailleOutString(s, Len(s), False, 0, -1, -1)
            Label1.Text = s
        Catch ex As Exception
            ' On a load failure the PictureBox is emptied and the error is spoken instead of the
            ' name, so the user always hears something.
            Dim staleImage As Image = PictureBox1.Image
            PictureBox1.Image = Nothing
            If staleImage IsNot Nothing Then staleImage.Dispose()
            Dim sErr As String = IO.Path.GetFileName(sFileName) & ": " & ex.Message
            SayString(sErr, 1)
            BrailleOutString(sErr, Len(sErr), False, 0, -1, -1)
            Label1.Text = sErr
        End Try
    End Sub

    Private Sub VisualizzatoreImmagini_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
            Case Keys.Left, Keys.Up
                ' Moving back from index 0 wraps to the last image; with 3 images, 0 goes to 2.
                If indiceCorrente > 0 Then
                    indiceCorrente = indiceCorrente - 1
                Else
                    indiceCorrente = nImmagini - 1
                End If
                LoadImage(files(indiceCorrente))

            Case Keys.Right, Keys.Down, Keys.Space
                ' Moving forward from the last image wraps to 0; with 3 images, 2 goes to 0.
                If indiceCorrente < nImmagini - 1 Then
                    indiceCorrente = indiceCorrente + 1
                Else
                    indiceCorrente = 0
                End If
                LoadImage(files(indiceCorrente))

            Case Keys.Home
                indiceCorrente = 0
                LoadImage(files(indiceCorrente))

            Case Keys.End
                indiceCorrente = nImmagini - 1
                LoadImage(files(indiceCorrente))
        End Select

    End Sub

    Private Sub VisualizzatoreImmagini_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Shown comes even after Load closed the form on an empty folder: there is no picture to show.
        If nImmagini = 0 Then Exit Sub
        If bFullScreen = True Then statoForm.Maximize(Me)
        indiceCorrente = 0

        LoadImage(files(indiceCorrente))
    End Sub

    Public Delegate Sub ChangeTextsSafe()
End Class
