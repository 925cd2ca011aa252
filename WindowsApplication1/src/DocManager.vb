''' <summary>
''' Reads and writes Word .doc/.docx files by driving an invisible Word instance through Office
''' interop, and returns True on success or False on any exception.
''' </summary>
Module DocManager
  Public Function GetTextFromDocOrDocxFile(sFilename As String, ByRef sText As String) As Boolean
    Dim app As Microsoft.Office.Interop.Word.Application = Nothing
    Dim doc As Microsoft.Office.Interop.Word._Document
    Dim text_object As IDataObject
    Dim missing As Object
    ' The output is cleared first, so a failure before the read leaves an empty string.
    sText = ""
    Try
      app = New Microsoft.Office.Interop.Word.Application()
      app.Visible = False
      missing = System.Reflection.Missing.Value
      doc = app.Documents.Open(sFilename)
      ' The text is obtained by selecting the whole document and copying it, which replaces the
      ' clipboard contents and requires an STA thread for Clipboard access.
      doc.ActiveWindow.Selection.WholeStory()
      doc.ActiveWindow.Selection.Copy()
      text_object = Clipboard.GetDataObject()
      sText = text_object.GetData(DataFormats.UnicodeText).ToString()
      doc.Close()
      app.Application.Quit(SaveChanges:=missing, OriginalFormat:=missing, RouteDocument:=missing)
      Return True
    Catch ex As Exception
      ' On failure, Word is asked to quit without saving, and errors from that attempt are ignored
      ' so the function still returns False.
      Try
        If app IsNot Nothing Then app.Application.Quit(SaveChanges:=False)
      Catch
      End Try
      Return False
    End Try
  End Function
  Public Function SaveTextToDocOrDocxFile(sText As String, sFilename As String) As Boolean
    Dim app As Microsoft.Office.Interop.Word.Application = Nothing
    Dim doc As Microsoft.Office.Interop.Word._Document
    Dim missing As Object
    Try
      app = New Microsoft.Office.Interop.Word.Application()
      missing = System.Reflection.Missing.Value
      doc = New Microsoft.Office.Interop.Word.Document()
      doc.Activate()
      doc.Content.InsertBefore(sText)
      doc.Content.InsertParagraphAfter()
      doc.SaveAs(sFilename)
      doc.Close()
      app.Application.Quit(missing, missing, missing)
      Return True
    Catch ex As Exception
      Try
        If app IsNot Nothing Then app.Application.Quit(SaveChanges:=False)
      Catch
      End Try
      Return False
    End Try
  End Function
End Module
