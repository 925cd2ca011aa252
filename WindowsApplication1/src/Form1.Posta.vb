Imports WindowsApplication1.Winlucy.GUI

Partial Public Class Form1
    Inherits WinlucyForm

    ''' <summary>
    ''' Gives input back to the first-level list (ListBox1) and empties and disables ListBox2. It
    ''' undoes ListBox2Focus, so the two lists are never enabled at the same time.
    ''' </summary>
    Private Sub DoExit2()
        Me.ListBox1.Enabled = True
        Me.ListBox1.Focus()
        Me.ListBox2.Items.Clear()
        Me.ListBox2.Enabled = False
    End Sub
    ''' <summary>
    ''' Moves keyboard input to the second-level list and selects its first row. Callers fill
    ''' ListBox2 first, because SetSelected(0, True) raises ArgumentOutOfRangeException on an empty
    ''' list. ListBox1 is disabled afterwards so that only one list takes keys.
    ''' </summary>
    Private Sub ListBox2Focus()
        Me.ListBox2.Enabled = True
        Me.ListBox2.Focus()
        Me.ListBox2.SetSelected(0, True)
        Me.ListBox1.Enabled = False
    End Sub

    ''' <summary>
    ''' Opens the editor as a modal dialog. Unlike the app flows below, it neither sets inApp nor
    ''' calls EsciDaApp when the dialog closes.
    ''' </summary>
    Private Sub OpenEditor()
        Dim dlgEd As Editor
        dlgEd = New Editor()
        dlgEd.ShowDialog()
    End Sub


    Private Sub OpenOrganizer()
        ' Rows are added in array order, so a row's index in ListBox2 is the index into
        ' menuOrganizer that EnterOrganizer later uses.
        Me.ListBox2.Items.Clear()
        For i As Integer = 0 To Me.menuOrganizer.Length - 1
            Me.ListBox2.Items.Add(Me.menuOrganizer(i).Name)
        Next
        Me.ListBox2Focus()
    End Sub
    Private Sub EnterOrganizer()
        If (ListBox2.SelectedItem IsNot Nothing) Then
            Try
                ' The selected row index picks the menu entry directly. Any exception from its
                ' Open is dropped, and the list stays as it was with no message.
                Me.menuOrganizer(Me.ListBox2.SelectedIndex).Open()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs the agenda menu as a loop. Each chosen action runs and the same list is shown again,
    ''' until the user escapes, picks the back entry or picks text that matches no case. Every one
    ''' of those exits calls EsciDaApp.
    ''' </summary>
    Private Sub OpenAgenda()
        inApp = True
        ' A value of -1 means nothing has been chosen yet, so the first showing keeps the dialog's
        ' own preselection. Later rounds reopen on the last chosen item.
        Dim i As Integer = -1
        Dim dlgAgenda As SelezionaStringaInLista = New SelezionaStringaInLista()
        Dim arr() As String
        Dim indice As Integer = 0
        Dim s As String
        dlgAgenda.sLabel = Common.gsMsg_SelezionaSpazio
        arr = Common.Elenco_Menu_Agenda
        For Each s In arr
            ' The array grows by one slot per menu entry. Example: three entries give upper bounds
            ' 0, 1 and 2, each filled in turn.
            ReDim Preserve dlgAgenda.stringhe(indice)
            dlgAgenda.stringhe(indice) = s
            indice = indice + 1
        Next

        ' The loop has no condition. Only the Return statements inside it end the method.
        Do
            If (i <> -1) Then
                dlgAgenda.iElemToSelect = i
            End If
            ' The same dialog instance is reused each round, so its list of strings is built only
            ' once.
            dlgAgenda.ShowDialog()

            If (dlgAgenda.escape = True) Then
                Me.EsciDaApp()
                Return
            Else
                Dim str As String = dlgAgenda.sResult
                i = dlgAgenda.iResult
                ' Matching is by the exact text of the chosen item. Each item in
                ' Elenco_Menu_Agenda must equal one of these constants, or the quoted literal
                ' below, or the choice falls to Case Else and closes the agenda.
                Select Case str
                    Case Common.gsMenu_AppuntamentiOggi
                        Common.AgendaAppuntamenti.ConsultaAppuntamentiOdierni()

                    Case Common.gsMenu_TuttiGliAppuntamentiDaOggi
                        Common.AgendaAppuntamenti.ElencoAppuntamentiDaOggi()

                    Case Common.gsMenu_Calendario
                        Dim giorno As Integer = -1
                        Dim mese As Integer = -1
                        Dim anno As Integer = -1
                        Dim bRichiedi As Boolean = True
                        ' RichiediGGMMAA is called again for as long as it returns True. The three
                        ' values start at -1 and are passed to every call.
                        While (bRichiedi = True)
                            bRichiedi = Common.RichiediGGMMAA(giorno, mese, anno)
                        End While

                    Case Common.gsMenu_ConsultaAppuntam
                        Common.AgendaAppuntamenti.ConsultaAppuntamentiDaOggi()

                    Case Common.gsMenu_NuovoAppuntam
                        Common.AgendaAppuntamenti.NuovoAppuntamento()
                        ' The appointments file is written right after each change, so the change
                        ' is on disk before the menu reappears.
                        Common.AgendaAppuntamenti.SaveAppuntamentiSuFile(Common.NOMEFILE_APPUNTAMENTI)

                    Case Common.gsMenu_EliminaAppuntam
                        Common.AgendaAppuntamenti.EliminaAppuntamentodaOggi()
                        Common.AgendaAppuntamenti.SaveAppuntamentiSuFile(Common.NOMEFILE_APPUNTAMENTI)

                    Case "Modifica appuntamento"
                        Common.AgendaAppuntamenti.ModificaAppuntamentodaOggi()
                        Common.AgendaAppuntamenti.SaveAppuntamentiSuFile(Common.NOMEFILE_APPUNTAMENTI)

                    Case Common.gsMenu_Almanacco
                        ' Without a connection, the user hears the connection message instead. An
                        ' empty text from the fetch shows nothing, and the loop goes on.
                        If (Common.ConnectedToInternet() = True) Then
                            Dim testo As String = ""
                            testo = Almanacco.GetAlmanaccoFromTelevideo()
                            If (testo <> "") Then
                                ' The continue prompt is added after a line break and a space, so
                                ' it is read out after the content.
                                testo = testo & vbCrLf & " " & Common.gsMsg_PremiInvioPerCont
                                Dim dlg As New VisualizzaTesto
                                dlg.sTestoDaVisualizzare = testo
                                dlg.bLetturaAutomatica = Common.gbAutoReadMode
                                dlg.ShowDialog()
                            End If
                        Else
                            Dim msg As New Messaggio
                            msg.sLabel = Common.gsMsg_InternetKO
                            msg.ShowDialog()
                        End If

                    ' Only this exit also calls DoExit2, which hands focus back to ListBox1 before
                    ' EsciDaApp runs.
                    Case Common.gsMenu_Indietro
                        Me.DoExit2()
                        Me.EsciDaApp()
                        Return

                    Case Else
                        EsciDaApp()
                        Return
                End Select
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Uses the same menu loop as OpenAgenda, for the contact list: the last choice is preselected
    ''' again, and escape, the back entry or unknown text end the flow through EsciDaApp.
    ''' </summary>
    Private Sub OpenRubrica()
        inApp = True
        Dim i As Integer = -1
        Dim dlgSel As SelezionaStringaInLista = New SelezionaStringaInLista()
        Dim arr() As String
        Dim indice As Integer = 0
        Dim s As String
        dlgSel.sLabel = Common.gsMsg_SelezionaSpazio
        arr = Common.Elenco_Menu_Rubrica
        For Each s In arr
            ReDim Preserve dlgSel.stringhe(indice)
            dlgSel.stringhe(indice) = s
            indice = indice + 1
        Next
        Do
            If (i <> -1) Then
                dlgSel.iElemToSelect = i
            End If
            dlgSel.ShowDialog()

            If (dlgSel.escape = True) Then
                Me.EsciDaApp()
                Return
            Else
                Dim str As String = dlgSel.sResult
                i = dlgSel.iResult
                Select Case str
                    Case Common.gsMenu_NuovoNominativo
                        ' The contacts file is saved only when the operation reports True. A
                        ' cancelled or failed change leaves the file as it was.
                        If (Rubrica.NuovoNominativoRubrica(Common.NOMEFILE_RUBRICA) = True) Then
                            Rubrica.SaveContacts2XMLFile(Common.NOMEFILE_RUBRICA)
                        End If

                    Case Common.gsMenu_ConsultaRubrica
                        Rubrica.ConsultaRubrica(Common.NOMEFILE_RUBRICA)

                    Case Common.gsMenu_ModificaNominativo
                        If (Rubrica.ModificaRubrica(Common.NOMEFILE_RUBRICA) = True) Then
                            Rubrica.SaveContacts2XMLFile(Common.NOMEFILE_RUBRICA)
                        End If

                    Case Common.gsMenu_EliminaNominativo
                        If (Rubrica.EliminaNominativoRubrica(Common.NOMEFILE_RUBRICA) = True) Then
                            Rubrica.SaveContacts2XMLFile(Common.NOMEFILE_RUBRICA)
                        End If

                    Case Common.gsMenu_RicercaNominativo
                        Rubrica.RicercaInRubrica(Common.NOMEFILE_RUBRICA)

                    ' Unlike the agenda's back entry, this one does not call DoExit2.
                    Case Common.gsMenu_Indietro
                        EsciDaApp()
                        Return

                    Case Else
                        EsciDaApp()
                        Return
                End Select
            End If
        Loop
    End Sub
    '---------------------------------------------------------------------------------------
    Private Sub OpenMail()
        ' Fills ListBox2 in menuMail order, so EnterMail can use the row index as the array index.
        Me.ListBox2.Items.Clear()
        For i As Integer = 0 To Me.menuMail.Length - 1
            Me.ListBox2.Items.Add(Me.menuMail(i).Name)
        Next
        Me.ListBox2Focus()
    End Sub
    Private Sub EnterMail()
        If (ListBox2.SelectedItem IsNot Nothing) Then
            Try
                ' Exceptions from the entry's Open are dropped silently, as in the other Enter
                ' methods.
                Me.menuMail(Me.ListBox2.SelectedIndex).Open()
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub OpenNewMessage()
        ' No ShowDialog is called here. ComponiMessaggio receives a new, empty MailMessage, and
        ' EsciDaApp runs once that call returns.
        inApp = True
        Dim dlgMail As EMail = New EMail()
        Dim msg As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage
        dlgMail.ComponiMessaggio(False, msg, False, False, Nothing)
        Me.EsciDaApp()
    End Sub
    Private Sub OpenInBox()
        inApp = True
        Dim dlgMail As EMail = New EMail()
        ' The folder is assigned before ShowDialog, so the dialog opens on it. The openers below
        ' differ only in the folder constant they assign.
        dlgMail.CartellaCorrente = Common.CARTELLA_POSTA_RICEVUTE
        dlgMail.ShowDialog()
        Me.EsciDaApp()
    End Sub
    Private Sub OpenSentItems()
        inApp = True
        Dim dlgMail As EMail = New EMail()
        dlgMail.CartellaCorrente = Common.CARTELLA_POSTA_INVIATE
        dlgMail.ShowDialog()
        Me.EsciDaApp()
    End Sub
    Private Sub OpenOutBox()
        inApp = True
        Dim dlgMail As EMail = New EMail()
        dlgMail.CartellaCorrente = Common.CARTELLA_POSTA_INUSCITA
        dlgMail.ShowDialog()
        Me.EsciDaApp()
    End Sub
    Private Sub OpenDraft()
        inApp = True
        Dim dlgMail As EMail = New EMail()
        dlgMail.CartellaCorrente = Common.CARTELLA_POSTA_BOZZE
        dlgMail.ShowDialog()
        Me.EsciDaApp()
    End Sub
    Private Sub OpenDeletedEmails()
        inApp = True
        Dim dlgMail As EMail = New EMail()
        dlgMail.CartellaCorrente = Common.CARTELLA_POSTA_ELIMINATA
        dlgMail.ShowDialog()
        Me.EsciDaApp()
    End Sub
    Private Sub OpenInBoxArchive()
        inApp = True
        Dim dlgMail As EMail = New EMail()
        dlgMail.CartellaCorrente = Common.CARTELLA_ARCHIVIO_POSTA_RICEVUTE
        dlgMail.ShowDialog()
        Me.EsciDaApp()
    End Sub
    Private Sub OpenSentItemsArchive()
        inApp = True
        Dim dlgMail As EMail = New EMail()
        dlgMail.CartellaCorrente = Common.CARTELLA_ARCHIVIO_POSTA_INVIATE
        dlgMail.ShowDialog()
        Me.EsciDaApp()
    End Sub

    ''' <summary>
    ''' Builds the account menu: four fixed entries, then one removal entry for each defined
    ''' account, in the order 1, 2, WL. Example: with accounts 1 and WL defined, the upper bound
    ''' grows from 3 to 5, and indexes 4 and 5 hold the two removal entries.
    ''' </summary>
    Private Sub OpenAccountSettings()
        inApp = True

        Dim dlg As New SelezionaStringaInLista()
        dlg.sLabel = Common.gsMsg_SelAccountSpazio
        ' On a new dialog this ReDim creates four slots, 0 to 3, for the fixed entries.
        ReDim Preserve dlg.stringhe(3)

        Dim index As Integer = 3
        dlg.stringhe(0) = "Inserisci " & Common.gsMsg_Account1
        dlg.stringhe(1) = "Inserisci " & Common.gsMsg_Account2
        dlg.stringhe(2) = "Inserisci " & Common.gsMsg_AccountWL
        dlg.stringhe(3) = "Richiedi account email Winlucy"

        If (Common.Account1Definito()) Then
            index += 1
            ReDim Preserve dlg.stringhe(index)
            dlg.stringhe(index) = Common.gsMenu_Elimina & " " & Common.gsMsg_Account1
        End If
        If (Common.Account2Definito()) Then
            index += 1
            ReDim Preserve dlg.stringhe(index)
            dlg.stringhe(index) = Common.gsMenu_Elimina & " " & Common.gsMsg_Account2
        End If
        If (Common.AccountWLDefinito()) Then
            index += 1
            ReDim Preserve dlg.stringhe(index)
            dlg.stringhe(index) = Common.gsMenu_Elimina & " " & Common.gsMsg_AccountWL
        End If

        dlg.ShowDialog()

        If (dlg.escape = True) Then
            Me.EsciDaApp()
            Return
        End If

        ' The cases compare against the same concatenated texts used to build the list. Changing a
        ' label in one place without the other sends that choice to Case Else.
        Select Case dlg.sResult
            Case "Inserisci " & Common.gsMsg_Account1 'inserisci
                Me.EnterOnAccount1()
                Return

            Case "Inserisci " & Common.gsMsg_Account2 'inserisci
                Me.EnterOnAccount2()
                Return

            Case "Inserisci " & Common.gsMsg_AccountWL 'inserisci
                Me.EnterOnAccountWl()
                Return


            Case "Richiedi account email Winlucy"
                Me.RequireWinlucyMailAccount()
                Return

            Case Common.gsMenu_Elimina & " " & Common.gsMsg_Account1 'elimina
                Me.EnterRemoveAccount1()
                Return

            Case Common.gsMenu_Elimina & " " & Common.gsMsg_Account2 'elimina
                Me.EnterRemoveAccount2()
                Return

            Case Common.gsMenu_Elimina & " " & Common.gsMsg_AccountWL 'elimina
                Me.EnterRemoveAccountWl()
                Return

            Case Else
                Me.EsciDaApp()
                Return

        End Select
    End Sub
    ''' <summary>
    ''' If account 1 has no settings file, the user confirms, and a reset account is edited.
    ''' Otherwise the saved settings are loaded and offered for editing. In both paths the account
    ''' is saved, and the confirmation shown, only when EditDatiAccount returns True. Every path
    ''' ends in EsciDaApp.
    ''' </summary>
    Private Sub EnterOnAccount1()
        Dim msg As New Messaggio
        Dim acc As EMAIL_ACCOUNT = New EMAIL_ACCOUNT

        If (Not Common.Account1Definito) Then
            Dim dlg As New SiNo
            dlg.sLabel = Common.gsMsg_Account1NonDef
            ' escape is cleared before the dialog is shown, so after it closes a True value can
            ' only have been set by SiNo.
            dlg.escape = False
            dlg.ShowDialog()
            If (dlg.escape = True) Then
                Me.EsciDaApp()
                Return
            ElseIf (dlg.sResult = Common.gsMsg_No) Then
                Me.EsciDaApp()
                Return
            End If
            ' The new account starts from reset values, not from whatever EMAIL_ACCOUNT holds when
            ' it is created.
            Me.ResetEmailAccount(acc)
            If (Me.EditDatiAccount(acc) = True) Then
                Common.SaveAccountSettings(acc, Common.NOMEFILE_ACCOUNT1)
                msg.sLabel = Common.gsMsg_AccountSalvato
                msg.ShowDialog()
            End If
            Me.EsciDaApp()
            Return
        End If

        ' The stored values are loaded first, so the editing steps start from the current
        ' settings.
        Common.LoadAccountSettings(acc, Common.NOMEFILE_ACCOUNT1)

        If (Me.EditDatiAccount(acc) = True) Then
            Common.SaveAccountSettings(acc, Common.NOMEFILE_ACCOUNT1)
            msg.sLabel = Common.gsMsg_AccountSalvato
            msg.ShowDialog()
        End If

        Me.EsciDaApp()
    End Sub
    ''' <summary>
    ''' Same flow as EnterOnAccount1, but it reads and writes the second account's settings file.
    ''' </summary>
    Private Sub EnterOnAccount2()
        Dim msg As New Messaggio
        Dim acc As EMAIL_ACCOUNT = New EMAIL_ACCOUNT

        If (Not Common.Account2Definito) Then
            Dim dlg As New SiNo
            dlg.sLabel = Common.gsMsg_Account2NonDef
            dlg.escape = False
            dlg.ShowDialog()
            If (dlg.escape = True) Then
                Me.EsciDaApp()
                Return
            ElseIf (dlg.sResult = Common.gsMsg_No) Then
                Me.EsciDaApp()
                Return
            End If
            Me.ResetEmailAccount(acc)
            If (Me.EditDatiAccount(acc) = True) Then
                Common.SaveAccountSettings(acc, Common.NOMEFILE_ACCOUNT2)
                msg.sLabel = Common.gsMsg_AccountSalvato
                msg.ShowDialog()
            End If
            Me.EsciDaApp()
            Return
        End If

        Common.LoadAccountSettings(acc, Common.NOMEFILE_ACCOUNT2)

        If (Me.EditDatiAccount(acc) = True) Then
            Common.SaveAccountSettings(acc, Common.NOMEFILE_ACCOUNT2)
            msg.sLabel = Common.gsMsg_AccountSalvato
            msg.ShowDialog()
        End If

        Me.EsciDaApp()
    End Sub
    ''' <summary>
    ''' Same flow again for the WL account, but it uses the Winlucy-specific reset and edit methods,
    ''' which take server data from application settings.
    ''' </summary>
    Private Sub EnterOnAccountWl()
        Dim msg As New Messaggio
        Dim acc As EMAIL_ACCOUNT = New EMAIL_ACCOUNT

        If (Not Common.AccountWLDefinito) Then
            Dim dlg As New SiNo
            dlg.sLabel = "Account Winlucy non definito. Aggiungerlo?"
            dlg.escape = False
            dlg.ShowDialog()
            If (dlg.escape = True) Then
                Me.EsciDaApp()
                Return
            ElseIf (dlg.sResult = Common.gsMsg_No) Then
                Me.EsciDaApp()
                Return
            End If
            Me.ResetEmailAccountWinLucy(acc)
            If (Me.EditDatiAccountWinlucy(acc) = True) Then
                Common.SaveAccountSettings(acc, Common.NOMEFILE_ACCOUNTWL)
                msg.sLabel = Common.gsMsg_AccountSalvato
                msg.ShowDialog()
            End If
            Me.EsciDaApp()
            Return
        End If

        Common.LoadAccountSettings(acc, Common.NOMEFILE_ACCOUNTWL)

        If (Me.EditDatiAccountWinlucy(acc) = True) Then
            Common.SaveAccountSettings(acc, Common.NOMEFILE_ACCOUNTWL)
            msg.sLabel = Common.gsMsg_AccountSalvato
            msg.ShowDialog()
        End If

        Me.EsciDaApp()
    End Sub

    ''' <summary>
    ''' Asks in turn for email, password and full name. A cancel at any prompt returns False before
    ''' acc is touched, because all fields are assigned together at the end. Servers and ports come
    ''' from My.Settings, and SSL is off for both SMTP and POP3. Example: a cancel at the password
    ''' prompt leaves acc with its loaded values, and the caller does not save.
    ''' </summary>
    Private Function EditDatiAccountWinlucy(ByRef acc As EMAIL_ACCOUNT) As Boolean
        Dim RetValue As Boolean
        Dim mail As String, pwd As String, nome As String
        Dim SMTP_HOSTNAME As String = My.Settings.ServerSmtpWinLucy, SMTP_PORT As Integer = My.Settings.PortaSmtpWinLucy, abilitaSSLSMTP As Boolean = False
        Dim POP3_HOSTNAME As String = My.Settings.ServerPop3WinLucy, POP3_PORT As Integer = My.Settings.PortaPop3WinLucy, AbilitaSSLPOP3 As Boolean = False
        Dim msg As Messaggio = New Messaggio

        Dim dlg As New Winlucy.Dialogs.WinlucyRichiediStringa("Email: ", "", Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Email)
        dlg.ShowDialog()
        If (dlg.DialogResult = DialogResult.Cancel) Then
            Return False
        End If
        mail = dlg.Value


        ' The password rule is only read out here. This method does not check the entered password
        ' against it.
        msg.sLabel = "La password deve essere di minimo 8 caratteri e deve contenere almeno un/una: maiuscola, minuscola, numero e carattere speciale."
        msg.ShowDialog()
        Dim dlg2 = New Winlucy.Dialogs.WinlucyRichiediStringa("Password: ", "", Winlucy.Dialogs.WinlucyRichiediStringa.InputType.PasswordAruba)
        dlg2.ShowDialog()
        If (dlg2.DialogResult = DialogResult.Cancel) Then
            Return False
        End If
        pwd = dlg2.Value


        Dim dlg3 = New Winlucy.Dialogs.WinlucyRichiediStringa("Nome e cognome: ", "")
        dlg3.ShowDialog()
        If (dlg3.DialogResult = DialogResult.Cancel) Then
            Return False
        End If
        nome = dlg3.Value

        ' All fields are written only after all three prompts returned a value, so acc is never
        ' left half-updated.
        acc.UserName = mail
        acc.Password = pwd
        acc.sServerSmtp = SMTP_HOSTNAME
        acc.iPortaSmtp = SMTP_PORT
        acc.bEnableSSLSmtp = abilitaSSLSMTP
        acc.sServerPop3 = POP3_HOSTNAME
        acc.iPortaPop3 = POP3_PORT
        acc.bEnableSSLPop3 = AbilitaSSLPOP3

        acc.NomeCompleto = nome
        RetValue = True
        Return RetValue
    End Function

    ''' <summary>
    ''' Collects name, surname, email and password, then mails them as one plain-text request from a
    ''' fixed sender account. A cancel at any prompt returns at once, without sending and without
    ''' calling EsciDaApp. The outcome of the send is read out in a Messaggio dialog.
    ''' </summary>
    Private Sub RequireWinlucyMailAccount()
        Dim nome As String = Nothing
        Dim cognome As String = Nothing
        Dim email As String = Nothing
        Dim pwd As String = Nothing
        Dim dlg = New Winlucy.Dialogs.WinlucyRichiediStringa("Nome: ", "")
        dlg.ShowDialog()
        If (dlg.DialogResult = DialogResult.Cancel) Then
            Return
        End If
        nome = dlg.Value

        Dim dlg10 = New Winlucy.Dialogs.WinlucyRichiediStringa("Cognome: ", "")
        dlg10.ShowDialog()
        If (dlg10.DialogResult = DialogResult.Cancel) Then
            Return
        End If
        cognome = dlg10.Value

        Dim dlg20 As New Winlucy.Dialogs.WinlucyRichiediStringa("Email: ", "", Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Email)
        dlg20.ShowDialog()
        If (dlg20.DialogResult = DialogResult.Cancel) Then
            Return
        End If
        email = dlg20.Value

        Dim msg As New Messaggio
        msg.sLabel = "La password deve essere di minimo 8 caratteri e deve contenere almeno un/una: maiuscola, minuscola, numero e carattere speciale."
        msg.ShowDialog()
        Dim dlg30 = New Winlucy.Dialogs.WinlucyRichiediStringa("Password: ", "", Winlucy.Dialogs.WinlucyRichiediStringa.InputType.PasswordAruba)
        dlg30.ShowDialog()
        If (dlg30.DialogResult = DialogResult.Cancel) Then
            Return
        End If
        pwd = dlg30.Value
        ' The body is the four values joined by CRLF, one per line, in the order name, surname,
        ' email, password.
        Dim sText As String = nome & vbCrLf & cognome & vbCrLf & email & vbCrLf & pwd

        ' Any exception from building the addresses or from Send reaches the Catch, which reads
        ' out only a generic failure message.
        Try
            Dim myaccount As EMAIL_ACCOUNT
            myaccount = New EMAIL_ACCOUNT
            myaccount.UserName = "requests@mailservice.example"
            myaccount.Password = "<SMTP_PASSWORD>"
            myaccount.NomeCompleto = "Garrovel"
            myaccount.sServerSmtp = My.Settings.ServerSmtpWinLucy
            ' EnableSsl on the client below follows this field, so this request travels on a
            ' connection without TLS. The host and port come from application settings.
            myaccount.bEnableSSLSmtp = False
            myaccount.iPortaSmtp = My.Settings.PortaSmtpWinLucy
            Dim mailMsg As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage
            mailMsg.IsBodyHtml = False
            mailMsg.From = New System.Net.Mail.MailAddress(myaccount.UserName)
            With mailMsg
                .To.Add("support@mailservice.example")
                .Subject = "Richiesta attivazione email Winlucy"
                .Body = sText
            End With

            Dim client As System.Net.Mail.SmtpClient = New Net.Mail.SmtpClient
            client.Host = myaccount.sServerSmtp
            client.Port = myaccount.iPortaSmtp
            client.Credentials = New Net.NetworkCredential(myaccount.UserName, myaccount.Password)
            client.EnableSsl = myaccount.bEnableSSLSmtp
            ' Send is synchronous, so the success message appears only after the server has
            ' accepted the message.
            client.Send(mailMsg)

            msg = New Messaggio
            msg.sLabel = "Richiesta avvenuta con successo. Premi invio."
            msg.ShowDialog()

        Catch ex As Exception
            msg = New Messaggio
            msg.sLabel = "Invio richiesta non riuscito. Premi invio."
            msg.ShowDialog()
        End Try

    End Sub


    ''' <summary>
    ''' Loads the account only so its user name can be read out in the question. escape is preset to
    ''' True, so the method goes on only if SiNo clears it, and the default answer is no. A yes
    ''' deletes the settings file. File.Delete raises no error for a missing file, but other IO
    ''' errors reach the Catch, which reads out ex.Message. Every path ends in EsciDaApp.
    ''' </summary>
    Private Sub EnterRemoveAccount1()
        Dim acc As EMAIL_ACCOUNT = New EMAIL_ACCOUNT
        Common.LoadAccountSettings(acc, Common.NOMEFILE_ACCOUNT1)
        Dim msg As Messaggio = New Messaggio

        Dim dlg As New SiNo
        dlg.sLabel = Common.gsMsg_Eliminare & " " & Common.gsMsg_Account1 & " " & acc.UserName & "?"
        dlg.defaultOption = False
        dlg.escape = True
        dlg.ShowDialog()
        If (dlg.escape = True) Then
            Me.EsciDaApp()
            Return
        End If
        If (dlg.sResult = Common.gsMsg_Si) Then
            Try
                System.IO.File.Delete(Common.NOMEFILE_ACCOUNT1)
                msg.sLabel = Common.gsMsg_Account1 & " " & acc.UserName & Common.gsMsg_EliminatoInvio
                msg.ShowDialog()
                Me.EsciDaApp()
            Catch ex As Exception
                msg.sLabel = Common.gsMsg_ErroreRich & ex.Message
                msg.ShowDialog()
                Me.EsciDaApp()
            End Try
        Else
            Me.EsciDaApp()
        End If
    End Sub
    ''' <summary>
    ''' Same removal flow as EnterRemoveAccount1, for the second account's settings file.
    ''' </summary>
    Private Sub EnterRemoveAccount2()
        Dim acc As EMAIL_ACCOUNT = New EMAIL_ACCOUNT
        Common.LoadAccountSettings(acc, Common.NOMEFILE_ACCOUNT2)
        Dim msg As Messaggio = New Messaggio

        Dim dlg As New SiNo
        dlg.sLabel = Common.gsMsg_Eliminare & " " & Common.gsMsg_Account2 & " " & acc.UserName & "?"
        dlg.defaultOption = False
        dlg.escape = True
        dlg.ShowDialog()
        If (dlg.escape = True) Then
            Me.EsciDaApp()
            Return
        End If
        If (dlg.sResult = Common.gsMsg_Si) Then
            Try
                System.IO.File.Delete(Common.NOMEFILE_ACCOUNT2)
                msg.sLabel = Common.gsMsg_Account2 & " " & acc.UserName & Common.gsMsg_EliminatoInvio
                msg.ShowDialog()
                Me.EsciDaApp()
            Catch ex As Exception
                msg.sLabel = Common.gsMsg_ErroreRich & ex.Message
                msg.ShowDialog()
                Me.EsciDaApp()
            End Try
        Else
            Me.EsciDaApp()
        End If
    End Sub
    ''' <summary>
    ''' Same removal flow for the WL account file. Here the message dialog is created only after the
    ''' escape check.
    ''' </summary>
    Private Sub EnterRemoveAccountWl()
        Dim acc As EMAIL_ACCOUNT = New EMAIL_ACCOUNT
        Dim dlg As SiNo
        Common.LoadAccountSettings(acc, Common.NOMEFILE_ACCOUNTWL)
        dlg = New SiNo
        dlg.sLabel = Common.gsMsg_Eliminare & " " & Common.gsMsg_AccountWL & " " & acc.UserName & "?"
        dlg.defaultOption = False
        dlg.escape = True
        dlg.ShowDialog()
        If (dlg.escape = True) Then
            Me.EsciDaApp()
            Return
        End If
        Dim msg As Messaggio = New Messaggio
        If (dlg.sResult = Common.gsMsg_Si) Then
            Try
                System.IO.File.Delete(Common.NOMEFILE_ACCOUNTWL)
                msg.sLabel = Common.gsMsg_AccountWL & " " & acc.UserName & Common.gsMsg_EliminatoInvio
                msg.ShowDialog()
                Me.EsciDaApp()
            Catch ex As Exception
                msg.sLabel = Common.gsMsg_ErroreRich & ex.Message
                msg.ShowDialog()
                Me.EsciDaApp()
            End Try
        Else
            Me.EsciDaApp()
        End If
    End Sub


    Private Sub OpenMedia()
        ' Fills ListBox2 in menuMedia order, so EnterMedia can use the row index as the array
        ' index.
        Me.ListBox2.Items.Clear()
        For i As Integer = 0 To Me.menuMedia.Length - 1
            Me.ListBox2.Items.Add(Me.menuMedia(i).Name)
        Next
        Me.ListBox2Focus()
    End Sub
    Private Sub EnterMedia()
        If (ListBox2.SelectedItem IsNot Nothing) Then
            Try
                ' Exceptions from the entry's Open are dropped without a message.
                Me.menuMedia(Me.ListBox2.SelectedIndex).Open()
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Keeps one player instance in Common.dlgMP and stores this form's position in mpx and mpy
    ''' first. If the player is hidden, it is made visible again without blocking, so EsciDaApp runs
    ''' at once. If a player exists but is not hidden, it is disposed and replaced by a new modal
    ''' one. If there is none, a new modal player is created.
    ''' </summary>
    Private Sub OpenPlayer()
        inApp = True
        Common.mpx = Me.Location.X: Common.mpy = Me.Location.Y
        If (Common.dlgMP IsNot Nothing) Then
            If (Common.MediaPlayerNascosto = True) Then
                Common.MediaPlayerNascosto = False
                Common.dlgMP.StartPosition = FormStartPosition.CenterParent
                Common.dlgMP.Visible = True
            Else
                ' The old instance is disposed before the new one is assigned, so only one player
                ' form exists at a time.
                Common.dlgMP.Dispose()
                Common.dlgMP = New MediaPlayer
                Common.MediaPlayerNascosto = False
                Common.dlgMP.ShowDialog()
            End If
        Else
            Common.dlgMP = New MediaPlayer
            Common.dlgMP.StartPosition = FormStartPosition.CenterParent
            Common.MediaPlayerNascosto = False
            Common.dlgMP.ShowDialog()
        End If
        Me.EsciDaApp()
    End Sub
    Private Sub OpenWebRadio()
        inApp = True
        If (Common.ConnectedToInternet() = False) Then
            Dim msg As New Messaggio
            msg.sLabel = Common.gsMsg_InternetKO
            msg.ShowDialog()
        Else
            WebRadio.GestisciWebRadio()
        End If
        Me.EsciDaApp()
    End Sub

    ''' <summary>
    ''' Does not set inApp or call EsciDaApp. Any existing instance is closed and disposed. If it
    ''' was hidden, its player and keyboard hook are released first. The connection check comes
    ''' after this, so even when offline the earlier instance is already gone.
    ''' </summary>
    Private Sub OpenYoutube()
        If (Common.dlgYT IsNot Nothing) Then
            If Common.YoutubeNascosto = True Then
                Common.dlgYT.wmPlayer.Dispose()
                ' The hook is released before the reference is dropped, because after that nothing
                ' else here can reach it.
                Common.dlgYT.kbHook.unHook()
                Common.dlgYT.kbHook = Nothing
                Common.YoutubeNascosto = False
            End If
            Common.dlgYT.Close()
            Common.dlgYT.Dispose()
        End If
        If (Common.ConnectedToInternet() = False) Then
            Dim msg As New Messaggio
            msg.sLabel = Common.gsMsg_InternetKO
            msg.ShowDialog()
            Return
        Else
            Common.dlgYT = New WebYouTube()
            Common.dlgYT.ShowDialog()
        End If

    End Sub
    Private Sub OpenInternet()
        ' Fills ListBox2 in menuInternet order, so EnterInternet can use the row index as the
        ' array index.
        Me.ListBox2.Items.Clear()
        For i As Integer = 0 To Me.menuInternet.Length - 1
            Me.ListBox2.Items.Add(Me.menuInternet(i).Name)
        Next
        Me.ListBox2Focus()
    End Sub
    Private Sub EnterInternet()
        If (Me.ListBox2.SelectedItem IsNot Nothing) Then
            Try
                ' Exceptions from the entry's Open are dropped without a message.
                Me.menuInternet(Me.ListBox2.SelectedIndex).Open()
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Shows the dialog only when a connection is available, otherwise the connection message. Both
    ''' paths end in EsciDaApp.
    ''' </summary>
    Private Sub OpenMarsilioEditori()
        inApp = True
        If (Common.ConnectedToInternet() = False) Then
            Dim msg As New Messaggio
            msg.sLabel = Common.gsMsg_InternetKO
            msg.ShowDialog()
        Else
            Dim dlg As New WindowsApplication1.Winlucy.Dialogs.MarsilioEditori
            dlg.ShowDialog()
        End If
        Me.EsciDaApp()
    End Sub

End Class
