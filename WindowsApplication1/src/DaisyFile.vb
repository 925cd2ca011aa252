Imports System.Xml.Linq
Imports System.IO.Directory
Public Class DaisyFile
    Public DaisyPath As String = ""
    Public Chapters As List(Of DaisyChapter) = New List(Of DaisyChapter)

    'Load a Daisy in search of chapters from the archive path.
    Public Sub New(ByVal path As String)
        ' Loading starts at construction. The path is joined directly to "ncc.html" and to SMIL
        ' file names, so it needs a trailing separator, as in "vic\".
        LoadDaisy(path)
    End Sub


    ' Load a Daisy in search of chapters from the archive path.
    Public Sub LoadDaisy(ByVal path As String)


        DaisyPath = path

        ' Detect the DaisyChapters from the file path + ncc.html
        MakeDaisy(path, ParseNcc(path))

        ' If no chapter is present, look for mp3 files
        If Chapters.Count = 0 Then MakeMp3(path)

    End Sub

    ''' <summary>
    ''' Sums the lengths of all chapters before index c, which places the chapters back to back on
    ''' one timeline. For example, lengths 10, 20 and 30 with c = 2 give 30. c = 0 gives 0, and a c
    ''' greater than Count throws.
    ''' </summary>
    Public Function GetDaisyStart(ByVal c As Integer) As Double
        Dim res As Double = 0
        For i = 0 To c - 1
            res += Chapters(i).ChapterLength
        Next

        Return res
    End Function

    Public Function GetDaisyLength() As Double
        Dim aTime As Double = 0
        For Each ch In Chapters
            aTime += ch.ChapterLength
        Next
        Return aTime

    End Function


    ''' <summary>
    ''' Maps a time on the whole-book timeline to a chapter index and a part index. A time equal to
    ''' a chapter's end matches that chapter, because only times strictly past the end are skipped.
    ''' GetDaisyStart is recomputed on each pass, so the cost grows with the square of the chapter
    ''' count.
    ''' </summary>
    Public Function GetDaisyPosition(ByVal aTime As Double, ByRef aChapter As Integer, ByRef aPart As Integer) As Boolean
        aChapter = 0
        aPart = 0
        Dim chstime As Double
        Dim chetime As Double

        For i As Integer = 0 To Chapters.Count - 1
            chstime = GetDaisyStart(i)
            chetime = chstime + Chapters(i).ChapterLength

            ' Each chapter starts where the previous one ends, so this branch is reached only for
            ' a time before zero at the first chapter. That time is clamped to chapter 0, part 0.
            If aTime < chstime Then  ' Before of starting chapter
                aChapter = i
                aPart = 0
                Return True

            ElseIf aTime > chetime Then
                Continue For

            Else

                ' The time is made relative to the chapter, and PartInChapter adds back the first
                ' clip-begin. For lengths 10 and 20 and aTime 15, chapter 1 spans 10 to 30 and
                ' gets 5. If no part matches, aPart stays 0.
                Chapters(i).PartInChapter(aTime - chstime, aPart)
                aChapter = i
                Return True

            End If
        Next

        ' A time past the total length ends here, with both outputs left at 0.
        Return False

    End Function


    ' Create the daisy chapters based on the audio files mp3
    Private Sub MakeMp3(ByVal path As String)
        Chapters.Clear()

        Dim pl As WMPLib.WindowsMediaPlayer
        ' Only the top level of the folder is searched, not subfolders.
        Dim fileMp3() As String = System.IO.Directory.GetFiles(path, "*.mp3")

        If fileMp3.Length = 0 Then Exit Sub

        Try
            ' One player is reused for every file. If it cannot be created, Chapters stays empty.
            pl = New WMPLib.WindowsMediaPlayerClass
            pl.settings.autoStart = False

        Catch
            Exit Sub
        End Try

        Try
            ' The sort order becomes the chapter order, so "10.mp3" comes before "2.mp3".
            System.Array.Sort(fileMp3)
        Catch
        End Try

        For Each mp3 As String In fileMp3
            Dim ch As DaisyChapter = DaisyChapter.ParseMP3(mp3, pl)
            If ch IsNot Nothing Then Chapters.Add(ch)

        Next

        Try
            CObj(pl).Dispose()
        Catch
        End Try
    End Sub

    '  Create the daisy chapters based on the xml Daisy
    Private Sub MakeDaisy(ByVal path As String, ByVal doc As XDocument)
        Chapters.Clear()

        For Each el As XElement In doc.Descendants
            ' The match is on the serialized start tag, so a bare <body> with no attributes does
            ' not match.
            If el.ToString().Trim().ToLower().StartsWith("<body ") Then
                MakeBody(path, el)
            End If
        Next

    End Sub

    Private Sub MakeBody(ByVal path As String, ByVal elem As XElement)
        For Each el As XElement In elem.Descendants
            ' This also matches head, html or hr. DaisyChapter.Parse rejects any tag whose third
            ' character is not a digit from 1 to 6.
            If el.ToString().Trim().ToLower().StartsWith("<h") Then
                Dim ch As DaisyChapter = DaisyChapter.Parse(path, el)
                ' Headings whose SMIL gave no valid audio parts are dropped.
                If ch IsNot Nothing AndAlso ch.Parts.Count > 0 Then Chapters.Add(ch)
            End If

        Next
    End Sub


    Private Function OpenNCC(ByVal path As String) As String
        Try
            Return Microsoft.VisualBasic.FileIO.FileSystem.ReadAllText(path & "ncc.html")
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' XDocument.Parse needs well-formed XML. A missing file (OpenNCC gives "") or non-XML HTML
    ''' yields an empty document, which leads LoadDaisy to fall back to mp3 files.
    ''' </summary>
    Private Function ParseNcc(ByVal path As String) As XDocument
        Try
            Return XDocument.Parse(OpenNCC(path))
        Catch
            Return New XDocument
        End Try
    End Function

End Class
