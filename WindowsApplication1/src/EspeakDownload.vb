''' <summary>
''' Shows a written, Braille and spoken notice and applies the global text and background colours,
''' then runs the bundled eSpeak setup from ExternalProcesses with "/verysilent" and blocks until it
''' exits. On normal return it clears errore, shows a success message and closes. If starting the
''' installer throws, InstallEspeakAndWait rethrows, and the load handler shows the install-error
''' message, closes the form and sets errore to True. The shared Current* globals are cleared first.
''' </summary>
Public Class EspeakDownload

	Public errore As Boolean = False

	Private Sub EspeakDownload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		CurrentControlRTB_ReadOnly = Nothing
		CurrentControlRTB = Nothing
		CurrentControlTB = Nothing
		CurrentMe = Nothing

		Dim s As String = "Installazione Espeak in corso.."

		MessaggioTesto.Text = s

		Braille.BrailleOutString(s, s.Length, False, 0, -1, -1)
		Speech.SayString(s, 1)

		Me.ForeColor = giColoreTesto
		Me.BackColor = giColoreSfondo

		MessaggioTesto.ForeColor = giColoreTesto
		MessaggioTesto.BackColor = giColoreSfondo

		Dim installationFile As String = Application.StartupPath & "\ExternalProcesses\setup_espeak.exe"
		Dim Ms11 As New Messaggio
		Try
			Dim Ms1 As New Messaggio
			If InstallEspeakAndWait(installationFile, "/verysilent") Then
				errore = False
				Ms1.sLabel = "Espeak installato con successo!"
				Ms1.ShowDialog()
				Me.Close()
			End If

		Catch ex As Exception
			Ms11.sLabel = gsMsg_ErroreInst
			Ms11.ShowDialog()
			Me.Close()
			errore = True
		End Try

	End Sub

	Public Function InstallEspeakAndWait(ByVal ProcessPath As String, ByVal arg As String) As Boolean

		Try
			Dim processo As New Process
			processo.StartInfo.FileName = ProcessPath
			processo.StartInfo.Arguments = arg
			processo.Start()
			processo.WaitForExit()
			processo.Close()

			Return True

		Catch ex As Exception

			Throw

		End Try

	End Function


End Class
