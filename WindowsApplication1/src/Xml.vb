Imports System.Xml
Imports System.IO
Imports System.Text
'imports system.data added automatically

Module Xml
	''' <summary>
	''' Writes the DataSet as indented UTF-16 XML, replacing any existing file. It returns False for
	''' a null DataSet or any write error instead of throwing.
	''' </summary>
	Public Function SaveDataSet2XmlFile(ByVal thisDataSet As DataSet, ByVal filename As String) As Boolean
		If thisDataSet Is Nothing Then Return False
		Try
			Using thisWriter As New FileStream(filename, FileMode.Create)
				Dim xmlTextWriter As New XmlTextWriter(thisWriter, Encoding.Unicode) 'System.Text.Encoding.Unicode )
				xmlTextWriter.WriteStartDocument(True)
				xmlTextWriter.Formatting = Formatting.Indented
				xmlTextWriter.Indentation = 2
				thisDataSet.WriteXml(xmlTextWriter)
				xmlTextWriter.Close()
			End Using
		Catch
			Return False
		End Try
		Return True
	End Function

	Function SalvaSegnalibri(ByVal sNomeDocumento As String, ByVal segnalibri() As String, ByVal sNomeFileXml As String) As Boolean
		If sNomeDocumento = "" Then Return False
		If segnalibri Is Nothing Then Return False
		If sNomeFileXml = "" Then Return False
		' The upper bound NUMERO_SEGNALIBRI gives NUMERO_SEGNALIBRI + 1 values: the document name
		' in slot 0 and one per bookmark column. With 3 bookmarks, the row is NomeFile,
		' Segnalibro1, Segnalibro2, Segnalibro3.
		Dim valoriSegnalibri(Common.NUMERO_SEGNALIBRI) As String
		Dim msg As New Messaggio
		Dim currentDataset As New DataSet
		currentDataset.DataSetName = "Segnalibri"
		Dim i As Integer
		' With no file yet, the table is built from scratch. Otherwise the existing file is read,
		' and either the document's row is updated or a new row is appended.
		If File.Exists(sNomeFileXml) = False Then
			Try
				currentDataset.Tables.Add("Segnalibri")
				currentDataset.Tables("Segnalibri").Columns.Add("NomeFile")
				Dim s As String
				For i = 1 To Common.NUMERO_SEGNALIBRI
					s = "Segnalibro" & i
					currentDataset.Tables("Segnalibri").Columns.Add(s)
				Next
				' Slot 0 of the caller's array is overwritten with the document name, since the
				' array is shared by reference. segnalibri needs at least NUMERO_SEGNALIBRI + 1
				' elements, or the copy throws and the error dialog appears.
				segnalibri(0) = sNomeDocumento
				For i = 0 To Common.NUMERO_SEGNALIBRI
					valoriSegnalibri(i) = segnalibri(i)
				Next
				currentDataset.Tables("Segnalibri").Rows.Add(valoriSegnalibri)
			Catch ex As Exception
				msg.sLabel = "Errore in creazione segnalibri. Premi invio."
				msg.ShowDialog()
				Return False
			End Try
		Else
			Try
				currentDataset.ReadXml(sNomeFileXml)
				Dim giaPresente As Boolean = False
				If Not currentDataset.Tables("Segnalibri") Is Nothing Then
					For i = 0 To currentDataset.Tables("Segnalibri").Rows.Count - 1
						If CStr(currentDataset.Tables("Segnalibri").Rows(i).Item("NomeFile")) = sNomeDocumento Then
							giaPresente = True
							Dim j As Integer
							For j = 1 To Common.NUMERO_SEGNALIBRI
								' Columns are addressed by index, so this relies on NomeFile being
								' column 0 and the bookmarks following from 1. Only the first row
								' with the same name is updated.
								currentDataset.Tables("Segnalibri").Rows(i).Item(j) = segnalibri(j)
							Next
							Exit For
						End If
					Next
				End If
				If giaPresente = False Then
					segnalibri(0) = sNomeDocumento
					For i = 0 To Common.NUMERO_SEGNALIBRI
						valoriSegnalibri(i) = segnalibri(i)
					Next
					currentDataset.Tables("Segnalibri").Rows.Add(valoriSegnalibri)
				End If
			Catch ex As Exception
				msg.sLabel = "Errore in salvataggio segnalibri. Premi invio."
				msg.ShowDialog()
				Return False
			End Try
		End If
		Try
			' A False from the save is turned into an exception so it reaches the same error
			' dialog.
			If Not SaveDataSet2XmlFile(currentDataset, sNomeFileXml) Then Throw New IOException(sNomeFileXml)
		Catch ex As Exception
			msg.sLabel = "Errore in salvataggio segnalibri. Premi invio."
			msg.ShowDialog()
			Return False
		End Try

		Return True
	End Function
	''' <summary>
	''' Fills segnalibri from the row whose NomeFile matches the document. It returns False for
	''' empty inputs or a missing file, and for a read error after showing a dialog. Otherwise it
	''' returns True, leaving the array untouched when no row matches.
	''' </summary>
	Function LeggiSegnalibriDaFile(ByVal sNomeDocumento As String, ByRef segnalibri() As String, ByVal sNomeFileXml As String) As Boolean
		If sNomeDocumento = "" Then Return False
		If segnalibri Is Nothing Then Return False
		If sNomeFileXml = "" Then Return False
		Dim msg As New Messaggio
		Dim currentDataset As New DataSet
		currentDataset.DataSetName = "Segnalibri"
		Dim i As Integer
		If File.Exists(sNomeFileXml) = False Then
			Return False
		Else
			Try
				currentDataset.ReadXml(sNomeFileXml)
				Dim giaPresente As Boolean = False
				For i = 0 To currentDataset.Tables("Segnalibri").Rows.Count - 1
					If CStr(currentDataset.Tables("Segnalibri").Rows(i).Item("NomeFile")) = sNomeDocumento Then
						giaPresente = True
						' Exit For leaves i on the matching row, which the loop below reads.
						Exit For
					End If
				Next
				If giaPresente = True Then
					Dim j As Integer
					Dim s As String
					' j starts at 0, but files written by SalvaSegnalibri have no Segnalibro0
					' column, so Contains skips it and slot 0 stays as the caller passed it.
					' Missing columns and empty (DBNull) cells are skipped too.
					For j = 0 To Common.NUMERO_SEGNALIBRI
						s = "Segnalibro" & j
						If (currentDataset.Tables("Segnalibri").Columns.Count > 0) _
						AndAlso (currentDataset.Tables("Segnalibri").Columns.Contains(s)) _
						AndAlso (Not (currentDataset.Tables("Segnalibri").Rows(i).Item(s) Is DBNull.Value)) Then
							segnalibri(j) = currentDataset.Tables("Segnalibri").Rows(i).Item(s)
						End If
					Next
				End If
			Catch ex As Exception
				msg.sLabel = "Errore in lettura segnalibri. Premi invio."
				msg.ShowDialog()
				Return False
			End Try
			Return True
		End If
	End Function
	''' <summary>
	''' Writes one Product element with Product_id, Product_name and Product_price children, each
	''' holding the given text, at the writer's current position.
	''' </summary>
	Private Sub createNode(ByVal pID As String, ByVal pName As String, ByVal pPrice As String, ByVal writer As XmlTextWriter)
		writer.WriteStartElement("Product")
		writer.WriteStartElement("Product_id")
		writer.WriteString(pID)
		writer.WriteEndElement()
		writer.WriteStartElement("Product_name")
		writer.WriteString(pName)
		writer.WriteEndElement()
		writer.WriteStartElement("Product_price")
		writer.WriteString(pPrice)
		writer.WriteEndElement()
		writer.WriteEndElement()
	End Sub

End Module
