' Keeps one mail folder as a list of .eml files. For the received folder it first downloads new
' mail over POP3 into that folder. It opens a message as plain text read by speech and braille,
' and lets the user compose, send, reply, forward, archive, delete or save drafts. Shown loads the
' account settings, runs ReceiveEmails for each chosen account, then calls
' LoadEmailsFromFolderToList, which fills four parallel ArrayLists and the ListBox at the same
' index. Enter sets messaggioAperto, its file path and its index, which every message-view command
' then uses. Unread state is a list of file paths read at Load and written back at FormClosing;
' composing goes through ComponiMessaggio, which hands the collected fields to
' InviaMessaggioConCampi or to the drafts saver.
Imports OpenPop.Pop3
Imports OpenPop.Mime
Imports OpenPop.Mime.Header
Imports System.Net.Mail
Imports WindowsApplication1.Winlucy.GUI
Imports System.ComponentModel
Imports System.Threading
Imports WindowsApplication1.Winlucy.Dialogs
Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions

''' <summary>
''' Two controls take turns on screen: the MailMessages ListBox shows the folder listing and
''' ContenutoMessaggio shows one opened message. Switching between them is done by toggling Visible
''' and moving focus, never by opening another form.
''' </summary>
Public Class EMail
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm
    ''' <summary>
    ''' Used only in Shown, to maximize the form when Common.bFullScreen is set.
    ''' </summary>
    Dim statoForm As New FormState
    '------------ campi per gestire la lettura automatica ------------
    Dim autoReadMode As Boolean = False
    ''' <summary>
    ''' Offset added to every position reported during auto read. With a start of 120 and a reported
    ''' position of 30, the caret goes to character 150 of ContenutoMessaggio.
    ''' </summary>
    Dim autoReadStartPosition As Integer = 0
    ''' <summary>
    ''' End bound compared with position plus length as reported by the speech callback. When the
    ''' sum reaches it, the reading is waited out and stopped.
    ''' </summary>
    Dim autoReadEndPosition As Integer = 0

    '------------- campi x mantenere lo stato del form ---------
    Public CartellaCorrente As String = ""
    ''' <summary>
    ''' The three account records are filled in Shown only for accounts that Common reports as
    ''' defined. They are replaced with empty records on closing.
    ''' </summary>
    Private eMailAccount1 As New EMAIL_ACCOUNT
    Private eMailAccount2 As New EMAIL_ACCOUNT
    Private eMailAccountWL As New EMAIL_ACCOUNT
    ''' <summary>
    ''' A single POP3 client is reused by every ReceiveEmails call. Each call disconnects any
    ''' leftover session first, and FormClosing disconnects it last.
    ''' </summary>
    Private ReadOnly Pop3Client As New OpenPop.Pop3.Pop3Client()
    ''' <summary>
    ''' Search text shared by the F2 and F3 keys and the Vai submenu, so a later find continues from
    ''' the text entered in an earlier one.
    ''' </summary>
    Private stringaRicerca As String = ""
    ''' <summary>
    ''' Caret position stored by the selection-start menu entry. The selection-end entry later
    ''' selects from here to the caret.
    ''' </summary>
    Private inizioSelezione As Integer = 0
    Private fineSelezione As Integer = 0
    ''' <summary>
    ''' The two line fields make speech read a line only when the caret has moved to a different
    ''' line than the last one announced.
    ''' </summary>
    Private iCurrentVideoLine As Integer = 0        ' la fila della prima linea schermo corrente
    Private iCurrentVideoLineOld As Integer = 0        ' la fila della prima linea schermo corrente precedente
    ''' <summary>
    ''' The selection text and its previous value let KeyUp announce a selection only when it
    ''' changes, not on every key release.
    ''' </summary>
    Private sSelectedText As String = ""
    Private sSelectedTextOld As String = ""
    ''' <summary>
    ''' Messaggi, NomiFileMessaggi and the two description lists are parallel: index i in each, and
    ''' item i of the ListBox, describe the same file. LoadEmailsFromFolderToList builds them
    ''' together and DeleteMessagesFromList removes the same index from all of them, so any new list
    ''' must follow both.
    ''' </summary>
    Public Messaggi As ArrayList = Nothing
    Private NomiFileMessaggi As ArrayList = Nothing
    Private DescrizioniMessaggiSintesi As ArrayList = Nothing
    Private DescrizioniMessaggiBraille As ArrayList = Nothing
    ''' <summary>
    ''' Count returned by the last folder load and lowered by one on each DeleteMessagesFromList.
    ''' When it reaches zero the form announces that there are no messages and closes.
    ''' </summary>
    Private NumMessaggi As Integer = 0
    ''' <summary>
    ''' A value of -1 means nothing has been selected yet. When the list is rebuilt or the view
    ''' returns to it, this index is tried first, then one less, then 0. For example, with 4 items
    ''' and a stored index of 4 (the old last item), item 3 gets selected.
    ''' </summary>
    Private indiceMessaggioSelezionatoInLista As Integer = -1           ' lo userò x tornare indietro al messaggio corretto in seguito al suo cancellamento
    Private messaggioAperto As OpenPop.Mime.Message = Nothing           ' Il messaggio corrente
    Private NomeFileMessaggioAperto As String                           ' Il nome file del messaggio aperto
    Private indiceMessaggioAperto As Integer                            ' Il numero d'ordine del messaggio aperto
    ''' <summary>
    ''' Written only by ReceiveEmails, at the end of a complete download loop, and read by the
    ''' callers to choose between the singular, plural and none messages.
    ''' </summary>
    Private numNuoviMessaggi As Integer = 0
    ''' <summary>
    ''' Set by ReceiveEmails on any validation, connection, login or per-message failure. Callers
    ''' reset it to False before each call so an earlier account's failure is not reported for the
    ''' next one.
    ''' </summary>
    Private erroreRicezione As Boolean = False

    ''' <summary>
    ''' Full paths of messages not yet opened, one per line in the UnreadList.txt file of the
    ''' received folder. Matching is by exact string, so stored paths must have the same form that
    ''' the folder listing returns.
    ''' </summary>
    Private ListaNomiFileMessaggiNonLetti As ArrayList
    Private NOME_FILE_ELENCO_NOMI_FILE_MESSAGGI_NON_LETTI As String = IO.Path.Combine(Common.CARTELLA_POSTA_RICEVUTE, "UnreadList.txt")
    ''' <summary>
    ''' Width of the sender or recipient column in the braille description. Shorter text is padded
    ''' with spaces and longer text is cut. These are Object but are used as integer counts by Left,
    ''' Space and the length comparisons.
    ''' </summary>
    Private NUM_CHAR_FROM As Object = 15
    Private NUM_CHAR_SUBJ As Object = 15
    ''' <summary>
    ''' Links found in the HTML part of the opened message, as LINK values. A non-empty list adds
    ''' the link entry to the message-view menu. It can become Nothing when ParseLinks fails, which
    ''' is why the menu code checks for Nothing.
    ''' </summary>
    Private elencoLinkNelMessaggio As New ArrayList


    ''' <summary>
    ''' One anchor taken from HTML. sIndirizzo holds the href value (ParseLinks) or the raw
    ''' attribute text (ParseLinksBase), and sTesto holds the anchor text.
    ''' </summary>
    Private Structure LINK
        Dim sIndirizzo As String
        Dim sTesto As String
    End Structure

    ''' <summary>
    ''' Always starts from a fresh list before reading, so MessaggioNonLetto and the other helpers
    ''' can call Contains even when the file is missing or reading fails. Any exception is swallowed
    ''' and keeps whatever lines were read before it.
    ''' </summary>
    Private Sub LoadUnreadFileNamesMessagesFromFile()
        Try
            ListaNomiFileMessaggiNonLetti = New ArrayList
            ListaNomiFileMessaggiNonLetti.Clear()
            If System.IO.File.Exists(NOME_FILE_ELENCO_NOMI_FILE_MESSAGGI_NON_LETTI) Then
                Dim riga As String = ""
                Using sr As New IO.StreamReader(NOME_FILE_ELENCO_NOMI_FILE_MESSAGGI_NON_LETTI)
                    ' Reads until ReadLine returns Nothing at end of file. Blank lines are kept as
                    ' empty entries, which never match a real path.
                    Do
                        riga = sr.ReadLine()
                        If Not riga Is Nothing Then
                            ListaNomiFileMessaggiNonLetti.Add(riga)
                        End If
                    Loop While Not riga Is Nothing
                End Using
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the file (append is False) with one entry per line in list order, so removals
    ''' made while the form was open are persisted. Errors are ignored.
    ''' </summary>
    Private Sub SaveUnreadFileNamesMessagesToFile()
        Dim i As Integer
        Try
            Using sw As New IO.StreamWriter(NOME_FILE_ELENCO_NOMI_FILE_MESSAGGI_NON_LETTI, False)
                For i = 0 To ListaNomiFileMessaggiNonLetti.Count - 1
                    sw.WriteLine(ListaNomiFileMessaggiNonLetti(i))
                Next
            End Using
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' ArrayList.Contains uses String equality, which is case-sensitive and ordinal. A path that
    ''' differs only in letter case or separator form counts as read.
    ''' </summary>
    Private Function MessaggioNonLetto(ByVal sNomeFileMsg As String) As Boolean
        If ListaNomiFileMessaggiNonLetti.Contains(sNomeFileMsg) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Remove drops only the first matching entry. If the same path was added more than once, later
    ''' copies stay and the message still shows as unread after the next load.
    ''' </summary>
    Private Sub RimuoviMessaggioNonLettoDaElenco(ByVal sNomeFileMsg As String)
        If ListaNomiFileMessaggiNonLetti.Count > 0 Then
            If ListaNomiFileMessaggiNonLetti.Contains(sNomeFileMsg) Then
                ListaNomiFileMessaggiNonLetti.Remove(sNomeFileMsg)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends without checking for an existing entry, so the same path can appear several times.
    ''' </summary>
    Private Sub AggiungiMessaggioNonLettoAElenco(ByVal sNomeFileMsg As String)
        ListaNomiFileMessaggiNonLetti.Add(sNomeFileMsg)
    End Sub

    ''' <summary>
    ''' Load runs before Shown, so the unread list is ready before the listing in Shown calls
    ''' MessaggioNonLetto. The Common current-control references are cleared so that shared keyboard
    ''' and reading helpers target nothing until ContenutoMessaggio gets focus.
    ''' </summary>
    Private Sub EMail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Common.CurrentControlRTB_ReadOnly = Nothing
        Common.CurrentControlRTB = Nothing
        Common.CurrentControlTB = Nothing
        Common.CurrentMe = Nothing
        Me.ForeColor = Common.giColoreTesto
        Me.BackColor = Common.giColoreSfondo
        ContenutoMessaggio.ForeColor = Common.giColoreTesto
        ContenutoMessaggio.BackColor = Common.giColoreSfondo
        MailMessages.ForeColor = Common.giColoreTesto
        MailMessages.BackColor = Common.giColoreSfondo
        LoadUnreadFileNamesMessagesFromFile()
    End Sub

    ''' <summary>
    ''' The unread list is saved first and outside the Try, so it is written even if disconnecting
    ''' or clearing state throws. The rest closes the POP3 session and drops the message data.
    ''' </summary>
    Private Sub EMail_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveUnreadFileNamesMessagesToFile()
        Dim me1 As New Messaggio
        Try


            ' disconnetto pop3client
            If Pop3Client.Connected Then
                Pop3Client.Disconnect()
            End If
            ' azzero le variabili email
            eMailAccount1 = New EMAIL_ACCOUNT
            eMailAccount2 = New EMAIL_ACCOUNT
            eMailAccountWL = New EMAIL_ACCOUNT
            If Not Messaggi Is Nothing Then
                Messaggi = Nothing
            End If
            If Not NomiFileMessaggi Is Nothing Then
                NomiFileMessaggi = Nothing
            End If
            If Not DescrizioniMessaggiSintesi Is Nothing Then
                DescrizioniMessaggiSintesi = Nothing
            End If
            If Not DescrizioniMessaggiBraille Is Nothing Then
                DescrizioniMessaggiBraille = Nothing
            End If
            NumMessaggi = 0
            indiceMessaggioSelezionatoInLista = -1
        Catch ex As Exception
            me1.sLabel = Common.gsMsg_ErroreSpazio & ex.Message
            me1.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Downloads every message of one account, saves each as an .eml file in the received folder,
    ''' and marks it for deletion on the server once it is saved. Results go back through fields
    ''' rather than a return value: erroreRicezione tells whether the run failed and
    ''' numNuoviMessaggi how many messages were saved.
    ''' </summary>
    Public Sub ReceiveEmails(ByVal accountRicezione As EMAIL_ACCOUNT)
        ' Recupero tutti i messaggi
        '    It may seem strange that we use  messageCount  to both get the count of messages AND as input for getting the messages.
        '   The reason we can do this is because we remove messages that have already been downloaded.
        '   This means that the message at index 5 is moved to index 1 after messages with index 1 to 4 have been deleted.
        Dim messageCount As Integer
        Dim numNewMessages As Integer
        Dim i As Integer
        Try


            ' Reset first so that a run ending early reports zero new messages.
            numNuoviMessaggi = 0
            ' Connetto al server

            If Not CheckInputValidationForPop(accountRicezione.sServerPop3, accountRicezione.iPortaPop3, accountRicezione.UserName, accountRicezione.Password) Then
                erroreRicezione = True
                Exit Sub
            End If

            ' Closes a session left open by an earlier call, so Connect always starts from a
            ' disconnected client.
            If (Pop3Client.Connected) Then
                Pop3Client.Disconnect()
            End If

            Try
                Pop3Client.Connect(accountRicezione.sServerPop3, accountRicezione.iPortaPop3, accountRicezione.bEnableSSLPop3)
                erroreRicezione = False
            Catch ex As Exception
                erroreRicezione = True
                Exit Sub
            End Try

            ' autentico  all'account 
            Try
                ' Login is tried first with plain user name and password. If that throws, the
                ' overload without a method argument is tried. Only when both fail does the run
                ' stop with the error flag set.
                Pop3Client.Authenticate(accountRicezione.UserName, accountRicezione.Password, OpenPop.Pop3.AuthenticationMethod.UsernameAndPassword)
                erroreRicezione = False

            Catch ex As Exception
                erroreRicezione = True
            End Try
            If erroreRicezione Then
                Try
                    Pop3Client.Authenticate(accountRicezione.UserName, accountRicezione.Password)
                    erroreRicezione = False

                Catch ex As Exception
                    erroreRicezione = True
                    Exit Sub
                End Try
            End If
        Catch ex As Exception
            Console.WriteLine("Errore1: " + ex.Message)
            erroreRicezione = True
            Exit Sub
        End Try

        If erroreRicezione Then
            Exit Sub
        End If

        ' With an empty mailbox the session is closed at once and the method returns with no error
        ' and zero new messages.
        messageCount = Pop3Client.GetMessageCount
        If messageCount = 0 Then
            If (Pop3Client.Connected) Then
                Pop3Client.Disconnect()
            End If
            Exit Sub
        End If
        numNewMessages = 0
        ' POP3 message numbers start at 1, so the loop runs from 1 to the count reported at the
        ' start of the session.
        For i = 1 To messageCount

            ' DoEvents inside the loop lets the user close the form. Once it is disposed the loop
            ' stops at once, before any message is saved or any control is touched.
            If Me.IsDisposed Then
                Exit Sub
            End If

            'per evitare che ci siano dei Not Responding sullo schermo Application.DoEvents
            Application.DoEvents()

            Try
                ' The first message announces the full progress phrase with the total. Later ones
                ' announce only the running number, which keeps the speech short.
                If i = 1 Then
                    Common.MessaggioBS(Common.gsMsg_DownloadEmail & i & Common.gsMsg_SpazioDiSpazio & messageCount & Common.gsMsg_InCorso, True)
                Else
                    Common.MessaggioBS(i, True)
                End If
                ' lo scarico
                Dim m As OpenPop.Mime.Message
                Try
                    ' A message that fails to download is skipped. It is not saved, not deleted
                    ' from the server and not marked unread, so a later run gets it again.
                    m = Pop3Client.GetMessage(i, Nothing)
                Catch ex As Exception
                    Console.WriteLine("Errore2: " + ex.Message)
                    Continue For
                End Try
                ' lo salvo
                Dim oggiAdesso As DateTime = DateTime.Now
                Dim sDateTime As String = ""
                Dim giorno As String = CStr(oggiAdesso.Day)
                If giorno.Length = 1 Then giorno = "0" & giorno
                Dim mese As String = CStr(oggiAdesso.Month)
                If mese.Length = 1 Then mese = "0" & mese
                Dim ora As String = CStr(oggiAdesso.Hour)
                If ora.Length = 1 Then ora = "0" & ora
                Dim minuto As String = CStr(oggiAdesso.Minute)
                If minuto.Length = 1 Then minuto = "0" & minuto
                Dim secondo As String = CStr(oggiAdesso.Second)
                If secondo.Length = 1 Then secondo = "0" & secondo
                Dim millisecondo As String = CStr(oggiAdesso.Millisecond)
                If millisecondo.Length = 1 Then
                    millisecondo = "00" & millisecondo
                ElseIf millisecondo.Length = 2 Then
                    millisecondo = "0" & millisecondo
                End If
                sDateTime = CStr(oggiAdesso.Year) + mese + giorno + ora + minuto + secondo + millisecondo
                ' A non-empty subject is appended after a space. A missing or empty subject leaves
                ' the bare timestamp, so the name ends "<timestamp>.eml".
                If Not m.Headers.Subject Is Nothing Then
                    If Not m.Headers.Subject.ToString = "" Then
                        sDateTime = sDateTime & " " & m.Headers.Subject.ToString & ".eml"
                    Else
                        sDateTime = sDateTime & ".eml"
                    End If
                Else
                    sDateTime = sDateTime & ".eml"
                End If
                ' The name, which still holds the raw subject text, goes through
                ' File.ReplaceWrongCharsOnFileName before it is joined to the folder path.
                File.ReplaceWrongCharsOnFileName(sDateTime)
                Dim sFilePath As String = Common.CARTELLA_POSTA_RICEVUTE & "\" & sDateTime
                ' The message is marked for deletion on the server only after SaveFullMessage
                ' reports success. A failed save leaves it on the server for the next run, and an
                ' existing file of the same name is never overwritten.
                If Not System.IO.File.Exists(sFilePath) Then
                    If SaveFullMessage(m, sFilePath) Then
                        ' cancello il messaggio dal server
                        Pop3Client.DeleteMessage(i)

                        ' Counts only the messages that were both saved and marked for deletion in
                        ' this run.
                        numNewMessages += 1
                    End If
                End If
                ' The path is recorded as unread for every message that reaches this point,
                ' whether or not it was saved in this pass, in the full form the folder listing
                ' gives back (GetFullPath turns the "\" of the built path into the system's own).
                AggiungiMessaggioNonLettoAElenco(IO.Path.GetFullPath(sFilePath))
                ' The 100 ms pause between messages also makes the next millisecond timestamp, and
                ' so the next file name, different.
                Threading.Thread.Sleep(100)

            Catch ex As Exception
                Console.WriteLine("Errore2: " + ex.Message)
                erroreRicezione = True
                Exit Sub
            End Try

        Next
        ' Published only after the loop completes, so callers never see a partial count.
        numNuoviMessaggi = numNewMessages

        ' Under POP3, messages marked for deletion are removed when the session ends normally, so
        ' ending the session here is what clears the downloaded messages from the server.
        If Pop3Client.Connected Then
            Pop3Client.Disconnect()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the listing for one folder and returns how many .eml files were loaded; zero covers
    ''' an empty folder and an early failure alike. For each file it builds a speech description and
    ''' a fixed-width braille description, and it inserts the message, its path and both
    ''' descriptions at the same index, keeping the parallel lists aligned with the ListBox.
    ''' Afterwards it restores the previous selection.
    ''' </summary>
    Public Function LoadEmailsFromFolderToList(ByVal cartellaMail As String, ByRef listaMessaggi As ListBox) As Integer
        ' Carica tutti i messaggi contenuti nella cartella passata nella listbox passata
        ' Ritorna intero indicante il numero di nuovi messaggi o 0 se non ce ne sono o se si è verificato un errore nel processo di ricerca

        If Not Messaggi Is Nothing Then
            Messaggi.Clear()
        End If
        ' The path list must be emptied together with the message list. Otherwise the index shared
        ' by the parallel lists would point at paths left over from the last folder.
        If Not NomiFileMessaggi Is Nothing Then
            NomiFileMessaggi.Clear()
        End If
        If Not DescrizioniMessaggiBraille Is Nothing Then
            DescrizioniMessaggiBraille.Clear()
        End If
        If Not DescrizioniMessaggiSintesi Is Nothing Then
            DescrizioniMessaggiSintesi.Clear()
        End If
        listaMessaggi.Items.Clear()


        Dim numeroNuoviMessaggi As Integer = 0
        Try

            ' Subfolders are searched too, so files in nested folders appear in the same list. The
            ' order is whatever FileSystem.GetFiles returns.
            Dim ret As ReadOnlyCollection(Of String) = FileIO.FileSystem.GetFiles(cartellaMail, FileIO.SearchOption.SearchAllSubDirectories, New String() {"*.eml"})
            Dim sFileName As String
            For Each sFileName In ret
                ' A file listed a moment ago may already have been moved or deleted, so it is
                ' checked again before waiting on it.
                If IO.File.Exists(sFileName) Then
                    Dim stepResume As Integer = 0
                    ' Waits for a locked file in 100 ms steps. After 51 steps (5100 ms, the first
                    ' value above 5000) the file is skipped and the next one is tried, and no
                    ' entry is added for it.
                    Do While File.FileInUse(sFileName)
                        Application.DoEvents()
                        Threading.Thread.Sleep(100)

                        stepResume = stepResume + 100
                        If stepResume > 5000 Then
                            Continue For
                        End If
                    Loop

                    ' File.Open with only a mode opens the file read-write with no sharing, so
                    ' nothing else can touch it while it is parsed. The Using block also closes
                    ' the stream on the Continue For paths.
                    Using stream As System.IO.FileStream = IO.File.Open(sFileName, System.IO.FileMode.Open)
                    Dim mime_message As OpenPop.Mime.Message
                    Try
                        ' A file OpenPop cannot parse is skipped before anything is inserted, so
                        ' the lists stay aligned.
                        mime_message = OpenPop.Mime.Message.Load(stream)
                    Catch ex As Exception
                        Console.WriteLine(ex.Message)
                        Continue For
                    End Try
                    If Messaggi Is Nothing Then Messaggi = New ArrayList

                    ' Inserting at the running count is the same as appending. Every list receives
                    ' its entry at this same index in the same iteration.
                    Messaggi.Insert(numeroNuoviMessaggi, mime_message)
                    If NomiFileMessaggi Is Nothing Then NomiFileMessaggi = New ArrayList

                    NomiFileMessaggi.Insert(numeroNuoviMessaggi, sFileName)
                    ' ora però estraggo le stringhe a sintesi e braille
                    Dim sDescrizioneMessaggioBraille As String = ""
                    Dim sDescrizioneMessaggioSintesi As String = ""

                    ' The unread prefix goes on both descriptions. The Enter handler later removes
                    ' it by checking StartsWith, so it must stay the first text of each
                    ' description.
                    If MessaggioNonLetto(sFileName) Then
                        sDescrizioneMessaggioSintesi = sDescrizioneMessaggioSintesi & Common.gsMsg_NonLetto
                        sDescrizioneMessaggioBraille = sDescrizioneMessaggioBraille & Common.gsMsg_NonLetto
                    End If
                    ' For sent, outbox and archived-sent mail the first To address is shown
                    ' instead of the sender, since the sender is always the user's own account
                    ' there.
                    If CartellaCorrente = Common.CARTELLA_POSTA_INVIATE Or CartellaCorrente = Common.CARTELLA_POSTA_INUSCITA Or CartellaCorrente = Common.CARTELLA_ARCHIVIO_POSTA_INVIATE Then
                        ' cerco il primo destinatario
                        If mime_message.Headers.To.Count >= 1 Then
                            If Not mime_message.Headers.To(0) Is Nothing Then
                                sDescrizioneMessaggioSintesi = sDescrizioneMessaggioSintesi & mime_message.Headers.To(0).ToString
                                ' Braille text is cut or padded to exactly NUM_CHAR_FROM
                                ' characters so columns line up on the display. With the width of
                                ' 15, a 10-character address gets 5 spaces and a 20-character one
                                ' keeps its first 15 characters.
                                If Len(mime_message.Headers.To(0).ToString) >= NUM_CHAR_FROM Then
                                    sDescrizioneMessaggioBraille = sDescrizioneMessaggioBraille & Strings.Left(mime_message.Headers.To(0).ToString, NUM_CHAR_FROM)
                                Else
                                    Dim iLenTo As Integer = Len(mime_message.Headers.To(0).ToString)
                                    sDescrizioneMessaggioBraille = sDescrizioneMessaggioBraille & mime_message.Headers.To(0).ToString & Space(NUM_CHAR_FROM - iLenTo)
                                End If
                            End If
                        End If
                    Else
                        ' Messages with no From header get no sender column at all, so their
                        ' braille line is shorter than the rest.
                        If Not mime_message.Headers.From Is Nothing Then
                            sDescrizioneMessaggioSintesi = sDescrizioneMessaggioSintesi & mime_message.Headers.From.ToString
                            If Len(mime_message.Headers.From.ToString) >= NUM_CHAR_FROM Then
                                sDescrizioneMessaggioBraille = sDescrizioneMessaggioBraille & Strings.Left(mime_message.Headers.From.ToString, NUM_CHAR_FROM)
                            Else
                                Dim iLenFrom As Integer = Len(mime_message.Headers.From.ToString)
                                sDescrizioneMessaggioBraille = sDescrizioneMessaggioBraille & mime_message.Headers.From.ToString & Space(NUM_CHAR_FROM - iLenFrom)
                            End If
                        End If
                    End If
                    ' The subject follows after a space and is fixed to NUM_CHAR_SUBJ characters
                    ' in braille in the same way. Speech gets the full subject.
                    If Not mime_message.Headers.Subject Is Nothing Then
                        sDescrizioneMessaggioSintesi = sDescrizioneMessaggioSintesi & " " & mime_message.Headers.Subject.ToString
                        If Len(mime_message.Headers.Subject.ToString) >= NUM_CHAR_SUBJ Then
                            sDescrizioneMessaggioBraille = sDescrizioneMessaggioBraille & " " & Strings.Left(mime_message.Headers.Subject.ToString, NUM_CHAR_SUBJ)
                        Else
                            Dim iLenSubj As Integer = Len(mime_message.Headers.Subject.ToString)
                            sDescrizioneMessaggioBraille = sDescrizioneMessaggioBraille & " " & mime_message.Headers.Subject.ToString & Space(NUM_CHAR_SUBJ - iLenSubj)
                        End If
                    End If
                    ' The attachment count is added only when above zero, using the singular label
                    ' for exactly one.
                    Dim attachmentCount As Integer = mime_message.FindAllAttachments().Count
                    If attachmentCount > 0 Then
                        If attachmentCount = 1 Then
                            sDescrizioneMessaggioSintesi = sDescrizioneMessaggioSintesi & " " & attachmentCount & " " & Common.gsMsg_Allegato
                            sDescrizioneMessaggioBraille = sDescrizioneMessaggioBraille & " " & attachmentCount & " " & Common.gsMsg_Allegato
                        Else
                            sDescrizioneMessaggioSintesi = sDescrizioneMessaggioSintesi & " " & attachmentCount & " " & Common.gsMsg_Allegati
                            sDescrizioneMessaggioBraille = sDescrizioneMessaggioBraille & " " & attachmentCount & " " & Common.gsMsg_Allegati
                        End If
                    End If

                    ' The Date header text is parsed with CDate, which follows the current
                    ' culture. When parsing throws, today's date at midnight is shown instead.
                    If Not mime_message.Headers.Date Is Nothing Then
                        Dim datatime As DateTime
                        Try
                            datatime = CDate(mime_message.Headers.Date)
                        Catch
                            datatime = DateTime.Today
                        End Try
                        ' Speech gets unpadded numbers and a four-digit year, while braille gets
                        ' fixed two-digit fields. Day 5, month 3, hour 9 and minute 7 read
                        ' "5-3-<year> 9:7" in speech and "05-03-<yy> 09:07" in braille, where
                        ' Substring(2, 2) keeps the last two digits of a four-digit year.
                        Dim giorno As String = CStr(datatime.Day)
                        If giorno.Length = 1 Then giorno = "0" & giorno
                        Dim mese As String = CStr(datatime.Month)
                        If mese.Length = 1 Then mese = "0" & mese
                        Dim minuto As String = CStr(datatime.Minute)
                        If minuto.Length = 1 Then minuto = "0" & minuto
                        Dim ora As String = CStr(datatime.Hour)
                        If ora.Length = 1 Then ora = "0" & ora
                        Dim anno As String = CStr(datatime.Year)
                        anno = anno.Substring(2, 2)
                        sDescrizioneMessaggioSintesi = sDescrizioneMessaggioSintesi & " " & datatime.Day.ToString & "-" & datatime.Month.ToString & "-" & datatime.Year.ToString & " " & datatime.Hour.ToString & ":" & datatime.Minute.ToString
                        sDescrizioneMessaggioBraille = sDescrizioneMessaggioBraille & " " & giorno & "-" & mese & "-" & anno & " " & ora & ":" & minuto
                    End If

                    ' The description lists are created if this is the first message, then get
                    ' their entries at the same index as Messaggi.
                    If DescrizioniMessaggiSintesi Is Nothing Then DescrizioniMessaggiSintesi = New ArrayList
                    If DescrizioniMessaggiBraille Is Nothing Then DescrizioniMessaggiBraille = New ArrayList
                    DescrizioniMessaggiSintesi.Insert(numeroNuoviMessaggi, sDescrizioneMessaggioSintesi)
                    DescrizioniMessaggiBraille.Insert(numeroNuoviMessaggi, sDescrizioneMessaggioBraille)
                    ' The ListBox shows the braille description, so ListBox item i matches index i
                    ' of every parallel list.
                    listaMessaggi.Items.Add(sDescrizioneMessaggioBraille)
                    numeroNuoviMessaggi += 1
                    stream.Close()
                    End Using
                End If
                ' A short pause between files keeps the loop from running at full speed during
                ' long listings.
                Threading.Thread.Sleep(10)

            Next
            ' Focuses the list and restores the selection: the remembered index, else one less (as
            ' after the last item was removed), else the first item.
            If numeroNuoviMessaggi > 0 Then
                If Not listaMessaggi Is Nothing Then
                    If listaMessaggi.Items.Count > 0 Then
                        listaMessaggi.Focus()
                        If indiceMessaggioSelezionatoInLista >= 0 And indiceMessaggioSelezionatoInLista < listaMessaggi.Items.Count Then
                            listaMessaggi.SetSelected(indiceMessaggioSelezionatoInLista, True)
                        Else
                            indiceMessaggioSelezionatoInLista = indiceMessaggioSelezionatoInLista - 1
                            If indiceMessaggioSelezionatoInLista >= 0 And indiceMessaggioSelezionatoInLista < listaMessaggi.Items.Count Then
                                listaMessaggi.SetSelected(indiceMessaggioSelezionatoInLista, True)
                            Else
                                listaMessaggi.SetSelected(0, True)
                            End If
                        End If
                    End If
                End If
            Else
                ' With no loadable files the ListBox stays empty and no selection is attempted.
                Return 0
            End If
        Catch ex As IO.IOException

        End Try
        Return numeroNuoviMessaggi
    End Function

    ''' <summary>
    ''' Each selection change stores the index and outputs that message's two descriptions: the full
    ''' speech text and the fixed-width braille text. Errors are swallowed, for example when the
    ''' description lists do not exist yet.
    ''' </summary>
    Private Sub MailMessages_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MailMessages.SelectedIndexChanged
        ' Speech E Braille
        Try
            'lo faccio se non sono in visualizzazione del messaggio
            If Not MailMessages Is Nothing Then
                If MailMessages.Items.Count > 0 Then
                    If Not MailMessages.SelectedItem Is Nothing Then
                        indiceMessaggioSelezionatoInLista = MailMessages.SelectedIndex
                        Dim sLineBS As String = CStr(DescrizioniMessaggiSintesi.Item(indiceMessaggioSelezionatoInLista))
                        Dim sLineBR As String = CStr(DescrizioniMessaggiBraille.Item(indiceMessaggioSelezionatoInLista))

                        Speech.SayString(sLineBS, 1)

                        Braille.BrailleOutString(sLineBR, Len(sLineBR), False, 0, -1, -1)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Enter opens the selected message and Escape closes the form. For drafts, opening means
    ''' loading the draft into the compose flow. For every other folder the message is shown as text
    ''' in ContenutoMessaggio, marked read, and sent to speech or braille.
    ''' </summary>
    Public Sub MailMessages_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MailMessages.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            If MailMessages.Items.Count > 0 Then
                If MailMessages.SelectedIndex >= 0 And MailMessages.SelectedIndex < MailMessages.Items.Count Then
                    Try
                        ' Ottengo l'indice del messaggio tra quelli precedentemente caricati
                        Dim iInd As Integer = MailMessages.SelectedIndex
                        ' Leggo il messaggio dal vettore
                        messaggioAperto = CType(Messaggi(iInd), OpenPop.Mime.Message)
                        ' Remembering the path and index of the opened message lets the delete,
                        ' archive and close commands act on it after the list selection has moved.
                        NomeFileMessaggioAperto = CStr(NomiFileMessaggi(iInd))
                        indiceMessaggioAperto = iInd            ' Salvo l'indice del messaggio aperto
                        ' se la cartella corrente è quella delle bozze lo apro nella finestra ovvero lo carico nella finestra di scrittura messaggio
                        If CartellaCorrente = Common.CARTELLA_POSTA_BOZZE Then
                            ' A draft is rebuilt as a MailMessage with its recipients, subject and
                            ' body. Each attachment is extracted to the temp folder and attached
                            ' again, and its path is passed so ComponiMessaggio offers it as an
                            ' existing attachment.
                            Dim messaggio As New MailMessage
                            messaggio = messaggioAperto.ToMailMessage
                            Dim attachments As List(Of MessagePart) = messaggioAperto.FindAllAttachments()
                            Dim numberOfAttachments As Integer = 0
                            Dim allFilesNames() As String = Nothing
                            ' carico tutti gli allegati
                            For Each attachment As MessagePart In attachments
                                ' Only the file-name part of the attachment name is used, so a
                                ' name that carries folders still lands in the temp folder.
                                Dim nomeFileAllegato = IO.Path.GetFileName(attachment.FileName)
                                Dim fullPath = IO.Path.Combine(Common.tempFolder, nomeFileAllegato)
                                ' An attachment whose file already exists in the temp folder is
                                ' not extracted again; the existing file is attached instead.
                                If Not IO.File.Exists(fullPath) Then
                                    Dim fileInfo As New System.IO.FileInfo(fullPath)
                                    Try
                                        attachment.Save(fileInfo)
                                        ' This wait has no time limit. It returns only when
                                        ' File.FileInUse reports the file free.
                                        Do While File.FileInUse(fullPath)
                                            Application.DoEvents()
                                            Threading.Thread.Sleep(100)
                                        Loop
                                    Catch ex As Exception

                                    End Try
                                End If
                                ' Building the Attachment throws when the file could not be
                                ' written, which ends the whole open with the error dialog.
                                Dim alle As New Attachment(fullPath)
                                messaggio.Attachments.Add(alle)
                                ' The path array grows by one per attachment and stays Nothing
                                ' when there are none, which ComponiMessaggio treats as no
                                ' attachments.
                                ReDim Preserve allFilesNames(numberOfAttachments)
                                allFilesNames(numberOfAttachments) = fullPath
                                numberOfAttachments += 1
                            Next

                            ComponiMessaggio(True, messaggio, False, False, allFilesNames)
                        Else
                            ' se la cartella corrente è la ricevuta elimino dall'elenco in memoria.

                            RimuoviMessaggioNonLettoDaElenco(NomeFileMessaggioAperto)
                            ' Opening marks the message read. The path leaves the unread list and
                            ' the unread prefix is removed from both descriptions and from the
                            ' ListBox item, so the change shows at once but reaches the file only
                            ' on closing.
                            Dim s As String
                            If DescrizioniMessaggiBraille(iInd).StartsWith(Common.gsMsg_NonLetto) Then
                                DescrizioniMessaggiBraille(iInd) = DescrizioniMessaggiBraille(iInd).Substring(Common.gsMsg_NonLetto.Length)
                            End If
                            If DescrizioniMessaggiSintesi(iInd).StartsWith(Common.gsMsg_NonLetto) Then
                                DescrizioniMessaggiSintesi(iInd) = DescrizioniMessaggiSintesi(iInd).Substring(Common.gsMsg_NonLetto.Length)
                            End If
                            s = CStr(MailMessages.Items(iInd))
                            If s.StartsWith(Common.gsMsg_NonLetto) Then
                                s = s.Substring(Common.gsMsg_NonLetto.Length)
                                MailMessages.Items(iInd) = s
                            End If
                            Dim _text As String
                            ' Metto il testo nella ListBox
                            _text = ""
                            ' The From, To, Cc, Bcc and date lines are added only outside
                            ' simplified mode. An exception while building them, such as a missing
                            ' From header, is swallowed and keeps only the lines already built.
                            Dim recepient As RfcMailAddress = messaggioAperto.Headers.From
                            ' metto le info addizionali se non sono in modalita email semplificata
                            Try

                                If Not Common.gModalitaPostaElettronicaSemplificata Then
                                    _text = _text + Common.gsMsg_DaSpazio + recepient.ToString + vbCrLf
                                    For Each recepient In messaggioAperto.Headers.To
                                        _text = _text + Common.gsMsg_ASPazio & recepient.ToString + vbCrLf
                                    Next recepient
                                    For Each recepient In messaggioAperto.Headers.Cc
                                        _text = _text + Common.gsMsg_CCSpazio & recepient.ToString + vbCrLf
                                    Next recepient
                                    For Each recepient In messaggioAperto.Headers.Bcc
                                        _text = _text + Common.gsMsg_BCCSPazio & recepient.ToString + vbCrLf
                                    Next recepient
                                    ' The date line uses the parsed DateSent converted to local
                                    ' time, while the listing parses the raw Date header text.
                                    _text = _text + Common.gsMsg_DataEOraSpazio + messaggioAperto.Headers.DateSent.ToLocalTime.ToString + vbCrLf
                                End If
                            Catch ex As Exception

                            End Try

                            ' A missing Subject header adds no subject line; an empty one adds the
                            ' label alone.
                            If Not messaggioAperto.Headers.Subject Is Nothing Then
                                If Not messaggioAperto.Headers.Subject.ToString = "" Then
                                    _text = _text + Common.gsMsg_OggettoSpazio & messaggioAperto.Headers.Subject.ToString + vbCrLf
                                Else
                                    _text = _text + Common.gsMsg_OggettoSpazio + vbCrLf
                                End If
                            End If
                            _text = _text + vbCrLf
                            ' Ora cerco una parte text e nel caso non ci sia la parte Html

                            If elencoLinkNelMessaggio Is Nothing Then
                                elencoLinkNelMessaggio = New ArrayList
                            Else
                                elencoLinkNelMessaggio.Clear()
                            End If

                            ' Links are always taken from the HTML part when there is one, even
                            ' when the plain text part is what gets shown, so the link menu can
                            ' offer them.
                            Dim partHtml As MessagePart = messaggioAperto.FindFirstHtmlVersion()

                            If Not partHtml Is Nothing Then
                                Dim sBodyHtml As String = partHtml.GetBodyAsText()
                                elencoLinkNelMessaggio = ParseLinks(partHtml.GetBodyAsText())
                            End If
                            ' The body shown is the first plain text part. Without one it is the
                            ' first HTML part reduced to text, and without that the first of any
                            ' text version.
                            Dim part As MessagePart = messaggioAperto.FindFirstPlainTextVersion()
                            If Not part Is Nothing Then
                                Dim sBody As String = part.GetBodyAsText()
                                _text = _text + sBody + vbCrLf
                            Else
                                Dim part1 As MessagePart = messaggioAperto.FindFirstHtmlVersion()
                                If Not part1 Is Nothing Then
                                    Dim sBodyHtml As String = part1.GetBodyAsText()
                                    sBodyHtml = Stringhe.GetOnlyTextFromHtmlString(sBodyHtml)
                                    _text = _text + sBodyHtml + vbCrLf
                                Else
                                    Dim parts As List(Of MessagePart) = messaggioAperto.FindAllTextVersions
                                    If parts.Count >= 1 Then
                                        _text = _text + parts(0).GetBodyAsText + vbCrLf
                                    End If
                                End If
                            End If

                            _text = _text + vbCrLf

                            ' Attachments are listed by name after the body, numbered from 1.
                            Dim attachments As List(Of MessagePart) = messaggioAperto.FindAllAttachments()
                            Dim i As Integer = 1
                            For Each attachment As MessagePart In attachments
                                _text = _text & Common.gsMsg_AllegatoN & CStr(i) & ":" & attachment.FileName + vbCrLf
                                i += 1
                            Next attachment
                            ' Colors and font are set while the whole text is selected and the
                            ' selection is then cleared, so the new text appears with the user's
                            ' colors and size in Lucida Console.
                            ContenutoMessaggio.Visible = True
                            ContenutoMessaggio.Text = _text

                            ContenutoMessaggio.SelectAll()
                            ContenutoMessaggio.ForeColor = Common.giColoreTesto
                            ContenutoMessaggio.BackColor = Common.giColoreSfondo
                            ContenutoMessaggio.Font = New System.Drawing.Font("Lucida console", Common.giCharSize, System.Drawing.FontStyle.Regular)
                            ContenutoMessaggio.DeselectAll()
                            ContenutoMessaggio.Focus()
                            ' With auto read on, any earlier reading is stopped and reading starts
                            ' from the caret to the end. Otherwise only the current line is sent
                            ' to speech and braille.
                            If Common.gbAutoReadMode Then
                                StopAutoRead()
                                Application.DoEvents()
                                Application.DoEvents()
                                Common.LeggiDalCursoreAllaFine(Me, ContenutoMessaggio, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                Application.DoEvents()
                            Else
                                UpdateFirstRowOnBSContenutoMessaggio()
                            End If

                        End If
                    Catch ex As Exception
                        ' Any failure while opening is shown to the user with the exception text
                        ' instead of closing the form.
                        Dim me1 As New Messaggio
                        me1.sLabel = Common.gsMsg_ErroreSpazio & ex.Message
                        me1.ShowDialog()
                    End Try
                End If


            End If
        ElseIf e.KeyChar = Chr(Keys.Escape) Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Collects every anchor the pattern matches, keeping the raw attribute text and inner HTML
    ''' with no href filtering. It returns Nothing if anything throws.
    ''' </summary>
    Private Function ParseLinksBase(ByVal HTML As String) As ArrayList
        Try


            ' ELENCO DEI LINK

            Dim elementoLink As LINK
            Dim elencoLink As New ArrayList
            ' Group 1 takes the attribute text after "<a" up to the first ">", and group 2 takes
            ' the shortest text up to the next "</a>". Without the Singleline option "." skips
            ' line breaks, so anchors whose text spans lines are not matched, and "[^>]+" needs at
            ' least one character, so a bare "<a>" is not matched either.
            Dim linkParser As Regex = New Regex("(?i)<a([^>]+)>(.+?)</a>", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

            Dim m1 As Match = linkParser.Match(HTML)
            Do While m1.Success
                Dim sTipoLink As String = m1.Groups(1).ToString
                Dim sDescrizioneLink As String = m1.Groups(2).ToString
                ' guardo il link per vedere se è un link attivo
                elementoLink = New LINK
                elementoLink.sIndirizzo = sTipoLink
                elementoLink.sTesto = sDescrizioneLink
                elencoLink.Add(elementoLink)
                m1 = m1.NextMatch()
            Loop
            Return elencoLink
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Like ParseLinksBase, but keeps only anchors whose attributes contain "href=" (in any case).
    ''' It stores the double-quoted href value and the anchor text with tags removed. It returns
    ''' Nothing on any exception, which the Enter handler stores as the link list.
    ''' </summary>
    Private Function ParseLinks(ByVal HTML As String) As ArrayList
        Try


            ' ELENCO DEI LINK

            Dim elementoLink As LINK
            Dim elencoLink As New ArrayList
            Dim linkParser As Regex = New Regex("(?i)<a([^>]+)>(.+?)</a>", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

            Dim m1 As Match = linkParser.Match(HTML)
            Do While m1.Success
                Dim sTipoLink As String = m1.Groups(1).ToString
                Dim sDescrizioneLink As String = m1.Groups(2).ToString
                ' guardo il link per vedere se è un link attivo
                If sTipoLink.ToLower.Contains("href=") Then
                    Dim sIndirizzo As String = ""
                    ' For attributes ` href="abc" target="t"`, InStr finds `href="` at position 2;
                    ' adding its length 6 gives 8, and Substring(7) leaves `abc" target="t"`. The
                    ' next quote is at position 4, so Substring(0, 3) gives "abc". A single-quoted
                    ' href is not found by this search and yields an empty address.
                    Dim ind As Integer = InStr(sTipoLink, "href=""", CompareMethod.Text)
                    If ind > 0 Then
                        ind = ind + Len("href=""")
                        sIndirizzo = sTipoLink.Substring(ind - 1)
                    End If
                    Dim indf As Integer = InStr(sIndirizzo, """", CompareMethod.Text)
                    If indf > 0 Then
                        indf = indf - Len("""")
                        sIndirizzo = sIndirizzo.Substring(0, indf)
                    End If
                    sTipoLink = sIndirizzo
                    ' Anchor text may hold markup such as images or bold tags, so it is reduced to
                    ' plain text for the link menu.
                    sDescrizioneLink = Stringhe.GetOnlyTextFromHtmlString(sDescrizioneLink)
                    elementoLink = New LINK
                    elementoLink.sIndirizzo = sTipoLink
                    elementoLink.sTesto = sDescrizioneLink
                    elencoLink.Add(elementoLink)
                End If
                m1 = m1.NextMatch()
            Loop
            Return elencoLink
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Finds the first character and the number of the line holding the caret, and asks
    ''' Common.getCurrentTesto1RowAtScreen for that row's text and three limits. The second and
    ''' third limits are made relative to the line start before they go to braille, and the same
    ''' text is spoken.
    ''' </summary>
    Private Sub UpdateFirstRowOnBSContenutoMessaggio()
        Dim iCurrentVideoChar As Integer = ContenutoMessaggio.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = ContenutoMessaggio.GetLineFromCharIndex(iCurrentVideoChar)
        Dim sLineBS As String = ""
        Dim iLineBS_limit1 As Integer = 0
        Dim iLineBS_limit2 As Integer = -1
        Dim iLineBS_limit3 As Integer = -1
        Common.getCurrentTesto1RowAtScreen(ContenutoMessaggio, iCurrentVideoChar, iCurrentVideoLine, sLineBS, iLineBS_limit1, iLineBS_limit2, iLineBS_limit3)
        Braille.BrailleOutString(sLineBS, Len(sLineBS), True, iLineBS_limit1, iLineBS_limit2 - iCurrentVideoChar, iLineBS_limit3 - iCurrentVideoChar)
        Speech.SayString(sLineBS, 1)

    End Sub

    ''' <summary>
    ''' Builds a plain-text message from separate fields and sends it. It returns 0 on success, 1
    ''' when the server rejects a recipient (ErrorIn receives that recipient), 2 for other SMTP
    ''' errors (ErrorIn receives the message), and 3 for any other failure (ErrorIn unchanged).
    ''' ComponiMessaggio maps these codes to its dialogs. Save is called with the outbox path before
    ''' Send and with the sent-folder path only after Send returns.
    ''' </summary>
    Public Function InviaMessaggioConCampi(ByVal accountInvio As EMAIL_ACCOUNT, ByVal sTo() As String, ByVal sCc() As String, ByVal sBcc() As String, ByVal sSubject As String, ByVal sBody As String, ByVal attachmentFileNames() As String, ByRef ErrorIn As String) As Integer

        Try
            Using messaggio As New MailMessage
            With messaggio
                .IsBodyHtml = False
                ' MailAddress parses the account user name as the sender address. A user name that
                ' is not an address throws and makes the method return 3.
                .From = New MailAddress(accountInvio.UserName)
                If Not sTo Is Nothing Then
                    For Each item As String In sTo
                        If Not item Is Nothing Then
                            ' MailAddressCollection.Add throws on malformed text, which ends in
                            ' the outer catch and return code 3. Nothing entries are skipped.
                            .To.Add(item)
                        End If
                    Next
                End If
                If Not sCc Is Nothing Then
                    For Each item As String In sCc
                        If Not item Is Nothing Then
                            .CC.Add(item)
                        End If
                    Next
                End If
                If Not sBcc Is Nothing Then
                    For Each item As String In sBcc
                        If Not item Is Nothing Then
                            .Bcc.Add(item)
                        End If
                    Next
                End If
                .Subject = sSubject
                .Body = sBody
                If Not attachmentFileNames Is Nothing Then
                    For Each item As String In attachmentFileNames
                        If Not item Is Nothing Then
                            ' Attachment paths that no longer exist are skipped without notice.
                            If IO.File.Exists(item) Then
                                Dim attachment As System.Net.Mail.Attachment
                                Dim tipoFile As String = System.IO.Path.GetExtension(item).ToLower
                                ' Text and .bra files go out as text/plain and .rtf as
                                ' text/richtext. Other extensions use the Attachment constructor's
                                ' default content type.
                                If tipoFile = ".txt" Or tipoFile = ".bra" Then
                                    attachment = New System.Net.Mail.Attachment(item, "text/plain")
                                ElseIf tipoFile = ".rtf" Then
                                    attachment = New System.Net.Mail.Attachment(item, "text/richtext")
                                Else
                                    attachment = New System.Net.Mail.Attachment(item)
                                End If
                                .Attachments.Add(attachment)
                            End If
                        End If
                    Next
                End If
            End With       ' end with MailMessage
            ' The two Using blocks dispose the client and the message on every return. Disposing
            ' the message also disposes its attachments, which releases the attached files.
            Using client As New SmtpClient()
            client.Host = accountInvio.sServerSmtp
            client.Port = accountInvio.iPortaSmtp
            ' The order matters. Setting UseDefaultCredentials replaces the client's credentials,
            ' so it must come before the NetworkCredential assignment or the user name and
            ' password would be lost.
            client.UseDefaultCredentials = False
            client.Credentials = New System.Net.NetworkCredential(accountInvio.UserName, accountInvio.Password)
            ' Metti a true il prossimo flag se vuoi usare SSL per la connessione
            client.EnableSsl = accountInvio.bEnableSSLSmtp
            ' salvataggio del messaggio nella cartella
            Dim oggiAdesso As DateTime = DateTime.Now
            Dim giorno As String = CStr(oggiAdesso.Day)
            If giorno.Length = 1 Then giorno = "0" & giorno
            Dim mese As String = CStr(oggiAdesso.Month)
            If mese.Length = 1 Then mese = "0" & mese
            Dim ora As String = CStr(oggiAdesso.Hour)
            If ora.Length = 1 Then ora = "0" & ora
            Dim minuto As String = CStr(oggiAdesso.Minute)
            If minuto.Length = 1 Then minuto = "0" & minuto
            Dim secondo As String = CStr(oggiAdesso.Second)
            If secondo.Length = 1 Then secondo = "0" & secondo
            Dim millisecondo As String = CStr(oggiAdesso.Millisecond)
            If millisecondo.Length = 1 Then
                millisecondo = "00" & millisecondo
            ElseIf millisecondo.Length = 2 Then
                millisecondo = "0" & millisecondo
            End If
            Dim sDateTime As String = CStr(oggiAdesso.Year) + mese + giorno + ora + minuto + secondo + millisecondo + " " + sSubject + ".eml"
            File.ReplaceWrongCharsOnFileName(sDateTime)
            Dim sFilePathInviata As String = Common.CARTELLA_POSTA_INUSCITA & "\" & sDateTime
            ' An older outbox file of the same name is removed, then the code waits about 5
            ' seconds at most for the path to be free.
            If IO.File.Exists(sFilePathInviata) Then System.IO.File.Delete(sFilePathInviata)
            ' The three waits in this method share one counter that is never reset. Once the first
            ' wait has used its 5000 ms, each later wait stops after a single 100 ms pause.
            Dim iStepResume As Integer = 0
            Do While File.FileInUse(sFilePathInviata)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                iStepResume = iStepResume + 100
                If iStepResume > 5000 Then
                    Exit Do
                End If
            Loop
            messaggio.Save(sFilePathInviata)
            Common.MessaggioBS(Common.gsMsg_InvioInCorsoAtt, False)
            ' SmtpFailedRecipientsException derives from SmtpFailedRecipientException, which
            ' derives from SmtpException, so the more specific catches must come first. Otherwise
            ' every send error would get code 2 and no failed recipient.
            Try
                client.Send(messaggio)
            Catch ex As SmtpFailedRecipientsException
                ErrorIn = ex.FailedRecipient
                Console.WriteLine(ex.Message + "\n" + ex.StackTrace)
                Return 1
            Catch ex As SmtpFailedRecipientException
                ErrorIn = ex.FailedRecipient
                Console.WriteLine(ex.Message + "\n" + ex.StackTrace)
                Return 1
            Catch ex As SmtpException
                ErrorIn = ex.Message
                Console.WriteLine(ex.Message + "\n" + ex.StackTrace)
                Return 2
            Catch ex As Exception
                Console.WriteLine(ex.Message + "\n" + ex.StackTrace)
                Return 3
            End Try
            ' Cleared only on success, so callers can show ErrorIn after codes 1 and 2.
            ErrorIn = ""

            ' se sono qui allora il messaggio è stato spedito e lo salvo nella cartella posta inviata
            ' quindi lo sposto
            Dim sFilePath As String = Common.CARTELLA_POSTA_INVIATE & "\" & sDateTime
            If IO.File.Exists(sFilePath) Then
                System.IO.File.Delete(sFilePath)
            End If
            Do While File.FileInUse(sFilePathInviata)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                iStepResume = iStepResume + 100
                If iStepResume > 5000 Then
                    Exit Do
                End If
            Loop
            messaggio.Save(sFilePath)
            If IO.File.Exists(sFilePathInviata) Then
                System.IO.File.Delete(sFilePathInviata)
            End If
            ' Waits until the deleted outbox path is reported free, within what is left of the
            ' shared counter.
            Do While File.FileInUse(sFilePathInviata)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                iStepResume = iStepResume + 100
                If iStepResume > 5000 Then
                    Exit Do
                End If
            Loop
            ' The return is inside both Using blocks, so client and message are disposed as it
            ' leaves.
            Return 0
            End Using
            End Using
        Catch ex As Exception
            ' Failures while building the message, addressing it or saving it end here with code
            ' 3.
            Console.WriteLine(ex.Message + "\n" + ex.StackTrace)
            Return 3
        End Try
    End Function

    ''' <summary>
    ''' Sends an already built MailMessage with the same outbox-then-sent file steps as
    ''' InviaMessaggioConCampi. It reports to the user through dialogs instead of return codes. Any
    ''' exception, including a send failure, shows the error dialog with the exception text.
    ''' </summary>
    Public Sub InviaMessaggio(ByVal accountInvio As EMAIL_ACCOUNT, ByVal messaggio As MailMessage)
        Dim me1 As New Messaggio
        Try

            ' UseDefaultCredentials is not touched here, so the explicit credentials set next stay
            ' in place.
            Dim client As New SmtpClient()
            client.Host = accountInvio.sServerSmtp
            client.Port = accountInvio.iPortaSmtp
            client.Credentials = New System.Net.NetworkCredential(accountInvio.UserName, accountInvio.Password)
            ' Metti a true il prossimo flag se vuoi usare SSL per la connessione
            client.EnableSsl = accountInvio.bEnableSSLSmtp
            ' salvataggio del messaggio nella cartella
            Dim oggiAdesso As DateTime = DateTime.Now
            Dim giorno As String = CStr(oggiAdesso.Day)
            If giorno.Length = 1 Then giorno = "0" & giorno
            Dim mese As String = CStr(oggiAdesso.Month)
            If mese.Length = 1 Then mese = "0" & mese
            Dim ora As String = CStr(oggiAdesso.Hour)
            If ora.Length = 1 Then ora = "0" & ora
            Dim minuto As String = CStr(oggiAdesso.Minute)
            If minuto.Length = 1 Then minuto = "0" & minuto
            Dim secondo As String = CStr(oggiAdesso.Second)
            If secondo.Length = 1 Then secondo = "0" & secondo
            Dim millisecondo As String = CStr(oggiAdesso.Millisecond)
            If millisecondo.Length = 1 Then
                millisecondo = "00" & millisecondo
            ElseIf millisecondo.Length = 2 Then
                millisecondo = "0" & millisecondo
            End If
            ' A message with no subject gives the same name concatenated with an empty string,
            ' ending " .eml".
            Dim sDateTime As String = CStr(oggiAdesso.Year) + mese + giorno + ora + minuto + secondo + millisecondo + " " + messaggio.Subject + ".eml"
            File.ReplaceWrongCharsOnFileName(sDateTime)
            Dim sFilePathInviata As String = Common.CARTELLA_POSTA_INUSCITA & "\" & sDateTime
            If IO.File.Exists(sFilePathInviata) Then System.IO.File.Delete(sFilePathInviata)
            Dim iStepResume As Integer = 0
            Do While File.FileInUse(sFilePathInviata)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                iStepResume = iStepResume + 100
                If iStepResume > 5000 Then
                    Exit Do
                End If
            Loop
            messaggio.Save(sFilePathInviata)
            Common.MessaggioBS(Common.gsMsg_InvioInCorsoAtt, False)
            client.Send(messaggio)
            ' se sono qui allora il messaggio è stato spedito e lo salvo nella cartella posta inviata
            ' quindi lo sposto
            Dim sFilePath As String = Common.CARTELLA_POSTA_INVIATE & "\" & sDateTime
            If IO.File.Exists(sFilePath) Then
                System.IO.File.Delete(sFilePath)
            End If
            Do While File.FileInUse(sFilePathInviata)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                iStepResume = iStepResume + 100
                If iStepResume > 5000 Then
                    Exit Do
                End If
            Loop
            messaggio.Save(sFilePath)
            If IO.File.Exists(sFilePathInviata) Then
                System.IO.File.Delete(sFilePathInviata)
            End If
            Do While File.FileInUse(sFilePathInviata)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                iStepResume = iStepResume + 100
                If iStepResume > 5000 Then
                    Exit Do
                End If
            Loop
            ' The success dialog appears only after the sent-folder copy has been written and the
            ' outbox copy removed.
            me1.sLabel = Common.gsMsg_EMailInviata
            me1.ShowDialog()
        Catch ex As Exception
            ' se sono qui allora il messaggio non è stato spedito
            me1.sLabel = Common.gsMsg_ErroreInvioEmail & ex.Message
            me1.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Returns False when the server, user name or password is an empty string, so ReceiveEmails
    ''' stops before any network call.
    ''' </summary>
    Private Function CheckInputValidationForPop(ByVal pop_server As String, ByVal pop_port As Integer, ByVal user_name As String, ByVal password As String) As Boolean
        If pop_server.Equals("") Then Return False
        If pop_port.Equals("") Then Return False
        If user_name.Equals("") Then Return False
        If password.Equals("") Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Requires a non-empty server, user name, password and sender, plus at least one recipient in
    ''' To, Cc or Bcc. With To and Bcc empty but Cc set it returns True; with all three empty it
    ''' returns False.
    ''' </summary>
    Private Function CheckInputValidation(ByVal smtp_server As String, ByVal smtp_port As Integer, ByVal user_name As String, ByVal password As String, ByVal from As String, ByVal a As String, ByVal cc As String, ByVal bcc As String) As Boolean
        If smtp_server.Equals("") Then Return False
        If smtp_port.Equals("") Then Return False
        If user_name.Equals("") Then Return False
        If password.Equals("") Then Return False
        If from.Equals("") Then Return False

        If Not a.Equals("") Or Not cc.Equals("") Or Not bcc.Equals("") Then Return True

        If a.Equals("") And cc.Equals("") And bcc.Equals("") Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Announces through Common.MessaggioBS whether Common.ConnectedToInternet reports a
    ''' connection.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As EventArgs)
        If Common.ConnectedToInternet Then
            Common.MessaggioBS(Common.gsMsg_InternetOK, False)
        Else
            Common.MessaggioBS(Common.gsMsg_InternetKO, False)
        End If
    End Sub

    ''' <summary>
    ''' Splits the text on apostrophe, null character and semicolon, and requires every piece to
    ''' pass Common.EmailValidation. "x;y" gives two checks, and a trailing ";" adds an empty last
    ''' piece that is checked as well.
    ''' </summary>
    Private Function RecipientsEmailValidation(ByVal recipient As String) As Boolean
        Dim separators() As Char = {CType("'", Char), CChar(Microsoft.VisualBasic.vbNullChar), CType(";", Char)}
        Dim words As String() = recipient.Split(separators)
        Dim i As Integer
        For i = 0 To words.Length - 1
            If Common.EmailValidation(words(i)) = False Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes the full OpenPop message to the given path. It returns False instead of throwing,
    ''' which lets ReceiveEmails keep a message on the server when the file could not be written.
    ''' </summary>
    Public Function SaveFullMessage(ByVal message As OpenPop.Mime.Message, ByVal nomeFile As String) As Boolean
        Try
            Dim fileInfo As New System.IO.FileInfo(nomeFile)
            message.Save(fileInfo)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' In the message view only Escape matters: it clears the text, shows the list again and
    ''' restores the selection with the same index fallback used after loading. If that throws, the
    ''' views are still switched back.
    ''' </summary>
    Private Sub ContenutoMessaggio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ContenutoMessaggio.KeyPress
        Try
            If Not e.KeyChar = Chr(Keys.Escape) Then

                Exit Sub
            End If
            ContenutoMessaggio.Clear()
            ContenutoMessaggio.Visible = False
            MailMessages.Visible = True
            MailMessages.Focus()
            'lo faccio se non sono in visualizzazione del messaggio
            If Not MailMessages Is Nothing Then
                If MailMessages.Items.Count > 0 Then
                    If indiceMessaggioSelezionatoInLista >= 0 And indiceMessaggioSelezionatoInLista < MailMessages.Items.Count Then
                        MailMessages.SetSelected(indiceMessaggioSelezionatoInLista, True)
                    Else
                        indiceMessaggioSelezionatoInLista = indiceMessaggioSelezionatoInLista - 1
                        If indiceMessaggioSelezionatoInLista >= 0 And indiceMessaggioSelezionatoInLista < MailMessages.Items.Count Then
                            MailMessages.SetSelected(indiceMessaggioSelezionatoInLista, True)
                        Else
                            MailMessages.SetSelected(0, True)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Even on failure the user is put back on the visible list, so focus never stays on
            ' the hidden text control.
            ContenutoMessaggio.Visible = False
            MailMessages.Visible = True
            MailMessages.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Handles the message-view shortcuts: Ctrl+F forwards, Ctrl+R replies to the sender,
    ''' Ctrl+Shift+R replies to all, F2 and F3 find, F5 reads to the end, F6 and F7 move by
    ''' sentence, Ctrl stops reading, and Alt opens a menu loop. Every command uses messaggioAperto
    ''' from the Enter handler.
    ''' </summary>
    Private Sub ContenutoMessaggio_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles ContenutoMessaggio.PreviewKeyDown
        Try


            Dim iAppoggio As Integer = 0
            Dim sAppoggio As String
            Select Case e.KeyCode
                Case Keys.F
                    ' Forwarding needs Ctrl exactly, since the modifiers are compared for
                    ' equality. Ctrl+Shift+F therefore does nothing.
                    If (CartellaCorrente = Common.CARTELLA_POSTA_RICEVUTE Or CartellaCorrente = Common.CARTELLA_POSTA_INVIATE Or CartellaCorrente = Common.CARTELLA_ARCHIVIO_POSTA_INVIATE Or CartellaCorrente = Common.CARTELLA_ARCHIVIO_POSTA_RICEVUTE) Then
                        If e.Modifiers = Keys.Control Then
                            Dim messaggio As New MailMessage
                            ' The opened OpenPop message is converted to a MailMessage so it can
                            ' be edited. A quoted block built from the original headers and text
                            ' is then placed before the converted body.
                            messaggio = messaggioAperto.ToMailMessage
                            Dim testo = messaggio.Body
                            Dim s As String = Common.gsMsg_MessaggioOriginale
                            Dim recepient As RfcMailAddress
                            recepient = messaggioAperto.Headers.From
                            s = s + Common.gsMsg_DaSpazio + recepient.ToString + vbCrLf
                            For Each recepient In messaggioAperto.Headers.To
                                s = s + Common.gsMsg_ASPazio & recepient.ToString + vbCrLf
                            Next recepient
                            For Each recepient In messaggioAperto.Headers.Cc
                                s = s + Common.gsMsg_CCSpazio & recepient.ToString + vbCrLf
                            Next recepient
                            For Each recepient In messaggioAperto.Headers.Bcc
                                s = s + Common.gsMsg_BCCSPazio & recepient.ToString + vbCrLf
                            Next recepient
                            ' The quoted date is the raw Date header text, not the local DateSent
                            ' used in the message view.
                            s = s + Common.gsMsg_DataEOraSpazio + messaggioAperto.Headers.Date.ToString + vbCrLf
                            s = s + Common.gsMsg_OggettoSpazio & messaggioAperto.Headers.Subject & vbCrLf
                            s = s + vbCrLf
                            Dim part As MessagePart = messaggioAperto.FindFirstPlainTextVersion()
                            If Not part Is Nothing Then
                                s = s + part.GetBodyAsText + vbCrLf
                            Else
                                Dim parts As List(Of MessagePart) = messaggioAperto.FindAllTextVersions
                                If parts.Count >= 1 Then
                                    s = s + parts(0).GetBodyAsText + vbCrLf
                                End If
                            End If
                            s = s + vbCrLf
                            Dim attachments As List(Of MessagePart) = messaggioAperto.FindAllAttachments()
                            Dim iNumberOfAttachments As Integer = 0
                            Dim allFilesNames() As String = Nothing
                            ' Attachments are extracted to the temp folder, reusing files already
                            ' there, attached to the new message and listed in the quoted block.
                            ' Their paths go to ComponiMessaggio as the existing attachments.
                            For Each attachment As MessagePart In attachments

                                Dim nomeFileAllegato = System.IO.Path.GetFileName(attachment.FileName)
                                Dim fullPath = System.IO.Path.Combine(Common.tempFolder, nomeFileAllegato)
                                If Not System.IO.File.Exists(fullPath) Then
                                    Dim fileInfo As New System.IO.FileInfo(fullPath)
                                    Try
                                        attachment.Save(fileInfo)
                                        Do While File.FileInUse(fullPath)
                                            Application.DoEvents()
                                            Threading.Thread.Sleep(100)
                                        Loop
                                    Catch ex As Exception

                                    End Try
                                End If
                                Dim alle As New System.Net.Mail.Attachment(fullPath)
                                messaggio.Attachments.Add(alle)
                                s = s & Common.gsMsg_AllegatoN & CStr(iNumberOfAttachments + 1) & ":" & nomeFileAllegato + vbCrLf
                                ReDim Preserve allFilesNames(iNumberOfAttachments)
                                allFilesNames(iNumberOfAttachments) = fullPath
                                iNumberOfAttachments += 1
                            Next
                            ' Two blank lines come first so the user types above the quoted block.
                            testo = vbCrLf + vbCrLf + s + testo
                            ' A forward starts with no recipients. ComponiMessaggio is called with
                            ' toForward True, which skips the subject and attachment questions and
                            ' keeps the "forward" subject prefix.
                            messaggio.To.Clear()
                            messaggio.CC.Clear()
                            messaggio.Bcc.Clear()
                            messaggio.Body = testo
                            messaggio.Subject = Common.gsMsg_InoltraSpazio & messaggio.Subject
                            ComponiMessaggio(True, messaggio, True, False, allFilesNames)
                        End If
                    End If
                Case Keys.R
                    If (CartellaCorrente = Common.CARTELLA_POSTA_RICEVUTE Or CartellaCorrente = Common.CARTELLA_ARCHIVIO_POSTA_RICEVUTE Or CartellaCorrente = Common.CARTELLA_ARCHIVIO_POSTA_RICEVUTE) Then
                        ' Modifiers are tested with bit masks, so Ctrl+R with other keys held
                        ' still replies. Shift selects reply-to-all.
                        If (e.Modifiers And Keys.Control) <> 0 Then
                            If (e.Modifiers And Keys.Shift) <> 0 Then
                                ' componi messaggio su risposta a tutti
                                Dim messaggio As New MailMessage
                                ' Reply-to-all keeps the original To, Cc and Bcc. ComponiMessaggio
                                ' in reply mode puts the original sender first and drops any
                                ' address equal to the account user name.
                                messaggio = messaggioAperto.ToMailMessage
                                Dim testo = messaggio.Body
                                Dim s As String = Common.gsMsg_MessaggioOriginale
                                Dim recepient As RfcMailAddress
                                recepient = messaggioAperto.Headers.From
                                s = s + Common.gsMsg_DaSpazio + recepient.ToString + vbCrLf
                                For Each recepient In messaggioAperto.Headers.To
                                    s = s + Common.gsMsg_ASPazio & recepient.ToString + vbCrLf
                                Next recepient
                                For Each recepient In messaggioAperto.Headers.Cc
                                    s = s + Common.gsMsg_CCSpazio & recepient.ToString + vbCrLf
                                Next recepient
                                For Each recepient In messaggioAperto.Headers.Bcc
                                    s = s + Common.gsMsg_BCCSPazio & recepient.ToString + vbCrLf
                                Next recepient
                                s = s + Common.gsMsg_DataEOraSpazio & messaggioAperto.Headers.Date.ToString + vbCrLf
                                s = s + Common.gsMsg_OggettoSpazio & messaggioAperto.Headers.Subject & vbCrLf
                                s = s + vbCrLf
                                Dim part As MessagePart = messaggioAperto.FindFirstPlainTextVersion()
                                If Not part Is Nothing Then
                                    s = s + part.GetBodyAsText + vbCrLf
                                Else
                                    Dim parts As List(Of MessagePart) = messaggioAperto.FindAllTextVersions
                                    If parts.Count >= 1 Then
                                        s = s + parts(0).GetBodyAsText + vbCrLf
                                    End If
                                End If
                                s = s + vbCrLf
                                Dim attachments As List(Of MessagePart) = messaggioAperto.FindAllAttachments()
                                ' In replies the attachments are only named in the quoted block,
                                ' numbered from 1; they are not attached and no paths are passed.
                                Dim iNumberOfAttachments As Integer = 1
                                For Each attachment As MessagePart In attachments
                                    s = s & Common.gsMsg_AllegatoN & CStr(iNumberOfAttachments) & ":" & attachment.FileName + vbCrLf
                                    iNumberOfAttachments += 1
                                Next

                                testo = vbCrLf + vbCrLf + s + testo
                                messaggio.Body = testo
                                messaggio.Subject = Common.gsMsg_RispostaSpazio & messaggio.Subject
                                ComponiMessaggio(True, messaggio, True, True, Nothing)
                            Else
                                ' componi messaggio su risposta al mittente
                                Dim messaggio As New MailMessage
                                ' Reply to the sender clears every recipient list, so
                                ' ComponiMessaggio in reply mode prefills only the original From
                                ' address.
                                messaggio = messaggioAperto.ToMailMessage
                                Dim testo = messaggio.Body
                                Dim s As String = Common.gsMsg_MessaggioOriginale
                                Dim recepient As RfcMailAddress
                                recepient = messaggioAperto.Headers.From
                                s = s + Common.gsMsg_DaSpazio + recepient.ToString + vbCrLf
                                For Each recepient In messaggioAperto.Headers.To
                                    s = s + Common.gsMsg_ASPazio & recepient.ToString + vbCrLf
                                Next recepient
                                For Each recepient In messaggioAperto.Headers.Cc
                                    s = s + Common.gsMsg_CCSpazio & recepient.ToString + vbCrLf
                                Next recepient
                                For Each recepient In messaggioAperto.Headers.Bcc
                                    s = s + Common.gsMsg_BCCSPazio & recepient.ToString + vbCrLf
                                Next recepient
                                s = s + Common.gsMsg_DataEOraSpazio & messaggioAperto.Headers.Date.ToString + vbCrLf
                                s = s + Common.gsMsg_OggettoSpazio & messaggioAperto.Headers.Subject & vbCrLf
                                s = s + vbCrLf
                                Dim part As MessagePart = messaggioAperto.FindFirstPlainTextVersion()
                                If Not part Is Nothing Then
                                    s = s + part.GetBodyAsText + vbCrLf
                                Else
                                    Dim parts As List(Of MessagePart) = messaggioAperto.FindAllTextVersions
                                    If parts.Count >= 1 Then
                                        s = s + parts(0).GetBodyAsText + vbCrLf
                                    End If
                                End If
                                s = s + vbCrLf
                                Dim attachments As List(Of MessagePart) = messaggioAperto.FindAllAttachments()
                                Dim iNumberOfAttachments As Integer = 1
                                For Each attachment As MessagePart In attachments
                                    s = s & Common.gsMsg_AllegatoN & CStr(iNumberOfAttachments) & ":" & attachment.FileName + vbCrLf
                                    iNumberOfAttachments += 1
                                Next

                                testo = vbCrLf + vbCrLf + s + testo
                                messaggio.To.Clear()
                                messaggio.CC.Clear()
                                messaggio.Bcc.Clear()
                                messaggio.Body = testo
                                messaggio.Subject = Common.gsMsg_RispostaSpazio & messaggio.Subject
                                ComponiMessaggio(True, messaggio, True, True, Nothing)
                            End If
                        End If
                    End If
                Case Keys.F2
                    ' Stops any reading first so the found text is not spoken over the current
                    ' reading.
                    StopAutoRead()
                    ' trova
                    Common.Trova(ContenutoMessaggio, stringaRicerca)


                Case Keys.F3
                    StopAutoRead()
                    ' trova successivo

                    Common.TrovaSuccessivo(ContenutoMessaggio, stringaRicerca)
                Case Keys.F5 ' speech start - auto read mode
                    ' Stops the running reading and pumps messages twice before starting again
                    ' from the caret.
                    StopAutoRead()
                    Application.DoEvents()
                    Application.DoEvents()
                    Common.LeggiDalCursoreAllaFine(Me, ContenutoMessaggio, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                    Application.DoEvents()
                Case Keys.F6
                    StopAutoRead()
                    Common.VaiAllaFrasePrecedente(ContenutoMessaggio)
                Case Keys.F7
                    StopAutoRead()
                    ' frase successiva
                    Common.VaiAllaFraseSuccessiva(ContenutoMessaggio)
                Case Keys.F1
                    ' help (vedo se metterlo)

                Case Keys.F4
                    ' help (vedo se metterlo)
                Case Keys.ControlKey
                    ' Pressing Ctrl alone works as a stop key for speech during auto read.
                    StopAutoRead()
                Case Keys.Menu
                    ' Stops any reading before the menu appears, then shows the menu again and
                    ' again until a choice exits the loop. Escape on the main menu leaves the
                    ' handler. Escape or the back entry on a submenu does nothing, which returns
                    ' to the main menu.
                    StopAutoRead()
                    While True

                        Dim me4 As New SelezionaStringaInLista
                        me4.sLabel = Common.gsMsg_SelezionaSpazio
                        iAppoggio = 0
                        ' preparo il menu per il modo pagina messaggio
                        If CartellaCorrente = Common.CARTELLA_POSTA_RICEVUTE Or CartellaCorrente = Common.CARTELLA_ARCHIVIO_POSTA_RICEVUTE Then
                            For Each sAppoggio In Common.Elenco_Menu_Email_Ricevuta_Messaggio
                                ReDim Preserve me4.stringhe(iAppoggio)
                                me4.stringhe(iAppoggio) = Common.Elenco_Menu_Email_Ricevuta_Messaggio(iAppoggio)
                                iAppoggio = iAppoggio + 1
                            Next
                        ElseIf CartellaCorrente = Common.CARTELLA_POSTA_INVIATE Or CartellaCorrente = Common.CARTELLA_ARCHIVIO_POSTA_INVIATE Then
                            For Each sAppoggio In Common.Elenco_Menu_Email_Inviata_Messaggio
                                ReDim Preserve me4.stringhe(iAppoggio)
                                me4.stringhe(iAppoggio) = Common.Elenco_Menu_Email_Inviata_Messaggio(iAppoggio)
                                iAppoggio = iAppoggio + 1
                            Next
                        ElseIf CartellaCorrente = Common.CARTELLA_POSTA_INUSCITA Then
                            For Each sAppoggio In Common.Elenco_Menu_Email_Inviata_Messaggio
                                ReDim Preserve me4.stringhe(iAppoggio)
                                me4.stringhe(iAppoggio) = Common.Elenco_Menu_Email_Inviata_Messaggio(iAppoggio)
                                iAppoggio = iAppoggio + 1
                            Next
                        ElseIf CartellaCorrente = Common.CARTELLA_POSTA_BOZZE Then
                            For Each sAppoggio In Common.Elenco_Menu_Email_Bozze_Messaggio
                                ReDim Preserve me4.stringhe(iAppoggio)
                                me4.stringhe(iAppoggio) = Common.Elenco_Menu_Email_Bozze_Messaggio(iAppoggio)
                                iAppoggio = iAppoggio + 1
                            Next
                        ElseIf CartellaCorrente = Common.CARTELLA_POSTA_ELIMINATA Then
                            For Each sAppoggio In Common.Elenco_Menu_Email_Eliminata_Messaggio
                                ReDim Preserve me4.stringhe(iAppoggio)
                                me4.stringhe(iAppoggio) = Common.Elenco_Menu_Email_Eliminata_Messaggio(iAppoggio)
                                iAppoggio = iAppoggio + 1
                            Next
                        End If
                        ' The link entry is added last and only when the opened message had at
                        ' least one matched link.
                        If Not elencoLinkNelMessaggio Is Nothing Then
                            If elencoLinkNelMessaggio.Count > 0 Then
                                ReDim Preserve me4.stringhe(iAppoggio)
                                me4.stringhe(iAppoggio) = Common.gsMenu_Link
                                iAppoggio = iAppoggio + 1
                            End If
                        End If
                        me4.ShowDialog()
                        If me4.escape Then
                            Exit Sub
                        End If
                        Dim sMenuSelezionato As String = me4.sResult
                        Dim me5 As New SelezionaStringaInLista

                        Select Case sMenuSelezionato
                            ' Returning to the message just gives the text control focus back.
                            Case Common.gsMenu_EmailMsgTornaAlMess
                                ContenutoMessaggio.Focus()
                                Exit While
                            Case Common.gsMenu_Modifica
                                me5.sLabel = Common.gsMsg_SelezionaSpazio
                                iAppoggio = 0
                                ' preparo il menu per la modifica
                                For Each sAppoggio In Common.Elenco_Menu_Messaggio_Modifica
                                    ReDim Preserve me5.stringhe(iAppoggio)
                                    me5.stringhe(iAppoggio) = Common.Elenco_Menu_Messaggio_Modifica(iAppoggio)
                                    iAppoggio = iAppoggio + 1
                                Next
                                me5.ShowDialog()
                                If me5.escape Then
                                Else
                                    Dim sscelta As String = me5.sResult
                                    Select Case sscelta
                                        Case Common.gsMenu_InizioSelezione
                                            ' inizio selezione
                                            inizioSelezione = Me.ContenutoMessaggio.SelectionStart
                                            Exit While
                                        Case Common.gsMenu_FineSelezione
                                            'fine selezione
                                            fineSelezione = Me.ContenutoMessaggio.SelectionStart
                                            Me.ContenutoMessaggio.Select(inizioSelezione, fineSelezione - inizioSelezione)
                                            Exit While
                                        Case Common.gsMenu_SelezionaTutto
                                            ' seleziona tutto
                                            Me.ContenutoMessaggio.SelectAll()
                                            Exit While
                                        Case Common.gsMenu_Copia
                                            'copia
                                            Me.ContenutoMessaggio.Copy()
                                            Exit While
                                        ' An empty Case for the back entry does nothing, so the
                                        ' loop shows the main menu again. Every other unmatched
                                        ' choice leaves it.
                                        Case Common.gsMenu_Indietro
                                        Case Else
                                            Exit While
                                    End Select
                                End If
                            Case Common.gsMenu_Vai
                                me5.sLabel = Common.gsMsg_SelezionaSpazio
                                iAppoggio = 0
                                ' preparo il menu per la navigazione
                                For Each sAppoggio In Common.Elenco_Menu_Messaggio_Vai
                                    ReDim Preserve me5.stringhe(iAppoggio)
                                    me5.stringhe(iAppoggio) = Common.Elenco_Menu_Messaggio_Vai(iAppoggio)
                                    iAppoggio = iAppoggio + 1
                                Next
                                me5.ShowDialog()
                                If me5.escape Then
                                Else
                                    Dim sscelta As String = me5.sResult
                                    Select Case sscelta
                                        Case Common.gsMenu_Trova
                                            ' trova
                                            Common.Trova(ContenutoMessaggio, stringaRicerca)
                                            Exit While
                                        Case Common.gsMenu_TrovaSuccessivo
                                            ' trova sucessivo
                                            Common.TrovaSuccessivo(ContenutoMessaggio, stringaRicerca)
                                            Exit While
                                        Case Common.gsMenu_FrasePrec
                                            ' frase precedente
                                            Common.VaiAllaFrasePrecedente(ContenutoMessaggio)
                                            Exit While
                                        Case Common.gsMenu_FraseSucc
                                            ' frase successiva
                                            Common.VaiAllaFraseSuccessiva(ContenutoMessaggio)
                                            Exit While
                                        Case Common.gsMenu_ParagrafoPrec
                                            ' paragrafo precedente

                                            Common.VaiAlParagrafoPrecedente()
                                            Exit While
                                        Case Common.gsMenu_ParagrafoSucc
                                            ' paragrafo successivo
                                            Common.VaiAlParagrafoSuccessivo()
                                            Exit While
                                        Case Common.gsMenu_PaginaPrec
                                            ' pagina precedente
                                            Common.VaiAllaPaginaPrecedente()
                                            Exit While
                                        Case Common.gsMenu_PaginaSucc
                                            ' pagina successiva
                                            Common.VaiAllaPaginaSuccessiva()
                                            Exit While
                                        Case Common.gsMenu_Indietro
                                        Case Else
                                            Exit While
                                    End Select
                                End If
                            Case Common.gsMenu_Leggi
                                me5.sLabel = Common.gsMsg_SelezionaSpazio
                                iAppoggio = 0
                                ' preparo il menu per la lettura
                                For Each sAppoggio In Common.Elenco_Menu_Messaggio_Leggi
                                    ReDim Preserve me5.stringhe(iAppoggio)
                                    me5.stringhe(iAppoggio) = Common.Elenco_Menu_Messaggio_Leggi(iAppoggio)
                                    iAppoggio = iAppoggio + 1
                                Next
                                me5.ShowDialog()
                                If Not me5.escape Then
                                    Dim sscelta As String = me5.sResult
                                    Select Case sscelta
                                        Case Common.gsMenu_LeggiTestoSel
                                            ' speech reading
                                            Common.LeggiIlTestoSelezionato(ContenutoMessaggio)
                                            Exit While
                                        Case Common.gsMenu_LeggiDaInizioAlCursore
                                            ' speech reading
                                            StopAutoRead()
                                            Application.DoEvents()
                                            Application.DoEvents()

                                            ' Reads from the start of the text up to the caret,
                                            ' using the same auto read fields as F5.
                                            Common.LeggiDallInizioAlCursore(Me, ContenutoMessaggio, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                            Application.DoEvents()
                                            Exit While
                                        Case Common.gsMenu_LeggiDaCursoreAllaFine
                                            StopAutoRead()
                                            Application.DoEvents()
                                            Application.DoEvents()
                                            Common.LeggiDalCursoreAllaFine(Me, ContenutoMessaggio, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                            Application.DoEvents()
                                            Exit While
                                        Case Common.gsMenu_LeggiFraseCorrente
                                            ' speech reading
                                            Common.LeggiFraseCorrente(ContenutoMessaggio)
                                            Exit While
                                        Case Common.gsMenu_Indietro
                                        Case Else
                                            Exit While
                                    End Select
                                End If
                            Case Common.gsMenu_EmailMsgSalvaAllegati
                                ' prendo l'elenco dei files allegati e li salvo localmente nella cartella giusta in base al tipo
                                Dim attachments As List(Of MessagePart) = messaggioAperto.FindAllAttachments()
                                Dim numAllegatiSalvati As Integer = 0
                                Dim erroreSalvataggio As Boolean = False
                                For Each attachment As MessagePart In attachments
                                    Dim sNomeFileAllegato = IO.Path.GetFileName(attachment.FileName)
                                    Dim sPathCompleto As String = ""

                                    If File.isAnAudioFileName(sNomeFileAllegato) Then
                                        sPathCompleto = IO.Path.Combine(Common.gsCartellaMusica, sNomeFileAllegato)
                                    ElseIf File.isAPictureFileName(sNomeFileAllegato) Then
                                        sPathCompleto = IO.Path.Combine(Common.gsCartellaImmagini, sNomeFileAllegato)
                                    Else
                                        sPathCompleto = IO.Path.Combine(Common.gsCartellaDocumenti, sNomeFileAllegato)
                                    End If
                                    Dim fileInfo As New System.IO.FileInfo(sPathCompleto)
                                    If fileInfo.Exists Then
                                        fileInfo.Delete()
                                    End If
                                    Try
                                        attachment.Save(fileInfo)
                                        ' The file is polled every 500 ms with no time limit until
                                        ' File.FileInUse reports it free.
                                        Do While File.FileInUse(sPathCompleto)
                                            Application.DoEvents()
                                            Threading.Thread.Sleep(500)
                                        Loop
                                    Catch ex As Exception
                                        erroreSalvataggio = True
                                    End Try
                                    ' The counter grows even when saving failed, but the error
                                    ' message takes priority. The report is error, then no
                                    ' attachments, then the number saved.
                                    numAllegatiSalvati += 1
                                Next
                                Dim Messaggio4 As New Messaggio
                                If erroreSalvataggio Then
                                    Messaggio4.sLabel = Common.gsMsg_ErroreSalvataggio
                                ElseIf numAllegatiSalvati = 0 Then
                                    Messaggio4.sLabel = Common.gsMsg_NoALlegati
                                Else
                                    Messaggio4.sLabel = Common.gsMsg_NumeroSpazio & CStr(numAllegatiSalvati) & Common.gsMsg_AllegatiSalvati
                                End If
                                Messaggio4.ShowDialog()
                                Exit While
                            Case Common.gsMenu_EmailMsgAggiungiAiContatti
                                ' The sender text is passed to the address book. The address book
                                ' file is written only when adding reports success.
                                Dim emailMittente As String = messaggioAperto.Headers.From.ToString
                                If Rubrica.NuovoNominativoRubricaDaEmail(Common.NOMEFILE_RUBRICA, emailMittente) Then
                                    Rubrica.SaveContacts2XMLFile(Common.NOMEFILE_RUBRICA)
                                End If
                                Exit While
                            Case Common.gsMenu_EmailMsgRispondiAlMittente
                                ' componi messaggio su risposta al mittente
                                Dim messaggio As New MailMessage
                                messaggio = messaggioAperto.ToMailMessage
                                Dim testo = messaggio.Body
                                Dim s As String = Common.gsMsg_MessaggioOriginale
                                Dim recepient As RfcMailAddress
                                recepient = messaggioAperto.Headers.From
                                s = s + Common.gsMsg_DaSpazio + recepient.ToString + vbCrLf
                                For Each recepient In messaggioAperto.Headers.To
                                    s = s + Common.gsMsg_ASPazio & recepient.ToString + vbCrLf
                                Next recepient
                                For Each recepient In messaggioAperto.Headers.Cc
                                    s = s + Common.gsMsg_CCSpazio & recepient.ToString + vbCrLf
                                Next recepient
                                For Each recepient In messaggioAperto.Headers.Bcc
                                    s = s + Common.gsMsg_BCCSPazio & recepient.ToString + vbCrLf
                                Next recepient
                                s = s + Common.gsMsg_DataEOraSpazio & messaggioAperto.Headers.Date.ToString + vbCrLf
                                s = s + Common.gsMsg_OggettoSpazio & messaggioAperto.Headers.Subject & vbCrLf
                                s = s + vbCrLf
                                Dim part As MessagePart = messaggioAperto.FindFirstPlainTextVersion()
                                If Not part Is Nothing Then
                                    s = s + part.GetBodyAsText + vbCrLf
                                Else
                                    Dim parts As List(Of MessagePart) = messaggioAperto.FindAllTextVersions
                                    If parts.Count >= 1 Then
                                        s = s + parts(0).GetBodyAsText + vbCrLf
                                    End If
                                End If
                                s = s + vbCrLf
                                Dim attachments As List(Of MessagePart) = messaggioAperto.FindAllAttachments()
                                Dim iNumberOfAttachments As Integer = 1
                                For Each attachment As MessagePart In attachments
                                    s = s & Common.gsMsg_AllegatoN & CStr(iNumberOfAttachments) & ":" & attachment.FileName + vbCrLf
                                    iNumberOfAttachments += 1
                                Next

                                testo = vbCrLf + vbCrLf + s + testo
                                messaggio.To.Clear()
                                messaggio.CC.Clear()
                                messaggio.Bcc.Clear()
                                messaggio.Body = testo
                                messaggio.Subject = Common.gsMsg_RispostaSpazio & messaggio.Subject
                                ComponiMessaggio(True, messaggio, True, True, Nothing)
                                Exit While
                            Case Common.gsMenu_EmailMsgRispondiATutti
                                ' componi messaggio su risposta a tutti
                                Dim messaggio As New MailMessage
                                messaggio = messaggioAperto.ToMailMessage
                                Dim testo = messaggio.Body
                                Dim s As String = Common.gsMsg_MessaggioOriginale
                                Dim recepient As RfcMailAddress
                                recepient = messaggioAperto.Headers.From
                                s = s + Common.gsMsg_DaSpazio + recepient.ToString + vbCrLf
                                For Each recepient In messaggioAperto.Headers.To
                                    s = s + Common.gsMsg_ASPazio & recepient.ToString + vbCrLf
                                Next recepient
                                For Each recepient In messaggioAperto.Headers.Cc
                                    s = s + Common.gsMsg_CCSpazio & recepient.ToString + vbCrLf
                                Next recepient
                                For Each recepient In messaggioAperto.Headers.Bcc
                                    s = s + Common.gsMsg_BCCSPazio & recepient.ToString + vbCrLf
                                Next recepient
                                s = s + Common.gsMsg_DataEOraSpazio & messaggioAperto.Headers.Date.ToString + vbCrLf
                                s = s + Common.gsMsg_OggettoSpazio & messaggioAperto.Headers.Subject & vbCrLf
                                s = s + vbCrLf
                                Dim part As MessagePart = messaggioAperto.FindFirstPlainTextVersion()
                                If Not part Is Nothing Then
                                    s = s + part.GetBodyAsText + vbCrLf
                                Else
                                    Dim parts As List(Of MessagePart) = messaggioAperto.FindAllTextVersions
                                    If parts.Count >= 1 Then
                                        s = s + parts(0).GetBodyAsText + vbCrLf
                                    End If
                                End If
                                s = s + vbCrLf
                                Dim attachments As List(Of MessagePart) = messaggioAperto.FindAllAttachments()
                                Dim iNumberOfAttachments As Integer = 1
                                For Each attachment As MessagePart In attachments
                                    s = s & Common.gsMsg_AllegatoN & CStr(iNumberOfAttachments) & ":" & attachment.FileName + vbCrLf
                                    iNumberOfAttachments += 1
                                Next

                                testo = vbCrLf + vbCrLf + s + testo

                                messaggio.Body = testo
                                messaggio.Subject = Common.gsMsg_RispostaSpazio & messaggio.Subject
                                ComponiMessaggio(True, messaggio, True, True, Nothing)
                                Exit While
                            Case Common.gsMenu_EmailMsgInoltraMess
                                ' componi messaggio di inoltro
                                Dim messaggio As New MailMessage
                                messaggio = messaggioAperto.ToMailMessage
                                Dim testo = messaggio.Body
                                Dim s As String = Common.gsMsg_MessaggioOriginale
                                Dim recepient As RfcMailAddress
                                recepient = messaggioAperto.Headers.From
                                s = s + Common.gsMsg_DaSpazio + recepient.ToString + vbCrLf
                                For Each recepient In messaggioAperto.Headers.To
                                    s = s + Common.gsMsg_ASPazio & recepient.ToString + vbCrLf
                                Next recepient
                                For Each recepient In messaggioAperto.Headers.Cc
                                    s = s + Common.gsMsg_CCSpazio & recepient.ToString + vbCrLf
                                Next recepient
                                For Each recepient In messaggioAperto.Headers.Bcc
                                    s = s + Common.gsMsg_BCCSPazio & recepient.ToString + vbCrLf
                                Next recepient
                                s = s + Common.gsMsg_DataEOraSpazio & messaggioAperto.Headers.Date.ToString + vbCrLf
                                s = s + Common.gsMsg_OggettoSpazio & messaggioAperto.Headers.Subject & vbCrLf
                                s = s + vbCrLf
                                Dim part As MessagePart = messaggioAperto.FindFirstPlainTextVersion()
                                If Not part Is Nothing Then
                                    s = s + part.GetBodyAsText + vbCrLf
                                Else
                                    Dim parts As List(Of MessagePart) = messaggioAperto.FindAllTextVersions
                                    If parts.Count >= 1 Then
                                        s = s + parts(0).GetBodyAsText + vbCrLf
                                    End If
                                End If
                                s = s + vbCrLf
                                Dim attachments As List(Of MessagePart) = messaggioAperto.FindAllAttachments()
                                Dim iNumberOfAttachments As Integer = 0
                                Dim allFilesNames() As String = Nothing
                                For Each attachment As MessagePart In attachments

                                    Dim nomeFileAllegato = System.IO.Path.GetFileName(attachment.FileName)
                                    Dim fullPath = System.IO.Path.Combine(Common.tempFolder, nomeFileAllegato)
                                    If Not System.IO.File.Exists(fullPath) Then
                                        Dim fileInfo As New System.IO.FileInfo(fullPath)
                                        Try
                                            attachment.Save(fileInfo)
                                            Do While File.FileInUse(fullPath)
                                                Application.DoEvents()
                                                Threading.Thread.Sleep(100)
                                            Loop
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    Dim alle As New System.Net.Mail.Attachment(fullPath)
                                    messaggio.Attachments.Add(alle)
                                    s = s & Common.gsMsg_AllegatoN & CStr(iNumberOfAttachments + 1) & ":" & nomeFileAllegato + vbCrLf
                                    ReDim Preserve allFilesNames(iNumberOfAttachments)
                                    allFilesNames(iNumberOfAttachments) = fullPath
                                    iNumberOfAttachments += 1
                                Next

                                testo = vbCrLf + vbCrLf + s + testo
                                messaggio.To.Clear()
                                messaggio.CC.Clear()
                                messaggio.Bcc.Clear()
                                messaggio.Body = testo
                                messaggio.Subject = Common.gsMsg_InoltraSpazio & messaggio.Subject
                                ComponiMessaggio(True, messaggio, True, False, allFilesNames)
                                Exit While
                            Case Common.gsMenu_EmailMsgEliminaMess
                                'sposto il file dalla posta ricevuta alla posta eliminata
                                Dim sNomeFileNoArchivia = File.GetFileName(NomeFileMessaggioAperto)
                                Dim sPathEliminata As String = Common.CARTELLA_POSTA_ELIMINATA & "\" & sNomeFileNoArchivia & ".eml"
                                If System.IO.File.Exists(sPathEliminata) Then System.IO.File.Delete(sPathEliminata)
                                Dim iStepResume = 0
                                Do While File.FileInUse(sPathEliminata)
                                    Application.DoEvents()
                                    System.Threading.Thread.Sleep(100)
                                    iStepResume = iStepResume + 100
                                    If iStepResume > 5000 Then
                                        Exit Do
                                    End If
                                Loop
                                If System.IO.File.Exists(NomeFileMessaggioAperto) Then
                                    System.IO.File.Move(NomeFileMessaggioAperto, sPathEliminata)
                                End If

                                ' Removes the opened index from the ListBox and all parallel
                                ' lists. With nothing left the form closes. Otherwise the same
                                ' index is selected again, or one less when the removed item was
                                ' last; for example, with 3 items, deleting index 2 leaves 2 items
                                ' and selects index 1.
                                DeleteMessagesFromList(indiceMessaggioAperto)
                                ContenutoMessaggio.Visible = False
                                MailMessages.Visible = True
                                If NumMessaggi = 0 Then
                                    Dim me1 As New Messaggio
                                    me1.sLabel = Common.gsMsg_NoMess
                                    me1.ShowDialog()
                                    Me.Close()
                                Else
                                    MailMessages.Focus()
                                    If indiceMessaggioAperto >= 0 And indiceMessaggioAperto <= MailMessages.Items.Count - 1 Then
                                        MailMessages.SetSelected(indiceMessaggioAperto, True)
                                    Else
                                        indiceMessaggioAperto = indiceMessaggioAperto - 1
                                        If indiceMessaggioAperto >= 0 And indiceMessaggioAperto <= MailMessages.Items.Count - 1 Then
                                            MailMessages.SetSelected(indiceMessaggioAperto, True)
                                        End If
                                    End If
                                End If
                                Exit While
                            Case Common.gsMenu_EmailMsgEliminaDelTuttoMess
                                ' cancello definitivamente il file del messaggio
                                Dim sNomeFileNoArchivia = File.GetFileName(NomeFileMessaggioAperto)
                                If System.IO.File.Exists(NomeFileMessaggioAperto) Then
                                    System.IO.File.Delete(NomeFileMessaggioAperto)
                                End If
                                Dim iStepResume = 0
                                Do While File.FileInUse(NomeFileMessaggioAperto)
                                    Application.DoEvents()
                                    System.Threading.Thread.Sleep(100)
                                    iStepResume = iStepResume + 100
                                    If iStepResume > 5000 Then
                                        Exit Do
                                    End If
                                Loop
                                DeleteMessagesFromList(indiceMessaggioAperto)
                                ContenutoMessaggio.Visible = False
                                MailMessages.Visible = True
                                If NumMessaggi = 0 Then
                                    Dim me1 As New Messaggio
                                    me1.sLabel = Common.gsMsg_NoMess
                                    me1.ShowDialog()
                                    Me.Close()
                                    Exit While
                                Else
                                    MailMessages.Focus()
                                    If indiceMessaggioAperto >= 0 And indiceMessaggioAperto <= MailMessages.Items.Count - 1 Then
                                        MailMessages.SetSelected(indiceMessaggioAperto, True)
                                    Else
                                        indiceMessaggioAperto = indiceMessaggioAperto - 1
                                        If indiceMessaggioAperto >= 0 And indiceMessaggioAperto <= MailMessages.Items.Count - 1 Then
                                            MailMessages.SetSelected(indiceMessaggioAperto, True)
                                        End If
                                    End If
                                End If
                                Exit While
                            Case Common.gsMenu_EmailMsgChiudiMess
                                ' Closing the message clears the text and returns to the list,
                                ' restoring the selection with the usual index fallback.
                                ContenutoMessaggio.Clear()
                                ContenutoMessaggio.Visible = False
                                MailMessages.Visible = True
                                MailMessages.Focus()
                                ' selezione nella lista dei messaggi
                                If Not MailMessages Is Nothing Then
                                    If MailMessages.Items.Count > 0 Then
                                        If indiceMessaggioSelezionatoInLista >= 0 And indiceMessaggioSelezionatoInLista < MailMessages.Items.Count Then
                                            MailMessages.SetSelected(indiceMessaggioSelezionatoInLista, True)
                                        Else
                                            indiceMessaggioSelezionatoInLista = indiceMessaggioSelezionatoInLista - 1
                                            If indiceMessaggioSelezionatoInLista >= 0 And indiceMessaggioSelezionatoInLista < MailMessages.Items.Count Then
                                                MailMessages.SetSelected(indiceMessaggioSelezionatoInLista, True)
                                            Else
                                                MailMessages.SetSelected(0, True)
                                            End If
                                        End If
                                    End If
                                End If
                                Exit While
                            Case Common.gsMenu_Link
                                ' Apri il link nella parte
                                Dim sHREF As String = ""
                                Dim ind As Integer = 0
                                Dim meConfirmToOpen As SiNo
                                Dim me2 As SelezionaStringaInLista

                                me2 = New SelezionaStringaInLista
                                me2.sLabel = Common.gsMsg_SelLink
                                ind = 0
                                ' Each link is listed by its text, or by its address when the text
                                ' is blank. The picked index maps straight back to
                                ' elencoLinkNelMessaggio.
                                For Each el As Object In elencoLinkNelMessaggio
                                    ' per ogni link inserisco nella listbox il testo che lo descrive
                                    Dim el1 As LINK = CType(el, LINK)
                                    sAppoggio = el1.sTesto
                                    If sAppoggio.Trim = "" Then
                                        sAppoggio = el1.sIndirizzo
                                    End If
                                    ReDim Preserve me2.stringhe(ind)
                                    me2.stringhe(ind) = sAppoggio
                                    ind = ind + 1
                                Next
                                Dim iIndexLink As Integer = -1
                                me2.ShowDialog()
                                If Not me2.escape Then
                                    iIndexLink = me2.iResult
                                    sHREF = CType(elencoLinkNelMessaggio.Item(iIndexLink), LINK).sIndirizzo
                                    Dim sTestoLink As String = CType(elencoLinkNelMessaggio.Item(iIndexLink), LINK).sTesto
                                    meConfirmToOpen = New SiNo
                                    meConfirmToOpen.sLabel = "Aprire il link " & sTestoLink
                                    meConfirmToOpen.defaultOption = False
                                    meConfirmToOpen.ShowDialog()
                                    ' Escape or "No" on the confirmation goes back to the main
                                    ' menu without opening anything.
                                    If meConfirmToOpen.escape Or meConfirmToOpen.sResult = Common.gsMsg_No Then
                                        Continue While
                                    End If
                                    Dim htmlMessage As New Messaggio
                                    Dim Err As System.Net.HttpStatusCode
                                    ' Common.UrlIsValid's result picks the action. 0 opens the
                                    ' address in the browser form, 1 to 3 show a message (download
                                    ' not allowed, server status, bad syntax), and 4 treats the
                                    ' link as a mail address. Any other value leaves the menu
                                    ' loop. After codes 0 to 4 the menu comes back.
                                    Dim iRisultatoVerificaUrl As Integer = Common.UrlIsValid(sHREF, Err)
                                    If iRisultatoVerificaUrl = 0 Then
                                        Dim WebBrowserFree1 = New WindowsApplication1.WebBrowserFree
                                        WebBrowserFree1.urlWebSiteToLoad = sHREF
                                        WebBrowserFree1.ShowDialog()
                                        WebBrowserFree1.Dispose()
                                    ElseIf iRisultatoVerificaUrl = 1 Then
                                        htmlMessage.sLabel = Common.gsmsg_DownloadFileNonConsentito & Common.gsMsg_SpazioPremiInvio
                                        htmlMessage.ShowDialog()
                                    ElseIf iRisultatoVerificaUrl = 2 Then
                                        htmlMessage.sLabel = Common.gsmsg_RispostaDelServer & " " & Err.ToString & Common.gsMsg_PuntoSpazioPremiInvio
                                        htmlMessage.ShowDialog()
                                    ElseIf iRisultatoVerificaUrl = 3 Then
                                        htmlMessage.sLabel = sHREF & " " & Common.gsMsg_SintassiErrata
                                        htmlMessage.ShowDialog()
                                    ElseIf iRisultatoVerificaUrl = 4 Then
                                        'scrivi a
                                        Dim me10 As New SiNo
                                        me10.sLabel = "Vuoi scrivere a " & sTestoLink & "?"
                                        me10.defaultOption = False
                                        me10.ShowDialog()
                                        If Not (me10.escape Or me10.sResult = Common.gsMsg_No) Then
                                            ' A new EMail form is created only to run its compose
                                            ' flow for the address taken from the link. It is
                                            ' never shown and is disposed afterwards. Both flags
                                            ' are False, so none of its reply or forward cleanup
                                            ' touches its own controls.
                                            Dim email1 = New EMail
                                            Dim messaggio As New MailMessage
                                            Dim sEmailAddress = Common.GetEmailAddressFromHRef(sHREF)
                                            messaggio.To.Add(sEmailAddress)
                                            email1.ComponiMessaggio(False, messaggio, False, False, Nothing)
                                            email1.Dispose()
                                        End If
                                    Else
                                        Exit While
                                    End If
                                End If
                            Case Else
                                Exit While
                        End Select

                    End While
            End Select
        Catch ex As Exception
            ' Any failure in a shortcut or menu command is reported with the exception text and
            ' the message view stays open.
            Dim me1 As New Messaggio
            me1.sLabel = Common.gsMsg_ErroreSpazio & ex.Message
            me1.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' After each key release the braille line is refreshed with the caret's screen row. A changed
    ''' selection is spoken with the "selected" label. Otherwise Home and End announce the start or
    ''' end of the line or message, Left and Right speak the character (or the word with Ctrl), and
    ''' everything else falls back to reading the line, which speaks only when the caret has moved
    ''' to a different line.
    ''' </summary>
    Private Sub ContenutoMessaggio_KeyUp(sender As Object, e As KeyEventArgs) Handles ContenutoMessaggio.KeyUp
        Dim iCurrentVideoChar As Integer = ContenutoMessaggio.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = ContenutoMessaggio.GetLineFromCharIndex(iCurrentVideoChar)
        Dim sLineBS As String = ""
        Dim iLineBS_limit1 As Integer = 0
        Dim iLineBS_limit2 As Integer = -1
        Dim iLineBS_limit3 As Integer = -1
        Common.getCurrentTesto1RowAtScreen(ContenutoMessaggio, iCurrentVideoChar, iCurrentVideoLine, sLineBS, iLineBS_limit1, iLineBS_limit2, iLineBS_limit3)
        Braille.BrailleOutString(sLineBS, Len(sLineBS), True, iLineBS_limit1, iLineBS_limit2 - iCurrentVideoChar, iLineBS_limit3 - iCurrentVideoChar)
        sSelectedText = ContenutoMessaggio.SelectedText.ToString

        ' Clearing a selection updates the stored value but speaks nothing.
        If sSelectedText <> sSelectedTextOld Then
            sSelectedTextOld = sSelectedText
            If sSelectedText <> "" Then
                Speech.SayString(sSelectedText & Common.gsMsg_SpazioSelezionato, 1)
            End If
            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
            End If
        Else
            Dim bLeggiRiga As Boolean = False
            Select Case e.KeyCode
                Case Keys.Home
                    ' Ctrl and Shift are read from Control.ModifierKeys at release time, not from
                    ' the event, so they reflect what is still held down.
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            bLeggiRiga = True
                        Else
                            Speech.SayString(Common.gsMsg_InizioMessaggio, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            bLeggiRiga = True
                        Else
                            Speech.SayString(Common.gsMsg_InizioRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If
                Case Keys.End
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            bLeggiRiga = True
                        Else
                            Speech.SayString(Common.gsMsg_FineMessaggio, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            bLeggiRiga = True
                        Else
                            Speech.SayString(Common.gsMsg_FineRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If
                Case Keys.Left, Keys.Right
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            bLeggiRiga = True
                        Else
                            ' An empty word, as on whitespace, falls back to reading the line.
                            Dim sLineSpeech As String = Common.GetParolaCorrente(ContenutoMessaggio)
                            If sLineSpeech = "" Then
                                bLeggiRiga = True
                                Exit Select
                            End If
                            Speech.SayString(sLineSpeech, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If

                    Else
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            bLeggiRiga = True
                        Else
                            ' The character at the caret is spoken. At the very end of the text
                            ' there is none, so the line is read instead.
                            If Me.ContenutoMessaggio.SelectionStart < Me.ContenutoMessaggio.TextLength Then
                                Speech.SayCar(Me.ContenutoMessaggio.Text.Chars(Me.ContenutoMessaggio.SelectionStart))
                                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                    iCurrentVideoLineOld = iCurrentVideoLine
                                End If
                            Else
                                bLeggiRiga = True
                            End If
                        End If

                    End If
                Case Else
                    bLeggiRiga = True
            End Select
            If bLeggiRiga Then
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine
                    ' A line that is empty or only a CR or LF is announced with the empty-line
                    ' message instead of being spoken as blank.
                    If sLineBS = "" Or sLineBS = vbCr Or Trim(sLineBS) = Chr(32) Or sLineBS = vbLf Then
                        Speech.SayString(Common.gsMsg_RigaVuota, 1)
                    Else
                        Speech.SayString(sLineBS, 1)
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Collects everything for an outgoing message through dialogs and then sends it or saves it as
    ''' a draft. It picks an account, prefills recipients and attachments from messaggio and the
    ''' path array, asks for more recipients, the subject and attachments, and opens the body
    ''' editor. Editor result 0 cancels, 1 sends, 2 saves a draft, and anything else stops. A send
    ''' that fails with code 1 to 3 starts the whole loop again from the original messaggio.
    ''' </summary>
    Public Sub ComponiMessaggio(ByVal fromDraft As Boolean, ByVal messaggio As MailMessage, ByVal toForward As Boolean, ByVal toReply As Boolean, ByVal nomeFileCompletiAllegati() As String)
        ' in base alla definizione degli account email scelgo quale account usare
        ' Ma qui scelgo quale account usare per la spedizione
        ' e come mittente
        Common.LoadRecipientsFromFile()
        Dim account As New EMAIL_ACCOUNT
        Dim messaggio1 As New Messaggio
        ' With no account defined nothing can be sent, so the user is told and the method returns.
        If Not Common.Account1Definito() And Not Common.Account2Definito() And Not Common.AccountWLDefinito() Then
            messaggio1.sLabel = Common.gsMsg_NoAccountDef
            messaggio1.ShowDialog()
            Exit Sub
        End If
        ' With exactly one account defined it is loaded directly. With two or three, the Else
        ' branch lists the defined ones and loads the chosen file; Escape cancels.
        If Common.Account1Definito() And Not Common.Account2Definito() And Not Common.AccountWLDefinito() Then
            ' carico account 1
            Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNT1)
        ElseIf Not Common.Account1Definito() And Common.Account2Definito() And Not Common.AccountWLDefinito() Then
            ' carico account 2
            Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNT2)
        ElseIf Not Common.Account1Definito() And Not Common.Account2Definito() And Common.AccountWLDefinito() Then
            ' carico account wl
            Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNTWL)
        Else
            Dim me7 As New SelezionaStringaInLista
            me7.sLabel = Common.gsMsg_SelAccount
            Dim iArg As Integer = 0
            If Common.Account1Definito() Then
                ReDim Preserve me7.stringhe(iArg)
                me7.stringhe(iArg) = Common.gsMsg_Account1
                iArg = iArg + 1
            End If
            If Common.Account2Definito() Then
                ReDim Preserve me7.stringhe(iArg)
                me7.stringhe(iArg) = Common.gsMsg_Account2
                iArg = iArg + 1
            End If
            If Common.AccountWLDefinito() Then
                ReDim Preserve me7.stringhe(iArg)
                me7.stringhe(iArg) = Common.gsMsg_AccountWL
                iArg = iArg + 1
            End If
            me7.ShowDialog()
            If me7.escape Then
                Exit Sub
            End If
            Dim sRisultato As String = me7.sResult
            If sRisultato = Common.gsMsg_Account1 Then
                Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNT1)
            ElseIf sRisultato = Common.gsMsg_Account2 Then
                Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNT2)
            ElseIf sRisultato = Common.gsMsg_AccountWL Then
                Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNTWL)
            End If
        End If
        'definizione destinatario principale, secondario e nascosto
        Dim iResult As Integer
        Dim iMaxNumRecips As Integer
        Dim arrRecipientsTo() As String
        Dim iMaxNumRecipsCc As Integer
        Dim arrRecipientsCc() As String
        Dim iMaxNumRecipsBcc As Integer
        Dim arrRecipientsBcc() As String
        Dim iInd As Integer
        Dim iMaxNumAttachments As Integer
        Dim arrAttachments() As String
        Dim sObject As String
        Dim sBody As String
        Dim me2 As EditorCorpoMessaggio
        ' Each pass rebuilds the recipient, attachment, subject and body values from the messaggio
        ' argument, so recipients added in dialogs during a failed attempt must be entered again.
        While True


            'DESTINATARIO PRINCIPALE
            iMaxNumRecips = 0
            arrRecipientsTo = Nothing
            iInd = 0
            ' A reply puts the original sender first, then the original To addresses. The
            ' own-address filter compares each address's full ToString text, in lower case, with
            ' the account user name, which can match only an address written without a display
            ' name.
            If toReply Then
                ' destinatario di testatina
                If Not messaggio.From Is Nothing Then
                    ReDim Preserve arrRecipientsTo(iMaxNumRecips)
                    arrRecipientsTo(iMaxNumRecips) = messaggio.From.ToString
                    iMaxNumRecips = iMaxNumRecips + 1
                    iInd += 1
                End If
                If Not messaggio.To Is Nothing Then
                    iInd = 0
                    ' iInd runs alongside the For Each so the same address is read by index from
                    ' messaggio.To.
                    For Each rInfo As MailAddress In messaggio.To
                        ' Recipient text is of the form:
                        ' "Name" <email@address.com>
                        If Not rInfo Is Nothing Then
                            If rInfo.ToString.ToLower <> account.UserName.ToLower Then
                                ReDim Preserve arrRecipientsTo(iMaxNumRecips)
                                arrRecipientsTo(iMaxNumRecips) = messaggio.To(iInd).ToString
                                iMaxNumRecips = iMaxNumRecips + 1
                            End If
                        End If
                        iInd += 1
                    Next
                End If
            ElseIf Not messaggio.To Is Nothing Then
                iInd = 0
                For Each rInfo As MailAddress In messaggio.To
                    If Not rInfo Is Nothing Then
                        ReDim Preserve arrRecipientsTo(iMaxNumRecips)
                        arrRecipientsTo(iMaxNumRecips) = messaggio.To(iInd).ToString
                        iMaxNumRecips = iMaxNumRecips + 1
                    End If
                    iInd += 1
                Next
            End If
            ' destinatario in copia per conoscenza CC
            iMaxNumRecipsCc = 0
            arrRecipientsCc = Nothing
            ' Cc and Bcc are filtered against the user's own address in every mode, not only for
            ' replies.
            If Not messaggio.CC Is Nothing Then
                iInd = 0
                For Each rInfo As MailAddress In messaggio.CC
                    ' Recipient text is of the form:
                    ' "Name" <email@address.com>
                    If Not rInfo Is Nothing Then
                        If rInfo.ToString.ToLower <> account.UserName.ToLower Then
                            ReDim Preserve arrRecipientsCc(iMaxNumRecipsCc)
                            arrRecipientsCc(iMaxNumRecipsCc) = messaggio.CC(iInd).ToString
                            iMaxNumRecipsCc = iMaxNumRecipsCc + 1
                        End If
                    End If
                    iInd += 1
                Next
            End If
            ' destinatario in conoscenza nascosta BCC
            iMaxNumRecipsBcc = 0
            arrRecipientsBcc = Nothing
            If Not messaggio.Bcc Is Nothing Then
                iInd = 0
                For Each rInfo As MailAddress In messaggio.Bcc
                    ' Recipient text is of the form:
                    ' "Name" <email@address.com>
                    If Not rInfo Is Nothing Then
                        If rInfo.ToString.ToLower <> account.UserName.ToLower Then
                            ReDim Preserve arrRecipientsBcc(iMaxNumRecipsBcc)
                            arrRecipientsBcc(iMaxNumRecipsBcc) = messaggio.Bcc(iInd).ToString
                            iMaxNumRecipsBcc = iMaxNumRecipsBcc + 1
                        End If
                    End If
                    iInd += 1
                Next
            End If

            ' gestione degli allegati
            iMaxNumAttachments = 0
            arrAttachments = Nothing
            ' Attachments passed in, from a draft or a forward, start the attachment list in their
            ' original order.
            If Not nomeFileCompletiAllegati Is Nothing Then
                For iInd = 0 To nomeFileCompletiAllegati.Count - 1
                    ReDim Preserve arrAttachments(iMaxNumAttachments)
                    arrAttachments(iMaxNumAttachments) = nomeFileCompletiAllegati(iInd)
                    iMaxNumAttachments = iMaxNumAttachments + 1
                Next
            End If


            'oggetto e testo del messaggio
            sObject = ""
            If Not messaggio.Subject Is Nothing Then
                sObject = messaggio.Subject
            End If

            sBody = ""
            If Not messaggio.Body Is Nothing Then
                sBody = messaggio.Body
            End If
            Dim sCurrentRecipient As String = ""
            Dim me6 As New SiNo
            ' The primary recipient is asked for only when none were prefilled. After the first
            ' pass the flag is set True, so answering "yes" to "another primary recipient?" always
            ' shows the prompt.
            Dim bChiediDestPrinc As Boolean = (iMaxNumRecips = 0)
            While True
                If bChiediDestPrinc Then
                    ' Item 0 opens the address book, item 1 asks for a typed address, and any
                    ' higher index is a recently used recipient. Escape here abandons the whole
                    ' compose.
                    Dim me4 As New SelezionaStringaInLista
                    me4.sLabel = Common.gsMsg_DestPrinc
                    ReDim Preserve me4.stringhe(1)
                    me4.stringhe(0) = Common.gsMsg_SelDaRubrica
                    me4.stringhe(1) = Common.gsMsg_AggiungiMan
                    Dim iIndLista As Integer = 2
                    For Each item As String In Common.ListaEmailDestinatari
                        ReDim Preserve me4.stringhe(iIndLista)
                        me4.stringhe(iIndLista) = item
                        iIndLista += 1
                    Next
                    me4.ShowDialog()
                    If me4.escape Then
                        Exit Sub
                    End If
                    iResult = me4.iResult
                    If iResult = 0 Then
                        ' rubrica
                        sCurrentRecipient = Rubrica.RichiediEmailDaRubrica(Common.NOMEFILE_RUBRICA)
                    ElseIf iResult = 1 Then
                        'scrivi
                        Dim me8 As New WinlucyRichiediStringa(Common.gsMsg_InserisciEmail, "", WinlucyRichiediStringa.InputType.Email)
                        me8.Text = Common.gsMsg_InserisciEmail
                        me8.ShowDialog()
                        ' Cancelling the typed address returns to the recipient prompt rather than
                        ' leaving.
                        If me8.DialogResult = DialogResult.Cancel Then
                            Continue While
                        Else
                            sCurrentRecipient = me8.Value
                        End If

                    Else
                        sCurrentRecipient = me4.sResult

                    End If
                    ' An address is added only when it is non-empty and passes
                    ' Common.EmailValidation. Otherwise an error is shown and the prompt comes
                    ' back.
                    If sCurrentRecipient <> "" Then
                        If Common.EmailValidation(sCurrentRecipient) Then
                            ReDim Preserve arrRecipientsTo(iMaxNumRecips)
                            arrRecipientsTo(iMaxNumRecips) = sCurrentRecipient
                            iMaxNumRecips = iMaxNumRecips + 1
                        Else
                            messaggio1.sLabel = Common.gsMsg_EmailNonValida
                            messaggio1.ShowDialog()
                            Continue While
                        End If
                    Else
                        messaggio1.sLabel = Common.gsMsg_StringaVuotaNonValida
                        messaggio1.ShowDialog()
                        Continue While
                    End If
                End If
                bChiediDestPrinc = True
                ' Simplified mode stops after the primary recipient: no further primary, Cc or Bcc
                ' questions.
                If Common.gModalitaPostaElettronicaSemplificata Then
                    Exit While
                End If
                'altro destinatario principale
                me6.sLabel = Common.gsMsg_AltroDestPrinc
                me6.defaultOption = False
                me6.ShowDialog()
                ' "Yes" (not Escape and not "No") loops back to ask for one more primary
                ' recipient.
                If Not (me6.escape Or me6.sResult = Common.gsMsg_No) Then
                    Continue While
                End If
                'destinatario secondario
                me6.sLabel = Common.gsMsg_InsDestSec
                me6.defaultOption = False
                me6.ShowDialog()
                ' The empty Then branch means "No" or Escape skips Cc entirely.
                If me6.escape Or me6.sResult = Common.gsMsg_No Then
                Else
                    ' Cc addresses are added one by one until Escape, a cancelled typed address,
                    ' or "No" to "another?". Invalid or empty entries prompt again without
                    ' leaving.
                    While True


                        Dim me3 As New SelezionaStringaInLista
                        me3.sLabel = Common.gsMsg_DestSec
                        ReDim Preserve me3.stringhe(1)
                        me3.stringhe(0) = Common.gsMsg_SelDaRubrica
                        me3.stringhe(1) = Common.gsMsg_AggiungiMan
                        Dim iInd0 As Integer = 2
                        For Each item As String In Common.ListaEmailDestinatari
                            ReDim Preserve me3.stringhe(iInd0)
                            me3.stringhe(iInd0) = item
                            iInd0 += 1
                        Next
                        me3.ShowDialog()
                        If me3.escape Then
                            Exit While
                        End If
                        iResult = me3.iResult
                        If iResult = 0 Then
                            ' rubrica
                            sCurrentRecipient = Rubrica.RichiediEmailDaRubrica(Common.NOMEFILE_RUBRICA)
                        ElseIf iResult = 1 Then
                            'scrivi
                            Dim me8 As New WinlucyRichiediStringa(Common.gsMsg_InserisciEmail, "", WinlucyRichiediStringa.InputType.Email)
                            me8.Text = Common.gsMsg_InserisciEmail
                            me8.ShowDialog()
                            If me8.DialogResult = DialogResult.Cancel Then
                                Exit While
                            Else
                                sCurrentRecipient = me8.Value
                            End If

                        Else
                            sCurrentRecipient = me3.sResult
                        End If

                        If sCurrentRecipient <> "" Then
                            If Common.EmailValidation(sCurrentRecipient) Then
                                ReDim Preserve arrRecipientsCc(iMaxNumRecipsCc)
                                arrRecipientsCc(iMaxNumRecipsCc) = sCurrentRecipient
                                iMaxNumRecipsCc = iMaxNumRecipsCc + 1
                            Else
                                messaggio1.sLabel = Common.gsMsg_EmailNonValida
                                messaggio1.ShowDialog()
                                Continue While
                            End If
                        Else
                            messaggio1.sLabel = Common.gsMsg_StringaVuotaNonValida
                            messaggio1.ShowDialog()
                            Continue While
                        End If

                        me6.sLabel = Common.gsMsg_AltroDestSec
                        me6.defaultOption = False
                        me6.ShowDialog()
                        If me6.escape Or me6.sResult = Common.gsMsg_No Then
                            Exit While
                        End If
                    End While
                End If
                'destinatario segreto

                me6.sLabel = Common.gsMsg_InsDestNasc
                me6.defaultOption = False
                me6.ShowDialog()
                If me6.escape Or me6.sResult = Common.gsMsg_No Then
                Else
                    While True
                        Dim me3 As New SelezionaStringaInLista
                        me3.sLabel = Common.gsMsg_DestNasc
                        ReDim Preserve me3.stringhe(1)
                        me3.stringhe(0) = Common.gsMsg_SelDaRubrica
                        me3.stringhe(1) = Common.gsMsg_AggiungiMan
                        Dim iind0 = 2
                        For Each item As String In Common.ListaEmailDestinatari
                            ReDim Preserve me3.stringhe(iind0)
                            me3.stringhe(iind0) = item
                            iind0 = iind0 + 1
                        Next
                        me3.ShowDialog()
                        If me3.escape Then
                            Exit While
                        Else
                            iResult = me3.iResult
                            If iResult = 0 Then
                                ' rubrica
                                sCurrentRecipient = Rubrica.RichiediEmailDaRubrica(Common.NOMEFILE_RUBRICA)
                            ElseIf iResult = 1 Then
                                'scrivi
                                Dim me8 As New WinlucyRichiediStringa(Common.gsMsg_InserisciEmail, "", WinlucyRichiediStringa.InputType.Email)
                                me8.Text = Common.gsMsg_InserisciEmail
                                me8.ShowDialog()
                                If me8.DialogResult = DialogResult.Cancel Then
                                    Exit While
                                Else
                                    sCurrentRecipient = me8.Value
                                End If
                            Else
                                sCurrentRecipient = me3.sResult
                            End If

                            If sCurrentRecipient <> "" Then
                                If Common.EmailValidation(sCurrentRecipient) Then
                                    ReDim Preserve arrRecipientsBcc(iMaxNumRecipsBcc)
                                    arrRecipientsBcc(iMaxNumRecipsBcc) = sCurrentRecipient
                                    iMaxNumRecipsBcc = iMaxNumRecipsBcc + 1
                                Else
                                    messaggio1.sLabel = Common.gsMsg_EmailNonValida
                                    messaggio1.ShowDialog()
                                    Continue While
                                End If
                            Else
                                messaggio1.sLabel = Common.gsMsg_StringaVuotaNonValida
                                messaggio1.ShowDialog()
                                Continue While
                            End If
                        End If
                        me6.sLabel = Common.gsMsg_AltroDestNasc
                        me6.defaultOption = False
                        me6.ShowDialog()
                        If me6.escape Or me6.sResult = Common.gsMsg_No Then
                            Exit While
                        End If
                    End While
                End If
                ' After Cc and Bcc the recipient stage ends. Only "another primary recipient"
                ' repeats it.
                Exit While
            End While


            'oggetto
            ' nella risposta all'oggetto viene premesso Re: e in quello dell'inoltro di Fw:, se ci sono
            If Not toForward Then
                ' chiedo solo se non è un messaggio inoltrato
                Dim me8 As New WinlucyRichiediStringa(Common.gsMsg_InsOgg, sObject)
                ' The subject prompt starts with the current subject, so a reply shows its
                ' prefixed subject for editing. Forwards skip this and the attachment steps and
                ' keep the forward subject.
                me8.Text = Common.gsMsg_InsOgg
                me8.ShowDialog()
                Dim bChiediAltriAllegati As Boolean = False
                ' Cancel keeps the earlier subject. Confirming while attachments already exist
                ' skips the "add attachments?" question and goes straight to "you have N, add
                ' another?".
                If me8.DialogResult = DialogResult.Cancel Then
                Else
                    sObject = me8.Value
                    ' per il momento non faccio il controllo sull'oggetto, ammetto anche un eventuale oggetto
                    ' vuoto
                    If iMaxNumAttachments > 0 Then
                        bChiediAltriAllegati = True
                    End If
                End If
                Dim bAggiungiAllegati As Boolean = bChiediAltriAllegati
                ' Outside simplified mode, with no existing attachments, the user is first asked
                ' whether to attach anything.
                If Not bAggiungiAllegati And Not Common.gModalitaPostaElettronicaSemplificata Then
                    me6.sLabel = Common.gsMsg_InsAll
                    me6.defaultOption = False
                    me6.ShowDialog()
                    bAggiungiAllegati = Not (me6.escape Or me6.sResult = Common.gsMsg_No)
                End If
                If bAggiungiAllegati Then
                    ' With existing attachments the first pass skips the picker and only asks
                    ' about adding another. Without them the picker opens at once.
                    Dim bSelezionaAllegato As Boolean = Not bChiediAltriAllegati
                    While True
                        If bSelezionaAllegato Then
                            Dim me3 As New SelezionaStringaInLista
                            me3.sLabel = Common.gsMsg_SelAll
                            Dim arrPathAll() As String = Nothing
                            ' presenta la lista dei selezionati di varie cartelle possibili, ovvero documenti, immagini e musica
                            Dim stringa As String
                            ' The picker lists documents with the given extensions plus every file
                            ' in the pictures and music folders, searching subfolders. arrPathAll
                            ' holds the full path at the same index as each shown name, so the
                            ' chosen index maps back to the path.
                            Dim strList As ReadOnlyCollection(Of String) = FileIO.FileSystem.GetFiles(Common.gsCartellaDocumenti, FileIO.SearchOption.SearchAllSubDirectories, New String() {"*.rtf", "*.txt", "*.doc", "*.docx", "*.pdf", "*.xml"})
                            Dim count As Integer = 0
                            For Each stringa In strList
                                ReDim Preserve me3.stringhe(count)
                                me3.stringhe(count) = FileIO.FileSystem.GetName(stringa)
                                ReDim Preserve arrPathAll(count)
                                arrPathAll(count) = stringa.ToString
                                count = count + 1
                            Next
                            strList = FileIO.FileSystem.GetFiles(Common.gsCartellaImmagini, FileIO.SearchOption.SearchAllSubDirectories, New String() {"*.*"})
                            For Each stringa In strList
                                ReDim Preserve me3.stringhe(count)
                                me3.stringhe(count) = FileIO.FileSystem.GetName(stringa)
                                ReDim Preserve arrPathAll(count)
                                arrPathAll(count) = stringa.ToString
                                count = count + 1
                            Next
                            strList = FileIO.FileSystem.GetFiles(Common.gsCartellaMusica, FileIO.SearchOption.SearchAllSubDirectories, New String() {"*.*"})
                            For Each stringa In strList
                                ReDim Preserve me3.stringhe(count)
                                me3.stringhe(count) = FileIO.FileSystem.GetName(stringa)
                                ReDim Preserve arrPathAll(count)
                                arrPathAll(count) = stringa.ToString
                                count = count + 1
                            Next

                            me3.ShowDialog()
                            Dim sSelezionato As String
                            Dim iSelezionato As Integer
                            If me3.escape Then
                                Exit While
                            Else
                                sSelezionato = me3.sResult
                                iSelezionato = me3.iResult
                                ' An empty choice adds nothing but still leads to the "another?"
                                ' question.
                                If sSelezionato <> "" Then
                                    ReDim Preserve arrAttachments(iMaxNumAttachments)
                                    arrAttachments(iMaxNumAttachments) = arrPathAll(iSelezionato)
                                    iMaxNumAttachments = iMaxNumAttachments + 1
                                End If
                            End If
                        End If
                        bSelezionaAllegato = True
                        ' The count shown is the total so far, existing attachments included.
                        me6.sLabel = Common.gsMsg_HaiAll & CStr(iMaxNumAttachments) & Common.gsMsg_FileAggALtro

                        me6.defaultOption = False
                        me6.ShowDialog()
                        If me6.escape Or me6.sResult = Common.gsMsg_No Then
                            Exit While

                        End If
                    End While
                End If
            End If
            'editor del corpo del messaggio
            me2 = New EditorCorpoMessaggio
            ' The editor starts with the prefilled body and the attachment list. The body and
            ' attachments the user leaves there are read back when sending.
            If sBody <> "" Then
                me2.TextEditor.Text = sBody
            End If
            me2.allegati = arrAttachments
            me2.nallegati = iMaxNumAttachments
            me2.ShowDialog()
            ' WayOut 0 is cancel: the user is told and nothing is saved or sent.
            If me2.WayOut = 0 Then
                ' annulla
                messaggio1.sLabel = Common.gsMsg_NuovoMessAnnullato
                messaggio1.ShowDialog()
                me2.Dispose()
                Exit Sub
            ElseIf me2.WayOut = 1 Then
                ' invia
                ' prendo il messaggio e lo carico nella cartella delle imbucate e cancello quello nella cartella delle bozze se esiste
                sBody = me2.sBody
                ' The editor may have added or removed attachments, so the list comes back from
                ' it.
                arrAttachments = me2.allegati
                iMaxNumAttachments = me2.nallegati
                Dim sErroreRitornato As String = ""
                ' The recipient arrays may be Nothing; InviaMessaggioConCampi skips them.
                Dim iRitorno As Integer = Me.InviaMessaggioConCampi(account, arrRecipientsTo, arrRecipientsCc, arrRecipientsBcc, sObject, sBody, arrAttachments, sErroreRitornato)
                If iRitorno = 0 Then
                    messaggio1.sLabel = Common.gsMsg_EMailInviata
                    messaggio1.ShowDialog()
                    me2.Dispose()

                    ' After a successful reply or forward the message view closes and the list
                    ' returns with its selection restored.
                    If toReply Or toForward Then
                        ContenutoMessaggio.Clear()
                        ContenutoMessaggio.Visible = False
                        MailMessages.Visible = True
                        MailMessages.Focus()
                        'lo faccio se non sono in visualizzazione del messaggio
                        If Not MailMessages Is Nothing Then
                            If MailMessages.Items.Count > 0 Then
                                If indiceMessaggioSelezionatoInLista >= 0 And indiceMessaggioSelezionatoInLista < MailMessages.Items.Count Then
                                    MailMessages.SetSelected(indiceMessaggioSelezionatoInLista, True)
                                Else
                                    indiceMessaggioSelezionatoInLista = indiceMessaggioSelezionatoInLista - 1
                                    If indiceMessaggioSelezionatoInLista >= 0 And indiceMessaggioSelezionatoInLista < MailMessages.Items.Count Then
                                        MailMessages.SetSelected(indiceMessaggioSelezionatoInLista, True)
                                    Else
                                        MailMessages.SetSelected(0, True)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Every recipient of a sent message is added to the recent list used by the
                    ' recipient prompts and saved. Errors here are ignored.
                    Try
                        Common.AggiungiDestinatariAllaLista(arrRecipientsTo, arrRecipientsCc, arrRecipientsBcc)
                        Common.SaveRecipientsToFile()
                    Catch ex As Exception

                    End Try
                    Exit Sub
                ElseIf iRitorno = 1 Then
                    ' Code 1 carries the rejected recipient. Its angle brackets are removed before
                    ' it is shown with the invalid-address text, and the loop starts again.
                    sErroreRitornato = sErroreRitornato.Replace("<", "")
                    sErroreRitornato = sErroreRitornato.Replace(">", "")
                    messaggio1.sLabel = sErroreRitornato & " " & Common.gsMsg_EmailNonValida
                    messaggio1.ShowDialog()

                ElseIf iRitorno = 2 Then
                    messaggio1.sLabel = Common.gsMsg_ErroreSpazio + sErroreRitornato
                    messaggio1.ShowDialog()

                ElseIf iRitorno = 3 Then
                    messaggio1.sLabel = Common.gsMsg_ErroreSpazio & " " & sErroreRitornato
                    messaggio1.ShowDialog()

                Else
                    Exit Sub
                End If
            Else
                ' Any editor result other than 0 or 1 leaves the loop and reaches the draft check
                ' below.
                Exit While
            End If


        End While

        ' Result 2 saves the collected fields and the editor's body as a draft.
        If me2.WayOut = 2 Then
            sBody = me2.sBody
            ' salvataggio del messaggio nella cartella delle bozze e cancellazione della bozza di incipit, se presente
            SalvaMessaggioConCampiInBozze(account, arrRecipientsTo, arrRecipientsCc, arrRecipientsBcc, sObject, sBody, arrAttachments)
            me2.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Builds a plain-text message from the fields and writes it to the drafts folder under a
    ''' timestamp-and-subject name. Unlike sending, attachments get the default content type and are
    ''' not checked for existence, and there is no Try, so a missing file throws back to
    ''' ComponiMessaggio.
    ''' </summary>
    Private Sub SalvaMessaggioConCampiInBozze(ByVal accountInvio As EMAIL_ACCOUNT, ByVal sTo() As String, ByVal sCc() As String, ByVal sBcc() As String, ByVal sSubject As String, ByVal sBody As String, ByVal attachments() As String)
        Dim messaggio As New MailMessage
        With messaggio
            .IsBodyHtml = False
            .From = New MailAddress(accountInvio.UserName)
            If Not sTo Is Nothing Then
                For Each item As String In sTo
                    If Not item Is Nothing Then
                        .To.Add(item)
                    End If
                Next
            End If
            If Not sCc Is Nothing Then
                For Each item As String In sCc
                    If Not item Is Nothing Then
                        .CC.Add(item)
                    End If
                Next
            End If
            If Not sBcc Is Nothing Then
                For Each item As String In sBcc
                    If Not item Is Nothing Then
                        .Bcc.Add(item)
                    End If
                Next
            End If
            .Subject = sSubject
            .Body = sBody
            If Not attachments Is Nothing Then
                For Each item As String In attachments
                    If Not item Is Nothing Then
                        Dim attachment As System.Net.Mail.Attachment
                        attachment = New System.Net.Mail.Attachment(item)
                        .Attachments.Add(attachment)
                    End If
                Next
            End If
        End With       ' end with MailMessage

        ' salvataggio del messaggio nella cartella
        Dim oggiAdesso As DateTime = DateTime.Now
        Dim giorno As String = CStr(oggiAdesso.Day)
        If giorno.Length = 1 Then giorno = "0" & giorno
        Dim mese As String = CStr(oggiAdesso.Month)
        If mese.Length = 1 Then mese = "0" & mese
        Dim ora As String = CStr(oggiAdesso.Hour)
        If ora.Length = 1 Then ora = "0" & ora
        Dim minuto As String = CStr(oggiAdesso.Minute)
        If minuto.Length = 1 Then minuto = "0" & minuto
        Dim secondo As String = CStr(oggiAdesso.Second)
        If secondo.Length = 1 Then secondo = "0" & secondo
        Dim millisecondo As String = CStr(oggiAdesso.Millisecond)
        If millisecondo.Length = 1 Then
            millisecondo = "00" & millisecondo
        ElseIf millisecondo.Length = 2 Then
            millisecondo = "0" & millisecondo
        End If
        Dim sDateTime As String = CStr(oggiAdesso.Year) + mese + giorno + ora + minuto + secondo + millisecondo + " " + sSubject + ".eml"
        File.ReplaceWrongCharsOnFileName(sDateTime)
        Dim sFilePathInviata As String = Common.CARTELLA_POSTA_BOZZE & "\" & sDateTime
        ' An older draft of the same name is removed, then the code waits up to about 5 seconds
        ' for the path to be free.
        If IO.File.Exists(sFilePathInviata) Then System.IO.File.Delete(sFilePathInviata)
        Dim iStepResume As Integer = 0
        Do While File.FileInUse(sFilePathInviata)
            Application.DoEvents()
            Threading.Thread.Sleep(100)
            iStepResume = iStepResume + 100
            If iStepResume > 5000 Then
                Exit Do
            End If
        Loop
        messaggio.Save(sFilePathInviata)

    End Sub

    ''' <summary>
    ''' Removes one index from the ListBox and from each parallel list, then lowers NumMessaggi. All
    ''' of them must lose the same index or later lookups by ListBox index would reach the wrong
    ''' message. Errors are swallowed, so a failure halfway can leave the lists misaligned and the
    ''' count unchanged.
    ''' </summary>
    Sub DeleteMessagesFromList(ByVal ind As Integer)
        Try

            MailMessages.Items.RemoveAt(ind)
            Messaggi.RemoveAt(ind)
            NomiFileMessaggi.RemoveAt(ind)
            DescrizioniMessaggiBraille.RemoveAt(ind)
            DescrizioniMessaggiSintesi.RemoveAt(ind)
            NumMessaggi = NumMessaggi - 1
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Any key combination with Alt is reported as handled before base processing, so the form's
    ''' mnemonic and menu handling never sees it. Other keys go to the base class.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As Keys) As Boolean
        If (keyData And Keys.Alt) <> 0 Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Called while speech reads a span, with the position and length of the spoken piece relative
    ''' to where reading began. It moves the caret, optionally highlights the current word, and
    ''' refreshes the braille line when the line changes. With a start of 200, a position of 15 and
    ''' a length of 5, the caret goes to 215 and the reading stops once 20 reaches the end bound.
    ''' </summary>
    Public Sub UpdatePositionDuringAutoRead(ByVal iPos As Long, ByVal iLenght As Long)
        If autoReadMode Then
            Dim iGotoPosition As Integer = autoReadStartPosition + CInt(iPos)
            If iGotoPosition < ContenutoMessaggio.Text.Length Then
                ContenutoMessaggio.SelectionStart = iGotoPosition
                ' Karaoke mode selects from the caret up to the next whitespace. For "hello world"
                ' starting at "h", the selection covers the five letters of "hello".
                If Common.gbAutoReadModeKaraoke Then
                    Try
                        Dim i As Integer = iGotoPosition + 1
                        While True
                            If i >= ContenutoMessaggio.Text.Length Then
                                Exit While
                            End If
                            If Char.IsWhiteSpace(ContenutoMessaggio.Text.Substring(i, 1)) Then
                                Exit While
                            End If
                            i += 1
                        End While
                        ContenutoMessaggio.Select(iGotoPosition, i - iGotoPosition)
                    Catch ex As Exception

                    End Try
                End If
                ' The braille line is rebuilt only when the line under the caret changes and
                ' braille is on. A new word on the same line only moves the caret.
                iCurrentVideoLine = ContenutoMessaggio.GetLineFromCharIndex(iGotoPosition)
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    ' devo aggiornare la linea screen corrente e la riga di braile
                    iCurrentVideoLineOld = iCurrentVideoLine

                    ' La riga corrente cambia, la copio sulla braille
                    If Common.useBraille Then
                        Dim iCurrentVideoChar As Integer = ContenutoMessaggio.GetFirstCharIndexOfCurrentLine
                        Dim sLineBS As String = ""
                        Dim iLineBS_limit1 As Integer = 0
                        Dim iLineBS_limit2 As Integer = -1
                        Dim iLineBS_limit3 As Integer = -1
                        Common.getCurrentTesto1RowAtScreen(ContenutoMessaggio, iCurrentVideoChar, iCurrentVideoLine, sLineBS, iLineBS_limit1, iLineBS_limit2, iLineBS_limit3)
                        Application.DoEvents()
                        Braille.BrailleOutString(sLineBS, Len(sLineBS), True, iLineBS_limit1, iLineBS_limit2 - iCurrentVideoChar, iLineBS_limit3 - iCurrentVideoChar)
                    End If
                End If
            End If
            ' The end check uses the relative position plus length, without the start offset. Once
            ' it passes the bound, the method pumps messages until Common.sintesi.WaitUntilDone(1)
            ' reports the speech finished, then stops auto read.
            If CInt(iPos) + CInt(iLenght) >= autoReadEndPosition Then
                Do
                    Application.DoEvents()
                Loop Until Common.sintesi.WaitUntilDone(1)
                StopAutoRead()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing the flag makes later position callbacks do nothing. Speech is stopped only when
    ''' speech output is enabled.
    ''' </summary>
    Public Sub StopAutoRead()
        If autoReadMode Then
            autoReadMode = False
        End If
        If Common.useSpeech Then
            Speech.StopSpeech()
        End If

    End Sub

    ''' <summary>
    ''' Entering or focusing the message text makes it the current read-only control in Common, so
    ''' shared helpers such as the paragraph and page moves act on it. Leave and LostFocus clear it.
    ''' </summary>
    Private Sub ContenutoMessaggio_Enter(sender As Object, e As EventArgs) Handles ContenutoMessaggio.Enter
        Common.CurrentControlRTB_ReadOnly = Me.ContenutoMessaggio
        Common.CurrentMe = Me
    End Sub

    Private Sub ContenutoMessaggio_GotFocus(sender As Object, e As EventArgs) Handles ContenutoMessaggio.GotFocus
        Common.CurrentControlRTB_ReadOnly = Me.ContenutoMessaggio
        Common.CurrentMe = Me
    End Sub

    Private Sub ContenutoMessaggio_LostFocus(sender As Object, e As EventArgs) Handles ContenutoMessaggio.LostFocus
        Common.CurrentControlRTB_ReadOnly = Nothing
        Common.CurrentMe = Nothing
    End Sub

    Private Sub ContenutoMessaggio_Leave(sender As Object, e As EventArgs) Handles ContenutoMessaggio.Leave
        Common.CurrentControlRTB_ReadOnly = Nothing
        Common.CurrentMe = Nothing
    End Sub

    ''' <summary>
    ''' When the folder is the received one, each defined account may be downloaded, asking per
    ''' account when more than one is defined and telling the user the result. The folder is then
    ''' listed, and with no messages the form says so and closes.
    ''' </summary>
    Private Sub EMail_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If Common.bFullScreen Then
            statoForm.Maximize(Me)
        End If
        Dim me1 As New Messaggio
        Try


            ' carico dati account
            Dim numAccountDefiniti As Integer = 0
            If Common.Account1Definito Then
                Common.LoadAccountSettings(eMailAccount1, Common.NOMEFILE_ACCOUNT1)
                numAccountDefiniti += 1
            End If
            If Common.Account2Definito Then
                Common.LoadAccountSettings(eMailAccount2, Common.NOMEFILE_ACCOUNT2)
                numAccountDefiniti += 1
            End If
            If Common.AccountWLDefinito Then
                Common.LoadAccountSettings(eMailAccountWL, Common.NOMEFILE_ACCOUNTWL)
                numAccountDefiniti += 1
            End If

            If CartellaCorrente <> "" Then

                If CartellaCorrente = Common.CARTELLA_POSTA_RICEVUTE Then
                    Dim menu As New SiNo
                    Common.MessaggioBS(Common.gsMsg_DownloadInCorso, False)

                    'tento il prelievo sull'account 1
                    If Common.Account1Definito Then
                        Dim doRiceviDaAccount1 As Boolean = True
                        If numAccountDefiniti > 1 Then
                            ' Only the "Si" answer downloads. Any other answer, Escape included,
                            ' skips this account.
                            menu.sLabel = "Scaricare posta da " & eMailAccount1.UserName & "?"
                            menu.escape = True
                            menu.ShowDialog()
                            If menu.sResult <> Common.gsMsg_Si Then
                                doRiceviDaAccount1 = False
                            End If
                        End If
                        If doRiceviDaAccount1 Then
                            ' The error flag is cleared before each account so an earlier
                            ' account's failure is not reported again.
                            erroreRicezione = False
                            Me.ReceiveEmails(eMailAccount1)
                            If erroreRicezione Then
                                me1.sLabel = Common.gsMsg_ErroreRic
                                me1.ShowDialog()
                            Else
                                If numNuoviMessaggi > 0 Then
                                    If numNuoviMessaggi = 1 Then
                                        me1.sLabel = CStr(numNuoviMessaggi) & Common.gsMsg_NuovaMailAcc1
                                    Else
                                        me1.sLabel = CStr(numNuoviMessaggi) & Common.gsMsg_NuoveMailAcc1
                                    End If
                                    me1.ShowDialog()
                                Else
                                    me1.sLabel = Common.gsMsg_NoMailAcc1
                                    me1.ShowDialog()
                                End If
                            End If

                        End If

                    End If
                    If Common.Account2Definito Then
                        Dim doRiceviDaAccount2 As Boolean = True
                        If numAccountDefiniti > 1 Then
                            menu.sLabel = "Scaricare posta da " & eMailAccount2.UserName & "?"
                            menu.escape = True
                            menu.ShowDialog()
                            If menu.sResult <> Common.gsMsg_Si Then
                                doRiceviDaAccount2 = False
                            End If
                        End If
                        If doRiceviDaAccount2 Then
                            erroreRicezione = False
                            Me.ReceiveEmails(eMailAccount2)
                            If erroreRicezione Then
                                me1.sLabel = Common.gsMsg_ErroreRic
                                me1.ShowDialog()
                            Else
                                If numNuoviMessaggi > 0 Then
                                    If numNuoviMessaggi = 1 Then
                                        me1.sLabel = CStr(numNuoviMessaggi) & Common.gsMsg_NuovaMailAcc2
                                    Else
                                        me1.sLabel = CStr(numNuoviMessaggi) & Common.gsMsg_NuoveMailAcc2
                                    End If
                                    me1.ShowDialog()
                                Else
                                    me1.sLabel = Common.gsMsg_NoMailAcc2
                                    me1.ShowDialog()
                                End If

                            End If
                        End If
                    End If
                    If Common.AccountWLDefinito Then
                        Dim doRiceviDaAccountWL As Boolean = True
                        If numAccountDefiniti > 1 Then
                            menu.sLabel = "Scaricare posta da " & eMailAccountWL.UserName & "?"
                            menu.escape = True
                            menu.ShowDialog()
                            If menu.sResult <> Common.gsMsg_Si Then
                                doRiceviDaAccountWL = False
                            End If
                        End If
                        If doRiceviDaAccountWL Then
                            erroreRicezione = False
                            Me.ReceiveEmails(eMailAccountWL)
                            If erroreRicezione Then
                                me1.sLabel = Common.gsMsg_ErroreRic
                                me1.ShowDialog()
                            Else
                                If numNuoviMessaggi > 0 Then
                                    If numNuoviMessaggi = 1 Then
                                        me1.sLabel = CStr(numNuoviMessaggi) & Common.gsMsg_NuovaMailAccWL
                                    Else
                                        me1.sLabel = CStr(numNuoviMessaggi) & Common.gsMsg_NuoveMailAccWL
                                    End If
                                    me1.ShowDialog()
                                Else
                                    me1.sLabel = Common.gsMsg_NoMailAccWL
                                    me1.ShowDialog()
                                End If
                            End If
                        End If
                    End If

                End If
            End If
            ' The listing runs for every folder, after any downloads, so the new files appear in
            ' it.
            NumMessaggi = LoadEmailsFromFolderToList(CartellaCorrente, MailMessages)
            If NumMessaggi = 0 Then
                me1.sLabel = Common.gsMsg_NoMess
                me1.ShowDialog()
                Me.Close()
            End If

        Catch ex As Exception
            me1.sLabel = Common.gsMsg_ErroreSpazio & ex.Message
            me1.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Handles list keys: Ctrl+M downloads (for the received folder) and reloads, Ctrl+N starts a
    ''' new message, Delete moves the selected file to the deleted folder, Ctrl stops reading, and
    ''' Alt opens the list menu with archiving.
    ''' </summary>
    Private Sub MailMessages_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles MailMessages.PreviewKeyDown
        Try
            Select Case e.KeyCode
                Case Keys.M
                    If (e.Modifiers = Keys.Control) Then
                        ' aggiornamento della cartella posta ricevuta
                        Dim messaggio1 As New Messaggio
                        'andare alla cartella della posta ricevuta e lanciare il download dei messaggi
                        If CartellaCorrente <> "" Then

                            ' The download part mirrors Shown, counting defined accounts first so
                            ' the per-account question is asked only when there are several.
                            If CartellaCorrente = Common.CARTELLA_POSTA_RICEVUTE Then
                                Dim iNumAccountDefiniti As Integer = 0
                                If Common.Account1Definito Then
                                    iNumAccountDefiniti = iNumAccountDefiniti + 1
                                End If
                                If Common.Account2Definito Then
                                    iNumAccountDefiniti = iNumAccountDefiniti + 1
                                End If
                                If Common.AccountWLDefinito Then
                                    iNumAccountDefiniti = iNumAccountDefiniti + 1
                                End If


                                Dim menu As New SiNo
                                Common.MessaggioBS(Common.gsMsg_DownloadInCorso, False)

                                'tento il prelievo sull'account 1
                                If Common.Account1Definito Then
                                    Dim doRiceviDaAccount1 As Boolean = True
                                    If iNumAccountDefiniti > 1 Then
                                        menu.sLabel = "Scaricare posta da " & eMailAccount1.UserName & "?"
                                        menu.escape = True
                                        menu.ShowDialog()
                                        If menu.sResult <> Common.gsMsg_Si Then
                                            doRiceviDaAccount1 = False
                                        End If
                                    End If
                                    If doRiceviDaAccount1 Then
                                        erroreRicezione = False
                                        Me.ReceiveEmails(eMailAccount1)
                                        If erroreRicezione Then
                                            messaggio1.sLabel = Common.gsMsg_ErroreRic
                                            messaggio1.ShowDialog()
                                        Else
                                            If numNuoviMessaggi > 0 Then
                                                If numNuoviMessaggi = 1 Then
                                                    messaggio1.sLabel = CStr(numNuoviMessaggi) & Common.gsMsg_NuovaMailAcc1
                                                Else
                                                    messaggio1.sLabel = CStr(numNuoviMessaggi) & Common.gsMsg_NuoveMailAcc1
                                                End If
                                                messaggio1.ShowDialog()
                                            Else
                                                messaggio1.sLabel = Common.gsMsg_NoMailAcc1
                                                messaggio1.ShowDialog()

                                            End If
                                        End If
                                    End If

                                End If
                                If Common.Account2Definito Then
                                    Dim doRiceviDaAccount2 As Boolean = True
                                    If iNumAccountDefiniti > 1 Then
                                        menu.sLabel = "Scaricare posta da " & eMailAccount2.UserName & "?"
                                        menu.escape = True
                                        menu.ShowDialog()
                                        If menu.sResult <> Common.gsMsg_Si Then
                                            doRiceviDaAccount2 = False
                                        End If
                                    End If
                                    If doRiceviDaAccount2 Then
                                        erroreRicezione = False
                                        Me.ReceiveEmails(eMailAccount2)
                                        If erroreRicezione Then
                                            messaggio1.sLabel = Common.gsMsg_ErroreRic
                                            messaggio1.ShowDialog()
                                        Else
                                            If numNuoviMessaggi > 0 Then
                                                If numNuoviMessaggi = 1 Then
                                                    messaggio1.sLabel = CStr(numNuoviMessaggi) & Common.gsMsg_NuovaMailAcc2
                                                Else
                                                    messaggio1.sLabel = CStr(numNuoviMessaggi) & Common.gsMsg_NuoveMailAcc2
                                                End If
                                                messaggio1.ShowDialog()
                                            Else
                                                messaggio1.sLabel = Common.gsMsg_NoMailAcc2
                                                messaggio1.ShowDialog()
                                            End If

                                        End If
                                    End If
                                End If
                                If Common.AccountWLDefinito Then
                                    Dim doRiceviDaAccountWL As Boolean = True
                                    If iNumAccountDefiniti > 1 Then
                                        menu.sLabel = "Scaricare posta da " & eMailAccountWL.UserName & "?"
                                        menu.escape = True
                                        menu.ShowDialog()
                                        If menu.sResult <> Common.gsMsg_Si Then
                                            doRiceviDaAccountWL = False
                                        End If
                                    End If
                                    If doRiceviDaAccountWL Then
                                        erroreRicezione = False
                                        Me.ReceiveEmails(eMailAccountWL)
                                        If erroreRicezione Then
                                            messaggio1.sLabel = Common.gsMsg_ErroreRic
                                            messaggio1.ShowDialog()
                                        Else
                                            If numNuoviMessaggi > 0 Then
                                                If numNuoviMessaggi = 1 Then
                                                    messaggio1.sLabel = CStr(numNuoviMessaggi) & Common.gsMsg_NuovaMailAccWL
                                                Else
                                                    messaggio1.sLabel = CStr(numNuoviMessaggi) & Common.gsMsg_NuoveMailAccWL
                                                End If
                                                messaggio1.ShowDialog()
                                            Else
                                                messaggio1.sLabel = Common.gsMsg_NoMailAccWL
                                                messaggio1.ShowDialog()
                                            End If

                                        End If
                                    End If
                                End If

                            End If
                        End If
                        ' The reload runs for any folder, so Ctrl+M also refreshes folders that
                        ' never download.
                        NumMessaggi = LoadEmailsFromFolderToList(CartellaCorrente, MailMessages)
                        If NumMessaggi = 0 Then
                            messaggio1.sLabel = Common.gsMsg_NoMess
                            messaggio1.ShowDialog()
                            Me.Close()
                        End If
                    End If
                Case Keys.N
                    ' componi nuovo messaggio
                    If (e.Modifiers = Keys.Control) Then
                        ' creazione e spedizione di nuovo messaggio
                        Dim messaggio As New MailMessage
                        ' An empty MailMessage with no flags starts a fresh compose with every
                        ' question asked.
                        ComponiMessaggio(False, messaggio, False, False, Nothing)
                    End If
                Case Keys.Delete
                    If MailMessages.Items.Count > 0 Then
                        If MailMessages.SelectedIndex >= 0 And MailMessages.SelectedIndex < MailMessages.Items.Count Then
                            Dim me1 As New Messaggio
                            Dim iInd As Integer = MailMessages.SelectedIndex
                            ' The selected entry becomes the "opened" one so the move uses the
                            ' same fields and index handling as the message-view delete.
                            messaggioAperto = CType(Messaggi(iInd), OpenPop.Mime.Message)
                            NomeFileMessaggioAperto = CStr(NomiFileMessaggi(iInd))
                            indiceMessaggioAperto = iInd
                            Dim sNomeFileNoArchivia = File.GetFileName(NomeFileMessaggioAperto)
                            ' The destination is the deleted folder with ".eml" appended to the
                            ' name returned by File.GetFileName. An older file there is removed
                            ' first.
                            Dim sPathEliminata As String = Common.CARTELLA_POSTA_ELIMINATA & "\" & sNomeFileNoArchivia & ".eml"
                            If IO.File.Exists(sPathEliminata) Then System.IO.File.Delete(sPathEliminata)
                            Dim iStepResume As Integer = 0
                            Do While File.FileInUse(sPathEliminata)
                                Application.DoEvents()
                                Threading.Thread.Sleep(100)
                                iStepResume = iStepResume + 100
                                If iStepResume > 5000 Then
                                    Exit Do
                                End If
                            Loop
                            If IO.File.Exists(NomeFileMessaggioAperto) Then
                                System.IO.File.Move(NomeFileMessaggioAperto, sPathEliminata)
                            End If


                            DeleteMessagesFromList(indiceMessaggioAperto)
                            ContenutoMessaggio.Visible = False
                            MailMessages.Visible = True
                            If NumMessaggi = 0 Then
                                me1.sLabel = Common.gsMsg_NoMess
                                me1.ShowDialog()
                                Me.Close()
                            Else
                                MailMessages.Focus()
                                If indiceMessaggioAperto >= 0 And indiceMessaggioAperto <= MailMessages.Items.Count - 1 Then
                                    MailMessages.SetSelected(indiceMessaggioAperto, True)
                                Else
                                    indiceMessaggioAperto = indiceMessaggioAperto - 1
                                    If indiceMessaggioAperto >= 0 And indiceMessaggioAperto <= MailMessages.Items.Count - 1 Then
                                        MailMessages.SetSelected(indiceMessaggioAperto, True)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Case Keys.ControlKey
                    StopAutoRead()
                Case Keys.Menu
                    ' The list menu is offered only in the received and sent folders, since
                    ' archiving needs a matching archive folder.
                    If (CartellaCorrente = Common.CARTELLA_POSTA_RICEVUTE Or CartellaCorrente = Common.CARTELLA_POSTA_INVIATE) Then
                        StopAutoRead()
                        Dim me4 As New SelezionaStringaInLista
                        Dim iOffStringa As Integer
                        Dim stringa As String
                        me4.sLabel = Common.gsMsg_SelezionaSpazio
                        iOffStringa = 0
                        For Each stringa In Common.Elenco_Menu_Email_Lista_Messaggi
                            ReDim Preserve me4.stringhe(iOffStringa)
                            me4.stringhe(iOffStringa) = Common.Elenco_Menu_Email_Lista_Messaggi(iOffStringa)
                            iOffStringa = iOffStringa + 1
                        Next
                        me4.ShowDialog()
                        ' Escape on the menu repeats the current item's descriptions in speech and
                        ' braille.
                        If me4.escape Then
                            'lo faccio se non sono in visualizzazione del messaggio
                            If Not MailMessages Is Nothing Then
                                If MailMessages.Items.Count > 0 Then
                                    If Not MailMessages.SelectedItem Is Nothing Then
                                        indiceMessaggioSelezionatoInLista = MailMessages.SelectedIndex
                                        Dim sLineBS As String = CStr(DescrizioniMessaggiSintesi.Item(indiceMessaggioSelezionatoInLista))
                                        Dim sLineBR As String = CStr(DescrizioniMessaggiBraille.Item(indiceMessaggioSelezionatoInLista))
                                        Speech.SayString(sLineBS, 1)
                                        Braille.BrailleOutString(sLineBR, Len(sLineBR), False, 0, -1, -1)
                                    End If
                                End If
                            End If
                        Else
                            Select Case me4.sResult
                                Case Common.gsMenu_EmailArchiviaMessaggio
                                    If MailMessages.Items.Count > 0 Then
                                        If MailMessages.SelectedIndex >= 0 And MailMessages.SelectedIndex < MailMessages.Items.Count Then
                                            Dim me3 As New Messaggio
                                            Dim iInd As Integer = MailMessages.SelectedIndex
                                            messaggioAperto = CType(Messaggi(iInd), OpenPop.Mime.Message)
                                            NomeFileMessaggioAperto = CStr(NomiFileMessaggi(iInd))
                                            indiceMessaggioAperto = iInd
                                            Dim sNomeFileNoArchivia = File.GetFileName(NomeFileMessaggioAperto)
                                            Dim sPathArchiviato As String = ""
                                            ' Received mail goes to the received archive and sent
                                            ' mail to the sent archive, under the same
                                            ' name-plus-".eml" scheme as deleting.
                                            If CartellaCorrente = Common.CARTELLA_POSTA_RICEVUTE Then
                                                sPathArchiviato = IO.Path.Combine(Common.CARTELLA_ARCHIVIO_POSTA_RICEVUTE, sNomeFileNoArchivia & ".eml")
                                            ElseIf CartellaCorrente = Common.CARTELLA_POSTA_INVIATE Then
                                                sPathArchiviato = IO.Path.Combine(Common.CARTELLA_ARCHIVIO_POSTA_INVIATE, sNomeFileNoArchivia & ".eml")
                                            End If
                                            If IO.File.Exists(sPathArchiviato) Then System.IO.File.Delete(sPathArchiviato)
                                            Dim iStepResume = 0
                                            Do While File.FileInUse(sPathArchiviato)
                                                Application.DoEvents()
                                                System.Threading.Thread.Sleep(100)
                                                iStepResume = iStepResume + 100
                                                If iStepResume > 5000 Then
                                                    Exit Do
                                                End If
                                            Loop
                                            If IO.File.Exists(NomeFileMessaggioAperto) Then
                                                System.IO.File.Move(NomeFileMessaggioAperto, sPathArchiviato)
                                            End If

                                            ' se non è riuscito a spostare il file rimane nella cartella delle imbucate e non lo faccio sparire della lista
                                            ' del messaggio. Qui lo faccio sparire come comportamento standard

                                            DeleteMessagesFromList(indiceMessaggioAperto)
                                            ContenutoMessaggio.Visible = False
                                            MailMessages.Visible = True
                                            If NumMessaggi = 0 Then
                                                me3.sLabel = Common.gsMsg_NoMess
                                                me3.ShowDialog()
                                                Me.Close()
                                            Else
                                                MailMessages.Focus()
                                                If indiceMessaggioAperto >= 0 And indiceMessaggioAperto <= MailMessages.Items.Count - 1 Then
                                                    MailMessages.SetSelected(indiceMessaggioAperto, True)
                                                Else
                                                    indiceMessaggioAperto = indiceMessaggioAperto - 1
                                                    If indiceMessaggioAperto >= 0 And indiceMessaggioAperto <= MailMessages.Items.Count - 1 Then
                                                        MailMessages.SetSelected(indiceMessaggioAperto, True)
                                                    End If
                                                End If
                                            End If

                                        End If
                                    End If
                                ' The back entry announces the selected message again, just as
                                ' Escape does.
                                Case Common.gsMenu_Indietro
                                    'lo faccio se non sono in visualizzazione del messaggio
                                    If Not MailMessages Is Nothing Then
                                        If MailMessages.Items.Count > 0 Then
                                            If Not MailMessages.SelectedItem Is Nothing Then
                                                indiceMessaggioSelezionatoInLista = MailMessages.SelectedIndex
                                                Dim sLineBS As String = CStr(DescrizioniMessaggiSintesi.Item(indiceMessaggioSelezionatoInLista))
                                                Dim sLineBR As String = CStr(DescrizioniMessaggiBraille.Item(indiceMessaggioSelezionatoInLista))
                                                Speech.SayString(sLineBS, 1)
                                                Braille.BrailleOutString(sLineBR, Len(sLineBR), False, 0, -1, -1)
                                            End If
                                        End If
                                    End If
                            End Select
                        End If
                    End If

            End Select
        Catch ex As Exception
            ' Any failure in a list command is reported with the exception text and the form stays
            ' open.
            Dim me2 As New Messaggio
            me2.sLabel = Common.gsMsg_ErroreSpazio & ex.Message
            me2.ShowDialog()
        End Try
    End Sub

End Class
