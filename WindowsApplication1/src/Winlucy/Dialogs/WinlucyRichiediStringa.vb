Imports System.Globalization
Imports System.Text.RegularExpressions
Imports WindowsApplication1.Winlucy.GUI

Namespace Winlucy.Dialogs
''' <summary>
''' Chiede un testo all'utente sotto un'etichetta. Invio controlla il testo secondo il tipo e i
''' limiti impostati: se va bene mette il testo in Value e chiude con OK, altrimenti dice e
''' mostra in braille il motivo e resta aperta. Esc chiude con Cancel e lascia Value com'era
''' (il testo iniziale). La stessa istanza si può mostrare più volte con ShowDialog.
''' </summary>
Public Class WinlucyRichiediStringa

#Region "Tipi"

    Public Enum InputType
        Testo
        Numeri
        VirgolaMobile
        Email
        Password
        PasswordAruba
        CodiceFiscale
    End Enum

#End Region

#Region "Private Attributes"

    Private statoForm As New FormState
    Private sLabel As String = ""
    Private sStringaDefault As String = ""
    Private tipoInput As InputType = InputType.Testo
    ''' <summary>
    ''' I tasti sono ignorati finché l'etichetta non è stata annunciata, così un Invio rimasto
    ''' dalla finestra precedente non conferma subito.
    ''' </summary>
    Private justLoaded As Boolean = True
    Private iMinValue As Integer = Integer.MinValue
    Private iMaxValue As Integer = Integer.MaxValue
    Private bMinValueImpostato As Boolean = False
    Private bMaxValueImpostato As Boolean = False

    ''' <summary>
    ''' Le regole della password della posta WinLucy, le stesse che Form1 legge all'utente prima
    ''' di chiederla.
    ''' </summary>
    Private Const REGOLE_PASSWORD_ARUBA As String = "La password deve essere di minimo 8 caratteri e deve contenere almeno un/una: maiuscola, minuscola, numero e carattere speciale."
    Private Const CARATTERE_PASSWORD As Char = "*"c

#End Region

#Region "Public Attributes"

    ''' <summary>
    ''' Il testo confermato con Invio. Prima della conferma, e dopo Esc, vale il testo iniziale.
    ''' </summary>
    Public Property Value As String = ""
    ''' <summary>
    ''' Lunghezza minima del testo; 0 vuol dire nessun minimo.
    ''' </summary>
    Public MinLength As Integer = 0
    ''' <summary>
    ''' Lunghezza massima del testo; 0 vuol dire nessun massimo.
    ''' </summary>
    Public MaxLength As Integer = 0

    ''' <summary>
    ''' Valore minimo per Numeri e VirgolaMobile; controllato solo se impostato.
    ''' </summary>
    Public Property MinValue As Integer
        Get
            Return iMinValue
        End Get
        Set(ByVal value As Integer)
            iMinValue = value
            bMinValueImpostato = True
        End Set
    End Property

    ''' <summary>
    ''' Valore massimo per Numeri e VirgolaMobile; controllato solo se impostato.
    ''' </summary>
    Public Property MaxValue As Integer
        Get
            Return iMaxValue
        End Get
        Set(ByVal value As Integer)
            iMaxValue = value
            bMaxValueImpostato = True
        End Set
    End Property

#End Region

#Region "Costruttore"

    ''' <summary>
    ''' sDefault è il testo iniziale (alcuni chiamanti passano un numero, convertito in testo).
    ''' </summary>
    Public Sub New(ByVal sEtichetta As String, ByVal sDefault As String, Optional ByVal tipo As InputType = InputType.Testo)
        InitializeComponent()
        sLabel = If(sEtichetta, "")
        sStringaDefault = If(sDefault, "")
        tipoInput = tipo
        Value = sStringaDefault

        Label1.Text = sLabel
        TextBox1.AccessibleName = sLabel
        TextBox1.Text = sStringaDefault
        If IsPassword() Then
            TextBox1.PasswordChar = CARATTERE_PASSWORD
        End If
    End Sub

#End Region

