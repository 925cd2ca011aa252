' Settings screens of the main form. Each Open routine drives a chain of modal dialogs: SiNo
' yes/no questions, Messaggio notices, SelezionaStringaInLista pick lists, and folder and number
' prompts. The answers go into shared global settings, are written out through the matching Save
' routine, and control then returns through EsciDaApp. Every routine except OpenManual first sets
' inApp to True. The escape flag of each dialog is checked right after ShowDialog, so pressing
' Escape usually abandons the rest of the chain without saving. Language and font-size changes end
' with Application.Restart; OpenManual only fills ListBox2 with the manual entries and focuses it.
Imports System.Math
Imports System.Threading.Thread
Imports Xceed.Words.NET
Imports Xceed.Document.NET
Imports System.Net.Mail
Imports System.Web.Script.Serialization
Imports System.Windows.Automation
Imports OpenPop
Imports WindowsApplication1.Winlucy.GUI


Partial Public Class Form1
	Inherits WinlucyForm

	''' <summary>
	''' Detects a braille display if none is in use, then asks about cursor blinking, dot count and,
	''' for one user, 8-dot music braille, and saves both the braille and the Winlucy settings.
	''' </summary>
	Private Sub OpenBraille()
		inApp = True
		Dim menuSiNo As SiNo
		Dim msg As Messaggio

		Dim fontsize_TouchMe As Single
		Dim fontsize_HIMSUSB As Single
		Dim fontsize_Bluetooth As Single
		Dim fontsize_Luce As Single

		menuSiNo = New SiNo
		msg = New Messaggio
		' Devices are probed in a fixed order: TouchMe on serial ports, HIMS over USB, HIMS over
		' Bluetooth, then Luce over USB. The first search that succeeds decides the message and
		' the font size.
		If useBraille = False Then
			'cerco una riga braille su porte seriali
			If Braille.searchTouchMeBraille() Then
				' GetRightFontSize fills fontsize_TouchMe with a size that fits lenRigaBraille
				' characters into giAvailableWndWidth; the value is read only after this call.
				GetRightFontSize(lenRigaBraille, fontsize_TouchMe, giAvailableWndWidth)
				' If the search turned useBraille on, the fitting size replaces giCharSize
				' outright. Otherwise giCharSize only grows to at least that size: with a computed
				' 30, a current 24 becomes 30 and a current 36 stays 36.
				If useBraille = True Then
					giCharSize = fontsize_TouchMe
				Else
					If giCharSize < fontsize_TouchMe Then
						giCharSize = fontsize_TouchMe
					End If
				End If
				msg.sLabel = nomeRigaBraille & gsMsg_SpazioTrovataSuCom & commPort & gsMsg_PuntoSpazioPremiInvio
				msg.ShowDialog()
			ElseIf Braille.searchHIMSBrailleUSB() Then
				GetRightFontSize(lenRigaBraille, fontsize_HIMSUSB, giAvailableWndWidth)
				If useBraille = True Then
					giCharSize = fontsize_HIMSUSB
				Else
					If giCharSize < fontsize_HIMSUSB Then
						giCharSize = fontsize_HIMSUSB
					End If
				End If
				msg.sLabel = nomeRigaBraille & gsMsg_SpazioTrovataPuntoEscl & gsMsg_SpazioPremiInvio
				msg.ShowDialog()
			ElseIf Braille.searchHIMSBrailleBLUETOOTH() Then
				GetRightFontSize(lenRigaBraille, fontsize_Bluetooth, giAvailableWndWidth)
				If useBraille = True Then
					giCharSize = fontsize_Bluetooth
				Else
					If giCharSize < fontsize_Bluetooth Then
						giCharSize = fontsize_Bluetooth
					End If
				End If
				msg.sLabel = nomeRigaBraille & gsMsg_SpazioTrovataSuCom & commPort & gsMsg_PuntoSpazioPremiInvio
				msg.ShowDialog()
			ElseIf Braille.searchLuceBrailleUSB() Then
				GetRightFontSize(lenRigaBraille, fontsize_Luce, giAvailableWndWidth)
				If useBraille = True Then
					giCharSize = fontsize_Luce
				Else
					If giCharSize < fontsize_Luce Then
						giCharSize = fontsize_Luce
					End If
				End If
				msg.sLabel = nomeRigaBraille & gsMsg_SpazioTrovataPuntoEscl & gsMsg_SpazioPremiInvio
				msg.ShowDialog()
			Else
				' With no display found, the user is told and asked whether to stop the automatic
				' search at startup. The answer is saved and the routine leaves before the cursor
				' and dot-count questions.
				msg.sLabel = gsmsg_NessunaRigaBrailleTrovataInvio
				msg.ShowDialog()
				useBraille = False
				menuSiNo.sLabel = gsmsg_DisabilitareRicercaAutomaticaBrailleAllAvvio
				menuSiNo.defaultOption = DisableSearchBrailleAtStartup
				menuSiNo.escape = False
				menuSiNo.ShowDialog()
				' Escape here leaves without writing the braille settings, so
				' DisableSearchBrailleAtStartup keeps its previous value.
				If menuSiNo.escape = True Then
					EsciDaApp()
					Return
				End If
				If menuSiNo.sResult = gsMsg_No Then
					DisableSearchBrailleAtStartup = False
				Else
					DisableSearchBrailleAtStartup = True
				End If
				SaveBrailleSettings(NOMEFILE_BRAILLE_SETTINGS)
				EsciDaApp()
				Return
			End If
		End If
