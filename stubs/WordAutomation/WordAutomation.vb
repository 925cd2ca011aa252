' Stand-in for Word automation, the interop assembly Microsoft.Office.Interop.Word (Word.Application),
' which DocManager.vb uses early-bound. Documents are read and written as .docx with NuGet
' DocumentFormat.OpenXml; there is no Word process. Only the members DocManager calls.
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

Namespace Microsoft.Office.Interop.Word

    Public Class Application
        Public Property Visible As Boolean = True
        Public ReadOnly Property Documents As New Documents

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal OriginalFormat As Object = Nothing, Optional ByVal RouteDocument As Object = Nothing)
        End Sub
    End Class

    Public Class Documents
        ' Reads the paragraphs of a .docx (a binary .doc is not read: OpenXml throws).
        Public Function Open(ByVal FileName As Object) As Document
            Dim sb As New System.Text.StringBuilder
            Using pkg As WordprocessingDocument = WordprocessingDocument.Open(CStr(FileName), False)
                Dim body As W.Body = pkg.MainDocumentPart.Document.Body
                If body IsNot Nothing Then
                    For Each p As W.Paragraph In body.Descendants(Of W.Paragraph)()
                        For Each el In p.Descendants()
                            If TypeOf el Is W.Text Then
                                sb.Append(DirectCast(el, W.Text).Text)
                            ElseIf TypeOf el Is W.TabChar Then
                                sb.Append(vbTab)
                            ElseIf TypeOf el Is W.Break OrElse TypeOf el Is W.CarriageReturn Then
                                sb.Append(ChrW(11))
                            End If
                        Next
                        sb.Append(vbCr)
                    Next
                End If
            End Using
            Dim doc As New Document
            doc.Content.Text = If(sb.Length = 0, vbCr, sb.ToString())
            Return doc
        End Function
    End Class

    ' Word's text model: each paragraph ends with a vbCr mark, a line break inside it is Chr(11).
    Public Class Range
        Public Property Text As String = vbCr

        Public Sub InsertBefore(ByVal Text As String)
            Me.Text = Text.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr) & Me.Text
        End Sub

        Public Sub InsertParagraphAfter()
            Text &= vbCr
        End Sub
    End Class

    Public Class Selection
        Private ReadOnly doc As _Document
        Private bTutto As Boolean = False

        Friend Sub New(ByVal d As _Document)
            doc = d
        End Sub

        Public Sub WholeStory()
            bTutto = True
        End Sub

        ' Puts the selected text on the clipboard, paragraphs ended by CR LF as Word copies them.
        Public Sub Copy()
            If Not bTutto Then Throw New InvalidOperationException("This command is not available because no text is selected.")
            Dim s As String = doc.Content.Text.Replace(vbCr, vbCrLf).Replace(ChrW(11), vbCrLf)
            System.Windows.Forms.Clipboard.SetDataObject(New System.Windows.Forms.DataObject(System.Windows.Forms.DataFormats.UnicodeText, s), True)
        End Sub
    End Class

    Public Class Window
        Public ReadOnly Property Selection As Selection

        Friend Sub New(ByVal d As _Document)
            Selection = New Selection(d)
        End Sub
    End Class

    Public Class _Document
        Public ReadOnly Property Content As New Range
        Private finestra As Window

        Public ReadOnly Property ActiveWindow As Window
            Get
                If finestra Is Nothing Then finestra = New Window(Me)
                Return finestra
            End Get
        End Property

        Public Sub Activate()
        End Sub

        ' Always written as .docx, one paragraph per vbCr mark.
        Public Sub SaveAs(ByVal FileName As Object)
            Dim paragrafi As String() = Content.Text.Split(vbCr(0))
            Using pkg As WordprocessingDocument = WordprocessingDocument.Create(CStr(FileName), DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
                Dim main As MainDocumentPart = pkg.AddMainDocumentPart()
                Dim body As New W.Body
                ' The text ends with a paragraph mark, so the last element after Split is empty.
                For i As Integer = 0 To Math.Max(0, paragrafi.Length - 2)
                    Dim run As New W.Run
                    Dim righe As String() = paragrafi(i).Split(ChrW(11))
                    For j As Integer = 0 To righe.Length - 1
                        If j > 0 Then run.AppendChild(New W.Break)
                        run.AppendChild(New W.Text(righe(j)) With {.Space = DocumentFormat.OpenXml.SpaceProcessingModeValues.Preserve})
                    Next
                    body.AppendChild(New W.Paragraph(run))
                Next
                main.Document = New W.Document(body)
                main.Document.Save()
            End Using
        End Sub

        Public Sub Close()
        End Sub
    End Class

    Public Class Document
        Inherits _Document
    End Class

End Namespace