#Region "Braille"

    ''' <summary>
    ''' Il cursore braille si sposta sul tasto premuto, se è sopra il testo; sull'etichetta
    ''' viene letta l'etichetta.
    ''' </summary>
    Public Sub OnCRMoveCursorTb(ByVal numCR As Integer)
        Dim iPos As Integer = numCR - Len(Label1.Text) - 2
        If iPos < 0 Then
            TextBox1.Select(0, 0)
            Speech.SayString(Label1.Text, 1)
        Else
            If iPos > TextBox1.Text.Length Then iPos = TextBox1.Text.Length
            TextBox1.Select(iPos, 0)
            DiCarattereAlCursore()
        End If
        AggiornaBrailleEZoom()
    End Sub

    Public Sub OnCRDoubleClickTb(ByVal numCR As Integer)
        OnCRMoveCursorTb(numCR)
    End Sub

    ''' <summary>
    ''' Scrive al cursore il carattere battuto sulla tastiera braille.
    ''' </summary>
    Public Sub OnScriviCarattere(ByVal c As String)
        If String.IsNullOrEmpty(c) Then Exit Sub
        Dim nn As Integer = TextBox1.SelectionStart
        TextBox1.SelectedText = ""
        TextBox1.Text = TextBox1.Text.Insert(nn, c)
        TextBox1.SelectionStart = nn + c.Length
        If echoCarattere Then
            Speech.SayCar(CarattereDaDire(c(0)))
        End If
        AggiornaBrailleEZoom()
    End Sub

#End Region

#Region "Private Methods"

    Private Function IsPassword() As Boolean
        Return tipoInput = InputType.Password Or tipoInput = InputType.PasswordAruba
    End Function

    ''' <summary>
    ''' Il testo come si può dire o mostrare: per le password un asterisco per carattere.
    ''' </summary>
    Private Function TestoVisibile() As String
        If IsPassword() Then
            Return New String(CARATTERE_PASSWORD, TextBox1.Text.Length)
        End If
        Return TextBox1.Text
    End Function

    Private Function CarattereDaDire(ByVal c As Char) As Char
        If IsPassword() Then Return CARATTERE_PASSWORD
        Return c
    End Function

    Private Function RigaCompleta() As String
        Return Label1.Text + " " + TestoVisibile()
    End Function

    Private Sub WriteStringToZoom(ByVal s As String)
        ZoomBox1.Text = s
    End Sub

    ''' <summary>
    ''' La riga braille è etichetta, uno spazio e il testo, con il cursore e la selezione
    ''' spostati della lunghezza dell'etichetta più uno.
    ''' </summary>
    Private Sub AggiornaBrailleEZoom()
        Dim stringa As String = RigaCompleta()
        Dim offset As Integer = Len(Label1.Text) + 1
        Dim nn As Integer = offset + TextBox1.SelectionStart
        If TextBox1.SelectionLength > 0 Then
            Braille.BrailleOutString(stringa, Len(stringa), True, nn, offset + TextBox1.SelectionStart, offset + TextBox1.SelectionStart + TextBox1.SelectionLength)
        Else
            Braille.BrailleOutString(stringa, Len(stringa), True, nn)
        End If
        WriteStringToZoom(stringa)
    End Sub

    Private Sub DiCarattereAlCursore()
        If TextBox1.SelectionStart < TextBox1.Text.Length Then
            Speech.SayCar(CarattereDaDire(TextBox1.Text(TextBox1.SelectionStart)))
        End If
    End Sub

    Private Sub Annuncia()
        Speech.SayString(RigaCompleta(), 1)
        AggiornaBrailleEZoom()
    End Sub

    ''' <summary>
    ''' Dice, mostra in braille e nello zoom il motivo per cui il testo non va bene. La finestra
    ''' resta aperta con il cursore nel testo.
    ''' </summary>
    Private Sub Segnala(ByVal sMessaggio As String)
        sMessaggio = If(sMessaggio, "").Replace(ControlChars.CrLf, " ")
        Speech.SayString(sMessaggio, 1)
        Braille.BrailleOutString(sMessaggio, Len(sMessaggio), False, 0, -1, -1)
        WriteStringToZoom(sMessaggio)
        TextBox1.Focus()
    End Sub

    Private Function MessaggioIntervallo() As String
        If bMinValueImpostato And bMaxValueImpostato Then
            Return gsMsg_DeviInserireNumeroDa & CStr(iMinValue) & gsMsg_SpazioASpazio & CStr(iMaxValue)
        End If
        Return gsMsg_DatiInseritiNonValidi
    End Function

    Private Function NelIntervallo(ByVal d As Decimal) As Boolean
        If bMinValueImpostato AndAlso d < iMinValue Then Return False
        If bMaxValueImpostato AndAlso d > iMaxValue Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Controlla il testo secondo il tipo e i limiti. Se va bene restituisce True e in sTesto il
    ''' testo da restituire al chiamante; altrimenti restituisce False e in sErrore il messaggio.
    ''' </summary>
    Private Function Valida(ByRef sTesto As String, ByRef sErrore As String) As Boolean
        sErrore = ""
        Select Case tipoInput
            Case InputType.Numeri, InputType.Email, InputType.CodiceFiscale, InputType.VirgolaMobile
                sTesto = sTesto.Trim()
        End Select
        If tipoInput = InputType.CodiceFiscale Then sTesto = sTesto.ToUpperInvariant()

        If sTesto.Length = 0 AndAlso MinLength > 0 Then
            sErrore = gsMsg_DatoObbligat
            Return False
        End If
        If MinLength > 0 AndAlso sTesto.Length < MinLength Then
            sErrore = gsMsg_DatiInseritiNonValidi & " Minimo " & CStr(MinLength) & " caratteri."
            Return False
        End If
        If MaxLength > 0 AndAlso sTesto.Length > MaxLength Then
            sErrore = gsMsg_DatiInseritiNonValidi & " Massimo " & CStr(MaxLength) & " caratteri."
            Return False
        End If
        ' Without a minimum the field is optional: the callers take an empty text as "not given"
        ' (Rubrica's CAP, phones and e-mails, Feltre's phones); only WinLucy's mail password has rules.
        If sTesto.Length = 0 AndAlso tipoInput <> InputType.PasswordAruba Then Return True

        Select Case tipoInput
            Case InputType.Numeri
                Dim d As Decimal
                If Not Regex.IsMatch(sTesto, "^[+-]?[0-9]+$") OrElse Not Decimal.TryParse(sTesto, NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, d) OrElse Not NelIntervallo(d) Then
                    sErrore = MessaggioIntervallo()
                    Return False
                End If

            Case InputType.VirgolaMobile
                ' Punto e virgola valgono entrambi come separatore decimale; Value usa quello
                ' della lingua corrente, così CDbl del chiamante lo legge.
                Dim sSeparatore As String = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
                sTesto = sTesto.Replace(".", sSeparatore).Replace(",", sSeparatore)
                Dim dbl As Double
                If Not Double.TryParse(sTesto, NumberStyles.Float, CultureInfo.CurrentCulture, dbl) OrElse Not NelIntervallo(CDec(dbl)) Then
                    sErrore = MessaggioIntervallo()
                    Return False
                End If

            Case InputType.Email
                If sTesto.Contains(" ") OrElse Not Regex.IsMatch(sTesto, "^[^@\s]+@[^@\s]+\.[^@\s.]+$") OrElse Not Common.EmailValidation(sTesto) Then
                    sErrore = gsMsg_EmailNonValida
                    Return False
                End If

            Case InputType.PasswordAruba
                If sTesto.Length < 8 OrElse sTesto.Contains(" ") _
                    OrElse Not sTesto.Any(Function(c) Char.IsUpper(c)) _
                    OrElse Not sTesto.Any(Function(c) Char.IsLower(c)) _
                    OrElse Not sTesto.Any(Function(c) Char.IsDigit(c)) _
                    OrElse Not sTesto.Any(Function(c) Not Char.IsLetterOrDigit(c)) Then
                    sErrore = gsMsg_PwdNonValida & " " & REGOLE_PASSWORD_ARUBA
                    Return False
                End If

            Case InputType.CodiceFiscale
                ' Sei lettere del cognome e del nome, anno, mese (una lettera), giorno, comune e
                ' carattere di controllo; le cifre possono essere lettere per omocodia.
                If Not Regex.IsMatch(sTesto, "^[A-Z]{6}[0-9LMNPQRSTUV]{2}[ABCDEHLMPRST][0-9LMNPQRSTUV]{2}[A-Z][0-9LMNPQRSTUV]{3}[A-Z]$") Then
                    sErrore = gsMsg_CodFiscSpazio & sTesto & gsMsg_SpazioNonValida
                    Return False
                End If
        End Select
        Return True
    End Function

    Private Sub Conferma()
        Dim sTesto As String = TextBox1.Text
        Dim sErrore As String = ""
        If Valida(sTesto, sErrore) Then
            Value = sTesto
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            Segnala(sErrore)
        End If
    End Sub

    Private Sub InserisciSimbolo()
        Dim f As New SelezionaStringaInLista
        f.sLabel = gsMsg_InserisciSimboloSpazio
        Dim i As Integer = 0
        If Elenco_Simboli_speciali IsNot Nothing Then
            For Each c As Char In Elenco_Simboli_speciali
                ReDim Preserve f.stringhe(i)
                f.stringhe(i) = c
                i += 1
            Next
        End If
        If i = 0 Then Exit Sub
        f.ShowDialog()
        If f.escape = False AndAlso f.sResult <> "" Then
            OnScriviCarattere(f.sResult)
        End If
        TextBox1.Focus()
    End Sub

