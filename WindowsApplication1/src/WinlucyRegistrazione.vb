Imports WindowsApplication1.Winlucy.Dialogs
Imports System.Xml
Public Class WinlucyRegistrazione

	''' <summary>
	''' Used as the title of every registration dialog.
	''' </summary>
	Private cRegistrazione As String = "Registrazione"
	''' <summary>
	''' The registration data lives in an XML file in the settings folder, read and written by
	''' UserData.
	''' </summary>
	Private sFileName As String = Common.CARTELLA_IMPOSTAZIONI & "\datiUtente.xml"

	''' <summary>
	''' Reports whether registration data is on file. If the data was stored but never accepted by
	''' the server, it resends it and rewrites the file only when the resend succeeds. Because
	''' ReadData turns any missing element into an empty string, registered() is true whenever the
	''' file opens with a Datiutente root, even when its fields are empty.
	''' </summary>
	Public Function HasRegistrazione() As Boolean

		' A structure, so every string starts as Nothing. If LoadFromFile fails before reading any
		' field, they stay Nothing and registered() returns False.
		Dim user As UserData
		user.LoadFromFile(sFileName)
		If user.registered() Then
			If Not user.bSent Then
				' retry to send request
				SendRequest(user)
				If user.bSent Then
					' succesfully sent, update the file
					user.SaveToFile(sFileName)
				End If
			End If
			Return True
		Else
			Return False
		End If

	End Function

	''' <summary>
	''' Returns Nothing when the file cannot be read, since the fields keep their defaults.
	''' </summary>
	Public Function GetNome() As String
		Dim user As UserData
		user.LoadFromFile(sFileName)
		Return user.sNome
	End Function

	''' <summary>
	''' Runs the whole first registration: welcome text, each field in turn, the disability choice,
	''' the privacy notice and the summary. Any step cancelled and confirmed through CanCancel ends
	''' it with False and nothing saved. After the summary, the data is sent and then saved even if
	''' sending failed, with bSent recording the outcome so that HasRegistrazione retries later.
	''' </summary>
	Public Function FirstRegistrazione() As Boolean

		' raccogliere dati con dialogs
		Dim visRes As New VisualizzaTesto()
		visRes.sRisorsaDaVisualizzare = "Benvenuto_Registrazione"
		visRes.Text = cRegistrazione
		visRes.bLetturaAutomatica = True

		visRes.ShowDialog()
		visRes.Focus()

		If visRes.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
			Return False
		End If

		Dim u As UserData
		' Each field passes a minimum and maximum length to the input dialog, for example 5 to 5
		' for the postal code and 16 to 16 for the tax code.
		If Not InsertDataR(u.sNome, "Nome: ", , 2, 32) Then
			Return False
		End If
		If Not InsertDataR(u.sCognome, "Cognome: ", , 2, 32) Then
			Return False
		End If
		If Not InsertDataR(u.sIndirizzo, "Indirizzo: ", , 8, 64) Then
			Return False
		End If
		If Not InsertDataR(u.sCap, "Codice Postale: ", WinlucyRichiediStringa.InputType.Numeri, 5, 5) Then
			Return False
		End If
		If Not InsertDataR(u.sComune, "Comune: ", , 2, 32) Then
			Return False
		End If
		If Not InsertDataR(u.sProvincia, "Provincia: ", , 2, 32) Then
			Return False
		End If
		If Not InsertDataR(u.sCodiceFiscale, "Codice Fiscale: ", WinlucyRichiediStringa.InputType.CodiceFiscale, 16, 16) Then
			Return False
		End If
		If Not InsertDataR(u.sTelefono, "Telefono: ", WinlucyRichiediStringa.InputType.Numeri, 8, 16) Then
			Return False
		End If
		If Not InsertDataR(u.sEmail, "E-Mail: ", WinlucyRichiediStringa.InputType.Email, 8, 32) Then
			Return False
		End If
		If Not InsertDisabilita(u) Then
			Return False
		End If
		If Not InsertInformativa() Then
			Return False
		End If
		If Not InsertRiepilogo(u) Then
			Return False
		End If

		Dim msg As New Messaggio
		If SendRequest(u) Then
			msg.sLabel = "Richiesta avvenuta con successo."
			msg.ShowDialog()
		Else
			msg.sLabel = "Errore durante la registrazione."
			msg.ShowDialog()
		End If

		u.SaveToFile(sFileName)
		Return True

	End Function

	Public Function EditRegistrazione(ByRef p As UserData) As Boolean

	End Function

	''' <summary>
	''' Posts every field as form values to the registration service and treats only a reply body of
	''' exactly 0 as success. The outcome is stored in p.bSent, which changes the caller's copy
	''' because p is ByRef, and is also returned. Any network or server error yields False.
	''' </summary>
	Public Function SendRequest(ByRef p As UserData) As Boolean

		Dim url As String = "http://www.program-site.example/api/mail.aspx"

		Dim parametri As New Specialized.NameValueCollection

		parametri.Add("nome", p.sNome)
		parametri.Add("cognome", p.sCognome)
		parametri.Add("indirizzo", p.sIndirizzo)
		parametri.Add("cap", p.sCap)
		parametri.Add("comune", p.sComune)
		parametri.Add("provincia", p.sProvincia)
		parametri.Add("codicefiscale", p.sCodiceFiscale)
		parametri.Add("telefono", p.sTelefono)
		parametri.Add("email", p.sEmail)
		parametri.Add("disabilita", p.sDisabilita)

		Dim webclient As New Net.WebClient
		Try
			Dim tmp As Byte() = webclient.UploadValues(url, "POST", parametri)
			' The reply is compared whole, so for example 0 followed by a newline does not count
			' as success.
			Dim result As String = System.Text.Encoding.ASCII.GetString(tmp)

			If result = "0" Then
				p.bSent = True
			Else
				p.bSent = False
			End If

		Catch
			p.bSent = False
		Finally
			' Disposed in Finally so the client is released whether the upload succeeded or threw.
			webclient.Dispose()
		End Try

		Return p.bSent

	End Function

	''' <summary>
	''' Returns True only when the user answers yes, and the Insert functions turn that into
	''' cancelling the whole registration.
	''' </summary>
	Private Function CanCancel() As Boolean
		Dim domanda As New SiNo
		domanda.sLabel = "Uscire dalla registrazione?"
		domanda.ShowDialog()
		Return domanda.sResult = Common.gsMsg_Si
	End Function
	''' <summary>
	''' Shows the dialog once. Cancel returns False at once with s unchanged; otherwise s receives
	''' the entered value.
	''' </summary>
	Private Function InsertDataF(ByRef s As String, ByVal l As String, Optional ByVal t As WinlucyRichiediStringa.InputType = WinlucyRichiediStringa.InputType.Testo) As Boolean
		Dim f As New WinlucyRichiediStringa(l, s, t)
		f.ShowDialog()
		If f.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
			Return False
		End If
		s = f.Value
		Return True
	End Function

	''' <summary>
	''' Repeats the input dialog until it closes with OK, or with Cancel and the user confirms
	''' leaving; any other result shows it again. The current value of s seeds the dialog. Only on
	''' OK does s, passed ByRef, receive the value, so a field of the caller's UserData is filled in
	''' place.
	''' </summary>
	Private Function InsertDataR(ByRef s As String, ByVal l As String, Optional ByVal t As WinlucyRichiediStringa.InputType = WinlucyRichiediStringa.InputType.Testo, _
 Optional ByVal minLength As Integer = 0, Optional ByVal maxLength As Integer = 0) As Boolean
		Dim f As New WinlucyRichiediStringa(l, s, t)
		f.Text = cRegistrazione
		f.MinLength = minLength
		f.MaxLength = maxLength
		Dim msg As New Messaggio
		msg.sLabel = "Dato obbligatorio. Si prega di inserire il proprio " & l
		Do
			f.ShowDialog()
			If f.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
				If CanCancel() Then
					Return False
				End If
			ElseIf f.DialogResult = System.Windows.Forms.DialogResult.OK Then
				Exit Do
			End If
		Loop

		s = f.Value
		Return True
	End Function

	''' <summary>
	''' Lets the user pick a disability from a fixed list with the first item preselected. It uses
	''' the same retry and confirm-to-leave loop as InsertDataR, and the chosen text goes into
	''' p.sDisabilita.
	''' </summary>
	Private Function InsertDisabilita(ByRef p As UserData) As Boolean

		' arraylist con elenco di stringhe
		Dim stringhe As New System.Collections.ArrayList
		stringhe.Add("Non vedente")
		stringhe.Add("Sordocieco")
		stringhe.Add("Ipovedente")
		stringhe.Add("Dislessico")
		stringhe.Add("Paraplegico")
		stringhe.Add("Anziano")
		stringhe.Add("Altro")

		Dim d As New SelezionaStringaInLista
		d.sLabel = "Tipo di disabilità:"
		d.Text = cRegistrazione
		' ReDim takes an upper bound, so seven entries give an array of eight slots, indices 0 to
		' 7, of which the loop fills 0 to 6.
		ReDim Preserve d.stringhe(stringhe.Count)
		For i As Integer = 0 To stringhe.Count - 1
			d.stringhe(i) = CStr(stringhe(i))
		Next
		d.iElemToSelect = 0

		Do
			d.ShowDialog()
			If d.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
				If CanCancel() Then
					Return False
				End If
			ElseIf d.DialogResult = System.Windows.Forms.DialogResult.OK Then
				Exit Do
			End If
		Loop

		p.sDisabilita = d.sResult
		Return True

	End Function

	''' <summary>
	''' Shows the privacy notice from the resources and passes only once it is closed with OK.
	''' Cancelling goes through CanCancel like the other steps.
	''' </summary>
	Private Function InsertInformativa() As Boolean

		Dim f As New VisualizzaTesto
		f.sTestoDaVisualizzare = My.Resources.InformativaRegistrazione
		f.bLetturaAutomatica = Common.gbAutoReadMode
		f.Text = cRegistrazione
		Do
			f.ShowDialog()
			If f.DialogResult = System.Windows.Forms.DialogResult.Cancel Then

				If CanCancel() Then
					Return False
				End If
			ElseIf f.DialogResult = System.Windows.Forms.DialogResult.OK Then
				Exit Do
			End If
		Loop

		Return True
	End Function

	''' <summary>
	''' Builds the summary text from every field, with most labels taken from Common, and requires
	''' OK to continue. Cancel goes through CanCancel like every other step.
	''' </summary>
	Private Function InsertRiepilogo(ByRef p As UserData) As Boolean

		Dim r As New VisualizzaTesto
		r.sTestoDaVisualizzare = "Riepilogo" & vbCrLf & vbCrLf

		r.sTestoDaVisualizzare &= Common.gsMsg_NomeSpazio & p.sNome & vbCrLf
		r.sTestoDaVisualizzare &= Common.gsMsg_CognomeSpazio & p.sCognome & vbCrLf
		r.sTestoDaVisualizzare &= Common.gsMsg_IndResidSpazio & p.sIndirizzo & vbCrLf
		r.sTestoDaVisualizzare &= "Cap: " & p.sCap & vbCrLf
		r.sTestoDaVisualizzare &= Common.gsMsg_ComuneResidSpazio & p.sComune & vbCrLf
		r.sTestoDaVisualizzare &= Common.gsMsg_ProvResidSpazio & p.sProvincia & vbCrLf
		r.sTestoDaVisualizzare &= Common.gsMsg_CodFiscSpazio & p.sCodiceFiscale & vbCrLf
		r.sTestoDaVisualizzare &= Common.gsMsg_TelefonoSpazio & p.sTelefono & vbCrLf
		r.sTestoDaVisualizzare &= "Tipo disabilità:" & p.sDisabilita & vbCrLf
		r.sTestoDaVisualizzare &= Common.gsMsg_EmailSpazio & p.sEmail & vbCrLf & vbCrLf

		r.sTestoDaVisualizzare &= "Premi Invio per completare la registrazione." & vbCrLf
		r.sTestoDaVisualizzare &= "Premi Esc per uscire da Winlucy." & vbCrLf

		r.bLetturaAutomatica = Common.gbAutoReadMode
		r.Text = cRegistrazione
		Do
			r.ShowDialog()
			If r.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
				If CanCancel() Then
					Return False
				End If
			ElseIf r.DialogResult = System.Windows.Forms.DialogResult.OK Then
				Exit Do
			End If
		Loop
		Return True
	End Function

	''' <summary>
	''' Holds the registration data. As a structure it is copied on assignment and on ByVal passing,
	''' which is why the functions that fill it take it ByRef.
	''' </summary>
	Public Structure UserData
		Public sNome As String
		Public sCognome As String
		Public sIndirizzo As String
		Public sCap As String
		Public sComune As String
		Public sProvincia As String
		Public sCodiceFiscale As String
		Public sTelefono As String
		Public sDisabilita As String
		Public sEmail As String

		''' <summary>
		''' True once the server accepted the data. It is saved as the Sent element, 1 or 0.
		''' </summary>
		Public bSent As Boolean

		Public Function registered() As Boolean
			' Checks only that no field is Nothing, so empty strings count as present.
			Return sNome IsNot Nothing AndAlso sCognome IsNot Nothing AndAlso sIndirizzo IsNot Nothing AndAlso sCap IsNot Nothing AndAlso sComune IsNot Nothing AndAlso sProvincia IsNot Nothing AndAlso sCodiceFiscale IsNot Nothing AndAlso sTelefono IsNot Nothing AndAlso sDisabilita IsNot Nothing AndAlso sEmail IsNot Nothing
		End Function

		''' <summary>
		''' Reads the current element if it has the given name and moves past it. On any error, such
		''' as a different element name or the end of the file, it returns an empty string instead
		''' of failing.
		''' </summary>
		Private Function ReadData(ByVal reader As System.Xml.XmlReader, ByVal aTag As String) As String
			Try
				Return reader.ReadElementContentAsString(aTag, "")
			Catch
				Return ""
			End Try
		End Function

		''' <summary>
		''' Reads the elements in a fixed order that must match SaveToFile, because ReadData expects
		''' each name at the reader's current position. It returns False, with the fields unchanged,
		''' when the file is missing or its root is not Datiutente.
		''' </summary>
		Public Function LoadFromFile(ByVal fName As String) As Boolean
			Dim reader As XmlReader = Nothing
			Try
				Dim settings As New XmlReaderSettings()
				settings.IgnoreWhitespace = True

				reader = XmlReader.Create(fName, settings)

				reader.MoveToContent()
				reader.ReadStartElement("Datiutente")
				sNome = ReadData(reader, "Nome")
				sCognome = ReadData(reader, "Cognome")
				sIndirizzo = ReadData(reader, "IndirizzoResidenza")
				sCap = ReadData(reader, "CapResidenza")
				sComune = ReadData(reader, "ComuneResidenza")
				sProvincia = ReadData(reader, "ProvinciaResidenza")
				sCodiceFiscale = ReadData(reader, "Codicefiscale")
				sTelefono = ReadData(reader, "Telefono")
				sEmail = ReadData(reader, "EmailServiziWL")
				sDisabilita = ReadData(reader, "Tipodisabilita")
				' Only the text 1 sets bSent. A missing Sent element reads as empty and gives
				' False.
				bSent = (ReadData(reader, "Sent") = "1")

				reader.Close()
				Return True
			Catch ex As Exception
				If reader IsNot Nothing Then
					reader.Close()
				End If
				Return False
			End Try
		End Function

		''' <summary>
		''' Writes every field under a Datiutente root in the order LoadFromFile reads them, with
		''' Sent last as 1 or 0. It overwrites the file and returns False on any error.
		''' </summary>
		Public Function SaveToFile(ByVal fName As String) As Boolean

			Dim writer As XmlWriter = Nothing
			Try
				Dim settings As New XmlWriterSettings()
				settings.Indent = True
				writer = XmlWriter.Create(fName, settings)

				writer.WriteStartDocument()
				writer.WriteStartElement("Datiutente")
				writer.WriteElementString("Nome", sNome)
				writer.WriteElementString("Cognome", sCognome)
				writer.WriteElementString("IndirizzoResidenza", sIndirizzo)
				writer.WriteElementString("CapResidenza", sCap)
				writer.WriteElementString("ComuneResidenza", sComune)
				writer.WriteElementString("ProvinciaResidenza", sProvincia)
				writer.WriteElementString("Codicefiscale", sCodiceFiscale)
				writer.WriteElementString("Telefono", sTelefono)
				writer.WriteElementString("EmailServiziWL", sEmail)
				writer.WriteElementString("Tipodisabilita", sDisabilita)
				If bSent Then
					writer.WriteElementString("Sent", "1")
				Else
					writer.WriteElementString("Sent", "0")
				End If
				writer.WriteEndElement()
				writer.WriteEndDocument()
				writer.Close()

				Return True
			Catch ex As Exception
				If writer IsNot Nothing Then
					writer.Close()
				End If
				Return False
			End Try

		End Function
	End Structure

End Class
