Option Strict On

Imports System.IO
Imports System.IO.Compression
Imports Winlucy
Imports WindowsApplication1.Winlucy.Dialogs
Imports System.Timers
Imports System.Text

''' <summary>
''' Runs one interactive session for getting books from the Telebook service, then closes the form.
''' The session first loads the stored account credentials, or asks for new ones and saves them. It
''' then repeatedly lets the user pick a search field, fills allBooks from the embedded catalogue,
''' and filters it with SearchBooks. The user picks a result, which is downloaded over HTTP with the
''' stored credentials as a bzip2 file and decompressed to an .rtf file through the native read
''' calls. Each wait step shows its message as on-screen text, Braille output and speech, then calls
''' DoEvents so the label repaints before the blocking work starts.
''' </summary>
Public Class Telebook
    ''' <summary>
    ''' One catalogue entry, parsed from a single line of the book list. Columns 0 to 4 fill the
    ''' first five fields and column 6 fills sTitoloOriginale, so columns 5 and 7 are read but not
    ''' kept.
    ''' </summary>
    Private Structure RisultatoRicercaTelebook
        Dim sAutore As String
        Dim sTitolo As String
        Dim sSottoTitolo As String
        Dim sMateria As String
        Dim sNomeFile As String
        Dim sTitoloOriginale As String
    End Structure

    ''' <summary>
    ''' Counts the ticks of wbLoadingTimer, one per Interval of 1000 ms, so the value reads as whole
    ''' seconds.
    ''' </summary>
    Private elapsedSeconds As Integer = 0
    ''' <summary>
    ''' Declared WithEvents so that timerTicks can handle Elapsed. Its Elapsed event is raised on a
    ''' thread-pool thread, not on the UI thread.
    ''' </summary>
    Private WithEvents wbLoadingTimer As System.Timers.Timer

    ''' <summary>
    ''' Filled by LoadAccountSettingsTelebook or after a successful save. Used both for the
    ''' catalogue request and for the book download.
    ''' </summary>
    Private sNomeAccountTelebook As String = ""
    Private sPasswordAccountTelebook As String = ""

    Private statoForm As New FormState
    Private caricamentoCompletato As Boolean = False
    Const SEPARATORE_CAMPI As String = "|"
    ''' <summary>
    ''' The catalogue cache. DownloadElencoLibri clears and refills it, and SearchBooks reads from
    ''' it.
    ''' </summary>
    Private allBooks As New List(Of RisultatoRicercaTelebook)

    Private Sub Telebook_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The timer is created fresh on every load, with the counter reset to zero.
        wbLoadingTimer = New System.Timers.Timer()
        wbLoadingTimer.Interval = 1000
        elapsedSeconds = 0

        Me.ForeColor = Common.giColoreTesto
        BackColor = Common.giColoreSfondo

        MessaggioTesto.ForeColor = Common.giColoreTesto
        MessaggioTesto.BackColor = Common.giColoreSfondo
        MessaggioTesto.Font = New Font("Lucida console", Common.giCharSize, FontStyle.Regular)
        ' Sets the wrap width of the message box to the available window width, taken from the
        ' shared settings.
        MessaggioTesto.RightMargin = Common.giAvailableWndWidth
    End Sub

    Private Sub Telebook_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        If Common.bFullScreen Then statoForm.Maximize(Me)
        ' The whole session runs synchronously inside Shown, with modal dialogs. The Close that
        ' follows runs only when the user leaves the menu or an error path returns.
        GestisciTelebook()
        Me.Close()
    End Sub

    Private Sub timerTicks() Handles wbLoadingTimer.Elapsed
        ' Elapsed runs off the UI thread, so this counter must not be used to touch controls
        ' directly.
        elapsedSeconds += 1
    End Sub

