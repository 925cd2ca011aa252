Imports System.Xml.Linq
Public Class BookContainer

	' il catalogo caricato
	Public Catalog As New List(Of BookItem)

	' le ricerche di un determinato libro
	Public Search As New List(Of BookItem)

	' la data dell'ultimo aggiornamento del catalogo
	Public LastDate As Date

	' dice se il libro del bookcontainer è stato selezionato per il download
	Public checked As Boolean = False


	Sub New()

	End Sub

	Sub New(ByVal s As String)
		LoadCatalog(s)
	End Sub

	' load the catalog
	Public Sub LoadCatalog(ByVal file As String)
		Dim allcat As XElement = XmlCatalog(file)
		MakeCatalog(allcat)
	End Sub

	' make the catalog
	Public Sub MakeCatalog(ByVal xel As XElement)

		' cancello tutta la ricerca precedente
		Me.Catalog.Clear()
		Me.Search.Clear()

		' bisogna prendere l'ultimo aggiornamento dal file di catalogo
		SetLastDate(xel)

		Dim bi As BookItem
		For Each n As XElement In xel.Elements
			bi = BookItem.Parse(n)
			If bi IsNot Nothing Then
				Catalog.Add(bi)
			End If
		Next

		' dopo il caricamento faccio il sort alfabetico
		Me.AlphaSort()

	End Sub

	' Open the catalog
	Public Function OpenCatalog(ByVal file As String) As String
		' restituisce un buffer

		Dim x As String = ""

		Dim oldCodif1 As String = Chr(11)
		Dim oldCodif2 As String = Chr(2)
		Dim oldCodif3 As String = Chr(29)

		Try
			x = My.Computer.FileSystem.ReadAllText(file)

			x = Replace(Replace(Replace(x, oldCodif1, ""), oldCodif2, ""), oldCodif3, "")

			Return x
		Catch e As Exception
			' verifica errore file
			Return x
		End Try
	End Function


	' restituisce un bookitem dal suo nome formattato
	Public Function GetBookByName(ByVal name As String) As BookItem
		For Each bi As BookItem In Me.Catalog
			If bi.GetBookName.ToLower = name.ToLower Then Return bi
		Next
		Return Nothing
	End Function


	' effettua una ricerca nel catalogo
	Public Sub SearchBook(ByVal txt As String)
		Me.Search.Clear()
		txt = txt.ToLower()
		For Each bi As BookItem In Me.Catalog
			If (bi.Titolo.ToLower().Contains(txt) _
			 Or bi.Autore.ToLower().Contains(txt) _
			 Or bi.Editore.ToLower().Contains(txt) _
			 Or bi.Trama.ToLower().Contains(txt) _
			 Or bi.Lettore.ToLower().Contains(txt) _
			 Or bi.Genere.ToLower().Contains(txt) _
			 Or bi.Tipo.ToLower().Contains(txt) _
			 Or bi.ISBN.ToLower().Contains(txt) _
			 Or bi.DataInserimento.ToLower().Contains(txt) _
			 Or bi.AnnoEdizione.ToLower().Contains(txt)) Then
				Me.Search.Add(bi.Duplicate())
			End If
		Next
	End Sub

	Public Sub SearchByDate(ByVal txt As String)
		Me.Search.Clear()
		For Each bi As BookItem In Me.Catalog
			If bi.InseritoDalGiorno(txt) Then
				Me.Search.Add(bi.Duplicate())
			End If
		Next
	End Sub

	' setta la data dell'ultimo aggiornamento
	Public Function SetLastDate(ByVal xel As XElement)
		Try
			Me.LastDate = Date.ParseExact(xel.Attribute("ultimo_aggiornamento").Value, "dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)
		Catch ex As Exception
			Me.LastDate = Date.Today
		End Try
	End Function

	' makes the XmlElement of the catalogue
	Public Function XmlCatalog(ByVal file As String) As XElement
		Try
			Return XElement.Parse(Me.OpenCatalog(file))
		Catch ex As Exception
			Return New XElement("catalogo")
		End Try
	End Function

	' sorting in ordine alfabetico
	Private Sub AlphaSort()
		Me.Catalog.Sort(
			Function(x As BookItem, y As BookItem)
				Dim o As Integer = x.Autore.CompareTo(y.Autore)
				If o = 0 Then
					o = x.Titolo.CompareTo(y.Titolo)
				End If
				Return o
			End Function
		)
	End Sub
End Class
