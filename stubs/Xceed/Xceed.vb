' Stand-in for Xceed.Words.NET / Xceed.Document.NET (Xceed DocX), over NuGet DocumentFormat.OpenXml.
' Only the members the program calls: DocX.Load(path), DocX.Paragraphs, Paragraph.Text, Dispose
' (WebPeriodiciTORVEVO.vb reads a downloaded .docx as text).
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

Namespace Xceed.Document.NET

    Public Class Paragraph
        Private ReadOnly sTesto As String

        Friend Sub New(ByVal p As W.Paragraph)
            Dim sb As New System.Text.StringBuilder
            For Each el In p.Descendants()
                If TypeOf el Is W.Text Then
                    sb.Append(DirectCast(el, W.Text).Text)
                ElseIf TypeOf el Is W.TabChar Then
                    sb.Append(vbTab)
                ElseIf TypeOf el Is W.Break OrElse TypeOf el Is W.CarriageReturn Then
                    sb.Append(vbLf)
                End If
            Next
            sTesto = sb.ToString()
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return sTesto
            End Get
        End Property
    End Class

End Namespace

Namespace Xceed.Words.NET

    Public Class DocX
        Implements IDisposable

        Private ReadOnly elenco As List(Of Xceed.Document.NET.Paragraph)

        Private Sub New(ByVal paragrafi As List(Of Xceed.Document.NET.Paragraph))
            elenco = paragrafi
        End Sub

        ' The document is read whole into memory and the file is released at once.
        Public Shared Function Load(ByVal filename As String) As DocX
            Dim paragrafi As New List(Of Xceed.Document.NET.Paragraph)
            Using doc As WordprocessingDocument = WordprocessingDocument.Open(filename, False)
                Dim body As W.Body = doc.MainDocumentPart.Document.Body
                If body IsNot Nothing Then
                    For Each p As W.Paragraph In body.Descendants(Of W.Paragraph)()
                        paragrafi.Add(New Xceed.Document.NET.Paragraph(p))
                    Next
                End If
            End Using
            Return New DocX(paragrafi)
        End Function

        ' Body paragraphs in document order, those inside tables included.
        Public ReadOnly Property Paragraphs As System.Collections.ObjectModel.ReadOnlyCollection(Of Xceed.Document.NET.Paragraph)
            Get
                Return elenco.AsReadOnly()
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
