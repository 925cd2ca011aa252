Public Class ObveZaDownload


	Private Sub ObveZaDownload1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim frm As New SiNo
		frm.sLabel = "Scaricare i volumi di Obveza?"
		frm.escape = True
		frm.ShowDialog()

		Dim s As String = "Scaricamento in corso.."

		MessaggioTesto.Text = s

		Braille.BrailleOutString(s, s.Length, False, 0, -1, -1)
		Speech.SayString(s, 1)

		Me.ForeColor = giColoreTesto
		Me.BackColor = giColoreSfondo

		MessaggioTesto.ForeColor = giColoreTesto
		MessaggioTesto.BackColor = giColoreSfondo

		If frm.sResult = gsMsg_Si Then
			Speech.SayString("Download in corso, attendere", 1)
			Braille.BrailleOutString("Download in corso, attendere", Len("Download in corso, attendere"), False, 0, -1, -1)

			If Not CBool(Download()) Then
				Return
			End If
		Else
			Me.Close()
			Return
		End If

		Speech.SayString("Download Completato", 1)

		System.Threading.Thread.Sleep(2000)
		Me.Close()

	End Sub

	Function Download()
		Try
			For Each File As String In ElencoObveZaFileTarGz

				Dim PathFile As String = IO.Path.Combine(CARTELLA_OBVEZA, File)
				Dim UrlFileSource As String = IO.Path.Combine("http://www.download-server.example/ObveZa/", File)
				'aggiunta per verificare se i file esistono già

				If Not IO.File.Exists(PathFile) Then
					'provo a scaricare solo se non lo avevo già
					If DownloadAsync(UrlFileSource, PathFile) <> 0 Then
						Dim frm As New Messaggio
						frm.sLabel = "Errore download file"
						frm.ShowDialog()
						Me.Close()
						Return False
					End If
				End If

			Next
			Return True
		Catch ex As Exception
			Dim frm As New Messaggio
			frm.sLabel = "Errore: Download non riuscito."
			frm.ShowDialog()
			Me.Close()
			Return False
		End Try
	End Function


  Public Function DownloadAsync(ByVal Src As String, ByVal Dst As String) As Integer
    Dim Uri As New Uri(Src)

    'Return 0 = OK
    ' 1 = Errore, File non scaricato completamente perchè rimasto appeso per più di 500 secondi
    ' 2 = Errore, File non scaricato per qualche motivo
    ' 3 = Eccezione durante il download

    Try
      'se il file esiste lo cancello
      If My.Computer.FileSystem.FileExists(Dst) Then IO.File.Delete(Dst)

      Using WebClient As New System.Net.WebClient()
      WebClient.DownloadFileAsync(Uri, Dst)

      Dim Tempo As Integer

      'la funz è asincrona, questo While rende sincrono. Non esce mai fino a che non è terminato il Download o passato troppo tempo
      While WebClient.IsBusy
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(1000)

        Tempo = Tempo + 1
        If Tempo >= 500 Then
          WebClient.CancelAsync()
          Return 1
        End If

      End While
      If My.Computer.FileSystem.FileExists(Dst) Then
        Return 0
      Else
        Return 2
      End If
      End Using
    Catch Ex As Exception
      Return 3
    End Try

  End Function


End Class
