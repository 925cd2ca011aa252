''' <summary>
''' Turns web pages into plain text in the read-only rich text box WebText, where a speech
''' synthesizer and a braille line can read them, while the hidden WebBrowser1 control does the
''' actual loading. NavigateToUrl and WaitNavigation start or await a load, poll ReadyState with
''' DoEvents while a one-second timer counts toward TIMEOUT_WEBLOAD, and then put the extracted text
''' into WebText. After that they either start auto-reading from the caret or speak and braille the
''' caret's row. WebText's key handlers drive everything else: PreviewKeyDown maps function keys and
''' Alt to search, reading, link lists, form fields and a nested menu, and KeyUp announces whatever
''' the caret reached. The handlers share state across calls, including the Insert prefix flag, the
''' last announced line and selection, and the auto-read range that UpdatePositionDuringAutoRead
''' follows.
''' </summary>
Public Class WebBrowserFree
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' Set on an Insert key-down and cleared on every other key-down except Left and Right. PreviewKeyDown runs before
    ''' KeyDown, so F5 and F7 still see it True when Insert was the key pressed just before them.
    ''' </summary>
    Dim bInsertPressed As Boolean = False
    ''' <summary>
    ''' Fallback favorites for the address prompt. Load copies them into
    ''' sListaPreferitiBrowserLibero only when reading the favorites file returns Nothing, and
    ''' FormClosing writes that list back to the file.
    ''' </summary>
    Dim DEFAULT_PREFERRED_WEBSITES As String() = {"www.ens.it", "www.fradinoi.it", "www.google.it",
                                                  "www.lastampa.it", "legadelfilodoro.it",
                                                  "www.garrovel.it", "www.uiciechi.it", "www.winlucy.it"}

    ''' <summary>
    ''' Declared WithEvents so that timerTicks can handle Elapsed. Load creates it with a 1000 ms
    ''' interval, and it runs only while NavigateToUrl or WaitNavigation is waiting for a page.
    ''' </summary>
    Private WithEvents wbLoadingTimer As Timers.Timer
    ''' <summary>
    ''' Whole seconds counted by timerTicks during the current wait. It is reset to 0 when each wait
    ''' starts, compared with TIMEOUT_WEBLOAD in the wait loops, and quoted in the no-response
    ''' message.
    ''' </summary>
    Private elapsedSeconds As Integer = 0

    Private statoForm As New FormState
    ''' <summary>
    ''' Passed ByRef to LeggiDalCursoreAllaFine and LeggiDallInizioAlCursore.
    ''' UpdatePositionDuringAutoRead moves the caret only while it is True, and StopAutoRead sets it
    ''' back to False.
    ''' </summary>
    Dim autoReadMode As Boolean = False
    ''' <summary>
    ''' Offset in WebText where the current auto-read began. UpdatePositionDuringAutoRead adds the
    ''' speech position to it to find the caret index.
    ''' </summary>
    Dim autoReadStartPosition As Integer = 0
    ''' <summary>
    ''' Compared directly with iPos + iLenght in UpdatePositionDuringAutoRead to decide when the
    ''' reading has reached its end.
    ''' </summary>
    Dim autoReadEndPosition As Integer = 0

    ''' <summary>
    ''' Index of the WebText line that holds the caret, recomputed by most handlers through
    ''' GetLineFromCharIndex.
    ''' </summary>
    Dim iCurrentVideoLine As Integer = 0
    ''' <summary>
    ''' Line index last announced. KeyUp and auto-read speak or braille a row only when this differs
    ''' from iCurrentVideoLine, so repeated keys on the same line stay silent.
    ''' </summary>
    Dim iCurrentVideoLineOld As Integer = 0
    ''' <summary>
    ''' Selected text as of the latest key-up or double-click, compared with sSelectedTextOld to
    ''' decide whether to announce it.
    ''' </summary>
    Dim sSelectedText As String = ""
    ''' <summary>
    ''' Last selection that was spoken. A selection is announced only when it changes, so releasing
    ''' several keys over the same selection speaks it once.
    ''' </summary>
    Dim sSelectedTextOld As String = ""
    ''' <summary>
    ''' Passed ByRef, together with bFileModificato, to SalvaDoc and SalvaDocConNome by the
    ''' Documento menu.
    ''' </summary>
    Dim sNomeFileCorrente As String = ""
    Dim bFileModificato As Boolean = False
    ''' <summary>
    ''' Caret index stored by the Inizio selezione menu item. Fine selezione later selects from
    ''' here, with a length of fineSelezione - inizioSelezione; for example, marks 10 and 25 select
    ''' 15 characters.
    ''' </summary>
    Dim inizioSelezione As Integer = 0
    Dim fineSelezione As Integer = 0
    ''' <summary>
    ''' Search text shared by F2/F3 and the Vai menu, so that Trova and TrovaSuccessivo work on the
    ''' same string.
    ''' </summary>
    Dim stringaRicerca As String = ""
    ''' <summary>
    ''' Set to True by DocumentCompleted when the top-level document finishes, and reset to False
    ''' before each wait begins.
    ''' </summary>
    Private caricamentoCompletato As Boolean = False

    ''' <summary>
    ''' When non-empty at Shown, the address prompt is skipped and this URL goes straight to
    ''' UrlIsValid.
    ''' </summary>
    Public urlWebSiteToLoad As String = ""
    ''' <summary>
    ''' Last search query. It is offered again as the default text the next time the search prompt
    ''' opens.
    ''' </summary>
    Dim sCosa As String = ""


    ''' <summary>
    ''' Moves the caret to the numCR-th character (1-based) of the caret's current row, refreshes
    ''' braille with the cursor there, and speaks from the caret. For example, a row starting at
    ''' index 200 with 30 characters accepts numCR 1 to 30; numCR 5 puts the caret at 204 and the
    ''' braille cursor at column 4.
    ''' </summary>
    Public Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)
        Dim FirstCharOfCurrentLine As Integer
        FirstCharOfCurrentLine = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(FirstCharOfCurrentLine)

        '-1 perche' iniziamo a contare da 0
        Dim posCursor As Integer = FirstCharOfCurrentLine + numCR - 1

        Dim sDaLeggere As String = ""
        Dim displaystartColumn As Integer = 0
        Dim firstSelCharOnScreen As Integer = -1
        Dim lastSelCharOnScreen As Integer = -1

        ' Fills sDaLeggere with the text of the row at FirstCharOfCurrentLine, plus the display
        ' column and selection bounds, through its reference parameters.
        getCurrentTesto1RowAtScreen(WebText, FirstCharOfCurrentLine, iCurrentVideoLine, sDaLeggere, displaystartColumn, firstSelCharOnScreen, lastSelCharOnScreen)

        Dim PosInizioRigaCorrente As Integer = FirstCharOfCurrentLine

        'il -1 e' perche' la funzione len parte da 1 come punto iniziale
        Dim PosFineRigaCorrente = FirstCharOfCurrentLine + sDaLeggere.Length - 1

        ' A numCR that falls past the row's last character is ignored. With 30 characters from
        ' index 200, the valid caret range is 200 to 229.
        If posCursor >= PosInizioRigaCorrente And posCursor <= PosFineRigaCorrente Then
            WebText.SelectionStart = FirstCharOfCurrentLine + numCR - 1
            WebText.DeselectAll()
            ' The braille cursor column is numCR - 1, because braille cells are counted from 1
            ' here while string columns start at 0.
            BrailleOutString(sDaLeggere, Len(sDaLeggere), True, numCR - 1, -1, -1)
            SayCar(WebText.Text.Substring(WebText.SelectionStart))
        End If
    End Sub

    ''' <summary>
    ''' Like OnCRMoveCursorRtbReadOnly, but it selects the whole word under the given cell, shows
    ''' the selection on the braille line and speaks the word. The word is spoken only when it
    ''' differs from the last announced selection.
    ''' </summary>
    Public Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)
        Dim FirstCharOfCurrentLine As Integer
        FirstCharOfCurrentLine = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(FirstCharOfCurrentLine)

        '-1 perche' iniziamo a contare da 0
        Dim posCursor As Integer = FirstCharOfCurrentLine + numCR - 1

        Dim sDaLeggere As String = ""
        Dim displaystartColumn As Integer = 0
        Dim firstSelCharOnScreen As Integer = -1
        Dim lastSelCharOnScreen As Integer = -1

        getCurrentTesto1RowAtScreen(WebText, FirstCharOfCurrentLine, iCurrentVideoLine, sDaLeggere, displaystartColumn, firstSelCharOnScreen, lastSelCharOnScreen)

        Dim PosInizioRigaCorrente As Integer = FirstCharOfCurrentLine

        'il -1 e' perche' la funzione len parte da 1 come punto iniziale
        Dim PosFineRigaCorrente = FirstCharOfCurrentLine + sDaLeggere.Length - 1

        If posCursor >= PosInizioRigaCorrente And posCursor <= PosFineRigaCorrente Then
            WebText.SelectionStart = FirstCharOfCurrentLine + numCR - 1

            Dim sParolaCorrente As String = ""
            Dim iStartIndex As Integer
            Dim iEndIndex As Integer
            ' Returns the word around the caret and its inclusive start and end indexes in
            ' WebText.
            GetParolaAlCursoreFromRTB(WebText, sParolaCorrente, iStartIndex, iEndIndex)

            ' Nothing is selected or spoken when the end index is before the start index.
            If iEndIndex >= iStartIndex Then
                WebText.DeselectAll()
                ' The end is inclusive, hence the +1. For a word at 204..208 this selects 5
                ' characters, and with the row at 200 the braille line marks columns 4 to 8.
                WebText.Select(iStartIndex, iEndIndex - iStartIndex + 1)
                BrailleOutString(sDaLeggere, Len(sDaLeggere), True, iEndIndex - FirstCharOfCurrentLine, iStartIndex - FirstCharOfCurrentLine, iEndIndex - FirstCharOfCurrentLine)
                sSelectedText = WebText.SelectedText.ToString
                ' Double-clicking the same word twice speaks it only the first time, because
                ' sSelectedTextOld already holds it.
                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText
                    If sSelectedText <> "" Then
                        SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
                    Else
                        SayString(gsMsg_NienteSelezionato, 1)
                    End If
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Loads favorites, creates the wait timer without starting it, and applies the user's colors,
    ''' fixed-width font and wrap width to the form and WebText.
    ''' </summary>
    Private Sub WebBrowserFree_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Carichiamo la lista dei preferiti web del browser libero
        sListaPreferitiBrowserLibero = ReadArrayListFromTxtFile(NOMEFILE_PREFERITI_BROWSER_LIBERO)
        If sListaPreferitiBrowserLibero Is Nothing Then
            Dim numSiti As Integer = DEFAULT_PREFERRED_WEBSITES.Count
            ' ReDim Preserve on a Nothing array simply allocates numSiti elements (indexes 0 to
            ' numSiti - 1) for the copy loop.
            ReDim Preserve sListaPreferitiBrowserLibero(numSiti - 1)
            For i = 0 To numSiti - 1
                sListaPreferitiBrowserLibero(i) = DEFAULT_PREFERRED_WEBSITES(i)
            Next
        End If
        wbLoadingTimer = New Timers.Timer()
        ' One tick per second, so elapsedSeconds counts seconds and TIMEOUT_WEBLOAD is measured in
        ' seconds.
        wbLoadingTimer.Interval = 1000
        elapsedSeconds = 0

        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        WebText.ForeColor = giColoreTesto
        WebText.BackColor = giColoreSfondo
        ' A fixed-width font at giCharSize is set here and again after every load. RightMargin
        ' sets the pixel width at which WebText wraps rows.
        WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
        WebText.RightMargin = giAvailableWndWidth
    End Sub

    ''' <summary>
    ''' Lets code outside the form set or read which WebText line counts as current.
    ''' </summary>
    Public Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub
    Public Function GetCurrentVideoLine() As Integer
        GetCurrentVideoLine = iCurrentVideoLine
    End Function

    ''' <summary>
    ''' Loads address s and shows its text in WebText. It first rewrites one site's address, or asks
    ''' for a query when s starts with a search-engine host. It then shows a loading message, waits
    ''' up to TIMEOUT_WEBLOAD seconds, and extracts either h3 headings (search results) or the body
    ''' text. Any exception ends in a message dialog instead of propagating.
    ''' </summary>
    Private Sub NavigateToUrl(ByVal s As String)
        Try
            Dim m As New Messaggio
            Dim bSitoDelFilo As Boolean = False
            ' This exact address is replaced by the site's bare host before navigating, and
            ' GetBodyText later trims that site's text after its iframe.
            If s = "www.legadelfilodoro.it/switch/ipovedenti" Then ' ha dei problemi con lo switch ipovedenti. ritorna una pagina con frames
                s = "legadelfilodoro.it"
            ElseIf s.ToLower.StartsWith("www.google") Then
                Do
                    Dim dlg As New WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa(gsMsg_CosaCerchi, sCosa)
                    dlg.ShowDialog()
                    If dlg.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    sCosa = dlg.Value
                    If sCosa <> "" Then
                        WebText.Text = gsMsg_CaricamentoInCorso
                        UpdateFirstRowOnBS()
                        System.Windows.Forms.Application.DoEvents()
                        ' The query is percent-escaped into the q parameter, so "meteo roma"
                        ' becomes q=meteo%20roma.
                        s = "http://www.google.it/search?q=" & Uri.EscapeDataString(sCosa)
                        ' For searches only the h3 headings are extracted later, giving one result
                        ' title per line instead of the whole page body.
                        bSitoDelFilo = True
                        Exit Do
                    Else
                        m.sLabel = gsMsg_StringaVuotaNonValida
                        m.ShowDialog()
                    End If
                Loop
            End If


            ' The loading message is spoken and brailled through UpdateFirstRowOnBS, and DoEvents
            ' repaints WebText before the blocking wait starts.
            WebText.Text = gsMsg_CaricamentoInCorso
            UpdateFirstRowOnBS()
            System.Windows.Forms.Application.DoEvents()

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '' Da qui in poi contiene la routine di attesa per il caricamento del TESTO VIA URL ''''
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            wbLoadingTimer.Enabled = True
            wbLoadingTimer.Start()
            ' Reset after Start; a tick that arrives before this line is discarded, so the count
            ' begins at zero.
            elapsedSeconds = 0
            Dim bLoadingTimedOut = False
            caricamentoCompletato = False
            WebBrowser1.Navigate(s)
            ' Not binds tighter than Or, so the loop runs while ReadyState is not Complete or the
            ' control reports IsBusy. DoEvents lets the browser process its messages and keeps the
            ' form responsive while polling.
            While Not WebBrowser1.ReadyState = WebBrowserReadyState.Complete Or WebBrowser1.IsBusy
                System.Windows.Forms.Application.DoEvents()
                ' The check is strictly greater than, so the wait is abandoned at TIMEOUT_WEBLOAD
                ' + 1 seconds; a limit of 30 would give up when the count reaches 31.
                If elapsedSeconds > TIMEOUT_WEBLOAD Then
                    WebBrowser1.Stop()
                    wbLoadingTimer.Stop()
                    wbLoadingTimer.Enabled = False
                    bLoadingTimedOut = True
                    Exit While
                End If
            End While

            Dim sHTMLText As String = ""

            ' The timer is stopped on both paths, so it never ticks outside a wait.
            wbLoadingTimer.Stop()
            wbLoadingTimer.Enabled = False

            ' The browser's current URL, which can differ from s after redirects, becomes the form
            ' title further down.
            Dim newURL As String = WebBrowser1.Url.ToString
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '' Fine possibile routine di Attesa caricamento testo VIA URL ''''''''''''''''''''''''''''
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            If bLoadingTimedOut Then
                ' On timeout no extraction is attempted, and WebText shows how many seconds were
                ' waited.
                sHTMLText = gsmsg_NessunaRispostaDalServerDopo & elapsedSeconds & " " & gsMsg_Secondi
            Else

                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '' Da qui in poi contiene la routine di attesa per il caricamento del BODY VIA WEBBROWSER ''
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                If bSitoDelFilo Then
                    ' Search result pages are reduced to their h3 headings, one per line.
                    sHTMLText = GetOnlyHeadersH3()
                Else
                    ' The requested address is passed so that GetBodyText can apply its
                    ' site-specific trimming.
                    sHTMLText = GetBodyText(s)
                End If
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '' Fine possibile routine di Attesa caricamento BODY VIA WEBBROWSER ''''''''''''''''''''''''

                If sHTMLText = "" Then sHTMLText = gsMsg_PaginaVuota
            End If

            ' The window title shows the URL actually loaded.
            Me.Text = newURL

            WebText.ForeColor = giColoreTesto
            WebText.BackColor = giColoreSfondo
            Dim fontUtilizzato As Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
            WebText.Font = fontUtilizzato
            WebText.RightMargin = giAvailableWndWidth

            WebText.Visible = True
            WebText.Focus()
            WebText.Text = sHTMLText.Trim()
            ' Selecting everything and setting SelectionFont applies the font to all the new text,
            ' and DeselectAll then clears the selection.
            WebText.SelectAll()
            WebText.SelectionFont = fontUtilizzato
            WebText.DeselectAll()
            ' With global auto-read on, any running reading is stopped first and a new one starts
            ' from the caret over the new page. Otherwise only the first row is spoken and
            ' brailled.
            If gbAutoReadMode Then
                StopAutoRead()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                System.Windows.Forms.Application.DoEvents()
            Else
                UpdateFirstRowOnBS()
            End If
        Catch ex As Exception
            ' Errors from any step, including navigation and extraction, become a spoken message
            ' dialog.
            Dim m As New Messaggio
            m.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
            m.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Adds one second per Elapsed event while the timer is running.
    ''' </summary>
    Private Sub timerTicks() Handles wbLoadingTimer.Elapsed
        elapsedSeconds += 1
    End Sub
    ''' <summary>
    ''' Waits for a navigation that something else has already started (GoBack, GoForward, a form
    ''' submit or a click) and then shows the page. Unlike NavigateToUrl, it passes an empty address
    ''' to GetBodyText, so no site trimming happens, the text is not trimmed again, and an empty
    ''' page is not replaced with a message.
    ''' </summary>
    Private Sub WaitNavigation()
        'NUOVA ROUTINE DI WAITNAVIGATION

        Try
            Dim m As New Messaggio

            WebText.Text = gsMsg_CaricamentoInCorso
            UpdateFirstRowOnBS()
            System.Windows.Forms.Application.DoEvents()

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '' Da qui in poi contiene la routine di attesa per il caricamento del TESTO VIA WEBBROWSER
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            wbLoadingTimer.Enabled = True
            wbLoadingTimer.Start()
            elapsedSeconds = 0
            Dim bLoadingTimedOut = False
            caricamentoCompletato = False
            ' If the action caused no navigation and the browser is already Complete and not busy,
            ' the loop body never runs and the current page is simply re-extracted.
            While Not WebBrowser1.ReadyState = WebBrowserReadyState.Complete Or WebBrowser1.IsBusy
                System.Windows.Forms.Application.DoEvents()
                If elapsedSeconds > TIMEOUT_WEBLOAD Then
                    WebBrowser1.Stop()
                    wbLoadingTimer.Stop()
                    wbLoadingTimer.Enabled = False
                    bLoadingTimedOut = True
                    Exit While
                End If
            End While

            Dim sHTMLText As String = ""

            wbLoadingTimer.Stop()
            wbLoadingTimer.Enabled = False

            Dim newURL As String = WebBrowser1.Url.ToString
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '' Fine possibile routine di Attesa caricamento testo VIA WEBBROWSER '''''''''''''''''''''
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


            If bLoadingTimedOut Then
                sHTMLText = gsmsg_NessunaRispostaDalServerDopo & elapsedSeconds & " " & gsMsg_Secondi
            Else
                ' An empty address skips GetBodyText's site-specific branch.
                sHTMLText = GetBodyText("")
            End If

            Me.Text = newURL

            WebText.ForeColor = giColoreTesto
            WebText.BackColor = giColoreSfondo
            Dim fontUtilizzato As Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
            WebText.Font = fontUtilizzato
            WebText.RightMargin = giAvailableWndWidth

            WebText.Visible = True
            WebText.Focus()
            WebText.Text = sHTMLText
            WebText.SelectAll()
            WebText.SelectionFont = fontUtilizzato
            WebText.DeselectAll()
            If gbAutoReadMode Then
                StopAutoRead()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                System.Windows.Forms.Application.DoEvents()
            Else
                UpdateFirstRowOnBS()
            End If
        Catch ex As Exception
            Dim m As New Messaggio
            m.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
            m.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Speaks the caret's row and writes it to braille, with the selection bounds turned into
    ''' offsets from the start of the row. For a row starting at 120 with a selection from 125 to
    ''' 130, the braille line marks columns 5 to 10.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()
        Dim FirstCharOfCurrentLine As Integer
        FirstCharOfCurrentLine = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(FirstCharOfCurrentLine)
        Dim sDaLeggere As String = ""
        Dim displaystartColumn As Integer = 0
        Dim firstSelCharOnScreen As Integer = -1
        Dim lastSelCharOnScreen As Integer = -1
        getCurrentTesto1RowAtScreen(WebText, FirstCharOfCurrentLine, iCurrentVideoLine, sDaLeggere, displaystartColumn, firstSelCharOnScreen, lastSelCharOnScreen)
        BrailleOutString(sDaLeggere, Len(sDaLeggere), True, displaystartColumn, firstSelCharOnScreen - FirstCharOfCurrentLine, lastSelCharOnScreen - FirstCharOfCurrentLine)
        SayString(sDaLeggere, 1)
    End Sub

    ''' <summary>
    ''' DocumentCompleted fires once for each frame as well as for the page itself. Comparing the
    ''' sender's document URL with e.Url sets the flag only for the top-level document.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, _
                                                ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        If (CType(sender, WebBrowser)).Document.Url.Equals(e.Url) Then
            caricamentoCompletato = True
        End If

    End Sub

    ''' <summary>
    ''' Dispatches function keys before KeyDown runs. F2/F3 search, F5 reads from the caret to the
    ''' end, F6/F7 move between sentences, F9 to F12 change synthesizer volume and speed, and Alt
    ''' opens the menu. With Insert held, F5 lists form fields and F7 lists links instead.
    ''' </summary>
    Private Sub WebText_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles WebText.PreviewKeyDown
        Dim i As Integer = 0
        Select Case e.KeyCode()
            Case Keys.F2
                StopAutoRead()
                Trova(WebText, stringaRicerca)
            Case Keys.F3
                StopAutoRead()
                TrovaSuccessivo(WebText, stringaRicerca)
            Case Keys.F5
                ' bInsertPressed is still True here when Insert is held, because KeyDown for F5
                ' clears it only after this handler has run.
                If bInsertPressed Then
                    StopAutoRead()
                    ElencoCampiDelForm()
                Else
                    StopAutoRead()
                    ' The two DoEvents let the stopped speech settle before
                    ' LeggiDalCursoreAllaFine starts a new reading from the caret.
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                    LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                    System.Windows.Forms.Application.DoEvents()
                End If

            Case Keys.F6
                StopAutoRead()
                VaiAllaFrasePrecedente(WebText)
            Case Keys.F7
                If bInsertPressed Then
                    StopAutoRead()
                    ElencoLink()
                Else
                    StopAutoRead()
                    VaiAllaFraseSuccessiva(WebText)
                End If
            ' Each volume or speed change is followed by speaking the new value, so the user hears
            ' the current level.
            Case Keys.F9
                AbbassaVolumeSintesi()
                SayString(gsMsg_Volume & " " & volumeSintesi, 0)
            Case Keys.F10
                AlzaVolumeSintesi()
                SayString(gsMsg_Volume & " " & volumeSintesi, 0)
            Case Keys.F11
                AbbassaVelocitaSintesi()
                SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)
            Case Keys.F12
                AlzaVelocitaSintesi()
                SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)
            ' Pressing Ctrl alone silences any reading in progress.
            Case Keys.ControlKey
                StopAutoRead()
            ' Keys.Menu is the Alt key. It opens a list-based main menu that loops until an item
            ' ends it. Choosing Indietro in a submenu, or pressing Escape there, falls through to
            ' End Select and shows the main menu again, while Escape at the main menu closes it.
            Case Keys.Menu
                'Qui sotto ho incorporato la routine del menu principale aggiungendoci le routines che mi mancano
                StopAutoRead()
                While True
                    Dim dlg As New SelezionaStringaInLista
                    dlg.sLabel = gsMsg_SelezionaSpazio
                    i = 0
                    ' Rebuilds the dialog's items each pass by growing dlg.stringhe one element at
                    ' a time, with i as the running index.
                    For Each elem As String In Elenco_Menu_Internet_Browser_Libero
                        ReDim Preserve dlg.stringhe(i)
                        dlg.stringhe(i) = Elenco_Menu_Internet_Browser_Libero(i)
                        i += 1
                    Next
                    dlg.ShowDialog()
                    If dlg.escape Then Exit While
                    Dim voce As String = dlg.sResult
                    Dim dlg2 As New SelezionaStringaInLista
                    Select Case voce
                        Case gsMenu_TornaAllaPagina
                            Me.WebText.Focus()
                            Exit Sub
                        ' When there is no back or forward history, Exit While closes the menu.
                        ' Otherwise the browser navigates and WaitNavigation replaces WebText with
                        ' the new page.
                        Case gsMenu_PaginaWebPrecedente
                            If Me.WebBrowser1.CanGoBack Then
                                Me.WebBrowser1.GoBack()
                                WaitNavigation()
                            Else
                                Exit While
                            End If
                            Exit Sub
                        Case gsMenu_PaginaWebSuccessiva
                            If Me.WebBrowser1.CanGoForward Then
                                Me.WebBrowser1.GoForward()
                                WaitNavigation()
                            Else
                                Exit While
                            End If
                            Exit Sub
                        Case gsMenu_NuovoIndirizzoWeb
                            NuovoIndirizzo()
                            Exit Sub
                        Case gsMenu_AggiungiAiPreferiti
                            AggiungiAiPreferiti()
                            Exit Sub
                        Case gsMenu_Link
                            ElencoLink()
                            Exit Sub
                        Case gsMenu_CampiDiInput
                            ElencoCampiDelForm()
                            Exit Sub
                        Case gsMenu_Documento
                            dlg2.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each elem As String In Elenco_Menu_Internet_Browser_Libero_Documento
                                ReDim Preserve dlg2.stringhe(i)
                                dlg2.stringhe(i) = Elenco_Menu_Internet_Browser_Libero_Documento(i)
                                i += 1
                            Next
                            dlg2.ShowDialog()
                            If dlg2.escape Then
                            Else
                                Dim voce2 As String = dlg2.sResult
                                Select Case voce2
                                    ' SalvaDoc receives WebText while it temporarily shows black
                                    ' text on white at 12 pt. Afterwards the user's colors, font
                                    ' size and wrap width are restored, and the caret goes back to
                                    ' the start.
                                    Case gsMenu_SalvaDocumento
                                        'Facciamo apparire il testo in nero com bakcground bianco
                                        'ed incorniciamo il testo con uno spazio bianco in modo
                                        'da facilitare lo screenReader a non leggierne le bg color
                                        Me.WebText.SelectAll()
                                        Me.WebText.ForeColor = Color.Black
                                        Me.WebText.BackColor = Color.White
                                        Me.WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                        Me.WebText.DeselectAll()
                                        Me.WebText.SelectionStart = 0
                                        SalvaDoc(WebText, sNomeFileCorrente, bFileModificato, Nothing)
                                        Me.WebText.SelectAll()
                                        Me.WebText.ForeColor = giColoreTesto
                                        Me.WebText.BackColor = giColoreSfondo
                                        Me.WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                                        Me.WebText.RightMargin = giAvailableWndWidth
                                        Me.WebText.DeselectAll()
                                        Me.WebText.SelectionStart = 0
                                        Exit Sub
                                    ' Same temporary recoloring as Salva documento, around
                                    ' SalvaDocConNome, which receives the same file name and
                                    ' modified flag.
                                    Case gsMenu_SalvaDocumentoConNome
                                        'Facciamo apparire il testo in nero com bakcground bianco
                                        'ed incorniciamo il testo con uno spazio bianco in modo
                                        'da facilitare lo screenReader a non leggierne le bg color
                                        Me.WebText.SelectAll()
                                        Me.WebText.ForeColor = Color.Black
                                        Me.WebText.BackColor = Color.White
                                        Me.WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                        Me.WebText.DeselectAll()
                                        Me.WebText.SelectionStart = 0
                                        SalvaDocConNome(WebText, sNomeFileCorrente, bFileModificato, Nothing)
                                        Me.WebText.SelectAll()
                                        Me.WebText.ForeColor = giColoreTesto
                                        Me.WebText.BackColor = giColoreSfondo
                                        Me.WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                                        Me.WebText.RightMargin = giAvailableWndWidth
                                        Me.WebText.DeselectAll()
                                        Me.WebText.SelectionStart = 0
                                        Exit Sub
                                    Case gsMenu_Indietro
                                        'Ritorna nel ciclo
                                    Case Else
                                        Exit Sub
                                End Select
                            End If
                        Case gsMenu_Modifica
                            dlg2.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each elem As String In Elenco_Menu_Internet_Browser_Libero_Modifica
                                ReDim Preserve dlg2.stringhe(i)
                                dlg2.stringhe(i) = Elenco_Menu_Internet_Browser_Libero_Modifica(i)
                                i += 1
                            Next
                            dlg2.ShowDialog()
                            If dlg2.escape Then
                            Else
                                Dim voce2 As String = dlg2.sResult
                                Select Case voce2
                                    ' Records the caret as the start mark; nothing is selected
                                    ' until Fine selezione is chosen.
                                    Case gsMenu_InizioSelezione
                                        inizioSelezione = Me.WebText.SelectionStart
                                        Exit Sub
                                    Case gsMenu_FineSelezione
                                        fineSelezione = Me.WebText.SelectionStart
                                        ' The selection spans from the start mark to the current
                                        ' caret, with length fineSelezione - inizioSelezione.
                                        Me.WebText.Select(inizioSelezione, fineSelezione - inizioSelezione)
                                        Exit Sub
                                    Case gsMenu_SelezionaTutto
                                        Me.WebText.SelectAll()
                                        Exit Sub
                                    Case gsMenu_Copia
                                        Me.WebText.Copy()
                                        Exit Sub
                                    Case gsMenu_Indietro
                                        'Ritorna nel ciclo
                                    Case Else
                                        Exit Sub
                                End Select
                            End If
                        Case gsMenu_Vai
                            dlg2.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each elem As String In Elenco_Menu_Internet_Browser_Libero_Vai
                                ReDim Preserve dlg2.stringhe(i)
                                dlg2.stringhe(i) = Elenco_Menu_Internet_Browser_Libero_Vai(i)
                                i += 1
                            Next
                            dlg2.ShowDialog()
                            If dlg2.escape Then
                            Else
                                Dim voce2 As String = dlg2.sResult
                                Select Case voce2
                                    Case gsMenu_Trova
                                        Trova(WebText, stringaRicerca)
                                        Exit Sub
                                    Case gsMenu_TrovaSuccessivo
                                        TrovaSuccessivo(WebText, stringaRicerca)
                                        Exit Sub
                                    Case gsMenu_FrasePrec
                                        VaiAllaFrasePrecedente(WebText)
                                        Exit Sub
                                    Case gsMenu_FraseSucc
                                        VaiAllaFraseSuccessiva(WebText)
                                        Exit Sub
                                    Case gsMenu_ParagrafoPrec
                                        VaiAlParagrafoPrecedente()
                                        Exit Sub
                                    Case gsMenu_ParagrafoSucc
                                        VaiAlParagrafoSuccessivo()
                                        Exit Sub
                                    Case gsMenu_PaginaPrec
                                        VaiAllaPaginaPrecedente()
                                        Exit Sub
                                    Case gsMenu_PaginaSucc
                                        VaiAllaPaginaSuccessiva()
                                        Exit Sub
                                    Case gsMenu_Indietro
                                        'Ritorna nel ciclo
                                    Case Else
                                        Exit Sub
                                End Select
                            End If
                        Case gsMenu_Leggi
                            dlg2.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each elem As String In Elenco_Menu_Internet_Browser_Libero_Leggi
                                ReDim Preserve dlg2.stringhe(i)
                                dlg2.stringhe(i) = Elenco_Menu_Internet_Browser_Libero_Leggi(i)
                                i += 1
                            Next
                            dlg2.ShowDialog()
                            If dlg2.escape Then
                            Else
                                Dim voce2 As String = dlg2.sResult

                                Select Case voce2
                                    Case gsMenu_LeggiTestoSel
                                        ' Reading the selected text, or the current sentence, does
                                        ' not stop auto-read first, unlike the two range readings
                                        ' below.
                                        LeggiIlTestoSelezionato(WebText)
                                        Exit Sub
                                    Case gsMenu_LeggiDaInizioAlCursore
                                        StopAutoRead()
                                        System.Windows.Forms.Application.DoEvents()
                                        System.Windows.Forms.Application.DoEvents()
                                        LeggiDallInizioAlCursore(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                        System.Windows.Forms.Application.DoEvents()
                                        Exit Sub
                                    Case gsMenu_LeggiDaCursoreAllaFine
                                        StopAutoRead()
                                        System.Windows.Forms.Application.DoEvents()
                                        System.Windows.Forms.Application.DoEvents()
                                        LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                        System.Windows.Forms.Application.DoEvents()
                                        Exit Sub
                                    Case gsMenu_LeggiFraseCorrente
                                        LeggiFraseCorrente(WebText)
                                        Exit Sub
                                    Case gsMenu_Indietro
                                        'Ritorna nel ciclo
                                    Case Else
                                        Exit Sub
                                End Select
                            End If
                        ' Stops any load in progress and closes the form; FormClosing then saves
                        ' the favorites.
                        Case gsMenu_Esci
                            Me.WebBrowser1.Stop()
                            Me.Close()
                            Exit While
                        Case Else
                            Exit While
                    End Select
                End While
                Exit Sub
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Asks for an address, offering the favorites, and acts on UrlIsValid's code. 0 loads the
    ''' page, 1 refuses a file download, 2 shows the server status and asks again, 3 reports bad
    ''' syntax and asks again, and 4 offers to write to a mailto address. Escape, or any other code,
    ''' leaves without loading anything.
    ''' </summary>
    Public Sub NuovoIndirizzo()
        Dim s As String
        While True
            s = ""

            Dim dlg As New RichiediStringaConPreferiti
            dlg.sListaPreferiti = sListaPreferitiBrowserLibero
            dlg.sLabel = gsmsg_IndirizzoInternet
            dlg.Text = gsmsg_IndirizzoInternet
            dlg.ShowDialog()

            If dlg.escape Then
                Exit Sub
            End If
            s = dlg.sStringa
            Dim m As New Messaggio

            Dim urlState As System.Net.HttpStatusCode
            ' UrlIsValid returns the outcome code and fills urlState with the HTTP status used in
            ' the code-2 message.
            Dim testResult As Integer = UrlIsValid(s, urlState)
            If testResult = 0 Then
                'Nuovo indirizzo da aprire
                NavigateToUrl(s)
                Exit Sub
            ElseIf testResult = 1 Then
                'file download
                m.sLabel = gsmsg_DownloadFileNonConsentito & gsMsg_SpazioPremiInvio
                m.ShowDialog()
                Exit Sub
            ElseIf testResult = 2 Then
                'pagina non funzionante
                m.sLabel = gsmsg_RispostaDelServer & " " & urlState.ToString & gsMsg_PuntoSpazioPremiInvio
                m.ShowDialog()
            ElseIf testResult = 3 Then
                'URL data non valido
                m.sLabel = s & " " & gsMsg_SintassiErrata
                m.ShowDialog()
            ElseIf testResult = 4 Then
                'Indirizzo Web ma mail to 
                Dim indirizzoEmail As String = GetEmailAddressFromHRef(s)
                Dim dlgSiNo As New SiNo
                dlgSiNo.sLabel = "Vuoi scrivere a " & indirizzoEmail & "?"
                dlgSiNo.defaultOption = False
                dlgSiNo.ShowDialog()
                If dlgSiNo.escape Or dlgSiNo.sResult = gsMsg_No Then Exit Sub
                Dim formEmail As EMail = New EMail
                Dim mail As New System.Net.Mail.MailMessage
                mail.To.Add(indirizzoEmail)
                formEmail.ComponiMessaggio(False, mail, False, False, Nothing)
                formEmail.Dispose()
                Exit Sub
            Else
                Exit Sub
            End If
        End While
    End Sub

    Public Sub AggiungiAiPreferiti()
        Dim s As String
        'Aggiungiamo una stringa all'arrayList dei preferiti se non c'e gia
        s = WebBrowser1.Url.ToString
        s = s.Replace("http://", "")
        If s.EndsWith("/") Then s = s.Substring(0, s.Length - 1)
        ' AddStringToArrList returns 0 when it adds the entry and 1 when the entry is already
        ' present. Any other result shows no message.
        Dim ris As Integer = AddStringToArrList(s, sListaPreferitiBrowserLibero)
        If ris = 0 Then
            'Aggiunto regolarmente
            If SaveArrayList2TxtFile(NOMEFILE_PREFERITI_BROWSER_LIBERO, sListaPreferitiBrowserLibero) Then
                Dim m As New Messaggio
                m.sLabel = gsmsg_AggiuntoAiPreferiti & gsMsg_SpazioPremiInvio
                m.ShowDialog()
            End If
        ElseIf ris = 1 Then
            'La stringa era gia nella lista
            Dim m As New Messaggio
            m.sLabel = gsmsg_GiaNeiPreferiti & gsMsg_SpazioPremiInvio
            m.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Lists the page's links by their visible text and opens the chosen one after the same
    ''' UrlIsValid checks as NuovoIndirizzo. The links array (hrefs) and dlg.stringhe (texts) grow
    ''' together, so the dialog's iResult indexes both.
    ''' </summary>
    Public Sub ElencoLink()
        Dim i As Integer
        Dim links() As String = Nothing
        Dim htmlElColLinks As HtmlElementCollection = WebBrowser1.Document.Links
        Dim dlg As New SelezionaStringaInLista
        dlg.sLabel = gsMsg_SelLink

        i = 0
        Dim link As String = ""
        Dim linkText As String = ""

        For Each elemLink As HtmlElement In htmlElColLinks
            ' Links with no text, or only whitespace, are skipped. So are links whose attributes
            ' throw when read, so that the two arrays stay aligned.
            If Not elemLink.InnerText Is Nothing Then
                If Trim(elemLink.InnerText) <> "" Then
                    Dim bError As Boolean = False
                    Try
                        link = elemLink.GetAttribute("href")
                        linkText = elemLink.InnerText
                    Catch ex As Exception
                        link = ""
                        linkText = ""
                        bError = True
                    End Try
                    If Not bError Then
                        ReDim Preserve links(i)
                        links(i) = link

                        ReDim Preserve dlg.stringhe(i)
                        dlg.stringhe(i) = linkText
                        ' A link with this exact text sets the dialog's preselection value to its
                        ' index plus one.
                        If linkText = "Cookiebot" Then
                            dlg.iElemToSelect = i + 1
                        End If

                        i += 1
                    End If
                End If
            End If
        Next
        ' With no usable links, a message is shown instead of an empty list.
        If i > 0 Then
            dlg.ShowDialog()
            If dlg.escape Then
            Else
                Dim voce As String = dlg.sResult
                If Not links Is Nothing Then
                    Dim s As String = links(dlg.iResult)
                    Dim m As New Messaggio

                    Dim urlState As System.Net.HttpStatusCode
                    Dim testResult As Integer = UrlIsValid(s, urlState)
                    ' Code 0 navigates and then falls through to the end of the method; every
                    ' other handled code shows its message and returns.
                    If testResult = 0 Then
                        'Nuovo indirizzo da aprire
                        NavigateToUrl(s)
                    ElseIf testResult = 1 Then
                        'file download
                        m.sLabel = gsmsg_DownloadFileNonConsentito & gsMsg_SpazioPremiInvio
                        m.ShowDialog()
                        Exit Sub
                    ElseIf testResult = 2 Then
                        'pagina non funzionante
                        m.sLabel = gsmsg_RispostaDelServer & " " & urlState.ToString & gsMsg_PuntoSpazioPremiInvio
                        m.ShowDialog()
                        Exit Sub
                    ElseIf testResult = 3 Then
                        'URL data non valido
                        m.sLabel = s & " " & gsMsg_SintassiErrata
                        m.ShowDialog()
                        Exit Sub
                    ElseIf testResult = 4 Then
                        'Indirizzo Web ma mail to 
                        Dim indirizzoEmail As String = GetEmailAddressFromHRef(s)
                        Dim dlgSiNo As New SiNo
                        dlgSiNo.sLabel = "Vuoi scrivere a " & indirizzoEmail & "?"
                        dlgSiNo.defaultOption = False
                        dlgSiNo.ShowDialog()
                        If dlgSiNo.escape Or dlgSiNo.sResult = gsMsg_No Then Exit Sub
                        Dim formEmail As EMail = New EMail
                        Dim mail As New System.Net.Mail.MailMessage
                        mail.To.Add(indirizzoEmail)
                        formEmail.ComponiMessaggio(False, mail, False, False, Nothing)
                        formEmail.Dispose()
                        Exit Sub
                    End If
                End If
            End If
        Else
            Dim m As New Messaggio
            m.sLabel = gsmsg_NessunLinkTrovato & gsMsg_SpazioPremiInvio
            m.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Lists the headings of level n (n = 2 gives tag "h2") and moves the WebText caret to the
    ''' first match of the chosen heading. The "[modifica]" marker is removed from each heading
    ''' before it is listed, and the search is case-sensitive.
    ''' </summary>
    Public Sub IntestazioniLivello(ByVal n As Integer)
        Dim tag As String = "h" & n

        Dim htmlElColHeaders As HtmlElementCollection = WebBrowser1.Document.GetElementsByTagName(tag)
        Dim dlg As New SelezionaStringaInLista
        dlg.sLabel = gsMsg_SelIntestazione

        Dim i As Integer = 0
        For Each el As HtmlElement In htmlElColHeaders
            If Not el.InnerText Is Nothing Then
                ReDim Preserve dlg.stringhe(i)
                dlg.stringhe(i) = Trim(Replace(el.InnerText, "[modifica]", ""))
                i += 1
            End If
        Next

        If i > 0 Then
            dlg.ShowDialog()

            If dlg.escape Then
            Else
                Dim result As String = dlg.sResult
                If Not result Is Nothing And result <> "" Then
                    ' Find selects the first match in WebText, and DeselectAll leaves just the
                    ' caret there. If there is no match, the caret does not move.
                    WebText.Find(result, RichTextBoxFinds.MatchCase)
                    WebText.DeselectAll()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists every visible INPUT and SELECT inside the page's forms with its type, label, value and
    ''' state, and lets the user edit, toggle, choose or submit the selected one. The list is
    ''' rebuilt on each pass of the outer loop so that it shows the latest values. iLastElemSelected
    ''' preselects the field used last, and htmlElements stays parallel to dlg.stringhe.
    ''' </summary>
    Public Sub ElencoCampiDelForm()
        Dim m As New Messaggio
        Dim i As Integer
        Dim iLastElemSelected As Integer = -1
        While True
            Dim dlg As New SelezionaStringaInLista
            dlg.sLabel = gsmsg_SelezionaCampo
            i = 0

            Dim htmlElColLabels As HtmlElementCollection = Nothing
            Try
                ' If reading the LABEL elements throws, htmlElColLabels stays Nothing and fields
                ' fall back to their id or name.
                htmlElColLabels = WebBrowser1.Document.GetElementsByTagName("LABEL")
            Catch ex As Exception
            End Try

            Dim formsElColl As HtmlElementCollection = WebBrowser1.Document.Forms
            Dim htmlElements As New List(Of HtmlElement)
            Dim TestoEtichetta As New List(Of HtmlElement)
            Dim tipo As String = ""
            Dim nome As String = ""
            Dim id As String = ""
            Dim valore As String = ""

            Dim labelForInput As String = ""

            ' Walks all descendants of every form. Layout tags, captions, labels and options are
            ' skipped, and only INPUT and SELECT produce entries.
            For f = 0 To formsElColl.Count - 1
                Dim ctrls As HtmlElementCollection = formsElColl(f).All
                For j = 0 To ctrls.Count - 1
                    Dim el As HtmlElement = ctrls(j)

                    If el.TagName.ToUpper = "TABLE" Or el.TagName.ToUpper = "TD" Or el.TagName.ToUpper = "TR" Then
                        'Niente
                    ElseIf el.TagName.ToUpper = "CAPTION" Or el.TagName.ToUpper = "LABEL" Then
                        'Niente
                    ElseIf el.TagName.ToUpper = "TBODY" Then
                        'Niente
                    ElseIf el.TagName.ToUpper = "OPTION" Then
                        'Niente
                    Else
                        Dim s2 As String = ""
                        If el.TagName.ToUpper = "INPUT" Or el.TagName.ToUpper = "SELECT" Then

                            id = el.GetAttribute("id")
                            tipo = el.GetAttribute("type")
                            nome = el.GetAttribute("name")
                            valore = el.GetAttribute("VALUE")

                            ' Each entry starts with the tag and type, for example "INPUT text",
                            ' and then gains a label, value and state.
                            If Not el.TagName Is Nothing AndAlso el.TagName <> "" Then s2 = el.TagName
                            If Not tipo Is Nothing AndAlso tipo <> "" Then s2 = s2 & " " & tipo

                            'Gestiamo qui l'aggiunta delle etichette attraverso il campo IDs
                            If tipo Is Nothing OrElse tipo.ToUpper <> "HIDDEN" Then
                                ' Submit inputs are collected in document order. A submit's
                                ' own form is looked up when it is pressed.
                                If tipo.ToUpper = "SUBMIT" Then TestoEtichetta.Add(el)
                                ' The label is the LABEL whose FOR attribute, lowercased, equals
                                ' the field's name, and the last matching label wins. Because only
                                ' FOR is lowercased, a field named "Email" does not match
                                ' for="email". OuterText is preferred over InnerText.
                                labelForInput = ""
                                If Not htmlElColLabels Is Nothing Then
                                    For Each e As HtmlElement In htmlElColLabels
                                        If e.GetAttribute("FOR").ToLower = nome Then
                                            If e.OuterText <> "" Then
                                                labelForInput = e.OuterText
                                            ElseIf e.InnerText <> "" Then
                                                labelForInput = e.InnerText
                                            End If
                                        End If
                                    Next
                                End If
                                ' Without a matching label, the entry uses the id, else the name,
                                ' else "<no name>".
                                If labelForInput = "" Then
                                    Dim s As String = ""
                                    s = id
                                    If s Is Nothing Or s.Length = 0 Then
                                        s = nome
                                        If s Is Nothing Or s.Length = 0 Then
                                            s = "<no name>"
                                        End If
                                    End If
                                    labelForInput = s
                                End If

                                If labelForInput <> "" Then s2 = s2 & " " & labelForInput
                                If Not valore Is Nothing AndAlso valore <> "" Then
                                    ' Password values are shown as one asterisk per character, so
                                    ' "abc" is listed as " ***".
                                    If tipo.ToLower = "password" Then
                                        s2 = s2 & " "
                                        For c = 0 To valore.Length - 1
                                            s2 = s2 & "*"
                                        Next
                                    Else
                                        s2 = s2 & " " & valore
                                    End If

                                End If
                                ' Radio buttons and checkboxes add their inner text, and an active
                                ' or inactive word when CHECKED reads "1" or "true" or some other
                                ' value. Nothing is added when CHECKED is Nothing.
                                If tipo.ToLower = "radio" Or tipo.ToLower = "checkbox" Then
                                    s2 = s2 & " " & el.InnerText
                                    Dim bChecked As String = el.GetAttribute("CHECKED")
                                    If Not bChecked Is Nothing Then
                                        If bChecked.ToUpper = "1" Or bChecked.ToUpper = "TRUE" Then
                                            s2 = s2 & " " & gsmsg_Attivo
                                        Else
                                            s2 = s2 & " " & gsmsg_NonAttivo
                                        End If
                                    End If
                                End If
                                If tipo.ToLower = "image" Then
                                    s2 = s2 & " " & el.GetAttribute("ALT")
                                End If
                                If Not el.GetAttribute("DISABLED") Is Nothing AndAlso el.GetAttribute("DISABLED").ToUpper = "TRUE" Then
                                    s2 = s2 & " " & gsmsg_Disabilitato
                                End If
                                If Not el.GetAttribute("READONLY") Is Nothing AndAlso el.GetAttribute("READONLY").ToUpper = "TRUE" Then
                                    s2 = s2 & " " & gsmsg_SolaLettura
                                End If

                                ' For a SELECT, the option whose value equals the select's VALUE
                                ' is appended with the selected marker.
                                If el.TagName.ToUpper = "SELECT" Then
                                    If el.CanHaveChildren Then
                                        Dim valSelezionato As String = valore
                                        For Each opt As HtmlElement In el.Children
                                            If valSelezionato = opt.GetAttribute("value") Then
                                                s2 = s2 & " " & opt.InnerText & gsMsg_SpazioSelezionato
                                            End If
                                        Next
                                    End If
                                End If

                                ' Adding the element in the same step as the text keeps
                                ' htmlElements(i) matched to dlg.stringhe(i).
                                If s2 <> "" Then
                                    ReDim Preserve dlg.stringhe(i)
                                    dlg.stringhe(i) = s2
                                    i += 1
                                    htmlElements.Add(el)
                                End If
                            End If
                        End If
                    End If
                Next j
            Next f

            If i > 0 Then
' Target of the GoTo used when the e-mail prompt is cancelled: the same list is shown again
' without being rebuilt, with the last choice preselected.
mostraElenco:
                If iLastElemSelected <> -1 Then
                    dlg.iElemToSelect = iLastElemSelected
                End If
                dlg.ShowDialog()
                If dlg.escape Then
                    WebText.Focus()
                    Exit Sub
                Else
                    ' iResult indexes htmlElements because both lists were filled in the same
                    ' order.
                    Dim iScelta As Integer = dlg.iResult
                    iLastElemSelected = iScelta
                    If iScelta >= 0 Then
                        Dim el As HtmlElement = htmlElements(iScelta)
                        If el.TagName.ToUpper = "INPUT" Then

                            id = el.GetAttribute("id")
                            tipo = el.GetAttribute("TYPE")
                            nome = el.GetAttribute("NAME")
                            valore = el.GetAttribute("VALUE")

                            ' The prompt title for the edit dialogs comes from the id, else the
                            ' name, else "<no name>", not from the page's LABEL.
                            labelForInput = ""
                            If labelForInput = "" Then
                                Dim s As String = ""
                                s = id
                                If s Is Nothing Or s.Length = 0 Then
                                    s = nome
                                    If s Is Nothing Or s.Length = 0 Then
                                        s = "<no name>"
                                    End If
                                End If
                                labelForInput = s
                            End If
                            'Se non ha trovato nessuna label con id associato (Modalita' 1)
                            'allora controlliamo comunque se non c'e una label associata all ALT del pulsante
                            If labelForInput = "" Then
                                For Each e As HtmlElement In htmlElColLabels
                                    If e.GetAttribute("FOR").ToLower = el.GetAttribute("NAME") Then
                                        If e.OuterText <> "" Then
                                            labelForInput = e.OuterText
                                        ElseIf e.InnerText <> "" Then
                                            labelForInput = e.InnerText
                                        End If
                                    End If
                                Next
                            End If

                            ' Text-like inputs are edited and then the list returns. Checkbox,
                            ' radio and button actions are followed by WaitNavigation. Submit,
                            ' button and the non-editable types leave the list.
                            Select Case tipo.ToUpper
                                Case "EMAIL"
                                    ' Repeats until a valid address is entered. An empty or
                                    ' invalid entry shows a message and asks again, and Exit
                                    ' Select after a valid value leaves both the loop and the
                                    ' Select.
                                    While True
                                        Dim newdlg As WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa = New WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa(labelForInput, "", WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Email)
                                        newdlg.Text = valore
                                        newdlg.ShowDialog()
                                        If newdlg.DialogResult = Windows.Forms.DialogResult.Cancel Then GoTo mostraElenco
                                        Dim sTesto As String = newdlg.Value
                                        If sTesto <> "" Then
                                            If EmailValidation(sTesto) Then
                                                el.SetAttribute("VALUE", sTesto)
                                                Exit Select
                                            Else
                                                m.sLabel = gsMsg_EmailNonValida
                                                m.ShowDialog()
                                            End If
                                        Else
                                            m.sLabel = gsMsg_StringaVuotaNonValida
                                            m.ShowDialog()
                                        End If
                                    End While
                                ' Cancel or an empty entry leaves the field's value unchanged;
                                ' either way the outer loop shows the rebuilt list.
                                Case "TEXT"
                                    Dim newdlg As WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa = New WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa(labelForInput, "")
                                    newdlg.ShowDialog()
                                    If newdlg.DialogResult = Windows.Forms.DialogResult.Cancel Then
                                        Exit Select
                                    End If
                                    Dim sTesto As String = newdlg.Value
                                    If sTesto = "" Then
                                        Exit Select
                                    End If
                                    el.SetAttribute("VALUE", sTesto)
                                Case "PASSWORD"
                                    Dim newdlg As WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa = New WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa(labelForInput, "", WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Password)
                                    newdlg.Text = valore
                                    newdlg.ShowDialog()
                                    If newdlg.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Select
                                    Dim sTesto As String = newdlg.Value
                                    If sTesto = "" Then Exit Select
                                    el.SetAttribute("VALUE", sTesto)
                                ' Clicking through the DOM toggles the box and runs the page's
                                ' handlers. WaitNavigation then re-reads the page in case the
                                ' click loaded something.
                                Case "CHECKBOX"
                                    Try
                                        el.InvokeMember("click")
                                    Catch ex As Exception
                                    End Try
                                    WaitNavigation()
                                Case "RADIO"
                                    Try
                                        ' Setting the checked attribute selects this radio button;
                                        ' as with checkboxes, the page is re-read afterwards.
                                        el.SetAttribute("checked", "checked")
                                    Catch ex As Exception
                                    End Try
                                    WaitNavigation()
                                ' Finds the form that contains the pressed submit and
                                ' submits it. It then waits and leaves the
                                ' list.
                                Case "SUBMIT"
                                    ' Defaults to the first form. If the submit belongs to the
                                    ' second form, inputIndex becomes 1; when several forms
                                    ' contain it, the last one wins.
                                    Dim inputIndex As Integer = 0
                                    Dim j As Integer = 0
                                    For Each e As HtmlElement In WebBrowser1.Document.Forms
                                        For Each c As HtmlElement In e.All
                                            If c = el Then
                                                inputIndex = j
                                            End If
                                        Next
                                        j += 1
                                    Next
                                    Try
                                        ' A failed submit is ignored, but WaitNavigation still
                                        ' runs and the list closes because the page may have
                                        ' changed.
                                        WebBrowser1.Document.Forms(inputIndex).InvokeMember("submit")
                                    Catch ex As Exception
                                    End Try
                                    WaitNavigation()
                                    Exit Sub
                                ' Reset, file, hidden, image and unknown input types take no
                                ' action and close the list.
                                Case "RESET"
                                    Exit Sub
                                Case "FILE"
                                    Exit Sub
                                Case "HIDDEN"
                                    Exit Sub
                                Case "BUTTON"
                                    Try
                                        el.InvokeMember("click")
                                    Catch ex As Exception
                                    End Try
                                    WaitNavigation()
                                    Exit Sub
                                Case "IMAGE"
                                    Exit Sub
                                Case Else
                                    Exit Sub
                            End Select
                        ElseIf el.TagName.ToUpper = "SELECT" Then
                            If el.CanHaveChildren Then
                                If el.Children.Count > 0 Then
                                    Dim dlg2 As New SelezionaStringaInLista
                                    dlg2.sLabel = gsMsg_SelezionaSpazio
                                    i = 0
                                    ' Lists each option's text. The chosen index marks that child
                                    ' as selected, and the outer loop then shows the list with the
                                    ' new value.
                                    For Each elem As HtmlElement In el.Children
                                        ReDim Preserve dlg2.stringhe(i)
                                        dlg2.stringhe(i) = elem.InnerText
                                        i += 1
                                    Next
                                    dlg2.ShowDialog()
                                    If dlg2.escape Then
                                        Exit Sub
                                    Else
                                        Dim s As String = dlg2.sResult
                                        Dim iVoceSelezionata As Integer = dlg2.iResult
                                        'Modo deprecato COMPATIBILE CON NVDA!!!
                                        el.Children(iVoceSelezionata).SetAttribute("selected", "selected")
                                    End If
                                Else
                                    Exit Sub
                                End If
                            Else
                                Exit Sub
                            End If
                        Else
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End If
            Else
                m.sLabel = gsmsg_NessunCampoTrovato & gsMsg_SpazioPremiInvio
                m.ShowDialog()
                Exit Sub
            End If
        End While
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ROUTINE CHE EVITA IL BEEP ALLA PRESSIONE DI TASTI DOPO IL MENU PRINCIPALE
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Protected Overrides Function ProcessCmdKey(ByRef _
    msg As System.Windows.Forms.Message, ByVal keyData As Keys) _
    As Boolean
        ' Any key combination that includes Alt is reported as handled, so the base class does no
        ' Alt processing for it.
        If (keyData And Keys.Alt) = Keys.Alt Then
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function

    Private Sub WebText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.Enter
        ' Publishes this box and form as the current read-only target for code that reads
        ' CurrentControlRTB_ReadOnly and CurrentMe. Focus loss clears both to Nothing.
        CurrentControlRTB_ReadOnly = WebText
        CurrentMe = Me
    End Sub

    Private Sub WebText_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.GotFocus
        CurrentControlRTB_ReadOnly = WebText
        CurrentMe = Me
    End Sub

    ''' <summary>
    ''' Cleared on both LostFocus and Leave, so that no stale target stays published after focus
    ''' moves away.
    ''' </summary>
    Private Sub WebText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.LostFocus
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub

    Private Sub WebText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.Leave
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub

    Private Sub WebText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WebText.KeyDown
        ' Cleared first for every key except Left and Right, so Insert acts as a prefix only for
        ' the next key's PreviewKeyDown or an arrow's KeyUp. Insert then F7 lists links, while F7
        ' alone goes to the next sentence.
        If e.KeyCode <> Keys.Left AndAlso e.KeyCode <> Keys.Right Then bInsertPressed = False
        Select Case e.KeyCode
            Case Keys.Insert
                ' Only Insert sets the flag; releasing Insert in KeyUp clears it again, so the
                ' prefix works only while Insert is held down.
                bInsertPressed = True
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Runs after every key release in WebText. It always refreshes the braille row. It speaks a
    ''' changed selection, or else feedback for the key: start or end of line or document for Home
    ''' and End, a word for Ctrl+arrow, a character for an arrow, or the new row when the line has
    ''' changed. Insert+Left and Insert+Right go back and forward in the browser history.
    ''' </summary>
    Private Sub WebText_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WebText.KeyUp
        Dim FirstCharOfCurrentLine As Integer
        FirstCharOfCurrentLine = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(FirstCharOfCurrentLine)

        Dim sDaLeggere As String = ""
        Dim displaystartColumn As Integer = 0
        Dim firstSelCharOnScreen As Integer = -1
        Dim lastSelCharOnScreen As Integer = -1
        getCurrentTesto1RowAtScreen(WebText, FirstCharOfCurrentLine, iCurrentVideoLine, sDaLeggere, displaystartColumn, firstSelCharOnScreen, lastSelCharOnScreen)
        BrailleOutString(sDaLeggere, Len(sDaLeggere), True, displaystartColumn, firstSelCharOnScreen - FirstCharOfCurrentLine, lastSelCharOnScreen - FirstCharOfCurrentLine)


        sSelectedText = WebText.SelectedText.ToString
        ' A changed selection takes precedence: it is spoken, and the per-key feedback below is
        ' skipped for this key.
        If sSelectedText <> sSelectedTextOld Then
            sSelectedTextOld = sSelectedText
            If sSelectedText <> "" Then SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
            End If
        Else
            Dim bLeggiRiga As Boolean = False
            Select Case e.KeyCode
                Case Keys.Insert
                    ' Releasing Insert ends the prefix and re-reads the row if the line has
                    ' changed.
                    bInsertPressed = False
                    bLeggiRiga = True
                Case Keys.Home
                    ' Control.ModifierKeys is read at release time, so it reports the modifiers
                    ' still held when the key comes up. Shift+Ctrl combinations just fall back to
                    ' reading the row.
                    If CBool(Control.ModifierKeys And Keys.Control) Then
                        If CBool(Control.ModifierKeys And Keys.Shift) Then
                            'Tasto non gestito
                            bLeggiRiga = True
                        Else
                            'Inizio testo
                            SayString(gsMsg_InizioDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        If CBool(Control.ModifierKeys And Keys.Shift) Then
                            'Tasto non gestito
                            bLeggiRiga = True
                        Else
                            'Inizio Riga
                            SayString(gsMsg_InizioRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If
                Case Keys.End
                    If CBool(Control.ModifierKeys And Keys.Control) Then
                        If CBool(Control.ModifierKeys And Keys.Shift) Then
                            'Tasto non gestito
                            bLeggiRiga = True
                        Else
                            'Fine testo
                            SayString(gsMsg_FineDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        If CBool(Control.ModifierKeys And Keys.Shift) Then
                            'Tasto non gestito
                            bLeggiRiga = True
                        Else
                            'Fine Riga
                            SayString(gsMsg_FineRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If
                Case Keys.Right, Keys.Left
                    ' When there is no history in the requested direction, the arrow falls through
                    ' to normal caret feedback.
                    If bInsertPressed Then
                        If e.KeyCode = Keys.Left Then
                            If Me.WebBrowser1.CanGoBack Then
                                Me.WebBrowser1.GoBack()
                                WaitNavigation()
                                Exit Sub
                            End If
                        Else
                            If Me.WebBrowser1.CanGoForward Then
                                Me.WebBrowser1.GoForward()
                                WaitNavigation()
                                Exit Sub
                            End If
                        End If
                    End If
                    If CBool(Control.ModifierKeys And Keys.Control) Then
                        If CBool(Control.ModifierKeys And Keys.Shift) Then
                            'Tasto non gestito
                            bLeggiRiga = True
                        Else
                            ' Ctrl+Left or Ctrl+Right speaks the word at the caret, or reads the
                            ' row when there is none.
                            Dim s As String = GetParolaCorrente(WebText)
                            Select Case s
                                Case ""
                                    'Tasto non gestito
                                    bLeggiRiga = True
                                Case Else
                                    SayString(s, 1)
                                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                        iCurrentVideoLineOld = iCurrentVideoLine
                                    End If
                            End Select
                        End If
                    Else
                        If CBool(Control.ModifierKeys And Keys.Shift) Then
                            bLeggiRiga = True
                        Else
                            ' With the caret after the last character there is nothing to spell,
                            ' so the row is read instead.
                            If WebText.SelectionStart < WebText.TextLength Then
                                SayCar(WebText.Text(WebText.SelectionStart))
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
            ' A row is spoken only when the line index has changed since the last announcement. A
            ' row that is empty, a lone CR or LF, or only a no-break space (ChrW(160)) after
            ' trimming is announced as an empty row.
            If bLeggiRiga Then
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine
                    If sDaLeggere = "" Or sDaLeggere = vbCr Or Trim(sDaLeggere) = ChrW(160) Or sDaLeggere = vbLf Then
                        SayString(gsMsg_RigaVuota, 1)
                    Else
                        SayString(sDaLeggere, 1)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the trimmed text of every non-blank link, one per line, each followed by CRLF; a
    ''' page without links gives "".
    ''' </summary>
    Public Function GetOnlyLinks() As String
        Dim s As String = ""
        Dim htmlElColLinks As HtmlElementCollection = WebBrowser1.Document.Links

        For Each link As HtmlElement In htmlElColLinks
            If Not link.InnerText Is Nothing Then
                If Trim(link.InnerText) <> "" Then
                    s = s & Trim(link.InnerText) & vbCrLf
                End If
            End If
        Next

        GetOnlyLinks = s
    End Function

    ''' <summary>
    ''' Same as GetOnlyLinks but for h3 headings. NavigateToUrl uses it for search results, and an
    ''' empty result becomes the empty-page message.
    ''' </summary>
    Public Function GetOnlyHeadersH3() As String
        Dim s As String = ""
        Dim htmlElColHeaders As HtmlElementCollection = WebBrowser1.Document.GetElementsByTagName("h3")

        For Each header As HtmlElement In htmlElColHeaders
            If Not header.InnerText Is Nothing Then
                If Trim(header.InnerText) <> "" Then
                    s = s & Trim(header.InnerText) & vbCrLf
                End If
            End If
        Next

        GetOnlyHeadersH3 = s

    End Function

    ''' <summary>
    ''' Returns the body's inner text with script blocks and comments removed and extra line breaks
    ''' collapsed. For the site named in the check, the text is cut after its first closing iframe
    ''' tag.
    ''' </summary>
    Private Function GetBodyText(ByVal sito As String) As String
        Dim sR As String = ""
        sR = WebBrowser1.Document.Body.InnerText
        If sito.ToLower.Contains("legadelfilodoro") Then

            ' The nine-character tag plus 10 makes the kept text start one character after the
            ' tag.
            sR = sR.Substring(sR.IndexOf("</iframe>") + 10)
        End If

        Try
            ' Singleline lets . cross line breaks, so multi-line blocks are removed, and the lazy
            ' .*? stops each match at the first closing tag. If a replacement throws, sR falls
            ' back to the raw body text.
            sR = System.Text.RegularExpressions.Regex.Replace(sR, "<script.*?</script>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
                System.Text.RegularExpressions.RegexOptions.Singleline)
            sR = System.Text.RegularExpressions.Regex.Replace(sR, "<SCRIPT.*?</SCRIPT>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
                System.Text.RegularExpressions.RegexOptions.Singleline)
        Catch ex As Exception
            sR = WebBrowser1.Document.Body.InnerText

        End Try

        Try
            sR = System.Text.RegularExpressions.Regex.Replace(sR, "<!--.*?-->", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
                System.Text.RegularExpressions.RegexOptions.Singleline)
        Catch ex As Exception
            sR = WebBrowser1.Document.Body.InnerText
        End Try

        ' RemoveExtraVbCrLfChars collapses runs of line breaks, and Trim removes leading and
        ' trailing spaces.
        sR = Trim(RemoveExtraVbCrLfChars(sR))

        GetBodyText = sR

    End Function

    ''' <summary>
    ''' Builds one log entry: the page title, then each element's tag, id, name, value, inner text
    ''' and inner HTML, passed to Log in a single call.
    ''' </summary>
    Public Sub LogGetAllWebPageElementsWithDetails()
        Dim s As String = "------------------------------------------------------TITLE=" & WebBrowser1.DocumentTitle & vbCrLf
        For Each el As HtmlElement In WebBrowser1.Document.All
            s = s & "TagName=" & el.TagName & vbCrLf & _
                 "Id=" & el.Id & vbCrLf & _
                 "Name= " & el.Name & vbCrLf & _
                 "Value= " & el.GetAttribute("value") & vbCrLf & _
                "InnerText=" & el.InnerText & vbCrLf & vbCrLf & "Innerhtml=" & el.InnerHtml & vbCrLf & vbCrLf
        Next
        Log(s)
    End Sub

    ''' <summary>
    ''' Converts an HTML string to plain text with regular expressions. It collapses whitespace,
    ''' prefixes the page title, deletes comments and span, head, form, input, script and style
    ''' blocks, and adds CRLF before p, br, h1 to h5 and li tags. Finally it strips every remaining
    ''' tag, so "&lt;p&gt;Ciao&lt;/p&gt;&lt;br&gt;mondo" gives CRLF "Ciao" CRLF "mondo" after the
    ''' title.
    ''' </summary>
    Public Function HTMLToText(ByVal HTMLCode As String) As String
        Dim StrOutput As String

        ' VB strings have no escape sequences, so these replace the literal two-character texts
        ' backslash-n and backslash-t, not real newlines or tabs.
        HTMLCode = HTMLCode.Replace("\n", " ")
        HTMLCode = HTMLCode.Replace("\t", " ")

        'Mettiamo un unico spazio dove ci sono piu' spazi concatenati TIPO &NBSP dentro la stringa HTML
        HTMLCode = System.Text.RegularExpressions.Regex.Replace(HTMLCode, "\s+", " ")
        'Rimettiamo il titolo della pagina
        HTMLCode = WebBrowser1.DocumentTitle & HTMLCode

        'STRIP EXTRA TAGs

        HTMLCode = System.Text.RegularExpressions.Regex.Replace(HTMLCode, "<!--.*?-->", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
             System.Text.RegularExpressions.RegexOptions.Singleline)

        ' Span, head, form and input blocks are deleted together with their inner text, not just
        ' their tags.
        HTMLCode = System.Text.RegularExpressions.Regex.Replace(HTMLCode, "<span.*?</span>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
            System.Text.RegularExpressions.RegexOptions.Singleline)
        HTMLCode = System.Text.RegularExpressions.Regex.Replace(HTMLCode, "<SPAN.*?</SPAN>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
            System.Text.RegularExpressions.RegexOptions.Singleline)
        HTMLCode = System.Text.RegularExpressions.Regex.Replace(HTMLCode, "<head.*?</head>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
            System.Text.RegularExpressions.RegexOptions.Singleline)
        HTMLCode = System.Text.RegularExpressions.Regex.Replace(HTMLCode, "<HEAD.*?</HEAD>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
            System.Text.RegularExpressions.RegexOptions.Singleline)
        HTMLCode = System.Text.RegularExpressions.Regex.Replace(HTMLCode, "<form.*?</form>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
            System.Text.RegularExpressions.RegexOptions.Singleline)
        HTMLCode = System.Text.RegularExpressions.Regex.Replace(HTMLCode, "<FORM.*?</FORM>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
            System.Text.RegularExpressions.RegexOptions.Singleline)
        HTMLCode = System.Text.RegularExpressions.Regex.Replace(HTMLCode, "<input.*?</input>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
            System.Text.RegularExpressions.RegexOptions.Singleline)
        HTMLCode = System.Text.RegularExpressions.Regex.Replace(HTMLCode, "<INPUT.*?</INPUT>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
            System.Text.RegularExpressions.RegexOptions.Singleline)
        HTMLCode = System.Text.RegularExpressions.Regex.Replace(HTMLCode, "<script.*?</script>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
                System.Text.RegularExpressions.RegexOptions.Singleline)
        HTMLCode = System.Text.RegularExpressions.Regex.Replace(HTMLCode, "<SCRIPT.*?</SCRIPT>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
                System.Text.RegularExpressions.RegexOptions.Singleline)
        HTMLCode = System.Text.RegularExpressions.Regex.Replace(HTMLCode, "<style.*?</style>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
            System.Text.RegularExpressions.RegexOptions.Singleline)
        HTMLCode = System.Text.RegularExpressions.Regex.Replace(HTMLCode, "<STYLE.*?</STYLE>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
            System.Text.RegularExpressions.RegexOptions.Singleline)

        ' Any words that ConvertOldWords changes are converted before the line-break and tag
        ' passes run.
        HTMLCode = ConvertOldWords(HTMLCode)

        ' Line breaks are added only before these exact lowercase tags without attributes, so "<p
        ' class=x>" gets no break.
        HTMLCode = HTMLCode.Replace("<p>", vbCrLf & "<p>")
        HTMLCode = HTMLCode.Replace("<br>", vbCrLf & "<br>")

        HTMLCode = HTMLCode.Replace("<h1>", vbCrLf & "<h1>")
        HTMLCode = HTMLCode.Replace("<h2>", vbCrLf & "<h2>")
        HTMLCode = HTMLCode.Replace("<h3>", vbCrLf & "<h3>")
        HTMLCode = HTMLCode.Replace("<h4>", vbCrLf & "<h4>")
        HTMLCode = HTMLCode.Replace("<h5>", vbCrLf & "<h5>")

        'questa parte e' per il sito dei siti della fraisma
        HTMLCode = HTMLCode.Replace("<li>", vbCrLf & "<li>")

        ''''Reinseriamo il titolo del sito all'inizio del testo estratto
        If Not HTMLCode.StartsWith(WebBrowser1.DocumentTitle, StringComparison.Ordinal) Then HTMLCode = WebBrowser1.DocumentTitle & HTMLCode

        ' The final pass removes every remaining tag and keeps the text between tags.
        StrOutput = System.Text.RegularExpressions.Regex.Replace(HTMLCode.ToString(), "<[^>]*>", "")

        HTMLToText = StrOutput

    End Function

    ''' <summary>
    ''' Called with each speech position during auto-read. iPos is relative to
    ''' autoReadStartPosition, so a start of 500 and iPos 12 put the caret at 512. In karaoke mode
    ''' the word from there to the next whitespace is selected, and the braille line is refreshed
    ''' whenever the spoken position reaches a new line.
    ''' </summary>
    Public Sub UpdatePositionDuringAutoRead(ByVal iPos As Long, ByVal iLenght As Long)
        If autoReadMode Then
            Dim i As Integer = autoReadStartPosition + CInt(iPos)
            If i < WebText.Text.Length Then
                WebText.SelectionStart = i
                If gbAutoReadModeKaraoke Then
                    Try
                        Dim j As Integer = i + 1
                        ' Scans forward from the second character of the word. If "casa " starts
                        ' at 512, j stops at 516 and 4 characters are selected.
                        While j < WebText.Text.Length
                            If Char.IsWhiteSpace(WebText.Text.Substring(j, 1)) Then Exit While
                            j += 1
                        End While
                        WebText.Select(i, j - i)
                    Catch ex As Exception

                    End Try

                End If
                iCurrentVideoLine = WebText.GetLineFromCharIndex(i)

                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine
                    If useBraille Then
                        Dim FirstCharOfCurrentLine As Integer
                        ' The caret was just moved to i, so this returns the first character of
                        ' the line being spoken.
                        FirstCharOfCurrentLine = WebText.GetFirstCharIndexOfCurrentLine
                        Dim sDaLeggere As String = ""
                        Dim displaystartColumn As Integer = 0
                        Dim firstSelCharOnScreen As Integer = -1
                        Dim lastSelCharOnScreen As Integer = -1

                        getCurrentTesto1RowAtScreen(WebText, FirstCharOfCurrentLine, iCurrentVideoLine, sDaLeggere, displaystartColumn, firstSelCharOnScreen, lastSelCharOnScreen)
                        System.Windows.Forms.Application.DoEvents()
                        BrailleOutString(sDaLeggere, Len(sDaLeggere), True, displaystartColumn, firstSelCharOnScreen - FirstCharOfCurrentLine, lastSelCharOnScreen - FirstCharOfCurrentLine)
                    End If
                End If
            End If

            ' Ends the reading once the spoken range reaches autoReadEndPosition; a word at iPos
            ' 295 with length 6 reaches 301, which is at least an end of 300. Events are pumped
            ' until sintesi.WaitUntilDone(1) returns True, so the last words finish before
            ' StopAutoRead.
            If CInt(iPos) + CInt(iLenght) >= autoReadEndPosition Then
                Do
                    System.Windows.Forms.Application.DoEvents()
                Loop While Not sintesi.WaitUntilDone(1)
                StopAutoRead()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Can be called when no reading is active; it then only stops any speech, when speech output
    ''' is enabled.
    ''' </summary>
    Public Sub StopAutoRead()
        If autoReadMode Then
            autoReadMode = False
        End If
        If useSpeech Then
            StopSpeech()
        End If
    End Sub

    ''' <summary>
    ''' Maximizes the form in full-screen mode, then loads urlWebSiteToLoad or asks for an address.
    ''' Escape at the prompt closes the form only if WebText is still empty. Server errors and bad
    ''' syntax return to the prompt through searchWebPage, while a download refusal or a mailto
    ''' answer ends without loading.
    ''' </summary>
    Private Sub WebBrowserFree_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If bFullScreen Then
            statoForm.Maximize(Me)
        End If

        Dim u As String = ""
        If urlWebSiteToLoad <> "" Then
            u = urlWebSiteToLoad
            ' A preset URL skips the prompt and goes straight to validation. If it fails with code
            ' 2 or 3, the user is still asked for another address.
            GoTo verificaIndirizzo
        End If
searchWebPage:

        u = ""
        Dim dlg As New RichiediStringaConPreferiti
        dlg.sListaPreferiti = sListaPreferitiBrowserLibero
        dlg.sLabel = gsmsg_IndirizzoInternet
        dlg.Text = gsmsg_IndirizzoInternet
        dlg.ShowDialog()

        If dlg.escape Then
            If WebText.TextLength > 0 Then
                Exit Sub
            Else
                Me.Close()
                Exit Sub
            End If
        End If
        u = dlg.sStringa
verificaIndirizzo:
        Dim m As New Messaggio

        Dim urlState As System.Net.HttpStatusCode
        Dim testResult As Integer = UrlIsValid(u, urlState)
        ' The codes are handled as in NuovoIndirizzo; here the retry is done with GoTo instead of
        ' a loop.
        If testResult = 0 Then
            'Nuovo indirizzo da aprire
            NavigateToUrl(u)
            Exit Sub
        ElseIf testResult = 1 Then
            'file download
            m.sLabel = gsmsg_DownloadFileNonConsentito & gsMsg_SpazioPremiInvio
            m.ShowDialog()
            Exit Sub
        ElseIf testResult = 2 Then
            'pagina non funzionante
            m.sLabel = gsmsg_RispostaDelServer & " " & urlState.ToString & gsMsg_PuntoSpazioPremiInvio
            m.ShowDialog()
            GoTo searchWebPage
        ElseIf testResult = 3 Then
            'URL data non valido
            m.sLabel = u & " " & gsMsg_SintassiErrata
            m.ShowDialog()
            GoTo searchWebPage
        ElseIf testResult = 4 Then
            'Indirizzo Web ma mail to 
            Dim indirizzoEmail As String = GetEmailAddressFromHRef(u)
            Dim dlgSiNo As New SiNo
            dlgSiNo.sLabel = "Vuoi scrivere a " & indirizzoEmail & "?"
            dlgSiNo.defaultOption = False
            dlgSiNo.ShowDialog()
            If dlgSiNo.escape Or dlgSiNo.sResult = gsMsg_No Then Exit Sub
            Dim formEmail As EMail = New EMail
            Dim mail As New System.Net.Mail.MailMessage
            mail.To.Add(indirizzoEmail)
            formEmail.ComponiMessaggio(False, mail, False, False, Nothing)
            formEmail.Dispose()
            Exit Sub
        End If
    End Sub

    Private Sub WebBrowserFree_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Escape in the form stops reading and closes it; WebText_KeyPress does the same when the
        ' text box has focus.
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
    ''' Returns an indented outline of the BODY element and its descendants built by PrintDom, or ""
    ''' when there is no document.
    ''' </summary>
    Private Function GetDom() As String
        Dim sReturn As String = ""
        'Check valid document.
        If Not WebBrowser1.Document Is Nothing Then
            'Check valid body tag.
            If Not WebBrowser1.Document Is Nothing Then
                'Get all children in Body element.
                Dim ElemColl As HtmlElementCollection = _
                WebBrowser1.Document.GetElementsByTagName("BODY")
                ' Write out tree.
                sReturn = PrintDom(ElemColl, New System.Text.StringBuilder(), 0)
                Return sReturn
            End If
        End If
        Return sReturn
    End Function

    ''' <summary>
    ''' Appends one line per element to ReturnStr and recurses into its children with Depth + 1.
    ''' Each line is indented four spaces per level and names the element by ID, else name, else
    ''' "&lt;no name&gt;". For example, a DIV with id "menu" at depth 2 gives eight spaces and
    ''' "menu: DIV (Level 2)". The return value is everything accumulated so far.
    ''' </summary>
    Private Function PrintDom(ByVal ElemColl As HtmlElementCollection, _
    ByRef ReturnStr As System.Text.StringBuilder, _
    ByVal Depth As Integer) As String
        Dim tmp As New System.Text.StringBuilder

        For Each Elem As HtmlElement In ElemColl
            Dim s As String = Elem.GetAttribute("ID")
            If s Is Nothing Or s.Length = 0 Then
                s = Elem.GetAttribute("name")
                If s Is Nothing Or s.Length = 0 Then
                    s = "<no name>"
                End If
            End If
            tmp.Append(" "c, Depth * 4)
            tmp.Append(s & ": " & Elem.TagName & " (Level " & Depth & ")")
            ReturnStr.AppendLine(tmp.ToString())

            ' If this element has children, print them.
            If Elem.CanHaveChildren Then
                PrintDom(Elem.Children, ReturnStr, Depth + 1)
            End If

            ' Clears the line buffer so that the next sibling starts with an empty line.
            tmp.Remove(0, tmp.Length)
        Next

        Return ReturnStr.ToString
    End Function

    ''' <summary>
    ''' Recursively logs the element tree. Elements with children are wrapped in opening and closing
    ''' pseudo-tags named from their tag (for example, "tr" becomes Row). Leaves log their inner
    ''' text, or a placeholder when it is empty, and any href they have.
    ''' </summary>
    Private Function getChildren(ByVal xElementCollection As HtmlElementCollection)
        For Each element As HtmlElement In xElementCollection
            If element.Children.Count > 0 Then
                Dim istruzione As String
                Select Case element.TagName.ToLower
                    Case "tr"
                        istruzione = "Row"
                    Case "td"
                        istruzione = "Cell"
                    Case "th"
                        istruzione = "Header"
                    Case "a"
                        istruzione = "Anchor"
                    Case "tbody"
                        istruzione = "T-Body"
                    Case "div"
                        istruzione = "Division"
                    Case "head"
                        istruzione = "Head"
                    Case "body"
                        istruzione = "Body"
                    Case "table"
                        istruzione = "Table"
                    Case "p"
                        istruzione = "Paragraph"
                    Case Else
                        istruzione = "element not specified"
                End Select
                'write start tag
                Log("<" + istruzione + ">")
                'look for children
                getChildren(element.Children)
                'write closing tag
                Log("<" + istruzione + " />")
            Else
                'this element does not have children, scan for text
                If element.InnerText <> "" Then
                    Log("     " & element.InnerText & "")
                Else
                    Log("     " & vbNull.ToString & "")
                End If
                If element.GetAttribute("href").ToString <> "" Then
                    Log("     " & element.GetAttribute("href") & "")
                End If
            End If
        Next
        Return Nothing
    End Function

    Private Sub WebBrowserFree_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the favorites, including any added this session, and stops the browser. Exceptions
        ' are swallowed so that closing the form always proceeds.
        Try
            SaveArrayList2TxtFile(NOMEFILE_PREFERITI_BROWSER_LIBERO, sListaPreferitiBrowserLibero)
            WebBrowser1.Stop()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub WebBrowser1_FileDownload(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser1.FileDownload

    End Sub

End Class
