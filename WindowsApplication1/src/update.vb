Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
''' <summary>
''' Applies an update package once the program has closed. Main takes the package path as its only
''' argument and checks once a second, up to twenty times, for a window titled "WinLucy". When that
''' window is gone, CheckExtension chooses by extension: an .exe is run as an installer, and a .zip
''' is extracted and copied over the folder above this one, after which WinLucy.exe is started
''' again. Main, CheckExtension, executeInstaller and UnZip all read the package path from
''' UpdateFile.
''' </summary>
Module update
    ''' <summary>
    ''' Empty unless Main gets exactly one argument, and then no update is tried.
    ''' </summary>
    Private UpdateFile As String

    ''' <summary>
    ''' FindWindow returns zero when no top-level window has the given title; a null class name
    ''' matches any class.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="FindWindow", SetLastError:=True)>
    Private Function FindWindow(lpClassName As String, lpWindowName As String) As IntPtr
    End Function

    Private Sub executeInstaller()
        Dim process As New Process()
        process.StartInfo.FileName = UpdateFile
        process.StartInfo.Arguments = "/verysilent"
        Try
            ' Start returns at once, without waiting for the installer to finish.
            process.Start()

        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

    End Sub

    Private Sub UnZipWinlucy()
        ' Initialize folder path where winlucy.exe is expected to be found
        Dim folderPath As String = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory).Parent.FullName

        Dim winlucyExePath As String = folderPath & "\Winlucy.exe"

        ' Call the Start method to launch application
        Try
            Dim process As New Process() With {
                                .StartInfo = New ProcessStartInfo() With {
                                    .FileName = winlucyExePath
                                }
                            }
            process.Start()
        Catch ex As Exception
            Console.WriteLine("Errore: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Files already in dest are overwritten, and files found only in dest are left. For example,
    ''' root\lib\a.dll is copied to dest\lib\a.dll.
    ''' </summary>
    Private Sub cloneDirectory(ByVal root As String, ByVal dest As String)
        'recursively goes through the tree structure in the folder root
        'and does a copy of each of the files encountered
        'on the way, it re-creates the directory structure
        'into the folder dest
        For Each folder In Directory.GetDirectories(root)
            Dim folderName As String = Path.GetFileName(folder)
            Dim destFolder As String = Path.Combine(dest, folderName)
            If Not Directory.Exists(destFolder) Then
                Directory.CreateDirectory(destFolder)
            End If
            cloneDirectory(folder, Path.Combine(dest, folderName))
        Next

        For Each filePath In Directory.GetFiles(root)
            File.Copy(filePath, Path.Combine(dest, Path.GetFileName(filePath)), True)
        Next

    End Sub


    Private Sub UnZip()
        Dim BaseFolder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim ExtractDir As String = BaseFolder & "\WinlucyTemp"
        Dim WinLucyDir As String = New DirectoryInfo(BaseFolder).Parent.FullName

        Try
            ' A leftover extraction is removed first, because ExtractToDirectory throws if a file
            ' it would write already exists.
            If Directory.Exists(ExtractDir) Then
                Directory.Delete(ExtractDir, True)
            End If

            System.IO.Compression.ZipFile.ExtractToDirectory(UpdateFile, ExtractDir)

            cloneDirectory(ExtractDir, WinLucyDir)

        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

        ' WinLucy is started even if extracting or copying failed, since the Try above only logs
        ' the error.
        Try
            Dim process As New Process() With {
                                .StartInfo = New ProcessStartInfo() With {
                                    .FileName = WinLucyDir & "\WinLucy.exe"
                                }
                            }
            process.Start()
        Catch ex As Exception
            Console.WriteLine("Errore: " & ex.Message)
        End Try

    End Sub


    Private Sub CheckExtension()
        Dim FileInfoByNewFile As New FileInfo(UpdateFile)
        ' Lower-casing lets ".ZIP" match; any other extension does nothing.
        Select Case FileInfoByNewFile.Extension.ToLower()
            Case ".exe"
                executeInstaller()
            Case ".zip"
                UnZip()
        End Select
    End Sub

    Public Sub Main(ByVal args As String())

        If args.Count = 1 Then UpdateFile = args(0) Else UpdateFile = ""
        If Not String.IsNullOrEmpty(UpdateFile) Then

            ' The wait comes before each check. If the window is still open after about twenty
            ' seconds, the update is not applied.
            For i = 1 To 20
                Thread.Sleep(1000)
                If FindWindow(Nothing, "WinLucy") = 0 Then
                    CheckExtension()
                    Exit For
                End If
            Next

            Return
        End If

    End Sub

End Module
