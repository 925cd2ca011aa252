' Lists the audiobook folders in the default audiobook directory and offers commands on the
' selected one: play, delete, export to another drive or import from one. Enter on a book opens a
' command picker built from MainMenu, and the chosen entry's Open delegate runs. Escape, or
' choosing the final "Indietro" item, closes the form. BooksDir mirrors the list items by index,
' so PopulateList runs after each change on disk. Import and export scan removable and fixed
' drives other than C:\ and copy whole folder trees through CopyBook and cloneDirectory.
Imports WindowsApplication1.Winlucy.GUI

Namespace Winlucy.Dialogs
Public Class Audioteca

#Region "Menu handling"
    ' Menu definition
    Protected Structure WinlucyMenuItem
        Dim Name As String
        ''' <summary>
        ''' Called when the entry is picked. Enter is Nothing in every entry and is not called here.
        ''' </summary>
        Dim Open As WinlucyRout
        Dim Enter As WinlucyRout
        Public Sub New(ByVal aName As String, ByVal aOpen As WinlucyRout, aEnter As WinlucyRout)
            Name = aName
            Open = aOpen
            Enter = aEnter
        End Sub
    End Structure
    Protected Delegate Sub WinlucyRout()
    ''' <summary>
    ''' Order matters: DoEnter1 calls MainMenu(3) for import when there are no books, so Importa
    ''' must stay at index 3.
    ''' </summary>
    Dim MainMenu() As WinlucyMenuItem = {
        New WinlucyMenuItem("Ascolta", AddressOf OpenAscolta, Nothing),
        New WinlucyMenuItem("Elimina", AddressOf OpenElimina, Nothing),
        New WinlucyMenuItem("Esporta", AddressOf OpenEsporta, Nothing),
        New WinlucyMenuItem("Importa", AddressOf OpenImporta, Nothing)
    }


#End Region

    ''' <summary>
    ''' Full paths of the book folders, aligned by index with ListBox1 items. The trailing
    ''' "Indietro" item has no entry here.
    ''' </summary>
    Private BooksDir As List(Of String) = New List(Of String)
    Private CatalogPath As String = Common.CARTELLA_AUDIOLIBRI_DEFAULT + "\CatalogoGarnotor.xml"
    Private CatalogManager As BookContainer = New BookContainer()

    Private Sub Audioteca_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PopulateList()
    End Sub

    ''' <summary>
    ''' Rebuilds ListBox1 from the subfolders, sorted by full path, appends "Indietro" and selects
    ''' the first item. With no folders it shows a placeholder and "Indietro" but leaves BooksDir
    ''' unchanged.
    ''' </summary>
    Private Sub PopulateList()
        Dim dirs As String() = IO.Directory.GetDirectories(Common.CARTELLA_AUDIOLIBRI_DEFAULT)
        If dirs.Length = 0 Then
            Me.ListBox1.Items.Clear()
            Me.ListBox1.Items.Add("Nessun libro trovato")
            Me.ListBox1.Items.Add("Indietro")
            Me.ListBox1.SetSelected(0, True)
            Exit Sub
        End If
        Array.Sort(dirs)
        Me.ListBox1.BeginUpdate()
        Me.ListBox1.Items.Clear()
        BooksDir.Clear()
        For Each dir As String In dirs
            Me.ListBox1.Items.Add(New IO.DirectoryInfo(dir).Name)
            BooksDir.Add(dir)
        Next
        Me.ListBox1.Items.Add("Indietro")
        Me.ListBox1.EndUpdate()
        Me.ListBox1.SetSelected(0, True)
    End Sub

