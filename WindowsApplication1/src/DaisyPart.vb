''' <summary>
''' Holds one audio clip of a chapter: a file name plus begin and end times in seconds, where -1
''' marks a missing or unparseable time. Parse reads the src, clip-begin and clip-end attributes of
''' a SMIL audio element and keeps the part only when all three are usable. A time such as
''' "npt=12.5s" loses its first four and last characters and is parsed with the current culture's
''' decimal separator, giving 12.5. IsTimeInPart includes both ends.
''' </summary>
Public Class DaisyPart
    Public Audio As String = ""
    Public AudioBegin As Double = -1
    Public AudioEnd As Double = -1

    ' Parse a xml text smil and returns a part
    Public Shared Function Parse(ByVal xel As System.Xml.Linq.XElement) As DaisyPart
        Dim src As String = ""
        Dim beg As String = ""
        Dim nd As String = ""
        Dim res As DaisyPart = Nothing

        Try
            src = xel.Attribute("src")
            beg = xel.Attribute("clip-begin")
            nd = xel.Attribute("clip-end")

            res = New DaisyPart(src, beg, nd)
            If res.IsValid Then Return res Else Return Nothing

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Public Sub New()
    End Sub

    Public Sub New(ByVal aud As String, aub As String, aue As String)
        Audio = aud
        AudioBegin = GetAudioTime(aub)
        AudioEnd = GetAudioTime(aue)

    End Sub


    Public Function IsTimeInPart(ByVal aTime As Double) As Boolean
        Return (aTime >= AudioBegin And aTime <= AudioEnd)
    End Function


    Public Function IsValid() As Boolean
        Return (Audio <> "" And AudioBegin <> -1 And AudioEnd <> -1)
    End Function

    Private Function GetAudioTime(ByVal tm As String) As Double
        Try
            tm = tm.Substring(4, tm.Length - 5)
            Dim cultureSet As System.Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
            Dim resDecimal As String = cultureSet.NumberFormat.NumberDecimalSeparator
            Return System.Double.Parse(Replace(tm, ".", resDecimal))

        Catch
            Return -1
        End Try

    End Function

End Class
