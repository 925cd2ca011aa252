' Fetches four teletext pages through a hidden WebBrowser control and joins them into one
' plain-text almanac. GetAlmanaccoFromTelevideo checks the connection, resets the shared
' completion flag and passes the base URL to NavigateToUrlAndGetContent. That function loads pages
' 402, 403, 410 and 412 in turn, pumping the message loop until each load finishes. The browser
' and flag live at module level and are shared by every call. PageWaiter is attached before each
' navigation and detaches itself once the document is complete. Page 402 is cleaned by
' ExtractBodyFromTelevideoPageAlmanacco, and the other three by processTextPage, each under its
' own heading.
Imports System.Text.RegularExpressions

Module Almanacco
    ''' <summary>
    ''' One browser instance is reused for all four navigations and for every later call.
    ''' </summary>
    Private webbrowser1 As New Windows.Forms.WebBrowser
    ''' <summary>
    ''' PageWaiter sets this and NavigateToUrlAndGetContent polls it. It must be reset to False
    ''' before each navigation, or the wait loop would exit at once on the previous page's value.
    ''' </summary>
    Private caricamentoCompletato As Boolean = False ' Variabile per controllare il caricamento della pagina

    Public Function GetAlmanaccoFromTelevideo() As String
        ' Returns an empty string when there is no connection or, through the callee's Catch, on
        ' any failure.
        GetAlmanaccoFromTelevideo = ""
        If Not Common.ConnectedToInternet() Then Exit Function
        webbrowser1.ScriptErrorsSuppressed = True ' Disabilita la visualizzazione degli errori di script
        ' The base URL ends in the page query parameter, and the callee appends each page number
        ' to it.
        Dim s As String = "http://www.televideo.rai.it/televideo/pub/catturaSottopagine.jsp?pagina="
        caricamentoCompletato = False ' Reset della variabile di controllo
        GetAlmanaccoFromTelevideo = NavigateToUrlAndGetContent(s)
    End Function

    ''' <summary>
    ''' Sets the flag only once ReadyState reports Complete, then unsubscribes so the AddHandler
    ''' before the next navigation leaves a single subscription.
    ''' </summary>
    Private Sub PageWaiter(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        If webbrowser1.ReadyState = Windows.Forms.WebBrowserReadyState.Complete Then
            caricamentoCompletato = True
            RemoveHandler webbrowser1.DocumentCompleted, AddressOf PageWaiter
        End If
    End Sub

    ''' <summary>
    ''' Runs four blocking load-and-read cycles on the calling thread: subscribe PageWaiter,
    ''' navigate, pump DoEvents until ReadyState is Complete, pump until the flag is set, then copy
    ''' DocumentText. DoEvents keeps processing other messages during the waits. Any exception
    ''' yields an empty string rather than a partial result.
    ''' </summary>
    Private Function NavigateToUrlAndGetContent(ByVal s As String) As String
        Try
            webbrowser1.ScriptErrorsSuppressed = True ' Disabilita la visualizzazione degli errori di script
            ' Aggiunge l'evento per il caricamento della pagina
            AddHandler webbrowser1.DocumentCompleted, AddressOf PageWaiter
            ' Page 402 holds the almanac body, which is cleaned differently from the other three
            ' pages.
            webbrowser1.Navigate(s + "402")
            ' Aspetta che la pagina sia completamente caricata
            Do Until webbrowser1.ReadyState = Windows.Forms.WebBrowserReadyState.Complete
                Windows.Forms.Application.DoEvents()
            Loop
            ' Aspetta che la variabile caricamentoCompletato sia impostata su True
            Do Until caricamentoCompletato
                Windows.Forms.Application.DoEvents()
            Loop
            ' Ottiene il contenuto della pagina caricata
            Dim html As String = webbrowser1.DocumentText

            'RICHIESTA PAGINA 1
            caricamentoCompletato = False
            ' Aggiunge l'evento per il caricamento della pagina
            AddHandler webbrowser1.DocumentCompleted, AddressOf PageWaiter
            ' Same cycle for page 403. The flag was reset just above, so the loops wait for this
            ' page rather than the previous one.
            webbrowser1.Navigate(s + "403")
            Do Until webbrowser1.ReadyState = Windows.Forms.WebBrowserReadyState.Complete
                Windows.Forms.Application.DoEvents()
            Loop
            ' Aspetta che la variabile caricamentoCompletato sia impostata su True
            Do Until caricamentoCompletato
                Windows.Forms.Application.DoEvents()
            Loop
            ' Ottiene il contenuto della pagina caricata
            Dim page1 As String = webbrowser1.DocumentText

            'RICHIESTA PAGINA 2
            caricamentoCompletato = False
            ' Aggiunge l'evento per il caricamento della pagina
            AddHandler webbrowser1.DocumentCompleted, AddressOf PageWaiter
            webbrowser1.Navigate(s + "410")
            Do Until webbrowser1.ReadyState = Windows.Forms.WebBrowserReadyState.Complete
                Windows.Forms.Application.DoEvents()
            Loop
            ' Aspetta che la variabile caricamentoCompletato sia impostata su True
            Do Until caricamentoCompletato
                Windows.Forms.Application.DoEvents()
            Loop
            ' Ottiene il contenuto della pagina caricata
            Dim page2 As String = webbrowser1.DocumentText

            'RICHIESTA PAGINA 3
            caricamentoCompletato = False
            ' Aggiunge l'evento per il caricamento della pagina
            AddHandler webbrowser1.DocumentCompleted, AddressOf PageWaiter
            webbrowser1.Navigate(s + "412")
            Do Until webbrowser1.ReadyState = Windows.Forms.WebBrowserReadyState.Complete
                Windows.Forms.Application.DoEvents()
            Loop
            ' Aspetta che la variabile caricamentoCompletato sia impostata su True
            Do Until caricamentoCompletato
                Windows.Forms.Application.DoEvents()
            Loop
            ' Ottiene il contenuto della pagina caricata
            Dim page3 As String = webbrowser1.DocumentText
            ' The concatenation order fixes the output order. Each page number passed to
            ' processTextPage must match the page navigated, because it is used to find the
            ' "pagina N/1" header.
            NavigateToUrlAndGetContent = ExtractBodyFromTelevideoPageAlmanacco(html) & processTextPage(page1, "LA CHIESA OGGI RICORDA:", "403") & processTextPage(page2, "ACCADDE OGGI:", "410") & processTextPage(page3, "CITAZIONE:", "412")

        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Cuts the page at the end-of-text marker, strips tags and rule lines, keeps only subpage 1 of
    ''' page pag, collapses whitespace and returns it under title. Returns an empty string if either
    ''' marker is missing. No return type is declared, so the String comes back as Object.
    ''' </summary>
    Private Function processTextPage(pg As String, title As String, pag As String)
        Dim index As Integer

        ' Pulisce la pagina prendendo solo la parte di pagine e sottopagine
        index = pg.IndexOf("<!-- /SOLOTESTO PAGINA E SOTTOPAGINA -->")
        If index = -1 Then
            Return ""
        End If

        ' Everything after the marker is dropped before tags are removed.
        pg = pg.Substring(0, index)

        'Cerca e mantiene unicamente l'inizio della sottopagina 1, avendo l'accortezza di non prendere il pezzo nell'indice
        If pag = "403" Then
            ' On page 403 both spellings of this label are removed before parsing.
            pg = pg.Replace(" Martirologie Romano", "")
        End If
        If pag = "403" Then
            pg = pg.Replace(" Martirologio Romano", "")
        End If
        pg = Regex.Replace(pg, "<[^>]*>", "")
        pg = Regex.Replace(pg, "(---)+", "")
        ' Removes headers of subpages 2 to 9, such as " pagina 403/2", so only the "/1" header is
        ' left for the search below.
        pg = Regex.Replace(pg, "\spagina(.*?)" & pag & "/[2-9]", "")
        index = pg.IndexOf("pagina " & pag & "/1")
        If index = -1 Then
            Return ""
        End If
        ' "pagina 403/1" is 12 characters long, so adding 13 also skips the one character after
        ' the header. This holds only for a three-character pag.
        pg = pg.Substring(index + 13)

        ' Joins words hyphenated across lines, and also drops any dash that is followed by
        ' whitespace.
        pg = Regex.Replace(pg, "-\s+", "")
        pg = pg.Replace(vbCr, "")

        ' Blank-line runs shrink first, then spaces, tabs and CRs become single spaces, and
        ' whitespace-only lines are removed.
        pg = Regex.Replace(pg, "\n\n+", vbLf)
        pg = Regex.Replace(pg, "[ \t\r]+", " ")
        pg = Regex.Replace(pg, "\n+", vbLf)
        pg = Regex.Replace(pg, "\n[ ]+\n", "")

        ' Each stretch ending in a subpage counter such as "1/3" at the end of a line, plus the
        ' following line if present, becomes a single period.
        pg = Regex.Replace(pg, "(.*?)[0-9]/[0-9]\s*\n((.*?)\n)?", ".")

        ' Without Multiline, $ matches only at the end of the text, so this removes the last line.
        pg = Regex.Replace(pg, "\n(.*?)$", "")
        ' All remaining line breaks become spaces, leaving the body on one line.
        pg = Regex.Replace(pg, "\s+", " ")
        pg = vbCrLf & title & vbCrLf & vbCrLf & pg & vbCrLf
        pg = pg.Replace("www.servizitelevideo.rai.it", "")
        ' A period left at the very start of the body by the counter replacement is removed here,
        ' because it now follows the CRLF after the title.
        pg = pg.Replace(vbCrLf & ".", vbCrLf)

        Return pg
    End Function
    ''' <summary>
    ''' Strips tags from page 402, starts shortly before the "402/1" marker, normalises spacing,
    ''' expands saint abbreviations, adds periods at some line ends and cuts at a footer phrase.
    ''' Empty input returns an empty string.
    ''' </summary>
    Private Function ExtractBodyFromTelevideoPageAlmanacco(ByVal page As String) As String
        Dim res As String = ""
        Dim i As Integer, j As Integer
        Dim s As String
        If page <> "" Then
            res = page
            res = Regex.Replace(res, "<[^>]*>", "")
            s = "402/1"
            i = InStr(1, res, s, CompareMethod.Text)
            ' InStr is 1-based, so Substring(i - 11) starts 10 characters before the marker. For
            ' example, a marker at position 50 keeps text from index 39. With 10 or fewer
            ' characters before the marker, nothing is trimmed.
            If i > 11 Then
                res = res.Substring(i - 11)
            End If
            res = Regex.Replace(res, "--", "")
            ' Loops because one Replace pass turns three spaces into two.
            While res.Contains("  ")
                res = res.Replace("  ", " ")
            End While
            res = res.Replace("*", "")
            ' "S.S." must be replaced before "S.", or it would become "SanSan".
            res = res.Replace("S.S.", "Santi")
            res = res.Replace("S.", "San")
            res = res.Replace(" .", "")
            res = res.Replace("pagina 402/1", "")
            If res.StartsWith(vbLf) Then
                res = res.Remove(0, 1)
            End If
            res = res.Replace(vbTab, "")
            res = res.Replace(vbLf & "   " & vbLf, vbLf)
            res = res.Replace(vbLf & "  " & vbLf, vbLf)
            res = res.Replace(vbLf & " " & vbLf, vbLf)
            res = res.Replace(vbLf & vbLf, vbLf)
            res = res.Replace(vbCrLf & " " & vbCrLf, vbCrLf)
            res = res.Replace(vbCrLf & vbCrLf, vbCrLf)
            res = res.Replace("Italia", "Italia.")
            res = res.Replace("settimana", "settimana.")
            ' For each digit, a following comma becomes " e ", so "12,15" becomes "12 e 15". A
            ' digit at a line end gets a period, a space between a digit and the line end is
            ' dropped, and doubled periods are reduced.
            For j = 0 To 9
                res = res.Replace(CStr(j) & ",", CStr(j) & " e ")
                res = res.Replace(CStr(j) & vbLf, CStr(j) & "." & vbLf)
                res = res.Replace(CStr(j) & vbCrLf, CStr(j) & "." & vbCrLf)

                res = res.Replace(CStr(j) & " " & vbLf, CStr(j) & vbLf)

                res = res.Replace(CStr(j) & " " & vbCrLf, CStr(j) & vbCrLf)
                res = res.Replace(".." & vbLf, "." & vbLf)
            Next j
            res = res.Replace("  " & vbLf, vbLf)

            res = res.Replace(" " & vbLf, vbLf)
            res = res.Replace(vbLf & " IL SOLE", "." & vbLf & " IL SOLE")
            ' Cuts at the first footer phrase found. Because InStr is 1-based, Substring(0, i - 1)
            ' keeps exactly the text before it.
            i = InStr(res, "www.servizitelevideo.rai.it", CompareMethod.Text)
            If i > 0 Then
                res = res.Substring(0, i - 1)
            Else
                i = InStr(res, "Torna indietro", CompareMethod.Text)
                If i > 0 Then
                    res = res.Substring(0, i - 1)
                End If
            End If
            ' Replaces the first two characters with one space. Text shorter than two characters
            ' throws, and the caller's Catch turns that into an empty result.
            res = " " & res.Substring(2)
            Return res
        Else
            Return ""
        End If
    End Function
End Module
