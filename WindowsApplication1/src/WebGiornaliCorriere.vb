' Loads web pages in a WebBrowser control, reduces them to plain text and shows that text in the
' read-only rich text box WebText, where keys drive speech and Braille output. Load, the menu and
' the link choices set indirizzoNavigazione and tipoDownload, then start BackgroundWorker1. DoWork
' marshals Naviga onto the UI thread and waits until DocumentCompleted sets caricamentoCompletato,
' while ProgressChanged shows progress through ChangeTexts. DownloadComplete then picks the
' extractor by tipoDownload: 0 for headings, 1 for an article body, 2 for a generic page. The
' flags primaPagina and dentroArticolo decide which main-menu entries appear, and the autoRead
' fields link Common's reading routines to UpdatePositionDuringAutoRead.
Imports System.Security
Imports System.Security.Permissions
Imports System.IO.File
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports WindowsApplication1.Winlucy.GUI

Public Class WebGiornaliCorriere
    Inherits WinlucyForm

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub
    ''' <summary>
    ''' Moves the caret to column numCR of the current screen line, where numCR is 1-based. For
    ''' example, a line that starts at index 120 and has 10 characters accepts numCR 1 to 10, which
    ''' gives indexes 120 to 129. Any other value is ignored. On a move, the line goes to Braille
    ''' with the cursor at numCR - 1, and speech gets the text from the new caret onward.
    ''' </summary>
    Public Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)
        Dim iFirstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iFirstCharIndexOfCurrentLine)
        Dim iPosCR As Integer = iFirstCharIndexOfCurrentLine + numCR - 1
        Dim sTestoRiga As String = ""
        Dim iPositionCursor As Integer = 0
        Dim iStartBold As Integer = -1
        Dim iEndBold As Integer = -1
        Dim iLastCharIndex As Integer
        ' Fills sTestoRiga with the text of the line as it appears on screen. The length of
        ' sTestoRiga is the bound for the range check below.
        getCurrentTesto1RowAtScreen(WebText, iFirstCharIndexOfCurrentLine, iCurrentVideoLine, _
                   sTestoRiga, iPositionCursor, iStartBold, iEndBold)
        iLastCharIndex = iFirstCharIndexOfCurrentLine + sTestoRiga.Length - 1
        If iPosCR >= iFirstCharIndexOfCurrentLine And iPosCR <= iLastCharIndex Then
            WebText.SelectionStart = iFirstCharIndexOfCurrentLine + numCR - 1
            WebText.DeselectAll()
            BrailleOutString(sTestoRiga, Len(sTestoRiga), True, numCR - 1, -1, -1)
            Speech.SayCar(WebText.Text.Substring(WebText.SelectionStart))
        End If
    End Sub
    ''' <summary>
    ''' Selects the word under column numCR of the current line and announces it. It uses the same
    ''' 1-based range check as OnCRMoveCursorRtbReadOnly.
    ''' </summary>
    Public Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)
        Dim iFirstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iFirstCharIndexOfCurrentLine)
        Dim iPosCR As Integer = iFirstCharIndexOfCurrentLine + numCR - 1
        Dim sTestoRiga As String = ""
        Dim iPositionCursor As Integer = 0
        Dim iStartBold As Integer = -1
        Dim iEndBold As Integer = -1
        Dim iLastCharIndex As Integer
        getCurrentTesto1RowAtScreen(WebText, iFirstCharIndexOfCurrentLine, iCurrentVideoLine, _
                   sTestoRiga, iPositionCursor, iStartBold, iEndBold)
        iLastCharIndex = iFirstCharIndexOfCurrentLine + sTestoRiga.Length - 1
        Dim iInizioParola As Integer
        Dim iFineParola As Integer
        If iPosCR >= iFirstCharIndexOfCurrentLine And iPosCR <= iLastCharIndex Then
            WebText.SelectionStart = iFirstCharIndexOfCurrentLine + numCR - 1
            Dim sParola As String = ""
            ' Fills iInizioParola and iFineParola as inclusive indexes, so the selection length is
            ' end - start + 1. For example, 130 and 134 select 5 characters. When the end is less
            ' than the start, no word was found and nothing further happens.
            Common.GetParolaAlCursoreFromRTB(WebText, sParola, iInizioParola, iFineParola)
            If iFineParola >= iInizioParola Then
                WebText.DeselectAll()
                WebText.Select(iInizioParola, iFineParola - iInizioParola + 1)
                ' The Braille cursor goes at the end of the word, and the word is marked as the
                ' bold range. Both positions are made relative to the line start by subtracting
                ' iFirstCharIndexOfCurrentLine.
                BrailleOutString(sTestoRiga, Len(sTestoRiga), True, iFineParola - iFirstCharIndexOfCurrentLine, _
                                 iInizioParola - iFirstCharIndexOfCurrentLine, iFineParola - iFirstCharIndexOfCurrentLine)
                sSelectedText = WebText.SelectedText.ToString()
                ' Speaks only when the selection differs from the last one announced, so a
                ' repeated double click on the same word stays silent.
                If (sSelectedText <> sSelectedTextOld) Then
                    sSelectedTextOld = sSelectedText
                    If (sSelectedText <> "") Then
                        SayString(sSelectedText + gsMsg_SpazioSelezionato, 1)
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
    ''' Applies the display colours, font and wrap width, then starts the first download. It uses
    ''' the same state as the "back to first page" menu entry: the home address with tipoDownload 0,
    ''' so the headings extractor runs when the page completes.
    ''' </summary>
    Private Sub WebCorriere_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ForeColor = giColoreTesto
        BackColor = giColoreSfondo
        WebText.ForeColor = giColoreTesto
        WebText.BackColor = giColoreSfondo
        WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
        WebText.RightMargin = giAvailableWndWidth
        primaPagina = True
        dentroArticolo = False
        indirizzoNavigazione = indirizzoHomeCorriere
        tipoDownload = 0
        BackgroundWorker1.RunWorkerAsync()
    End Sub
    Public Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub
    Public Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function
    ''' <summary>
    ''' Gets Latin-1 bytes for s, converts them to UTF-8 bytes and decodes those bytes as UTF-8.
    ''' Characters with no ISO-8859-1 code are replaced by the encoder's fallback before the
    ''' conversion.
    ''' </summary>
    Private Function ConvertStringLatin1toUTF8(ByVal s As String) As String
        Dim latin As Encoding = Encoding.GetEncoding("ISO-8859-1")
        Dim utf8 As Encoding = Encoding.UTF8

        Dim latinBytes() As Byte = latin.GetBytes(s)
        Dim utf8Bytes() As Byte = Encoding.Convert(latin, utf8, latinBytes)

        Return utf8.GetString(utf8Bytes)
    End Function

    ''' <summary>
    ''' These hold the browser and extracted text of the last load that completed. DownloadComplete
    ''' restores them when a download is cancelled or fails.
    ''' </summary>
    Private wbsaved As WebBrowser = Nothing
    Private sbodysaved As String = ""
    Private titoliPrimaPagina As String = ""
    Private iframe_counter As Integer = 1
    Private isLazyMan As Boolean = True
    ''' <summary>
    ''' Set to True by DownloadComplete when a download ends as cancelled.
    ''' </summary>
    Public cancelDownloading As Boolean = False
    ''' <summary>
    ''' The last progress percentage that triggered the spoken "download in progress" message. It
    ''' starts at -1, so the first progress value is always announced.
    ''' </summary>
    Private oldPercent As Long = -1
    ''' <summary>
    ''' A cached progress font, rebuilt only when giCharSize has changed since it was created.
    ''' </summary>
    Private fontAvanzamento As Font = Nothing
    Private sBody As String = ""
    Private indirizzoNavigazione As String = ""
    ''' <summary>
    ''' Chooses the extractor in DownloadComplete: 0 is headings, 1 is an article, and any other
    ''' value (the menu uses 2) is a generic page.
    ''' </summary>
    Private tipoDownload As Integer = 0
    ''' <summary>
    ''' This address is also put in front of relative article paths by GetHRefFromInnerHtml.
    ''' </summary>
    Private indirizzoHomeCorriere = "http://www.corriere.it"
    ''' <summary>
    ''' When True, the "read article" entry is left out of the main menu.
    ''' </summary>
    Private dentroArticolo As Boolean = False
    ''' <summary>
    ''' When True, the "back to first page" entry is left out of the main menu.
    ''' </summary>
    Private primaPagina As Boolean = False
    Private iCurrentVideoLine As Integer = 0
    ''' <summary>
    ''' The last screen line already handled. KeyUp and autoread compare it with iCurrentVideoLine,
    ''' so a line is spoken or brailled only once per change.
    ''' </summary>
    Private iCurrentVideoLineOld As Integer = 0
    Private sSelectedText As String = ""
    Private sSelectedTextOld As String = ""
    Private sNomeFileCorrente As String = ""
    Private bFileModificato As Boolean = False
    ''' <summary>
    ''' Selection marks set through the Modifica submenu. The second mark selects from the first
    ''' mark up to the caret.
    ''' </summary>
    Private inizioSelezione As Integer = 0
    Private fineSelezione As Integer = 0
    Private stringaRicerca As String = ""
    Public Delegate Sub DownloadCompleteSafe(ByVal cancelled As Boolean)
    Public Delegate Sub ChangeTextsSafe(ByVal percent As Long)
    ''' <summary>
    ''' Set only by DocumentCompleted for the top-level document and cleared at the start of each
    ''' DoWork. It gates the polling loop, heading extraction, progress display and the Escape
    ''' prompt.
    ''' </summary>
    Private caricamentoCompletato As Boolean = False
    Private statoForm As New FormState
    ''' <summary>
    ''' The autoread flag and the bounds of the text being read. They are passed to Common's reading
    ''' routines and read back by UpdatePositionDuringAutoRead.
    ''' </summary>
    Private autoReadMode As Boolean = False
    Private autoReadStartPosition As Integer = 0
    Private autoReadEndPosition As Integer = 0
    ''' <summary>
    ''' Sends the caret's current screen line to Braille, with the cursor and bold range made
    ''' relative to the line start, then speaks the whole line. DownloadComplete calls it when
    ''' autoread is off.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()
        Dim iFirstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iFirstCharIndexOfCurrentLine)
        Dim sTestoRiga As String = ""
        Dim iPositionCursor As Integer = 0
        Dim iStartBold As Integer = -1
        Dim iEndBold As Integer = -1
        getCurrentTesto1RowAtScreen(WebText, iFirstCharIndexOfCurrentLine, iCurrentVideoLine, _
                   sTestoRiga, iPositionCursor, iStartBold, iEndBold)
        BrailleOutString(sTestoRiga, Len(sTestoRiga), True, iPositionCursor, _
                            iStartBold - iFirstCharIndexOfCurrentLine, iEndBold - iFirstCharIndexOfCurrentLine)
        SayString(sTestoRiga, 1)
    End Sub
    ''' <summary>
    ''' Returns "" until the page has finished loading. Otherwise it builds a heading list: a fixed
    ''' title line, then every h1, then every h2, then every h3, each followed by a blank line and
    ''' with one extra line break after each level. For example, two h1 texts A and B give A, blank,
    ''' B, blank, blank before any h2. The result is also left in sBody.
    ''' </summary>
    Public Function ExtractHeadersFromCorrierePage() As String
        If caricamentoCompletato = False Then Return ""
        sBody = "Corriere della Sera" & ControlChars.NewLine & ControlChars.NewLine
        Dim i As Integer
        For i = 1 To 3
            Dim st As String = "h" & Convert.ToString(i, 10)
            Dim collection As HtmlElementCollection = WebBrowser1.Document.GetElementsByTagName(st)

            Dim element As HtmlElement
            For Each element In collection
                If Not element.InnerText Is Nothing Then
                    sBody = sBody & element.InnerText & ControlChars.NewLine & ControlChars.NewLine
                End If
            Next element
            sBody = sBody & ControlChars.NewLine
        Next i
        Return sBody
    End Function

    ''' <summary>
    ''' Reads the raw document stream as ISO-8859-1 and flattens whitespace runs to single spaces.
    ''' It then keeps only the part from the article div up to the author span (or, failing that,
    ''' the date span). Line breaks are rebuilt before block tags, and all remaining tags are
    ''' removed.
    ''' </summary>
    Public Function ExtractArticleFromCorrierePage() As String

        Dim streamReader As New IO.StreamReader(WebBrowser1.DocumentStream, Encoding.GetEncoding("ISO-8859-1"))

        sBody = streamReader.ReadToEnd()
        sBody = sBody.Replace("\n", " ")
        sBody = sBody.Replace("\t", " ")
        ' Every real line break becomes a space here. The only line breaks in the result are the
        ' ones inserted below before p, br, h1 to h5 and li tags.
        sBody = System.Text.RegularExpressions.Regex.Replace(sBody, "\s+", " ")

        ' InStr is 1-based and case-insensitive with vbTextCompare, and returns 0 when the marker
        ' is missing. A hit at position 1 gives Substring(0), which keeps the whole text. If the
        ' marker is missing, the text is left uncut.
        Dim nStartPosition As Integer = InStr(sBody, "<div class=" & Chr(34) & "article", vbTextCompare)
        If nStartPosition > 0 Then
            sBody = sBody.Substring(nStartPosition - 1)
        End If
        Dim nEndPosition As Integer

        ' Cuts the text before the first author span. Only when that span is missing is the
        ' date_modification span tried. If neither is found, the text runs to the end of the
        ' document.
        nEndPosition = InStr(sBody, "<span class=" & Chr(34) & "author" & Chr(34) & ">", vbTextCompare)
        If nEndPosition > 0 Then
            sBody = sBody.Substring(0, nEndPosition - 1)
        Else
            nEndPosition = InStr(sBody, "<span class=" & Chr(34) & "date_modification" & Chr(34) & ">", vbTextCompare)
            If nEndPosition > 0 Then
                sBody = sBody.Substring(0, nEndPosition - 1)
            End If

        End If

        ' Lazy, single-line patterns remove each block from its opening tag to the nearest closing
        ' tag, contents included. This runs before the general tag strip, so text inside these
        ' elements never reaches the output.
        sBody = Regex.Replace(sBody, "<span.*?</span>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        sBody = Regex.Replace(sBody, "<SPAN.*?</SPAN>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)

        sBody = Regex.Replace(sBody, "<head.*?</head>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        sBody = Regex.Replace(sBody, "<HEAD.*?</HEAD>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)

        sBody = Regex.Replace(sBody, "<form.*?</form>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        sBody = Regex.Replace(sBody, "<FORM.*?</FORM>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)

        sBody = Regex.Replace(sBody, "<input.*?</input>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        sBody = Regex.Replace(sBody, "<INPUT.*?</INPUT>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)

        sBody = Regex.Replace(sBody, "<script.*?</script>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        sBody = Regex.Replace(sBody, "<SCRIPT.*?</SCRIPT>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)

        sBody = Regex.Replace(sBody, "<style.*?</style>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        sBody = Regex.Replace(sBody, "<STYLE.*?</STYLE>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)


        sBody = ConvertOldWords(sBody)
        ' String.Replace is case-sensitive, so only the lowercase, attribute-free forms of these
        ' tags get a line break in front of them.
        sBody = sBody.Replace("<p>", ControlChars.NewLine & "<p>")
        sBody = sBody.Replace("<br>", ControlChars.NewLine & "<br>")
        sBody = sBody.Replace("<h1>", ControlChars.NewLine & "<h1>")
        sBody = sBody.Replace("<h2>", ControlChars.NewLine & "<h2>")
        sBody = sBody.Replace("<h3>", ControlChars.NewLine & "<h3>")
        sBody = sBody.Replace("<h4>", ControlChars.NewLine & "<h4>")
        sBody = sBody.Replace("<h5>", ControlChars.NewLine & "<h5>")
        sBody = sBody.Replace("<li>", ControlChars.NewLine & "<li>")

        ' Removes every remaining tag by the shortest match from < to >. VB's Trim removes only
        ' spaces, which is why a leading line break is checked separately below.
        sBody = Trim(Regex.Replace(sBody, "<(.|\n)+?>", ""))

        ' Drops the first two characters when they are the CRLF inserted before the first block
        ' tag. A text of two characters or fewer is returned as it is.
        If sBody.Length > 2 Then
            If sBody.Substring(0, 2) = ControlChars.NewLine Then
                sBody = sBody.Substring(2)
            End If
        End If

        Return sBody
    End Function
    ''' <summary>
    ''' Uses the same pipeline as ExtractArticleFromCorrierePage, but without the article-start or
    ''' author cut and without removing a leading line break. The whole document body is therefore
    ''' kept.
    ''' </summary>
    Public Function ExtractFromGenericPage() As String

        Dim streamReader As New IO.StreamReader(WebBrowser1.DocumentStream, Encoding.GetEncoding("ISO-8859-1"))

        sBody = streamReader.ReadToEnd()
        sBody = sBody.Replace("\n", " ")
        sBody = sBody.Replace("\t", " ")
        sBody = System.Text.RegularExpressions.Regex.Replace(sBody, "\s+", " ")

        sBody = Regex.Replace(sBody, "<span.*?</span>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        sBody = Regex.Replace(sBody, "<SPAN.*?</SPAN>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)

        sBody = Regex.Replace(sBody, "<head.*?</head>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        sBody = Regex.Replace(sBody, "<HEAD.*?</HEAD>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)

        sBody = Regex.Replace(sBody, "<form.*?</form>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        sBody = Regex.Replace(sBody, "<FORM.*?</FORM>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)

        sBody = Regex.Replace(sBody, "<input.*?</input>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        sBody = Regex.Replace(sBody, "<INPUT.*?</INPUT>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)

        sBody = Regex.Replace(sBody, "<script.*?</script>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        sBody = Regex.Replace(sBody, "<SCRIPT.*?</SCRIPT>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)

        sBody = Regex.Replace(sBody, "<style.*?</style>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        sBody = Regex.Replace(sBody, "<STYLE.*?</STYLE>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)

        sBody = ConvertOldWords(sBody)
        sBody = sBody.Replace("<p>", ControlChars.NewLine & "<p>")
        sBody = sBody.Replace("<br>", ControlChars.NewLine & "<br>")
        sBody = sBody.Replace("<h1>", ControlChars.NewLine & "<h1>")
        sBody = sBody.Replace("<h2>", ControlChars.NewLine & "<h2>")
        sBody = sBody.Replace("<h3>", ControlChars.NewLine & "<h3>")
        sBody = sBody.Replace("<h4>", ControlChars.NewLine & "<h4>")
        sBody = sBody.Replace("<h5>", ControlChars.NewLine & "<h5>")
        sBody = sBody.Replace("<li>", ControlChars.NewLine & "<li>")

        sBody = Trim(Regex.Replace(sBody, "<(.|\n)+?>", ""))

        Return sBody
    End Function
    ''' <summary>
    ''' Handles function keys and the Menu key before normal key processing. Navigation and reading
    ''' keys first stop any autoread in progress, but the volume and speed keys leave it running and
    ''' speak the new value.
    ''' </summary>
    Private Sub WebText_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles WebText.PreviewKeyDown
        Dim i, j As Integer
        i = 0

        Select Case e.KeyCode
            Case Keys.F2
                StopAutoRead()
                Common.Trova(WebText, stringaRicerca)
                Return

            Case Keys.F3
                StopAutoRead()
                Common.TrovaSuccessivo(WebText, stringaRicerca)
                Return

            Case Keys.F5
                StopAutoRead()
                ' These calls pump pending window messages so that the work queued by StopAutoRead
                ' is handled before Common starts the new reading. The same pattern appears
                ' wherever a reading starts.
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                Common.LeggiDalCursoreAllaFine(Me, WebText, 1, Me.autoReadMode, Me.autoReadStartPosition, Me.autoReadEndPosition)
                System.Windows.Forms.Application.DoEvents()
                Return

            Case Keys.F6
                StopAutoRead()
                Common.VaiAllaFrasePrecedente(WebText)
                Return

            Case Keys.F7
                StopAutoRead()
                Common.VaiAllaFraseSuccessiva(WebText)
                Return

            Case Keys.F9
                Speech.AbbassaVolumeSintesi()
                SayString(gsMsg_Volume & " " & volumeSintesi, 0)
                Return

            Case Keys.F10
                Speech.AlzaVolumeSintesi()
                SayString(gsMsg_Volume & " " & volumeSintesi, 0)
                Return

            Case Keys.F11
                Speech.AbbassaVelocitaSintesi()
                SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)
                Return

            Case Keys.F12
                Speech.AlzaVelocitaSintesi()
                SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)
                Return

            ' Pressing Ctrl on its own only interrupts autoread.
            Case Keys.ControlKey
                StopAutoRead()
                Return

            Case Keys.Menu
                StopAutoRead()
                ' Each pass rebuilds and shows the main menu. Inside it, Return leaves the
                ' handler, Exit While ends the menu, and Continue While shows the main menu again.
                ' An inner Exit Select also reshows the main menu, because nothing follows it in
                ' the outer case.
                While True
                    ' quando premo il tasto menu faccio apparire la lista delle scelte in un listview
                    Dim scegli As SelezionaStringaInLista = New SelezionaStringaInLista
                    scegli.sLabel = gsMsg_SelezionaSpazio
                    i = 0
                    Dim de As Integer = 0
                    ' de indexes the source list and i indexes the filtered list. For example,
                    ' with 8 entries and one hidden, stringhe gets indexes 0 to 6, while de still
                    ' walks 0 to 7.
                    For Each voce As String In Elenco_Menu_Internet_Giornale
                        Dim canInclude As Boolean = True
                        If primaPagina = True And Elenco_Menu_Internet_Giornale(de) = gsMenu_TornaAllaPrimaPagina Then
                            canInclude = False
                        End If
                        If dentroArticolo = True And Elenco_Menu_Internet_Giornale(de) = gsMenu_LeggiArticolo Then
                            canInclude = False
                        End If

                        If canInclude Then
                            ReDim Preserve scegli.stringhe(i)
                            scegli.stringhe(i) = Elenco_Menu_Internet_Giornale(de)
                            i = i + 1
                        End If
                        de = de + 1
                    Next
                    scegli.ShowDialog()
                    If scegli.escape = True Then Exit While
                    Dim sScelta As String = scegli.sResult
                    Dim scegli2 As SelezionaStringaInLista = New SelezionaStringaInLista

                    Select Case sScelta
                        Case gsMenu_TornaAllaPagina
                            WebText.Focus()
                            Return
                        Case gsMenu_TornaAllaPrimaPagina
                            ' RunWorkerAsync throws InvalidOperationException while the worker is
                            ' busy, so a download already running makes the menu close without
                            ' action.
                            If BackgroundWorker1.IsBusy Then Return
                            primaPagina = True
                            dentroArticolo = False
                            indirizzoNavigazione = indirizzoHomeCorriere
                            tipoDownload = 0
                            BackgroundWorker1.RunWorkerAsync()
                            Me.Text = gsMenu_Corriere & " - " & indirizzoHomeCorriere
                            Return
                        Case gsMenu_LeggiArticolo
                            If BackgroundWorker1.IsBusy Then Return
                            Dim articoli() As String = Nothing
                            j = 0
                            Dim scegliArticolo As SelezionaStringaInLista = New SelezionaStringaInLista
                            scegliArticolo.sLabel = gsMenu_SelezionaArticolo
                            ' Builds two parallel lists from the h1 to h3 headings that contain an
                            ' extractable address: the addresses in articoli and the heading texts
                            ' in the dialog. Both use the same index j, so the chosen index from
                            ' the dialog selects the matching address.
                            For i2 = 1 To 3
                                Dim collection As HtmlElementCollection = WebBrowser1.Document.GetElementsByTagName("h" + i2.ToString)
                                Dim element As HtmlElement
                                For Each element In collection
                                    If Not element.InnerText Is Nothing AndAlso Not element.InnerHtml Is Nothing Then
                                        Dim s As String = Me.GetHRefFromInnerHtml(element.InnerHtml.ToString)
                                        If s <> "" Then
                                            ReDim Preserve articoli(j)
                                            articoli(j) = s
                                            ReDim Preserve scegliArticolo.stringhe(j)
                                            scegliArticolo.stringhe(j) = element.InnerText.ToString
                                            j = j + 1
                                        End If
                                    End If
                                Next
                            Next
                            If j > 0 Then
                                scegliArticolo.ShowDialog()
                                If scegliArticolo.escape = True Then Exit While
                                Dim indiceArticolo As String = scegliArticolo.iResult
                                If Not articoli Is Nothing Then
                                    primaPagina = False
                                    dentroArticolo = True
                                    Dim indirizzoArticolo As String = articoli(indiceArticolo)
                                    indirizzoNavigazione = indirizzoArticolo
                                    ' Article mode: the next completed page goes through
                                    ' ExtractArticleFromCorrierePage, and the "read article" entry
                                    ' is hidden from now on.
                                    tipoDownload = 1
                                    BackgroundWorker1.RunWorkerAsync()
                                    Me.Text = gsMenu_Corriere & " - " & articoli(indiceArticolo).ToString
                                End If
                            End If
                            Exit While
                        Case gsMenu_Link
                            If BackgroundWorker1.IsBusy Then Return
                            Dim links() As String = Nothing
                            ' Every link with non-null text is offered, in document order. Its
                            ' href attribute is stored at the same index as its text.
                            Dim collection As HtmlElementCollection = WebBrowser1.Document.Links
                            Dim scegliLink As SelezionaStringaInLista = New SelezionaStringaInLista
                            scegliLink.sLabel = gsMsg_SelLink
                            Dim j1 As Integer = 0

                            Dim element As HtmlElement
                            For Each element In collection
                                If Not element.InnerText Is Nothing Then
                                    ReDim Preserve links(j1)
                                    links(j1) = element.GetAttribute("href")
                                    ReDim Preserve scegliLink.stringhe(j1)
                                    scegliLink.stringhe(j1) = element.InnerText
                                    j1 = j1 + 1
                                End If
                            Next
                            If j1 > 0 Then
                                scegliLink.ShowDialog()
                                If scegliLink.escape = True Then Exit While
                                Dim i1 As String = scegliLink.sResult
                                If Not links Is Nothing Then
                                    Dim indirizzoLink As String = links(scegliLink.iResult)
                                    indirizzoNavigazione = indirizzoLink
                                    ' Generic mode: DownloadComplete clears primaPagina, while
                                    ' dentroArticolo keeps its current value.
                                    tipoDownload = 2
                                    BackgroundWorker1.RunWorkerAsync()
                                    Me.Text = gsMenu_Corriere & " - " & indirizzoLink.ToString
                                End If
                            End If
                            Exit While

                        Case gsMenu_Documento
                            scegli2.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each voce As String In Elenco_Menu_Internet_Giornale_Documento
                                ReDim Preserve scegli2.stringhe(i)
                                scegli2.stringhe(i) = Elenco_Menu_Internet_Giornale_Documento(i)
                                i = i + 1
                            Next
                            scegli2.ShowDialog()
                            ' Escape in a submenu returns to the main menu instead of closing it.
                            If scegli2.escape = True Then Continue While
                            Dim sSceltaSottomenu As String = scegli2.sResult
                            Select Case sSceltaSottomenu
                                Case gsMenu_SalvaDocumento
                                    ' For the duration of the save call, the box switches to black
                                    ' on white at size 12. Afterwards the user's colours, font
                                    ' size and wrap width are put back, and the caret returns to
                                    ' the start.
                                    WebText.SelectAll()
                                    WebText.ForeColor = System.Drawing.Color.Black
                                    WebText.BackColor = System.Drawing.Color.White
                                    WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                    WebText.DeselectAll()
                                    WebText.SelectionStart = 0
                                    ' The window title shows the saved file name when SalvaDoc
                                    ' reports success, and shows only the menu title otherwise.
                                    If Common.SalvaDoc(WebText, sNomeFileCorrente, bFileModificato, Nothing) = True Then
                                        Me.Text = gsMenu_Corriere & " - " & sNomeFileCorrente.ToString
                                    Else
                                        Me.Text = gsMenu_Corriere
                                    End If
                                    WebText.SelectAll()
                                    WebText.ForeColor = giColoreTesto
                                    WebText.BackColor = giColoreSfondo
                                    WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                                    WebText.RightMargin = giAvailableWndWidth
                                    WebText.DeselectAll()
                                    WebText.SelectionStart = 0
                                Case gsMenu_SalvaDocumentoConNome
                                    WebText.SelectAll()
                                    WebText.ForeColor = System.Drawing.Color.Black
                                    WebText.BackColor = System.Drawing.Color.White
                                    WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                    WebText.DeselectAll()
                                    WebText.SelectionStart = 0
                                    If Common.SalvaDocConNome(WebText, sNomeFileCorrente, bFileModificato, Nothing) = True Then
                                        Me.Text = gsMenu_Corriere & " - " & sNomeFileCorrente.ToString
                                    Else
                                        Me.Text = gsMenu_Corriere
                                    End If
                                    WebText.SelectAll()
                                    WebText.ForeColor = giColoreTesto
                                    WebText.BackColor = giColoreSfondo
                                    WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                                    WebText.RightMargin = giAvailableWndWidth
                                    WebText.DeselectAll()
                                    WebText.SelectionStart = 0
                                Case gsMenu_Indietro
                                    ' Any other save choice leaves the handler through the Return
                                    ' below. Indietro goes back to the main menu instead.
                                    Continue While
                            End Select
                            Return
                        Case gsMenu_Modifica
                            scegli2.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each voce As String In Elenco_Menu_Internet_Giornale_Modifica
                                ReDim Preserve scegli2.stringhe(i)
                                scegli2.stringhe(i) = Elenco_Menu_Internet_Giornale_Modifica(i)
                                i = i + 1
                            Next
                            scegli2.ShowDialog()
                            If scegli2.escape = True Then Continue While
                            Dim sSceltaSottomenu As String = scegli2.sResult
                            Select Case sSceltaSottomenu
                                Case gsMenu_InizioSelezione
                                    ' Stores the caret position as the selection start. Nothing is
                                    ' selected yet.
                                    inizioSelezione = WebText.SelectionStart
                                    Return
                                Case gsMenu_FineSelezione
                                    fineSelezione = WebText.SelectionStart
                                    ' Selects from the stored start to the caret. For example,
                                    ' marks at 40 and 55 select 15 characters starting at 40.
                                    WebText.Select(inizioSelezione, fineSelezione - inizioSelezione)
                                    Return
                                Case gsMenu_SelezionaTutto
                                    WebText.SelectAll()
                                    Return
                                Case gsMenu_Copia
                                    WebText.Copy()
                                    Return

                                Case gsMenu_Indietro
                                    Exit Select
                                ' An unrecognised result ends the menu. Indietro instead falls out
                                ' of the inner Select and shows the main menu again.
                                Case Else
                                    Exit While
                            End Select

                        Case gsMenu_Vai
                            scegli2.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each voce As String In Elenco_Menu_Internet_Giornale_Vai
                                ReDim Preserve scegli2.stringhe(i)
                                scegli2.stringhe(i) = Elenco_Menu_Internet_Giornale_Vai(i)
                                i = i + 1
                            Next
                            scegli2.ShowDialog()
                            If scegli2.escape = True Then Continue While
                            Dim sSceltaSottomenu As String = scegli2.sResult
                            Select Case sSceltaSottomenu
                                Case gsMenu_Trova
                                    Common.Trova(WebText, stringaRicerca)
                                    Return
                                Case gsMenu_TrovaSuccessivo
                                    Common.TrovaSuccessivo(WebText, stringaRicerca)
                                    Return
                                Case gsMenu_FrasePrec
                                    Common.VaiAllaFrasePrecedente(WebText)
                                    Return
                                Case gsMenu_FraseSucc
                                    Common.VaiAllaFraseSuccessiva(WebText)
                                    Return
                                Case gsMenu_ParagrafoPrec
                                    ' Paragraph and page movement take no arguments, unlike
                                    ' sentence movement, which receives WebText.
                                    Common.VaiAlParagrafoPrecedente()
                                    Return
                                Case gsMenu_ParagrafoSucc
                                    Common.VaiAlParagrafoSuccessivo()
                                    Return
                                Case gsMenu_PaginaPrec
                                    Common.VaiAllaPaginaPrecedente()
                                    Return
                                Case gsMenu_PaginaSucc
                                    Common.VaiAllaPaginaSuccessiva()
                                    Return
                                Case gsMenu_Indietro
                                    Exit Select
                                Case Else
                                    Exit While
                            End Select


                        ' The reading submenu. Only the two reading modes that start continuous
                        ' speech stop a running autoread first.
                        Case gsMenu_Leggi
                            scegli2.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each voce As String In Elenco_Menu_Internet_Giornale_Leggi
                                ReDim Preserve scegli2.stringhe(i)
                                scegli2.stringhe(i) = Elenco_Menu_Internet_Giornale_Leggi(i)
                                i = i + 1
                            Next
                            scegli2.ShowDialog()
                            If scegli2.escape = True Then Continue While
                            Dim sSceltaSottomenu As String = scegli2.sResult
                            Select Case sSceltaSottomenu


                                Case gsMenu_LeggiTestoSel
                                    Common.LeggiIlTestoSelezionato(WebText)
                                    Return
                                Case gsMenu_LeggiDaInizioAlCursore
                                    StopAutoRead()
                                    System.Windows.Forms.Application.DoEvents()
                                    System.Windows.Forms.Application.DoEvents()
                                    Common.LeggiDallInizioAlCursore(Me, WebText, 1, Me.autoReadMode, Me.autoReadStartPosition, Me.autoReadEndPosition)
                                    System.Windows.Forms.Application.DoEvents()
                                    Return
                                Case gsMenu_LeggiDaCursoreAllaFine
                                    StopAutoRead()
                                    System.Windows.Forms.Application.DoEvents()
                                    System.Windows.Forms.Application.DoEvents()
                                    Common.LeggiDalCursoreAllaFine(Me, WebText, 1, Me.autoReadMode, Me.autoReadStartPosition, Me.autoReadEndPosition)
                                    System.Windows.Forms.Application.DoEvents()
                                    Return
                                Case gsMenu_LeggiFraseCorrente
                                    Common.LeggiFraseCorrente(WebText)
                                    Return
                                Case gsMenu_Indietro
                                    Exit Select
                                Case Else
                                    Exit While
                            End Select
                        ' Closes the form, which triggers FormClosing and stops the browser.
                        Case gsMenu_Esci
                            Me.Close()
                            Exit While
                        Case Else
                            Exit While
                    End Select
                End While
        End Select
        Return

    End Sub
    ''' <summary>
    ''' Finds the first address in an HTML fragment that ends in .shtml, .html or .htm, and makes it
    ''' absolute. It makes at most 5 passes and returns "" when none of them finds one.
    ''' </summary>
    Private Function GetHRefFromInnerHtml(ByVal s As String) As String
        Dim i As Integer = 0
        Dim sCurr As String = ""
        Dim nPos1 As Integer
        Dim nPos2 As Integer = -1
        Do
            ' On the first pass nPos2 is -1, so nothing is dropped. On later passes the text up to
            ' just past the previous href quote is cut off, so the next href can be found.
            If s.Length > nPos2 + 1 Then
                s = s.Substring(nPos2 + 1)
            End If
            nPos1 = InStr(s, "href=" & Chr(34), vbTextCompare)
            If nPos1 > 0 Then
                ' Moves past the 6 characters of href=" and the opening quote. For example, in <a
                ' href="x.jpg">, InStr gives 4, nPos1 becomes 10, and Substring(9) starts at x.
                nPos1 = nPos1 + Len("href=" & Chr(34))
                sCurr = s.Substring(nPos1 - 1)
                nPos2 = nPos1

            End If
            Dim nPos3 As Integer
            nPos3 = InStr(sCurr, Chr(34) & ">", vbTextCompare)
            If nPos3 > 0 Then
                ' Keeps the characters before the closing quote. In x.jpg"> the quote is at
                ' position 6, so nPos3 becomes 4 and Substring(0, 5) gives x.jpg.
                nPos3 = nPos3 - Len(Chr(34) & ">")
                sCurr = sCurr.Substring(0, nPos3 + 1)
            End If

            If sCurr = "" Then
                Exit Do
            Else
                Dim trovato As Boolean = False
                Dim nPosition As Integer
                ' .shtml is tested first and .htm last, because .htm also matches inside .html.
                ' Testing .htm first would cut the final l.
                nPosition = InStr(sCurr, ".shtml", vbTextCompare)
                If nPosition > 0 Then
                    sCurr = sCurr.Substring(0, nPosition + Len(".shtml") - 1)
                    trovato = True
                Else
                    nPosition = InStr(sCurr, ".html", vbTextCompare)
                    If nPosition > 0 Then
                        sCurr = sCurr.Substring(0, nPosition + Len(".html") - 1)
                        trovato = True
                    Else
                        nPosition = InStr(sCurr, ".htm", vbTextCompare)
                        If nPosition > 0 Then
                            sCurr = sCurr.Substring(0, nPosition + Len(".htm") - 1)
                            trovato = True
                        End If
                    End If
                End If
                If trovato = True Then
                    Dim k As String = sCurr
                    If k.Length >= 4 Then
                        If k.Substring(0, 4) = "www." Then
                            k = "http://" & k
                        Else
                            If k.Length >= 7 Then
                                If k.Substring(0, 7) <> "http://" AndAlso Not k.StartsWith("https://") Then
                                    k = indirizzoHomeCorriere & k
                                End If
                            End If
                        End If
                    End If
                    Return k
                End If
            End If
            i = i + 1
        Loop Until i >= 5
        Return ""
    End Function

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, _
                                               ByVal keyData As System.Windows.Forms.Keys) _
                                               As Boolean
        ' Any key combination that includes Alt is reported as handled, so the base form never
        ' processes it.
        If (keyData And Keys.Alt) <> 0 Then
            Return True

        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    Private Sub WebText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.Enter
        ' Registers this box and form in Common's shared fields while the box has focus. Leave and
        ' LostFocus clear both fields again.
        Common.CurrentControlRTB_ReadOnly = Me.WebText
        Common.CurrentMe = Me
    End Sub
    Private Sub WebText_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.GotFocus
        Common.CurrentControlRTB_ReadOnly = Me.WebText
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
    ''' Runs after each key release. It refreshes the Braille line, then announces one thing: a
    ''' changed selection, the edge reached with Home or End, the word or character under the caret,
    ''' or the new line when the caret changed line.
    ''' </summary>
    Private Sub WebText_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WebText.KeyUp
        Dim iFirstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iFirstCharIndexOfCurrentLine)
        Dim sTestoRiga As String = ""
        Dim iPositionCursor As Integer = 0
        Dim iBoldStart As Integer = -1
        Dim iBoldEnd As Integer = -1
        getCurrentTesto1RowAtScreen(WebText, iFirstCharIndexOfCurrentLine, iCurrentVideoLine, _
                   sTestoRiga, iPositionCursor, iBoldStart, iBoldEnd)
        BrailleOutString(sTestoRiga, Len(sTestoRiga), True, iPositionCursor, _
                            iBoldStart - iFirstCharIndexOfCurrentLine, iBoldEnd - iFirstCharIndexOfCurrentLine)
        sSelectedText = WebText.SelectedText.ToString()
        ' A selection change takes priority and ends the handler. An empty selection updates the
        ' stored value silently.
        If (sSelectedText <> sSelectedTextOld) Then
            sSelectedTextOld = sSelectedText


            If (sSelectedText <> "") Then
                SayString(sSelectedText + gsMsg_SpazioSelezionato, 1)
            End If

            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
            End If
            Return
        End If
        Select Case e.KeyCode
            Case Keys.Home
                If ((ModifierKeys And Keys.Control) <> 0) Then
                    If ((ModifierKeys And Keys.Shift) <> 0) Then
                        ' Shift combinations extend the selection. They skip the edge message and
                        ' fall through to the line-change announcement at the end.
                        Exit Select
                    End If
                    SayString(gsMsg_InizioDocumento, 1)
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                Else
                    If ((ModifierKeys And Keys.Shift) <> 0) Then
                        Exit Select
                    End If
                    SayString(gsMsg_InizioRiga, 1)
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                End If
                Return
            Case Keys.End
                If ((ModifierKeys And Keys.Control) <> 0) Then
                    If ((ModifierKeys And Keys.Shift) <> 0) Then
                        Exit Select
                    End If
                    SayString(gsMsg_FineDocumento, 1)
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                Else
                    If ((ModifierKeys And Keys.Shift) <> 0) Then
                        Exit Select
                    End If
                    SayString(gsMsg_FineRiga, 1)
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                End If
                Return
            Case Keys.Left, Keys.Right
                If ((ModifierKeys And Keys.Control) <> 0) Then
                    If ((ModifierKeys And Keys.Shift) <> 0) Then
                        Exit Select
                    End If
                    Dim sParola As String = Common.GetParolaCorrente(WebText)
                    ' When no word is found at the caret, the handler falls through to the
                    ' line-change check instead of speaking.
                    If sParola = "" Then
                        Exit Select
                    End If
                    SayString(sParola, 1)
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                    Return
                Else
                    If ((ModifierKeys And Keys.Shift) <> 0) Then
                        Exit Select
                    Else

                        ' When the caret is after the last character there is nothing to speak,
                        ' and indexing Text there would fail.
                        If WebText.SelectionStart >= WebText.TextLength Then Exit Select
                        Speech.SayCar(WebText.Text(WebText.SelectionStart))
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    End If
                End If
                Return
        End Select
        ' Reached by Up, Down and every other key not handled above. A line made only of spaces, a
        ' CR or an LF is announced with the empty-line message instead of its text.
        If iCurrentVideoLine <> iCurrentVideoLineOld Then
            iCurrentVideoLineOld = iCurrentVideoLine
            If sTestoRiga = "" Or sTestoRiga = vbCr Or Trim(sTestoRiga) = "" Or sTestoRiga = vbLf Then
                SayString(gsMsg_RigaVuota, 1)
            Else
                SayString(sTestoRiga, 1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on the worker thread. Navigation is invoked on the UI thread that owns WebBrowser1, and
    ''' the loop then polls until DocumentCompleted sets the completion flag. Cancellation and
    ''' exceptions both end through DownloadComplete(True), so the previous text is restored.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Try
            caricamentoCompletato = False
            Me.Invoke(New MethodInvoker(AddressOf Naviga))
            While caricamentoCompletato = False
                Application.DoEvents()
                If BackgroundWorker1.CancellationPending = True Then
                    Dim s As DownloadCompleteSafe = AddressOf DownloadComplete
                    ' CancelAsync from the Escape prompt sets CancellationPending. The worker then
                    ' reports the download as cancelled and returns without waiting for the page.
                    Me.Invoke(s, True)
                    Return
                End If
            End While
            Dim s2 As DownloadCompleteSafe = AddressOf DownloadComplete
            Me.Invoke(s2, False)
        Catch ex As Exception
            Dim m As MostraErroreSafe = AddressOf MostraErrore
            ' Control.Invoke rethrows in this thread any exception raised by the invoked method,
            ' so an invalid address in Naviga also lands here.
            Me.Invoke(m, gsMsg_ErroreSpazio + ex.Message + gsMsg_PuntoSpazioPremiInvio)
            Dim s As DownloadCompleteSafe = AddressOf DownloadComplete
            Me.Invoke(s, True)
        End Try
    End Sub
    Private Delegate Sub MostraErroreSafe(ByVal testo As String)
    Private Sub MostraErrore(ByVal testo As String)
        Dim m As Messaggio = New Messaggio

        m.sLabel = testo
        m.ShowDialog()
    End Sub
    ''' <summary>
    ''' New Uri throws UriFormatException for an empty or relative address. That exception reaches
    ''' the catch block in DoWork.
    ''' </summary>
    Private Sub Naviga()
        WebBrowser1.Navigate(New Uri(indirizzoNavigazione))
    End Sub
    ''' <summary>
    ''' While loading, this replaces the whole content of WebText with a progress line such as "
    ''' (45" followed by the wait message. The line is also sent to Braille. Speech runs only when
    ''' the percentage differs from the last value announced.
    ''' </summary>
    Private Sub ChangeTexts(ByVal percent As Long)
        If Not caricamentoCompletato Then
            If percent >= 0 And percent <= 100 Then
                Dim a As String = " (" & percent & gsMsg_PercentoAttendere
                WebText.Text = a
                Braille.BrailleOutString(a, a.Length, False, 0, -1, -1)
                If (percent <> oldPercent) Then
                    Speech.SayString(gsMsg_DownloadInCorso, 1)
                    oldPercent = percent
                End If
                WebText.SelectAll()
                WebText.ForeColor = giColoreTesto
                WebText.BackColor = giColoreSfondo
                If fontAvanzamento Is Nothing OrElse fontAvanzamento.Size <> giCharSize Then
                    fontAvanzamento = New Font("Lucida console", giCharSize, FontStyle.Regular)
                End If
                WebText.Font = fontAvanzamento
                WebText.RightMargin = giAvailableWndWidth
                WebText.DeselectAll()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on the UI thread. When the download is cancelled, it restores the saved browser and
    ''' text. Otherwise it extracts text according to tipoDownload and saves the browser and text
    ''' for a later restore. In both cases it then shows the text and either starts autoread or
    ''' sends the first line to Braille.
    ''' </summary>
    Private Sub DownloadComplete(ByVal cancelled As Boolean)
        If cancelled Then
            Dim msg As Messaggio = New Messaggio
            msg.sLabel = gsMsg_DownlAnnullato
            msg.ShowDialog()
            cancelDownloading = True
            If wbsaved IsNot Nothing Then WebBrowser1 = wbsaved
            WebText.Visible = True
            WebText.Focus()
            ' sbodysaved is "" until the first load completes, so cancelling the very first
            ' download leaves the box empty.
            WebText.Text = sbodysaved
            WebText.SelectAll()
            WebText.ForeColor = giColoreTesto
            WebText.BackColor = giColoreSfondo
            WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
            WebText.RightMargin = giAvailableWndWidth
            WebText.DeselectAll()
            If Common.gbAutoReadMode = True Then
                StopAutoRead()
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                Common.LeggiDalCursoreAllaFine(Me, WebText, 1, Me.autoReadMode, Me.autoReadStartPosition, Me.autoReadEndPosition)
                System.Windows.Forms.Application.DoEvents()
            Else
                UpdateFirstRowOnBS()
            End If

            WebText.Focus()
            Return
        End If
        wbsaved = WebBrowser1
        If (tipoDownload = 0) Then
            primaPagina = True
            sBody = ExtractHeadersFromCorrierePage()
            ' The heading text of the home page is also kept in titoliPrimaPagina.
            titoliPrimaPagina = sBody
        Else
            If (tipoDownload = 1) Then
                primaPagina = False
                sBody = ExtractArticleFromCorrierePage()
            Else
                primaPagina = False
                sBody = ExtractFromGenericPage()
            End If
        End If

        sbodysaved = sBody
        WebText.Visible = True
        WebText.Focus()
        WebText.Text = sBody
        WebText.SelectAll()
        WebText.ForeColor = giColoreTesto
        WebText.BackColor = giColoreSfondo
        WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
        WebText.RightMargin = giAvailableWndWidth
        WebText.DeselectAll()
        ' When Common's global autoread switch is on, the new page is read from the caret to the
        ' end. Otherwise only the current line goes to speech and Braille.
        If Common.gbAutoReadMode = True Then
            StopAutoRead()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            Common.LeggiDalCursoreAllaFine(Me, WebText, 1, Me.autoReadMode, Me.autoReadStartPosition, Me.autoReadEndPosition)
            System.Windows.Forms.Application.DoEvents()
        Else
            UpdateFirstRowOnBS()
        End If
        WebText.Focus()

    End Sub

    ''' <summary>
    ''' A page with frames raises DocumentCompleted for each frame. Completion is flagged only when
    ''' the event's URL matches the top-level document.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Dim b1 As WebBrowser = CType(sender, WebBrowser)
        If b1.Document.Url.Equals(e.Url) Then
            caricamentoCompletato = True
        End If
    End Sub

    Private Sub WebBrowser1_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebBrowser1.Navigated

    End Sub

    ''' <summary>
    ''' Turns the browser's progress into a percentage for ChangeTexts. For example, 3 of 8 gives
    ''' 37.5, which CLng rounds to 38. A maximum of 0 is skipped, and any exception, including one
    ''' from Invoke, is ignored.
    ''' </summary>
    Private Sub WebBrowser1_ProgressChanged(ByVal sender As Object, _
                     ByVal e As System.Windows.Forms.WebBrowserProgressChangedEventArgs) _
                     Handles WebBrowser1.ProgressChanged
        Try
            Dim maximum As Long = e.MaximumProgress
            Dim current As Long = e.CurrentProgress
            If e.MaximumProgress > Long.MaxValue Then
                maximum = Int64.MaxValue
            End If
            If Not maximum = 0 Then
                Dim percent As Long = CLng(((current / maximum) * 100))
                Dim s As ChangeTextsSafe = AddressOf ChangeTexts
                Me.Invoke(s, percent)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Escape is handled only while a page is loading. It asks for confirmation, and only the yes
    ''' answer requests cancellation of the worker.
    ''' </summary>
    Private Sub WebText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles WebText.KeyPress
        If Not caricamentoCompletato Then
            If e.KeyChar = ChrW(Keys.Escape) Then
                Dim msg As New SiNo
                msg.sLabel = gsMsg_AnnullareDownload
                msg.ShowDialog()
                If msg.escape = False Then
                    If msg.sResult = gsMsg_No Then
                    ElseIf msg.sResult = gsMsg_Si Then
                        BackgroundWorker1.CancelAsync()
                    End If
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' iPos and iLenght describe the fragment being spoken, as an offset from autoReadStartPosition
    ''' and a length. The caret follows the speech, and the Braille line is refreshed only when the
    ''' caret moves to a new screen line.
    ''' </summary>
    Public Sub UpdatePositionDuringAutoRead(ByVal iPos As Long, ByVal iLenght As Long)

        If Me.autoReadMode = True Then
            ' For example, with a start of 100 and iPos 5, the caret goes to 105. If the next
            ' whitespace is at 109, the karaoke selection covers 105 to 108, which is 4
            ' characters.
            Dim iOfs As Integer = Me.autoReadStartPosition + CInt(iPos)
            If iOfs < WebText.Text.Length Then
                WebText.SelectionStart = iOfs
                If Common.gbAutoReadModeKaraoke = True Then
                    Try
                        Dim i As Integer
                        ' The karaoke selection runs from the caret up to the next whitespace. If
                        ' none is found, it runs to the end of the text.
                        For i = iOfs + 1 To WebText.Text.Length - 1
                            If Char.IsWhiteSpace(WebText.Text.Substring(i, 1)) Then
                                Exit For
                            End If
                        Next
                        WebText.Select(iOfs, i - iOfs)
                    Catch ex As Exception

                    End Try

                End If
                iCurrentVideoLine = WebText.GetLineFromCharIndex(iOfs)
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine
                    If Common.useBraille Then
                        Dim iFirstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine()
                        Dim sTestoRiga As String = ""
                        Dim iPositionCursor As Integer = 0
                        Dim iStartBold As Integer = -1
                        Dim iEndBold As Integer = -1
                        getCurrentTesto1RowAtScreen(WebText, iFirstCharIndexOfCurrentLine, iCurrentVideoLine, _
                                                    sTestoRiga, iPositionCursor, iStartBold, iEndBold)
                        System.Windows.Forms.Application.DoEvents()
                        BrailleOutString(sTestoRiga, Len(sTestoRiga), True, iPositionCursor, _
                                        iStartBold - iFirstCharIndexOfCurrentLine, iEndBold - iFirstCharIndexOfCurrentLine)
                    End If

                End If
            End If
            ' Once the fragment reaches autoReadEndPosition, the loop waits for the synthesizer to
            ' finish, pumping messages between 1-unit waits, and then ends autoread. For example,
            ' iPos 490 with length 10 and an end of 500 stops the reading.
            If CInt(iPos) + CInt(iLenght) >= Me.autoReadEndPosition Then
                Do

                    System.Windows.Forms.Application.DoEvents()
                    If sintesi.WaitUntilDone(1) Then
                        Exit Do
                    End If
                Loop
                StopAutoRead()


            End If

        End If
    End Sub
    ''' <summary>
    ''' Clears the autoread flag and, when speech is in use, stops the voice. Every navigation key
    ''' and every new reading calls it first.
    ''' </summary>
    Public Sub StopAutoRead()
        If Me.autoReadMode = True Then
            Me.autoReadMode = False
        End If
        If useSpeech Then
            StopSpeech()
        End If
    End Sub
    Private Sub WebGiornaliCorriere_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Maximises the form through the shared FormState helper when full-screen mode is on.
        If bFullScreen Then
            statoForm.Maximize(Me)
        End If
    End Sub

    Private Sub WebGiornaliCorriere_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Stops any navigation still running before the form closes. Any exception from Stop is
        ' ignored, so closing always goes ahead.
        Try
            WebBrowser1.Stop()
        Catch ex As Exception

        End Try


    End Sub

End Class