#Region "menu 1"
    Private Sub Listbox1KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox1.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Enter) : DoEnter1()
            Case ChrW(Keys.Escape) : DoExit1()
        End Select
    End Sub
    Private Sub ListBox1Enter(ByVal l As WinlucyListbox, ByVal s As String) Handles ListBox1.EnterCommand
        DoEnter1()
    End Sub
    Private Sub ListBox1Exit(ByVal l As WinlucyListbox) Handles ListBox1.ExitCommand
        DoExit1()
    End Sub
    Protected Sub DoEnter1()
        If ListBox1.SelectedItem IsNot Nothing Then
            ' The last item is always "Indietro", so choosing it closes the form.
            If ListBox1.SelectedIndex = ListBox1.Items.Count - 1 Then
                DoExit1()
                Exit Sub
            End If

            ' And evaluates both sides. When only the placeholder list is shown, the else branch
            ' offers import alone.
            If ListBox1.Items.Count > 1 And ListBox1.Items(0) <> "Nessun libro trovato" Then
                Dim s As New SelezionaStringaInLista
                s.sLabel = "Seleziona comando."
                ReDim s.stringhe(MainMenu.Count - 1)
                For i As Integer = 0 To MainMenu.Count - 1
                    s.stringhe(i) = MainMenu(i).Name
                Next i
                s.ShowDialog()
                If s.escape Then
                    Exit Sub
                End If
                ' iResult indexes MainMenu in the same order the names were copied into the
                ' picker.
                MainMenu(s.iResult).Open()
            Else
                Dim s As New SelezionaStringaInLista
                s.sLabel = "Seleziona comando."
                ' Two slots are made but only the first is filled. Whatever is confirmed,
                ' MainMenu(3) (Importa) runs.
                ReDim s.stringhe(1)
                s.stringhe(0) = "Importa"
                s.ShowDialog()
                If s.escape Then
                    Exit Sub
                End If
                MainMenu(3).Open()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reloads the catalog on each call and opens the player with the folder and the catalog entry
    ''' whose name matches the folder name.
    ''' </summary>
    Private Sub OpenAscolta()
        ' "Visualizza Libreria"
        Dim myPath = BooksDir.Item(ListBox1.SelectedIndex) & "\"
        CatalogManager.LoadCatalog(CatalogPath)
        Dim play_page As DaisyPlayer
        play_page = New DaisyPlayer(New DaisyFile(myPath), CatalogManager.GetBookByName(New IO.DirectoryInfo(myPath).Name))
        play_page.ShowDialog()
    End Sub

    ''' <summary>
    ''' Lists every subfolder of "Audiolibri" at each candidate drive root. b keeps the full paths
    ''' in the same positions as the picker strings, so iResult maps back to a source folder.
    ''' </summary>
    Private Sub OpenImporta()
        ' "Importa libro"
        Dim dev As List(Of String) = GetDrives()
        Dim pos As Integer = 0
        Dim s As New SelezionaStringaInLista
        Dim b As String()
        s.sLabel = "Seleziona libro"


        ' cerca libri sui vari device
        If dev.Count = 0 Then
            Dim m As New Messaggio
            m.sLabel = "Nessun dispositivo trovato. Previ invio."
            m.ShowDialog()
            Exit Sub
        End If

        For Each d As String In dev
            If IO.Directory.Exists(d & "Audiolibri") Then
                For Each book As String In IO.Directory.GetDirectories(d & "Audiolibri\")
                    ReDim Preserve s.stringhe(pos)
                    ReDim Preserve b(pos)
                    ' Shows the volume label, the drive root in parentheses and the folder name,
                    ' for example "LABEL (E:\)  Book".
                    s.stringhe(pos) = GetVolumeLabel(d) & " (" & d & ")  " & New IO.DirectoryInfo(book).Name
                    b(pos) = book
                    pos += 1
                Next book
            End If
        Next d

        If pos = 0 Then
            Dim m As New Messaggio
            m.sLabel = "Nessun libro trovato. Previ invio."
            m.ShowDialog()
            Exit Sub
        End If

        ' mostra lista audiolibri trovati
        s.ShowDialog()

        If s.escape Then Exit Sub

        Dim sResult As String = s.sResult
        Dim iResult As Integer = s.iResult
        ' Copies into the default directory, then rebuilds the list so the new folder appears.
        CopyBook(b(iResult), Common.CARTELLA_AUDIOLIBRI_DEFAULT & "\")
        PopulateList()
    End Sub

    ''' <summary>
    ''' Returns the label of the drive whose root name equals dev exactly, or Nothing if none
    ''' matches.
    ''' </summary>
    Private Function GetVolumeLabel(dev As String) As String
        Dim allDrivesInfo As IO.DriveInfo() = IO.DriveInfo.GetDrives()
        Dim vlabel = Nothing
        For Each di In allDrivesInfo
            If di.Name.Equals(dev) Then
                vlabel = di.VolumeLabel
            End If
        Next

        Return vlabel
    End Function

    ''' <summary>
    ''' Lets the user pick a target drive, creates "Audiolibri" at its root if it is missing, then
    ''' copies the selected book there.
    ''' </summary>
    Private Sub OpenEsporta()
        ' "Esporta libro su PEN"
        Dim dev As List(Of String) = GetDrives()
        Dim pos As Integer = 0
        Dim s As New SelezionaStringaInLista
        s.sLabel = "Seleziona dispositivo"
        ' cerca libri sui vari device

        If dev.Count = 0 Then
            Dim m As New Messaggio
            m.sLabel = "Nessun dispositivo trovato. Previ invio."
            m.ShowDialog()
            Exit Sub
        End If
        For Each d As String In dev
            ReDim Preserve s.stringhe(pos)
            s.stringhe(pos) = d
            pos += 1
        Next

        ' mostra lista audiolibri trovati
        s.ShowDialog()
        If s.escape Then Exit Sub
        Dim sResult As String = s.sResult
        ' Drive roots end in a backslash, so appending "Audiolibri" directly gives a folder at the
        ' drive root.
        If Not IO.Directory.Exists(sResult & "Audiolibri") Then
            IO.Directory.CreateDirectory(sResult & "Audiolibri")
        End If

        CopyBook(BooksDir.Item(ListBox1.SelectedIndex), sResult & "Audiolibri\")
    End Sub
    ''' <summary>
    ''' Returns root names such as "E:\" for removable and fixed drives, leaving out C:\. The
    ''' trailing backslash lets callers append folder names directly.
    ''' </summary>
    Private Function GetDrives() As List(Of String)
        Dim allDrivesInfo As IO.DriveInfo() = IO.DriveInfo.GetDrives()
        Dim res As List(Of String) = New List(Of String)
        For Each di In allDrivesInfo
            If di.Name <> "C:\" And (di.DriveType = IO.DriveType.Removable Or di.DriveType = IO.DriveType.Fixed) Then
                res.Add(di.Name)
            End If
        Next

        Return res
    End Function

    ''' <summary>
    ''' Copies src into a subfolder of dest with the same name. If that folder exists, it overwrites
    ''' only after a yes answer, copying files over existing ones without removing any extras.
    ''' </summary>
    Private Sub CopyBook(src As String, dest As String)
        dest = dest & "\" & New IO.DirectoryInfo(src).Name
        If IO.Directory.Exists(dest) Then
            Dim s As New SiNo
            s.sLabel = "Libro già esistente. Vuoi sovrascriverlo?"
            s.ShowDialog()
            If s.sResult = Common.gsMsg_Si Then
                cloneDirectory(src, dest & "\")
                Dim m As New Messaggio
                m.sLabel = "Libro sovrascritto. Previ invio."
                m.ShowDialog()
            End If
        Else
            IO.Directory.CreateDirectory(dest)
            cloneDirectory(src, dest & "\")
            Dim m As New Messaggio
            m.sLabel = "Libro copiato. Previ invio."
            m.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Recursively recreates root's folder tree under dest, then copies root's own files.
    ''' </summary>
    Private Sub cloneDirectory(root As String, dest As String)
        ' Sottocartelle.
        Dim subDirs As String() = IO.Directory.GetDirectories(root)
        For Each file As String In subDirs
            Dim Subdir As String = file
            Dim dirName As String = IO.Path.GetFileName(file)
            If Not IO.Directory.Exists(IO.Path.Combine(dest, dirName)) Then
                IO.Directory.CreateDirectory(IO.Path.Combine(dest, dirName))
            End If
            cloneDirectory(Subdir, IO.Path.Combine(dest, dirName))
        Next

        For Each file As String In System.IO.Directory.GetFiles(root)
            ' True lets same-named files in dest be replaced. Files in dest that root lacks are
            ' left in place.
            System.IO.File.Copy(file, IO.Path.Combine(dest, IO.Path.GetFileName(file)), True)
        Next

    End Sub

    ''' <summary>
    ''' Deletes the whole folder tree after confirmation. The list is rebuilt whether or not
    ''' anything was deleted.
    ''' </summary>
    Private Sub OpenElimina()
        ' "Cancella libro"
        Dim dir As String = BooksDir.Item(ListBox1.SelectedIndex)
        Dim s As New SiNo
        s.sLabel = "Vuoi eliminare il libro? L'operazione è irreversibile."
        s.ShowDialog()
        If s.sResult = Common.gsMsg_Si Then
            IO.Directory.Delete(dir, True)
            Dim m As New Messaggio
            m.sLabel = "Libro eliminato. Previ invio."
            m.ShowDialog()
        End If
        PopulateList()
    End Sub

    Protected Sub DoExit1()
        Me.Close()
    End Sub
#End Region

End Class
End Namespace