#End Region

#Region "Friend Methods"

    Private Sub WinlucyRichiediStringa_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CurrentControlRTB_ReadOnly = Nothing
        CurrentControlRTB = Nothing
        CurrentControlTB = Nothing
        CurrentControlCB = Nothing
        CurrentMe = Nothing
    End Sub

    ''' <summary>
    ''' Ogni volta che la finestra diventa visibile (anche a un secondo ShowDialog sulla stessa
    ''' istanza) l'etichetta e il testo sono annunciati di nuovo, dopo che la finestra è comparsa.
    ''' </summary>
    Private Sub WinlucyRichiediStringa_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        justLoaded = True
        Try
            Me.BeginInvoke(New MethodInvoker(AddressOf Avvia))
        Catch ex As Exception
            Avvia()
        End Try
    End Sub

    Private Sub Avvia()
        Try
            If bFullScreen Then statoForm.Maximize(Me)
            TextBox1.Focus()
            TextBox1.SelectAll()
            Annuncia()
        Catch ex As Exception
            Log("WinlucyRichiediStringa: " + ex.Message)
        End Try
        justLoaded = False
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Any key combination that includes Alt is reported as handled and goes no further.
        If (keyData And Keys.Alt) <> 0 Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub TextBox1_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs) Handles TextBox1.PreviewKeyDown
        If e.KeyCode = Keys.Menu AndAlso Not justLoaded Then
            InserisciSimbolo()
        End If
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If justLoaded Then
            e.SuppressKeyPress = True
            Exit Sub
        End If
        Select Case e.KeyCode
            Case Keys.Enter
                e.SuppressKeyPress = True
                Conferma()
            Case Keys.Escape
                e.SuppressKeyPress = True
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Case Keys.Up, Keys.Down
                ' Up and Down read the whole field again instead of moving the caret.
                e.SuppressKeyPress = True
                Annuncia()
            Case Keys.Back
                ' KeyDown comes before the deletion, so the character about to go is spoken.
                If TextBox1.SelectionLength = 0 AndAlso TextBox1.SelectionStart > 0 Then
                    Speech.SayCar(CarattereDaDire(TextBox1.Text(TextBox1.SelectionStart - 1)))
                End If
        End Select
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        If justLoaded Then
            e.Handled = True
            Exit Sub
        End If
        ' Enter and Escape are already handled in KeyDown; this keeps the beep away.
        If e.KeyChar = ChrW(Keys.Enter) Or e.KeyChar = ChrW(Keys.Escape) Then
            e.Handled = True
            Exit Sub
        End If
        If AscW(e.KeyChar) >= 32 AndAlso echoCarattere Then
            Speech.SayCar(CarattereDaDire(e.KeyChar))
        End If
    End Sub

    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        If justLoaded Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Enter, Keys.Escape
                ' The error message from Enter stays on the braille line and in the zoom until
                ' the next key.
                Exit Sub
            Case Keys.Left, Keys.Right, Keys.Delete
                DiCarattereAlCursore()
            Case Keys.Home, Keys.End
                Speech.SayString(RigaCompleta(), 1)
        End Select
        AggiornaBrailleEZoom()
    End Sub

    Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.Enter, TextBox1.GotFocus
        CurrentControlTB = TextBox1
        CurrentMe = Me
    End Sub

    ''' <summary>
    ''' Leaving the box clears the globals, so the braille keys act on it only while it has focus.
    ''' </summary>
    Private Sub TextBox1_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.Leave, TextBox1.LostFocus
        CurrentControlTB = Nothing
        CurrentMe = Nothing
    End Sub

#End Region

End Class
End Namespace
