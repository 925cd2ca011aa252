''' <summary>
''' Lets the user ask for a teletext page number, loads it in WebBrowser1, strips the HTML to plain
''' text in the read-only WebText box, and voices it through speech and braille. Control runs from
''' Shown to RichiestaNuovaPaginaTelevideo, then RicercaInTelevideo, NavigateToUrl and
''' ExtractBodyFromTelevideoPage, which relies on iNumeroPagina being set first. PreviewKeyDown
''' handles the Alt menu tree and the function keys, while KeyUp announces where the caret went.
''' iCurrentVideoLineOld and sSelectedTextOld hold the last announced line and selection, so output
''' repeats only on change. autoReadMode and its two positions are passed to the Common reading
''' routines and read back in UpdatePositionDuringAutoRead.
''' </summary>
Public Class WebTelevideo
    Inherits Winlucy.GUI.WinlucyForm
    ''' <summary>
    ''' Used only in the Shown handler, to maximize the form in full-screen mode.
    ''' </summary>
    Dim statoForm As New FormState()
    ''' <summary>
    ''' True while continuous reading is running; StopAutoRead clears it, and
    ''' UpdatePositionDuringAutoRead then ignores any further position callbacks.
    ''' </summary>
    Dim autoReadMode As Boolean = False
    ''' <summary>
    ''' Character index where continuous reading began; the offsets reported during reading are
    ''' added to it to find the caret position in WebText.
    ''' </summary>
    Dim autoReadStartPosition As Integer = 0
    ''' <summary>
    ''' Compared in UpdatePositionDuringAutoRead against the reported offset plus the word length to
    ''' detect that reading has finished.
    ''' </summary>
    Dim autoReadEndPosition As Integer = 0
    ''' <summary>
    ''' Line index of the caret, recomputed by each key, click and auto-read handler before it is
    ''' compared with iCurrentVideoLineOld.
    ''' </summary>
    Dim iCurrentVideoLine As Integer = 0
    ''' <summary>
    ''' Last line already announced; a row is spoken or re-sent to braille only when
    ''' iCurrentVideoLine differs from this value.
    ''' </summary>
    Dim iCurrentVideoLineOld As Integer = 0
    ''' <summary>
    ''' Current selection text, compared with sSelectedTextOld so a selection is spoken once, not on
    ''' every key release.
    ''' </summary>
    Dim sSelectedText As String = ""
    Dim sSelectedTextOld As String = ""

    'Variabili per il salvataggio ***************
    Dim sNomeFileCorrente As String = ("")
    ''' <summary>
    ''' Passed by reference to the save routines together with sNomeFileCorrente.
    ''' </summary>
    Dim bFileModificato As Boolean = False
    ''' <summary>
    ''' Caret position stored by the "selection start" entry of the edit submenu and used later by
    ''' "selection end".
    ''' </summary>
    Dim inizioSelezione As Integer = 0
    ''' <summary>
    ''' Caret position at "selection end"; the selection spans from inizioSelezione up to, but not
    ''' including, this index.
    ''' </summary>
    Dim fineSelezione As Integer = 0
    'Variabili per la ricerca *******************
    Dim stringaRicerca As String = ("")
    ''' <summary>
    ''' Cleared before each navigation and set by DocumentCompleted; NavigateToUrl polls it to know
    ''' the page has arrived.
    ''' </summary>
    Dim caricamentoCompletato As Boolean = False

    ''' <summary>
    ''' Current page number, 100 by default. It builds the search text in
    ''' VaiAllaSottopaginaSuccessiva and the trimming anchor in ExtractBodyFromTelevideoPage.
    ''' </summary>
    Public iNumeroPagina As Int32 = 100



    Public Sub New()
        MyBase.New()
        'Inizializzo il form.
        Me.InitializeComponent()
    End Sub

    Public Sub VaiAllaSottopaginaPrecedente()
    End Sub

    ''' <summary>
    ''' Searches forward from the character after the caret for "pagina N/" with the current page
    ''' number, then speaks the whole text line holding the match.
    ''' </summary>
    Public Sub VaiAllaSottopaginaSuccessiva()
        Dim sScanString As String = "pagina " + iNumeroPagina.ToString + "/"

        If sScanString = "" Then Exit Sub
        ' If the caret is on the last character or beyond it, nothing is left to search, so the
        ' method returns before calling Find.
        If WebText.SelectionStart + 1 >= WebText.TextLength Then
            Exit Sub
        End If
        ' Find returns -1 when there is no later subpage header, and the method then says nothing.
        Dim iPos As Integer = WebText.Find(sScanString, WebText.SelectionStart + 1, RichTextBoxFinds.None)
        If iPos = -1 Then
            Exit Sub
        End If
        Dim row As Integer = WebText.GetLineFromCharIndex(iPos)
        Dim iFirstCharIndexFromLine As Integer = WebText.GetFirstCharIndexFromLine(row)
        ' When the match is on the last line, GetFirstCharIndexFromLine(row + 1) returns -1 and
        ' the end falls back to the last character of the text.
        Dim iNextStart As Integer = WebText.GetFirstCharIndexFromLine(row + 1)
        If iNextStart = -1 Then iNextStart = WebText.TextLength - 1
        ' Both indices must lie inside the text and be in order, or Substring would throw. For
        ' example, a line starting at 40 with the next at 75 gives 36 characters, indices 40 to 75
        ' inclusive.
        If iNextStart >= 0 And iNextStart < WebText.TextLength And iFirstCharIndexFromLine >= 0 And iFirstCharIndexFromLine < WebText.TextLength And iFirstCharIndexFromLine <= iNextStart Then
            Debug.WriteLine(WebText.Text.Substring(iFirstCharIndexFromLine, (iNextStart - iFirstCharIndexFromLine + 1)))
            Speech.SayString(WebText.Text.Substring(iFirstCharIndexFromLine, (iNextStart - iFirstCharIndexFromLine + 1)), 1)
        End If
    End Sub

    ''' <summary>
    ''' Moves the caret to column numCR (1-based) of the current visual row, refreshes braille with
    ''' the cursor there, and speaks the character. For example, a row starting at 200 with numCR 5
    ''' gives offset 204, which is accepted if the row is at least 5 characters long.
    ''' </summary>
    Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)
        Dim iFirstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iFirstCharIndexOfCurrentLine)
        Dim offset As Integer = iFirstCharIndexOfCurrentLine + numCR - 1

        Dim strRow As String = ""
        Dim iCursorPosition As Integer = 0
        Dim iFirstCharPositionAtScreen As Integer = -1
        Dim iLastCharPositionAtScreen As Integer = -1

        ' Fills strRow with the text of the current screen row, plus the caret and visible-span
        ' positions used by the braille output.
        Common.getCurrentTesto1RowAtScreen(WebText, iFirstCharIndexOfCurrentLine, iCurrentVideoLine, strRow, iCursorPosition, iFirstCharPositionAtScreen, iLastCharPositionAtScreen)

        Dim iEndOfLine As Integer = iFirstCharIndexOfCurrentLine + strRow.Length - 1

        ' A column past the end of the row is ignored, so the caret never jumps onto the next
        ' line.
        If offset >= iFirstCharIndexOfCurrentLine And offset <= iEndOfLine Then
            WebText.SelectionStart = iFirstCharIndexOfCurrentLine + numCR - 1
            WebText.DeselectAll()

            Braille.BrailleOutString(strRow, Len(strRow), True, numCR - 1)
            ' Gives SayCar the text from the caret to the end.
            Dim s As String = WebText.Text.Substring(WebText.SelectionStart)
            Speech.SayCar(s)
        End If
    End Sub

    ''' <summary>
    ''' Same column mapping as OnCRMoveCursorRtbReadOnly, but it then selects the word under the new
    ''' caret, shows it marked on braille, and speaks it when the selection changed.
    ''' </summary>
    Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)
        Dim iFirstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iFirstCharIndexOfCurrentLine)
        Dim offset As Integer = iFirstCharIndexOfCurrentLine + numCR - 1

        Dim strRow As String = ""
        Dim iCursorPosition As Integer = 0
        Dim iFirstCharPositionAtScreen As Integer = -1
        Dim iLastCharPositionAtScreen As Integer = -1

        Common.getCurrentTesto1RowAtScreen(WebText, iFirstCharIndexOfCurrentLine, iCurrentVideoLine, strRow, iCursorPosition, iFirstCharPositionAtScreen, iLastCharPositionAtScreen)

        Dim iEndOfLine As Integer = iFirstCharIndexOfCurrentLine + strRow.Length - 1

        If offset >= iFirstCharIndexOfCurrentLine And offset <= iEndOfLine Then
            WebText.SelectionStart = iFirstCharIndexOfCurrentLine + numCR - 1
            Dim sWord As String = ""
            Dim iStart As Integer
            Dim iEnd As Integer

            ' Returns the word and its inclusive start and end indices; when iEnd is less than
            ' iStart no word was found and only the caret move remains.
            Common.GetParolaAlCursoreFromRTB(WebText, sWord, iStart, iEnd)

            If iEnd >= iStart Then
                WebText.DeselectAll()
                ' iEnd is inclusive, hence the +1. For example, iStart 10 and iEnd 14 select 5
                ' characters.
                WebText.Select(iStart, iEnd - iStart + 1)
                ' Absolute indices become row-relative by subtracting the row start: the braille
                ' cursor sits on the word's last character and the word span is marked.
                Braille.BrailleOutString(strRow, Len(strRow), True, iEnd - iFirstCharIndexOfCurrentLine, iStart - iFirstCharIndexOfCurrentLine, iEnd - iFirstCharIndexOfCurrentLine)

                sSelectedText = WebText.SelectedText.ToString()
                ' Double-clicking the same word again produces no speech, because the selection
                ' text has not changed.
                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText
                    If sSelectedText <> "" Then
                        Speech.SayString(sSelectedText + Common.gsMsg_SpazioSelezionato, 1)
                    Else
                        Speech.SayString(Common.gsMsg_NienteSelezionato, 1)
                    End If
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the favourite page list into the shared Common list (FormClosing writes it back), then
    ''' gives the form and WebText the configured colours, monospaced font and right margin.
    ''' </summary>
    Private Sub WebTelevideo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Common.sListaPreferitiTelevideo = File.ReadArrayListFromTxtFile(Common.NOMEFILE_PREFERITI_TELEVIDEO)

        'Noi abbiamo scelto fin dall'inizio che il colore del Form sia lo stesso di quello della rtb.
        Me.ForeColor = Common.giColoreTesto
        Me.BackColor = Common.giColoreSfondo

        WebText.ForeColor = Common.giColoreTesto
        WebText.BackColor = Common.giColoreSfondo
        WebText.Font = New Font("Lucida console", Common.giCharSize, FontStyle.Regular)
        ' RightMargin caps the line width at Common.giAvailableWndWidth, so text wraps there.
        WebText.RightMargin = Common.giAvailableWndWidth
    End Sub

    ''' <summary>
    ''' Shows the page-number dialog until it gets a number that rounds into 100 to 899, or until
    ''' Escape. Each invalid entry shows an error message and then reopens the dialog.
    ''' </summary>
    Sub RichiestaNuovaPaginaTelevideo()
        Dim sStringa As String = ""

        Dim ric As New RichiediStringaConPreferiti
        ric.sListaPreferiti = Common.sListaPreferitiTelevideo
        ric.stringaDefault = "100"
        ric.sLabel = Common.gsMsg_NumeroPagina
        ric.Text = Common.gsMsg_NumeroPagina
        While True
            ' On a retry the dialog opens pre-filled with the previous entry, so the user can
            ' correct it.
            If sStringa <> "" Then ric.sStringa = sStringa
            ric.ShowDialog()
            If ric.escape Then
                ' Escape with a page already shown just keeps that page.
                If WebText.TextLength > 0 Then Exit Sub
                'Noi siamo qui solo se ci troviamo all'apertura del form e se l'utente ha premuto ESC.
                'In questo caso l'utente vuole tornare ad Internet e noi lo accontentiamo.
                Me.Close()
                Return
            End If
            sStringa = ric.sStringa

            Dim mess As New Messaggio
            If sStringa IsNot Nothing Then
                ' IsNumeric accepts decimals, and they are rounded before the range check. For
                ' example, "150.4" opens page 150 and "899.6" becomes 900, which is rejected.
                If IsNumeric(sStringa) Then
                    Dim dNumero As Double = Math.Round(CDbl(sStringa))
                    ' Inclusive range check: 100 and 899 are accepted.
                    If dNumero >= 100 And dNumero <= 899 Then
                        iNumeroPagina = CInt(dNumero)
                        ' The typed text, not the rounded number, is stored in the favourites
                        ' list.
                        Stringhe.AddStringToArrList(sStringa, Common.sListaPreferitiTelevideo)
                        RicercaInTelevideo(iNumeroPagina)
                        Exit Sub
                    Else
                        mess.sLabel = Common.gsMsg_NumeroErrato + "100" + Common.gsMsg_Max + "899" + Common.gsMsg_PuntoSpazioPremiInvio
                        mess.ShowDialog()
                    End If
                Else
                    mess.sLabel = Common.gsMsg_DeviInserireNumeroDa + "100" + Common.gsMsg_SpazioASpazio + "899" + Common.gsMsg_PuntoSpazioPremiInvio
                    mess.ShowDialog()
                End If
            Else
                mess.sLabel = Common.gsMsg_DeviInserireNumeroDa + "100" + Common.gsMsg_SpazioASpazio + "899" + Common.gsMsg_PuntoSpazioPremiInvio
                mess.ShowDialog()
            End If
        End While
        Exit Sub
    End Sub

    Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub

    Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function

    ''' <summary>
    ''' Builds the service's subpage-capture address with numPag as the page query parameter and
    ''' loads it.
    ''' </summary>
    Sub RicercaInTelevideo(ByVal numPag As Int32)
        Dim address As String = "http://www.televideo.rai.it/televideo/pub/catturaSottopagine.jsp?pagina=" & numPag

        NavigateToUrl(address)
    End Sub

    ''' <summary>
    ''' Shows and announces a loading message, navigates, waits for the page, then replaces
    ''' WebText's text with the extracted page text. It then either starts continuous reading or
    ''' announces the first row. Any exception is reported in a message dialog and leaves the
    ''' loading text in place.
    ''' </summary>
    Private Sub NavigateToUrl(ByVal s As String)
        Try

            WebText.Text = Common.gsMsg_CaricamentoInCorso
            UpdateFirstRowOnBS()
            ' Pumps messages so the loading text is drawn and voiced before the wait loops begin.
            Application.DoEvents()

            ' Must be cleared before Navigate, so a DocumentCompleted left over from the previous
            ' page cannot end the wait early.
            caricamentoCompletato = False
            WebBrowser1.Navigate(s)

            ' Waits for ReadyState Complete and then for the DocumentCompleted flag; both loops
            ' call DoEvents so the form keeps handling messages and events meanwhile.
            Do Until WebBrowser1.ReadyState = WebBrowserReadyState.Complete : Application.DoEvents() : Loop
            Do Until caricamentoCompletato = True : Application.DoEvents() : Loop

            Dim pageHTML As String = WebBrowser1.DocumentText

            ' iNumeroPagina is read inside, so for pages opened from the link menu the trimming
            ' anchor still uses the last typed page number.
            Dim s2 As String = ExtractBodyFromTelevideoPage(pageHTML)

            WebText.Visible = True
            WebText.Focus()
            WebText.Text = s2

            ' The colours, font and margin are applied again after the text is replaced, with the
            ' whole text selected, and the selection is then cleared.
            WebText.SelectAll()
            WebText.ForeColor = Common.giColoreTesto
            WebText.BackColor = Common.giColoreSfondo
            WebText.Font = New Font("Lucida console", Common.giCharSize, FontStyle.Regular)
            WebText.RightMargin = Common.giAvailableWndWidth
            WebText.DeselectAll()
            ' Stops any reading in progress and lets that stop be processed before continuous
            ' reading restarts from the caret on the new page.
            If Common.gbAutoReadMode = True Then
                StopAutoRead()
                Application.DoEvents()
                Application.DoEvents()
                Common.LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                Application.DoEvents()
            Else
                UpdateFirstRowOnBS()
            End If

        Catch ex As Exception
            Dim mess As New Messaggio
            mess.sLabel = Common.gsMsg_ErroreSpazio + ex.Message + Common.gsMsg_PuntoSpazioPremiInvio
            mess.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Sends the caret's visual row to braille, with the cursor and visible-span positions made
    ''' relative to the row start, and speaks the row. It also updates iCurrentVideoLine.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()
        Dim iFirstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iFirstCharIndexOfCurrentLine)
        Dim strRow As String = ""
        Dim iCursorPosition As Integer = 0
        Dim iFirstCharPositionAtScreen As Integer = -1
        Dim iLastCharPositionAtScreen As Integer = -1

        Common.getCurrentTesto1RowAtScreen(WebText, iFirstCharIndexOfCurrentLine, iCurrentVideoLine, strRow, iCursorPosition, iFirstCharPositionAtScreen, iLastCharPositionAtScreen)

        Braille.BrailleOutString(strRow, Len(strRow), True, iCursorPosition, iFirstCharPositionAtScreen - iFirstCharIndexOfCurrentLine, iLastCharPositionAtScreen - iFirstCharIndexOfCurrentLine)
        Speech.SayString(strRow, 1)
    End Sub

    ''' <summary>
    ''' Turns page HTML into readable text: it removes tags, cuts off text before the page header,
    ''' removes "--" runs and the site name, and cuts off everything from the back link on. Empty
    ''' input returns "".
    ''' </summary>
    Function ExtractBodyFromTelevideoPage(ByVal page As String) As String
        Dim ret As String = ""
        If page = "" Then Return ret
        ret = page
        'Togliamo i tag.
        ret = System.Text.RegularExpressions.Regex.Replace(ret, "<[^>]*>", "")
        'Togliamo tutto quello che ci sta prima della pagina.
        Dim iScanStringOffset As Int32
        Dim sScanString As String = CStr(iNumeroPagina) + "/1"
        ' InStr is 1-based, case-insensitive, and returns 0 when "N/1" is absent.
        iScanStringOffset = InStr(1, ret, sScanString, CompareMethod.Text)
        ' Keeps 10 characters before the match. For example, a match at 1-based position 300
        ' (index 299) keeps text from index 289. A match within the first 11 characters, or none
        ' at all, leaves the start untouched.
        If iScanStringOffset > 11 Then ret = ret.Substring(iScanStringOffset - 11)
        'Togliamo la linea.
        ret = System.Text.RegularExpressions.Regex.Replace(ret, "--", "")
        'Togliamo il www.televideo.rai.it.
        ret = Replace(ret, "www.televideo.rai.it", "")
        'Togliamo quello che ci sta dopo la parola "Torna indietro".
        Dim ind As Integer = InStr(ret, "Torna indietro", CompareMethod.Text)
        ' The 1-based ind turns into a length: ind 500 keeps indices 0 to 498, everything before
        ' the back-link text. If that text is absent the remainder is kept.
        If ind > 0 Then ret = ret.Substring(0, ind - 1)
        Return ret
    End Function

    ''' <summary>
    ''' Ends the second wait loop in NavigateToUrl.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        caricamentoCompletato = True
    End Sub

    ''' <summary>
    ''' Handles keys before the text box does: Ctrl stops reading, Alt opens the menu tree, Ctrl+N
    ''' asks for a page, and F2 to F12 run search, reading, navigation and synthesizer volume and
    ''' rate commands.
    ''' </summary>
    Private Sub WebText_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles WebText.PreviewKeyDown
        Dim i As Integer = 0
        Select Case e.KeyCode
            Case Keys.ControlKey
                StopAutoRead()

            Case Keys.Menu
                StopAutoRead()
                'Qui abbiamo il Menu Principale.
