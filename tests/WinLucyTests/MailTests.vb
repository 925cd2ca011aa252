' Posta elettronica (M1–M5) from the main menu, against the SMTP and POP3 stand-in of
' stubs/mailserver, which each test starts on free ports of 127.0.0.1 with its own folder.
' The first answer of each run closes the news window (Utente passes the almanac greeting).
Public Class MailTests
    Implements IDisposable

    ' The stand-in's folder: accounts.txt and one mailbox folder per address.
    Private ReadOnly posta As String = Path.Combine(Path.GetTempPath(), "posta-" & Path.GetRandomFileName())
    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets its own pair of
    ''' ports, mail folder and server process.
    ''' </summary>
    Private ReadOnly smtp As Integer = Utente.PortaLibera()
    Private ReadOnly pop3 As Integer = Utente.PortaLibera()
    ''' <summary>
    ''' The mail server process started by the constructor and stopped by Dispose.
    ''' </summary>
    Private ReadOnly server As Process

    ''' <summary>
    ''' Starts the mail server before any test step and points the program's mail service settings
    ''' at it, so the constructor must finish before a Utente is created.
    ''' </summary>
    Public Sub New()
        ' The script path climbs three folders from the test output folder.
        Dim script = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "stubs", "mailserver", "mailserver.py"))
        ' Paths and the second account are wrapped in quotes so they stay single arguments; each
        ' --account takes the address and password separated by a colon, and python3 must be found
        ' on the PATH.
        server = Process.Start(New ProcessStartInfo("python3", String.Format("""{0}"" --dir ""{1}"" --smtp {2} --pop3 {3} --account anna@example.org:Segreta1! --account ""requests@mailservice.example:<SMTP_PASSWORD>""", script, posta, smtp, pop3)) With {.UseShellExecute = False})
        ' Only the POP3 port is passed to AttendiPorta, before the settings are changed.
        Utente.AttendiPorta(pop3)
        ' WinLucy.exe.config's settings for the WinLucy mail service, pointed at the stand-in
        Dim impostazioni = Utente.Impostazioni
        ' The ports are assigned as integers while the servers are strings.
        impostazioni("ServerSmtpWinLucy") = "127.0.0.1"
        impostazioni("PortaSmtpWinLucy") = smtp
        impostazioni("ServerPop3WinLucy") = "127.0.0.1"
        impostazioni("PortaPop3WinLucy") = pop3
    End Sub

    ''' <summary>
    ''' Kill then WaitForExit, so the process has ended before the next test's constructor starts
    ''' another one.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        server.WaitForExit()
    End Sub

    ''' <summary>
    ''' Lists only the .eml files directly in one of the user's mail folders, so files such as
    ''' UnreadList.txt are left out; a folder the program never created gives an empty array, so
    ''' Assert.Empty holds for it.
    ''' </summary>
    Private Shared Function Cartella(u As Utente, nome As String) As String()
        Dim c = Path.Combine(u.Dati, "Posta", nome)
        Return If(Directory.Exists(c), Directory.GetFiles(c, "*.eml"), {})
    End Function

    ' A message waiting on the stand-in for an address, as it keeps received mail.
    Private Sub InArrivo(indirizzo As String, nome As String, testo As String)
        Directory.CreateDirectory(Path.Combine(posta, indirizzo))
        ' The messages are written with LF and turned into CRLF line endings here.
        File.WriteAllText(Path.Combine(posta, indirizzo, nome & ".eml"), testo.Replace(vbLf, vbCrLf))
    End Sub

    ' Account 1 of the user, on the stand-in (SMTP with STARTTLS), written by the program's own
    ' SaveAccountSettings.
    Private Sub Account1(u As Utente, Optional password As String = "Segreta1!")
        Dim acc As New WindowsApplication1.EMAIL_ACCOUNT With {.UserName = "anna@example.org", .Password = password, .NomeCompleto = "Anna Rossi",
            .sServerSmtp = "127.0.0.1", .iPortaSmtp = smtp, .bEnableSSLSmtp = True, .sServerPop3 = "127.0.0.1", .iPortaPop3 = pop3}
        ' Type.GetType resolves the assembly-qualified name and Invoke gets Nothing as its target,
        ' the method being Shared; if the type is not found GetType returns Nothing and the call
        ' throws.
        Type.GetType("WindowsApplication1.Common, WinLucy").GetMethod("SaveAccountSettings").Invoke(Nothing, New Object() {acc, Path.Combine(u.Dati, "Impostazioni", "em1.wlc")})
    End Sub

    ' Two messages for anna@example.org: Mario's to her and Luca with Carla in copy, and Carla's
    ' with an attachment.
    Private Shared ReadOnly Cena As String = "From: Mario Verdi <mario@example.org>" & vbLf & "To: anna@example.org, luca@example.org" & vbLf &
        "Cc: carla@example.org" & vbLf & "Subject: Cena" & vbLf & "Date: Mon, 14 Dec 2026 19:30:00 +0100" & vbLf & vbLf & "Venite a cena sabato?" & vbLf
    ''' <summary>
    ''' The attachment part is base64 of the UTF-8 text the tests later find decoded in orario.txt;
    ''' the final --b1-- closes the multipart body.
    ''' </summary>
    Private Shared ReadOnly Orario As String = "From: Carla Bianchi <carla@example.org>" & vbLf & "To: anna@example.org" & vbLf & "Subject: Orario" & vbLf &
        "Date: Mon, 14 Dec 2026 20:15:00 +0100" & vbLf & "MIME-Version: 1.0" & vbLf & "Content-Type: multipart/mixed; boundary=""b1""" & vbLf & vbLf &
        "--b1" & vbLf & "Content-Type: text/plain; charset=utf-8" & vbLf & vbLf & "Ti mando l'orario." & vbLf &
        "--b1" & vbLf & "Content-Type: text/plain; name=orario.txt" & vbLf & "Content-Disposition: attachment; filename=orario.txt" & vbLf &
        "Content-Transfer-Encoding: base64" & vbLf & vbLf & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("Lunedi 9-12")) & vbLf & "--b1--" & vbLf

    ' A message in one of WinLucy's mail folders, named as the program names them.
    Private Shared Sub Metti(u As Utente, cartella As String, nome As String, testo As String)
        ' Unlike InArrivo, this places the message directly in the user's mail folder, so no
        ' download is needed; names start with a digit prefix followed by a word.
        Directory.CreateDirectory(Path.Combine(u.Dati, "Posta", cartella))
        File.WriteAllText(Path.Combine(u.Dati, "Posta", cartella, nome), testo.Replace(vbLf, vbCrLf))
    End Sub

    <Fact>
    Public Sub M1_Account1RefusesAShortPasswordAndIsReadBackEncryptedAfterARestart()
        Dim u As New Utente(registrato:=True)
        ' corta has five letters, below the minimum of eight, and five backspaces clear it;
        ' Segreta1! with nine characters is accepted, and the port numbers become strings when
        ' joined with {ENTER}.
        u.Usa("{ESC}", "@Posta elettronica", "@Configurazione accounts", "@Inserisci Account 1", "@Sì",
              "anna@example.org{ENTER}", "corta{ENTER}", "{BS}{BS}{BS}{BS}{BS}Segreta1!{ENTER}", "127.0.0.1{ENTER}", smtp & "{ENTER}", "@No",
              "127.0.0.1{ENTER}", pop3 & "{ENTER}", "@No", "Anna Rossi{ENTER}", "{ENTER}", "{ESC}",
              "@Impostazioni", "@Almanacco", "@No", "{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Minimo 8 caratteri", u.Parlato())
        Dim file = IO.File.ReadAllBytes(Path.Combine(u.Dati, "Impostazioni", "em1.wlc"))
        ' The raw file must not contain the password or the address as UTF-8 text.
        Assert.DoesNotContain("Segreta1!", Text.Encoding.UTF8.GetString(file))
        Assert.DoesNotContain("anna@example.org", Text.Encoding.UTF8.GetString(file))

        ' after a restart (without the almanac greeting) the account's prompts show what the file
        ' holds: Enter keeps each value
        u.Usa("{ESC}", "@Posta elettronica", "@Configurazione accounts", "@Inserisci Account 1",
              "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Inserisci l'indirizzo email anna@example.org", u.Parlato())
        ' Nine asterisks, one for each character of the stored password.
        Assert.Contains("Inserisci la password *********", u.Parlato())
        ' Keeping every value with Enter must leave the file byte for byte as it was.
        Assert.Equal(file, IO.File.ReadAllBytes(Path.Combine(u.Dati, "Impostazioni", "em1.wlc")))
    End Sub

    <Fact>
    Public Sub M1_WinLucyAccountIsRequestedByMailThenInsertedReceivesAndIsDeleted()
        InArrivo("anna@example.org", "1", "From: Servizio WinLucy <support@mailservice.example>" & vbLf & "To: anna@example.org" & vbLf &
                 "Subject: Benvenuta" & vbLf & "Date: Mon, 14 Dec 2026 10:00:00 +0100" & vbLf & vbLf & "Il tuo account e' attivo." & vbLf)
        Dim u As New Utente(registrato:=True)
        ' anna.rossi lacks a domain and is refused, and ten backspaces clear its ten characters;
        ' password1 is refused as well, and nine backspaces clear it before Segreta1! is typed.
        u.Usa("{ESC}", "@Posta elettronica", "@Configurazione accounts", "@Richiedi account email Winlucy",
              "Anna{ENTER}", "Rossi{ENTER}", "anna.rossi{ENTER}", "{BS}{BS}{BS}{BS}{BS}{BS}{BS}{BS}{BS}{BS}anna.rossi@example.org{ENTER}", "{ENTER}", "password1{ENTER}",
              "{BS}{BS}{BS}{BS}{BS}{BS}{BS}{BS}{BS}Segreta1!{ENTER}", "{ENTER}",
              "@Configurazione accounts", "@Inserisci Account WinLucy", "@Sì", "anna@example.org{ENTER}", "{ENTER}", "Segreta1!{ENTER}", "Anna Rossi{ENTER}", "{ENTER}",
              "@Posta in arrivo", "{ENTER}", "{ESC}",
              "@Configurazione accounts", "@Elimina Account WinLucy", "@Sì", "{ENTER}", "{ESC}", "@Esci", "@Esci senza spegnere")
        ' the request went to the WinLucy mail service (the stand-in, by WinLucy.exe.config's setting)
        Dim richiesta = Assert.Single(Utente.Ricevuti(posta, "support@mailservice.example"))
        Assert.Contains("Subject: Richiesta attivazione email Winlucy", richiesta)
        Assert.Contains("anna.rossi@example.org", richiesta)
        Assert.Contains("Indirizzo email non valido", u.Parlato())
        Assert.Contains("Password non valida", u.Parlato())
        ' the WinLucy account received by POP3 from the service's fixed host, then was deleted
        Assert.Contains("1 nuovo messaggio nell'account WinLucy", u.Parlato())
        ' Exactly one message is in Ricevute, and its file name contains the subject in lower
        ' case.
        Assert.Contains("benvenuta.eml", Assert.Single(Cartella(u, "Ricevute")))
        ' Deleting the account removes its settings file.
        Assert.False(File.Exists(Path.Combine(u.Dati, "Impostazioni", "emwlc.wlc")))
    End Sub

    <Fact>
    Public Sub M2_NewMessageToAContactATypedAndARecentRecipientIsSentWithItsAttachment()
        Dim u As New Utente(registrato:=True)
        Account1(u)
        Directory.CreateDirectory(Path.Combine(u.Dati, "Posta"))
        ' One recent recipient is seeded before the message is written.
        File.WriteAllLines(Path.Combine(u.Dati, "Posta", "Recipients.txt"), {"carla@example.org"})
        Directory.CreateDirectory(Path.Combine(u.Dati, "Documenti"))
        File.WriteAllText(Path.Combine(u.Dati, "Documenti", "lettera.txt"), "Cara Carla, ecco la lettera.")
        u.Usa("{ESC}", "@Posta elettronica", "@Nuovo messaggio",
              "@Seleziona dalla rubrica", "@S.r.l. Unipersonale Garrovel", "@Sì",
              "@Aggiungi manualmente", "luca{ENTER}", "{BS}{BS}{BS}{BS}luca@example.org{ENTER}", "@No",
              "@Sì", "@carla@example.org", "@No", "@No",
              "Prova con allegato{ENTER}", "@Sì", "@lettera.txt", "@No",
              "Ciao a tutti.", "{ALT}", "@Invia messaggio", "{ENTER}", "{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Indirizzo email non valido", u.Parlato())
        ' Outbox, then Sent
        Assert.Empty(Cartella(u, "InUscita"))
        Assert.Contains("Subject: Prova con allegato", File.ReadAllText(Assert.Single(Cartella(u, "Inviate"))))
        For Each destinatario In {"sviluppo@azienda.example", "luca@example.org", "carla@example.org"}
            Dim arrivato = Assert.Single(Utente.Ricevuti(posta, destinatario))
            Assert.Contains("Subject: Prova con allegato", arrivato)
            Assert.Contains("Ciao a tutti.", arrivato)
            Assert.Contains("lettera.txt", arrivato)
            ' Newlines are removed before comparing because the attachment's base64 may be split
            ' across lines.
            Assert.Contains(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("Cara Carla, ecco la lettera.")), arrivato.Replace(vbCrLf, ""))
        Next
        ' All three recipients end up in the file in alphabetical order, not in the order they
        ' were added; the assertion requires that exact order.
        Assert.Equal({"carla@example.org", "luca@example.org", "sviluppo@azienda.example"}, File.ReadAllLines(Path.Combine(u.Dati, "Posta", "Recipients.txt")))
    End Sub

    <Fact>
    Public Sub M2_AMessageSavedAsDraftStaysInBozzeUnsent()
        Dim u As New Utente(registrato:=True)
        Account1(u)
        u.Usa("{ESC}", "@Posta elettronica", "@Nuovo messaggio", "@Aggiungi manualmente", "luca@example.org{ENTER}", "@No", "@No", "@No",
              "Da finire{ENTER}", "@No", "Prima riga", "{ALT}", "@Salva nelle bozze", "{ESC}", "@Esci", "@Esci senza spegnere")
        ' Exactly one draft, carrying the recipient and the subject.
        Dim bozza = File.ReadAllText(Assert.Single(Cartella(u, "Bozze")))
        Assert.Contains("luca@example.org", bozza)
        Assert.Contains("Subject: Da finire", bozza)
        ' Nothing reached the recipient, so saving a draft does not send it.
        Assert.Empty(Utente.Ricevuti(posta, "luca@example.org"))
    End Sub

    <Fact>
    Public Sub M3_InboxReceivesTwoMessagesMarksTheUnreadSavesAnAttachmentAndAddsTheSender()
        InArrivo("anna@example.org", "1", Cena)
        InArrivo("anna@example.org", "2", Orario)
        Dim u As New Utente(registrato:=True)
        Account1(u)
        ' The doubled quote in the step is a single quote character.
        u.Usa("{ESC}", "@Posta elettronica", "@Posta in arrivo", "{ENTER}", "@, non letto""Carla",
              "{ALT}", "@Salva allegati", "{ENTER}",
              "{ALT}", "@Aggiungi ai contatti", "Bianchi{ENTER}", "Carla{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}",
              "{ENTER}", "{ENTER}", "{ENTER}", "{ENTER}", "{ESC}", "{ESC}", "{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("2 nuovi messaggi nell'account 1", u.Parlato())
        ' A list entry shows the unread marker, the sender's quoted name and address, the subject
        ' and the number of attachments.
        Assert.Contains(", non letto""Carla Bianchi"" <carla@example.org> Orario 1 allegato", u.Parlato())
        Assert.Contains("Ti mando l'orario.", u.Parlato())
        ' both left the server for Ricevute; the one read is no more unread
        Assert.Empty(Utente.Ricevuti(posta, "anna@example.org"))
        Dim ricevute = Cartella(u, "Ricevute")
        Assert.Equal(2, ricevute.Length)
        ' UnreadList.txt holds the full path of each unread message, as GetFiles returns it; only
        ' the one not opened remains.
        Assert.Equal({ricevute.Single(Function(f) f.EndsWith("cena.eml"))}, File.ReadAllLines(Path.Combine(u.Dati, "Posta", "Ricevute", "UnreadList.txt")))
        Assert.Equal("Lunedi 9-12", File.ReadAllText(Path.Combine(u.Dati, "Documenti", "orario.txt")))
        ' Rubrica.xml is read as UTF-16 (Encoding.Unicode) before looking for the sender's
        ' address.
        Assert.Contains("carla@example.org", File.ReadAllText(Path.Combine(u.Dati, "Rubrica", "Rubrica.xml"), Text.Encoding.Unicode))
    End Sub

    <Fact>
    Public Sub M3_AWrongPasswordIsRefusedByThePop3ServerAndReported()
        InArrivo("anna@example.org", "1", Cena)
        Dim u As New Utente(registrato:=True)
        Account1(u, "Sbagliata1!")
        u.Usa("{ESC}", "@Posta elettronica", "@Posta in arrivo", "{ENTER}", "{ENTER}", "{ESC}", "@Esci", "@Esci senza spegnere")
        ' With the wrong password stored, the error is spoken, the message stays on the server and
        ' Ricevute gets nothing.
        Assert.Contains("Errore durante la ricezione della posta", u.Parlato())
        Assert.Single(Utente.Ricevuti(posta, "anna@example.org"))
        Assert.Empty(Cartella(u, "Ricevute"))
    End Sub

    <Fact>
    Public Sub M3_ReplyToAllGoesToTheSenderAndTheOtherRecipientsWithTheOriginalQuoted()
        Dim u As New Utente(registrato:=True)
        Account1(u)
        Metti(u, "Ricevute", "20261214193000000 cena.eml", Cena)
        ' The three {No} answers come before the reply text is typed, as with a new message.
        u.Usa("{ESC}", "@Posta elettronica", "@Posta in arrivo", "{ENTER}", "{ENTER}", "{ALT}", "@Rispondi a tutti", "@No", "@No", "@No",
              "Ci saremo.", "{ALT}", "@Invia messaggio", "{ENTER}", "{ESC}", "{ESC}", "@Esci", "@Esci senza spegnere")
        ' Each of the sender, the other To address and the Cc address gets one reply with the R:
        ' prefix and the quoted original.
        For Each destinatario In {"mario@example.org", "luca@example.org", "carla@example.org"}
            Dim risposta = Assert.Single(Utente.Ricevuti(posta, destinatario))
            Assert.Contains("Subject: R: Cena", risposta)
            Assert.Contains("Messaggio originale", risposta)
            Assert.Contains("Venite a cena sabato?", risposta)
        Next
        ' The copy address stays in Cc on the reply to the sender.
        Assert.Contains("Cc: carla@example.org", Utente.Ricevuti(posta, "mario@example.org")(0))
        ' The account's own address is left out of the reply.
        Assert.Empty(Utente.Ricevuti(posta, "anna@example.org"))
    End Sub

    <Fact>
    Public Sub M3_ForwardAsksTheRecipientAndCarriesTheAttachment()
        Dim u As New Utente(registrato:=True)
        Account1(u)
        Metti(u, "Ricevute", "20261214201500000 orario.eml", Orario)
        u.Usa("{ESC}", "@Posta elettronica", "@Posta in arrivo", "{ENTER}", "{ENTER}", "{ALT}", "@Inoltra messaggio",
              "@Aggiungi manualmente", "luca@example.org{ENTER}", "@No", "@No", "@No",
              "{ALT}", "@Invia messaggio", "{ENTER}", "{ESC}", "{ESC}", "@Esci", "@Esci senza spegnere")
        Dim inoltro = Assert.Single(Utente.Ricevuti(posta, "luca@example.org"))
        Assert.Contains("Subject: I: Orario", inoltro)
        Assert.Contains("Ti mando l'orario.", inoltro)
        Assert.Contains("orario.txt", inoltro)
        ' The base64 of the eleven attachment bytes is sixteen characters, short enough to be
        ' found without removing line breaks.
        Assert.Contains(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("Lunedi 9-12")), inoltro)
    End Sub

    <Fact>
    Public Sub M3_DeleteMovesAMessageToTheTrashAndArchiveToTheReceivedArchive()
        Dim u As New Utente(registrato:=True)
        Account1(u)
        Metti(u, "Ricevute", "20261214193000000 cena.eml", Cena)
        Metti(u, "Ricevute", "20261214201500000 orario.eml", Orario)
        ' The step starting with a double quote and a name chooses that message; it is deleted,
        ' and then the remaining one is archived.
        u.Usa("{ESC}", "@Posta elettronica", "@Posta in arrivo", "{ENTER}", "@""Mario", "{ALT}", "@Elimina messaggio",
              "{ALT}", "@Archivia messaggio", "{ENTER}", "{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Empty(Cartella(u, "Ricevute"))
        ' Both messages keep their file names when moved.
        Assert.EndsWith("20261214193000000 cena.eml", Assert.Single(Cartella(u, "Eliminata")))
        Assert.EndsWith("20261214201500000 orario.eml", Assert.Single(Cartella(u, "Archivio Ricevute")))
    End Sub

    <Fact>
    Public Sub M4_SentArchiveTrashDraftsAndOutboxListReadMoveAndDelete()
        Dim u As New Utente(registrato:=True)
        Account1(u)
        Metti(u, "Inviate", "20261214100000000 auguri.eml", "From: anna@example.org" & vbLf & "To: luca@example.org" & vbLf & "Subject: Auguri" & vbLf &
              "Date: Mon, 14 Dec 2026 10:00:00 +0100" & vbLf & vbLf & "Buon compleanno!" & vbLf)
        Metti(u, "Bozze", "20261214110000000 spesa.eml", "From: anna@example.org" & vbLf & "To: carla@example.org" & vbLf & "Subject: Spesa" & vbLf &
              "Date: Mon, 14 Dec 2026 11:00:00 +0100" & vbLf & vbLf & "Pane e latte" & vbLf)
        ' The sent message is read, then archived; from the sent archive it is deleted, then
        ' deleted for good from the trash; the draft is opened and sent, and the outbox is opened
        ' last.
        u.Usa("{ESC}", "@Posta elettronica",
              "@Posta inviata", "{ENTER}", "{ESC}", "{ALT}", "@Archivia messaggio", "{ENTER}",
              "@Archivio posta inviata", "{ENTER}", "{ALT}", "@Elimina messaggio", "{ENTER}",
              "@Cestino", "{ENTER}", "{ALT}", "@Elimina definitivamente", "{ENTER}",
              "@Bozze", "{ENTER}", "@No", "@No", "@No", "{ENTER}", "@No", "{ALT}", "@Invia messaggio", "{ENTER}", "{ESC}",
              "@Posta in uscita", "{ENTER}", "{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Buon compleanno!", u.Parlato())
        ' The sent message passed through the archive and the trash and left both.
        Assert.Empty(Cartella(u, "Archivio Inviate"))
        Assert.Empty(Cartella(u, "Eliminata"))
        Assert.Empty(Cartella(u, "InUscita"))
        ' the draft, sent: it arrived and is in Sent (the draft stays in Bozze)
        Dim spesa = Assert.Single(Utente.Ricevuti(posta, "carla@example.org"))
        Assert.Contains("Subject: Spesa", spesa)
        Assert.Contains("Pane e latte", spesa)
        ' Inviate holds only the sent draft, whose file name ends with the draft's word, since the
        ' earlier sent message was moved out.
        Assert.EndsWith(" spesa.eml", Assert.Single(Cartella(u, "Inviate")))
    End Sub

    <Fact>
    Public Sub M5_SimplifiedModeAsksOneRecipientAndTheCleanUpRemovesARecentOne()
        Dim u As New Utente(registrato:=True)
        Account1(u)
        Directory.CreateDirectory(Path.Combine(u.Dati, "Posta"))
        File.WriteAllLines(Path.Combine(u.Dati, "Posta", "Recipients.txt"), {"carla@example.org", "luca@example.org"})
        ' The choices in Impostazioni remove one recent recipient; in simplified mode a new
        ' message is written to one recipient picked from the recent list.
        u.Usa("{ESC}", "@Impostazioni", "@Modalità posta elettronica", "@Sì", "@Sì", "@carla@example.org", "@Sì", "{ENTER}", "{ESC}",
              "@Posta elettronica", "@Nuovo messaggio", "@luca@example.org", "Saluti{ENTER}", "A presto.", "{ALT}", "@Invia messaggio", "{ENTER}",
              "{ESC}", "@Esci", "@Esci senza spegnere")
        ' The settings file holds exactly one byte; Select converts it to Integer so the
        ' comparison is between two Integer sequences.
        Assert.Equal({1}, File.ReadAllBytes(Path.Combine(u.Dati, "Impostazioni", "email.wlc")).Select(Function(b) CInt(b)))
        ' Only the recipient that was not removed remains, and sending to it adds no duplicate.
        Assert.Equal({"luca@example.org"}, File.ReadAllLines(Path.Combine(u.Dati, "Posta", "Recipients.txt")))
        Assert.Contains("Subject: Saluti", Assert.Single(Utente.Ricevuti(posta, "luca@example.org")))
    End Sub

End Class
