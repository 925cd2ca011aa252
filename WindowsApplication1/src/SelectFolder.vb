' Lets the user browse drives, folders and files by keyboard, with speech, braille and zoom
' feedback, and pick a file. Load shows the ready drives when sDefaultFolder is empty, and
' otherwise that folder's contents. Enter on a drive or folder reloads the list with its contents,
' Enter on the up-level entry moves to the parent folder, and Enter on a file closes the form.
' sCurrentFolder tracks the folder being shown, and an empty value stands for the drive level.
' After closing, sResult holds the chosen path, sResultFolder its folder, and escape tells whether
' Escape ended the dialog.
Imports System.Collections.ObjectModel

Public Class SelectFolder

    Dim statoForm As New FormState
    ''' <summary>
    ''' Caption of the entry appended at the end of every folder listing; Enter treats a row as
    ''' going up only when the row is last and its text equals this value.
    ''' </summary>
    Dim DICITURA_LIVELLO_SUPERIORE As String = gsMsg_VaAlLivelloSuperiore
    Public sLabel As String = ""
    Public stringhe() As String
    Public sDefaultFolder As String = ""
    Public sCurrentFolder As String = ""
    Public sResultFolder As String = ""
    Public sResult As String = ""
    Public escape As Boolean = False

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ListBox1.AccessibleName = sLabel
        ' The zoom box and braille get the label plus the item, while speech gets the item alone;
        ' e.g. label "Folder:" with item "C:\Data" shows "Folder: C:\Data" but speaks only
        ' "C:\Data".
        Dim sCurrentElement As String = ListBox1.SelectedItem.ToString
        Dim s As String = Label1.Text & " " & sCurrentElement
        WriteStringToZoom(s)
        SayString(sCurrentElement, 1)
        BrailleOutString(s, Len(s), False, 0, -1, -1)
    End Sub

    Private Sub SelectFolder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Indica che nessuna text box è attiva
        CurrentControlRTB_ReadOnly = Nothing
        CurrentControlRTB = Nothing
        CurrentControlTB = Nothing
        CurrentMe = Nothing

        ' Must be set before the list is filled, because selecting the first row raises
        ' SelectedIndexChanged, which prefixes every announcement with this text.
        Label1.Text = sLabel

        ' Attribuisce gli attributi alle varie componenti della GUI (Pannello in primis)
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        ZoomBox1.ForeColor = giColoreTesto
        ZoomBox1.BackColor = giColoreSfondo
        Label1.ForeColor = giColoreTesto
        Label1.BackColor = giColoreSfondo
        ListBox1.ForeColor = giColoreTesto
        ListBox1.BackColor = giColoreSfondo

        ' Pulisce la lista
        If sDefaultFolder = "" Then
            LoadAllDrivesIntoTheList()
        Else
            LoadAllFilesAndFolderIntoTheList(sDefaultFolder)
        End If
        ' Starts equal to the default, so an empty default means the drive level, which the Enter
        ' handler checks when a folder cannot be listed.
        sCurrentFolder = sDefaultFolder

        ' The list can stay empty only when no drive is ready, since a folder listing always holds
        ' at least the up-level entry.
        If ListBox1.Items.Count > 0 Then
            ' Seleziona il primo elemento della lista
            ListBox1.SetSelected(0, True)

            Dim s As String = Label1.Text & " " & ListBox1.SelectedItem.ToString
            BrailleOutString(s, Len(s), False, 0, -1, -1)
            SayString(s, 1)
        End If

    End Sub


    Private Sub LoadAllFilesAndFolderIntoTheList(ByVal sFolder As String)
        Dim iItems As Integer

        ' Popola la lista
        ListBox1.Items.Clear()

        ' Both collections hold full paths of the top level only, so each row's text can be passed
        ' straight to Directory.Exists, File.Exists or back to this method; a missing or
        ' unreadable folder makes these calls throw after the list was already cleared, and
        ' callers catch that and reload.
        Dim sDirectories As ReadOnlyCollection(Of String) = FileIO.FileSystem.GetDirectories(sFolder, FileIO.SearchOption.SearchTopLevelOnly, "*.*")
        Dim sFiles As ReadOnlyCollection(Of String) = FileIO.FileSystem.GetFiles(sFolder, FileIO.SearchOption.SearchTopLevelOnly, "*.*")

        ' Vengono elencate prima le cartelle e poi i files
        For Each currentDirectory As String In sDirectories
            ' Each entry is checked again, so anything removed since the listing is skipped.
            If IO.Directory.Exists(currentDirectory) Then
                iItems = ListBox1.Items.Add(currentDirectory)
                iItems.ToString()
            End If
        Next

        For Each currentFile As String In sFiles
            If IO.File.Exists(currentFile) Then
                iItems = ListBox1.Items.Add(currentFile)
                iItems.ToString()
            End If

        Next

        ' Added after all folders and files, so it always sits at the last index, where the Enter
        ' handler looks for it.
        ListBox1.Items.Add(DICITURA_LIVELLO_SUPERIORE)

        If ListBox1.Items.Count > 0 Then
            ListBox1.SetSelected(0, True)
        End If
        ListBox1.Focus()

    End Sub

    ''' <summary>
    ''' Only ready drives are listed, each by root directory.
    ''' </summary>
    Private Sub LoadAllDrivesIntoTheList()

        ' Popola la lista
        ListBox1.Items.Clear()

        Dim d As IO.DriveInfo
        For Each d In IO.DriveInfo.GetDrives()
            If (d.IsReady AndAlso d.DriveType = IO.DriveType.Removable) Then
                ' Each drive is added as its root directory, and the row's text is what Enter
                ' later tests with Directory.Exists and loads; removable and other ready drives
                ' are added the same way, so their order follows GetDrives.
                ListBox1.Items.Add(d.RootDirectory).ToString()
            ElseIf ((d.IsReady) And Not (d.DriveType = IO.DriveType.Removable)) Then
                ListBox1.Items.Add(d.RootDirectory).ToString()
            End If
        Next d

        If ListBox1.Items.Count > 0 Then
            ListBox1.SetSelected(0, True)
        End If
        ListBox1.Focus()

    End Sub


    Private Sub ListBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox1.KeyPress
        Dim i As Integer
        Dim ris As Boolean

        If e.KeyChar = ChrW(Keys.Enter) Then
            If ListBox1.SelectedItem Is Nothing Then Exit Sub
            i = ListBox1.SelectedIndex
            sResult = ListBox1.SelectedItem.ToString
            ris = False
            ' Both tests are needed so that a folder or file whose name equals the caption is not
            ' taken for the up-level entry.
            If (i = ListBox1.Items.Count - 1) And (sResult = DICITURA_LIVELLO_SUPERIORE) Then
                ' la cartella corrente è la penultima e l'ultima riga dice che bisogna andare
                ' di un livello più in alto
                Try
                    ' sCurrentFolder is assigned before loading, so it holds the parent path even
                    ' when the load fails; ris then stays False and the drive list is shown.
                    sCurrentFolder = FileIO.FileSystem.GetParentPath(sCurrentFolder)
                    LoadAllFilesAndFolderIntoTheList(sCurrentFolder)
                    ris = True
                Catch ex As Exception
                End Try
                If ris = False Then
                    ' Se è al primo livello
                    LoadAllDrivesIntoTheList()
                End If
            ElseIf IO.Directory.Exists(sResult) Then
                ' If a folder cannot be listed, the previous listing is shown again and nothing
                ' is announced.
                Try
                    ' Loading runs before sCurrentFolder is updated, so on failure the catch still
                    ' knows which folder to show again.
                    LoadAllFilesAndFolderIntoTheList(sResult)
                    sCurrentFolder = sResult
                    ris = True
                Catch ex As Exception
                    If sCurrentFolder = "" Then
                        LoadAllDrivesIntoTheList()
                    Else
                        LoadAllFilesAndFolderIntoTheList(sCurrentFolder)
                    End If
                End Try
            ElseIf IO.File.Exists(sResult) Then
                ' sResult already holds the file's full path; sResultFolder gets the folder it was
                ' listed from.
                sResultFolder = sCurrentFolder
                escape = False
                Me.Close()
                Exit Sub

            End If

        ElseIf e.KeyChar = ChrW(Keys.Escape) Then
            escape = True
            Me.Close()
            Exit Sub
        End If
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, _
                                               ByVal keyData As System.Windows.Forms.Keys) _
                                               As Boolean
        ' Disabilita il tasto ALT
        If (keyData And Keys.Alt) <> 0 Then
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function


    Private Sub WriteStringToZoom(ByVal s As String)
        ZoomBox1.Text = s
    End Sub

    Private Sub SelectFolder_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' When bFullScreen is set, statoForm maximizes the form once it is first shown.
        If bFullScreen Then
            statoForm.Maximize(Me)
        End If
    End Sub
End Class
