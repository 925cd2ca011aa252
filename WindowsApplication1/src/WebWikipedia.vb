' Shows Italian Wikipedia search results and articles as plain text in a read-only rich text box,
' voiced by speech and echoed to a braille display. RicercaInWikipedia builds a search URL, and
' NavigateToUrl loads it in a WebBrowser, waiting for it to finish. ExtractBodyFromWikipediaPage
' then strips the page down to its body text, which is placed in WebText. Key handlers on WebText
' announce lines, words, characters and selections as the caret moves, and the Alt key opens a
' menu of links, headings, save, edit, navigation and reading commands.
' UpdatePositionDuringAutoRead follows continuous reading, keeping the caret and braille line in
' step with the synthesizer until StopAutoRead ends it.
Imports System.Text.RegularExpressions

Public Class WebWikipedia
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' Used only by the Shown handler to maximize the form when full screen is on.
    ''' </summary>
    Dim statoForm As FormState = New FormState
    '
    Private autoReadMode As Boolean = False
    Private autoReadStartPosition As Integer = 0
    Private autoReadEndPosition As Integer = 0

    ''' <summary>
    ''' Index of the line last processed, and of the line last announced; a line is voiced again
    ''' only when the two differ.
    ''' </summary>
    Private iCurrentVideoLine As Integer = 0
    Private iCurrentVideoLineOld As Integer = 0

    ''' <summary>
    ''' The last selection that was announced, so the same selection is not spoken twice on
    ''' consecutive key or click events.
    ''' </summary>
    Private sSelectedText As String = ""
    Private sSelectedTextOld As String = ""

    ''' <summary>
    ''' File name and modified flag handed to the save routines; the title bar shows the file name
    ''' after a successful save.
    ''' </summary>
    Private sNomeFileCorrente As String = ""
    Private bFileModificato As Boolean = False

    ''' <summary>
    ''' Character positions recorded by the Start selection and End selection commands of the
    ''' Modifica submenu.
    ''' </summary>
    Private inizioSelezione As Integer = 0
    Private fineSelezione As Integer = 0

    ''' <summary>
    ''' Set by the caller before the form is shown; the Shown handler searches for it, and the New
    ''' search command replaces it.
    ''' </summary>
    Public stringaRicercaInWikipedia As String = ""
    ''' <summary>
    ''' Search term shared by F2/F3 and the Trova commands of the Vai submenu.
    ''' </summary>
    Private stringaRicerca As String = ""

    ''' <summary>
    ''' Set by DocumentCompleted and polled by NavigateToUrl to know the page has finished loading.
    ''' </summary>
    Private caricamentoCompletato As Boolean = False

    ''' <summary>
    ''' numCR is used as a 1-based column from the start of the caret's line. For example, a line
    ''' starting at character 120 with numCR 5 targets character 124. The caret moves there only if
    ''' the target lies within that line; otherwise nothing happens.
    ''' </summary>
    Public Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)
        Dim yStart As Integer
        Dim sTestoRiga As String
        Dim iPosizioneCursore As Integer
        Dim iColonnaCursore As Integer
        Dim yEndFormatLine As Integer
        Dim iUltimoCarattereRiga As Integer

        'Recupero informazioni al cursore dello schermo
        yStart = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(yStart)
        iPosizioneCursore = yStart + numCR - 1 'offset

        'recupero la riga dove è posizionato il cursore
        sTestoRiga = ""
        iColonnaCursore = 0
        ' Passing -1 for both selection bounds leaves the selection out of the line text that is
        ' returned.
        getCurrentTesto1RowAtScreen(WebText, yStart, iCurrentVideoLine, sTestoRiga, iColonnaCursore,
                                    -1, -1)

        'Posizione del cursore dell'ultimo carattere della riga
        yEndFormatLine = yStart + sTestoRiga.Length - 1
        iUltimoCarattereRiga = yEndFormatLine

        'verifico che il cursore della riga passata sia nella riga dove è posizionato il cursore,
        'altrimenti sposto la riga
        If iPosizioneCursore >= yStart And iPosizioneCursore <= iUltimoCarattereRiga Then
            WebText.SelectionStart = yStart + numCR - 1  'sposto il cursore a inizio riga
            WebText.DeselectAll()
            ' The braille cursor goes to column numCR - 1 on the line, and speech is given the
            ' text from the new caret position onward.
            BrailleOutString(sTestoRiga, Len(sTestoRiga), True, numCR - 1, -1, -1)
            SayCar(WebText.Text.Substring(WebText.SelectionStart))
        End If
    End Sub

    ''' <summary>
    ''' Selects the word under the given 1-based column of the caret's line, shows it highlighted on
    ''' braille and announces it. The word is announced only if it differs from the last announced
    ''' selection.
    ''' </summary>
    Public Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)
        Dim yStart As Integer
        Dim sTestoRiga As String
        Dim iPosizioneCursore As Integer
        Dim iColonnaCursore As Integer
        Dim yEndFormatLine As Integer
        Dim iUltimoCarattereRiga As Integer
        Dim iInizioSelezione As Integer
        Dim iFineSelezione As Integer

        'Recupero informazioni al cursore dello schermo
        yStart = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(yStart)
        iPosizioneCursore = yStart + numCR - 1 'offset

        'recupero la riga dove è posizionato il cursore
        sTestoRiga = ""
        iColonnaCursore = 0
        getCurrentTesto1RowAtScreen(WebText, yStart, iCurrentVideoLine, sTestoRiga, iColonnaCursore,
                                    -1, -1)

        'Posizione del cursore dell'ultimo carattere della riga
        yEndFormatLine = yStart + sTestoRiga.Length - 1
        iUltimoCarattereRiga = yEndFormatLine

        'verifico che il cursore della riga passata sia nella riga dove è posizionato il cursore,
        'altrimenti sposto la riga
        If iPosizioneCursore >= yStart And iPosizioneCursore <= iUltimoCarattereRiga Then
            WebText.SelectionStart = yStart + numCR - 1  'sposto il cursore a inizio riga
            Dim sParolaCorrente As String = ""
            ' Fills in the word and its inclusive start and end indexes. An end before the start
            ' means no word was found, and the selection is left unchanged.
            GetParolaAlCursoreFromRTB(WebText, sParolaCorrente, iInizioSelezione, iFineSelezione)
            If iFineSelezione >= iInizioSelezione Then
                WebText.DeselectAll()
                ' Bounds are inclusive, so a word from 124 to 128 is selected with length 5.
                WebText.Select(iInizioSelezione, iFineSelezione - iInizioSelezione + 1)
                ' Braille positions are made relative to the line start. With the line at 120 and
                ' the word at 124..128, the cursor goes to column 8 and the highlight covers 4..8.
                BrailleOutString(sTestoRiga, Len(sTestoRiga), True, iFineSelezione - yStart,
                                iInizioSelezione - yStart, iFineSelezione - yStart)

                sSelectedText = WebText.SelectedText.ToString
                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText
                    If sSelectedText <> "" Then
                        SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
                    Else
                        SayString(gsMsg_NienteSelezionato, 1)
                    End If
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    Else
                        'NOP
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the global color scheme, font size and line width before any content is loaded;
    ''' NavigateToUrl reapplies the same settings after each page.
    ''' </summary>
    Private Sub WebWikipedia_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Visualizzazione forzata di tutta la finestra
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        WebText.ForeColor = giColoreTesto
        WebText.BackColor = giColoreSfondo
        'Carattere e dimensione carattere
        WebText.Font = New System.Drawing.Font("Lucida console", giCharSize, System.Drawing.FontStyle.Regular)
        WebText.RightMargin = giAvailableWndWidth
    End Sub

    Public Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub

    Public Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function

    ''' <summary>
    ''' s is escaped and appended to the search URL; the result page is loaded and converted like any
    ''' other page.
    ''' </summary>
    Public Sub RicercaInWikipedia(ByVal s As String)
        Dim sUrl As String
        ' EscapeDataString percent-encodes the term, so "Roma antica" is sent as "Roma%20antica".
        sUrl = "http://it.wikipedia.org/w/index.php?title=Speciale%3ARicerca&search=" & Uri.EscapeDataString(s)
        NavigateToUrl(sUrl)
    End Sub


    ''' <summary>
    ''' Raised by the browser on the UI thread while NavigateToUrl is pumping messages, which lets
    ''' its wait loop see the flag change.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted

        caricamentoCompletato = True

    End Sub

    ''' <summary>
    ''' Loads a URL and waits for it with a DoEvents loop, so the caller does not return until the
    ''' page text is in WebText. Any exception is shown in a message dialog and leaves WebText as it
    ''' was at that point.
    ''' </summary>
    Private Sub NavigateToUrl(ByVal s As String)
        Dim pageContent As String
        Dim testo As String

        Try
            ' A loading placeholder is shown and announced, and DoEvents repaints it before the
            ' blocking wait begins.
            WebText.Text = gsMsg_CaricamentoInCorso
            UpdateFirstRowOnBS()
            System.Windows.Forms.Application.DoEvents()
            ' The flag is reset before Navigate so that a completion left over from the previous
            ' page cannot end the wait early.
            caricamentoCompletato = False
            WebBrowser1.Navigate(s)
            '
            'Attesa nel caricamento della pagina
            Do While (WebBrowser1.ReadyState <> WebBrowserReadyState.Complete)
                System.Windows.Forms.Application.DoEvents()
            Loop
            Do While (Not caricamentoCompletato)
                System.Windows.Forms.Application.DoEvents()
            Loop
            '
            'Recupero del body della pagina
            pageContent = WebBrowser1.DocumentText
            testo = ExtractBodyFromWikipediaPage(pageContent)
            '
            'Testo della pagina in pagina
            WebText.Visible = True
            WebText.Focus()
            WebText.Text = testo
            ' Replacing Text drops earlier formatting, so colors, font and margin are reapplied
            ' with the whole text selected, then the selection is cleared.
            WebText.SelectAll()
            WebText.ForeColor = giColoreTesto
            WebText.BackColor = giColoreSfondo
            'Carattere e dimensione carattere
            WebText.Font = New System.Drawing.Font("Lucida console", giCharSize, System.Drawing.FontStyle.Regular)
            WebText.RightMargin = giAvailableWndWidth
            WebText.DeselectAll()

            ' In global auto-read mode, any speech in progress is stopped and the new page is read
            ' from the caret to the end. Otherwise only the current line is announced.
            If gbAutoReadMode Then
                StopAutoRead()

                ' The DoEvents calls let the stop take effect before reading starts again, as in
                ' the F5 handler.
                Application.DoEvents()
                Application.DoEvents()

                LeggiDalCursoreAllaFine(Me, WebText, 1,
                                        autoReadMode, autoReadStartPosition,
                                        autoReadEndPosition)

                Application.DoEvents()
            Else
                UpdateFirstRowOnBS()
            End If

        Catch ex As Exception
            Dim f As New Messaggio
            f.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
            f.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Sends the caret's current line to braille and speech. It is used for the loading placeholder
    ''' and for a page newly loaded when auto-read is off.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()
        'Braille e audio della prima riga del controllo
        Dim xStart As Integer

        xStart = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(xStart)

        Dim sTestoRiga As String = ""
        Dim iColonnaCursore As Integer = 0
        ' The helper may fill in selection bounds on the line. They are made relative to the line
        ' start before being passed to braille.
        Dim iInizioSelezione As Integer = -1
        Dim iFineSelezione As Integer = -1

        getCurrentTesto1RowAtScreen(WebText, xStart, iCurrentVideoLine, sTestoRiga,
                                        iColonnaCursore,
                                        iInizioSelezione, iFineSelezione)

        BrailleOutString(sTestoRiga, Len(sTestoRiga), True,
                         iColonnaCursore,
                         iInizioSelezione - xStart, iFineSelezione - xStart)
        SayString(sTestoRiga, 1)
    End Sub

    ''' <summary>
    ''' Turns a page's HTML into readable text through a fixed series of cuts keyed on Italian
    ''' Wikipedia phrases. InStr results are 1-based, while Substring takes 0-based indexes, which
    ''' explains the ±1 adjustments below. A marker that is not found leaves the text as it is, and
    ''' an empty page returns an empty string.
    ''' </summary>
    Public Function ExtractBodyFromWikipediaPage(ByVal page As String) As String
        Dim testo As String, startPos As Integer, endPos As Integer
        Dim sTemp As String
        Dim subStr As String
        ExtractBodyFromWikipediaPage = ""

        testo = ""
        If page <> "" Then
            testo = page
            '
            ' Eliminazione del box dei link interni (se presente)
            startPos = InStr(testo, "<table id=""toc""", CompareMethod.Text)
            If startPos > 0 Then
                ' The search for the closing tag starts after the opening tag, so the first
                ' "</table>" after it ends the removed span.
                endPos = InStr(startPos + Len("<table id=""toc"""), testo, "</table>", CompareMethod.Text)
                If endPos > 0 Then
                    endPos = endPos + Len("</table>")
                    ' For example, with the table starting at 11 and "</table>" at 51, endPos
                    ' becomes 59. Characters 1..10 and everything from 59 onward are kept.
                    subStr = Mid(testo, 1, startPos - 1) & Mid(testo, endPos)
                    testo = subStr

                End If
            End If
            '
            ' Eliminazione delle parti in html
            testo = Regex.Replace(testo, "<[^>]*>", "")
            '
            ' Risultato nullo per non ambiguità
            startPos = InStr(testo, "La ricerca non ha prodotto risultati.", CompareMethod.Text)
            If startPos > 0 Then
                testo = "La ricerca non ha prodotto risultati."
                Return testo
            End If
            '
            ' Spostamento al corpo della pagina
            startPos = InStr(testo, "Da Wikipedia, l'enciclopedia libera.", CompareMethod.Text)
            If startPos > 0 Then
                testo = testo.Substring(startPos + Len("Da Wikipedia, l'enciclopedia libera.") - 1)
            Else
                startPos = InStr(testo, "Da Wikipedia, l&#039;enciclopedia libera.", CompareMethod.Text)
                If startPos > 0 Then
                    testo = testo.Substring(startPos + Len("Da Wikipedia, l&#039;enciclopedia libera.") - 1)
                End If
            End If
            '
            ' Ricerca di ambiguità
            startPos = InStr(testo, "Risultati 1 - ", CompareMethod.Text)
            If startPos > 0 Then
                testo = testo.Substring(startPos - 1)
            End If
            '
            ' Eliminazione nota doppi significati
            sTemp = "Questa è una pagina di disambiguazione per orientarsi tra voci omonime o dal titolo ambiguo." & Chr(10) & "Se sei giunto qui da un'altra pagina, per favore torna indietro e correggi il collegamento, indirizzandolo alla voce più appropriata."
            startPos = InStr(testo, sTemp, CompareMethod.Text)
            If startPos > 0 Then
                testo = testo.Substring(startPos + Len(sTemp))
            End If
            '
            ' Eliminazione della frase prima degli abstract nei risultati delle ricerche
            sTemp = "(disambigua)."
            startPos = InStr(testo, sTemp, CompareMethod.Text)
            If startPos > 0 Then
                testo = testo.Substring(startPos + Len(sTemp))
            End If
            '
            ' Taglio della parte finale inutile
            endPos = InStr(testo, "Estratto da " & Chr(34) & "http://it.wikipedia.org/w/index.php?title=", CompareMethod.Text)
            If endPos > 0 Then
                testo = testo.Substring(0, endPos - 1)
            End If
            endPos = InStr(testo, "Questa è una voce di qualità.", CompareMethod.Text)
            If endPos > 0 Then
                testo = testo.Substring(0, endPos - 1)
            End If
            '
            ' Pulizia del testo
            testo = Regex.Replace(testo, "\t+", "")
            testo = Regex.Replace(testo, "\n+", vbLf)
            ' A single leading line feed is dropped, unless it is the entire text.
            If Mid(testo, 1, 1) = vbLf And Len(testo) > 1 Then
                testo = Mid(testo, 2)
            End If
            ' Section edit labels are removed in both casings. The heading list in the menu strips
            ' the same label so its entries match this text.
            testo = Replace(testo, "[modifica]", "")
            testo = Replace(testo, "[Modifica]", "")
            testo = ConvertOldWords(testo)
            testo = testo.Trim
        End If
        ExtractBodyFromWikipediaPage = testo

    End Function

    ''' <summary>
    ''' Handles the function keys and the Alt menu before the rich text box processes them.
    ''' Navigation and search keys stop any auto-read first, while volume and speed keys leave it
    ''' running and speak the new value.
    ''' </summary>
    Private Sub WebText_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles WebText.PreviewKeyDown
        Dim stringa As String
        Dim mySelezionaStringa As SelezionaStringaInLista
        Dim mySottoMenu As SelezionaStringaInLista
        Dim i As Integer

        stringa = ""

        Select Case e.KeyCode

            Case Keys.F2 '
                StopAutoRead()
                ' Find and find-next both receive the same stringaRicerca field.
                Trova(WebText, stringaRicerca)

            Case Keys.F3 '
                StopAutoRead()
                TrovaSuccessivo(WebText, stringaRicerca)

            Case Keys.F5 ' Legge dal cursore a fine testo
                StopAutoRead()
                Application.DoEvents()
                ' The DoEvents calls let the stop take effect before reading restarts from the
                ' caret.
                Application.DoEvents()
                LeggiDalCursoreAllaFine(Me, WebText, 1,
                                        autoReadMode, autoReadStartPosition,
                                        autoReadEndPosition)
                Application.DoEvents()

            Case Keys.F6 ' Vai alla frase precedente
                StopAutoRead()
                VaiAllaFrasePrecedente(WebText)

            Case Keys.F7 ' Vai alla frase successiva
                StopAutoRead()
                VaiAllaFraseSuccessiva(WebText)

            Case Keys.F9 'Volume -10 (diminuisce)
                AbbassaVolumeSintesi()
                SayString(gsMsg_Volume & " " & volumeSintesi, 0)

            Case Keys.F10 'Volume +10 (aumenta)
                AlzaVolumeSintesi()
                SayString(gsMsg_Volume & " " & volumeSintesi, 0)

            Case Keys.F11 'Velocita' Sintesi -10% (diminuisce)
                AbbassaVelocitaSintesi()
                SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)

            Case Keys.F12 'Velocita' Sintesi +10% (aumenta)
                AlzaVelocitaSintesi()
                SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)

            ' Pressing Ctrl alone silences reading without doing anything else.
            Case Keys.ControlKey

                StopAutoRead()

            ' Alt opens the main menu. Label 1 is where Escape or "Indietro" in any submenu jumps
            ' back to, reopening the main menu.
            Case Keys.Menu 'MENU
                StopAutoRead()

1:              mySelezionaStringa = New SelezionaStringaInLista
                mySelezionaStringa.sLabel = gsMsg_SelezionaSpazio
                i = 0
                ' The menu strings are copied one by one, growing the dialog's array by one
                ' element at a time.
                For Each itm In Elenco_Menu_Internet_Wikipedia
                    ReDim Preserve mySelezionaStringa.stringhe(i)
                    mySelezionaStringa.stringhe(i) = Elenco_Menu_Internet_Wikipedia(i)
                    i = i + 1
                Next

                mySelezionaStringa.ShowDialog()
                ' Escape on the main menu leaves without any action.
                If mySelezionaStringa.escape Then
                    Exit Sub
                End If
                stringa = mySelezionaStringa.sResult
                mySottoMenu = New SelezionaStringaInLista
                '
                Select Case stringa
                    Case gsMenu_TornaAllaPagina
                        Me.WebText.Focus()

                    ' An empty term is refused with a spoken and braille message. A non-empty term
                    ' clears the current file name, resets the title and loads the search.
                    Case gsMenu_NuovaRicerca
                        Dim myRichiediStringa As New Winlucy.Dialogs.WinlucyRichiediStringa(gsMenu_Trova, "")
                        myRichiediStringa.ShowDialog()
                        If myRichiediStringa.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                            Exit Sub
                        Else
                            stringaRicercaInWikipedia = myRichiediStringa.Value
                            If stringaRicercaInWikipedia <> "" Then
                                sNomeFileCorrente = ""
                                Text = gsMenu_Wikipedia
                                RicercaInWikipedia(stringaRicercaInWikipedia)
                            Else
                                Dim sMsg As String = gsMsg_StringaVuota
                                SayString(sMsg, 1)
                                BrailleOutString(sMsg, Len(sMsg), False, 0, -1, -1)

                            End If
                        End If


                    ' Builds the link list from the live browser DOM rather than from WebText.
                    ' Only links whose inner text is not Nothing are listed, and they fill both
                    ' arrays at the same index, so the chosen iResult indexes the matching href.
                    Case gsMenu_Link 'Link

                        Dim myElencoLink() As String = Nothing
                        Dim myElencoLink2 As HtmlElementCollection
                        myElencoLink2 = WebBrowser1.Document.Links
                        Dim myElencoSel As SelezionaStringaInLista
                        myElencoSel = New SelezionaStringaInLista
                        myElencoSel.sLabel = gsMsg_SelLink

                        Dim ie2 As HtmlElement
                        i = 0
                        For Each ie2 In myElencoLink2
                            If ie2.InnerText Is Nothing Then
                                ' NOP 
                            Else
                                ReDim Preserve myElencoLink(i)
                                myElencoLink(i) = ie2.GetAttribute("href")

                                ReDim Preserve myElencoSel.stringhe(i)
                                myElencoSel.stringhe(i) = ie2.InnerText
                                i = i + 1
                            End If
                        Next

                        ' With no listed links, or if the list dialog is cancelled, nothing
                        ' happens.
                        If i <= 0 Then
                            Exit Sub
                        Else
                            myElencoSel.ShowDialog()
                            If myElencoSel.escape Then
                                Exit Sub
                            Else
                                stringa = myElencoSel.sResult

                            End If
                        End If

                        If myElencoLink Is Nothing Then
                            Exit Sub
                        End If
                        Dim link As String = myElencoLink(myElencoSel.iResult)
                        NavigateToUrl(link)
                        Exit Sub

                    ' Lists the page's h2 headings. Choosing one moves the caret to the first
                    ' case-sensitive match of its text in WebText.
                    Case gsMenu_Intestazioni 'Intestazioni

                        Dim ElencoHTML As HtmlElementCollection
                        ElencoHTML = WebBrowser1.Document.GetElementsByTagName("h2")

                        Dim ElencoIntestazioni As SelezionaStringaInLista
                        ElencoIntestazioni = New SelezionaStringaInLista
                        ElencoIntestazioni.sLabel = gsMsg_SelIntestazione

                        Dim ie3 As HtmlElement
                        i = 0
                        For Each ie3 In ElencoHTML
                            If ie3.InnerText Is Nothing Then
                                ' NOP 
                            Else
                                ReDim Preserve ElencoIntestazioni.stringhe(i)
                                ' The "[modifica]" label is removed and the text trimmed, as the
                                ' page text was, so the heading can be found in WebText.
                                ElencoIntestazioni.stringhe(i) = Trim(Replace(ie3.InnerText, "[modifica]", ""))
                                i = i + 1
                            End If
                        Next

                        If i <= 0 Then
                            Exit Sub
                        Else
                            ElencoIntestazioni.ShowDialog()
                            If ElencoIntestazioni.escape Then
                                Exit Sub
                            Else
                                stringa = ElencoIntestazioni.sResult
                            End If
                        End If

                        If stringa IsNot Nothing And stringa <> "" Then
                            ' Find gives the first match from the top (Mono's without selecting it,
                            ' as in Common.Trova); DeselectAll only clears the length, so the caret
                            ' stays at the start of the match.
                            Dim iPosizione As Integer = WebText.Find(stringa, RichTextBoxFinds.MatchCase)
                            If iPosizione <> -1 Then WebText.Select(iPosizione, stringa.Length)
                            WebText.DeselectAll()
                        Else
                            Exit Sub
                        End If

                    ' Save and Save as are placed in a submenu.
                    Case gsMenu_Documento 'Documento
                        mySottoMenu.sLabel = gsMsg_SelezionaSpazio
                        i = 0
                        For Each itm In Elenco_Menu_Internet_Wikipedia_Documento
                            ReDim Preserve mySottoMenu.stringhe(i)
                            mySottoMenu.stringhe(i) = Elenco_Menu_Internet_Wikipedia_Documento(i)
                            i += 1
                        Next
                        mySottoMenu.ShowDialog()
                        If mySottoMenu.escape Then
                            GoTo 1
                        Else
                            stringa = mySottoMenu.sResult
                            '
                            Select Case stringa
                                Case gsMenu_SalvaDocumento 'Salva documento

                                    'Prende il testo dell'RTB presente a video per la pagina HTML
                                    '
                                    WebText.SelectAll()
                                    WebText.ForeColor = System.Drawing.Color.Black
                                    WebText.BackColor = System.Drawing.Color.White
                                    'Carattere e dimensione carattere
                                    WebText.Font = New System.Drawing.Font("Lucida console", 12.0!, System.Drawing.FontStyle.Regular)
                                    WebText.DeselectAll()
                                    WebText.SelectionStart = 0

                                    ' The title shows sNomeFileCorrente as it stands after the
                                    ' call if the save succeeded, or the bare title if it did not.
                                    If SalvaDoc(WebText, sNomeFileCorrente, bFileModificato, Nothing) Then
                                        Me.Text = gsMenu_Wikipedia & " - " & sNomeFileCorrente.ToString
                                    Else
                                        Me.Text = gsMenu_Wikipedia
                                    End If
                                    WebText.SelectAll()
                                    WebText.ForeColor = giColoreTesto
                                    WebText.BackColor = giColoreSfondo
                                    'Carattere e dimensione carattere
                                    WebText.Font = New System.Drawing.Font("Lucida console", giCharSize, System.Drawing.FontStyle.Regular)
                                    WebText.RightMargin = giAvailableWndWidth
                                    WebText.DeselectAll()
                                    WebText.SelectionStart = 0
                                Case gsMenu_SalvaDocumentoConNome 'Salva documento con nome

                                    'Prende il testo dell'RTB presente a video per la pagina HTML
                                    '
                                    WebText.SelectAll()
                                    WebText.ForeColor = System.Drawing.Color.Black
                                    WebText.BackColor = System.Drawing.Color.White
                                    'Carattere e dimensione carattere
                                    WebText.Font = New System.Drawing.Font("Lucida console", 12.0!, System.Drawing.FontStyle.Regular)
                                    WebText.DeselectAll()
                                    WebText.SelectionStart = 0

                                    If SalvaDocConNome(WebText, sNomeFileCorrente, bFileModificato, Nothing) Then
                                        Me.Text = gsMenu_Wikipedia & " - " & sNomeFileCorrente.ToString
                                    Else
                                        Me.Text = gsMenu_Wikipedia
                                    End If
                                    WebText.SelectAll()
                                    WebText.ForeColor = giColoreTesto
                                    WebText.BackColor = giColoreSfondo
                                    'Carattere e dimensione carattere
                                    WebText.Font = New System.Drawing.Font("Lucida console", giCharSize, System.Drawing.FontStyle.Regular)
                                    WebText.RightMargin = giAvailableWndWidth
                                    WebText.DeselectAll()
                                    WebText.SelectionStart = 0
                                Case gsMenu_Indietro

                                    GoTo 1

                            End Select

                        End If

                    Case gsMenu_Modifica 'Modifica 
                        mySottoMenu.sLabel = gsMsg_SelezionaSpazio
                        i = 0
                        For Each itm In Elenco_Menu_Internet_Wikipedia_Modifica
                            ReDim Preserve mySottoMenu.stringhe(i)
                            mySottoMenu.stringhe(i) = Elenco_Menu_Internet_Wikipedia_Modifica(i)
                            i += 1
                        Next
                        mySottoMenu.ShowDialog()
                        If mySottoMenu.escape Then

                            GoTo 1

                        Else
                            stringa = mySottoMenu.sResult
                            '
                            Select Case stringa
                                ' Start selection records the caret position; End selection then
                                ' selects from that point up to the current caret. For example, a
                                ' start of 40 and an end of 55 select 15 characters.
                                Case gsMenu_InizioSelezione 'Inizio selezione
                                    inizioSelezione = WebText.SelectionStart

                                Case gsMenu_FineSelezione 'Fine selezione
                                    fineSelezione = WebText.SelectionStart
                                    WebText.Select(inizioSelezione, fineSelezione - inizioSelezione)

                                Case gsMenu_SelezionaTutto 'Seleziona Tutto
                                    WebText.SelectAll()

                                Case gsMenu_Copia 'Copia

                                    WebText.Copy()

                                Case gsMenu_Indietro

                                    GoTo 1

                            End Select

                        End If

                    ' Runs one search or navigation command on WebText, then leaves.
                    Case gsMenu_Vai 'Vai
                        mySottoMenu.sLabel = gsMsg_SelezionaSpazio
                        i = 0
                        For Each itm In Elenco_Menu_Internet_Wikipedia_Vai
                            ReDim Preserve mySottoMenu.stringhe(i)
                            mySottoMenu.stringhe(i) = Elenco_Menu_Internet_Wikipedia_Vai(i)
                            i += 1
                        Next
                        mySottoMenu.ShowDialog()
                        If mySottoMenu.escape Then
                            GoTo 1
                        Else
                            stringa = mySottoMenu.sResult
                            '
                            Select Case stringa
                                Case gsMenu_Trova 'Trova
                                    Trova(WebText, stringaRicerca)
                                Case gsMenu_TrovaSuccessivo '
                                    TrovaSuccessivo(WebText, stringaRicerca)
                                Case gsMenu_FrasePrec 'Frase precedente
                                    VaiAllaFrasePrecedente(WebText)
                                Case gsMenu_FraseSucc 'Frase successiva
                                    VaiAllaFraseSuccessiva(WebText)
                                Case gsMenu_ParagrafoPrec 'Paragrafo precedente
                                    VaiAlParagrafoPrecedente()
                                Case gsMenu_ParagrafoSucc 'Paragrafo successivo
                                    VaiAlParagrafoSuccessivo()
                                Case gsMenu_PaginaPrec 'Pagina precedente
                                    VaiAllaPaginaPrecedente()
                                Case gsMenu_PaginaSucc 'Pagina successiva
                                    VaiAllaPaginaSuccessiva()
                                Case gsMenu_Indietro

                                    GoTo 1

                            End Select

                        End If

                        Exit Sub

                    ' Runs one reading command. Both range readings stop speech first and pass the
                    ' auto-read fields, as F5 does.
                    Case gsMenu_Leggi 'Leggi
                        mySottoMenu.sLabel = gsMsg_SelezionaSpazio
                        i = 0
                        For Each itm In Elenco_Menu_Internet_Wikipedia_Leggi
                            ReDim Preserve mySottoMenu.stringhe(i)
                            mySottoMenu.stringhe(i) = Elenco_Menu_Internet_Wikipedia_Leggi(i)
                            i += 1
                        Next
                        mySottoMenu.ShowDialog()
                        If mySottoMenu.escape Then
                            GoTo 1
                        Else
                            stringa = mySottoMenu.sResult
                            '
                            Select Case stringa
                                Case gsMenu_LeggiTestoSel 'Leggi testo selezionato
                                    LeggiIlTestoSelezionato(WebText)
                                Case gsMenu_LeggiDaInizioAlCursore
                                    StopAutoRead()

                                    Application.DoEvents()
                                    Application.DoEvents()

                                    LeggiDallInizioAlCursore(Me, WebText, 1,
                                                            autoReadMode, autoReadStartPosition,
                                                            autoReadEndPosition)

                                    Application.DoEvents()
                                Case gsMenu_LeggiDaCursoreAllaFine
                                    StopAutoRead()

                                    Application.DoEvents()
                                    Application.DoEvents()

                                    LeggiDalCursoreAllaFine(Me, WebText, 1,
                                                            autoReadMode, autoReadStartPosition,
                                                            autoReadEndPosition)

                                    Application.DoEvents()
                                Case gsMenu_LeggiFraseCorrente 'Leggi frase corrente
                                    LeggiFraseCorrente(WebText)

                                Case gsMenu_Indietro

                                    GoTo 1

                            End Select
                        End If

                        Exit Sub

                    ' Exit closes the form; FormClosing then stops the browser.
                    Case gsMenu_Esci ' Esci
                        Me.Close()

                End Select
                '
        End Select

    End Sub

    ''' <summary>
    ''' After each key release, the caret's line is shown on braille. A changed selection is
    ''' announced and takes precedence. Otherwise the key decides what is spoken: a position
    ''' message, a word, a character, or the whole line when it has changed.
    ''' </summary>
    Private Sub WebText_KeyUp(sender As Object, e As KeyEventArgs) Handles WebText.KeyUp
        Dim yStart As Integer
        Dim sTestoRiga As String
        Dim iColonnaCursore As Integer
        Dim iInizioSelezione As Integer
        Dim iFineSelezione As Integer
        Dim bLeggiRiga As Boolean = False

        'Recupero informazioni al cursore dello schermo
        yStart = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(yStart)
        iInizioSelezione = -1
        iFineSelezione = -1

        'recupero la riga dove è posizionato il cursore
        sTestoRiga = ""
        iColonnaCursore = 0
        getCurrentTesto1RowAtScreen(WebText, yStart, iCurrentVideoLine, sTestoRiga,
                                        iColonnaCursore,
                                        iInizioSelezione, iFineSelezione)

        BrailleOutString(sTestoRiga, Len(sTestoRiga), True,
                         iColonnaCursore,
                         iInizioSelezione - yStart, iFineSelezione - yStart)


        ' Comparing with the last announced selection avoids repeating it. A selection that has
        ' just become empty is not announced here.
        sSelectedText = WebText.SelectedText.ToString
        If sSelectedText <> sSelectedTextOld Then
            sSelectedTextOld = sSelectedText
            If sSelectedText <> "" Then
                SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
            Else
                'NOP
            End If
            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
            Else
                'NOP
            End If
        Else

            Select Case e.KeyCode
                ' Se viene premuto INIZIO
                Case Keys.Home

                    ' Bitwise And on the modifier flags is nonzero, and therefore True, when Ctrl
                    ' is held.
                    If Control.ModifierKeys And Keys.Control Then
                        ' Shift with Home/End extends a selection, so the line is read instead of
                        ' the position message.
                        If (Control.ModifierKeys And Keys.Shift) Then
                            bLeggiRiga = True
                        Else
                            SayString(gsMsg_InizioDocumento, 1)

                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            Else
                                'NOP
                            End If
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) Then
                            bLeggiRiga = True
                        Else
                            SayString(gsMsg_InizioRiga, 1)

                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            Else
                                'NOP
                            End If
                        End If
                    End If

                    ' Se viene premuto FINE
                Case Keys.End

                    If Control.ModifierKeys And Keys.Control Then
                        If (Control.ModifierKeys And Keys.Shift) Then
                            bLeggiRiga = True
                        Else
                            SayString(gsMsg_FineDocumento, 1)

                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            Else
                                'NOP
                            End If
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) Then
                            bLeggiRiga = True
                        Else
                            SayString(gsMsg_FineRiga, 1)

                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            Else
                                'NOP
                            End If
                        End If
                    End If


                ' Ctrl+Left/Right speaks the word the caret landed on, or the line if there is
                ' none. A plain arrow speaks the character at the caret, or the line when the
                ' caret is at the end of the text.
                Case Keys.Left, Keys.Right
                    Dim sParolaCorrente As String

                    If Control.ModifierKeys And Keys.Control Then
                        If (Control.ModifierKeys And Keys.Shift) Then
                            bLeggiRiga = True
                        Else
                            sParolaCorrente = GetParolaCorrente(WebText)
                            Dim txt As String = sParolaCorrente
                            Select Case txt
                                Case ""

                                    bLeggiRiga = True

                                Case Else
                                    SayString(txt, 1)

                                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                        iCurrentVideoLineOld = iCurrentVideoLine
                                    Else
                                        'NOP
                                    End If
                            End Select
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) Then
                            If WebText.SelectionStart < WebText.TextLength Then
                                bLeggiRiga = True
                            Else
                                bLeggiRiga = True
                            End If
                        Else
                            If WebText.SelectionStart < WebText.TextLength Then
                                SayCar(WebText.Text.Chars(WebText.SelectionStart))

                                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                    iCurrentVideoLineOld = iCurrentVideoLine
                                Else
                                    'NOP
                                End If
                            Else
                                bLeggiRiga = True
                            End If

                        End If
                    End If

                ' Other keys such as Up/Down, PageUp/PageDown and typing fall through to line
                ' reading.
                Case Else
                    bLeggiRiga = True

            End Select

            ' Lettura della riga corrente se cambiata
            If bLeggiRiga Then
                ' The line is spoken only when the caret has moved to a different line, so keys
                ' that stay on the same line are silent. Lines that are empty, a lone CR or LF, or
                ' only spaces are announced as empty.
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine
                    If sTestoRiga = "" Or sTestoRiga = vbCr Or Trim(sTestoRiga) = "" Or sTestoRiga = vbLf Then
                        SayString(gsMsg_RigaVuota, 1)
                    Else
                        SayString(sTestoRiga, 1)
                    End If
                Else
                    'NOP
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Any key combination that includes Alt is reported as handled, so the form's base command-key
    ''' processing never sees it.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        If (keyData And Keys.Alt) <> 0 Then
            'NOP
            Return True
        Else

            Return MyBase.ProcessCmdKey(msg, keyData)
        End If

    End Function

    ''' <summary>
    ''' While WebText has focus, these globals point at it and at this form. Leave and LostFocus
    ''' clear them again.
    ''' </summary>
    Private Sub WebText_Enter(sender As Object, e As EventArgs) Handles WebText.Enter
        CurrentControlRTB_ReadOnly = WebText
        CurrentMe = Me
    End Sub

    Private Sub WebText_GotFocus(sender As Object, e As EventArgs) Handles WebText.GotFocus
        CurrentControlRTB_ReadOnly = WebText
        CurrentMe = Me
    End Sub

    Private Sub WebText_LostFocus(sender As Object, e As EventArgs) Handles WebText.LostFocus
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub

    Private Sub WebText_Leave(sender As Object, e As EventArgs) Handles WebText.Leave
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub

    ''' <summary>
    ''' Called while reading aloud with the offset and length of the portion being spoken. iPos is
    ''' relative to autoReadStartPosition, so the caret follows the voice. For example, a start of
    ''' 200 and iPos 15 put the caret at 215.
    ''' </summary>
    Public Sub UpdatePositionDuringAutoRead(ByVal iPos As Long, ByVal iLenght As Long)
        Dim sTestoRiga As String
        Dim iColonnaCursore As Integer
        Dim iInizioSelezione As Integer
        Dim iFineSelezione As Integer
        Dim yStartFormatLine As Integer

        If autoReadMode Then

            Dim iNewPos As Integer = autoReadStartPosition + CInt(iPos)
            If iNewPos < WebText.Text.Length Then
                WebText.SelectionStart = iNewPos
                ' In karaoke mode, the text from the caret up to the next whitespace is selected.
                ' With "casa rossa" at 215, iii stops at 219 and four characters are selected. Any
                ' exception here is ignored, and only the highlight is lost.
                If gbAutoReadModeKaraoke Then
                    Try
                        Dim iii As Integer = iNewPos + 1
                        While (iii < WebText.Text.Length)
                            If Char.IsWhiteSpace(WebText.Text.Substring(iii, 1)) Then
                                Exit While
                            End If
                            iii += 1
                        End While
                        WebText.Select(iNewPos, iii - iNewPos)
                    Catch ex As Exception
                        'NOP
                    End Try
                End If

                'Recupero informazioni
                iCurrentVideoLine = WebText.GetLineFromCharIndex(iNewPos)

                ' Braille is refreshed only when the spoken position enters a new line, and only
                ' when braille is in use.
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    'Aggiornamento monitoraggio scroll del testo
                    iCurrentVideoLineOld = iCurrentVideoLine
                    If useBraille Then
                        yStartFormatLine = WebText.GetFirstCharIndexOfCurrentLine()
                        'recupero la riga dove è posizionato il cursore
                        sTestoRiga = ""
                        iColonnaCursore = 0
                        iInizioSelezione = -1
                        iFineSelezione = -1
                        getCurrentTesto1RowAtScreen(WebText, yStartFormatLine, iCurrentVideoLine, sTestoRiga,
                                               iColonnaCursore, iInizioSelezione, iFineSelezione)

                        'Invio risultato sul display braille
                        Application.DoEvents()

                        BrailleOutString(sTestoRiga, Len(sTestoRiga), True,
                             iColonnaCursore, iInizioSelezione - yStartFormatLine, iFineSelezione - yStartFormatLine)

                    End If

                Else
                    'NOP
                End If
            End If
            ' When the spoken portion reaches the end position, the code waits for the synthesizer
            ' to finish, pumping messages in 1-unit polls, then ends auto-read.
            If CInt(iPos) + CInt(iLenght) >= autoReadEndPosition Then
                Do
                    Application.DoEvents()
                Loop Until sintesi.WaitUntilDone(1)
                StopAutoRead()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears the auto-read flag, so UpdatePositionDuringAutoRead stops moving the caret, and stops
    ''' speech when speech is enabled. Calling it when nothing is running is harmless.
    ''' </summary>
    Public Sub StopAutoRead()
        If autoReadMode Then
            autoReadMode = False
        Else
            'NOP
        End If
        If useSpeech Then
            StopSpeech()
        Else
            'NOP
        End If
    End Sub
    ''' <summary>
    ''' Escape stops reading and closes the form. The same check exists on WebText, where key
    ''' presses usually arrive.
    ''' </summary>
    Private Sub WebWikipedia_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress

        If e.KeyChar = Chr(Keys.Escape) Then
            StopAutoRead()
            Me.Close()
        Else
            'NOP

        End If
    End Sub

    Private Sub WebText_KeyPress(sender As Object, e As KeyPressEventArgs) Handles WebText.KeyPress

        If e.KeyChar = Chr(Keys.Escape) Then
            StopAutoRead()
            Me.Close()
        Else
            'Tasto Esc NON Catturato
        End If
    End Sub

    ''' <summary>
    ''' The first search runs only once the form is visible. It uses the term the caller placed in
    ''' stringaRicercaInWikipedia.
    ''' </summary>
    Private Sub WebWikipedia_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        If bFullScreen Then
            statoForm.Maximize(Me)
        Else
            'NOP
        End If
        RicercaInWikipedia(stringaRicercaInWikipedia)

    End Sub

    ''' <summary>
    ''' Stops any page still loading; an exception from Stop is ignored so that closing goes ahead.
    ''' </summary>
    Private Sub WebWikipedia_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            WebBrowser1.Stop()
        Catch ex As Exception

        End Try

    End Sub
End Class
