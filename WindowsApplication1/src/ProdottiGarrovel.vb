Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports System.Text.RegularExpressions


Public Class ProdottiGarrovel

    ''' <summary>
    ''' Local path of the product catalogue, inside the shared settings folder; the download writes
    ''' here and EstraiDatiDalFileXML reads from here.
    ''' </summary>
    Dim sNomeFileXMLCompletodiPathLocale As String = IO.Path.Combine(Common.CARTELLA_IMPOSTAZIONI, "vetrina.xml")
    ''' <summary>
    ''' Remote address of the catalogue XML; DownloadProductsCatalog passes it to
    ''' WebService.DownloadAsync together with the local path above.
    ''' </summary>
    Dim sLinkForDownload As String = "http://www.vetrina.example/catalogo/vetrina_prodotti.xml"

    ''' <summary>
    ''' Products of the category chosen in LoadCategories, in the same order as the titles shown by
    ''' LoadProducts, so the index returned by the list dialog can be used directly on this list in
    ''' LoadInfo.
    ''' </summary>
    Dim ListaProdotti As New ArrayList()

    ''' <summary>
    ''' Used only in the Shown handler to maximize the window when full-screen mode is on.
    ''' </summary>
    Dim statoForm As New FormState

    ''' <summary>
    ''' Auto-read state: the mode flag and the start and end positions are handed to
    ''' Common.LeggiDalCursoreAllaFine on F5, then read back by UpdatePositionDuringAutoRead while
    ''' speech progresses; StopAutoRead clears the flag.
    ''' </summary>
    Dim autoReadMode As Boolean = False
    Dim autoReadStartPosition As Integer = 0
    Dim autoReadEndPosition As Integer = 0
    ''' <summary>
    ''' Visual line of the caret and the last line already announced; comparing the two is how the
    ''' handlers decide whether to speak a line, so the text is not repeated while the caret stays
    ''' on the same row.
    ''' </summary>
    Dim iCurrentVideoLine As Integer = 0
    Dim iCurrentVideoLineOld As Integer = 0
    ''' <summary>
    ''' Last selection read and the last one spoken; speech happens only when these differ, so a
    ''' selection unchanged between key events is not read again.
    ''' </summary>
    Dim sSelectedText As String = ""
    Dim sSelectedTextOld As String = ""

    Dim sNomeFileCorrente As String = ""

    Dim bFileModificato As Boolean = False


    Dim inizioSelezione As Integer = 0
    Dim fineSelezione As Integer = 0

    ''' <summary>
    ''' Search text kept between F2 (find) and F3 (find next), so F3 reuses what F2 left here.
    ''' </summary>
    Dim stringaRicerca As String = ""
    ''' <summary>
    ''' Set by WebBrowser1_DocumentCompleted once the top-level page has loaded.
    ''' </summary>
    Dim caricamentoCompletato As Boolean = False


    ''' <summary>
    ''' Every product parsed from the catalogue, whatever its category; LoadCategories copies a
    ''' filtered subset into ListaProdotti.
    ''' </summary>
    Dim Products As List(Of Product) = New List(Of Product)()


    ''' <summary>
    ''' Moves the caret to a 1-based position numCR within the current visual line and reads the
    ''' character there. The target is startIndexCurrentLine + numCR - 1 and is accepted only if it
    ''' falls inside the line: with the line starting at 100 and 40 characters long, valid targets
    ''' are 100..139, so numCR 5 lands on 104 and numCR 45 is ignored.
    ''' </summary>
    Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)
        Dim startIndexCurrentLine As Integer
        Dim char_index As Integer
        Dim currentLine As String = ""
        Dim offsetCursor As Integer = 0
        Dim startSelection As Integer = -1
        Dim endSelection As Integer = -1
        Dim sx As Integer
        Dim dx As Integer


        startIndexCurrentLine = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(startIndexCurrentLine)
        char_index = startIndexCurrentLine + numCR - 1
        ' Fills currentLine with the text of the visual line that starts at startIndexCurrentLine;
        ' sx and dx below are its first and last character indexes.
        Common.getCurrentTesto1RowAtScreen(WebText, startIndexCurrentLine, iCurrentVideoLine, currentLine, offsetCursor, startSelection, endSelection)
        sx = startIndexCurrentLine
        dx = startIndexCurrentLine + currentLine.Length - 1

        If (char_index >= sx) And (char_index <= dx) Then
            WebText.SelectionStart = startIndexCurrentLine + numCR - 1
            ' Clears any selection so only the caret is shown, then sends the line with the cursor
            ' at offset numCR - 1 and -1 for both selection bounds.
            WebText.DeselectAll()
            Braille.BrailleOutString(currentLine, Len(currentLine), True, numCR - 1, -1, -1)


            '------------------------------------------------------------------------------------------------------
            ' Speech di carattere
            '------------------------------------------------------------------------------------------------------
            Speech.SayCar(Me.WebText.Text.Substring(Me.WebText.SelectionStart))

        End If
    End Sub


    ''' <summary>
    ''' Same position check as OnCRMoveCursorRtbReadOnly, but selects the whole word under the
    ''' target position and reads it. Word bounds from Common.GetParolaAlCursoreFromRTB are
    ''' inclusive: a word at 104..108 on a line starting at 100 is selected with Select(104, 5) and
    ''' sent with offsets 8, 4, 8 relative to the line start.
    ''' </summary>
    Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)
        Dim startIndexCurrentLine As Integer
        Dim char_index As Integer
        Dim currentLine As String = ""
        Dim offsetCursor As Integer = 0
        Dim startSelection As Integer = -1
        Dim endSelection As Integer = -1
        Dim sx As Integer
        Dim dx As Integer

        Dim _startSel As Integer
        Dim _endSel As Integer


        startIndexCurrentLine = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(startIndexCurrentLine)
        char_index = startIndexCurrentLine + numCR - 1
        Common.getCurrentTesto1RowAtScreen(WebText, startIndexCurrentLine, iCurrentVideoLine, currentLine, offsetCursor, startSelection, endSelection)
        sx = startIndexCurrentLine
        dx = startIndexCurrentLine + currentLine.Length - 1

        If (char_index >= sx) And (char_index <= dx) Then
            WebText.SelectionStart = startIndexCurrentLine + numCR - 1
            Dim parolaCorrente As String = ""
            Common.GetParolaAlCursoreFromRTB(WebText, parolaCorrente, _startSel, _endSel)
            ' An end before the start means no word was found at the caret; nothing is selected or
            ' spoken then.
            If _endSel >= _startSel Then
                WebText.DeselectAll()
                WebText.Select(_startSel, _endSel - _startSel + 1)
                Braille.BrailleOutString(currentLine, Len(currentLine), True, _endSel - sx, _startSel - sx, _endSel - sx)

                sSelectedText = WebText.SelectedText.ToString

                ' Speaks only when the selection text differs from the last one spoken; an empty
                ' selection is announced with the "nothing selected" message.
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
    ''' Applies the shared colours, font size and usable width to the form and the text box when the
    ''' form loads.
    ''' </summary>
    Private Sub WebOfferteAusiliTiflo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ForeColor = Common.giColoreTesto
        Me.BackColor = Common.giColoreSfondo
        WebText.ForeColor = Common.giColoreTesto
        WebText.BackColor = Common.giColoreSfondo

        ' Sets a fixed-width font at the configured size, and RightMargin to the available window
        ' width, which governs where the text box wraps and so which text each visual line holds.
        WebText.Font = New Font("Lucida console", Common.giCharSize, FontStyle.Regular)
        WebText.RightMargin = Common.giAvailableWndWidth
        Me.ForeColor = Common.giColoreTesto
        Me.BackColor = Common.giColoreSfondo
        WebText.ForeColor = Common.giColoreTesto
        WebText.BackColor = Common.giColoreSfondo

    End Sub

    ''' <summary>
    ''' Accessors for the current visual line, so other code can read or force the value this form
    ''' uses to detect line changes.
    ''' </summary>
    Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub

    Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function

    ''' <summary>
    ''' Reads the current visual line again, refreshes the braille output with cursor and selection
    ''' offsets relative to the line start, and speaks the line.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()

        Dim startIndexCurrentLine As Integer
        Dim currentLine As String = ""
        Dim offsetCursor As Integer = 0
        Dim startSelection As Integer = -1
        Dim endSelection As Integer = -1

        startIndexCurrentLine = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(startIndexCurrentLine)

        Common.getCurrentTesto1RowAtScreen(WebText, startIndexCurrentLine, iCurrentVideoLine, currentLine, offsetCursor, startSelection, endSelection)
        ' Selection bounds from getCurrentTesto1RowAtScreen are absolute text indexes; subtracting
        ' the line start makes them line-relative for the braille output.
        Braille.BrailleOutString(currentLine, Len(currentLine), True, offsetCursor, startSelection - startIndexCurrentLine, endSelection - startIndexCurrentLine)

        Speech.SayString(currentLine, 1)
    End Sub

    ''' <summary>
    ''' DocumentCompleted is raised for each frame as well as the page; only the event whose URL
    ''' matches the browser's own document marks the load as complete.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        If CType(sender, WebBrowser).Document.Url.Equals(e.Url) Then
            caricamentoCompletato = True
        End If
    End Sub

    ''' <summary>
    ''' Function-key commands handled before normal key processing. Navigation and search keys first
    ''' stop any running auto-read, so speech from the earlier read does not overlap the new action;
    ''' F9 to F12 change synthesis volume or speed without stopping it and announce the new value.
    ''' </summary>
    Private Sub WebText_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles WebText.PreviewKeyDown
        Select Case e.KeyCode
            Case Keys.F2
                StopAutoRead()
                Common.Trova(WebText, stringaRicerca)
            Case Keys.F3
                StopAutoRead()
                Common.TrovaSuccessivo(WebText, stringaRicerca)

                ' Comandi per la navigazione e la lettura 
            Case Keys.F5
                StopAutoRead()
                ' Lets pending messages, such as the speech stop just requested, be processed
                ' before the read from the caret to the end starts.
                Application.DoEvents()
                Application.DoEvents()
                ' Passes the auto-read flag and positions, which UpdatePositionDuringAutoRead
                ' later uses to move the caret as the text is spoken.
                Common.LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                Application.DoEvents()
            Case Keys.F6
                StopAutoRead()
                Common.VaiAllaFrasePrecedente(WebText)
            Case Keys.F7
                StopAutoRead()
                Common.VaiAllaFraseSuccessiva(WebText)

            Case Keys.F9
                Speech.AbbassaVolumeSintesi()
                Speech.SayString(Common.gsMsg_Volume + " " + CStr(Common.volumeSintesi), 0)
            Case Keys.F10
                Speech.AlzaVolumeSintesi()
                Speech.SayString(Common.gsMsg_Volume + " " + CStr(Common.volumeSintesi), 0)
            Case Keys.F11
                Speech.AbbassaVelocitaSintesi()
                Speech.SayString(Common.gsMsg_Velocita + " " + CStr(Common.velocitaSintesi), 0)
            Case Keys.F12
                Speech.AlzaVelocitaSintesi()
                Speech.SayString(Common.gsMsg_Velocita + " " + CStr(Common.velocitaSintesi), 0)
            ' F1, F4 and F8 are listed so they match a case and do nothing here.
            Case Keys.F1, Keys.F4, Keys.F8
            ' Pressing Ctrl alone interrupts the auto-read.
            Case Keys.ControlKey
                StopAutoRead()
        End Select
    End Sub

    Private Sub WebText_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WebText.KeyUp


        Dim startIndexCurrentLine As Integer
        Dim currentLine As String = ""
        Dim offsetCursor As Integer = 0
        Dim startSelection As Integer = -1
        Dim endSelection As Integer = -1


        startIndexCurrentLine = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(startIndexCurrentLine)

        Common.getCurrentTesto1RowAtScreen(WebText, startIndexCurrentLine, iCurrentVideoLine, currentLine, offsetCursor, startSelection, endSelection)
        Braille.BrailleOutString(currentLine, Len(currentLine), True, offsetCursor, startSelection - startIndexCurrentLine, endSelection - startIndexCurrentLine)

        sSelectedText = WebText.SelectedText.ToString

        ' When the selection changed, the line-change tracking is updated too, so the tail of a
        ' later call does not read the line again after the selection was spoken.
        If sSelectedText <> sSelectedTextOld Then
            sSelectedTextOld = sSelectedText
            If sSelectedText <> "" Then
                Speech.SayString(sSelectedText + Common.gsMsg_SpazioSelezionato, 1)
            End If

            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
            End If

            Exit Sub

        End If

        Select Case e.KeyCode
            ' Comandi per la navigazione e la lettura

            Case Keys.Home

                ' Ctrl+Home announces the start of the document; Shift is excluded because a Shift
                ' combination changes the selection, which is handled above.
                If (Control.ModifierKeys And Keys.Control) <> 0 Then        ' ctrl+home
                    If (Control.ModifierKeys And Keys.Shift) = 0 Then
                        Speech.SayString(Common.gsMsg_InizioDocumento, 1)
                        ' If the line also changed, marking it as announced makes the final block
                        ' skip reading it; if not, leaving at once has the same effect. Either way
                        ' only the key message is spoken.
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                        Else
                            Exit Sub
                        End If
                    End If
                Else
                    If (Control.ModifierKeys And Keys.Shift) = 0 Then
                        Speech.SayString(Common.gsMsg_InizioRiga, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                        Else
                            Exit Sub
                        End If
                    End If

                End If
                '----------------------------------------------------------------
            Case Keys.End
                If (Control.ModifierKeys And Keys.Control) <> 0 Then
                    If (Control.ModifierKeys And Keys.Shift) = 0 Then
                        Speech.SayString(Common.gsMsg_FineDocumento, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                        Else
                            Exit Sub
                        End If
                    End If
                Else
                    If (Control.ModifierKeys And Keys.Shift) = 0 Then
                        Speech.SayString(Common.gsMsg_FineRiga, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                        Else
                            Exit Sub
                        End If
                    End If

                End If
                '----------------------------------------------------------------
            Case Keys.Left, Keys.Right
                ' Ctrl+Left or Ctrl+Right speaks the word the caret now sits on; an empty word
                ' leaves the final block free to read the line if it changed.
                If (Control.ModifierKeys And Keys.Control) <> 0 Then
                    If (Control.ModifierKeys And Keys.Shift) = 0 Then
                        Dim prevWord As String
                        prevWord = Common.GetParolaCorrente(WebText)
                        If prevWord <> "" Then
                            Speech.SayString(prevWord, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            Else
                                Exit Sub
                            End If
                        End If
                    End If
                Else
                    If (Control.ModifierKeys And Keys.Shift) = 0 Then
                        ' Plain Left or Right speaks the character at the caret; at the end of the
                        ' text there is no character, so nothing is spoken here.
                        If WebText.SelectionStart < WebText.TextLength Then
                            Speech.SayCar(WebText.Text(WebText.SelectionStart))
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            Else
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                '-----------------------------------------------------------------
        End Select

        If iCurrentVideoLine <> iCurrentVideoLineOld Then
            iCurrentVideoLineOld = iCurrentVideoLine
            ' A line that is empty, only a line break, or only whitespace is announced with the
            ' "empty line" message rather than read.
            If (currentLine = "") Or (currentLine = vbCr) Or (Trim(currentLine) = "") Or (currentLine = vbLf) Then
                Speech.SayString(Common.gsMsg_RigaVuota, 1)
            Else
                Speech.SayString(currentLine, 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any key combination that includes Alt is reported as handled, so it goes no further (no menu
    ''' activation or Alt shortcuts reach the form); all other keys get the default processing.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If (keyData And Keys.Alt) = Keys.Alt Then
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function

    ''' <summary>
    ''' Entering or focusing the text box records it and this form in the shared Common fields;
    ''' leaving or losing focus sets both to Nothing, so those fields point to this form only while
    ''' its text box has the focus.
    ''' </summary>
    Private Sub WebText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.Enter
        Common.CurrentControlRTB_ReadOnly = WebText
        Common.CurrentMe = Me
    End Sub
    Private Sub WebText_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.GotFocus
        Common.CurrentControlRTB_ReadOnly = WebText
        Common.CurrentMe = Me
    End Sub

    Private Sub WebText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.LostFocus
        Common.CurrentControlRTB_ReadOnly = Nothing
        Common.CurrentMe = Nothing
    End Sub

    Private Sub WebText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.Leave
        Common.CurrentControlRTB_ReadOnly = Nothing
        Common.CurrentMe = Nothing
    End Sub

    ''' <summary>
    ''' Called as speech advances during auto-read. iPos is an offset from autoReadStartPosition:
    ''' start 200 and iPos 15 put the caret at 215. In karaoke mode the word from there to the next
    ''' whitespace is selected: with a space at 219, Select(215, 4). If no whitespace follows, the
    ''' For loop leaves i at the text length, so the selection runs to the end of the text.
    ''' </summary>
    Public Sub UpdatePositionDuringAutoRead(ByVal iPos As Long, ByVal iLenght As Long)
        Dim numPos As Integer

        If autoReadMode Then

            numPos = autoReadStartPosition + CInt(iPos)

            ' Positions past the end of the text do not move the caret, but the end-of-read check
            ' below still runs.
            If numPos < WebText.Text.Length Then
                WebText.SelectionStart = numPos

                If (Common.gbAutoReadModeKaraoke) Then
                    Try
                        Dim i As Integer = numPos + 1

                        For i = numPos + 1 To WebText.Text.Length - 1
                            If Char.IsWhiteSpace(WebText.Text.Substring(i, 1)) Then
                                Exit For
                            End If
                        Next

                        WebText.Select(numPos, i - numPos)

                    Catch ex As Exception
                    End Try
                End If

                ' The braille line is refreshed only when the spoken position crosses into a new
                ' visual line, not on every word.
                iCurrentVideoLine = WebText.GetLineFromCharIndex(numPos)
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine

                    If Common.useBraille Then
                        Dim startPosIndex As Integer
                        Dim sLine As String = ""
                        Dim offsetCursor As Integer = 0
                        Dim startSelection As Integer = -1
                        Dim endSelection As Integer = -1

                        startPosIndex = WebText.GetFirstCharIndexOfCurrentLine
                        Common.getCurrentTesto1RowAtScreen(WebText, startPosIndex, iCurrentVideoLine, sLine, offsetCursor, startSelection, endSelection)
                        Application.DoEvents()
                        Braille.BrailleOutString(sLine, Len(sLine), True, offsetCursor, startSelection - startPosIndex, endSelection - startPosIndex)
                    End If
                End If

            End If

            ' The end test uses iPos + iLenght, which are offsets from the start of the read, not
            ' the absolute numPos. Once the end is reached, messages are pumped until the
            ' synthesizer reports it has finished, and then auto-read is stopped.
            If CInt(iPos) + CInt(iLenght) >= autoReadEndPosition Then

                Do
                    Application.DoEvents()
                Loop While Not Common.sintesi.WaitUntilDone(1)
                StopAutoRead()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Clears the auto-read flag, which makes UpdatePositionDuringAutoRead ignore further progress,
    ''' and stops speech when speech output is enabled. Calling it when nothing is reading only
    ''' stops speech again.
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
    ''' Escape, whether caught by the form or by the text box, stops reading and closes the form.
    ''' </summary>
    Private Sub WebOfferteAusiliTiflo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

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
    ''' When shown, the form runs the whole catalogue flow (download, parse, dialogs, order) in
    ''' GestisciOfferte and closes as soon as that flow returns, so it acts only as a host for the
    ''' modal dialogs.
    ''' </summary>
    Private Sub WebOfferteAusiliTiflo_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        If Common.bFullScreen Then
            statoForm.Maximize(Me)
        End If

        GestisciOfferte()

        Me.Close()

    End Sub


    ''' <summary>
    ''' Passes the remote address and the local path to WebService.DownloadAsync; GestisciOfferte
    ''' then reads whatever file is at the local path.
    ''' </summary>
    Private Sub DownloadProductsCatalog()

        WebService.DownloadAsync(New Uri(sLinkForDownload), sNomeFileXMLCompletodiPathLocale)

    End Sub

    ''' <summary>
    ''' Runs the catalogue flow in order: download, check that the local file exists, parse it into
    ''' Products, then open the category list. It returns quietly if the file is missing or parsing
    ''' reported failure; any exception raised along the way is shown in a message dialog.
    ''' </summary>
    Public Sub GestisciOfferte()

        Try

            DownloadProductsCatalog()

            If Not IO.File.Exists(sNomeFileXMLCompletodiPathLocale) Then
                Return
            End If

            ' EstraiDatiDalFileXML returns True on failure and False on success, hence the name of
            ' the variable.
            Dim failure = EstraiDatiDalFileXML()

            If failure Then
                Return
            End If

            LoadCategories()


        Catch ex As Exception

            Dim m = New Messaggio With {
                .sLabel = ex.Message
            }
            m.ShowDialog()

        End Try

    End Sub

    ''' <summary>
    ''' Lets the user pick one of four fixed categories, maps the chosen index to the category
    ''' identifier stored in the catalogue, copies the matching products into ListaProdotti and
    ''' opens the product list. Escape leaves the flow.
    ''' </summary>
    Private Sub LoadCategories()
        Dim s As New SelezionaStringaInLista

        'Carichiamo per la prima volta la selezione della categoria
        'che comprenderà elenco delle categorie di prodotto con
        'eventuali sottocategorie
        s.sLabel = "Categoria: "
        s.stringhe = New String(4) {}
        s.stringhe(0) = "Cecità"
        s.stringhe(1) = "Ipovisione"
        s.stringhe(2) = "Motricità"
        s.stringhe(3) = "Articoli ricondizionati"
        s.iElemToSelect = 0

        Application.DoEvents()

        s.ShowDialog()

        If s.escape Then
            Return
        End If


        Dim sel = s.sResult
        Dim idx = s.iResult

        ' The list index is translated to the identifiers compared with Product.Category; for an
        ' index outside 0..3, sel keeps the displayed text.
        Select Case idx
            Case 0
                sel = "cecita"
            Case 1
                sel = "ipovisione"
            Case 2
                sel = "motricita"
            Case 3
                sel = "articoli-ricondizionati"

        End Select

        ListaProdotti.Clear()
        For Each p As Product In Products
            ' An exact string comparison: Category holds the trimmed value from the file, so only
            ' products whose identifier is written exactly like sel are kept.
            If p.Category <> sel Then
                Continue For
            End If
            ListaProdotti.Add(p)
        Next

        LoadProducts()

    End Sub

    ''' <summary>
    ''' Shows the titles of ListaProdotti, or a single "no products" entry when it is empty, and
    ''' passes the chosen index to LoadInfo. The array grows by one with each title, so position i
    ''' in the dialog matches item i in ListaProdotti. Escape goes back to the category list.
    ''' </summary>
    Private Sub LoadProducts()

        Dim s As New SelezionaStringaInLista
        s.sLabel = "Prodotti: "

        If ListaProdotti.Count = 0 Then
            ReDim Preserve s.stringhe(1)
            s.stringhe(0) = "Nessun prodotto."
            s.iElemToSelect = 0

        Else

            Dim i = 0

            For Each part In ListaProdotti

                Dim p = CType(part, Product)

                ReDim Preserve s.stringhe(i)
                s.stringhe(i) = p.Title
                i += 1

            Next

            s.iElemToSelect = 0

        End If

        Application.DoEvents()

        s.ShowDialog()

        If s.escape Then
            LoadCategories()
        End If

        LoadInfo(s.iResult)

    End Sub

    ''' <summary>
    ''' Removes everything that looks like a tag with a non-greedy match, then decodes HTML
    ''' entities: "&lt;p&gt;A &amp;amp; B&lt;/p&gt;" becomes "A &amp; B".
    ''' </summary>
    Private Function DecodeHTML(str As String) As String
        Return System.Net.WebUtility.HtmlDecode(Regex.Replace(str, "<.*?>", String.Empty))
    End Function

    ''' <summary>
    ''' In multiline mode, deletes lines holding only whitespace along with their line breaks:
    ''' "a\r\n\r\nb" becomes "a\r\nb". Lines with visible text are left as they are, including their
    ''' leading spaces.
    ''' </summary>
    Private Function RemoveEmptyLines(str As String) As String
        Return Regex.Replace(str, "^\s*$[\r\n]*", "", RegexOptions.Multiline)
    End Function

    ''' <summary>
    ''' Shows the details of the product at indx in ListaProdotti and, if the user presses Enter
    ''' (OK) on a product that is not out of stock, asks for confirmation, gathers the buyer's data
    ''' and sends the order. Any other outcome of the detail view goes back to the product list, so
    ''' LoadProducts and LoadInfo call each other for each round of browsing.
    ''' </summary>
    Private Sub LoadInfo(ByVal indx As Integer)

        ' -1 means no product was chosen, and nothing is shown.
        If indx > -1 Then

            Dim visualizzaProdotto As VisualizzaTesto = New VisualizzaTesto()
            Dim tProduct As Product = CType(ListaProdotti.Item(indx), Product)
            Dim sMsg As String = ""

            sMsg = "Nome prodotto: " + RemoveEmptyLines(tProduct.Title) + vbCrLf + vbCrLf
            sMsg = sMsg + "Descrizione: " + RemoveEmptyLines(tProduct.Description) + vbCrLf + vbCrLf
            sMsg = sMsg + "Specifiche tecniche: " + RemoveEmptyLines(tProduct.Specs) + vbCrLf + vbCrLf
            sMsg = sMsg + "Prezzo: " + RemoveEmptyLines(tProduct.Price) + vbCrLf + vbCrLf
            sMsg = sMsg + "Disponibilità: " + RemoveEmptyLines(tProduct.Stock) + vbCrLf

            ' "Esaurito." is the text EstraiDatiDalFileXML stores for an out-of-stock product, and
            ' it decides whether ordering is offered; the same test guards the order branch below.
            If (RemoveEmptyLines(tProduct.Stock) <> "Esaurito.") Then
                sMsg = sMsg + vbCrLf + "Premi Invio per ordinare il prodotto"
                sMsg = sMsg + vbCrLf + "Premi Esc per tornare indietro"
            Else
                sMsg = sMsg + vbCrLf + "Premi Esc per tornare indietro"
            End If

            ' Tags and entities are handled on the whole composed text, after empty lines were
            ' removed from each field.
            Dim myText As String = DecodeHTML(sMsg)

            visualizzaProdotto.sTestoDaVisualizzare = myText
            visualizzaProdotto.bLetturaAutomatica = Common.gbAutoReadMode

            Application.DoEvents()
            visualizzaProdotto.ShowDialog()

            If visualizzaProdotto.DialogResult = DialogResult.OK And (RemoveEmptyLines(tProduct.Stock) <> "Esaurito.") Then

                Dim s As New SiNo
                s.sLabel = "Vuoi ordinare " + tProduct.Title + " a Garrovel?"
                s.ShowDialog()

                If s.sResult = Common.gsMsg_Si Then


                    'Inizializzazione dati persona...
                    Dim personaRichiedente As DATI_PERSONA_RICHIEDENTE_SERVIZIO = New DATI_PERSONA_RICHIEDENTE_SERVIZIO
                    ' The buyer record is filled from the stored user data first, so the prompts
                    ' in RichiestaDatiPersonaPerOrdineAGarrovel show those values as defaults.
                    Common.InitDatiPersona(personaRichiedente)
                    Dim spedizione As SpeditionAddress = New SpeditionAddress

                    Dim msg As Messaggio = New Messaggio()

                    ' The order is sent only when every prompt was completed and the final
                    ' confirmation was given; otherwise the cancellation message is shown.
                    If RichiestaDatiPersonaPerOrdineAGarrovel(personaRichiedente, spedizione, tProduct.Title, tProduct.Price) Then

                        If SendOrder(spedizione, personaRichiedente, tProduct.Title, tProduct.Price) Then
                            msg.sLabel = "Ordine inviato. Riceverà conferma d'ordine da Garrovel. Premi invio per continuare."
                            msg.ShowDialog()
                        Else
                            msg.sLabel = Common.gsMsg_ErroreRich
                            msg.ShowDialog()
                        End If

                    Else
                        msg.sLabel = "Ordine annnullato. Premi invio per continuare."
                        msg.ShowDialog()
                    End If

                    ' After an order attempt, whether sent, failed or cancelled, the form closes,
                    ' which ends the catalogue flow.
                    Me.Close()

                End If
            Else
                LoadProducts()
            End If


        End If

    End Sub

    ''' <summary>
    ''' Parses every "item" element of the downloaded XML into a Product and appends it to Products.
    ''' Returns False after a complete parse, and True when the file is missing or any exception
    ''' occurs, showing the exception message in that case. Products is never cleared here, so
    ''' repeated calls keep adding items.
    ''' </summary>
    Private Function EstraiDatiDalFileXML() As Boolean
        Try

            If IO.File.Exists(sNomeFileXMLCompletodiPathLocale) Then

                Dim xdoc As XDocument = XDocument.Load(sNomeFileXMLCompletodiPathLocale)

                'Namespace needed for XDocument sintax
                Dim ce As XNamespace = "http://wordpress.org/export/1.2/"

                ' Custom fields are "postmeta" children of each item, in the namespace held in ce;
                ' each is found by the text of its meta_key child and read from its meta_value
                ' child. The title and category elements are read without a namespace.
                Dim items = xdoc.Descendants("item")
                For Each item In items
                    Dim title = If(item.Element("title") IsNot Nothing, item.Element("title").Value(), "")
                    ' FirstOrDefault returns Nothing when no postmeta has that key, which the
                    ' checks below turn into "Non specificato.". A postmeta without a meta_key
                    ' child raises an exception, which ends the whole parse as a failure.
                    Dim descrElem = item.Elements(ce + "postmeta").FirstOrDefault(Function(e) e.Element(ce + "meta_key").Value() = "tabs_overview")
                    Dim detailsElem = item.Elements(ce + "postmeta").FirstOrDefault(Function(e) e.Element(ce + "meta_key").Value() = "accordions_details")
                    Dim priceElem = item.Elements(ce + "postmeta").FirstOrDefault(Function(e) e.Element(ce + "meta_key").Value() = "_price")
                    Dim stockElem = item.Elements(ce + "postmeta").FirstOrDefault(Function(e) e.Element(ce + "meta_key").Value() = "_stock_status")
                    Dim categoriesElem As List(Of XElement) = item.Elements("category").ToList()

                    'Set default initial values
                    Dim sTitle As String = Nothing
                    Dim sDescr As String = Nothing
                    Dim sSpecs As String = Nothing
                    Dim sPrice As String = Nothing
                    Dim sStock As String = Nothing

                    If title IsNot Nothing Then
                        sTitle = title
                    End If

                    ' Description, specifications and price use the same rule: a missing field, or
                    ' a value that is empty after trimming, becomes "Non specificato.".
                    If descrElem IsNot Nothing Then
                        sDescr = descrElem.Element(ce + "meta_value").Value().Trim()
                        If sDescr = "" Then
                            sDescr = "Non specificato."
                        End If
                    Else
                        sDescr = "Non specificato."
                    End If
                    If detailsElem IsNot Nothing Then
                        sSpecs = detailsElem.Element(ce + "meta_value").Value().Trim()
                        If sSpecs = "" Then
                            sSpecs = "Non specificato."
                        End If
                    Else
                        sSpecs = "Non specificato."
                    End If
                    If priceElem IsNot Nothing Then
                        sPrice = priceElem.Element(ce + "meta_value").Value().Trim()
                        If sPrice = "" Then
                            sPrice = "Non specificato."
                        End If
                    Else
                        sPrice = "Non specificato."
                    End If
                    ' Stock values are translated: "outofstock" becomes "Esaurito." (which
                    ' LoadInfo checks to hide ordering), "instock" becomes "Disponibile."; any
                    ' other value, including an empty one, is kept as read, and a missing field
                    ' becomes "Non specificato.".
                    If stockElem IsNot Nothing Then
                        sStock = stockElem.Element(ce + "meta_value").Value().Trim()
                        If sStock = "outofstock" Then
                            sStock = "Esaurito."
                        ElseIf sStock = "instock" Then
                            sStock = "Disponibile."
                        End If
                    Else
                        sStock = "Non specificato."
                    End If

                    ' "NULL" remains as the category and subcategory when no category element is
                    ' kept.
                    Dim sCategory As String = "NULL"
                    Dim sSubCategory As String = "NULL"

                    If categoriesElem IsNot Nothing Then

                        Dim cat As String = ""
                        Const delimeter As Char = ";"c

                        ' Category elements whose domain attribute is "product_type" are skipped;
                        ' the nicename of each other element is appended with a "; " separator. An
                        ' element without domain or nicename raises an exception and makes the
                        ' parse fail.
                        For Each el In categoriesElem
                            If Not (el.Attribute("domain").Value = "product_type") Then
                                cat = cat + el.Attribute("nicename").Value() + "; "
                            End If
                        Next

                        ' Each piece of the joined list is trimmed and sorted: the four known
                        ' top-level identifiers go to sCategory and everything else goes to
                        ' sSubCategory. A later piece overwrites an earlier one, so the last match
                        ' of each kind is kept. Example: "cecita; braille; " gives the pieces
                        ' "cecita", " braille", " ".
                        Dim walker = cat.Split(delimeter)

                        For Each cate In walker

                            If (cate.ToLower().Trim() = "ipovisione") Or (cate.ToLower().Trim() = "cecita") Or (cate.ToLower().Trim() = "articoli-ricondizionati") Or (cate.ToLower().Trim() = "motricita") Then
                                sCategory = cate.Trim()
                            Else
                                sSubCategory = cate.Trim()
                            End If

                        Next
                    End If

                    Dim p = New Product With {.Title = sTitle, .Description = sDescr, .Specs = sSpecs, .Price = sPrice, .Stock = sStock, .Category = sCategory, .SubCategory = sSubCategory}
                    Products.Add(p)

                Next

                Return False

            End If

        Catch ex As Exception
            Dim m = New Messaggio With {
                .sLabel = ex.Message
            }
            m.ShowDialog()
            Return True
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Asks for one text value, pre-filled with the current content of s, and writes the answer
    ''' back to s. Cancelling asks whether to abort; confirming returns False. An empty answer shows
    ''' the "required field" message and asks again through recursion. If the user cancels, declines
    ''' to abort and s is not empty, the value is accepted and True is returned.
    ''' </summary>
    Private Function RequireString(ByVal label As String, ByRef s As String) As Boolean

        Dim richTest As SiNo = New SiNo
        Dim msg As Messaggio = New Messaggio
        Dim richiestaStringa As Winlucy.Dialogs.WinlucyRichiediStringa = New Winlucy.Dialogs.WinlucyRichiediStringa(label, s)
        richiestaStringa.ShowDialog()

        s = richiestaStringa.Value

        If richiestaStringa.DialogResult = DialogResult.Cancel Then
            richTest.sLabel = Common.gsMsg_Annullare
            richTest.escape = False
            richTest.ShowDialog()
            If richTest.sResult = Common.gsMsg_Si Then
                Return False
            End If
        End If

        If s = "" Then
            msg.sLabel = Common.gsMsg_DatoObbligat
            msg.ShowDialog()
            Return RequireString(label, s)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same flow as RequireString, but the input dialog is told which kind of input to expect (tax
    ''' code, digits, e-mail), passed on unchanged through each retry.
    ''' </summary>
    Private Function RequireInput(ByVal label As String, ByRef s As String, ByVal type As Winlucy.Dialogs.WinlucyRichiediStringa.InputType) As Boolean

        Dim richTest As SiNo = New SiNo
        Dim msg As Messaggio = New Messaggio
        Dim richiestaStringa As Winlucy.Dialogs.WinlucyRichiediStringa = New Winlucy.Dialogs.WinlucyRichiediStringa(label, s, type)
        richiestaStringa.ShowDialog()

        s = richiestaStringa.Value

        If richiestaStringa.DialogResult = DialogResult.Cancel Then
            richTest.sLabel = Common.gsMsg_Annullare
            richTest.escape = False
            richTest.ShowDialog()
            If richTest.sResult = Common.gsMsg_Si Then
                Return False
            End If
        End If

        If s = "" Then
            msg.sLabel = Common.gsMsg_DatoObbligat
            msg.ShowDialog()
            Return RequireInput(label, s, type)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Offers a fixed list of disability types and writes the chosen one to s. Escape asks whether
    ''' to abort; confirming returns False. Declining runs the selection again, writing into res by
    ''' reference, so the value chosen in the retry is the one copied to s.
    ''' </summary>
    Private Function RequireDisabilita(ByRef s As String) As Boolean

        Dim richTest As SiNo = New SiNo
        Dim listaDisabilita As New ArrayList

        listaDisabilita.Add("Non vedente")
        listaDisabilita.Add("Sordocieco")
        listaDisabilita.Add("Ipovedente")
        listaDisabilita.Add("Dislessico")
        listaDisabilita.Add("Paraplegico")
        listaDisabilita.Add("Anziano")
        listaDisabilita.Add("Difficoltà varie")

        Dim selezione As New SelezionaStringaInLista
        selezione.sLabel = "Seleziona disabilità: "

        Dim i = 0

        For Each disabilita As String In listaDisabilita
            s = disabilita
            ReDim Preserve selezione.stringhe(i)
            selezione.stringhe(i) = s
            i = i + 1
        Next

        selezione.ShowDialog()
        Dim res As String = selezione.sResult

        If selezione.escape Then
            richTest.sLabel = Common.gsMsg_Annullare
            richTest.escape = False
            richTest.ShowDialog()
            If richTest.sResult = Common.gsMsg_Si Then
                Return False
            End If

            RequireDisabilita(res)
        End If

        s = res

        Return True

    End Function

    ''' <summary>
    ''' Shows the privacy notice and asks for acceptance, with Yes as the default. Escape asks
    ''' whether to abort: Yes returns at once, No starts the notice again. Any answer other than Yes
    ''' shows the "mandatory" message and repeats the whole notice, so leaving normally requires
    ''' accepting or confirming the abort.
    ''' </summary>
    Private Sub ShowInformativa()
        Dim informativa As New VisualizzaTesto
        informativa.bLetturaAutomatica = Common.gbAutoReadMode
        informativa.sRisorsaDaVisualizzare = Common.gsMsg_Privacy2
        informativa.ShowDialog()

        Dim answ As New SiNo
        answ.sLabel = Common.gsMsg_AccettareABCD
        answ.defaultOption = True
        answ.escape = False
        answ.ShowDialog()

        If answ.escape Then
            answ.sLabel = Common.gsMsg_Annullare
            answ.escape = False
            answ.ShowDialog()
            If answ.sResult = Common.gsMsg_Si Then
                Return
            Else
                ShowInformativa()
            End If
        End If

        If answ.sResult <> Common.gsMsg_Si Then
            Dim m As New Messaggio
            m.sLabel = Common.gsMsg_SiObbligatorio

            m.ShowDialog()

            ShowInformativa()

        End If

    End Sub

    ''' <summary>
    ''' Shows a read-only summary of the buyer's data and the item. The layout with separate
    ''' shipping lines is used only when all four shipping fields are filled;
    ''' RichiestaDatiPersonaPerOrdineAGarrovel empties them when shipping goes to the residence.
    ''' Escape asks whether to abort; any answer but Yes shows the summary again. Nothing is
    ''' returned, and RequireConferma makes the actual decision.
    ''' </summary>
    Private Sub ShowRiepilogo(ByVal s As SpeditionAddress, ByVal p As DATI_PERSONA_RICHIEDENTE_SERVIZIO, ByVal articolo As String, ByVal prezzo As String)

        Dim selezione As New SelezionaStringaInLista
        Dim sNo As New SiNo
        selezione.sLabel = Common.gsMsg_Riepilogo

        If s.Indirizzo <> "" AndAlso s.Comune <> "" AndAlso s.Cap <> "" AndAlso s.Provincia <> "" Then


            ReDim Preserve selezione.stringhe(17)

            selezione.stringhe(0) = "Nome: " + p.sNome
            selezione.stringhe(1) = "Cognome: " + p.sCognome
            selezione.stringhe(2) = "Indirizzo residenza: " + p.sIndirizzoResidenza
            selezione.stringhe(3) = "Indirizzo spedizione:" + s.Indirizzo
            selezione.stringhe(4) = "Comune residenza: " + p.sComuneResidenza
            selezione.stringhe(5) = "Comune spedizione: " + s.Comune
            selezione.stringhe(6) = "Cap residenza: " + p.sCapResidenza
            selezione.stringhe(7) = "Cap spedizione: " + s.Cap
            selezione.stringhe(8) = "Provincia residenza: " + p.sProvinciaResidenza
            selezione.stringhe(9) = "Provincia spedizione: " + s.Provincia
            selezione.stringhe(10) = "Codice fiscale: " + p.sCodiceFiscale
            selezione.stringhe(11) = "Telefono: " + p.sTelefono
            selezione.stringhe(12) = "Tipo disabilita: " + p.sTipoDisabilita
            selezione.stringhe(13) = "E-mail: " + p.sEmailServiziWL
            selezione.stringhe(14) = "Note: " + p.sNote
            selezione.stringhe(15) = "Ordina: " + articolo
            selezione.stringhe(16) = "Al prezzo di: " + prezzo + " euro"

            selezione.ShowDialog()

        Else

            ReDim Preserve selezione.stringhe(13)

            selezione.stringhe(0) = "Nome: " + p.sNome
            selezione.stringhe(1) = "Cognome: " + p.sCognome
            selezione.stringhe(2) = "Indirizzo residenza: " + p.sIndirizzoResidenza
            selezione.stringhe(3) = "Comune residenza: " + p.sComuneResidenza
            selezione.stringhe(4) = "Cap residenza: " + p.sCapResidenza
            selezione.stringhe(5) = "Provincia residenza: " + p.sProvinciaResidenza
            selezione.stringhe(6) = "Codice fiscale: " + p.sCodiceFiscale
            selezione.stringhe(7) = "Telefono: " + p.sTelefono
            selezione.stringhe(8) = "Tipo disabilita:" + p.sTipoDisabilita
            selezione.stringhe(9) = "E-mail: " + p.sEmailServiziWL
            selezione.stringhe(10) = "Note: " + p.sNote
            selezione.stringhe(11) = "Ordina: " + articolo
            selezione.stringhe(12) = "Al prezzo di: " + prezzo + " euro"

            selezione.ShowDialog()

        End If

        If selezione.escape Then
            sNo.sLabel = Common.gsMsg_Annullare
            sNo.ShowDialog()
            sNo.escape = False
            If sNo.sResult <> Common.gsMsg_Si Then
                ShowRiepilogo(s, p, articolo, prezzo)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks for final confirmation with Yes as the default and returns True only for Yes. Escape
    ''' asks whether to abort: Yes returns False, anything else asks for confirmation again through
    ''' recursion.
    ''' </summary>
    Private Function RequireConferma() As Boolean

        Dim confermaRisposta As New SiNo
        confermaRisposta.sLabel = Common.gsMsg_ConfermareRich
        confermaRisposta.defaultOption = True
        confermaRisposta.escape = False
        confermaRisposta.ShowDialog()

        If confermaRisposta.escape Then
            confermaRisposta.sLabel = Common.gsMsg_Annullare
            confermaRisposta.ShowDialog()
            confermaRisposta.escape = False
            If confermaRisposta.sResult <> Common.gsMsg_Si Then
                Return RequireConferma()
            Else : Return False
            End If
        End If

        If confermaRisposta.sResult = Common.gsMsg_Si Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Collects the buyer's data through a fixed chain of prompts, each run only if the previous
    ''' one succeeded: residence, optional shipping address, tax code, phone, disability, e-mail,
    ''' notes, then privacy notice, summary and confirmation. Any abort makes a nested If fail, and
    ''' execution reaches the end of the function without a Return, which in Visual Basic yields
    ''' False.
    ''' </summary>
    Private Function RichiestaDatiPersonaPerOrdineAGarrovel(ByRef p As DATI_PERSONA_RICHIEDENTE_SERVIZIO, ByRef s As SpeditionAddress, ByVal sArticolo As String, ByVal sPrezzo As String) As Boolean

        If RequireString("Nome: ", p.sNome) Then
            If RequireString("Cognome: ", p.sCognome) Then

                If RequireString("Indirizzo residenza: ", p.sIndirizzoResidenza) Then
                    If RequireString("Codice avviamento postale residenza: ", p.sCapResidenza) Then
                        If RequireString("Comune residenza: ", p.sComuneResidenza) Then
                            If RequireString("Provincia residenza: ", p.sProvinciaResidenza) Then
                                Dim spedIndirizzoResidenza As New SiNo
                                spedIndirizzoResidenza.sLabel = "Spedire all'indirizzo di residenza?"
                                spedIndirizzoResidenza.escape = False
                                spedIndirizzoResidenza.ShowDialog()
                                ' Only an explicit No asks for a separate shipping address; any
                                ' other answer ships to the residence.
                                If spedIndirizzoResidenza.sResult = Common.gsMsg_No Then
                                    If RequireString("Indirizzo spedizione: ", s.Indirizzo) Then
                                        If RequireString("Codice avviamento postale spedizione: ", s.Cap) Then
                                            If RequireString("Comune spedizione: ", s.Comune) Then
                                                If RequireString("Provincia spedizione: ", s.Provincia) Then
                                                    If RequireInput(Common.gsMsg_CodFisc, p.sCodiceFiscale, Winlucy.Dialogs.WinlucyRichiediStringa.InputType.CodiceFiscale) Then
                                                        If RequireInput(Common.gsMsg_Telefono, p.sTelefono, Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Numeri) Then
                                                            If RequireDisabilita(p.sTipoDisabilita) Then
                                                                If RequireInput(Common.gsMsg_InserisciEmail, p.sEmailServiziWL, Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Email) Then
                                                                    If RequireString("Note: ", p.sNote) Then
                                                                        Dim lettura As New Messaggio
                                                                        lettura.sLabel = Common.gsMsg_LeggerePrivacy
                                                                        lettura.ShowDialog()
                                                                        ShowInformativa()
                                                                        ShowRiepilogo(s, p, sArticolo, sPrezzo)
                                                                        If RequireConferma() Then
                                                                            Return True
                                                                        Else
                                                                            Return False
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Clearing all four shipping fields is the signal used by
                                    ' ShowRiepilogo and SendOrder, which include a shipping
                                    ' section only when all four are filled.
                                    s.Indirizzo = ""
                                    s.Cap = ""
                                    s.Comune = ""
                                    s.Provincia = ""
                                    If RequireInput(Common.gsMsg_CodFisc, p.sCodiceFiscale, Winlucy.Dialogs.WinlucyRichiediStringa.InputType.CodiceFiscale) Then
                                        If RequireInput(Common.gsMsg_Telefono, p.sTelefono, Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Numeri) Then
                                            If RequireDisabilita(p.sTipoDisabilita) Then
                                                If RequireInput(Common.gsMsg_InserisciEmail, p.sEmailServiziWL, Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Email) Then
                                                    If RequireString("Note: ", p.sNote) Then
                                                        Dim lettura As New Messaggio
                                                        lettura.sLabel = Common.gsMsg_LeggerePrivacy
                                                        lettura.ShowDialog()
                                                        ShowInformativa()
                                                        ShowRiepilogo(s, p, sArticolo, sPrezzo)
                                                        If RequireConferma() Then
                                                            Return True
                                                        Else
                                                            Return False
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            End If

        End If


    End Function

    ''' <summary>
    ''' Builds a plain-text order body from the buyer's data and sends it by SMTP with SSL, using
    ''' the server and port from the application settings. Returns True after a successful send and
    ''' False, after showing the error text, if building the message or sending it throws. The
    ''' caller shows its own result message afterwards.
    ''' </summary>
    Private Function SendOrder(ByRef s As SpeditionAddress, ByRef p As DATI_PERSONA_RICHIEDENTE_SERVIZIO, ByVal articolo As String, ByVal prezzo As String) As Boolean

        Dim sOggetto As String = "Richiesta ordine da Winlucy"
        Dim entry As String = ""
        Dim m As New Messaggio

        ' Same four-field test as ShowRiepilogo: with a full shipping address both addresses are
        ' listed, otherwise only the residence is listed, followed by a line saying it is also the
        ' shipping address.
        If s.Indirizzo <> "" AndAlso s.Comune <> "" AndAlso s.Cap <> "" AndAlso s.Provincia <> "" Then

            entry = entry + "Dati utente: " + vbCrLf + vbCrLf
            entry = entry + "Nome: " + p.sNome + vbCrLf + vbCrLf
            entry = entry + "Cognome: " + p.sCognome + vbCrLf + vbCrLf
            entry = entry + "Indirizzo residenza: " + p.sIndirizzoResidenza + vbCrLf + vbCrLf
            entry = entry + "Indirizzo spedizione: " + s.Indirizzo + vbCrLf + vbCrLf
            entry = entry + "Comune residenza: " + p.sComuneResidenza + vbCrLf + vbCrLf
            entry = entry + "Comune spedizione: " + s.Comune + vbCrLf + vbCrLf
            entry = entry + "Cap residenza: " + p.sCapResidenza + vbCrLf + vbCrLf
            entry = entry + "Cap spedizione: " + s.Cap + vbCrLf + vbCrLf
            entry = entry + "Provincia residenza: " + p.sProvinciaResidenza + vbCrLf + vbCrLf
            entry = entry + "Provincia spedizione: " + s.Provincia + vbCrLf + vbCrLf
            entry = entry + "Codice fiscale: " + p.sCodiceFiscale + vbCrLf + vbCrLf
            entry = entry + "Telefono: " + p.sTelefono + vbCrLf + vbCrLf
            entry = entry + "Tipo disabilita: " + p.sTipoDisabilita + vbCrLf + vbCrLf
            entry = entry + "E-mail: " + p.sEmailServiziWL + vbCrLf + vbCrLf


        Else

            'Prepara corpo della mail
            entry = entry + "Dati utente: " + vbCrLf + vbCrLf
            entry = entry + "Nome: " + p.sNome + vbCrLf + vbCrLf
            entry = entry + "Cognome: " + p.sCognome + vbCrLf + vbCrLf
            entry = entry + "Indirizzo residenza: " + p.sIndirizzoResidenza + vbCrLf + vbCrLf
            entry = entry + "Comune residenza: " + p.sComuneResidenza + vbCrLf + vbCrLf
            entry = entry + "Cap residenza: " + p.sCapResidenza + vbCrLf + vbCrLf
            entry = entry + "Provincia residenza: " + p.sProvinciaResidenza + vbCrLf + vbCrLf
            entry = entry + "Codice fiscale: " + p.sCodiceFiscale + vbCrLf + vbCrLf
            entry = entry + "Telefono: " + p.sTelefono + vbCrLf + vbCrLf
            entry = entry + "Tipo disabilita: " + p.sTipoDisabilita + vbCrLf + vbCrLf
            entry = entry + "E-mail: " + p.sEmailServiziWL + vbCrLf + vbCrLf

            entry = entry + "I dati di residenza coincidono con quelli di spedizione!" + vbCrLf + vbCrLf

        End If

        ' Notes are added only when the buyer entered any.
        If p.sNote <> "" Then

            'Prepara corpo della mail
            entry = entry + "Note: " + p.sNote + vbCrLf + vbCrLf

        End If

        entry = entry + "Richiede: " + articolo + " al prezzo di: " + prezzo + " €" + vbCrLf


        Try

            Dim myNoteAccount As New EMAIL_ACCOUNT

            myNoteAccount.UserName = "negozio@vetrina.example"
            myNoteAccount.Password = "<SMTP_PASSWORD>"
            myNoteAccount.NomeCompleto = "Garrovel"
            Dim mail As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage()

            myNoteAccount.sServerSmtp = My.Settings.ServerSmtpVetrina
            myNoteAccount.bEnableSSLSmtp = True

            myNoteAccount.iPortaSmtp = My.Settings.PortaSmtpVetrina

            mail.IsBodyHtml = False
            mail.From = New System.Net.Mail.MailAddress(myNoteAccount.UserName)


            With mail

                .To.Add("ordini@rivenditore.example")
                .Subject = sOggetto
                .Body = entry

            End With
            Dim smtp As System.Net.Mail.SmtpClient = New System.Net.Mail.SmtpClient()
            smtp.Host = myNoteAccount.sServerSmtp
            smtp.Port = myNoteAccount.iPortaSmtp
            smtp.Credentials = New Net.NetworkCredential(myNoteAccount.UserName, myNoteAccount.Password)
            smtp.EnableSsl = myNoteAccount.bEnableSSLSmtp

            ' Announces that the request is being sent before the call to Send, which blocks until
            ' the SMTP exchange completes or fails.
            Common.MessaggioBS(Common.gsMsg_InvioRichInCorso, False)
            smtp.Send(mail)


            m.sLabel = Common.gsMsg_RichOk
            m.ShowDialog()

            Return True

        Catch ex As Exception

            ' The exception text is appended to the generic error message so the cause is visible
            ' to the user.
            m.sLabel = Common.gsMsg_ErroreRich + ex.Message
            m.ShowDialog()
            Return False

        End Try


    End Function

End Class
