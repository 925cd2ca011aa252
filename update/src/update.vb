' Applies an update package once the WinLucy window has closed. Main takes the package path from
' its single argument, then polls for a window titled "WinLucy" once a second. When no such window
' is found, CheckExtension picks a path by file extension. An .exe is started as a silent
' installer. A .zip is extracted to a temporary folder, copied over the application folder, and
' WinLucy.exe is relaunched.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security.Permissions
Imports System.IO.Compression

Module update
    ''' <summary>
    ''' Package path set once in Main and read by CheckExtension, executeInstaller and UnZip.
    ''' </summary>
    Dim UpdateFile As String


    ''' <summary>
    ''' With a Nothing class name, FindWindow matches on window title alone and returns IntPtr.Zero
    ''' when no window has that title.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="FindWindow", SetLastError:=True)> _
    Private Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function


    Private Sub executeInstaller()
        Try
            ' chiamo installer silente
            Dim installer As New Process()
            ' Start returns without waiting, so the updater can exit while the installer is still
            ' running.
            installer.StartInfo.FileName = UpdateFile
            installer.StartInfo.Arguments = "/verysilent"

            installer.Start()

        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Relaunches Winlucy.exe from the parent of the updater's base directory, one level up, unlike
    ''' UnZip, which goes two levels up.
    ''' </summary>
    Private Sub UnZipWinlucy()
        Dim folderExe As String = System.AppDomain.CurrentDomain.BaseDirectory
        Dim UpdaterDir As New System.IO.DirectoryInfo(folderExe)
        Dim WinLucyDir As String = UpdaterDir.Parent.FullName

        Try

        Catch ex As Exception

            Console.WriteLine(ex.Message)
        End Try
        Try
            Dim winLucyProcess As New Process()
            winLucyProcess.StartInfo.FileName = WinLucyDir + "\Winlucy.exe"

            winLucyProcess.Start()
        Catch ex As Exception
            Console.WriteLine("Errore: " + ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Recursively mirrors root into dest. Subfolders are created when missing, and existing files
    ''' are overwritten.
    ''' </summary>
    Private Sub cloneDirectory(ByVal root As String, ByVal dest As String)

        'copio anche sottocartelle

        For Each folder As String In Directory.GetDirectories(root)

            Dim folderName As String = Path.GetFileName(folder)
            If Not Directory.Exists(Path.Combine(dest, folderName)) Then
                Directory.CreateDirectory(Path.Combine(dest, folderName))
            End If
            cloneDirectory(folder, Path.Combine(dest, folderName))
        Next

        For Each filePath As String In Directory.GetFiles(root)

            File.Copy(filePath, Path.Combine(dest, Path.GetFileName(filePath)), True)

        Next
    End Sub

    Private Sub UnZip()

        Dim folderExe As String = System.AppDomain.CurrentDomain.BaseDirectory
        ' Concatenated straight onto the base directory, so this relies on that path ending with a
        ' separator.
        Dim ExtractDir As String = folderExe + "WinlucyTemp"


        Dim UpdaterDir As New System.IO.DirectoryInfo(folderExe)
        Dim WinLucyDir As String = UpdaterDir.Parent.Parent.FullName

        Try

            ' Clears any previous extraction so leftover files cannot clash with the new ones.
            If (Directory.Exists(ExtractDir)) Then

                Directory.Delete(ExtractDir, True)

            End If
            ZipFile.ExtractToDirectory(UpdateFile, ExtractDir)
            cloneDirectory(ExtractDir, WinLucyDir)

        Catch ex As Exception
            Console.WriteLine("Errore: " + ex.Message)
        End Try

        ' A separate Try means WinLucy is relaunched even if extraction or copying failed.
        Try

            Dim winLucyProcess As New Process()
            winLucyProcess.StartInfo.FileName = Path.Combine(WinLucyDir, "WinLucy.exe")

            winLucyProcess.Start()

        Catch ex As Exception

        End Try


    End Sub
    Private Sub CheckExtension()

        Dim fi As New FileInfo(UpdateFile)

        ' Lowercasing lets ".ZIP" match, and any other extension does nothing.
        Select Case fi.Extension.ToLower

            Case ".exe"
                executeInstaller()
            Case ".zip"
                UnZip()

            Case Else

        End Select
    End Sub


    Public Sub Main(ByVal args() As String)

        ' Any argument count other than one leaves UpdateFile empty, so the updater does nothing.
        If args.Count = 1 Then
            UpdateFile = args(0)
        Else : UpdateFile = ""
        End If

        If Not String.IsNullOrEmpty(UpdateFile) Then

            Dim Poll As Integer = 1

            ' Gives the application about 20 seconds to close. If the window is still there after
            ' the 20th check, no update is applied.
            For Poll = 1 To 20 Step 1

                System.Threading.Thread.Sleep(1000)

                Dim handleWinLucy = FindWindow(Nothing, "WinLucy")

                If handleWinLucy = IntPtr.Zero Then
                    CheckExtension()
                    Exit For
                End If

            Next

        End If

    End Sub

End Module
