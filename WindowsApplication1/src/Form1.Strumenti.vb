' Menu actions of the main form's tools area: a support request and group subscribe or unsubscribe
' mails sent over SMTP, a chained calculator, a date and time readout, a stopwatch, a countdown,
' an image viewer, a user data summary, a remote session start, temporary file cleanup, scanner
' choice and speech setup. Each action is a chain of modal dialogs (string prompts, yes/no, list
' picks, messages), and each result is read after ShowDialog returns. Many actions set inApp to
' True on entry and call EsciDaApp as they leave. Settings shared through Common are changed in
' memory first and then written by the matching Save method. OpenSettings fills ListBox2 from a
' menu list, and EnterSettings runs the entry at the selected index of that same list.
Option Explicit On
Imports TalteVan
Imports System.Net.Mail

Partial Public Class Form1
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' Asks for the requester's email and then for the message text. Cancelling either prompt ends
    ''' the method with nothing sent. The two answers become a plain-text body that is mailed with
    ''' SSL through an account whose SMTP host and port come from application settings. Success and
    ''' failure each get their own message dialog.
    ''' </summary>
    Private Sub RequireSupport()

        Dim sEmailRichiedente As String = ""
        Dim sRichiesta As String = ""
        ' The Email input type limits this prompt to an email address. The second prompt uses the
        ' default type.
        Dim infRichE As New Winlucy.Dialogs.WinlucyRichiediStringa("Email richiedente: ", "", Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Email)
        infRichE.ShowDialog()
        If infRichE.DialogResult = Windows.Forms.DialogResult.OK Then
            sEmailRichiedente = infRichE.Value
            Dim infRichM As New Winlucy.Dialogs.WinlucyRichiediStringa("Messaggio: ", "")
            infRichM.ShowDialog()
            If infRichM.DialogResult = Windows.Forms.DialogResult.OK Then
                sRichiesta = infRichM.Value
                ' The body is the user's email on one line and the request text on the next,
                ' separated by vbNewLine.
                Dim sMsg As String = "email dell'utente: " & sEmailRichiedente & vbNewLine & "Richiesta: " & sRichiesta
                ' Any exception lands in the Catch, whether it comes from building the addresses,
                ' from a malformed sender or from a server that cannot be reached. Only the
                ' generic failure text is shown, not the exception detail.
                Try
                    Dim account As New EMAIL_ACCOUNT
                    account.UserName = "richieste@servizio.example"
                    account.Password = "PASSWORD_PLACEHOLDER"
                    account.NomeCompleto = "Assistenza Tecnica"
                    account.sServerSmtp = My.Settings.ServerSmtpAssistenza
                    account.bEnableSSLSmtp = True
                    account.iPortaSmtp = My.Settings.PortaSmtpAssistenza
                    Dim msg As New System.Net.Mail.MailMessage
                    msg.IsBodyHtml = False
                    msg.From = New System.Net.Mail.MailAddress(account.UserName)
                    With msg
                        .To.Add("sviluppo@sviluppatori.example")
                        .Subject = "Richiesta assistenza Winlucy"
                        .Body = sMsg
                    End With
                    Dim sr As New System.Net.Mail.SmtpClient
                    sr.Host = account.sServerSmtp
                    sr.Port = account.iPortaSmtp
                    sr.Credentials = New System.Net.NetworkCredential(account.UserName, account.Password)
                    sr.EnableSsl = account.bEnableSSLSmtp
                    ' Send is synchronous, so the form waits here until the server accepts or
                    ' rejects the message.
                    sr.Send(msg)
                    Dim msgEsito As New Messaggio, sTmp As String
                    sTmp = "Richiesta avvenuta con successo. Premi invio."
                    msgEsito.sLabel = sTmp
                    msgEsito.ShowDialog()
                Catch ex As Exception
                    Dim msgEsito As New Messaggio, sTmp As String
                    sTmp = "Invio richiesta non riuscito. Premi invio."
                    msgEsito.sLabel = sTmp
                    msgEsito.ShowDialog()
                End Try
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs a chained calculator. Each round reads a first number, an operator from
    ''' Common.Operatori and a second number, then computes the result, which becomes the first
    ''' number offered in the next round. Example: 3 + 4 gives 7, the next round opens prefilled
    ''' with 7, and choosing × with 2 then gives 14. bExit is never changed inside the loop, so the
    ''' only ways out are cancelling a prompt or escaping the operator list, and each of them calls
    ''' EsciDaApp.
    ''' </summary>
    Private Sub OpenCalcolatrice()

        inApp = True
        Dim sOperando As String
        Dim dRisultato As Double
        Dim bRisultato As Boolean = False
        ' dTmp holds the first operand. It starts at 0, so the very first prompt shows 0.
        Dim dTmp As Double = 0
        Dim bExit As Boolean = False
        While bExit = False
            Dim InfoInput As Winlucy.Dialogs.WinlucyRichiediStringa
            ' Once a round has produced a result, the prompt's caption and its prefilled value
            ' switch to the result text and the result value.
            If bRisultato Then
                dTmp = dRisultato
                InfoInput = New Winlucy.Dialogs.WinlucyRichiediStringa(Common.gsMsg_Risultato, CStr(dTmp), Winlucy.Dialogs.WinlucyRichiediStringa.InputType.VirgolaMobile)
                InfoInput.Text = Common.gsMsg_Risultato
            Else
                InfoInput = New Winlucy.Dialogs.WinlucyRichiediStringa(Common.gsMsg_PrimoTermine, CStr(dTmp), Winlucy.Dialogs.WinlucyRichiediStringa.InputType.VirgolaMobile)
                InfoInput.Text = Common.gsMsg_PrimoTermine
            End If
            ' The prompt takes only a number, and not an empty text, so CDbl below always parses.
            InfoInput.MinLength = 1
            InfoInput.ShowDialog()
            If InfoInput.DialogResult = Windows.Forms.DialogResult.Cancel Then
                EsciDaApp()
                Exit Sub
            End If
            ' CDbl parses using the current culture's decimal separator, which Value uses.
            dTmp = CDbl(InfoInput.Value)
            'select operatore
            Dim SelOp As New SelezionaStringaInLista
            SelOp.sLabel = Common.gsMsg_SelOp
            Dim iPos As Integer = 0
            ' The loop variable serves only as a counter. Each operator is copied by index into
            ' stringhe, and ReDim Preserve grows the array by one slot per step. sOperando is
            ' reused below to hold the chosen operator.
            For Each sOperando In Common.Operatori
                ReDim Preserve SelOp.stringhe(iPos)
                SelOp.stringhe(iPos) = Common.Operatori(iPos)
                iPos += 1
            Next
            SelOp.ShowDialog()
            ' Escaping the list ends the whole calculator session, not just the current round.
            If SelOp.escape Then
                EsciDaApp()
                Exit Sub
            Else
                ' sResult must equal one of the Case constants below. Any other text leaves dRisultato
                ' unchanged from the previous round (0 at first), yet bRisultato still becomes True.
                sOperando = SelOp.sResult
            End If
            'secondo termine
            Dim InfoInput2 As New Winlucy.Dialogs.WinlucyRichiediStringa(Common.gsMsg_SecondoTermine, "", Winlucy.Dialogs.WinlucyRichiediStringa.InputType.VirgolaMobile)
            InfoInput2.Text = Common.gsMsg_SecondoTermine
            InfoInput2.MinLength = 1
            InfoInput2.ShowDialog()
            If InfoInput2.DialogResult = Windows.Forms.DialogResult.Cancel Then
                EsciDaApp()
                Exit Sub
            End If
            Dim dSecondoTermine As Double
            ' MinLength 1 and the floating-point input type feed CDbl in the same way as for the
            ' first operand.
            dSecondoTermine = CDbl(InfoInput2.Value)
            Dim bDivisionePerZero As Boolean = False
            'calcolo
            Select Case sOperando
                Case Common.gsMsg_Moltiplicato
                    dRisultato = dTmp * dSecondoTermine
                Case Common.gsMsg_Diviso
                    ' The divisor is compared exactly with 0. On division by zero bRisultato is not
                    ' set, so the next round prompts again with the previous value. Example: 6 ÷ 0
                    ' shows the message, then reopens the prompt prefilled with 6.
                    If dSecondoTermine = 0 Then
                        bDivisionePerZero = True
                    Else
                        dRisultato = dTmp / dSecondoTermine
                    End If
                Case Common.gsMsg_Meno
                    dRisultato = dTmp - dSecondoTermine
                Case Common.gsMsg_Piu
                    dRisultato = dTmp + dSecondoTermine
            End Select
            ' Only a round that completes sets bRisultato. It is never reset, so every later round
            ' prefills the most recent result.
            If bDivisionePerZero Then
                Dim msg As New Messaggio With {.sLabel = Common.gsMsg_DivPerZero}
                msg.ShowDialog()
            Else
                bRisultato = True
            End If
        End While
    End Sub
    ''' <summary>
    ''' Reads the current date and time and shows them in one message: weekday, day, month name and
    ''' year, followed by hours and minutes. The seconds are read but not shown.
    ''' </summary>
    Private Sub OpenControlloDataOra()

        inApp = True
        Dim dayInt As Integer = Date.Now.Day
        Dim monthInt As Integer = Date.Now.Month
        Dim yearInt As Integer = Date.Now.Year
        Dim hourInt As Integer = Date.Now.Hour
        Dim minuteInt As Integer = Date.Now.Minute
        Dim secondInt As Integer = Date.Now.Second
        ' Weekday returns 1 for Sunday through 7 for Saturday under the default first day of the
        ' week, and GetNomeGiorno receives that number.
        Dim giornoSettimana As String = Common.GetNomeGiorno(Weekday(DateSerial(yearInt, monthInt, dayInt)))
        Dim msg As New Messaggio
        ' Numbers are converted with ToString, so no leading zero is added. For example, 9:05 is
        ' shown as 9 and 5 joined by gsMsg_SpazioESpazio.
        msg.sLabel = giornoSettimana & " " & dayInt.ToString & " " & Common.GetNomeMese(monthInt) & " " & yearInt.ToString & Common.gsMsg_SonoLe & hourInt.ToString & Common.gsMsg_SpazioESpazio & minuteInt.ToString
        msg.ShowDialog()
        EsciDaApp()

    End Sub
    ''' <summary>
    ''' Opens the stopwatch as a modal dialog and ends the session when it closes.
    ''' </summary>
    Private Sub OpenCronometro()

        inApp = True
        Dim crono As New Cronometro
        crono.ShowDialog()
        EsciDaApp()

    End Sub
    ''' <summary>
    ''' Collects minutes and then seconds for a countdown, each from a digits-only prompt prefilled
    ''' with 0, and opens the countdown dialog with them. Cancelling either prompt ends the session
    ''' before the countdown starts.
    ''' </summary>
    Private Sub OpenContoRovescia()

        inApp = True
        Dim contoRovescia As New CountDown
        Dim infMin As New Winlucy.Dialogs.WinlucyRichiediStringa(Common.gsMsg_InserisciMinuti, 0, Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Numeri)
        ' MinLength 0 lets the user confirm an empty field. The Val conversion below turns empty
        ' text into 0.
        infMin.MinLength = 0
        infMin.MaxLength = 60
        infMin.Text = Common.gsMsg_InserisciMinuti
        infMin.ShowDialog()
        If infMin.DialogResult = Windows.Forms.DialogResult.Cancel Then
            EsciDaApp()
            Exit Sub
        End If
        ' Val reads the leading digits and gives 0 for empty text. For example, "12" gives 12
        ' minutes and "" gives 0.
        contoRovescia.StartMinuti = CInt(Val(infMin.Value))
        Dim InfoSec As New Winlucy.Dialogs.WinlucyRichiediStringa(Common.gsMsg_InserisciSecondi, 0, Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Numeri)
        InfoSec.MinLength = 0
        InfoSec.MaxLength = 60
        InfoSec.Text = Common.gsMsg_InserisciSecondi
        InfoSec.ShowDialog()
        If InfoSec.DialogResult = Windows.Forms.DialogResult.Cancel Then
            EsciDaApp()
            Exit Sub
        End If
        ' Seconds are converted the same way as minutes. The countdown dialog receives both values
        ' before it is shown.
        contoRovescia.StartSecondi = CInt(Val(InfoSec.Value))
        contoRovescia.ShowDialog()
        EsciDaApp()

    End Sub
    ''' <summary>
    ''' Opens the image viewer as a modal dialog and ends the session when it closes.
    ''' </summary>
    Private Sub OpenImmagini()

        inApp = True
        Dim visualizzatore As New VisualizzaImmagini
        visualizzatore.ShowDialog()
        EsciDaApp()

    End Sub
    ''' <summary>
    ''' Shows the group information text and asks for confirmation. It then picks a configured mail
    ''' account and sends an empty subscribe mail to the group address through that account's SMTP
    ''' server.
    ''' </summary>
    Private Sub OpenIscrizioneGruppoWinLucy()

        inApp = True
        Dim infoInformativaGruppo As New VisualizzaTesto()
        infoInformativaGruppo.bLetturaAutomatica = Common.gbAutoReadMode
        ' The text resource shown is the current second-level list choice held in
        ' sSceltaListaSecondoLivello.
        infoInformativaGruppo.sRisorsaDaVisualizzare = sSceltaListaSecondoLivello
        infoInformativaGruppo.ShowDialog()
        Dim infoSi As New SiNo()
        infoSi = New SiNo()
        Dim sTmp As String
        sTmp = Common.gsMsg_VuoiIScrivertiAlGruppoWL
        infoSi.sLabel = sTmp
        ' escape is preset to True, so the method leaves at the check below unless the dialog sets
        ' escape to False.
        infoSi.escape = True
        infoSi.ShowDialog()
        If infoSi.escape Then
            EsciDaApp()
            Exit Sub
        End If
        Dim msg As New Messaggio
        ' Any answer other than the yes text reaches the final Else, which only ends the session.
        If infoSi.sResult = Common.gsMsg_Si Then
            Dim account As New EMAIL_ACCOUNT
            ' Account choice works like this. If none of the three accounts is defined, the user
            ' is told and the session ends. If exactly one is defined, it is loaded directly. If
            ' two or more are defined, the user picks from a list of only the defined ones.
            If (Common.Account1Definito() = False) And (Common.Account2Definito() = False) And (Common.AccountWLDefinito() = False) Then
                sTmp = Common.gsMsg_NoAccountDef
                msg.sLabel = sTmp
                msg.ShowDialog()
                EsciDaApp()
                Exit Sub
            ElseIf (Common.Account1Definito() = True) And (Common.Account2Definito() = False) And (Common.AccountWLDefinito() = False) Then
                Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNT1)
            ElseIf (Common.Account1Definito() = False) And (Common.Account2Definito() = True) And (Common.AccountWLDefinito() = False) Then
                Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNT2)
            ElseIf (Common.Account1Definito() = False) And (Common.Account2Definito() = False) And (Common.AccountWLDefinito() = True) Then
                Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNTWL)
            Else
                ' Entries are appended in the fixed order 1, 2, WL, and undefined accounts are
                ' skipped. Example: with accounts 1 and WL defined, stringhe holds two entries and
                ' ipos ends at 2.
                Dim SelAc As New SelezionaStringaInLista
                SelAc.sLabel = Common.gsMsg_SelAccount
                Dim ipos As Integer = 0
                If Common.Account1Definito() Then
                    ReDim Preserve SelAc.stringhe(ipos)
                    SelAc.stringhe(ipos) = Common.gsMsg_Account1
                    ipos += 1
                End If
                If Common.Account2Definito() Then
                    ReDim Preserve SelAc.stringhe(ipos)
                    SelAc.stringhe(ipos) = Common.gsMsg_Account2
                    ipos += 1
                End If
                If Common.AccountWLDefinito() Then
                    ReDim Preserve SelAc.stringhe(ipos)
                    SelAc.stringhe(ipos) = Common.gsMsg_AccountWL
                    ipos += 1
                End If
                SelAc.ShowDialog()
                If SelAc.escape Then
                    EsciDaApp()
                    Exit Sub
                Else
                    Dim sScelta As String
                    sScelta = SelAc.sResult
                    ' The chosen text is matched against the same constants used to build the
                    ' list, and the match picks the settings file to load.
                    If sScelta = Common.gsMsg_Account1 Then
                        Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNT1)
                    ElseIf sScelta = Common.gsMsg_Account2 Then
                        Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNT2)
                    ElseIf sScelta = Common.gsMsg_AccountWL Then
                        Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNTWL)
                    End If
                End If
            End If
            ' A failure while building or sending the mail is reported with the exception message
            ' appended to gsMsg_ErroreRich.
            Try
                Dim mailIscrizione As New MailMessage()
                mailIscrizione.IsBodyHtml = False
                mailIscrizione.From = New System.Net.Mail.MailAddress(account.UserName)
                With mailIscrizione
                    .To.Add("gruppo-esempio+subscribe@googlegroups.com")
                    .Subject = "Iscrizione al gruppo su WinLucy"
                    ' The body is left empty, and the recipient address alone marks this as a
                    ' subscribe request.
                    .Body = ""
                End With
                Dim clientSmtp As New SmtpClient
                clientSmtp.Host = account.sServerSmtp
                clientSmtp.Port = account.iPortaSmtp
                clientSmtp.Credentials = New System.Net.NetworkCredential(account.UserName, account.Password)
                clientSmtp.EnableSsl = account.bEnableSSLSmtp
                ' The progress message is issued before Send, which blocks until the server
                ' answers.
                Common.MessaggioBS(Common.gsMsg_InvioRichInCorso, False)
                clientSmtp.Send(mailIscrizione)
                ' On success two messages follow in order: the request-sent notice, then
                ' gsMsg_RispMsgVuotoEmailIscrizioneGruppoWL. The same Messaggio instance is reused
                ' for both.
                sTmp = Common.gsMsg_RichOk
                msg.sLabel = sTmp
                msg.ShowDialog()
                sTmp = Common.gsMsg_RispMsgVuotoEmailIscrizioneGruppoWL
                msg.sLabel = sTmp
                msg.ShowDialog()
                EsciDaApp()
            Catch ex As Exception
                sTmp = Common.gsMsg_ErroreRich & ex.Message
                msg.sLabel = sTmp
                msg.ShowDialog()
                EsciDaApp()
            End Try
        Else
            EsciDaApp()
        End If

    End Sub
    ''' <summary>
    ''' Follows the subscribe flow without the information text. It asks for confirmation, makes the
    ''' same account choice, and then sends an empty mail to the group's unsubscribe address with
    ''' its own subject.
    ''' </summary>
    Private Sub OpenAnnullaIscrizioneGruppoWinLucy()

        inApp = True
        Dim infoSi As New SiNo
        infoSi = New SiNo
        Dim sTmp As String
        sTmp = Common.gsMsg_AnnullareIscrizioneAlGruppoWL
        infoSi.sLabel = sTmp
        ' As in the subscribe flow, escape stays True unless the dialog clears it, and in that
        ' case the method leaves at the next check.
        infoSi.escape = True
        infoSi.ShowDialog()
        If infoSi.escape Then
            EsciDaApp()
            Exit Sub
        End If
        Dim msg As New Messaggio
        If infoSi.sResult = Common.gsMsg_Si Then
            Dim account As New EMAIL_ACCOUNT
            ' Same account rules as the subscribe flow: no account ends the session, exactly one
            ' is loaded directly, and two or more are offered in a list.
            If (Common.Account1Definito() = False) And (Common.Account2Definito() = False) And (Common.AccountWLDefinito() = False) Then
                sTmp = Common.gsMsg_NoAccountDef
                msg.sLabel = sTmp
                msg.ShowDialog()
                EsciDaApp()
                Exit Sub
            ElseIf (Common.Account1Definito() = True) And (Common.Account2Definito() = False) And (Common.AccountWLDefinito() = False) Then
                Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNT1)
            ElseIf (Common.Account1Definito() = False) And (Common.Account2Definito() = True) And (Common.AccountWLDefinito() = False) Then
                Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNT2)
            ElseIf (Common.Account1Definito() = False) And (Common.Account2Definito() = False) And (Common.AccountWLDefinito() = True) Then
                Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNTWL)
            Else
                Dim SelAc As New SelezionaStringaInLista
                SelAc.sLabel = Common.gsMsg_SelAccount
                Dim ipos As Integer = 0
                If Common.Account1Definito() Then
                    ReDim Preserve SelAc.stringhe(ipos)
                    SelAc.stringhe(ipos) = Common.gsMsg_Account1
                    ipos += 1
                End If
                If Common.Account2Definito() Then
                    ReDim Preserve SelAc.stringhe(ipos)
                    SelAc.stringhe(ipos) = Common.gsMsg_Account2
                    ipos += 1
                End If
                If Common.AccountWLDefinito() Then
                    ReDim Preserve SelAc.stringhe(ipos)
                    SelAc.stringhe(ipos) = Common.gsMsg_AccountWL
                    ipos += 1
                End If
                SelAc.ShowDialog()
                If SelAc.escape Then
                    EsciDaApp()
                    Exit Sub
                Else
                    Dim sScelta As String
                    sScelta = SelAc.sResult
                    If sScelta = Common.gsMsg_Account1 Then
                        Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNT1)
                    ElseIf sScelta = Common.gsMsg_Account2 Then
                        Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNT2)
                    ElseIf sScelta = Common.gsMsg_AccountWL Then
                        Common.LoadAccountSettings(account, Common.NOMEFILE_ACCOUNTWL)
                    End If
                End If
            End If
            Try
                Dim mailIscrizione As New MailMessage()
                mailIscrizione.IsBodyHtml = False
                mailIscrizione.From = New System.Net.Mail.MailAddress(account.UserName)
                With mailIscrizione
                    ' Only the recipient address and the subject differ from the subscribe mail.
                    ' The body is empty here too.
                    .To.Add("gruppo-esempio+unsubscribe@googlegroups.com")
                    .Subject = "Annullamento iscrizione al gruppo su WinLucy"
                    .Body = ""
                End With
                Dim clientSmtp As New SmtpClient
                clientSmtp.Host = account.sServerSmtp
                clientSmtp.Port = account.iPortaSmtp
                clientSmtp.Credentials = New System.Net.NetworkCredential(account.UserName, account.Password)
                clientSmtp.EnableSsl = account.bEnableSSLSmtp
                Common.MessaggioBS(Common.gsMsg_InvioRichInCorso, False)
                clientSmtp.Send(mailIscrizione)
                sTmp = Common.gsMsg_RichOk
                msg.sLabel = sTmp
                msg.ShowDialog()
                ' The closing message is the same one the subscribe flow shows after a successful
                ' send.
                sTmp = Common.gsMsg_RispMsgVuotoEmailIscrizioneGruppoWL
                msg.sLabel = sTmp
                msg.ShowDialog()
                EsciDaApp()
            Catch ex As Exception
                sTmp = Common.gsMsg_ErroreRich & ex.Message
                msg.sLabel = sTmp
                msg.ShowDialog()
                EsciDaApp()
            End Try
        Else
            EsciDaApp()
        End If

    End Sub
    ''' <summary>
    ''' Loads the registration data from datiUtente.xml in the settings folder. It lists the data
    ''' one labelled field per row in a list dialog that serves only for display, since its
    ''' selection is not read. A final message says where to write to request changes.
    ''' </summary>
    Private Sub OpenDatiUtente()

        inApp = True
        Dim du As New WinlucyRegistrazione.UserData
        ' The path is the settings folder, a backslash and the file name. The fields read below
        ' come from the loaded UserData.
        du.LoadFromFile(Common.CARTELLA_IMPOSTAZIONI & "\" & "datiUtente.xml")
        Dim mostraDatiAccount As New SelezionaStringaInLista
        Dim sTmp As String
        sTmp = "Riepilogo degli account"
        mostraDatiAccount.sLabel = sTmp
        ReDim Preserve mostraDatiAccount.stringhe(11)
        mostraDatiAccount.stringhe(0) = "Account registrazione: "
        mostraDatiAccount.stringhe(1) = "Nome: " & du.sNome
        mostraDatiAccount.stringhe(2) = "Cognome: " & du.sCognome
        mostraDatiAccount.stringhe(3) = "Indirizzo: " & du.sIndirizzo
        mostraDatiAccount.stringhe(4) = "Cap: " & du.sCap
        mostraDatiAccount.stringhe(5) = "Comune: " & du.sComune
        mostraDatiAccount.stringhe(6) = "Provincia: " & du.sProvincia
        mostraDatiAccount.stringhe(7) = "Codice Fiscale: " & du.sCodiceFiscale
        mostraDatiAccount.stringhe(8) = "Telefono: " & du.sTelefono
        mostraDatiAccount.stringhe(9) = "Tipo disabilità: " & du.sDisabilita
        mostraDatiAccount.stringhe(10) = "Email: " & du.sEmail
        mostraDatiAccount.ShowDialog()
        Dim msgDatiAccount As New Messaggio
        msgDatiAccount.sLabel = "Per richiedere la modifica dei dati, scrivere a:  " & "assistenza@ente.example. " & "Premi invio."
        msgDatiAccount.ShowDialog()

    End Sub
    ''' <summary>
    ''' Starts a remote support session for this window's handle and turns the result into an info
    ''' string. That string is shown only when it contains the text "Password". The session is then
    ''' closed whether or not anything was shown.
    ''' </summary>
    Private Sub OpenAvvioSessioneRemota()

        inApp = True
        Dim sInfo As String
        sInfo = RemoteSupport.getInfoString(RemoteSupport.startTeamViewer(Handle()))
        If sInfo.Contains("Password") Then
            Dim vt As New VisualizzaTesto()
            vt.sTestoDaVisualizzare = sInfo
            ' Automatic reading is turned off, so the text is shown without being read aloud at
            ' once.
            vt.bLetturaAutomatica = False
            vt.ShowDialog()
        End If
        RemoteSupport.closeTeamViewr()
        EsciDaApp()

    End Sub
    ''' <summary>
    ''' Deletes temporary files through File.DeleteTemporaryWindowsFiles and then shows the
    ''' completion message.
    ''' </summary>
    Private Sub OpenPuliziaComputer()

        inApp = True
        File.DeleteTemporaryWindowsFiles()
        Dim sTmp As String
        sTmp = "Pulizia computer terminata. Premi Invio."
        Dim mioMsgBox As New Messaggio
        mioMsgBox.sLabel = sTmp
        mioMsgBox.ShowDialog()
        EsciDaApp()

    End Sub
    ''' <summary>
    ''' Replaces ListBox2's items with the names from menuImpostazioni1 when Braille is in use, and
    ''' from menuImpostazioni otherwise, then moves focus to the list. Item order matches menu
    ''' order, and EnterSettings relies on that when it maps the selected index back to a menu
    ''' entry.
    ''' </summary>
    Private Sub OpenSettings()

        ListBox2.Items.Clear()
        If Common.useBraille = True Then
            Dim t As WinlucyMenuItem
            For Each t In Me.menuImpostazioni1
                ListBox2.Items.Add(t.Name)
            Next
            ListBox2Focus()
        Else
            Dim t As WinlucyMenuItem
            For Each t In Me.menuImpostazioni
                ListBox2.Items.Add(t.Name)
            Next
            ListBox2Focus()
        End If

    End Sub
    ''' <summary>
    ''' Lets the user choose the scanner, with the one saved in gsNomeScanner preselected. It then
    ''' asks whether reading should start on its own after a scan, and both answers are stored in
    ''' Common.
    ''' </summary>
    Private Sub OpenScanner()

        inApp = True
        Dim msgErrore As New Messaggio()
        Dim infSceltaScanner As SelezionaStringaInLista
        Try
            ' Without an OCR engine the method shows the message and returns before any dialog or
            ' setting change.
            If (Common.Engine Is Nothing) Then
                Dim msg As New Messaggio
                Dim sTmp As String
                sTmp = "FineReader non trovato. Premi invio."
                msg.sLabel = sTmp
                msg.ShowDialog()
                Exit Sub
            End If
            infSceltaScanner = New SelezionaStringaInLista
            infSceltaScanner.sLabel = Common.gsMsg_SelezionaScanner
            infSceltaScanner.stringhe = FineReaderOcr.GetScannersList
            Dim i As Integer = 0
            Dim iElemento As Integer = 0
            Dim s As String
            ' The name match ignores case. When no entry matches, index 0 stays preselected, and
            ' when several match, the last one wins. Example: a saved name of "scanner b" with the
            ' list "Scanner A", "Scanner B" preselects index 1.
            For Each s In infSceltaScanner.stringhe
                If s.ToLower = Common.gsNomeScanner.ToLower Then
                    iElemento = i
                End If
                i = i + 1
            Next
            infSceltaScanner.iElemToSelect = iElemento
            infSceltaScanner.ShowDialog()
            If infSceltaScanner.escape Then
                Exit Sub
            Else
                Common.gsNomeScanner = infSceltaScanner.sResult
            End If
        Catch ex As Exception
            Dim sTmp As String
            sTmp = Common.gsMsg_ErroreRich & ex.StackTrace.ToString
            msgErrore.sLabel = sTmp
            msgErrore.ShowDialog()
        End Try
        Dim mioInfo As New SiNo()
        Dim sTmp1 As String
        sTmp1 = Common.gsMsg_AvviaLetturaAutomaticoDopoScansione
        mioInfo.sLabel = sTmp1
        mioInfo.escape = False
        ' The dialog opens on the current setting, so confirming without changing it keeps the
        ' setting as it is.
        mioInfo.defaultOption = Common.gbStartAutoReadAfterScan
        mioInfo.ShowDialog()
        If mioInfo.escape = True Then
            Exit Sub
        Else
            If mioInfo.sResult = Common.gsMsg_Si Then
                Common.gbStartAutoReadAfterScan = True
            Else
                Common.gbStartAutoReadAfterScan = False
            End If
            ' SaveScannerSettings is reached only on this branch, so escaping the second question
            ' leaves the new values in memory without this save.
            Common.SaveScannerSettings(Common.NOMEFILE_SCANNER_SETTINGS)
        End If

    End Sub
    ''' <summary>
    ''' Runs the Open delegate of the menu entry at ListBox2's selected index, and does nothing when
    ''' no item is selected. Any exception from the invoked entry is caught and ignored.
    ''' </summary>
    Private Sub EnterSettings()

        If Me.ListBox2.SelectedItem IsNot Nothing Then
            Try
                ' The row runs the entry of the menu OpenSettings filled the list from.
                If Common.useBraille Then
                    menuImpostazioni1(Me.ListBox2.SelectedIndex).Open.Invoke()
                Else
                    menuImpostazioni(Me.ListBox2.SelectedIndex).Open.Invoke()
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Configures speech output. If the user says no, speech is turned off, shut down and saved. If
    ''' the user says yes, a voice is initialised and a chain of setup dialogs runs. A step that is
    ''' abandoned restores the settings from before the chain and leaves without saving.
    ''' </summary>
    Private Sub OpenSintesiVocale()
        inApp = True
        Dim mioInfo As New SiNo
        Dim sTmp As String
        sTmp = Common.gsMsg_UsareSintesi
        mioInfo.sLabel = sTmp
        ' The dialog opens on the current useSpeech value.
        mioInfo.defaultOption = Common.useSpeech
        mioInfo.escape = False
        mioInfo.ShowDialog()
        If mioInfo.escape = True Then
            EsciDaApp()
            Exit Sub
        Else
            Dim mioMsgBox As New Messaggio
            ' For the no answer, speech is turned off, the engine is shut down and the change is
            ' saved right away before leaving.
            If mioInfo.sResult = Common.gsMsg_No Then
                Common.useSpeech = False
                shutDownSpeech()
                sTmp = Common.gsMsg_SintesiScaricata
                mioMsgBox.sLabel = sTmp
                mioMsgBox.ShowDialog()
                Common.SaveSpeechSettings(Common.NOMEFILE_SPEECH_SETTINGS)
                EsciDaApp()
                Exit Sub
            Else
                ' The saved voice and settings are tried first, and the first available voice only
                ' if that fails. The Then branch is empty, so success simply continues to the
                ' setup steps below.
                If Speech.initSpeech(Common.nomeSintesi, Common.volumeSintesi, Common.velocitaSintesi, Common.echoCarattere, Common.echoParola) Then
                Else
                    If Speech.initFirstAvailableSpeech() = False Then
                        sTmp = Common.gsMsg_NoSintesi
                        Dim msgNoSintesi As New Messaggio With {.sLabel = sTmp}
                        msgNoSintesi.ShowDialog()
                        Dim mioInfosTmp As New SiNo
                        sTmp = Common.gsMsg_ScaricareInstEspeak
                        mioInfosTmp.sLabel = sTmp
                        mioInfosTmp.escape = False
                        mioInfosTmp.ShowDialog()
                        ' Agreeing opens the download dialog and then saves the speech settings.
                        ' Declining turns speech off and leaves without saving.
                        If mioInfosTmp.sResult = Common.gsMsg_Si Then
                            Dim EspeakDwn As New EspeakDownload
                            EspeakDwn.ShowDialog()
                            Common.SaveSpeechSettings(Common.NOMEFILE_SPEECH_SETTINGS)
                            EsciDaApp()
                            Exit Sub
                        End If
                        Common.useSpeech = False
                        EsciDaApp()
                        Exit Sub
                    End If
                End If
                ' Takes a snapshot of every speech setting and of the current voice object before
                ' the setup steps, so that any step returning False can put the previous state
                ' back.
                Dim ustmp As Boolean = Common.useSpeech
                Dim sNomeSintesiTmp As String = Common.nomeSintesi
                Dim iVolumeSintesiTmp As Integer = Common.volumeSintesi
                Dim iVelocitaSintesiTmp As Integer = Common.velocitaSintesi
                Dim bEcoCaratteriTmp As Boolean = Common.echoCarattere
                Dim bEcoParoleTmp As Boolean = Common.echoParola
                Dim sintesiTmp As SpeechLib.SpVoice = Common.sintesi
                ' Setup runs as a fixed chain: voice first, then, if speech is still on, volume,
                ' rate, character echo and word echo. The first step that returns False restores
                ' the snapshot, reapplies its volume and rate to the engine, and leaves without
                ' saving.
                If Speech.SelectSpeech() = False Then
                    Common.useSpeech = ustmp
                    Common.nomeSintesi = sNomeSintesiTmp
                    Common.volumeSintesi = iVolumeSintesiTmp
                    Common.velocitaSintesi = iVelocitaSintesiTmp
                    Common.echoCarattere = bEcoCaratteriTmp
                    Common.echoParola = bEcoParoleTmp
                    ' The voice object is put back only when the SpeechLib engine is in use, that
                    ' is, when USEDOTNETSPEECH is False.
                    If Common.USEDOTNETSPEECH = False Then
                        If Common.sintesi Is Nothing Then
                            Common.sintesi = New SpeechLib.SpVoice
                        End If
                        Common.sintesi = sintesiTmp
                    End If
                    Speech.SetVolume(Common.volumeSintesi)
                    Speech.SetSpeechSpeed(Common.velocitaSintesi)
                    EsciDaApp()
                    Exit Sub
                Else
                    ' If SelectSpeech left speech off, the remaining steps are skipped and the
                    ' settings are saved as they are.
                    If Common.useSpeech Then
                        If Speech.SelectSpeechVolume() = False Then
                            Common.useSpeech = ustmp
                            Common.nomeSintesi = sNomeSintesiTmp
                            Common.volumeSintesi = iVolumeSintesiTmp
                            Common.velocitaSintesi = iVelocitaSintesiTmp
                            Common.echoCarattere = bEcoCaratteriTmp
                            Common.echoParola = bEcoParoleTmp
                            If Common.USEDOTNETSPEECH = False Then
                                If Common.sintesi Is Nothing Then
                                    Common.sintesi = New SpeechLib.SpVoice
                                End If
                                Common.sintesi = sintesiTmp
                            End If
                            Speech.SetVolume(Common.volumeSintesi)
                            Speech.SetSpeechSpeed(Common.velocitaSintesi)
                            EsciDaApp()
                            Exit Sub
                        End If
                        If Speech.SelectSpeechRate() = False Then
                            Common.useSpeech = ustmp
                            Common.nomeSintesi = sNomeSintesiTmp
                            Common.volumeSintesi = iVolumeSintesiTmp
                            Common.velocitaSintesi = iVelocitaSintesiTmp
                            Common.echoCarattere = bEcoCaratteriTmp
                            Common.echoParola = bEcoParoleTmp
                            If Common.USEDOTNETSPEECH = False Then
                                If Common.sintesi Is Nothing Then
                                    Common.sintesi = New SpeechLib.SpVoice
                                End If
                                Common.sintesi = sintesiTmp
                            End If
                            Speech.SetVolume(Common.volumeSintesi)
                            Speech.SetSpeechSpeed(Common.velocitaSintesi)
                            EsciDaApp()
                            Exit Sub
                        End If
                        If Speech.SelectEchoCaratteri() = False Then
                            Common.useSpeech = ustmp
                            Common.nomeSintesi = sNomeSintesiTmp
                            Common.volumeSintesi = iVolumeSintesiTmp
                            Common.velocitaSintesi = iVelocitaSintesiTmp
                            Common.echoCarattere = bEcoCaratteriTmp
                            Common.echoParola = bEcoParoleTmp
                            If Common.USEDOTNETSPEECH = False Then
                                If Common.sintesi Is Nothing Then
                                    Common.sintesi = New SpeechLib.SpVoice
                                End If
                                Common.sintesi = sintesiTmp
                            End If
                            Speech.SetVolume(Common.volumeSintesi)
                            Speech.SetSpeechSpeed(Common.velocitaSintesi)
                            EsciDaApp()
                            Exit Sub
                        End If
                        If Speech.SelectEchoParole() = False Then
                            Common.useSpeech = ustmp
                            Common.nomeSintesi = sNomeSintesiTmp
                            Common.volumeSintesi = iVolumeSintesiTmp
                            Common.velocitaSintesi = iVelocitaSintesiTmp
                            Common.echoCarattere = bEcoCaratteriTmp
                            Common.echoParola = bEcoParoleTmp
                            If Common.USEDOTNETSPEECH = False Then
                                If Common.sintesi Is Nothing Then
                                    Common.sintesi = New SpeechLib.SpVoice
                                End If
                                Common.sintesi = sintesiTmp
                            End If
                            Speech.SetVolume(Common.volumeSintesi)
                            Speech.SetSpeechSpeed(Common.velocitaSintesi)
                            EsciDaApp()
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If
        ' Reached when every step succeeds, or when speech was turned off during voice selection.
        ' In both cases the current settings are written before the session ends.
        Common.SaveSpeechSettings(Common.NOMEFILE_SPEECH_SETTINGS)
        EsciDaApp()

    End Sub

End Class
