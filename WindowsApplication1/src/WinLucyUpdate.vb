Imports WindowsApplication1.Winlucy.Dialogs
Imports System.Net
Imports System.IO
Public Class WinLucyUpdate
	' The update is run once downloaded, so it comes over HTTPS, from the site whose certificate it shows.
	Dim exeAddress As String = "https://www.program-site.example/download/setup-update.exe"
	Dim zipAddress As String = "https://www.program-site.example/download/portable.zip"
	Dim versAddress As String = "http://www.program-site.example/download/versions.txt"
	Dim newsAddress As String = "http://www.program-site.example/download/news.txt"
	Dim Txt1 As String = "Download in corso, attendere"
	Dim Txt2 As String = "Download Completato, installazione in corso"
	''' <summary>
	''' Entry point for a manual check. CheckVersion returning 1 means the installed version equals
	''' the published one, and anything else offers the download, which DownloadUpdate then runs to
	''' completion. Any exception from the version check, such as a failed download or a versions
	''' file with no colon, lands in the Catch and shows the retry message.
	''' </summary>
	Sub checkWinLucyVersion()
		Try
			If CheckVersion() = 1 Then
				Dim comunicazione As New Messaggio
				comunicazione.sLabel = "Non sono disponibili aggiornamenti"
				comunicazione.ShowDialog()
			Else
				Dim richiesta As New SiNo
				richiesta.sLabel = "E' presente un nuovo aggiornamento. Si desidera scaricarlo?"
				richiesta.escape = True
				richiesta.ShowDialog()
				If richiesta.sResult = Common.gsMsg_Si Then
					DownloadUpdate()
				End If
			End If
		Catch ex As Exception
			Console.WriteLine("Errore:  " & versAddress & " - " & ex.Message)
			Dim comunicazione As New Messaggio
			comunicazione.sLabel = "Impossibile verificare la presenza di aggiornamenti. Riprovare in un secondo momento."
			comunicazione.ShowDialog()
		End Try
	End Sub
	Private Function CheckVersion()
		Dim installedVersion As String = My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & "." & My.Application.Info.Version.Build.ToString & "." & My.Application.Info.Version.Revision
		Dim versClient As New WebClient
		versClient.DownloadFile(versAddress, Common.CARTELLA_WLUPDATE & "\wlversions.txt")
		Dim textVers As String = My.Computer.FileSystem.ReadAllText(Common.CARTELLA_WLUPDATE & "\wlversions.txt")
		' Takes the text between the first and second colon. With no colon, GetValue(1) throws,
		' and the callers' Catch blocks absorb it.
		Dim lastVers As String = textVers.Split(":").GetValue(1)
		If String.Compare(installedVersion, lastVers) = 0 Then
			Return 1
		Else
			Return -1
		End If
	End Function
	''' <summary>
	''' Shows the news text only when CheckVersion reports a different published version. Failures
	''' are only written to the console, with no dialog.
	''' </summary>
	Sub DownloadNews()
		Try
			If (CheckVersion() <> 1) Then
				Dim NewsFile = Common.CARTELLA_WLUPDATE & "\wlnews.txt"
				If My.Computer.FileSystem.FileExists(NewsFile) Then
					File.Delete(NewsFile)
				End If

				Dim newsClient As New WebClient
				newsClient.DownloadFile(newsAddress, NewsFile)
				Dim sNews As String = My.Computer.FileSystem.ReadAllText(NewsFile)
				Dim risultato As New VisualizzaTesto
				risultato.sTestoDaVisualizzare = sNews
				risultato.bLetturaAutomatica = Common.gbAutoReadMode
				risultato.ShowDialog()
			End If


		Catch ex As Exception

			Console.WriteLine("Errore:  " & versAddress & " - " & ex.Message)
		End Try

	End Sub
	''' <summary>
	''' The install counts as portable when a Selvavio folder sits beside the executable, and that
	''' makes DownloadUpdate fetch the zip instead of the setup program.
	''' </summary>
	Public Function IsPortable() As Boolean
		Return System.IO.Directory.Exists(System.Windows.Forms.Application.StartupPath & "\Selvavio")
	End Function
	Sub DownloadUpdate()
		Try
			Dim comunicazione As New Messaggio
			Dim adr As String, dst As String

			If IsPortable() Then
				adr = zipAddress
				dst = Common.CARTELLA_WLUPDATE & "\WU.zip"
			Else
				adr = exeAddress
				dst = Common.CARTELLA_WLUPDATE & "\WU.exe"
			End If

			Dim url As New System.Uri(adr)
			Dim res As Integer
			' Blocks until DownloadAsync finishes. Its codes are 0 for downloaded, 1 for timed
			' out, 2 for failed or file missing, and 3 for an unexpected exception, which falls to
			' Case Else.
			res = DownloadAsync(url, dst)
			Select Case res
				Case 0
					GoUpdate(dst)
				Case 1
					comunicazione.sLabel = "Aggiornamento interrotto a causa della lentezza di rete. Riprovare in un secondo momento."
					comunicazione.ShowDialog()
				Case 2
					comunicazione.sLabel = "Aggiornamento non scaricato correttamente. Riprovare in un secondo momento."
					comunicazione.ShowDialog()
				Case Else
					comunicazione.sLabel = "Aggiornamento interrotto a causa di un problema di rete. Riprovare in un secondo momento."
					comunicazione.ShowDialog()
			End Select

		Catch ex As Exception
			Console.WriteLine("Error launching update.exe " & exeAddress & " - " & ex.Message)
		End Try
	End Sub
	''' <summary>
	''' Although the download is asynchronous, this returns only when it ends. The completion
	''' handler sets flags captured by the lambda, and the loop below polls them once a second while
	''' pumping messages.
	''' </summary>
	Public Function DownloadAsync(ByVal Src As Uri, ByVal Dst As String) As Integer
		Try
			' Removing the old file first lets the existence check at the end tell a fresh
			' download from a leftover one.
			If My.Computer.FileSystem.FileExists(Dst) Then
				File.Delete(Dst)
			End If
			Dim base As New WebClient
			Dim completato As Boolean = False
			Dim annullato As Boolean = False
			Dim errore As Exception = Nothing
			AddHandler base.DownloadFileCompleted, Sub(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)
													   errore = e.Error
													   annullato = e.Cancelled
													   completato = True
												   End Sub
			Speech.SayString(Txt1, Common.TipoStringa.StringaStatoAttivita)
			Braille.BrailleOutString(Txt1, Len(Txt1))
			base.DownloadFileAsync(Src, Dst)
			' The while loop will continue until the DownloadFileAsynch operation has completed, so the funtion returns a value after the download.
			Dim secondi As Integer
			' Both conditions must clear, because IsBusy can drop before the completion handler
			' has run, and only the handler's flags tell error from success.
			While base.IsBusy OrElse Not completato
				' Let's pump windows message here to avoid the form to become unresponsive (cannot move back to desktop or other appplications)
				Application.DoEvents()
				' We do not unnecesarily slow down the operating system
				Threading.Thread.Sleep(1000)
				secondi += 1
				' There is one count per one-second sleep, so the download is abandoned after
				' about 500 seconds and reported as code 1.
				If secondi >= 500 Then
					base.CancelAsync()
					Return 1
				End If
				' Every tenth second a short spoken prompt tells the user the wait goes on.
				If secondi Mod 10 = 0 Then
					Speech.SayString("Attendere", Common.TipoStringa.StringaStatoAttivita)
				End If
			End While
			If errore IsNot Nothing OrElse annullato Then
				Return 2 'download non riuscito
			End If
			If My.Computer.FileSystem.FileExists(Dst) Then
				'sta cercando l'installer..
				Return 0
			Else
				Return 2 'non ha scaricato l'eseguibile
			End If
		Catch ex As Exception
			Return 3 'errore bo.. sarà la rete?
		End Try
	End Function
	''' <summary>
	''' Hands over to the updater. It copies update.exe from the startup folder into the update
	''' folder, overwriting any earlier copy, starts that copy with the downloaded file's path, then
	''' exits the application.
	''' </summary>
	Sub GoUpdate(Dst As String)
		Dim exeUpdater As New Process
		Dim nuovo As String = Common.CARTELLA_WLUPDATE & "\update.exe"

		Speech.SayString(Txt2, Common.TipoStringa.StringaStatoAttivita)
		Braille.BrailleOutString(Txt2, Len(Txt2))
		Threading.Thread.Sleep(3000)
		File.Copy(Application.StartupPath & "\update.exe", nuovo, True)
		' Under Mono update.exe reaches user32 through the dllmap of its .config and the native library beside it.
		For Each sAccanto As String In {"update.exe.config", "libwinlucynative.so"}
			If System.IO.File.Exists(Application.StartupPath & "\" & sAccanto) Then File.Copy(Application.StartupPath & "\" & sAccanto, Common.CARTELLA_WLUPDATE & "\" & sAccanto, True)
		Next
		' Mono finds update.exe.config (its dllmap) only by the path it was started with, so that path takes the system's separator.
		exeUpdater.StartInfo.FileName = nuovo.Replace("\", IO.Path.DirectorySeparatorChar)
		' The path is wrapped in double quotes so a folder name with spaces reaches the updater as
		' one argument.
		exeUpdater.StartInfo.Arguments = """" & Dst & """"
		exeUpdater.Start()
		' The program exits right after starting the updater, without waiting for it.
		Application.Exit()

	End Sub
End Class
