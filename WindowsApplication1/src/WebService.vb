Imports System.Net

Public Class WebService

	Private Shared Txt1 As String = "Download in corso, attendere"
	Private Shared Txt2 As String = "Download Completato, caricamento in corso"

	''' <summary>
	''' Starts an asynchronous download, then polls IsBusy once a second while pumping DoEvents so
	''' the window keeps responding. Returns 0 if the destination file exists afterwards and 2 if it
	''' does not. After 500 polls, about 500 seconds, it cancels the download and returns 1. Any
	''' exception, such as a bad path, returns 3.
	''' </summary>
	Public Shared Function DownloadAsync(ByVal Src As Uri, ByVal Dst As String) As Integer

		Dim Tempo As Integer

		Try
			'se il file esiste lo cancello
			If My.Computer.FileSystem.FileExists(Dst) Then IO.File.Delete(Dst)

			Using WebClient As New System.Net.WebClient()
			Speech.SayString(Txt1, 1)
			Braille.BrailleOutString(Txt1, Len(Txt1), False, 0, -1, -1)

			WebClient.DownloadFileAsync(Src, Dst)

			'la funz è asincrona, questo While rende sincrono. Non esce mai fino a che non è terminato il Download o passato troppo tempo
			While WebClient.IsBusy

				System.Windows.Forms.Application.DoEvents()
				System.Threading.Thread.Sleep(1000)

				Tempo = Tempo + 1
				If Tempo >= 500 Then

					WebClient.CancelAsync()
					Return 1

				End If
				' Says "Attendere" every tenth second, at Tempo 10, 20, 30 and so on.
				If Tempo Mod 10 = 0 Then
					Speech.SayString("Attendere", 1)
				End If

			End While

			If My.Computer.FileSystem.FileExists(Dst) Then

				Return 0

			Else

				Return 2

			End If
			End Using
		Catch ex As Exception

			Return 3

		End Try

	End Function

	Public Shared Sub DownloadByPost()
	End Sub

	''' <summary>
	''' Turns each DownloadAsync code into a message, and code 3 lands in Case Else; an invalid Src
	''' makes New Uri throw, which is only logged to the console.
	''' </summary>
	Public Shared Sub DownloadUpdate(ByVal Src As String, ByVal Dst As String)
		Try
			Using Ms1 As New Messaggio
			Select Case DownloadAsync(New Uri(Src), Dst)
				Case 0
					Ms1.sLabel = "Download effettuato con successo"
					Ms1.ShowDialog()
				Case 1
					Ms1.sLabel = "Download interrotto a causa della lentezza di rete. Riprovare in un secondo momento."
					Ms1.ShowDialog()
				Case 2
					Ms1.sLabel = "Download non effettuato correttamente. Riprovare in un secondo momento."
					Ms1.ShowDialog()
				Case Else
					Ms1.sLabel = "Download interrotto a causa di un problema di rete. Riprovare in un secondo momento."
					Ms1.ShowDialog()
			End Select
			End Using
		Catch ex As Exception
			Console.WriteLine("Error: " + ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Fetches the reply synchronously and returns "" after logging any failure, so callers cannot
	''' tell an error from an empty reply.
	''' </summary>
	Public Shared Function GetResponse(ByVal uri As String) As String
		Dim str As String = ""
		Try
			Using client As New WebClient()
				str = client.DownloadString(uri)
			End Using
		Catch ex As Exception
			Console.WriteLine("Error: " + ex.Message)
		End Try
		Return str
	End Function

End Class
