Imports System.Xml.Linq
Public Class DaisyChapter
    Public Level As Integer = 0
    Public Id As String = ""
    Public Title As String = ""
    Public SMIL As String = ""

    Public Parts As List(Of DaisyPart) = New List(Of DaisyPart)


    ' Create a DaisyChapter from a single mp3 file
    Public Shared Function ParseMP3(ByVal fileMP3 As String, ByRef player As WMPLib.WindowsMediaPlayer) As DaisyChapter
        Dim fi As WMPLib.IWMPMedia = Nothing
        Dim drs As New DaisyChapter
        Dim prt As DaisyPart

        If System.IO.File.Exists(fileMP3) = False Then Return Nothing


        Try
            fi = player.newMedia(fileMP3)
            If fi.duration <= 0 Then
                player.close()
                Return Nothing
            End If
        Catch
            Return Nothing
        End Try


        drs.Level = 0
        drs.Id = 0
        drs.SMIL = fileMP3
        drs.Title = System.IO.Path.GetFileName(fileMP3)

        prt = New DaisyPart
        prt.Audio = System.IO.Path.GetFileName(fileMP3)
        prt.AudioBegin = 0
        prt.AudioEnd = fi.duration.ToString()
        drs.Parts.Add(prt)

        player.close()
        Return drs

    End Function

    ' Parse a single Daisychapter from xml
    Public Shared Function Parse(ByVal path As String, ByVal xel As XElement) As DaisyChapter
        Dim num As Integer = 0
        Dim res As DaisyChapter = New DaisyChapter
        Int32.TryParse(xel.ToString().Trim()(2), num)
        If num <= 0 Or num >= 7 Then Return Nothing

        res.Level = num
        res.Id = res.GetAttribFrom(xel, "id")

        For Each el As XElement In xel.Descendants()
            If el.ToString().Trim().ToLower().StartsWith("<a ") Then
                res.Title = el.Value
                res.SMIL = res.GetAttribFrom(el, "href")
                res.ParseSMIL(path)
                Exit For
            End If
        Next
        Return res
    End Function

    ' Reads a Chapter from a smil file
    Private Sub ParseSMIL(ByVal Path As String)
        Dim Doc As XDocument
        Dim txt As String
        Dim prt As DaisyPart
        Dim pos As Integer = SMIL.IndexOf("#")
        If pos >= 0 Then
            txt = SMIL.Substring(0, pos)
        Else
            txt = SMIL
        End If
        Try
            Doc = XDocument.Load(Path & txt)
            For Each el As XElement In Doc.Descendants()
                txt = el.ToString().Trim().ToLower()
                If txt.StartsWith("<audio ") Then
                    prt = DaisyPart.Parse(el)
                    If prt IsNot Nothing Then Parts.Add(prt)
                End If
            Next
        Catch
        End Try
    End Sub


    ' Reads an attribute from a chapter
    Private Function GetAttribFrom(ByVal xel As XElement, ByVal attr As String) As String
        Try
            Return xel.Attribute(attr)
        Catch
            Return ""
        End Try
    End Function

    ' Reads a value from a chapter
    Private Function GetValueFrom(ByVal xel As XElement, ByVal label As String) As String
        Try
            Return xel.Element(label).Value
        Catch
            Return ""
        End Try
    End Function


    ' Gives the starting time of a chapter
    Public Function ChapterStart() As Double
        Try
            Return Parts(0).AudioBegin
        Catch
            Return 0
        End Try
    End Function

    ' Gives the final time of a chapter
    Public Function ChapterEnd() As Double
        Try
            Return Parts(Parts.Count - 1).AudioEnd
        Catch
            Return 0
        End Try

    End Function


    ' Gives the total time of a chapter
    Public Function ChapterLength() As Double
        Return ChapterEnd() - ChapterStart()
    End Function


    ' Returns true if a given time is interval in any part of the current chapter
    ' if true set aPart to the interval_number of the interval where the time_value is
    Public Function PartInChapter(ByVal aTime As Double, ByRef aPart As Integer) As Boolean
        For i As Integer = 0 To Parts.Count - 1
            If Parts(i).IsTimeInPart(aTime + ChapterStart()) Then
                aPart = i
                Return True
            End If
        Next

        Return False
    End Function

End Class
