Imports System.Net
Imports Newtonsoft.Json.Linq

Namespace Winlucy.Dialogs
''' <summary>
''' Libro Parlato UICI: a sinistra i comandi (ricerca per titolo o per autore, cambio account,
''' Indietro), a destra i libri trovati. Invio su un libro lo scarica (zip) nella cartella degli
''' audiolibri, lo estrae in una cartella con il suo nome e lo apre nel lettore DAISY.
''' Il servizio risponde in JSON: ?q=login&amp;username&amp;password dà {"token":"…"};
''' ?q=search&amp;token&amp;titolo (o autore) dà {"values":[{"id","titolo","autore"}]};
''' ?q=download&amp;token&amp;id dà lo zip del libro. L'account sta in NOMEFILE_ACCOUNT_UIC.
''' </summary>
Public Class WinlucyLibroParlatoUICI
    Inherits WinlucyAudiobooks

    ''' <summary>
    ''' Base address of the service; every request appends its own "?q=…" query string.
    ''' </summary>
    Private Const ENDPOINT_URL As String = "http://www.libroparlato-uici.example/webservice.php"

    ''' <summary>
    ''' DoEnter1 dispatches on the text of the selected item, so these labels are both what ListBox1
    ''' shows and what the Select Case matches.
    ''' </summary>
    Private Const COMANDO_CERCA_TITOLO As String = "Cerca per titolo"
    Private Const COMANDO_CERCA_AUTORE As String = "Cerca per autore"
    Private Const COMANDO_CAMBIA_ACCOUNT As String = "Cambia account"
    Private Const COMANDO_INDIETRO As String = "Indietro"

    ''' <summary>
    ''' Cached session token; "" means not logged in yet, and RichiediAccount clears it so the next
    ''' Accedi logs in with the new account.
    ''' </summary>
    Private sToken As String = ""
    ''' <summary>
    ''' Last search text, offered as the default for the next search of either kind.
    ''' </summary>
    Private sRicerca As String = ""
    ''' <summary>
    ''' Gli id dei libri nell'ordine di ListBox2.
    ''' </summary>
    Private idLibri As New List(Of String)

    Public Sub New()
        MyBase.New()
        Me.Text = "WinLucy - Libro Parlato UICI"
    End Sub

    Protected Overrides Sub PopulateList()
        ListBox1.Items.Clear()
        ListBox1.Items.AddRange({COMANDO_CERCA_TITOLO, COMANDO_CERCA_AUTORE, COMANDO_CAMBIA_ACCOUNT, COMANDO_INDIETRO})
        ListBox1.SetSelected(0, True)
        ListBox2.Items.Clear()
        ListBox1.Focus()
    End Sub

    ''' <summary>
    ''' Il file contiene due stringhe BinaryWriter cifrate: utente e password. False se manca o
    ''' non si legge.
    ''' </summary>
    Protected Overrides Function LoadAccount(ByRef username, ByRef password) As Boolean
        Try
            If Not IO.File.Exists(NOMEFILE_ACCOUNT_UIC) Then Return False
            ' Reads the two length-prefixed strings in the order SaveAccount writes them, username
            ' first; a short, missing or undecryptable file lands in the Catch and gives False.
            Using br As New IO.BinaryReader(New IO.FileStream(NOMEFILE_ACCOUNT_UIC, IO.FileMode.Open, IO.FileAccess.Read))
                username = DecryptString(br.ReadString())
                password = DecryptString(br.ReadString())
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Protected Overrides Function SaveAccount(username, password) As Boolean
        Try
            ' FileMode.Create overwrites any earlier account file.
            Using bw As New IO.BinaryWriter(New IO.FileStream(NOMEFILE_ACCOUNT_UIC, IO.FileMode.Create, IO.FileAccess.Write))
                bw.Write(EncryptString(username))
                bw.Write(EncryptString(password))
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Protected Overrides Sub DoEnter1()
        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        Select Case ListBox1.SelectedItem.ToString
            Case COMANDO_CERCA_TITOLO
                Cerca("titolo")
            Case COMANDO_CERCA_AUTORE
                Cerca("autore")
            Case COMANDO_CAMBIA_ACCOUNT
                RichiediAccount()
            Case COMANDO_INDIETRO
                DoExit1()
        End Select
    End Sub

    Protected Overrides Sub DoExit1()
        Me.Close()
    End Sub

    Protected Overrides Sub DoEnter2()
        ' Checking against idLibri.Count as well keeps the selected row paired with an existing
        ' id.
        If ListBox2.SelectedIndex < 0 Or ListBox2.SelectedIndex >= idLibri.Count Then Exit Sub
        Dim sLibro As String = ListBox2.SelectedItem.ToString
        Dim sn As New SiNo
        sn.sLabel = "Vuoi scaricare " & sLibro & "?"
        sn.ShowDialog()
        ' Only an explicit yes goes on; Esc or any other answer leaves the list untouched.
        If sn.escape Or sn.sResult <> gsMsg_Si Then Exit Sub

        Try
            File.ReplaceWrongCharsOnFileName(sLibro)
            If Not IO.Directory.Exists(CARTELLA_AUDIOLIBRI_DEFAULT) Then IO.Directory.CreateDirectory(CARTELLA_AUDIOLIBRI_DEFAULT)
            ' The zip and the extracted folder share the book's name in the audiobook folder, e.g.
            ' "Autore - Titolo" gives "Autore - Titolo.zip" and a folder "Autore - Titolo".
            Dim sZip As String = IO.Path.Combine(CARTELLA_AUDIOLIBRI_DEFAULT, sLibro & ".zip")
            Dim sCartellaLibro As String = IO.Path.Combine(CARTELLA_AUDIOLIBRI_DEFAULT, sLibro)

            Dim scarica As New FileDownloadViaHttp
            ' The download reuses the token obtained by the search that filled ListBox2; it does
            ' not call Accedi.
            scarica.sNomeFileCompletodiPathHttp = ENDPOINT_URL & "?q=download&token=" & Uri.EscapeDataString(sToken) & "&id=" & Uri.EscapeDataString(idLibri(ListBox2.SelectedIndex))
            scarica.sNomeFileCompletodiPathLocale = sZip
            scarica.ShowDialog()
            If scarica.cancelDownloading Or Not IO.File.Exists(sZip) Then Exit Sub

            ' After a fresh download an older extracted folder is removed so the new zip is
            ' extracted; if the file was already present, an existing folder is reused instead,
            ' since ExtractToDirectory throws when the files already exist.
            If scarica.bGiaScaricatoStopDownload = False AndAlso IO.Directory.Exists(sCartellaLibro) Then
                IO.Directory.Delete(sCartellaLibro, True)
            End If
            If Not IO.Directory.Exists(sCartellaLibro) Then
                System.IO.Compression.ZipFile.ExtractToDirectory(sZip, sCartellaLibro)
            End If

            Dim lettore As New DaisyPlayer(New DaisyFile(sCartellaLibro & "\"), Nothing)
            lettore.ShowDialog()
        Catch ex As Exception
            Log("LibroParlatoUICI download: " & ex.Message)
            Dim msg As New Messaggio
            msg.sLabel = gsMsg_ErroreRich
            msg.ShowDialog()
        End Try
        ' Focus returns to the book list after playback, a cancel or an error.
        ListBox2.Focus()
    End Sub

    ''' <summary>
    ''' Leaving the book list goes back to the command list without closing the form.
    ''' </summary>
    Protected Overrides Sub DoExit2()
        ListBox1.Focus()
    End Sub

    ''' <summary>
    ''' Chiede utente e password e li salva; False se l'utente annulla.
    ''' </summary>
    Private Function RichiediAccount() As Boolean
        Dim sUtente As String = ""
        Dim sPassword As String = ""
        ' Preloads the saved username as the default; its result is ignored, so without a saved
        ' account both fields stay "".
        LoadAccount(sUtente, sPassword)
        Dim dUtente As New WinlucyRichiediStringa("Nome utente Libro Parlato UICI", sUtente)
        dUtente.ShowDialog()
        ' An empty username counts as cancelling.
        If dUtente.DialogResult = DialogResult.Cancel Or dUtente.Value = "" Then Return False
        Dim dPassword As New WinlucyRichiediStringa("Password Libro Parlato UICI", "", WinlucyRichiediStringa.InputType.Password)
        dPassword.ShowDialog()
        If dPassword.DialogResult = DialogResult.Cancel Or dPassword.Value = "" Then Return False
        sToken = ""
        ' A failed write returns False, which callers treat like a cancel.
        Return SaveAccount(dUtente.Value, dPassword.Value)
    End Function

    ''' <summary>
    ''' Il token della sessione: alla prima richiesta accede con l'account salvato, chiedendolo se
    ''' manca o se il servizio lo rifiuta. "" se l'utente annulla.
    ''' </summary>
    Private Function Accedi() As String
        ' A cached token is returned without contacting the service.
        If sToken <> "" Then Return sToken
        Do
            Dim sUtente As String = ""
            Dim sPassword As String = ""
            ' With no readable account, the user is asked for one and it is read back from the
            ' file just written; if saving fails, RichiediAccount is False and login is abandoned.
            If Not LoadAccount(sUtente, sPassword) Then
                If Not RichiediAccount() Then Return ""
                LoadAccount(sUtente, sPassword)
            End If
            Try
                Dim risposta As JObject = Richiesta("?q=login&username=" & Uri.EscapeDataString(sUtente) & "&password=" & Uri.EscapeDataString(sPassword))
                ' A missing or empty "token" in the reply falls through to the wrong-credentials
                ' message, like an HTTP error reply.
                sToken = CStr(risposta("token"))
                If sToken <> "" Then Return sToken
            Catch ex As WebException
                ' With no response at all, such as a network failure, the exception goes up to
                ' Cerca, which logs it; an HTTP error reply means the service answered and is
                ' treated as rejected credentials.
                If ex.Response Is Nothing Then Throw
                ' Il servizio rifiuta l'account: lo si chiede di nuovo.
            End Try
            sToken = ""
            Dim msg As New Messaggio
            msg.sLabel = "Nome utente o password errati."
            msg.ShowDialog()
            ' After a new account is saved, the loop reads it and tries to log in again;
            ' cancelling returns "".
            If Not RichiediAccount() Then Return ""
        Loop
    End Function

    Private Sub Cerca(ByVal sCampo As String)
        Try
            ' Login happens before the search text is asked for, so a cancelled login asks nothing
            ' more.
            If Accedi() = "" Then Exit Sub
            Dim dRicerca As New WinlucyRichiediStringa(If(sCampo = "titolo", "Titolo da cercare", "Autore da cercare"), sRicerca)
            dRicerca.ShowDialog()
            If dRicerca.DialogResult = DialogResult.Cancel Or dRicerca.Value.Trim = "" Then Exit Sub
            sRicerca = dRicerca.Value.Trim

            ' sCampo ("titolo" or "autore") is both the prompt choice and the query parameter
            ' name.
            Dim risposta As JObject = Richiesta("?q=search&token=" & Uri.EscapeDataString(sToken) & "&" & sCampo & "=" & Uri.EscapeDataString(sRicerca))
            ' Both lists are cleared together to keep their indices aligned, and only after the
            ' request succeeded, so a failed search keeps the previous results.
            ListBox2.Items.Clear()
            idLibri.Clear()
            ' If "values" is missing or not an array, the list stays empty and "Nessun libro
            ' trovato." is shown.
            Dim libri As JArray = TryCast(risposta("values"), JArray)
            If libri IsNot Nothing Then
                For Each libro As JToken In libri
                    idLibri.Add(CStr(libro("id")))
                    ' Shown as "author - title"; DoEnter2 also uses this text as the file and
                    ' folder name.
                    ListBox2.Items.Add(CStr(libro("autore")) & " - " & CStr(libro("titolo")))
                Next
            End If
            If ListBox2.Items.Count = 0 Then
                Dim msg As New Messaggio
                msg.sLabel = "Nessun libro trovato."
                msg.ShowDialog()
                Exit Sub
            End If
            ListBox2.SetSelected(0, True)
            ListBox2.Focus()
        Catch ex As Exception
            Log("LibroParlatoUICI ricerca: " & ex.Message)
            Dim msg As New Messaggio
            msg.sLabel = gsMsg_ErroreRich
            msg.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Each request uses a new UTF-8 WebClient and parses the whole reply as one JSON object;
    ''' network and parse errors propagate to the caller.
    ''' </summary>
    Private Function Richiesta(ByVal sParametri As String) As JObject
        Using client As New WebClient
            client.Encoding = System.Text.Encoding.UTF8
            Return JObject.Parse(client.DownloadString(ENDPOINT_URL & sParametri))
        End Using
    End Function

End Class
End Namespace
