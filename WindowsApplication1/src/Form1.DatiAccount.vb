' Adds the menu, keyboard and e-mail account code of the main form, which shows a list box of menu
' entries and runs the delegate bound to the chosen entry. The manual and exit menus are arrays of
' WinlucyMenuItem whose positions must match the rows of ListBox2, because the selected row index
' is used to find the entry. EditDatiAccount walks the user through a fixed chain of modal prompts
' (e-mail, password, SMTP server, port and SSL, POP3 server, port and SSL, full name). It writes
' the collected values into the account only when every step is valid.
' UpdateEmailServerConfigurationByEmail fills in server settings from the e-mail domain, and the
' two Reset methods clear an account to fixed defaults.
Imports Winlucy
Imports System.Management
Imports WindowsApplication1.Winlucy.GUI
Imports WindowsApplication1.Winlucy.Dialogs
Imports WindowsApplication1.Winlucy.DOC

Partial Public Class Form1
    Inherits Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' Pairs a menu caption with two delegates. In this file only Open is invoked, from the Enter
    ''' handlers, through the entry at the list box's selected index.
    ''' </summary>
    Private Structure WinlucyMenuItem
        Public Name As String
        Public Open As WinlucyRout
        Public Enter As WinlucyRout
        Public Sub New(ByVal aName As String, ByVal aOpen As WinlucyRout, ByVal aEnter As WinlucyRout)
            Name = aName
            Open = aOpen
            Enter = aEnter
        End Sub
    End Structure
    Public Delegate Sub WinlucyRout()
    ''' <summary>
    ''' Runs the Open delegate of the manual entry matching the selected row of ListBox2. Any
    ''' exception from that delegate is swallowed, so a failing entry leaves the menu as it was.
    ''' </summary>
    Private Sub EnterManual()
        If Not ListBox2.SelectedItem Is Nothing Then
            Try
                menuManuale(ListBox2.SelectedIndex).Open()
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Shows the selected manual in a modal text viewer. inApp stays True for as long as ShowDialog
    ''' blocks, and EsciDaApp sets it back to False once the viewer closes.
    ''' </summary>
    Private Sub OpenManualByItem()
        inApp = True
        Dim manuale As New VisualizzaTesto
        manuale.bLetturaAutomatica = gbAutoReadMode
        ' The viewer receives the entry caption with its marker removed, so it must match the
        ' resource name once trimmed.
        manuale.sRisorsaDaVisualizzare = RemoveChars(menuManuale(ListBox2.SelectedIndex).Name)
        manuale.ShowDialog()
        EsciDaApp()
    End Sub
    ''' <summary>
    ''' Removes every "(manuale)" marker and then trims the ends, for example "Guida (manuale)"
    ''' becomes "Guida".
    ''' </summary>
    Private Function RemoveChars(ByVal txt As String)
        Return txt.Replace("(manuale)", "").Trim
    End Function

    ''' <summary>
    ''' Fills ListBox2 with the exit menu captions in array order. EnterExit depends on this order,
    ''' because it maps the selected row straight back to menuEsci.
    ''' </summary>
    Private Sub OpenExit()
        ListBox2.Items.Clear()
        For Each ListItem As WinlucyMenuItem In menuEsci
            ListBox2.Items.Add(ListItem.Name)
        Next
        ListBox2Focus()
    End Sub
    ''' <summary>
    ''' Runs the Open delegate of the exit entry at the selected row, and any exception it throws is
    ''' ignored. Nothing happens when no row is selected.
    ''' </summary>
    Private Sub EnterExit()

        If Not ListBox2.SelectedItem Is Nothing Then
            Try
                menuEsci(ListBox2.SelectedIndex).Open()
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Asks the application to close without touching the machine. Any error is logged with its
    ''' message and stack trace, not rethrown.
    ''' </summary>
    Private Sub OpenEsciSenzaSpegnere()
        Try
            Log("Chiusura applicazione")
            Application.Exit()
        Catch ex As Exception
            Log("Errore " & ex.Message & " " & ex.StackTrace.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Logs the close, requests the application exit and then calls OpenNVDA inside the same Try.
    ''' An exception from either call is logged instead of propagating.
    ''' </summary>
    Private Sub OpenEsciSenzaSpegnereNvda()
        Try
            Log("Chiusura applicazione")
            Application.Exit()
            OpenNVDA()
        Catch ex As Exception
            Log("Errore " & ex.Message & " " & ex.StackTrace.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Starts the Windows shutdown tool with a power-off request and a zero-second delay.
    ''' </summary>
    Private Sub OpenSpegni()
        Process.Start("shutdown", "-s -t 00")
    End Sub

    ''' <summary>
    ''' Starts the Windows shutdown tool with a restart request and a zero-second delay.
    ''' </summary>
    Private Sub OpenRiavvia()
        Process.Start("shutdown", "-r -t 00")
    End Sub

    ''' <summary>
    ''' Clears the flag that OpenManualByItem sets while a modal viewer is open.
    ''' </summary>
    Private Sub EsciDaApp()
        inApp = False

    End Sub


    Private Sub Testo1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Testo1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub Testo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub Testo1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    End Sub

    ''' <summary>
    ''' Replaces the whole text of the zoom box with s.
    ''' </summary>
    Private Sub WriteStringToZoom(ByVal s As String)
        ZoomBox1.Text = s
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Wraps arrow-key navigation around ListBox1. The checks for Nothing and an empty list keep
    ''' SetSelected from receiving an index that is out of range.
    ''' </summary>
    Private Sub ListBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyUp
        If Not ListBox1 Is Nothing Then

            If ListBox1.Items.Count > 0 Then
                Select Case e.KeyCode
                    Case Keys.Up ' freccia su
                        ' When the first-item flag is set, Up jumps to the last row and clears the
                        ' flag. So each time the flag is set it causes exactly one wrap, e.g. with
                        ' 5 items the selection moves to index 4.
                        If primoElementoList1 Then
                            primoElementoList1 = False
                            ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                        End If

                    Case Keys.Down ' freccia giu
                        ' When the last-item flag is set, Down jumps back to row 0 and clears the
                        ' flag.
                        If ultimoElementoList1 Then
                            ultimoElementoList1 = False
                            ListBox1.SetSelected(0, True)
                        End If

                    Case Else
                End Select
            End If
        End If
    End Sub

    Private Sub ListBox1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles ListBox1.PreviewKeyDown


    End Sub
    ''' <summary>
    ''' Any key combination that includes Alt is reported as handled by returning True. The base
    ''' class never processes it, so Alt shortcuts and menu activation do not reach the form.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If ((keyData And Keys.Alt) = Keys.Alt) Then
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function

#Region "ApplicazionePrincipale"

#End Region

    Private Sub Form1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Enter

    End Sub

    ''' <summary>
    ''' Edits acc in place through modal prompts and returns True only after the full-name step
    ''' succeeds. It returns False on any cancel or escape. Each invalid answer shows a message and
    ''' jumps back with GoTo to the label of that same prompt, so earlier answers are kept and only
    ''' the failing field is asked again.
    ''' </summary>
    Private Function EditDatiAccount(ByRef acc As EMAIL_ACCOUNT) As Boolean
        Dim msg As New Messaggio
        Dim sUserName As String, sPassword As String, sSmtp As String
        Dim iPortaSmtp As Integer, bSmtpSSL As Boolean, sPop3 As String
        Dim iPortaPop3 As Integer, bPop3SSL As Boolean, sNomeCompleto As String

EmailChange:
        ' Every prompt starts from the account's current value, so the user can confirm the
        ' existing setting unchanged.
        Dim inputBox As New WinlucyRichiediStringa(Common.gsMsg_InserisciEmail, acc.UserName, WinlucyRichiediStringa.InputType.Email)
        inputBox.Text = "Email"
        inputBox.ShowDialog()
        If inputBox.DialogResult = DialogResult.Cancel Then
            Return False
        End If

        Dim sceltaSiNo As New SiNo
        sUserName = inputBox.Value
        ' An empty address and one rejected by Common.EmailValidation get the same message, and
        ' both return to the e-mail prompt.
        If Not sUserName = "" Then
            If Common.EmailValidation(sUserName) Then
Password:
                Dim inputBoxPwd As New WinlucyRichiediStringa(Common.gsMsg_InsPwd, acc.Password, WinlucyRichiediStringa.InputType.Password)
                ' The password dialog itself enforces at least 8 characters, so the empty check
                ' below applies only to what the dialog lets through.
                inputBoxPwd.MinLength = 8
                inputBoxPwd.Text = Common.gsMsg_InsPwd
                inputBoxPwd.ShowDialog()
                If inputBoxPwd.DialogResult = DialogResult.Cancel Then
                    Return False
                End If
                sPassword = inputBoxPwd.Value
                If Not sPassword = "" Then
                    ' The user name is stored before the server prompts because the
                    ' auto-configuration reads acc.UserName. This write and any defaults it fills
                    ' in remain in acc even if a later prompt is cancelled.
                    acc.UserName = sUserName
                    ' Fills in server defaults from the domain only when both server fields are
                    ' still empty. The SMTP and POP3 prompts that follow then show those defaults
                    ' as their starting values.
                    UpdateEmailServerConfigurationByEmail(acc)
SmtpServer:
                    Dim inputBoxSmtp As New WinlucyRichiediStringa(Common.gsMsg_SrvSmtp, acc.sServerSmtp)
                    inputBoxSmtp.ShowDialog()
                    If inputBoxSmtp.DialogResult = DialogResult.Cancel Then
                        Return False
                    End If
                    sSmtp = inputBoxSmtp.Value
                    If Not sSmtp = "" Then
SmtpPort:
                        Dim inputBoxSmtpPorta As New WinlucyRichiediStringa(Common.gsMsg_SrvSmtpPorta, acc.iPortaSmtp, WinlucyRichiediStringa.InputType.Numeri)
                        inputBoxSmtpPorta.Text = Common.gsMsg_SrvSmtpPorta
                        inputBoxSmtpPorta.ShowDialog()
                        If inputBoxSmtpPorta.DialogResult = DialogResult.Cancel Then
                            Return False
                        End If
                        ' The dialog value is converted implicitly to Integer here.
                        iPortaSmtp = inputBoxSmtpPorta.Value
                        ' For an Integer, comparing with Nothing means comparing with 0, so a port
                        ' of 0 is rejected and the SMTP port prompt is shown again.
                        If Not iPortaSmtp = Nothing Then
                            sceltaSiNo.sLabel = Common.gsMsg_SrvSmtpSSL
                            If acc.bEnableSSLSmtp Then
                                sceltaSiNo.defaultOption = True
                            Else
                                sceltaSiNo.defaultOption = False
                            End If
                            ' The same yes/no dialog is reused for both SSL questions, so escape
                            ' must be reset before each ShowDialog or an earlier escape would
                            ' count as a cancel.
                            sceltaSiNo.escape = False
                            sceltaSiNo.ShowDialog()
                            If sceltaSiNo.escape Then
                                Return False
                            End If
                            ' Any answer other than the "No" text counts as SSL enabled.
                            If sceltaSiNo.sResult = Common.gsMsg_No Then
                                bSmtpSSL = False
                            Else
                                bSmtpSSL = True
                            End If
POP3:
                            Dim inputBoxPop3 As New WinlucyRichiediStringa(Common.gsMsg_SrvPop3, acc.sServerPop3)
                            inputBoxPop3.ShowDialog()
                            If inputBoxPop3.DialogResult = DialogResult.Cancel Then
                                Return False
                            End If
                            sPop3 = inputBoxPop3.Value
                            If Not sPop3 = "" Then
POP3PORT:
                                Dim inputBoxPop3Porta As New WinlucyRichiediStringa(Common.gsMsg_SrvPop3Porta, acc.iPortaPop3, WinlucyRichiediStringa.InputType.Numeri)
                                inputBoxPop3Porta.Text = Common.gsMsg_SrvPop3Porta
                                inputBoxPop3Porta.ShowDialog()
                                If inputBoxPop3Porta.DialogResult = DialogResult.Cancel Then
                                    Return False
                                End If
                                iPortaPop3 = inputBoxPop3Porta.Value
                                ' As with the SMTP port, a POP3 port of 0 equals Nothing and sends
                                ' the user back to the POP3 port prompt.
                                If Not iPortaPop3 = Nothing Then
                                    sceltaSiNo.sLabel = Common.gsMsg_SrvPop3SSL
                                    If acc.bEnableSSLPop3 Then
                                        sceltaSiNo.defaultOption = True
                                    Else
                                        sceltaSiNo.defaultOption = False
                                    End If
                                    sceltaSiNo.escape = False
                                    sceltaSiNo.ShowDialog()
                                    If sceltaSiNo.escape Then
                                        Return False
                                    End If
                                    If sceltaSiNo.sResult = Common.gsMsg_No Then
                                        bPop3SSL = False
                                    Else
                                        bPop3SSL = True
                                    End If
NameComplete:
                                    Dim inputBoxNomeCompleto As New WinlucyRichiediStringa(Common.gsMsg_NomeCompleto, acc.NomeCompleto)
                                    inputBoxNomeCompleto.ShowDialog()
                                    If inputBoxNomeCompleto.DialogResult = DialogResult.Cancel Then
                                        Return False
                                    End If
                                    sNomeCompleto = inputBoxNomeCompleto.Value
                                    If Not sNomeCompleto = "" Then
                                        'il nome completo è valido
                                        acc.UserName = sUserName
                                        ' Every field is copied only here, after all prompts have
                                        ' passed, so a cancel before this point leaves the
                                        ' password, ports, SSL flags and full name unchanged.
                                        acc.Password = sPassword
                                        acc.sServerSmtp = sSmtp
                                        acc.iPortaSmtp = iPortaSmtp
                                        acc.bEnableSSLSmtp = bSmtpSSL
                                        acc.sServerPop3 = sPop3
                                        acc.iPortaPop3 = iPortaPop3
                                        acc.bEnableSSLPop3 = bPop3SSL
                                        acc.NomeCompleto = sNomeCompleto
                                        Return True
                                    Else
                                        'il nome completo non è valido
                                        msg.sLabel = Common.gsMsg_NomeNonValido
                                        msg.ShowDialog()
                                        ' An empty full name asks again for the name only, and all
                                        ' server answers already given are kept.
                                        GoTo NameComplete
                                    End If
                                Else
                                    'la porta POP3 non è valida
                                    msg.sLabel = Common.gsMsg_PortaServerNonValida
                                    msg.ShowDialog()
                                    GoTo POP3PORT
                                End If
                            Else
                                'il POP non è valido
                                msg.sLabel = Common.gsMsg_SrvPop3NonValido
                                msg.ShowDialog()
                                GoTo POP3
                            End If
                        Else
                            'la porta SMTP non è valida
                            msg.sLabel = Common.gsMsg_PortaServerNonValida
                            msg.ShowDialog()
                            GoTo SmtpPort
                        End If
                    Else
                        'il server Smtp non è valido
                        msg.sLabel = Common.gsMsg_SrvSmtpNonValido
                        msg.ShowDialog()
                        GoTo SmtpServer
                    End If
                Else
                    ' la password non è valida
                    msg.sLabel = Common.gsMsg_PwdNonValida
                    msg.ShowDialog()
                    GoTo Password
                End If
            Else
                'la mail non è valida
                msg.sLabel = Common.gsMsg_EmailSpazio & sUserName & Common.gsMsg_SpazioNonValida
                msg.ShowDialog()
                GoTo EmailChange
            End If
        Else
            ' An empty e-mail address ends up here and is reported with the same wording as an
            ' address that fails validation.
            msg.sLabel = Common.gsMsg_EmailSpazio & sUserName & Common.gsMsg_SpazioNonValida
            msg.ShowDialog()
            GoTo EmailChange
        End If
    End Function

    ''' <summary>
    ''' Same wrap-around arrow navigation as ListBox1, using its own pair of first- and last-item
    ''' flags.
    ''' </summary>
    Private Sub ListBox2_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox2.KeyUp
        If ListBox2 Is Nothing Then Exit Sub
        If ListBox2.Items.Count <= 0 Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Up ' freccia su
                If primoElementoList2 Then
                    primoElementoList2 = False
                    ListBox2.SetSelected(ListBox2.Items.Count - 1, True)
                End If

            Case Keys.Down ' freccia giu
                If ultimoElementoList2 Then
                    ultimoElementoList2 = False
                    ListBox2.SetSelected(0, True)
                End If

            Case Else
        End Select
    End Sub

    Private Sub ListBox2_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles ListBox2.PreviewKeyDown
    End Sub

    ''' <summary>
    ''' When winlucyExit is already set by the time the form first appears, the application closes
    ''' at once. Otherwise the form takes the focus.
    ''' </summary>
    Private Sub Form1_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown


        If winlucyExit Then
            Application.Exit()
        Else
            Me.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Fills in SMTP and POP3 host, port and SSL settings from a fixed table keyed by the e-mail
    ''' domain. Nothing is changed when the user name is empty, or when either server is already
    ''' set, so settings entered earlier are never overwritten. Any exception is swallowed and
    ''' leaves acc as it stood.
    ''' </summary>
    Public Sub UpdateEmailServerConfigurationByEmail(ByRef acc As EMAIL_ACCOUNT)
        Try
            If acc.UserName = "" Then
                Exit Sub
            End If
            If acc.sServerSmtp <> "" Then
                Exit Sub
            End If
            If acc.sServerPop3 <> "" Then
                Exit Sub
            End If
            Dim Domain As String
            Dim mID As Integer = acc.UserName.IndexOf("@")
            If mID = -1 Then
                Exit Sub
            Else
                Domain = acc.UserName.Substring(mID + 1).ToLower
            End If
            ' Each known domain sets all six server fields, including which of the two protocols
            ' uses SSL and on which port.
            Select Case Domain
                Case "fastwebnet.it"
                    acc.sServerSmtp = "smtp.fastwebnet.it"
                    acc.iPortaSmtp = 587
                    acc.bEnableSSLSmtp = True
                    acc.sServerPop3 = "pop.fastwebnet.it"
                    acc.iPortaPop3 = 110
                    acc.bEnableSSLPop3 = False
                Case "alice.it"
                    acc.sServerSmtp = "out.alice.it"
                    acc.iPortaSmtp = 587
                    acc.bEnableSSLSmtp = True
                    acc.sServerPop3 = "in.alice.it"
                    acc.iPortaPop3 = 110
                    acc.bEnableSSLPop3 = False
                Case "teletu.it"
                    acc.sServerSmtp = "smtp.teletu.it"
                    acc.iPortaSmtp = 587
                    acc.bEnableSSLSmtp = True
                    acc.sServerPop3 = "pop.teletu.it"
                    acc.iPortaPop3 = 110
                    acc.bEnableSSLPop3 = False
                Case "virgilio.it"
                    acc.sServerSmtp = "out.virgilio.it"
                    acc.iPortaSmtp = 587
                    acc.bEnableSSLSmtp = True
                    acc.sServerPop3 = "in.virgilio.it"
                    acc.iPortaPop3 = 110
                    acc.bEnableSSLPop3 = False
                Case "hotmail.it"
                    acc.sServerSmtp = "smtp.live.com"
                    acc.iPortaSmtp = 25
                    acc.bEnableSSLSmtp = False
                    acc.sServerPop3 = "pop3.live.com"
                    acc.iPortaPop3 = 995
                    acc.bEnableSSLPop3 = True
                Case "libero.it"
                    acc.sServerSmtp = "smtp.libero.it"
                    acc.iPortaSmtp = 465
                    acc.bEnableSSLSmtp = True
                    acc.sServerPop3 = "popmail.libero.it"
                    acc.iPortaPop3 = 995
                    acc.bEnableSSLPop3 = True
                Case "gmail.com"
                    acc.sServerSmtp = "smtp.gmail.com"
                    acc.iPortaSmtp = 587
                    acc.bEnableSSLSmtp = True
                    acc.sServerPop3 = "pop.gmail.com"
                    acc.iPortaPop3 = 995
                    acc.bEnableSSLPop3 = True
                Case "inwind.it"
                    acc.sServerSmtp = "mail.inwind.it"
                    acc.iPortaSmtp = 25
                    acc.bEnableSSLSmtp = False
                    acc.sServerPop3 = "popmail.inwind.it"
                    acc.iPortaPop3 = 110
                    acc.bEnableSSLPop3 = False
                Case "tiscali.it"
                    acc.sServerSmtp = "smtp.tiscali.it"
                    acc.iPortaSmtp = 465
                    acc.bEnableSSLSmtp = True
                    acc.sServerPop3 = "pop.tiscali.it"
                    acc.iPortaPop3 = 995
                    acc.bEnableSSLPop3 = True
                Case "yahoo.com"
                    acc.sServerSmtp = "smtp.mail.yahoo.com"
                    acc.iPortaSmtp = 465
                    acc.bEnableSSLSmtp = True
                    acc.sServerPop3 = "pop.mail.yahoo.com"
                    acc.iPortaPop3 = 995
                    acc.bEnableSSLPop3 = True
                ' For an unknown domain both hosts are left empty, with ports 25 and 110 and SSL
                ' off. The prompts in EditDatiAccount then start from those ports, and the user
                ' must type the hosts.
                Case Else
                    acc.sServerSmtp = ""
                    acc.iPortaSmtp = 25
                    acc.bEnableSSLSmtp = False
                    acc.sServerPop3 = ""
                    acc.iPortaPop3 = 110
                    acc.bEnableSSLPop3 = False
            End Select

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Clears every account field, including the full name, and sets both ports to 0.
    ''' </summary>
    Public Sub ResetEmailAccount(ByRef acc As EMAIL_ACCOUNT)
        acc.UserName = ""
        acc.Password = ""
        acc.sServerSmtp = ""
        acc.iPortaSmtp = 0
        acc.bEnableSSLSmtp = False
        acc.sServerPop3 = ""
        acc.iPortaPop3 = 0
        acc.bEnableSSLPop3 = False
        acc.NomeCompleto = ""
    End Sub
    ''' <summary>
    ''' Sets the fixed default hosts with ports 25 and 110 and SSL off, and blanks the credentials.
    ''' Unlike ResetEmailAccount, it leaves NomeCompleto unchanged.
    ''' </summary>
    Public Sub ResetEmailAccountWinLucy(ByRef acc As EMAIL_ACCOUNT)
        acc.UserName = ""
        acc.Password = ""
        acc.sServerSmtp = "smtp.mailhost.example"
        acc.iPortaSmtp = 25
        acc.bEnableSSLSmtp = False
        acc.sServerPop3 = "pop3.mailhost.example"
        acc.iPortaPop3 = 110
        acc.bEnableSSLPop3 = False
    End Sub

#Region " Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The base Dispose sits in Finally so that it runs even if disposing the component
        ' container throws.
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeComponent()


        Me.SuspendLayout()
        Me.ListBox1 = New Winlucy.GUI.WinlucyListbox()
        Me.ListBox2 = New Winlucy.GUI.WinlucyListbox()
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.ListBox2)
        Me.WindowState = FormWindowState.Maximized
        Me.Text = "💖 WINLUCY"
        MyBase.InitializeComponent()
        Dim screenWidth As Integer = Screen.GetWorkingArea(Me).Width
        Dim screenHeight As Integer = Screen.GetWorkingArea(Me).Height

        Dim halfWidth As Double = screenWidth / 2

        Me.ListBox1.Location = New Point(10, 10)
        Me.ListBox1.Size = New System.Drawing.Size(halfWidth - 15, Me.ZoomBox1.Top - 20)
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 20
        Me.ListBox1.TabIndex = 0

        Me.ListBox2.Location = New Point(halfWidth + 5, 10)
        Me.ListBox2.Size = New System.Drawing.Size(Me.ListBox1.Width, Me.ListBox1.Height)
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.ItemHeight = 20
        Me.ListBox2.TabIndex = 1
        Me.ListBox2.TabStop = False
        Me.ResumeLayout(False)

    End Sub

#End Region


End Class
