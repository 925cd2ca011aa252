Imports System.Xml.Linq

''' <summary>
''' Holds one catalog book as plain strings; each field read from a child element becomes an empty
''' string when that element is missing, so the lowercase and Contains calls in
''' BookContainer.SearchBook work on parsed items.
''' </summary>
Public Class BookItem

	Public Id As String
	Public Genere As String
	Public Titolo As String
	Public Autore As String
	Public Editore As String
	Public AnnoEdizione As String
	Public Tipo As String
	Public ISBN As String
	Public Trama As String
	' solo Audiobooks
	Public NumeroTracce As String
	' solo Audiobooks
	Public Durata As String
	Public DataInserimento As String
	Public Lettore As String
	' versioni 2 +
	Public Dimensione As String
	Public Livello As String


	' verifica che l'elemento XML sia un oggetto libro e
	' restituisce un oggetto BookItem
	Shared Function Parse(ByVal xel As XElement) As BookItem
		' Only elements named "libro", compared case-insensitively, become books; any other
		' element yields Nothing, which MakeCatalog skips.
		If xel.Name.ToString().ToLower = "libro" Then

			' creazione del BookItem
			Dim bi As New BookItem

			' recupero degli attributi del libro
			bi.Id = bi.GetAttribFrom(xel, "id")

			' parsing relativi agli elementi libro
			bi.Genere = bi.GetValueFrom(xel, "genere")
			bi.Titolo = bi.GetValueFrom(xel, "titolo")
			bi.Autore = bi.GetValueFrom(xel, "autore")
			bi.Editore = bi.GetValueFrom(xel, "editore")
			bi.AnnoEdizione = bi.GetValueFrom(xel, "anno_edizione")
			bi.Tipo = bi.GetValueFrom(xel, "tipo")
			bi.ISBN = bi.GetValueFrom(xel, "isbn")

			bi.Trama = bi.GetValueFrom(xel, "trama")

			bi.NumeroTracce = bi.GetValueFrom(xel, "ntracce")
			bi.Durata = bi.GetValueFrom(xel, "durata")
			bi.DataInserimento = bi.GetValueFrom(xel, "data_ins")
			bi.Lettore = bi.GetValueFrom(xel, "lettore")

			bi.Dimensione = bi.GetValueFrom(xel, "dimensione")
			bi.Livello = bi.GetValueFrom(xel, "livello")
			Return bi

		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' Builds "Autore - Titolo", strips the characters Windows forbids in file names and trims;
	''' e.g. Autore "A/B", Titolo "Why?" gives "AB - Why". GetBookByName matches against this form
	''' ignoring case.
	''' </summary>
	Public Function GetBookName() As String
		Dim Invalids As Char() = New Char() {"\"c, "/"c, ":"c, "*"c, "?"c, """"c,
		 "<"c, ">"c, "|"c}
		Dim name As String = Me.Autore & " - " & Me.Titolo
		For Each invalid As Char In Invalids
			name = name.Replace(invalid, "")
		Next
		Return name.Trim()
	End Function


	''' <summary>
	''' Reads an attribute of the book element, returning an empty string if the lookup throws.
	''' </summary>
	Private Function GetAttribFrom(ByVal xel As XElement, ByVal attr As String) As String
		Try
			Return xel.Attribute(attr)
		Catch e As Exception
			Return ""
		End Try
	End Function

	Private Function GetValueFrom(ByVal xel As XElement, ByVal label As String) As String
		Try
			' A missing child makes Element return Nothing, so .Value throws and the catch turns
			' the field into an empty string.
			Return xel.Element(label).Value
		Catch e As Exception
			Return ""
		End Try
	End Function

	''' <summary>
	''' Copies every field into a new BookItem; the search lists hold these copies, so changing a
	''' search result leaves the catalog entry unchanged.
	''' </summary>
	Public Function Duplicate() As BookItem
		Return New BookItem() With {.Id = Id, .Genere = Genere, .Titolo = Titolo, .Autore = Autore,
				.Editore = Editore, .AnnoEdizione = AnnoEdizione, .Tipo = Tipo, .ISBN = ISBN,
			 .Trama = Trama, .NumeroTracce = NumeroTracce, .Durata = Durata, .DataInserimento = DataInserimento,
			 .Lettore = Lettore, .Dimensione = Dimensione, .Livello = Livello}
	End Function


	' verifica se DataInserimento è maggiore o uguale a d
	Public Function InseritoDalGiorno(ByVal d As String) As Boolean
		Dim dataIns As Date
		' DataInserimento is parsed with the current culture, and an empty or unparseable date
		' simply gives False; d is converted with CType, which throws on text that is not a date
		' instead of returning False.
		If DateTime.TryParse(Me.DataInserimento, dataIns) AndAlso dataIns >= CType(d, Date) Then
			Return True
		Else
			Return False
		End If
	End Function

End Class
