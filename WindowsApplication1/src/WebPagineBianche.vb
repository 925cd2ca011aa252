Imports HtmlAgilityPack

''' <summary>
''' Ricerca sulle Pagine Bianche per nome, numero o indirizzo. Le voci della pagina dei risultati
''' sono schede hCard (class "vcard", con "fn" o "org", "adr" e "tel"); ogni scheda diventa nome,
''' indirizzo e telefono su righe proprie, e l'elenco si legge in VisualizzaTesto. Una pagina
''' senza schede si mostra come testo. Chiudendo il testo si torna alla scelta del tipo di
''' ricerca; Esc su quella chiude la finestra.
''' </summary>
Public Class WebPagineBianche
    Inherits Winlucy.GUI.WinlucyForm

    Private statoForm As New FormState
    Private iCurrentVideoLine As Integer = 0

    Private Const SITO_PAGINE_BIANCHE As String = "https://www.paginebianche.it/"

    ''' <summary>
    ''' Gli ultimi testi scritti, riproposti alla ricerca successiva.
    ''' </summary>
    Private sChi As String = ""
    Private sDove As String = ""

    Private Sub WebPagineBianche_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        WebText.ForeColor = giColoreTesto
        WebText.BackColor = giColoreSfondo
        WebText.Font = New System.Drawing.Font("Lucida console", giCharSize, Drawing.FontStyle.Regular)
        WebText.RightMargin = giAvailableWndWidth
    End Sub

    Private Sub WebPagineBianche_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If bFullScreen = True Then statoForm.Maximize(Me)
        GestisciPagineBianche()
        Me.Close()
    End Sub

    Private Sub UpdateFirstRowOnBS()
        Dim nOffsetTesto As Integer = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(nOffsetTesto)
        Dim sTestoDaLeggere As String = ""
        Dim iPosizioneTestoInVideo As Integer = 0
        Dim nInizioCursore As Integer = -1
        Dim nFineCursore As Integer = -1
        getCurrentTesto1RowAtScreen(WebText, nOffsetTesto, iCurrentVideoLine, sTestoDaLeggere, iPosizioneTestoInVideo, nInizioCursore, nFineCursore)
        BrailleOutString(sTestoDaLeggere, Len(sTestoDaLeggere), True, iPosizioneTestoInVideo, nInizioCursore - nOffsetTesto, nFineCursore - nOffsetTesto)
        SayString(sTestoDaLeggere, 1)
    End Sub

    Private Sub GestisciPagineBianche()
        Dim mMessaggio As New Messaggio
        Dim iTipoRicerca As Integer = 0
        Do
            ' 0 nome, 1 numero, 2 indirizzo: l'ordine di TipoRicerchePagineBianche.
            Dim SI As New SelezionaStringaInLista
            SI.sLabel = gsMsg_SelezionaSpazio
            SI.stringhe = TipoRicerchePagineBianche.Clone()
            SI.iElemToSelect = iTipoRicerca
            SI.ShowDialog()
            If SI.escape Then Exit Sub
            iTipoRicerca = SI.iResult

            Dim sUrl As String
            If iTipoRicerca = 1 Then
                If Not RichiediTesto(gsMsg_Numero, sChi, Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Numeri) Then Continue Do
                sUrl = SITO_PAGINE_BIANCHE & "ricerca-da-numero?qs=" & Uri.EscapeDataString(sChi)
            Else
                If Not RichiediTesto(If(iTipoRicerca = 0, gsMsg_Nome, gsMsg_Indirizzo), sChi, Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Testo) Then Continue Do
                If Not RichiediTesto(gsMsg_InserisciLocalita, sDove, Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Testo) Then Continue Do
                sUrl = SITO_PAGINE_BIANCHE & "ricerca?qs=" & Uri.EscapeDataString(sChi) & "&dv=" & Uri.EscapeDataString(sDove)
            End If

            WebText.Text = gsMsg_CaricamentoInCorso
            UpdateFirstRowOnBS()
            Application.DoEvents()

            Dim sRisultati As String = ""
            Try
                sRisultati = EstraiRisultati(New HtmlWeb().Load(sUrl))
            Catch ex As Exception
                Log("PagineBianche " & sUrl & ": " & ex.Message)
                mMessaggio.sLabel = gsMsg_ErroreRich
                mMessaggio.ShowDialog()
                Continue Do
            End Try

            If sRisultati = "" Then
                mMessaggio.sLabel = sChi & " " & gsMsg_NonTrovato
                mMessaggio.ShowDialog()
                Continue Do
            End If

            Dim vt As New VisualizzaTesto
            vt.sTestoDaVisualizzare = sRisultati
            vt.bLetturaAutomatica = gbAutoReadMode
            Application.DoEvents()
            vt.ShowDialog()
        Loop
    End Sub

    ''' <summary>
    ''' False se l'utente annulla; un testo vuoto si richiede di nuovo.
    ''' </summary>
    Private Function RichiediTesto(ByVal sEtichetta As String, ByRef sTesto As String, ByVal tipo As Winlucy.Dialogs.WinlucyRichiediStringa.InputType) As Boolean
        Do
            Dim dial As New Winlucy.Dialogs.WinlucyRichiediStringa(sEtichetta, sTesto, tipo)
            dial.ShowDialog()
            If dial.DialogResult = Windows.Forms.DialogResult.Cancel Then Return False
            If dial.Value.Trim <> "" Then
                sTesto = dial.Value.Trim
                Return True
            End If
        Loop
    End Function

    ''' <summary>
    ''' Le schede hCard della pagina, separate da una riga vuota; senza schede, il testo del corpo
    ''' della pagina senza script e stili, una riga per blocco (p, div, li, tr, titoli, br).
    ''' </summary>
    Private Function EstraiRisultati(ByVal doc As HtmlDocument) As String
        Dim schede As HtmlNodeCollection = doc.DocumentNode.SelectNodes(XPathClasse("//", "vcard"))
        Dim testo As New System.Text.StringBuilder
        If schede IsNot Nothing Then
            For Each scheda As HtmlNode In schede
                Dim sNome As String = TestoDi(scheda.SelectSingleNode(XPathClasse(".//", "fn")))
                If sNome = "" Then sNome = TestoDi(scheda.SelectSingleNode(XPathClasse(".//", "org")))
                Dim sIndirizzo As String = TestoDi(scheda.SelectSingleNode(XPathClasse(".//", "adr")))
                Dim telefoni As New List(Of String)
                Dim nodiTel As HtmlNodeCollection = scheda.SelectNodes(XPathClasse(".//", "tel"))
                If nodiTel IsNot Nothing Then
                    For Each tel As HtmlNode In nodiTel
                        If TestoDi(tel) <> "" Then telefoni.Add(TestoDi(tel))
                    Next
                End If
                If sNome = "" And sIndirizzo = "" And telefoni.Count = 0 Then Continue For
                If sNome <> "" Then testo.AppendLine(sNome)
                If sIndirizzo <> "" Then testo.AppendLine(sIndirizzo)
                If telefoni.Count > 0 Then testo.AppendLine(gsMsg_Numero & ": " & String.Join(", ", telefoni))
                testo.AppendLine()
            Next
            Return testo.ToString.Trim
        End If

        Dim corpo As HtmlNode = doc.DocumentNode.SelectSingleNode("//body")
        If corpo Is Nothing Then Return ""
        Dim daTogliere As HtmlNodeCollection = corpo.SelectNodes(".//script|.//style|.//noscript")
        If daTogliere IsNot Nothing Then
            For Each nodo As HtmlNode In daTogliere
                nodo.Remove()
            Next
        End If
        ' Ogni blocco comincia su una riga nuova.
        Dim blocchi As HtmlNodeCollection = corpo.SelectNodes(".//p|.//div|.//br|.//li|.//tr|.//h1|.//h2|.//h3|.//h4|.//h5|.//h6")
        If blocchi IsNot Nothing Then
            For Each nodo As HtmlNode In blocchi
                nodo.PrependChild(doc.CreateTextNode(vbLf))
            Next
        End If
        For Each riga As String In HtmlEntity.DeEntitize(corpo.InnerText).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            riga = String.Join(" ", riga.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries))
            If riga <> "" Then testo.AppendLine(riga)
        Next
        Return testo.ToString.Trim
    End Function

    Private Function XPathClasse(ByVal sInizio As String, ByVal sClasse As String) As String
        Return sInizio & "*[contains(concat(' ', normalize-space(@class), ' '), ' " & sClasse & " ')]"
    End Function

    ''' <summary>
    ''' Il testo del nodo con gli spazi (a capo compresi) ridotti a uno; "" per un nodo mancante.
    ''' </summary>
    Private Function TestoDi(ByVal nodo As HtmlNode) As String
        If nodo Is Nothing Then Return ""
        Return String.Join(" ", HtmlEntity.DeEntitize(nodo.InnerText).Split({" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries))
    End Function

End Class
