' Stand-in for ZipStorer (a small single-file zip library, not served here), written over
' System.IO.Compression.ZipArchive. Only the members WinLucy calls: Open, ReadCentralDir,
' ExtractFile, Close and ZipFileEntry.FilenameInZip. It sits in the global namespace because
' the callers name it unqualified (FileUnzip.vb, WebLAdige.vb).
Imports System.Collections.Generic
Imports System.IO
Imports System.IO.Compression

Public Class ZipStorer

    ''' <summary>One entry of the archive's central directory.</summary>
    Public Class ZipFileEntry
        ''' <summary>The entry's name inside the archive, folders included ("dir/a.txt").</summary>
        Public FilenameInZip As String
        Friend Voce As ZipArchiveEntry
    End Class

    Private archivio As ZipArchive

    ''' <summary>Opens an existing archive; FileAccess.Read opens it read-only.</summary>
    Public Shared Function Open(ByVal filename As String, ByVal access As FileAccess) As ZipStorer
        Dim modo As ZipArchiveMode = If(access = FileAccess.Read, ZipArchiveMode.Read, ZipArchiveMode.Update)
        Dim flusso As New FileStream(filename, FileMode.Open, If(access = FileAccess.Read, FileAccess.Read, FileAccess.ReadWrite))
        Dim zip As New ZipStorer
        Try
            zip.archivio = New ZipArchive(flusso, modo, False)
        Catch
            flusso.Dispose()
            Throw
        End Try
        Return zip
    End Function

    ''' <summary>Lists the entries in archive order.</summary>
    Public Function ReadCentralDir() As List(Of ZipFileEntry)
        Dim elenco As New List(Of ZipFileEntry)
        For Each voce As ZipArchiveEntry In archivio.Entries
            elenco.Add(New ZipFileEntry With {.FilenameInZip = voce.FullName, .Voce = voce})
        Next
        Return elenco
    End Function

    ''' <summary>
    ''' Writes the entry's data to filename, creating its folder. A folder entry (name ending in
    ''' "/") only creates the folder. Returns False when the entry cannot be read.
    ''' </summary>
    Public Function ExtractFile(ByVal zfe As ZipFileEntry, ByVal filename As String) As Boolean
        Try
            If zfe.FilenameInZip.EndsWith("/") OrElse zfe.FilenameInZip.EndsWith("\") Then
                Directory.CreateDirectory(filename)
                Return True
            End If
            Dim cartella As String = Path.GetDirectoryName(Path.GetFullPath(filename))
            If Not Directory.Exists(cartella) Then Directory.CreateDirectory(cartella)
            Using origine As Stream = zfe.Voce.Open(), destinazione As New FileStream(filename, FileMode.Create, FileAccess.Write)
                origine.CopyTo(destinazione)
            End Using
            File.SetLastWriteTime(filename, zfe.Voce.LastWriteTime.DateTime)
            Return True
        Catch ex As InvalidDataException
            Return False
        End Try
    End Function

    ''' <summary>Closes the archive and its file.</summary>
    Public Sub Close()
        If archivio IsNot Nothing Then
            archivio.Dispose()
            archivio = Nothing
        End If
    End Sub

End Class