GestisciMenuPrincipale:
                Dim ss As New SelezionaStringaInLista
                ss.sLabel = Common.gsMsg_SelezionaSpazio
                i = 0
                For Each s As String In Common.Elenco_Menu_Internet_Televideo
                    ' Grows the array by one slot per entry, copying by index, so stringhe ends up
                    ' exactly as long as the menu list.
                    ReDim Preserve ss.stringhe(i)
                    ss.stringhe(i) = Common.Elenco_Menu_Internet_Televideo(i)
                    i += 1
                Next
                ss.ShowDialog()
                ' Escape on the main menu closes it with no action.
                If ss.escape Then Exit Sub
                Dim sRisposta As String
                sRisposta = ss.sResult
                ' One submenu dialog serves the Documento, Modifica, Vai and Leggi branches; each
                ' branch refills stringhe from index 0.
                Dim s_SottoMenu As New SelezionaStringaInLista

                Select Case sRisposta
                    Case Common.gsMenu_TornaAllaPagina
                        WebText.Focus()
                        Exit Sub

                    Case Common.gsMenu_NuovaPagina
                        RichiestaNuovaPaginaTelevideo()
                        Exit Sub

                    ' Lists the links that have inner text. url and the dialog's strings are
                    ' filled at the same index, so the chosen iResult selects the matching href.
                    Case Common.gsMenu_Link
                        'Creo l'elenco dei links.
                        Dim url() As String = Nothing
                        Dim links As HtmlElementCollection = WebBrowser1.Document.Links
                        Dim s_Link_List As New SelezionaStringaInLista
                        s_Link_List.sLabel = Common.gsMsg_SelLink
                        Dim counter As Integer = 0
                        For Each element As HtmlElement In links
                            If element.InnerText IsNot Nothing Then
                                ReDim Preserve url(counter)
                                url(counter) = element.GetAttribute("href")
                                ReDim Preserve s_Link_List.stringhe(counter)
                                s_Link_List.stringhe(counter) = element.InnerText
                                counter = counter + 1
                            End If
                        Next
                        ' With no usable link, no dialog is shown.
                        If counter <= 0 Then Exit Sub
                        s_Link_List.ShowDialog()
                        If s_Link_List.escape Then Exit Sub
                        Dim choiceInd As Integer = s_Link_List.iResult
                        Dim link As String = s_Link_List.sResult
                        If url Is Nothing Then Exit Sub
                        Dim adress As String = url(choiceInd)
                        ' Goes straight to NavigateToUrl, so iNumeroPagina is not changed by
                        ' following a link.
                        NavigateToUrl(adress)
                        Exit Sub
                    ' Lists the page's h2 elements with "[modifica]" removed and the text trimmed,
                    ' then moves the caret to the chosen heading in WebText.
                    Case Common.gsMenu_Intestazioni
                        Dim headers As HtmlElementCollection = WebBrowser1.Document.GetElementsByTagName("h2")
                        Dim s_Header_List As New SelezionaStringaInLista
                        s_Header_List.sLabel = Common.gsMsg_SelIntestazione
                        Dim counter As Integer = 0
                        For Each element As HtmlElement In headers
                            If element.InnerText IsNot Nothing Then
                                ReDim Preserve s_Header_List.stringhe(counter)
                                s_Header_List.stringhe(counter) = Trim(Replace(element.InnerText, "[modifica]", ""))
                                counter = counter + 1
                            End If
                        Next
                        If counter <= 0 Then Exit Sub
                        s_Header_List.ShowDialog()
                        If s_Header_List.escape Then Exit Sub
                        Dim choice As String = s_Header_List.sResult
                        If (choice IsNot Nothing And choice <> "") Then
                            ' Finds the first case-sensitive match, searching from the start of
                            ' the text, and selects it (Mono's Find does not, as in Common.Trova).
                            ' Clearing the selection leaves the caret at the match. If there is no
                            ' match, the caret stays where it was.
                            Dim iPosizione As Integer = WebText.Find(choice, RichTextBoxFinds.MatchCase)
                            If iPosizione <> -1 Then WebText.Select(iPosizione, choice.Length)
                            WebText.DeselectAll()
                            Exit Sub
                        Else
                            Exit Sub
                        End If
                    ' Save and "save as" switch all text to black on white, 12 point, so the
                    ' document is written that way, then put back the on-screen colours, font and
                    ' margin. On success the title shows the file name.
                    Case Common.gsMenu_Documento
                        s_SottoMenu.sLabel = Common.gsMsg_SelezionaSpazio
                        i = 0
                        For Each s As String In Common.Elenco_Menu_Internet_Televideo_Documento
                            ReDim Preserve s_SottoMenu.stringhe(i)
                            s_SottoMenu.stringhe(i) = Common.Elenco_Menu_Internet_Televideo_Documento(i)
                            i += 1
                        Next
                        s_SottoMenu.ShowDialog()
                        If s_SottoMenu.escape = False Then
                            Dim sRisposta_Sottomenu As String
                            sRisposta_Sottomenu = s_SottoMenu.sResult
                            If sRisposta_Sottomenu = Common.gsMenu_SalvaDocumento Then
                                'Prepariamo la RichTextBox per il salvataggio.
                                WebText.SelectAll()
                                WebText.ForeColor = Color.Black
                                WebText.BackColor = Color.White
                                WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                WebText.DeselectAll()
                                WebText.SelectionStart = 0

                                If Common.SalvaDoc(WebText, sNomeFileCorrente, bFileModificato, Nothing) = True Then
                                    Me.Text = Common.gsMenu_Televideo + " - " + sNomeFileCorrente.ToString
                                Else
                                    Me.Text = Common.gsMenu_Televideo
                                End If

                                WebText.SelectAll()
                                WebText.ForeColor = Common.giColoreTesto
                                WebText.BackColor = Common.giColoreSfondo
                                WebText.Font = New Font("Lucida console", Common.giCharSize, FontStyle.Regular)
                                WebText.RightMargin = Common.giAvailableWndWidth
                                WebText.DeselectAll()
                                WebText.SelectionStart = 0
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_SalvaDocumentoConNome Then
                                'Prepariamo la RichTextBox per il salvataggio.
                                WebText.SelectAll()
                                WebText.ForeColor = Color.Black
                                WebText.BackColor = Color.White
                                WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                WebText.DeselectAll()
                                WebText.SelectionStart = 0

                                If Common.SalvaDocConNome(WebText, sNomeFileCorrente, bFileModificato, Nothing) = True Then
                                    Me.Text = Common.gsMenu_Televideo + " - " + sNomeFileCorrente.ToString
                                Else
                                    Me.Text = Common.gsMenu_Televideo
                                End If

                                WebText.SelectAll()
                                WebText.ForeColor = Common.giColoreTesto
                                WebText.BackColor = Common.giColoreSfondo
                                WebText.Font = New Font("Lucida console", Common.giCharSize, FontStyle.Regular)
                                WebText.RightMargin = Common.giAvailableWndWidth
                                WebText.DeselectAll()
                                WebText.SelectionStart = 0
                                Exit Sub
                            End If

                            ' "Back" reopens the main menu. Any other unmatched choice falls
                            ' through to the end of the Select and ends the handler.
                            If sRisposta_Sottomenu = Common.gsMenu_Indietro Then
                                GoTo GestisciMenuPrincipale
                            End If
                        Else
                            ' Escape on a submenu returns to the main menu instead of closing
                            ' everything.
                            GoTo GestisciMenuPrincipale
                        End If


                    Case Common.gsMenu_Modifica
                        s_SottoMenu.sLabel = Common.gsMsg_SelezionaSpazio
                        i = 0
                        For Each s As String In Common.Elenco_Menu_Internet_Televideo_Modifica
                            ReDim Preserve s_SottoMenu.stringhe(i)
                            s_SottoMenu.stringhe(i) = Common.Elenco_Menu_Internet_Televideo_Modifica(i)
                            i += 1
                        Next
                        s_SottoMenu.ShowDialog()
                        If s_SottoMenu.escape = False Then
                            Dim sRisposta_Sottomenu As String
                            sRisposta_Sottomenu = s_SottoMenu.sResult
                            If sRisposta_Sottomenu = Common.gsMenu_InizioSelezione Then
                                inizioSelezione = WebText.SelectionStart
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_FineSelezione Then
                                fineSelezione = WebText.SelectionStart
                                ' Selects from the stored start to the caret. For example, start
                                ' 120 and end 180 select 60 characters, without the one at 180.
                                WebText.Select(inizioSelezione, (fineSelezione - inizioSelezione))
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_SelezionaTutto Then
                                WebText.SelectAll()
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_Copia Then
                                ' Copies the current selection to the clipboard.
                                WebText.Copy()
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_Indietro Then
                                GoTo GestisciMenuPrincipale
                            End If
                        Else
                            GoTo GestisciMenuPrincipale
                        End If

                    Case Common.gsMenu_Vai
                        s_SottoMenu.sLabel = Common.gsMsg_SelezionaSpazio
                        i = 0
                        For Each s As String In Common.Elenco_Menu_Internet_Televideo_Vai
                            ReDim Preserve s_SottoMenu.stringhe(i)
                            s_SottoMenu.stringhe(i) = Common.Elenco_Menu_Internet_Televideo_Vai(i)
                            i += 1
                        Next
                        s_SottoMenu.ShowDialog()
                        If s_SottoMenu.escape = False Then
                            Dim sRisposta_Sottomenu As String
                            sRisposta_Sottomenu = s_SottoMenu.sResult
                            If sRisposta_Sottomenu = Common.gsMenu_Trova Then
                                ' Search uses the stringaRicerca field, the same one F2 and F3
                                ' pass, so "find next" works on the term given to "find".
                                Common.Trova(WebText, stringaRicerca)
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_TrovaSuccessivo Then
                                Common.TrovaSuccessivo(WebText, stringaRicerca)
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_FrasePrec Then
                                Common.VaiAllaFrasePrecedente(WebText)
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_FraseSucc Then
                                Common.VaiAllaFraseSuccessiva(WebText)
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_ParagrafoPrec Then
                                Common.VaiAlParagrafoPrecedente()
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_ParagrafoSucc Then
                                Common.VaiAlParagrafoSuccessivo()
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_PaginaPrec Then
                                Common.VaiAllaPaginaPrecedente()
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_PaginaSucc Then
                                Common.VaiAllaPaginaSuccessiva()
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_Indietro Then
                                GoTo GestisciMenuPrincipale
                            End If
                        Else
                            GoTo GestisciMenuPrincipale
                        End If

                    ' Reading submenu: the selected text, the current sentence, or continuous
                    ' reading from the start to the caret or from the caret to the end.
                    Case Common.gsMenu_Leggi
                        s_SottoMenu.sLabel = Common.gsMsg_SelezionaSpazio
                        i = 0
                        For Each s As String In Common.Elenco_Menu_Internet_Televideo_Leggi
                            ReDim Preserve s_SottoMenu.stringhe(i)
                            s_SottoMenu.stringhe(i) = Common.Elenco_Menu_Internet_Televideo_Leggi(i)
                            i += 1
                        Next
                        s_SottoMenu.ShowDialog()
                        If s_SottoMenu.escape = False Then
                            Dim sRisposta_Sottomenu As String
                            sRisposta_Sottomenu = s_SottoMenu.sResult
                            If sRisposta_Sottomenu = Common.gsMenu_LeggiTestoSel Then
                                Common.LeggiIlTestoSelezionato(WebText)
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_LeggiDaInizioAlCursore Then
                                ' Any current reading is stopped, and the stop processed, before a
                                ' new continuous read starts.
                                StopAutoRead()
                                Application.DoEvents()
                                Application.DoEvents()
                                Common.LeggiDallInizioAlCursore(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                Application.DoEvents()
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_LeggiDaCursoreAllaFine Then
                                StopAutoRead()
                                Application.DoEvents()
                                Application.DoEvents()
                                Common.LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                Application.DoEvents()
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_LeggiFraseCorrente Then
                                Common.LeggiFraseCorrente(WebText)
                                Exit Sub
                            End If

                            If sRisposta_Sottomenu = Common.gsMenu_Indietro Then
                                GoTo GestisciMenuPrincipale
                            End If
                        Else
                            GoTo GestisciMenuPrincipale
                        End If

                    ' Closing fires FormClosing, which saves the favourites list.
                    Case Common.gsMenu_Esci
                        Me.Close()
                        Exit Sub

                End Select

            Case Keys.N
                ' e.Modifiers must be exactly Control; Ctrl+Shift+N does nothing here.
                If e.Modifiers = Keys.Control Then
                    RichiestaNuovaPaginaTelevideo()
                End If

            Case Keys.F2
                StopAutoRead()
                Common.Trova(WebText, stringaRicerca)

            Case Keys.F3
                StopAutoRead()
                Common.TrovaSuccessivo(WebText, stringaRicerca)

            ' F5 starts continuous reading from the caret, with the same stop-then-start order as
            ' the menu entry.
            Case Keys.F5
                StopAutoRead()
                Application.DoEvents()
                Application.DoEvents()
                Common.LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                Application.DoEvents()

            Case Keys.F6
                StopAutoRead()
                Common.VaiAllaFrasePrecedente(WebText)

            Case Keys.F7
                StopAutoRead()
                Common.VaiAllaFraseSuccessiva(WebText)

            ' F9 to F12 adjust the synthesizer, then speak the new value right away.
            Case Keys.F9
                Speech.AbbassaVolumeSintesi()
                Speech.SayString(Common.gsMsg_Volume & " " & Common.volumeSintesi, 0)

            Case Keys.F10
                Speech.AlzaVolumeSintesi()
                Speech.SayString(Common.gsMsg_Volume & " " & Common.volumeSintesi, 0)

            Case Keys.F11
                Speech.AbbassaVelocitaSintesi()
                Speech.SayString(Common.gsMsg_Velocita & " " & Common.velocitaSintesi, 0)

            Case Keys.F12
                Speech.AlzaVelocitaSintesi()
                Speech.SayString(Common.gsMsg_Velocita & " " & Common.velocitaSintesi, 0)
        End Select
    End Sub

    ''' <summary>
    ''' Runs after each key: it always refreshes braille with the caret row. If the selection
    ''' changed it speaks the new selection; otherwise it speaks what the key moved to. Shared
    ''' handling at G1 speaks the row, or the empty-row message, only when the caret changed line.
    ''' </summary>
    Private Sub WebText_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WebText.KeyUp

        Dim iFirstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iFirstCharIndexOfCurrentLine)
        Dim strRow As String = ""
        Dim iCursorPosition As Integer = 0
        Dim iFirstCharPositionAtScreen As Integer = -1
        Dim iLastCharPositionAtScreen As Integer = -1

        Common.getCurrentTesto1RowAtScreen(WebText, iFirstCharIndexOfCurrentLine, iCurrentVideoLine, strRow, iCursorPosition, iFirstCharPositionAtScreen, iLastCharPositionAtScreen)

        Braille.BrailleOutString(strRow, Len(strRow), True, iCursorPosition, iFirstCharPositionAtScreen - iFirstCharIndexOfCurrentLine, iLastCharPositionAtScreen - iFirstCharIndexOfCurrentLine)

        sSelectedText = WebText.SelectedText.ToString()

        If sSelectedText <> sSelectedTextOld Then

            'Abbiamo giocato con la selezione.
            sSelectedTextOld = sSelectedText
            ' A cleared selection is silent here, while the double-click handler announces it.
            If sSelectedText <> "" Then
                Speech.SayString(sSelectedText + Common.gsMsg_SpazioSelezionato, 1)
            End If
            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
            End If
        Else
            Select Case e.KeyCode
                Case Keys.Home
                    ' Home or End with Shift is treated as a selection move and goes to the row
                    ' handling at G1; without Shift the start or end of row or document is
                    ' announced.
                    If (Control.ModifierKeys And Keys.Control) = 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            GoTo G1
                        End If
                        'La pressione del tasto Home senza ctrl.
                        Speech.SayString(Common.gsMsg_InizioRiga, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    Else
                        'Qui abbiamo la pressione di ctrl-Home.
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            GoTo G1
                        End If
                        Speech.SayString(Common.gsMsg_InizioDocumento, 1)

                        'Va comunque segnalato il cambiamento di passiva.
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    End If
                Case Keys.End
                    If (Control.ModifierKeys And Keys.Control) = 0 Then
                        'La pressione di fine senza ctrl.
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            GoTo G1
                        End If
                        Speech.SayString(Common.gsMsg_FineRiga, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    Else
                        'Qui abbiamo la pressione di ctrl-end.
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            GoTo G1
                        End If
                        Speech.SayString(Common.gsMsg_FineDocumento, 1)

                        'Va comunque segnalato il cambiamento di passiva.
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    End If
                ' Page Up, Down, Alt and, through Case Else, every other key come here, so
                ' vertical moves speak the new row once per line change.
                Case Keys.Prior, Keys.Down, Keys.Alt
G1:
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                        ' Rows that are empty, a lone CR or LF, or whitespace only are announced
                        ' as blank instead of being spoken.
                        If strRow = "" Or vbCr = strRow Or Trim(strRow) = "" Or strRow = vbLf Then
                            Speech.SayString(Common.gsMsg_RigaVuota, 1)
                            Exit Sub
                        End If
                        Speech.SayString(strRow, 1)
                    End If
                Case Keys.Right, Keys.Left
                    If (Control.ModifierKeys And Keys.Control) = 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            ' Shift+arrow goes to G1 on both paths, so extending a selection is
                            ' spoken through the row logic.
                            If WebText.SelectionStart >= WebText.TextLength Then
                                GoTo G1
                            Else
                                GoTo G1
                            End If
                        Else
                            ' With the caret at the end there is no character to index, so the row
                            ' logic is used instead.
                            If WebText.SelectionStart >= WebText.TextLength Then
                                GoTo G1
                            End If
                            Speech.SayCar(WebText.Text(WebText.SelectionStart))
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        'Qui abbiamo ctrl-right o ctrl-sinistra.
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            GoTo G1
                        Else
                            ' Ctrl+Left or Right speaks the word at the caret; an empty word falls
                            ' back to row handling.
                            Dim sWord As String = Common.GetParolaCorrente(WebText)
                            Select Case sWord
                                Case ""
                                    GoTo G1
                                Case Else
                                    Speech.SayString(sWord, 1)
                            End Select

                            'Va comunque segnalato il cambiamento di passiva.
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If
                Case Else
                    GoTo G1
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Reports any key with the Alt modifier as handled, so the base form never processes it. Other
    ''' keys get default handling.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If (keyData And Keys.Alt) <> 0 Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub WebText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.Enter
        ' Registers this text box and form as the current targets in Common while WebText has
        ' focus; Leave clears both.
        Common.CurrentControlRTB_ReadOnly = WebText
        Common.CurrentMe = Me
    End Sub

    Private Sub WebText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.Leave
        Common.CurrentControlRTB_ReadOnly = Nothing
        Common.CurrentMe = Nothing
    End Sub

    ''' <summary>
    ''' Called during continuous reading with the offset iPos of the spoken word, relative to
    ''' autoReadStartPosition, and its length. It moves the caret and, in karaoke mode, selects up
    ''' to the next whitespace. It refreshes braille on a line change and stops once the end
    ''' position is reached.
    ''' </summary>
    Sub UpdatePositionDuringAutoRead(ByVal iPos As Long, ByVal iLenght As Long)
        If autoReadMode = False Then Exit Sub
        Dim tmpI As Integer = autoReadStartPosition + CInt(iPos)
        If tmpI < WebText.Text.Length Then
            WebText.SelectionStart = tmpI
            If Common.gbAutoReadModeKaraoke = True Then
                Try
                    ' Selects the word from the caret to the next whitespace. For example, start
                    ' 500 and iPos 20 put the caret at 520; if 525 is the first space, 5
                    ' characters are selected.
                    Dim j As Integer = tmpI + 1
                    Do While j < WebText.Text.Length
                        If Char.IsWhiteSpace(WebText.Text.Substring(j, 1)) Then
                            Exit Do
                        End If
                        j += 1
                    Loop
                    ' Any exception while selecting is ignored, leaving only the caret move.
                    WebText.Select(tmpI, j - tmpI)
                Catch ex As Exception

                End Try
            End If
            iCurrentVideoLine = WebText.GetLineFromCharIndex(tmpI)

            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
                If Common.useBraille = True Then
                    ' The caret was just set to tmpI, so the current line here is the line being
                    ' read.
                    Dim iFirstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine()
                    Dim strRow As String = ""
                    Dim iCursorPosition As Integer = 0
                    Dim iFirstCharPositionAtScreen As Integer = -1
                    Dim iLastCharPositionAtScreen As Integer = -1

                    Common.getCurrentTesto1RowAtScreen(WebText, iFirstCharIndexOfCurrentLine, iCurrentVideoLine, strRow, iCursorPosition, iFirstCharPositionAtScreen, iLastCharPositionAtScreen)
                    Application.DoEvents()
                    Braille.BrailleOutString(strRow, Len(strRow), True, iCursorPosition, iFirstCharPositionAtScreen - iFirstCharIndexOfCurrentLine, iLastCharPositionAtScreen - iFirstCharIndexOfCurrentLine)
                End If
            End If
        End If
        ' Compares the relative offset plus length with autoReadEndPosition. When reached, it
        ' pumps messages until the synthesizer reports it is done, then stops reading.
        If (CInt(iPos) + CInt(iLenght)) >= autoReadEndPosition Then
            Do
                Application.DoEvents()
            Loop While Not Common.sintesi.WaitUntilDone(1)
            StopAutoRead()
        End If
    End Sub

    ''' <summary>
    ''' Clears the reading flag so late position callbacks do nothing, and stops speech if speech
    ''' output is enabled.
    ''' </summary>
    Public Sub StopAutoRead()
        If autoReadMode = True Then
            autoReadMode = False
        End If
        If Common.useSpeech = True Then Speech.StopSpeech()
    End Sub

    ''' <summary>
    ''' Empties the Internet cache folder for the current user; errors, including a missing folder,
    ''' are ignored.
    ''' </summary>
    Public Sub EmpTyIECache()

        Try
            Dim IePath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.InternetCache)
            EmptyCacheFolder(New IO.DirectoryInfo(IePath))

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Deletes the files at each level, then recurses into subfolders, leaving the folders in
    ''' place. An error in one folder stops the rest of that folder but not its sibling folders,
    ''' since each call catches its own errors.
    ''' </summary>
    Public Sub EmptyCacheFolder(ByVal folder As System.IO.DirectoryInfo)
        Try
            For Each file As IO.FileInfo In folder.GetFiles()
                file.Delete()
            Next

            For Each sub_folder As IO.DirectoryInfo In folder.GetDirectories()
                EmptyCacheFolder(sub_folder)
            Next

        Catch ex As Exception

        End Try
    End Sub

    Private Sub WebTelevideo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            ' Writes the favourite pages back to the text file read in Load; a failed write is
            ' ignored so closing still proceeds.
            File.SaveArrayList2TxtFile(Common.NOMEFILE_PREFERITI_TELEVIDEO, Common.sListaPreferitiTelevideo)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub WebTelevideo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Escape on either the form or WebText stops reading and closes the form.
        If e.KeyChar = ChrW(Keys.Escape) Then
            StopAutoRead()
            Me.Close()
        End If
    End Sub

    Private Sub WebText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles WebText.KeyPress
        If e.KeyChar = ChrW(Keys.Escape) Then
            StopAutoRead()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Maximizes in full-screen mode, then asks for the first page. If Escape is pressed here, with
    ''' no text loaded yet, RichiestaNuovaPaginaTelevideo closes the form.
    ''' </summary>
    Private Sub WebTelevideo_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Common.bFullScreen = True Then statoForm.Maximize(Me)
        RichiestaNuovaPaginaTelevideo()
    End Sub

End Class