#Region "Gestione account"

    ''' <summary>
    ''' Returns True only if the file exists and both strings are read and decrypted. The ByRef
    ''' arguments may already hold the email when the password read fails. Any exception yields
    ''' False.
    ''' </summary>
    Private Function LoadAccountSettingsTelebook(ByRef sEmail As String, ByRef sPassword As String, ByVal nomefile As String) As Boolean
        Dim br As BinaryReader = Nothing

        Try
            If Not IO.File.Exists(nomefile) Then
                Return False
            End If

            ' ReadString expects length-prefixed strings, which matches the
            ' BinaryWriter.Write(String) format used by SaveAccountSettingsTelebook. The email
            ' must come first, then the password.
            Dim f As New FileStream(nomefile, FileMode.Open, FileAccess.Read)
            br = New BinaryReader(f)
            sEmail = Common.DecryptString(br.ReadString)
            sPassword = Common.DecryptString(br.ReadString)
            br.Close()

            Return True
        Catch ex As Exception
            If br IsNot Nothing Then br.Close()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes the encrypted email and then the encrypted password, in the order that
    ''' LoadAccountSettingsTelebook reads them back. Returns False on any exception.
    ''' </summary>
    Private Function SaveAccountSettingsTelebook(ByVal sEmail As String, ByVal sPassword As String, ByVal nomefile As String) As Boolean
        Dim bw As BinaryWriter = Nothing

        Try
            ' Deleting first is required because FileMode.CreateNew throws if the file already
            ' exists.
            If IO.File.Exists(nomefile) Then IO.File.Delete(nomefile)
            Dim f As New FileStream(nomefile, FileMode.CreateNew, FileAccess.ReadWrite)
            bw = New BinaryWriter(f)
            bw.Write(Common.EncryptString(sEmail))
            bw.Write(Common.EncryptString(sPassword))
            bw.Close()

            Return True
        Catch ex As Exception
            If bw IsNot Nothing Then bw.Close()
            Return False
        End Try

    End Function

#End Region

#Region "Scarica Libro"

    ''' <summary>
    ''' Returns False only when the web request yields Nothing. The embedded-resource path always
    ''' returns True, even if no line parses.
    ''' </summary>
    Private Function DownloadElencoLibri(ByVal FromWebsite As Boolean) As Boolean
        ' The cache is cleared first so that repeated searches do not accumulate duplicate
        ' entries.
        If allBooks IsNot Nothing Then allBooks.Clear()
        Dim sResults As String = Nothing

        If FromWebsite Then
            sResults = GetDataFromTelebookWebSite("http://www.cavazza.it/telebook/libriw/listagz.txt")
            If sResults Is Nothing Then Return False
        Else
            sResults = My.Resources.listagz
        End If

        ' Converting vbCrLf to a single Char takes its first character, the carriage return. Each
        ' following line therefore keeps a leading line feed, which the Trim calls on the fields
        ' remove.
        For Each line As String In sResults.Split(CType(vbCrLf, Char))
            Dim ricerca As New RisultatoRicercaTelebook
            ' The one-character string becomes a Char array holding just "|". For example,
            ' "A|B|C|D|E|F|G|H" splits into 8 fields and is accepted.
            Dim campi As String() = line.Split(CType(SEPARATORE_CAMPI, Char()))

            ' Lines without exactly 8 fields are skipped silently. This covers empty trailing
            ' lines and lines whose text contains an extra "|".
            If campi.Count <> 8 Then Continue For

            ricerca.sAutore = campi(0).Trim
            ricerca.sTitolo = campi(1).Trim
            ricerca.sSottoTitolo = campi(2).Trim
            ricerca.sMateria = campi(3).Trim
            ricerca.sNomeFile = campi(4).Trim
            ricerca.sTitoloOriginale = campi(6).Trim
            allBooks.Add(ricerca)

        Next

        Return True
    End Function

    ''' <summary>
    ''' Uses only the first non-empty criterion, in the order author, then title, then subject.
    ''' Matching is a case-insensitive substring test via ToLower. If all three criteria are empty,
    ''' the returned list is empty and never Nothing. For example, sAutore "ros" matches an author
    ''' "Rossi".
    ''' </summary>
    Private Function SearchBooks(ByVal sAutore As String, ByVal sTitolo As String, ByVal sMateria As String) As List(Of RisultatoRicercaTelebook)
        Dim resultBooks As New List(Of RisultatoRicercaTelebook)
        resultBooks.Clear()
        Dim ricerca As New RisultatoRicercaTelebook

        For Each ricerca In allBooks
            If sAutore <> "" Then
                If ricerca.sAutore.ToLower.Contains(sAutore.ToLower) Then resultBooks.Add(ricerca)
            ElseIf sTitolo <> "" Then
                If ricerca.sTitolo.ToLower.Contains(sTitolo.ToLower) Then resultBooks.Add(ricerca)
            ElseIf sMateria <> "" Then
                If ricerca.sMateria.ToLower.Contains(sMateria.ToLower) Then resultBooks.Add(ricerca)
            End If
        Next

        Return resultBooks
    End Function

#End Region

    Private Sub GestisciTelebook()
        Dim msg As New Messaggio
        Dim si_no As New SiNo

        Dim sMessaggio As String = ""
        Dim itelMenu As Integer = 0
        Dim telSelezionato As String = ""
        Dim dialKey As SelezionaStringaInLista

        ' Setup of a new account runs only when no readable account file exists. After that the
        ' stored credentials are reused without any prompt.
        If Not LoadAccountSettingsTelebook(sNomeAccountTelebook, sPasswordAccountTelebook, Common.NOMEFILE_ACCOUNT_TELEBOOK) Then

            si_no.sLabel = "Hai già un account per il Telebook?"
            si_no.escape = False
            si_no.ShowDialog()

            If si_no.sResult = Common.gsMsg_Si Then

                'Inserimento dell'username
                Dim sUsername As String = ""
                ' Cancelling leaves sUsername empty. If the user then declines to abort, the loop
                ' asks for the name again.
                Do While sUsername = ""
                    Dim dlg As New WinlucyRichiediStringa("Inserisci Nome account", sUsername)
                    dlg.ShowDialog()
                    If dlg.DialogResult = Windows.Forms.DialogResult.Cancel Then
                        si_no.sLabel = Common.gsMsg_Annullare
                        si_no.escape = False
                        si_no.ShowDialog()
                        If si_no.sResult = Common.gsMsg_Si Then Return
                    Else
                        sUsername = dlg.Value
                        If sUsername = "" Then
                            msg.sLabel = Common.gsMsg_DatoObbligat
                            msg.ShowDialog()
                        End If
                    End If
                Loop

                'Inserimento della password
                Dim sPwd As String = ""
                Do While True
                    ' The second argument is empty, so the password box always starts blank,
                    ' unlike the name prompt, which is seeded with the previous value.
                    Dim dlg As New WinlucyRichiediStringa(Common.gsMsg_InsPwd, "", WinlucyRichiediStringa.InputType.Password) With {.Text = Common.gsMsg_InsPwd}
                    dlg.ShowDialog()
                    sPwd = dlg.Value
                    If dlg.DialogResult = Windows.Forms.DialogResult.Cancel Then
                        si_no.sLabel = Common.gsMsg_Annullare
                        si_no.escape = False
                        si_no.ShowDialog()
                        If si_no.sResult = Common.gsMsg_Si Then Return
                    Else
                        If sPwd = "" Then
                            msg.sLabel = Common.gsMsg_PwdNonValida
                            msg.ShowDialog()
                        Else
                            Exit Do
                        End If
                    End If
                Loop

                'Salvataggio delle credenziali in locale
                If SaveAccountSettingsTelebook(sUsername, sPwd, Common.NOMEFILE_ACCOUNT_TELEBOOK) Then
                    sNomeAccountTelebook = sUsername
                    sPasswordAccountTelebook = sPwd
                Else
                    msg.sLabel = "Errore nel salvataggio dell'account in locale. Premi invio."
                    msg.ShowDialog()
                    Return
                End If
            Else
                msg.sLabel = "Procurare un account Telebook dal sito www.cavazza.it. Premi invio."
                msg.ShowDialog()
                Return
            End If
        End If

        sMessaggio = ""
        itelMenu = 0
        telSelezionato = ""

        dialKey = New SelezionaStringaInLista

        dialKey.sLabel = Common.gsMsg_RicercaPerDuePunti
        itelMenu = 0

        Dim menu As New List(Of String) From {
              "Titolo",
              "Autore",
              "Materia"
        }

        ' ReDim Preserve grows the array by one slot per entry. With three menu items, stringhe
        ' ends up with indexes 0 to 2.
        For Each gruppo As String In menu
            ReDim Preserve dialKey.stringhe(itelMenu)
            dialKey.stringhe(itelMenu) = gruppo
            itelMenu += 1
        Next

        ' Remembers the last menu choice so that the list reopens on it. The value -1 means
        ' nothing has been chosen yet.
        Dim selected As Integer = -1
        Do While True

            'Visualizzazione del menu generale della ricerca dei libri
            If selected <> -1 Then dialKey.iElemToSelect = selected

            dialKey.ShowDialog()
            ' Escape on the main menu is the normal way out of the session.
            If dialKey.escape Then Exit Do
            selected = dialKey.iResult
            telSelezionato = dialKey.sResult

            Dim Titolo As String = ""
            Dim Autore As String = ""
            Dim Materia As String = ""

            ' Each branch fills exactly one criterion and leaves the other two empty, which is
            ' what SearchBooks relies on. A Cancel goes back to the main menu, and an empty entry
            ' repeats the prompt.
            If telSelezionato = "Titolo" Then
                While True
                    Dim dlg As New WinlucyRichiediStringa("Titolo", Titolo)
                    dlg.ShowDialog()
                    If dlg.DialogResult = Windows.Forms.DialogResult.Cancel Then
                        Continue Do
                    Else
                        Titolo = dlg.Value
                    End If
                    If Titolo = "" Then
                        Dim msgNomeVuoto As New Messaggio
                        msgNomeVuoto.sLabel = Common.gsMsg_NomeNonPuoEssereVuoto
                        msgNomeVuoto.ShowDialog()
                    Else
                        Exit While
                    End If
                End While
            ElseIf telSelezionato = "Autore" Then
                While True
                    Dim dlg As New WinlucyRichiediStringa("Autore", Autore)
                    dlg.ShowDialog()
                    If dlg.DialogResult = Windows.Forms.DialogResult.Cancel Then
                        Continue Do
                    Else
                        Autore = dlg.Value
                    End If
                    If Autore = "" Then
                        Dim msgNomeVuoto As New Messaggio
                        msgNomeVuoto.sLabel = Common.gsMsg_NomeNonPuoEssereVuoto
                        msgNomeVuoto.ShowDialog()
                    Else
                        Exit While
                    End If
                End While
            ElseIf telSelezionato = "Materia" Then
                While True
                    Dim dlg As New WinlucyRichiediStringa("Materia", Materia)
                    dlg.ShowDialog()
                    If dlg.DialogResult = Windows.Forms.DialogResult.Cancel Then Continue Do
                    Materia = dlg.Value
                    If Materia = "" Then
                        Dim msgNomeVuoto As New Messaggio
                        msgNomeVuoto.sLabel = Common.gsMsg_NomeNonPuoEssereVuoto
                        msgNomeVuoto.ShowDialog()
                    Else
                        Exit While
                    End If
                End While
            End If

            ' The catalogue is rebuilt from the embedded resource before every search, not fetched
            ' from the web.
            If Not DownloadElencoLibri(False) Then
                Dim msgErrore As New Messaggio
                msgErrore.sLabel = Common.gsErroreElaborazioneDati
                msgErrore.ShowDialog()
                Return
            End If

            sMessaggio = "Ricerca libro, attendere..."
            MessaggioTesto.Text = sMessaggio
            Braille.BrailleOutString(sMessaggio, sMessaggio.Length, False, 0, -1, -1)
            Speech.SayString(sMessaggio, 0)

            ' Lets the form repaint the label before the search runs on the UI thread.
            Application.DoEvents()

            Dim resultBooks As List(Of RisultatoRicercaTelebook)
            resultBooks = Nothing
            resultBooks = New List(Of RisultatoRicercaTelebook)
            resultBooks.Clear()
            resultBooks = SearchBooks(Autore, Titolo, Materia)

            ' SearchBooks returns a new list, so the empty-result case is handled by the Count
            ' check below.
            If resultBooks Is Nothing Then
                Dim msgNesInfo1 As New Messaggio
                msgNesInfo1.sLabel = "Nessun libro trovato! Premi invio."
                msgNesInfo1.ShowDialog()
                Continue Do
            End If

            Dim sTelebookSelezionato As String = ""

            Dim dialKeyResults As New SelezionaStringaInLista

            If resultBooks.Count = 0 Then
                msg.sLabel = "Nessun libro trovato! Premi invio."
                msg.ShowDialog()
                Continue Do
            ElseIf resultBooks.Count = 1 Then
                ' The label is the count followed by the singular or plural text, for example "1"
                ' plus gsMsg_spazioTrovato.
                dialKeyResults.sLabel = CStr(resultBooks.Count) & Common.gsMsg_spazioTrovato
            Else
                dialKeyResults.sLabel = CStr(resultBooks.Count) & Common.gsMsg_spazioTrovati
            End If

            Dim itelMenuResult As Integer = 0
            Dim telResult As New RisultatoRicercaTelebook

            ' Each display entry is "Author." followed by " Title". Either part is omitted when
            ' empty, so an entry with no author shows as " Title".
            For Each telResult In resultBooks
                Dim strResult As String = ""

                If telResult.sAutore <> "" Then
                    strResult += telResult.sAutore + "."
                End If

                If telResult.sTitolo <> "" Then
                    strResult += " " + telResult.sTitolo
                End If

                ReDim Preserve dialKeyResults.stringhe(itelMenuResult)
                dialKeyResults.stringhe(itelMenuResult) = strResult
                itelMenuResult += 1
            Next

            Dim selectedResult As Integer = -1

            ' The result list stays open after each download or failure so that the user can pick
            ' another book. Escape goes back to the main menu.
            While True
                'Visualizzazione della lista dei libri trovati
                If selectedResult <> -1 Then dialKeyResults.iElemToSelect = selectedResult

                dialKeyResults.ShowDialog()
                If dialKeyResults.escape Then Continue Do
                selectedResult = dialKeyResults.iResult

                sTelebookSelezionato = dialKeyResults.sResult
                File.ReplaceWrongCharsOnFileName(sTelebookSelezionato)

                Dim sUrlTelebookFile = "http://www.cavazza.it/telebook/libriw/" & allBooks(selectedResult).sNomeFile

                If sUrlTelebookFile = "" Then
                    msg.sLabel = "Errore nella richiesta. Premi invio."
                    msg.ShowDialog()
                Else
                    si_no.sLabel = "Vuoi scaricare " & sTelebookSelezionato & "?"
                    si_no.escape = False
                    si_no.ShowDialog()
                    If si_no.sResult = Common.gsMsg_Si Then
                        sMessaggio = "Download libro, attendere..."
                        MessaggioTesto.Text = sMessaggio
                        Braille.BrailleOutString(sMessaggio, sMessaggio.Length, False, 0, -1, -1)
                        Speech.SayString(sMessaggio, 0)
                        Application.DoEvents()

                        ' The local name comes from the displayed text, placed in the default
                        ' documents folder, with ".bz2" added.
                        Dim sNomeFile As String = Path.Combine(Common.CARTELLA_DOCUMENTI_DEFAULT, sTelebookSelezionato)
                        sNomeFile &= ".bz2"

                        'Download del libro selezionato
                        Dim myUriBuilder As New UriBuilder()
                        ' UriBuilder defaults to the http scheme. The path uses the lower-cased
                        ' file name of the chosen result.
                        myUriBuilder.Host = "www.cavazza.it"
                        myUriBuilder.Path = "/telebook/libriw/" & resultBooks.Item(selectedResult).sNomeFile.ToLower

                        Dim wc As New Net.WebClient
                        Dim creds As Net.NetworkCredential = Nothing
                        creds = New System.Net.NetworkCredential(sNomeAccountTelebook, sPasswordAccountTelebook)
                        wc.Credentials = creds

                        ' Any download failure shows an error and returns to the result list,
                        ' where the previous selection is kept.
                        Try
                            wc.DownloadFile(myUriBuilder.Uri, sNomeFile)
                        Catch ex As Exception
                            msg.sLabel = Common.gsMsg_ErroreDownl
                            msg.ShowDialog()
                            Continue While
                        End Try

                        If Not IO.File.Exists(sNomeFile) Then
                            msg.sLabel = "Errore nel nome del file. Premi invio."
                            msg.ShowDialog()
                            Continue While
                        End If

                        If IO.Path.GetExtension(sNomeFile).ToLower <> ".bz2" Then
                            msg.sLabel = "Errore nel tipo del file. Premi invio."
                            msg.ShowDialog()
                            Return
                        End If

                        sMessaggio = "Conversione libro in corso, attendere..."
                        MessaggioTesto.Text = sMessaggio
                        Braille.BrailleOutString(sMessaggio, sMessaggio.Length, False, 0, -1, -1)
                        Speech.SayString(sMessaggio, 0)
                        Application.DoEvents()

                        ' On success the .rtf file lies next to the .bz2 file, which is then
                        ' deleted. An error during deletion is ignored, so the converted book
                        ' remains usable.
                        If Not ConvertFileBZ2_RTF(sNomeFile) Then
                            msg.sLabel = "Errore nella conversione del file. Premi invio."
                            msg.ShowDialog()
                            Continue While
                        End If

                        Try
                            If IO.File.Exists(sNomeFile) Then IO.File.Delete(sNomeFile)
                        Catch ex As Exception

                        End Try

                        msg.sLabel = "Fine download e conversione. Vai all'editor per leggere il libro. Premi invio."
                        msg.ShowDialog()

                    End If
                End If
            End While
        Loop
    End Sub

    ''' <summary>
    ''' Decompresses a bzip2 file into a file with the same path and an .rtf extension, for example
    ''' "Docs\X.bz2" becomes "Docs\X.rtf". Returns False and logs when the open call throws or any
    ''' later step fails.
    ''' </summary>
    Public Function ConvertFileBZ2_RTF(ByVal sNomeFileInput As String) As Boolean
        Dim bytesRead As Int32
        Try
            ' Open a BZip2 archive for reading a compressed blob.
            Dim bzin As IntPtr = New IntPtr(0)
            Try
                ' The native library opens the name as given, so "\" separators become this system's.
                bzin = TelebookHeaders.BZ2_bzopen(sNomeFileInput.Replace("\"c, IO.Path.DirectorySeparatorChar), "rb")
            Catch ex As Exception
                Common.Log("Errore: " & vbCr & vbLf & ex.Message & vbCr & vbLf & "StackTrace: " & ex.StackTrace)
                Return False
            End Try

            ' ChangeExtension replaces only the last extension. FileMode.Create below overwrites
            ' an existing .rtf file of the same name.
            Dim sNomeFileOutput As String = sNomeFileInput
            sNomeFileOutput = IO.Path.ChangeExtension(sNomeFileOutput, ".rtf")


            Dim fout As FileStream = Nothing
            Dim bufPtr As System.IntPtr = IntPtr.Zero
            Try
                ' Now, open the output file for writing raw data.
                fout = New FileStream(sNomeFileOutput, FileMode.Create)

                ' Decompress the input file, byte-by-byte
                Dim buffer(999) As Byte
                ' SizeOf a Byte is 1, so bufLen is 1 × 1000 = 1000 bytes of unmanaged memory for
                ' the native reads.
                Dim bufLen As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(buffer(0)) * buffer.Length
                bufPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(bufLen)

                ' The native read fills the unmanaged buffer and returns the number of bytes
                ' produced. At end of data it returns 0 and on error a negative value, and both
                ' stop the loop.
                bytesRead = TelebookHeaders.BZ2_bzread(bzin, bufPtr, bufLen)
                ' The whole 1000-byte buffer is copied back each time, but only the first
                ' bytesRead bytes are written to the output.
                System.Runtime.InteropServices.Marshal.Copy(bufPtr, buffer, 0, 1000)

                Do While bytesRead > 0
                    fout.Write(buffer, 0, bytesRead)
                    bytesRead = TelebookHeaders.BZ2_bzread(bzin, bufPtr, bufLen)
                    System.Runtime.InteropServices.Marshal.Copy(bufPtr, buffer, 0, 1000)
                Loop
            Finally
                ' Cleanup
                If bufPtr <> IntPtr.Zero Then System.Runtime.InteropServices.Marshal.FreeHGlobal(bufPtr)
                ' The unmanaged buffer and the native handle are released in Finally, so they are
                ' freed even when writing throws.
                TelebookHeaders.BZ2_bzclose(bzin)

                Try
                    If fout IsNot Nothing Then fout.Close()
                Catch ex As Exception
                End Try
            End Try

            Return True

        Catch ex As Exception
            Common.Log("Errore: " & vbCr & vbLf & ex.Message & vbCr & vbLf & "StackTrace: " & ex.StackTrace)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Sends a GET request with the given credentials and returns the body decoded as UTF-8. A
    ''' WebException yields Nothing. Other exceptions propagate to the caller.
    ''' </summary>
    Public Shared Function RetrieveUri(ByVal uriName As String, ByVal creds As Net.NetworkCredential) As String
        Dim resp As Net.HttpWebResponse = Nothing

        Try
            ' Create a request and read the URI.
            Dim req As Net.HttpWebRequest = CType(Net.WebRequest.Create(uriName), System.Net.HttpWebRequest)
            ' None means the request does not require mutual authentication of client and server.
            req.AuthenticationLevel = System.Net.Security.AuthenticationLevel.None
            req.Credentials = creds
            resp = CType(req.GetResponse(), System.Net.HttpWebResponse)
            Dim fileContent As System.IO.StreamReader
            fileContent = New System.IO.StreamReader(resp.GetResponseStream(), System.Text.Encoding.UTF8)
            Dim sContent As String = Nothing
            sContent = fileContent.ReadToEnd()
            fileContent.Close()
            Return sContent
        Catch ex As Net.WebException
            ' The error response is captured so that the Finally block can close it as well.
            resp = CType(ex.Response, Net.HttpWebResponse)
            Return Nothing
        Finally
            ' Close the response object.
            If Not IsNothing(resp) Then resp.Close()
        End Try

    End Function

    ''' <summary>
    ''' Wraps RetrieveUri and turns every exception into Nothing, which DownloadElencoLibri treats
    ''' as failure.
    ''' </summary>
    Private Function GetDataFromTelebookWebSite(ByVal sResource As String) As String
        Dim creds As Net.NetworkCredential = Nothing
        Dim sURI As String = sResource
        Dim sDomain As String = Nothing

        Try
            ' sDomain is always Nothing here. The account fields start as empty strings, so
            ' credentials are built unless both of them have been set to Nothing.
            If sNomeAccountTelebook IsNot Nothing Or sPasswordAccountTelebook IsNot Nothing Or sDomain IsNot Nothing Then
                creds = New System.Net.NetworkCredential(sNomeAccountTelebook, sPasswordAccountTelebook, sDomain)
            End If

            Return RetrieveUri(sURI, creds)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