' Escaping from the dot-count list jumps back to this label, so the cursor-blinking question is
' asked again.
again0:
		menuSiNo = New SiNo
		menuSiNo.sLabel = gsMsg_CursoreLamp
		menuSiNo.defaultOption = cursorBrailleBlinking
		menuSiNo.escape = False
		menuSiNo.ShowDialog()
		If menuSiNo.escape = True Then
			EsciDaApp()
			Return
		End If
		If menuSiNo.sResult = gsMsg_No Then
			cursorBrailleBlinking = False
		Else
			cursorBrailleBlinking = True
		End If

again1:
		Dim menuSeleziona As SelezionaStringaInLista
		menuSeleziona = New SelezionaStringaInLista

		' The list holds two entries: index 0 means 6 dots and index 1 means 8 dots. The integers
		' are stored as the strings "6" and "8".
		ReDim Preserve menuSeleziona.stringhe(1)
		menuSeleziona.stringhe(0) = 6
		menuSeleziona.stringhe(1) = 8
		' The current type is preselected; any brailleType other than 6 preselects the 8-dot
		' entry.
		If brailleType = 6 Then
			menuSeleziona.iElemToSelect = 0
		Else
			menuSeleziona.iElemToSelect = 1
		End If
		menuSeleziona.sLabel = gsmsg_SelezionaPuntiBraille
		menuSeleziona.ShowDialog()

		If menuSeleziona.escape = True Then
			GoTo again0
		End If

		Dim iResult As Integer

		iResult = menuSeleziona.iResult
		' An iResult outside 0 and 1 leaves brailleType unchanged.
		Select Case iResult
			Case 0
				brailleType = 6
			Case 1
				brailleType = 8
		End Select

		' The music-braille question appears only for one fixed first name and surname pair,
		' compared in lower case, and only when 8 dots were chosen. Escape returns to the
		' dot-count list through again1.
		If gsNomeUtente.ToLower = "marco" And gsCognomeUtente.ToLower = "bianchi" Then
			If brailleType = 8 Then
				menuSiNo = New SiNo
				menuSiNo.sLabel = "Usare il braille musicale ad 8 punti?"
				menuSiNo.defaultOption = gbwrite8DotsMusicBraille
				menuSiNo.escape = False
				menuSiNo.ShowDialog()
				If menuSiNo.escape = True Then
					GoTo again1
				End If
				If menuSiNo.sResult = gsMsg_No Then
					gbwrite8DotsMusicBraille = False
				Else
					gbwrite8DotsMusicBraille = True
				End If
			End If
		End If

		' With a braille line active, automatic reading and word highlighting are switched off;
		' the Winlucy settings written below store that change.
		If useBraille = True Then
			gbAutoReadMode = False
			gbAutoReadModeKaraoke = False
		End If
		SaveBrailleSettings(NOMEFILE_BRAILLE_SETTINGS)
		SaveWinlucySettings(NOMEFILE_WINLUCY_SETTINGS_XML)

		EsciDaApp()
	End Sub

	''' <summary>
	''' Reads the stored NVDA settings, asks whether NVDA should close when Winlucy starts, and
	''' stores disableNVDA as 1 for gsMsg_Si and 0 for any other answer.
	''' </summary>
	Private Sub OpenNVDAStartup()
		inApp = True
		LoadNVDASettings(NOMEFILE_NVDA_SETTINGS)
		Dim menuSiNo As SiNo
		menuSiNo = New SiNo
		' The default answer is No, whatever was stored before.
		menuSiNo.sLabel = "Vuoi che NVDA si chiuda all'avvio di Winlucy? "
		menuSiNo.escape = False
		menuSiNo.defaultOption = False
		menuSiNo.ShowDialog()
		If menuSiNo.escape = True Then
			EsciDaApp()
			Exit Sub
		End If
		Select Case menuSiNo.sResult
			Case gsMsg_Si
				disableNVDA = 1
				Dim msg As Messaggio
				msg = New Messaggio
				msg.sLabel = "Chiusura automatica di NVDA attiva. Premi invio per continuare."
				msg.ShowDialog()
			Case Else
				disableNVDA = 0
				Dim msg As Messaggio
				msg = New Messaggio
				msg.sLabel = "Chiusura automatica di NVDA non attiva. Premi invio per continuare."
				msg.ShowDialog()
		End Select
		SaveNVDASettings(NOMEFILE_NVDA_SETTINGS)
		EsciDaApp()
	End Sub

	''' <summary>
	''' Loading the Winlucy settings first makes the question's default reflect the stored autostart
	''' flag.
	''' </summary>
	Private Sub OpenAvvioAutomatico()
		LoadWinlucySettings(NOMEFILE_WINLUCY_SETTINGS_XML)
		inApp = True
		Dim commonDesktop As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory)
		Dim startupFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Startup)
		Dim sourceFile As String
		Dim targetFile As String
		' On Windows the autostart marker is a WinLucy.lnk copy in the user's Startup folder.
		targetFile = startupFolder & "\WinLucy.lnk"
		' Linux has no Startup folder: the desktop's autostart entry (~/.config/autostart) stands for the shortcut.
		If startupFolder = "" Then targetFile = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "autostart", "winlucy.desktop")

		Dim menuSiNo As SiNo
		Dim msg As Messaggio

		menuSiNo = New SiNo
		menuSiNo.sLabel = gsMsg_AvviareWLAuto
		menuSiNo.escape = False
		menuSiNo.defaultOption = gbAutoStartWinlucyAtWindowsStartup
		menuSiNo.ShowDialog()

		If menuSiNo.escape = True Then
			EsciDaApp()
			Exit Sub
		End If

		msg = New Messaggio
		Select Case menuSiNo.sResult
			Case gsMsg_Si
				gbAutoStartWinlucyAtWindowsStartup = True
				' Enabling copies the WinLucy.lnk shortcut from the all-users desktop, overwriting
				' any earlier copy. On the Linux path a desktop entry is written instead, and its
				' Exec line runs the executing assembly's file under mono.
				sourceFile = commonDesktop & "\WinLucy.lnk"
				If startupFolder = "" Then
					IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(targetFile))
					IO.File.WriteAllText(targetFile, "[Desktop Entry]" & vbLf & "Type=Application" & vbLf & "Name=WinLucy" & vbLf & "Exec=env MONO_IOMAP=all mono """ & Reflection.Assembly.GetExecutingAssembly().Location & """" & vbLf)
				Else
					My.Computer.FileSystem.CopyFile(sourceFile, targetFile, True)
				End If
				msg.sLabel = "Avvio automatico attivato"
				msg.ShowDialog()
			Case Else
				gbAutoStartWinlucyAtWindowsStartup = False
				' Disabling removes the shortcut or desktop entry only if it exists, so choosing
				' No twice does not fail.
				If My.Computer.FileSystem.FileExists(targetFile) Then
					My.Computer.FileSystem.DeleteFile(targetFile)
				End If
				msg.sLabel = "Avvio automatico disattivato"
				msg.ShowDialog()
		End Select
		SaveWinlucySettings(NOMEFILE_WINLUCY_SETTINGS_XML)
		EsciDaApp()
	End Sub

	''' <summary>
	''' Runs three rounds with the same pattern, for documents, music and images. Each round shows
	''' the current folder, asks whether to change it, lets the user pick a folder, asks for
	''' confirmation and saves the folder settings.
	''' </summary>
	Private Sub OpenCartelle()
		inApp = True
		Dim menuMsg As Messaggio
		Dim menuSiNo As SiNo
		menuMsg = New Messaggio
		menuMsg.sLabel = gsMsg_CartDoc & gsCartellaDocumenti
		menuMsg.escape = False
		menuMsg.ShowDialog()
		menuSiNo = New SiNo
		menuSiNo.sLabel = gsMsg_CambiareCartDoc
		menuSiNo.escape = False
		menuSiNo.ShowDialog()
		If menuSiNo.escape = True Then
			EsciDaApp()
			Exit Sub
		End If

		' Any answer other than gsMsg_No counts as yes.
		If menuSiNo.sResult <> gsMsg_No Then
			menuMsg.sLabel = gsMsg_SelFileInCart
			menuMsg.ShowDialog()
			Dim selectFolderDoc As New SelectFolder
			selectFolderDoc.sDefaultFolder = ""
			selectFolderDoc.ShowDialog()
			If selectFolderDoc.escape = True Then
				EsciDaApp()
				Exit Sub
			End If
			Dim newFolder As String
			newFolder = selectFolderDoc.sResultFolder

			menuSiNo.sLabel = gsMsg_ImpostareCart & newFolder & gsMsg_ComeCartDoc
			menuSiNo.escape = False
			menuSiNo.ShowDialog()
			If menuSiNo.escape = True Then
				EsciDaApp()
				Exit Sub
			End If

			If menuSiNo.sResult = gsMsg_Si Then
				gsCartellaDocumenti = newFolder
				' A failure while saving is ignored. The new folder stays set in memory and the
				' confirmation is still shown.
				Try
					SaveFoldersSettings(NOMEFILE_FOLDER_SETTINGS)
				Catch ex As Exception

				End Try
				menuMsg.sLabel = gsMsg_NuovaCartDoc & gsCartellaDocumenti
				menuMsg.ShowDialog()
			End If
		End If

		' The same menuMsg and menuSiNo instances are reused; label and escape are set again
		' before each showing.
		menuMsg.sLabel = gsMsg_CartMusica & gsCartellaMusica
		menuMsg.ShowDialog()
		menuSiNo.sLabel = gsMsg_CambiareCartMusica
		menuSiNo.escape = False
		menuSiNo.ShowDialog()
		If menuSiNo.escape = True Then
			EsciDaApp()
			Exit Sub
		End If

		If menuSiNo.sResult <> gsMsg_No Then
			menuMsg.sLabel = gsMsg_SelFileInCart
			menuMsg.ShowDialog()

			Dim selectFoldersong As New SelectFolder
			selectFoldersong.sDefaultFolder = ""
			selectFoldersong.ShowDialog()
			If selectFoldersong.escape = True Then
				EsciDaApp()
				Exit Sub
			End If

			Dim newFolder As String
			newFolder = selectFoldersong.sResultFolder

			menuSiNo.sLabel = gsMsg_ImpostareCart & newFolder & gsMsg_ComeCartMusica
			menuSiNo.escape = False
			menuSiNo.ShowDialog()
			If menuSiNo.escape = True Then
				EsciDaApp()
				Exit Sub
			End If

			If menuSiNo.sResult = gsMsg_Si Then
				gsCartellaMusica = newFolder
				Try
					SaveFoldersSettings(NOMEFILE_FOLDER_SETTINGS)
				Catch ex As Exception

				End Try
				menuMsg.sLabel = gsMsg_NuovaCartMusica & gsCartellaMusica
				menuMsg.ShowDialog()
			End If
		End If

		menuMsg.sLabel = gsMsg_CartImmagini & gsCartellaImmagini
		menuMsg.ShowDialog()
		menuSiNo.sLabel = gsMsg_CambiareCartImmagini
		menuSiNo.escape = False
		menuSiNo.ShowDialog()
		If menuSiNo.escape = True Then
			EsciDaApp()
			Exit Sub
		End If

		If menuSiNo.sResult <> gsMsg_No Then
			menuMsg.sLabel = gsMsg_SelFileInCart
			menuMsg.ShowDialog()
			Dim selectFolderimg As New SelectFolder
			selectFolderimg.sDefaultFolder = ""
			selectFolderimg.ShowDialog()
			If selectFolderimg.escape = True Then
				EsciDaApp()
				Exit Sub
			End If
			Dim newFolder As String
			newFolder = selectFolderimg.sResultFolder

			menuSiNo.sLabel = gsMsg_ImpostareCart & newFolder & gsMsg_ComeCartImmagini
			menuSiNo.escape = False
			menuSiNo.ShowDialog()
			If menuSiNo.escape = True Then
				EsciDaApp()
				Exit Sub
			End If

			' Only this last round calls EsciDaApp on every exit path, including No and a declined
			' change.
			If menuSiNo.sResult = gsMsg_Si Then
				gsCartellaImmagini = newFolder
				Try
					SaveFoldersSettings(NOMEFILE_FOLDER_SETTINGS)
				Catch ex As Exception

				End Try
				menuMsg.sLabel = gsMsg_NuovaCartImmagini & gsCartellaImmagini
				menuMsg.ShowDialog()
				EsciDaApp()
			Else
				EsciDaApp()
			End If
		Else
			EsciDaApp()
		End If
	End Sub

	''' <summary>
	''' Offers the colour combinations, turns the chosen index into text, background and edit
	''' colours through GetColorsFromCombination, applies them and saves.
	''' </summary>
	Private Sub OpenColori()
		inApp = True
		Dim menuCombinazioneColori As SelezionaCombinazioneColori
		menuCombinazioneColori = New SelezionaCombinazioneColori

		Dim i As Integer = 0
		' The counter i follows the loop position, so stringhe(i) mirrors entry i of
		' ElencoModalitaColore, and ReDim Preserve grows the array by one element on each pass.
		For Each str As String In ElencoModalitaColore
			ReDim Preserve menuCombinazioneColori.stringhe(i)
			menuCombinazioneColori.stringhe(i) = ElencoModalitaColore(i)
			i += 1
		Next

		menuCombinazioneColori.iElemToSelect = giCurrentColorCombination

		menuCombinazioneColori.ShowDialog()
		If menuCombinazioneColori.escape = True Then
			EsciDaApp()
			Exit Sub
		End If
		Dim iResult As Integer = menuCombinazioneColori.iResult
		GetColorsFromCombination(iResult, giColoreTesto, giColoreSfondo, giColoreEdit)
		giCurrentColorCombination = iResult

		' The colours are applied directly to the form, both list boxes and ZoomBox1, so the
		' change shows without a restart.
		Me.ForeColor = giColoreTesto
		BackColor = giColoreSfondo
		ListBox1.ForeColor = giColoreTesto
		ListBox1.BackColor = giColoreSfondo
		ListBox2.ForeColor = giColoreTesto
		ListBox2.BackColor = giColoreSfondo
		ZoomBox1.ForeColor = giColoreTesto
		ZoomBox1.BackColor = giColoreSfondo
		SaveColorsSettings(NOMEFILE_COLORS_SETTINGS)
		EsciDaApp()
	End Sub

	''' <summary>
	''' Lists the languages in Lingue, saves the chosen one, reloads the strings and restarts the
	''' application.
	''' </summary>
	Private Sub OpenLingua()
		inApp = True
		Dim menuSeleziona As SelezionaStringaInLista
		menuSeleziona = New SelezionaStringaInLista
		Dim i As Integer = 0
		For Each str As String In Lingue
			ReDim Preserve menuSeleziona.stringhe(i)
			menuSeleziona.stringhe(i) = Lingue(i)
			i += 1
		Next
		' The preselected entry is the position of gsLanguageName in this fixed five-name array;
		' Array.IndexOf returns -1 when the name is absent.
		menuSeleziona.iElemToSelect = Array.IndexOf({IT_LANGUAGE_NAME, EN_LANGUAGE_NAME, HR_LANGUAGE_NAME, ES_LANGUAGE_NAME, FR_LANGUAGE_NAME}, gsLanguageName)

		menuSeleziona.ShowDialog()
		If menuSeleziona.escape = True Then
			EsciDaApp()
			Exit Sub
		End If
		Dim sResult As String = menuSeleziona.sResult
		' The choice is matched by the displayed menu text. Text that matches no case leaves the
		' language unchanged, but it is still saved and the application still restarts.
		Select Case sResult
			Case gsMenuItaliano
				gsLanguageName = IT_LANGUAGE_NAME
				giLanguageID = IT_LANGUAGE_ID
			Case gsMenuInglese
				gsLanguageName = EN_LANGUAGE_NAME
				giLanguageID = EN_LANGUAGE_ID
			Case gsMenuCroato
				gsLanguageName = HR_LANGUAGE_NAME
				giLanguageID = HR_LANGUAGE_ID
			Case gsMenuSpagnolo
				gsLanguageName = ES_LANGUAGE_NAME
				giLanguageID = ES_LANGUAGE_ID
			Case gsMenuFrancese
				gsLanguageName = FR_LANGUAGE_NAME
				giLanguageID = FR_LANGUAGE_ID
			Case gsMenuAlbanese
				gsLanguageName = AL_LANGUAGE_NAME
				giLanguageID = AL_LANGUAGE_ID
		End Select
		SaveLanguageSettings(NOMEFILE_LANGUAGE_SETTINGS)
		LoadLanguageStrings(gsLanguageName, giLanguageID)
		Application.Restart()
	End Sub

	''' <summary>
	''' Offers only font sizes at or above a minimum, stores the chosen size and restarts the
	''' application.
	''' </summary>
	Private Sub OpenCarattere()
		inApp = True
		LoadCharSettings(NOMEFILE_CHAR_SETTINGS)
		Dim mySize As Single
		' The minimum is 20. When braille is in use, the minimum becomes the size that fits the
		' braille line, and giCharSize is forced to it.
		mySize = 20
		Dim fontsize As Single
		GetRightFontSize(lenRigaBraille, fontsize, giAvailableWndWidth)
		If useBraille Then
			giCharSize = fontsize
			mySize = fontsize
		End If
		Dim menuSeleziona As SelezionaStringaInLista
		menuSeleziona = New SelezionaStringaInLista

		menuSeleziona.sLabel = gsmsg_SelezionaDimensioneCarattere

		Dim iCount As Integer = 0
		Dim iCountItem As Integer = 0
		Dim myValue As Integer = -1
		Dim iCharCount As Integer = 0
		Dim valueString As String
		' myValue records the index in ElencoDimensioniCarattere of the first offered size. With
		' sizes "16","20","24","28" and a minimum of 20, the list offers 20, 24 and 28 and myValue
		' is 1; choosing list index 2 reads element 1+2=3, which is "28". The mapping holds when
		' the offered sizes form one unbroken run of the source list.
		For Each valueString In ElencoDimensioniCarattere
			If CSng(valueString) >= mySize Then
				If myValue = -1 Then
					myValue = iCharCount
				End If
				ReDim Preserve menuSeleziona.stringhe(iCount)
				menuSeleziona.stringhe(iCount) = valueString
				' The current size is matched as text, so 24 matches "24". If nothing matches, the
				' first offered size stays preselected.
				If valueString = giCharSize.ToString Then
					iCountItem = iCount
				End If
				iCount += 1
			End If
			iCharCount += 1
		Next
		menuSeleziona.iElemToSelect = iCountItem

		menuSeleziona.ShowDialog()

		If menuSeleziona.escape = True Then
			EsciDaApp()
			Exit Sub
		Else
			giCharSize = ElencoDimensioniCarattere(myValue + menuSeleziona.iResult)
		End If
		SaveCharSettings(NOMEFILE_CHAR_SETTINGS)
		EsciDaApp()
		Application.Restart()
	End Sub

	''' <summary>
	''' Sets the simplified e-mail mode and, if asked, removes one saved recipient from the list
	''' stored on file.
	''' </summary>
	Private Sub OpenModalitaPostaElettronica()
		inApp = True
		Dim menuSiNo As SiNo

		menuSiNo = New SiNo
		menuSiNo.sLabel = gsmsg_EmailSemplifiedQuestion
		menuSiNo.escape = False
		menuSiNo.defaultOption = gModalitaPostaElettronicaSemplificata
		menuSiNo.ShowDialog()
		If menuSiNo.escape = True Then
			EsciDaApp()
			Exit Sub
		End If
		If menuSiNo.sResult = gsMsg_Si Then
			gModalitaPostaElettronicaSemplificata = True
		Else
			gModalitaPostaElettronicaSemplificata = False
		End If
		' The mode is saved at once, so an escape in the later recipient steps does not lose it.
		SaveEmailSettings(NOMEFILE_EMAIL_SETTINGS)

		menuSiNo = New SiNo
		menuSiNo.sLabel = gsMsg_EliminareDestinatariEmailDallElenco
		menuSiNo.defaultOption = False
		menuSiNo.ShowDialog()
		If menuSiNo.escape = True Then
			EsciDaApp()
			Exit Sub
		End If
		If menuSiNo.sResult = gsMsg_No Then
			EsciDaApp()
			Exit Sub
		End If
		' Recipients are read from file; a missing or empty list ends the routine quietly.
		LoadRecipientsFromFile()
		If ListaEmailDestinatari Is Nothing Then
			EsciDaApp()
			Exit Sub
		End If
		If ListaEmailDestinatari.Count = 0 Then
			EsciDaApp()
			Exit Sub
		End If

		Dim menuSeleziona As SelezionaStringaInLista
		menuSeleziona = New SelezionaStringaInLista
		menuSeleziona.sLabel = gsMsgSelezionaDestinatario
		Dim iResult As Integer = 0
		Dim sResult As String = ""
		Dim iCount As Integer = 0
		Dim str As String

		' The pick list is built in the order of ListaEmailDestinatari, so the selected index also
		' identifies the entry to delete.
		For Each str In ListaEmailDestinatari
			ReDim Preserve menuSeleziona.stringhe(iCount)
			menuSeleziona.stringhe(iCount) = str
			iCount += 1
		Next
		menuSeleziona.ShowDialog()
		If menuSeleziona.escape = True Then
			EsciDaApp()
			Exit Sub
		Else
			iResult = menuSeleziona.iResult
			sResult = menuSeleziona.sResult
			menuSiNo = New SiNo
			menuSiNo.sLabel = gsMsg_Eliminare & sResult & "?"
			menuSiNo.ShowDialog()
			If menuSiNo.escape = True Then
				EsciDaApp()
				Exit Sub
			End If
			Dim msg As New Messaggio
			If menuSiNo.sResult = gsMsg_Si Then
				' The entry is removed by index and the file is rewritten before the confirmation
				' is shown.
				DeleteRecipientsFromList(iResult)
				SaveRecipientsToFile()
				msg.sLabel = sResult & gsMsg_EliminazioneOk
				msg.ShowDialog()
				EsciDaApp()
			Else
				msg.sLabel = gsMsg_ModificaAnnullata
				msg.ShowDialog()
				EsciDaApp()
			End If
		End If
	End Sub

	''' <summary>
	''' Sets an optional listening-time limit for the media player; gi_ListenTime of -1 means no
	''' limit.
	''' </summary>
	Private Sub OpenMediaPlayer()
		inApp = True
		Dim menuSiNo As SiNo
		menuSiNo = New SiNo
		menuSiNo.sLabel = gsmsg_MediaPlayerLimitedListenTime
		menuSiNo.escape = False
		If gi_ListenTime = -1 Then
			menuSiNo.defaultOption = True
		Else
			menuSiNo.defaultOption = True
		End If
		menuSiNo.ShowDialog()
		If menuSiNo.escape = True Then
			EsciDaApp()
			Exit Sub
		End If

		If menuSiNo.sResult = gsMsg_Si Then
			' Declared as Object, so MinValue, MaxValue and Value are resolved late-bound at run
			' time.
			Dim myInputBox As Object
			' The prompt is prefilled with the current limit, or with 60 when no limit is set.
			If gi_ListenTime <> -1 Then
				myInputBox = New Winlucy.Dialogs.WinlucyRichiediStringa(gsMsg_TempoDiAscolto, CStr(gi_ListenTime), Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Numeri)
			Else
				myInputBox = New Winlucy.Dialogs.WinlucyRichiediStringa(gsMsg_TempoDiAscolto, CStr(60), Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Numeri)
			End If

			' Accepted values range from 1 to 10000.
			myInputBox.MinValue = 1
			myInputBox.MaxValue = 10000
			myInputBox.Text = gsMsg_TempoDiAscolto

			myInputBox.ShowDialog()
			If myInputBox.DialogResult = DialogResult.Cancel Then
				EsciDaApp()
				Exit Sub
			End If

			gi_ListenTime = myInputBox.Value
		Else
			' Choosing no limit stores -1 and saves at once, skipping the prompt.
			gi_ListenTime = -1
			SaveMediaPlayerSettings(NOMEFILE_MEDIA_PLAYER_SETTINGS)
			EsciDaApp()
			Exit Sub
		End If
		SaveMediaPlayerSettings(NOMEFILE_MEDIA_PLAYER_SETTINGS)
		EsciDaApp()
	End Sub

	''' <summary>
	''' Stores whether the almanac opens automatically at Winlucy startup.
	''' </summary>
	Private Sub OpenAlmanacco()
		inApp = True
		Dim menuSiNo As SiNo
		menuSiNo = New SiNo
		menuSiNo.sLabel = gsMsg_VuoiAlmanaccoAllAvviodiWinLucy
		menuSiNo.escape = False
		menuSiNo.defaultOption = gbAvvioAutomaticoAlmanacco

		menuSiNo.ShowDialog()
		If menuSiNo.escape = True Then
			EsciDaApp()
			Exit Sub
		End If

		If menuSiNo.sResult = gsMsg_Si Then
			gbAvvioAutomaticoAlmanacco = True
		Else
			gbAvvioAutomaticoAlmanacco = False
		End If
		SaveAlmanacSettings(NOMEFILE_ALMANAC_SETTINGS)
		EsciDaApp()
	End Sub

	''' <summary>
	''' Walks through the braille printer settings one step at a time. Each StampaInBraille selector
	''' reports a cancel with a sentinel value.
	''' </summary>
	Private Sub OpenStampaBraille()
		inApp = True
		StampaInBraille.LoadBraillePrintSettings(NOMEFILE_BRAILLE_PRINT_SETTINGS)
		Dim sTipoStampante As String = StampaInBraille.SelezionaTipoStampanteBraille()
		' The sentinels are an empty printer type, a width of 0, and -1 for length, characters per
		' line and lines per page. On a sentinel the routine returns at once, so values already
		' chosen stay in memory but are not written.
		If sTipoStampante <> "" Then
			gsTipoStampanteBraille = sTipoStampante
		Else
			Exit Sub
		End If

		Dim larghezzaPollici As Single
		larghezzaPollici = StampaInBraille.SelezionaLarghezzaFoglioStampaBraille()
		If larghezzaPollici <> 0.0 Then
			giLarghezzaFoglioStampaBrailleInPollici = larghezzaPollici
		Else
			Exit Sub
		End If

		Dim lunghezzaPollici As Single
		lunghezzaPollici = StampaInBraille.SelezionaLunghezzaFoglioStampaBraille()
		If lunghezzaPollici <> -1 Then
			giLunghezzaFoglioStampaBrailleInPollici = lunghezzaPollici
		Else
			Exit Sub
		End If

		Dim caratteriPerRiga As Integer
		caratteriPerRiga = StampaInBraille.SelezionaCaratteriPerRigaStampaBraille()
		If caratteriPerRiga <> -1 Then
			ginCarPerRigaStampaBraille = caratteriPerRiga
		Else
			Exit Sub
		End If
		Dim righePerPagina As Integer
		righePerPagina = StampaInBraille.SelezionaRighePerPaginaStampaBraille()
		If righePerPagina <> -1 Then
			ginRighePerPaginaStampaBraille = righePerPagina
		Else
			Exit Sub
		End If
		Dim menuSiNo As SiNo
		menuSiNo = New SiNo
		menuSiNo.sLabel = gsMsg_VuoiINumeridiPagina
		menuSiNo.defaultOption = gbPageNumber
		menuSiNo.ShowDialog()
		If menuSiNo.escape = True Then
			Exit Sub
		End If
		If menuSiNo.sResult = gsMsg_Si Then
			gbPageNumber = True
		Else
			gbPageNumber = False
		End If
		' The print settings are written only after every step and the page-number question have
		' been answered.
		StampaInBraille.SaveBraillePrintSettings(NOMEFILE_BRAILLE_PRINT_SETTINGS)
		EsciDaApp()
	End Sub

	''' <summary>
	''' Asks whether texts are read automatically and whether words are highlighted during reading,
	''' then saves both flags to the Winlucy settings.
	''' </summary>
	Private Sub OpenLetturaAutomatica()
		inApp = True
		Dim menuSiNo As SiNo
		menuSiNo = New SiNo
		menuSiNo.sLabel = "Leggere in automatico i testi?"
		menuSiNo.defaultOption = gbAutoReadMode
		menuSiNo.ShowDialog()
		If menuSiNo.escape = True Then
			EsciDaApp()
			Exit Sub
		End If
		If menuSiNo.sResult = gsMsg_Si Then
			gbAutoReadMode = True
		Else
			gbAutoReadMode = False
		End If
		' The same SiNo instance is shown again with a new label and a new default.
		menuSiNo.sLabel = "Evidenziare le parole in lettura?"
		menuSiNo.defaultOption = gbAutoReadModeKaraoke
		menuSiNo.ShowDialog()
		If menuSiNo.escape = True Then
			EsciDaApp()
			Exit Sub
		End If
		If menuSiNo.sResult = gsMsg_Si Then
			gbAutoReadModeKaraoke = True
		Else
			gbAutoReadModeKaraoke = False
		End If
		SaveWinlucySettings(NOMEFILE_WINLUCY_SETTINGS_XML)
		EsciDaApp()
	End Sub

	''' <summary>
	''' Replaces the contents of ListBox2 with the names of the menuManuale items and moves the
	''' focus there, without setting inApp or saving anything.
	''' </summary>
	Private Sub OpenManual()
		ListBox2.Items.Clear()
		For Each item As WinlucyMenuItem In menuManuale
			ListBox2.Items.Add(item.Name)
		Next

		ListBox2Focus()
	End Sub


End Class
