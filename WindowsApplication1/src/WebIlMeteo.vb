' Shows a weather forecast for an Italian municipality in a read-only rich text box and voices it
' through speech and a one-line braille output. Once the form appears it asks for the forecast
' kind and the place, maps the place to an ID from an embedded list and fills the box from a
' forecast service call; a second path downloads a mobile web page and turns its HTML into
' speakable text. The keyboard, braille-routing and auto-read callbacks share the caret-line
' fields, the last spoken selection and the auto-read range. Navigation keys call StopAutoRead
' first so speech does not overlap.
Namespace Winlucy.Dialogs
Public Class Meteo
    Inherits Winlucy.GUI.WinlucyForm

#Region " Dichiarazioni "
    Dim bVecchiMetodo As Boolean = False

    ''' <summary>
    ''' Created in the Load handler with a one-second interval; its Elapsed events only increment
    ''' elapsedSeconds. System.Timers.Timer raises Elapsed on a pool thread when no
    ''' SynchronizingObject is set, and none is set here.
    ''' </summary>
    Private WithEvents wbLoadingTimer As System.Timers.Timer
    Private elapsedSeconds As Integer = 0

    ''' <summary>
    ''' Used by the Shown handler to maximize the form when Common.bFullScreen is set.
    ''' </summary>
    Private statoForm As New FormState

    'Flag per tenere traccia della modalità di lettura automatica
    Dim autoReadMode As Boolean = False

    'Variabile per tener traccia della posizione iniziale della lettura automatica (caratteri)
    Dim autoReadStartPosition As Integer = 0

    'Variabile per tener traccia della posizione finale della lettura automatica (caratteri)
    Dim autoReadEndPosition As Integer = 0

    'Variabile per tener traccia della linea in esame
    Dim iCurrentVideoLine As Integer = 0

    'Variabile per tener traccia della vecchia linea in esame
    Dim iCurrentVideoLineOld As Integer = 0

    'Variabili per lettura di un blocco del testo selezionato
    Dim sSelectedText As String = ""
    ''' <summary>
    ''' Last selection that was spoken. A selection is announced only when it differs from this, so
    ''' repeated key-ups or routing on the same text stay silent.
    ''' </summary>
    Dim sSelectedTextOld As String = ""

    'Attributi per il salvataggio
    Dim sNomeFileCorrente As String = ""
    ''' <summary>
    ''' The current file name and modified flag are handed to Common.SalvaDoc and SalvaDocConNome,
    ''' and after a successful save the file name goes into the window title.
    ''' </summary>
    Dim bFileModificato As Boolean = False

    'Attributi per la selezione del testo
    Dim inizioSelezione As Integer = 0
    ''' <summary>
    ''' Start and end marks set from the Modifica menu. Both hold caret positions, and the resulting
    ''' selection runs from the start mark to just before the end mark.
    ''' </summary>
    Dim fineSelezione As Integer = 0

    'Attributo per la ricerca
    Dim stringaRicerca As String = ""

    ''' <summary>
    ''' Set by WebBrowser1_DocumentCompleted when the top-level document has finished loading.
    ''' </summary>
    Dim caricamentoCompletato As Boolean = False
    ''' <summary>
    ''' Place typed by the user. It is public, prefilled in the place prompt, put in the forecast
    ''' header and removed from the page's own report text.
    ''' </summary>
    Public sLuogo As String = ""
    ''' <summary>
    ''' Forecast kind chosen in RichiestaPaeseELocalita: 0 for the next-hours detail, 1 for the
    ''' week. addonMeteo receives it as ricerca, while ExtractBodyFromTempoItalia reads the field
    ''' directly.
    ''' </summary>
    Public ricercaIn As Integer = 0

#End Region


    ''' <summary>
    ''' Moves the caret to a column of the caret's current line, where numCR counts from 1. For a
    ''' line starting at character 200, numCR 5 gives index 204. With a 40-character line the
    ''' accepted indexes are 200 to 239, so any numCR outside 1..40 does nothing. The braille line
    ''' is rewritten with its cursor at numCR - 1 and no marked range (-1, -1), and the text at the
    ''' new caret is voiced.
    ''' </summary>
    Public Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)

        ' Posiziono il cursore sul carattere piuttosto che sulla riga
        Dim firstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(firstCharIndexOfCurrentLine)

        ' The column is turned into an absolute index by adding numCR - 1 to the line's first
        ' character.
        Dim newCurrCharIndex As Integer = firstCharIndexOfCurrentLine + numCR - 1

        Dim testoInformatoRigaCorrente As String = ""
        Dim posCursore As Integer = 0
        Dim inizio As Integer = -1
        Dim fine As Integer = -1


        ' The helper supplies the screen-line text whose length bounds the accepted column below.
        Call getCurrentTesto1RowAtScreen(WebText, firstCharIndexOfCurrentLine, iCurrentVideoLine, testoInformatoRigaCorrente, posCursore, inizio, fine)

        ' Calcolo il primo e l'ultimo carattere della riga cliccata
        Dim startCharIndexOfLine As Integer = firstCharIndexOfCurrentLine
        Dim endCharIndexOfLine As Integer = firstCharIndexOfCurrentLine + testoInformatoRigaCorrente.Length - 1

        ' Se il carattere corrente rientra nella stessa riga di cui voglio leggere la parola, ricavo e leggo la parola
        If newCurrCharIndex >= startCharIndexOfLine And newCurrCharIndex <= endCharIndexOfLine Then

            ' Sposto il cursore sul carattere scelto col mouse, seleziono tutta la riga e faccio vocalizzare il carattere
            WebText.SelectionStart = firstCharIndexOfCurrentLine + numCR - 1
            ' Setting SelectionStart keeps the previous SelectionLength, so DeselectAll is what
            ' collapses the selection to a bare caret.
            WebText.DeselectAll()
            Braille.BrailleOutString(testoInformatoRigaCorrente, Len(testoInformatoRigaCorrente), True, numCR - 1, -1, -1)
            ' SayCar receives the text from the caret to the end of the box, not a single
            ' character.
            Speech.SayCar(WebText.Text.Substring(WebText.SelectionStart))

        End If
    End Sub

    ''' <summary>
    ''' Uses the same column mapping as OnCRMoveCursorRtbReadOnly, but selects and speaks the whole
    ''' word under the chosen column. The word bounds are inclusive, so a word at 204..208 is
    ''' selected with length 5. The braille cursor sits on the word's last character, and both marks
    ''' are turned into offsets from the line start.
    ''' </summary>
    Public Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)


        ' Posiziono il cursore sul carattere piuttosto che sulla riga
        Dim firstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(firstCharIndexOfCurrentLine)

        Dim newCurrCharIndex As Integer = firstCharIndexOfCurrentLine + numCR - 1

        Dim testoInformatoRigaCorrente As String = ""
        Dim posCursore As Integer = 0
        Dim inizio As Integer = -1
        Dim fine As Integer = -1


        Call getCurrentTesto1RowAtScreen(WebText, firstCharIndexOfCurrentLine, iCurrentVideoLine, testoInformatoRigaCorrente, posCursore, inizio, fine)

        ' Calcolo il primo e l'ultimo carattere della riga cliccata
        Dim startCharIndexOfLine As Integer = firstCharIndexOfCurrentLine
        Dim endCharIndexOfLine As Integer = firstCharIndexOfCurrentLine + testoInformatoRigaCorrente.Length - 1

        ' Se il carattere corrente rientra nella stessa riga di cui voglio leggere la parola, ricavo e leggo la parola
        If newCurrCharIndex >= startCharIndexOfLine And newCurrCharIndex <= endCharIndexOfLine Then

            ' Sposto il cursore sul carattere scelto col mouse, ricavo e leggo la parola corrispondente
            WebText.SelectionStart = firstCharIndexOfCurrentLine + numCR - 1
            Dim testoInformatoParolaCorrente As String = ""
            Dim inizioParola As Integer
            Dim fineParola As Integer

            ' If the returned end is before the start, no word lies under the caret (for example
            ' on a space), and then nothing is selected or spoken.
            Call GetParolaAlCursoreFromRTB(WebText, testoInformatoParolaCorrente, inizioParola, fineParola)

            ' Se ho effettivamente trovato la parola sotto al cursore, l'inizio è minore o uguale alla fine
            If fineParola >= inizioParola Then

                ' Seleziono la parola e la leggo
                WebText.DeselectAll()
                WebText.Select(inizioParola, fineParola - inizioParola + 1)
                Braille.BrailleOutString(testoInformatoRigaCorrente, Len(testoInformatoRigaCorrente), True, fineParola - firstCharIndexOfCurrentLine, inizioParola - firstCharIndexOfCurrentLine, fineParola - firstCharIndexOfCurrentLine)

                sSelectedText = WebText.SelectedText.ToString()
                ' Speech only happens when the selection differs from the last one spoken, so
                ' routing twice onto the same word stays silent. Unlike the key handler, an empty
                ' selection here announces that nothing is selected.
                If sSelectedText <> sSelectedTextOld Then

                    sSelectedTextOld = sSelectedText

                    If sSelectedText <> "" Then
                        Speech.SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
                    Else
                        Speech.SayString(gsMsg_NienteSelezionato, 1)
                    End If

                    ' Recording the line keeps WebText_KeyUp from reading it again as a new line
                    ' on the next key.
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If

                End If
            End If
        End If
    End Sub


    Private Sub WebIlMeteo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Prepares the one-second counter timer. The block below applies Common's colours, a
        ' monospace font and the right margin to the form and the box, and the same styling is
        ' applied again whenever new forecast text is loaded.
        wbLoadingTimer = New System.Timers.Timer
        wbLoadingTimer.Interval = 1000
        elapsedSeconds = 0

        Me.ForeColor = Common.giColoreTesto
        Me.BackColor = Common.giColoreSfondo
        WebText.ForeColor = Common.giColoreTesto
        WebText.BackColor = Common.giColoreSfondo

        'Imposto il font
        WebText.Font = New Font("Lucida console", Common.giCharSize, FontStyle.Regular)
        ' The right margin fixes where the box wraps, and that wrapping decides what
        ' GetLineFromCharIndex and the line helpers treat as one screen line for braille and
        ' speech.
        WebText.RightMargin = Common.giAvailableWndWidth

        'Setto i colori
        Me.ForeColor = Common.giColoreTesto
        Me.BackColor = Common.giColoreSfondo
        WebText.ForeColor = Common.giColoreTesto
        WebText.BackColor = Common.giColoreSfondo
    End Sub


    ''' <summary>
    ''' Richiede il luogo e il tipo di ricerca del meteo da fare.
    ''' </summary>
    ''' <returns></returns>
    Private Function RichiestaPaeseELocalita() As Boolean

        ' Returns False when the user escapes the forecast-kind list or cancels the place prompt.
        ' It returns True once a non-empty place is stored in sLuogo, with ricercaIn set from the
        ' chosen label.
        Dim mex As New Messaggio()

        Dim ris As New SelezionaStringaInLista
        ris.sLabel = "Che tipo di previsioni desideri?"

        Dim iCont As Integer = 0

        ' The list array grows by one slot per entry with ReDim Preserve, so after three entries
        ' stringhe has indexes 0 to 2.
        For Each s As String In Common.PaesiPerMeteo

            ReDim Preserve ris.stringhe(iCont)
            ris.stringhe(iCont) = s
            iCont = iCont + 1

        Next

        ris.ShowDialog()

        If ris.escape Then
            Return False
        End If

        ' Only these two labels change ricercaIn. Any other choice keeps its previous value, which
        ' is 0 on first use.
        Select Case ris.sResult

            Case "Dettaglio prossime ore"
                ricercaIn = 0

            Case "Meteo della settimana"
                ricercaIn = 1

        End Select


        ' Loops until the user types something or cancels. An empty answer shows a reminder and
        ' asks again. The prompt is prefilled with the last sLuogo, so a retry after a failed
        ' lookup starts from the previous entry.
        Do

            Dim dial As New Winlucy.Dialogs.WinlucyRichiediStringa(gsMsg_InserisciLocalita, Me.sLuogo)
            dial.ShowDialog()

            If dial.DialogResult = Windows.Forms.DialogResult.Cancel Then
                Return False

            Else

                sLuogo = dial.Value

                If sLuogo <> "" Then
                    Return True

                Else
                    mex.sLabel = gsMsg_ScrivereCitta
                    mex.ShowDialog()

                End If

            End If

        Loop


    End Function

    ''' <summary>
    ''' Runs the same place-prompt loop as the second half of RichiestaPaeseELocalita without asking
    ''' for the forecast kind, so ricercaIn is left unchanged.
    ''' </summary>
    Private Function RichiestaLocalita() As Boolean

        Dim mex As New Messaggio()

        Do

            Dim dial As New Winlucy.Dialogs.WinlucyRichiediStringa(gsMsg_InserisciLocalita, Me.sLuogo)
            dial.ShowDialog()

            If dial.DialogResult = Windows.Forms.DialogResult.Cancel Then
                Return False

            Else

                sLuogo = dial.Value

                If sLuogo <> "" Then
                    Return True

                Else
                    mex.sLabel = gsMsg_ScrivereCitta
                    mex.ShowDialog()

                End If

            End If

        Loop


    End Function

    ''' <summary>
    ''' Accessors for the screen-line index that the key, routing and auto-read handlers keep up to
    ''' date.
    ''' </summary>
    Public Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub

    Public Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function

    ''' <summary>
    ''' Downloads the forecast page for place s and shows its cleaned text. The place must first be
    ''' found in the embedded municipality list, although only its name, not its ID, goes into the
    ''' URL. An unknown place, no server response, or a page that reports no match or several
    ''' matches each show a message box and return False. The function returns True once the text is
    ''' shown, and any exception is reported in a message and returns False.
    ''' </summary>
    Private Function PrevisioniGiornaliereTempoItalia(ByVal s As String, ByVal ricerca As Integer) As Boolean

        Try

            Dim sIdComuneItaliano As String = GetIDComuneItaliano(s)
            If sIdComuneItaliano = "" Then

                Dim mex1 As New Messaggio()
                mex1.sLabel = s & gsMsg_NonTrovato & gsMsg_SpazioPremiInvio
                mex1.ShowDialog()

                Return False

            End If

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Provo solo col comune in quanto il sito mappa 1:1 nomecomune 
            ' e idcomune. Se un domani il sito tenesse 
            ' l'ID della cittadina (che è sempre riferita a un comune o cap),
            ' dovremmo provare anche col nome cittadina
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            s = s.Replace("'", "-")
            s = s.Replace(".", "-")
            s = s.Replace(" ", "-")
            s = s.Trim
            s = s.ToLower

            ' The slug comes from the replacements above. For "Reggio nell'Emilia" the apostrophe
            ' and the space become dashes and ToLower gives "reggio-nell-emilia", which is
            ' appended to the fixed base path.
            Dim sUrl As String = "http://meteomobile.tempoitalia.it/meteo/" & s

            ' Nella versione gratis del sito mobile non c'e' il tempo all'Estero. Per comodita' me la prendo dalla Home (che e' html)
            Dim sData As String

            ' The loading message is shown, sent to braille and speech, and DoEvents repaints the
            ' form before the blocking download starts.
            WebText.Text = Common.gsMsg_CaricamentoInCorso
            Call UpdateFirstRowOnBS()
            System.Windows.Forms.Application.DoEvents()

            ' Tempo in ITALIA
            '*************************************************************
            ' Accedo al sito meteoitalia
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            sData = GetDataFromTempoItaliaWebSite(sUrl)
            ' GetDataFromTempoItaliaWebSite returns Nothing for any kind of request failure.
            If sData Is Nothing Then

                Dim mex As New Messaggio()
                mex.sLabel = "Nessuna risposta dal server. Premi invio."
                mex.ShowDialog()
                Return False

            End If

            '''''''''''''''''''''''''''''''''''''''
            ' Controllo se il luogo esiste. Il sito di solito propone un elenco di abbinamenti se
            ' c e' piu di un comune (sparso per l'italia) con lo stesso nome. 
            ' Nel caso non ne trovi, propone quelli simili.
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''


            If sData.Contains("Nessuna località trovata") Or sData.Contains("Sono state trovate ") Then

                ' Either marker text means the site did not resolve a single municipality. The box
                ' is shown again and the braille line refreshed before False is returned.
                Dim mex As New Messaggio()
                mex.sLabel = sLuogo & " " & gsMsg_NonTrovato & gsMsg_SpazioPremiInvio
                mex.ShowDialog()

                WebText.Visible = True
                WebText.Focus()

                ' Aggiorno la barra braille
                Call UpdateFirstRowOnBS()

                Return False

            End If


            ''''''''''''''''''''''''''''''''
            ' Se ho effettivamente trovato il Comune, estraggo il corpo
            ' e lo metto nella pagina
            ''''''''''''''''''''''''''''''''
            Dim ris As String = ExtractBodyFromTempoItalia(sData)


            'Mostro il controllo
            WebText.Visible = True
            ' Focus goes to the box before its text is set, so the focus handlers have already
            ' registered it in Common when the text arrives.
            WebText.Focus()

            WebText.Text = ris
            ' SelectAll followed later by DeselectAll leaves the caret at index 0, which is where
            ' reading and the braille line start.
            WebText.SelectAll()

            'Imposto i colori
            WebText.ForeColor = Common.giColoreTesto
            WebText.BackColor = Common.giColoreSfondo

            'Imposto il font
            WebText.Font = New Font("Lucida console", Common.giCharSize, FontStyle.Regular)
            WebText.RightMargin = Common.giAvailableWndWidth

            WebText.DeselectAll()
            ' With automatic reading on, speech in progress is stopped and the text is read from
            ' the caret, index 0, to the end. Otherwise the first line goes to braille and speech.
            ' DoEvents lets pending messages run between stopping and restarting.
            If Common.gbAutoReadMode = True Then

                'Fermo tutto
                Call StopAutoRead()
                System.Windows.Forms.Application.DoEvents()

                System.Windows.Forms.Application.DoEvents()
                Call Common.LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                System.Windows.Forms.Application.DoEvents()

            Else
                ' Aggiorno la barra braille
                Call UpdateFirstRowOnBS()

            End If

            Return True

        Catch ex As Exception

            ' The exception message is shown between the shared error prefix and the press-Enter
            ' suffix.
            Dim mex As New Messaggio()
            mex.sLabel = gsMsg_ErroreSpazio & ex.Message & gsMsg_PuntoSpazioPremiInvio
            mex.ShowDialog()

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Fills the box from the forecast service instead of a web page. The place name is mapped to
    ''' its ID, ricerca 0 asks for the three-day data and any other value for the six-day data, and
    ''' a credit line follows after a blank line. It returns False only when the place is not in the
    ''' embedded list, which makes WebIlMeteo_Shown ask again. Otherwise the display and reading
    ''' steps match PrevisioniGiornaliereTempoItalia.
    ''' </summary>
    Private Function addonMeteo(ByVal s As String, ByVal ricerca As Integer) As Boolean


        Dim sIdComuneItaliano As String = GetIDComuneItaliano(s)
        If sIdComuneItaliano = "" Then

            Dim mex1 As New Messaggio()
            mex1.sLabel = s & gsMsg_NonTrovato & gsMsg_SpazioPremiInvio
            mex1.ShowDialog()

            Return False

        End If

        Dim sMsg As String = ""

        If ricerca = 0 Then
            sMsg = sMsg & TalteVan.MeteoWeb.IlMeteoService.GetMeteo3DayInfos(sIdComuneItaliano)
        Else
            sMsg = sMsg & TalteVan.MeteoWeb.IlMeteoService.GetMeteo6DayInfos(sIdComuneItaliano)
        End If


        sMsg = sMsg & vbCrLf & vbCrLf & "Previsioni a cura di ilMeteo.it"

        WebText.Visible = True
        WebText.Focus()

        WebText.Text = sMsg
        WebText.SelectAll()

        'Imposto i colori
        WebText.ForeColor = Common.giColoreTesto
        WebText.BackColor = Common.giColoreSfondo

        'Imposto il font
        WebText.Font = New Font("Lucida console", Common.giCharSize, FontStyle.Regular)
        WebText.RightMargin = Common.giAvailableWndWidth

        WebText.DeselectAll()
        If Common.gbAutoReadMode = True Then

            'Fermo tutto
            Call StopAutoRead()
            System.Windows.Forms.Application.DoEvents()

            System.Windows.Forms.Application.DoEvents()
            Call Common.LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
            System.Windows.Forms.Application.DoEvents()

        Else
            ' Aggiorno la barra braille
            Call UpdateFirstRowOnBS()

        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns the run of digits right after the first "lid=" in s, matched case-insensitively, or
    ''' an empty string. InStr is 1-based, so adding the marker length and subtracting 1 gives the
    ''' 0-based index just after it. In "x?lid=123&amp;a", InStr gives 3, the loop starts at 6 and
    ''' collects "123", stopping at '&amp;'. A marker followed by a non-digit also yields an empty
    ''' string.
    ''' </summary>
    Public Function getIdLuogo(ByVal s As String) As String


        Dim sRis As String = ""
        Dim posizione As Integer = InStr(s, "lid=", CompareMethod.Text)

        If posizione <= 0 Then

            Return ""

        Else

            posizione = posizione + Len("lid=") - 1

            For i As Integer = posizione To s.Length - 1
                Dim c As Char = s.Substring(i, 1)
                If IsNumeric(c) Then
                    sRis = sRis & c
                Else
                    Exit For
                End If
            Next

            Return sRis


        End If

    End Function

    ''' <summary>
    ''' Sends the caret's screen line to the braille display, with the cursor and marks as offsets
    ''' from the line start, and then speaks it. It refreshes iCurrentVideoLine but leaves
    ''' iCurrentVideoLineOld unchanged.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()

        Dim firstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(firstCharIndexOfCurrentLine)

        Dim testoInformatoRigaCorrente As String = ""
        Dim posCursore As Integer = 0
        Dim inizio As Integer = -1
        Dim fine As Integer = -1

        'Ottengo il testo della prima riga
        Call getCurrentTesto1RowAtScreen(WebText, firstCharIndexOfCurrentLine, iCurrentVideoLine, testoInformatoRigaCorrente, posCursore, inizio, fine)
        Braille.BrailleOutString(testoInformatoRigaCorrente, Len(testoInformatoRigaCorrente), True, posCursore, inizio - firstCharIndexOfCurrentLine, fine - firstCharIndexOfCurrentLine)
        Speech.SayString(testoInformatoRigaCorrente, 1)

    End Sub

    ''' <summary>
    ''' Restituisce il corpo della pagina di risultato del meteo,
    ''' secondo il criterio di ricerca impostato.
    ''' </summary>
    ''' <param name="page"></param>
    ''' <returns></returns>
    Public Function ExtractBodyFromTempoItalia(ByVal page As String) As String

        ' Turns raw page HTML into speakable text through string passes whose order matters.
        ' Whitespace is collapsed first, so the labels and day names inserted later are the only
        ' line breaks. The text is then cut to start at today's date label and end before the last
        ' "Tweet", blocks and tags are stripped, and wind directions, units, day and month names
        ' and negative numbers are spelled out. Any exception returns the gsMsg_ErroreAccessoSito
        ' text, which is then shown in place of a forecast.
        Try

            Dim sRes As String = ""

            'A seconda della ricerca effettuata recupero subito la giusta parte della pagina web.
            If ricercaIn = 0 Then
                sRes = page
            End If

            ' VB strings have no escape sequences, so these two lines replace literal backslash-n
            ' and backslash-t pairs. Real line breaks and tabs are folded by the \s+ regex that
            ' follows, which leaves the whole page on one line.
            sRes = sRes.Replace("\n", " ")
            sRes = sRes.Replace("\t", " ")

            ' Sostituisco tutti gli spazi successivi con uno solo
            sRes = System.Text.RegularExpressions.Regex.Replace(sRes, "\s+", " ")
            Dim itemp As Integer
            Dim giornoInizio As String = ""

            ' Builds today's label from the Italian three-letter day plus the unpadded day of the
            ' month, so a Monday the 5th gives "lun 5".
            Select Case Today.DayOfWeek
                Case DayOfWeek.Monday
                    giornoInizio = "lun " & Today.Day

                Case DayOfWeek.Tuesday
                    giornoInizio = "mar " & Today.Day

                Case DayOfWeek.Wednesday
                    giornoInizio = "mer " & Today.Day

                Case DayOfWeek.Thursday
                    giornoInizio = "gio " & Today.Day

                Case DayOfWeek.Friday
                    giornoInizio = "ven " & Today.Day

                Case DayOfWeek.Saturday
                    giornoInizio = "sab " & Today.Day

                Case DayOfWeek.Sunday
                    giornoInizio = "dom " & Today.Day

            End Select

            '''''''''''''''''''''''''''''''''''''
            ' Etichetto i valori e taglio la pagina al giorno corrente
            '''''''''''''''''''''''''''''''''''''
            sRes = sRes.Replace("<td class=" & Chr(34) & "humi" & Chr(34) & ">", vbCrLf & "Umidità ")
            sRes = sRes.Replace("<td class=" & Chr(34) & "press" & Chr(34) & ">", vbCrLf & "Pressione ")
            sRes = sRes.Replace("<td class=" & Chr(34) & "height" & Chr(34) & ">", vbCrLf & "Zero termico ")
            sRes = sRes.Replace("<td class=" & Chr(34) & "tempmin" & Chr(34) & ">", vbCrLf & "Minima ")
            sRes = sRes.Replace("<td class=" & Chr(34) & "tempmax" & Chr(34) & ">", vbCrLf & "Massima ")

            ' Makes two cuts. The first Substring drops everything through the first match of the
            ' label, and the second keeps the text from the next match onward. If the label is
            ' found at 1-based 11, Substring(15) starts right after it, and a later match at
            ' 1-based 40 in the shortened text keeps the text from 0-based 39. When a match is
            ' missing, that cut is skipped.
            itemp = InStr(sRes, giornoInizio, CompareMethod.Text)
            If itemp > 0 Then
                sRes = sRes.Substring(itemp + Len(giornoInizio) - 1)
            Else
                itemp = 0
            End If

            itemp = InStr(sRes, giornoInizio, CompareMethod.Text)
            If itemp > 0 Then
                sRes = sRes.Substring(itemp - 1)
            Else
                itemp = 0
            End If

            '''''''''''''''''''''
            ' Tolgo tutto quello che c'e' nel footer
            '''''''''''''''''''''
            itemp = sRes.LastIndexOf("Tweet")
            ' The footer is cut at the last "Tweet". A match at index 0, or no match, leaves the
            ' text whole.
            If itemp > 0 Then
                sRes = sRes.Substring(0, itemp)
            End If

            ''''''''''''''''''''
            ' Trasformo i nomi dei giorni in parole piu discorsive
            ''''''''''''''''''''
            sRes = sRes.Replace("lun ", vbCrLf & "lunedì ")
            ' Like the line above, each day abbreviation followed by a space starts a new line
            ' under its full Italian name.
            sRes = sRes.Replace("mar ", vbCrLf & "martedì ")
            sRes = sRes.Replace("mer ", vbCrLf & "mercoledì ")
            sRes = sRes.Replace("gio ", vbCrLf & "giovedì ")
            sRes = sRes.Replace("ven ", vbCrLf & "venerdì ")
            sRes = sRes.Replace("sab ", vbCrLf & "sabato ")
            sRes = sRes.Replace("dom ", vbCrLf & "domenica ")

            '''''''''''''''''''''
            ' Elimino tutti i tag Span, Script, Style  e simili
            '''''''''''''''''''''
            sRes = System.Text.RegularExpressions.Regex.Replace(sRes, "<span.*?</span>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            ' Like the line above, each lazy .*? pattern with Singleline removes a block from its
            ' opening tag to the nearest closing tag, even across lines. IgnoreCase makes each
            ' pattern match any letter case.
            sRes = System.Text.RegularExpressions.Regex.Replace(sRes, "<SPAN.*?</SPAN>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)

            sRes = System.Text.RegularExpressions.Regex.Replace(sRes, "<head.*?</head>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            sRes = System.Text.RegularExpressions.Regex.Replace(sRes, "<HEAD.*?</HEAD>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)

            sRes = System.Text.RegularExpressions.Regex.Replace(sRes, "<form.*?</form>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            sRes = System.Text.RegularExpressions.Regex.Replace(sRes, "<FORM.*?</FORM>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)

            sRes = System.Text.RegularExpressions.Regex.Replace(sRes, "<input.*?</input>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            sRes = System.Text.RegularExpressions.Regex.Replace(sRes, "<INPUT.*?</INPUT>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)

            sRes = System.Text.RegularExpressions.Regex.Replace(sRes, "<script.*?</script>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            sRes = System.Text.RegularExpressions.Regex.Replace(sRes, "<SCRIPT.*?</SCRIPT>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)

            sRes = System.Text.RegularExpressions.Regex.Replace(sRes, "<style.*?</style>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            sRes = System.Text.RegularExpressions.Regex.Replace(sRes, "<STYLE.*?</STYLE>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)

            ''''''''''''''''''''''
            ' Se posso sostituisco le parole agli acronimi e vecchi modi di marcare un tag
            ''''''''''''''''''''''
            sRes = Common.ConvertOldWords(sRes)

            ''''''''''''''''''''''''''''''
            'Ora tolgo i tag in senso stretto e metto un a capo ad ogni "<br>"
            '''''''''''''''''''''''''''''''
            sRes = sRes.Replace("<br />", "<br />" & vbCrLf)
            ' Line breaks are appended after br tags before the general tag regex runs, so each br
            ' survives as a line break once the tags themselves are deleted. The regex removes
            ' everything from each '<' to the nearest '>'.
            sRes = sRes.Replace("<br/>", "<br/>" & vbCrLf)
            sRes = Trim(System.Text.RegularExpressions.Regex.Replace(sRes, "<(.|\n)+?>", ""))


            ' tolgo i vbCRLF iniziali
            If sRes.Length > 2 Then
                ' Only one leading CRLF pair is removed, and only when the text is longer than two
                ' characters.
                If sRes.Substring(0, 2) = vbCrLf Then sRes = sRes.Substring(2)

            End If

            ''''''''''''''''''''''''''
            ' Replacing golosi
            ''''''''''''''''''''''''''
            sRes = "Previsioni del tempo a " & Me.sLuogo & vbCrLf & sRes


            ' Normalizzo le direzioni del vento
            sRes = sRes.Replace(" N" & vbCrLf, " Nord" & vbCrLf)
            ' As with the N line above, each abbreviation is matched only between a space and a
            ' line break, so it is replaced only when it stands alone at the end of a line. For
            ' example, " NE" plus CRLF becomes " NordEst" plus CRLF, while an NE inside a word is
            ' untouched.
            sRes = sRes.Replace(" N/NE" & vbCrLf, " Nord/NordEst" & vbCrLf)
            sRes = sRes.Replace(" NE" & vbCrLf, " NordEst" & vbCrLf)
            sRes = sRes.Replace(" E/NE" & vbCrLf, " Est/NordEst" & vbCrLf)
            sRes = sRes.Replace(" E" & vbCrLf, " Est" & vbCrLf)
            sRes = sRes.Replace(" E/SE" & vbCrLf, " Est/SudEst" & vbCrLf)
            sRes = sRes.Replace(" SE" & vbCrLf, " SudEst" & vbCrLf)
            sRes = sRes.Replace(" S/SE" & vbCrLf, " Sud/SudEst" & vbCrLf)
            sRes = sRes.Replace(" S" & vbCrLf, " Sud" & vbCrLf)
            sRes = sRes.Replace(" S/SO" & vbCrLf, " Sud/SudOvest" & vbCrLf)
            sRes = sRes.Replace(" SO" & vbCrLf, " SudOvest" & vbCrLf)
            sRes = sRes.Replace(" O/SO" & vbCrLf, " Ovest/SudOvest" & vbCrLf)
            sRes = sRes.Replace(" O" & vbCrLf, " Ovest" & vbCrLf)
            sRes = sRes.Replace(" O/NO" & vbCrLf, " Ovest/NordOvest" & vbCrLf)
            sRes = sRes.Replace(" NO" & vbCrLf, " Nord Ovest" & vbCrLf)
            sRes = sRes.Replace(" N/NO" & vbCrLf, " Nord/NordOvest" & vbCrLf)

            ' Pressure in hPa is spoken as millibar, which is the same unit size.
            sRes = sRes.Replace(" hPa" & vbCrLf, " millibar" & vbCrLf)

            ' Removes the site's report text for the same place name that the header above uses.
            sRes = sRes.Replace("Segnala il tempo a " & Me.sLuogo, "")

            ' Normalizzo i nomi di meteo e previsioni
            sRes = sRes.Replace("Vento", " " & Common.gsMsg_Vento)
            ' Each label gets a leading space so it stays apart from whatever text precedes it.
            sRes = sRes.Replace("Precipitazioni", " " & Common.gsMsg_Precipitazioni)
            sRes = sRes.Replace("Precipitazioni", " " & Common.gsMsg_Precipitazioni)
            sRes = sRes.Replace("Pressione", " " & Common.gsMsg_Pressione)
            sRes = sRes.Replace("Quota 0°C", " " & Common.gsMsg_QuotaZeroGradi)

            ' Normalizzo le date
            sRes = sRes.Replace("lunedì", vbCrLf & Common.gsMsg_Lunedi)
            ' Combined with the earlier abbreviation pass, each day name ends up preceded by two
            ' line breaks, which gives a blank line before each day.
            sRes = sRes.Replace("martedì", vbCrLf & Common.gsMsg_Martedi)
            sRes = sRes.Replace("mercoledì", vbCrLf & Common.gsMsg_Mercoledi)
            sRes = sRes.Replace("giovedì", vbCrLf & Common.gsMsg_Giovedi)
            sRes = sRes.Replace("venerdì", vbCrLf & Common.gsMsg_Venerdi)
            sRes = sRes.Replace("sabato", vbCrLf & Common.gsMsg_Sabato)
            sRes = sRes.Replace("domenica", vbCrLf & Common.gsMsg_Domenica)

            ' Numeric months are replaced by names, so "12/01" becomes "12 " followed by
            ' gsMsg_Gennaio.
            sRes = sRes.Replace("/01", " " & Common.gsMsg_Gennaio)
            sRes = sRes.Replace("/02", " " & Common.gsMsg_Febbraio)
            sRes = sRes.Replace("/03", " " & Common.gsMsg_Marzo)
            sRes = sRes.Replace("/04", " " & Common.gsMsg_Aprile)
            sRes = sRes.Replace("/05", " " & Common.gsMsg_Maggio)
            sRes = sRes.Replace("/06", " " & Common.gsMsg_Giugno)
            sRes = sRes.Replace("/07", " " & Common.gsMsg_Luglio)
            sRes = sRes.Replace("/08", " " & Common.gsMsg_Agosto)
            sRes = sRes.Replace("/09", " " & Common.gsMsg_Settembre)
            sRes = sRes.Replace("/10", " " & Common.gsMsg_Ottobre)
            sRes = sRes.Replace("/11", " " & Common.gsMsg_Novembre)
            sRes = sRes.Replace("/12", " " & Common.gsMsg_Dicembre)

            ' Month names already written in words are replaced by the Common message versions,
            ' each with a leading space.
            sRes = sRes.Replace("Gennaio", " " & Common.gsMsg_Gennaio)
            sRes = sRes.Replace("Febbraio", " " & Common.gsMsg_Febbraio)
            sRes = sRes.Replace("Marzo", " " & Common.gsMsg_Marzo)
            sRes = sRes.Replace("Aprile", " " & Common.gsMsg_Aprile)
            sRes = sRes.Replace("Maggio", " " & Common.gsMsg_Maggio)
            sRes = sRes.Replace("Giugno", " " & Common.gsMsg_Giugno)
            sRes = sRes.Replace("Luglio", " " & Common.gsMsg_Luglio)
            sRes = sRes.Replace("Agosto", " " & Common.gsMsg_Agosto)
            sRes = sRes.Replace("Settembre", " " & Common.gsMsg_Settembre)
            sRes = sRes.Replace("Ottobre", " " & Common.gsMsg_Ottobre)
            sRes = sRes.Replace("Novembre", " " & Common.gsMsg_Novembre)
            sRes = sRes.Replace("Dicembre", " " & Common.gsMsg_Dicembre)

            sRes = sRes.Replace("Meteo Plus»", "")
            sRes = sRes.Replace("Pioggia: -- (prob. " & vbCrLf, "")

            sRes = sRes.Replace("prob.", "probabilità")
            sRes = sRes.Replace("Temp. Min", "Minima")
            sRes = sRes.Replace("Temp. Max", "Massima")

            'Normalizzo i numeri negativi
            sRes = sRes.Replace(" -1", " meno 1")
            ' Only the first digit is matched, so " -12" becomes " meno 12". A minus that is not
            ' preceded by a space is left as it is.
            sRes = sRes.Replace(" -2", " meno 2")
            sRes = sRes.Replace(" -3", " meno 3")
            sRes = sRes.Replace(" -4", " meno 4")
            sRes = sRes.Replace(" -5", " meno 5")
            sRes = sRes.Replace(" -6", " meno 6")
            sRes = sRes.Replace(" -7", " meno 7")
            sRes = sRes.Replace(" -8", " meno 8")
            sRes = sRes.Replace(" -9", " meno 9")

            ''''''''''''''''''''''
            ' Trim Triple space in one
            ''''''''''''''''''''''
            sRes = Stringhe.CompattaStringa(sRes)

            ' Return Result
            Return sRes

        Catch ex As Exception
            Return gsMsg_ErroreAccessoSito
        End Try

    End Function


    ''' <summary>
    ''' DocumentCompleted is raised once per frame, and the sender's document URL equals e.Url only
    ''' for the top-level document, so the flag is set only when the whole page has loaded.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        If CType(sender, System.Windows.Forms.WebBrowser).Document.Url.Equals(e.Url) Then
            caricamentoCompletato = True

        End If

    End Sub

    ''' <summary>
    ''' Handles function keys before the box processes them. F2 and F3 search with stringaRicerca,
    ''' F5 reads from the caret to the end, and F6 and F7 move by sentence. F9 to F12 change and
    ''' announce the synthesis volume and rate without stopping reading. Ctrl stops reading, and Alt
    ''' (Keys.Menu) opens the menu loop.
    ''' </summary>
    Private Sub WebText_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles WebText.PreviewKeyDown
        ' Utilizzata per interrompere la lettura automatica del testo all inizio del trapping della tastiera.

        Dim iCont As Integer = 0

        Select Case e.KeyCode


            Case Keys.F2
                Call StopAutoRead()


                Call Common.Trova(WebText, Me.stringaRicerca)


            Case Keys.F3
                Call StopAutoRead()
                Call Common.TrovaSuccessivo(WebText, stringaRicerca)


            Case Keys.F5

                Call StopAutoRead()

                System.Windows.Forms.Application.DoEvents()

                System.Windows.Forms.Application.DoEvents()
                Call Common.LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                System.Windows.Forms.Application.DoEvents()

            Case Keys.F6
                Call StopAutoRead()

                VaiAllaFrasePrecedente(WebText)


            Case Keys.F7
                Call StopAutoRead()

                VaiAllaFraseSuccessiva(WebText)

            Case Keys.F9
                Speech.AbbassaVolumeSintesi()
                Speech.SayString(gsMsg_Volume & " " & volumeSintesi, 0)

            Case Keys.F10
                Speech.AlzaVolumeSintesi()
                Speech.SayString(gsMsg_Volume & " " & volumeSintesi, 0)

            Case Keys.F11
                Speech.AbbassaVelocitaSintesi()
                Speech.SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)

            Case Keys.F12
                Speech.AlzaVelocitaSintesi()
                Speech.SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)

            ' Ctrl pressed alone acts as a silence key: it stops reading without moving anything.
            Case Keys.ControlKey
                Call StopAutoRead()


            ' The main menu is rebuilt and shown on each pass. Escape leaves the loop, and
            ' choosing gsMenu_Indietro in a submenu falls out of the inner Select and back to the
            ' main menu. Any other choice performs its action and leaves the handler.
            Case Keys.Menu

                Call StopAutoRead()
                Dim s2 As String

                While True

                    Dim menuMeteo As New SelezionaStringaInLista()
                    menuMeteo.sLabel = gsMsg_SelezionaSpazio
                    iCont = 0

                    ' The For Each variable only drives the count. Items are read by index, so the
                    ' menu keeps the order of the shared array.
                    For Each s2 In Elenco_Menu_Internet_IlMeteo
                        ReDim Preserve menuMeteo.stringhe(iCont)
                        menuMeteo.stringhe(iCont) = Elenco_Menu_Internet_IlMeteo(iCont)
                        iCont = iCont + 1
                    Next

                    menuMeteo.ShowDialog()


                    If menuMeteo.escape Then

                        Exit While

                    Else

                        Dim sottomenu As New SelezionaStringaInLista()

                        Select Case menuMeteo.sResult


                            Case gsMenu_TornaAllaPagina
                                WebText.Focus()
                                Exit Sub
                            Case gsMenu_Documento

                                sottomenu.sLabel = gsMsg_SelezionaSpazio
                                iCont = 0

                                For Each s2 In Elenco_Menu_Internet_IlMeteo_Documento
                                    ReDim Preserve sottomenu.stringhe(iCont)
                                    sottomenu.stringhe(iCont) = Elenco_Menu_Internet_IlMeteo_Documento(iCont)
                                    iCont = iCont + 1
                                Next

                                sottomenu.ShowDialog()

                                If sottomenu.escape = False Then


                                    Select Case sottomenu.sResult

                                        Case gsMenu_SalvaDocumento


                                            ' Selecting all, deselecting and putting the caret at
                                            ' 0 leaves the box in a known state before SalvaDoc
                                            ' takes it. On success the title shows the current
                                            ' file name, otherwise only the plain title.
                                            WebText.SelectAll()
                                            WebText.DeselectAll()
                                            WebText.SelectionStart = 0

                                            If Common.SalvaDoc(WebText, sNomeFileCorrente, bFileModificato, Nothing) = True Then

                                                Me.Text = gsMenu_IlMeteo & " - " & sNomeFileCorrente.ToString

                                            Else

                                                Me.Text = gsMenu_IlMeteo

                                            End If

                                            'Seleziono l'intero testo
                                            WebText.SelectAll()
                                            ' After saving, the margin is applied again and the
                                            ' caret goes back to the start.
                                            WebText.RightMargin = Common.giAvailableWndWidth
                                            WebText.DeselectAll()

                                            WebText.SelectionStart = 0

                                            Exit Sub

                                        Case gsMenu_SalvaDocumentoConNome


                                            WebText.SelectAll()
                                            WebText.DeselectAll()
                                            WebText.SelectionStart = 0

                                            If Common.SalvaDocConNome(WebText, sNomeFileCorrente, bFileModificato, Nothing) = True Then

                                                Me.Text = gsMenu_IlMeteo & " - " & sNomeFileCorrente.ToString

                                            Else

                                                Me.Text = gsMenu_IlMeteo

                                            End If

                                            'Seleziono l'intero testo
                                            WebText.SelectAll()
                                            WebText.RightMargin = Common.giAvailableWndWidth
                                            WebText.DeselectAll()

                                            WebText.SelectionStart = 0

                                            Exit Sub

                                        Case gsMenu_Indietro

                                        Case Else
                                            Exit Sub
                                    End Select

                                End If

                            Case gsMenu_Modifica

                                sottomenu.sLabel = gsMsg_SelezionaSpazio
                                iCont = 0

                                For Each s2 In Elenco_Menu_Internet_IlMeteo_Modifica
                                    ReDim Preserve sottomenu.stringhe(iCont)
                                    sottomenu.stringhe(iCont) = Elenco_Menu_Internet_IlMeteo_Modifica(iCont)
                                    iCont = iCont + 1
                                Next

                                sottomenu.ShowDialog()

                                If sottomenu.escape = False Then


                                    Select Case sottomenu.sResult


                                        Case gsMenu_InizioSelezione
                                            ' The start mark is the caret position, and
                                            ' gsMenu_FineSelezione later selects from it to the
                                            ' caret.
                                            Me.inizioSelezione = WebText.SelectionStart
                                            Exit Sub

                                        Case gsMenu_FineSelezione
                                            Me.fineSelezione = WebText.SelectionStart
                                            ' Selects from the start mark up to, but not
                                            ' including, the caret. Marks at 10 and 25 select 15
                                            ' characters, indexes 10 to 24.
                                            WebText.Select(Me.inizioSelezione, Me.fineSelezione - Me.inizioSelezione)
                                            Exit Sub

                                        Case gsMenu_SelezionaTutto
                                            WebText.SelectAll()
                                            Exit Sub

                                        Case gsMenu_Copia
                                            WebText.Copy()
                                            Exit Sub

                                        Case gsMenu_Indietro

                                        Case Else
                                            Exit Sub
                                    End Select

                                End If

                            Case gsMenu_Vai

                                sottomenu.sLabel = gsMsg_SelezionaSpazio
                                iCont = 0

                                For Each s2 In Elenco_Menu_Internet_IlMeteo_Vai
                                    ReDim Preserve sottomenu.stringhe(iCont)
                                    sottomenu.stringhe(iCont) = Elenco_Menu_Internet_IlMeteo_Vai(iCont)
                                    iCont = iCont + 1
                                Next

                                sottomenu.ShowDialog()

                                If sottomenu.escape = False Then


                                    Select Case sottomenu.sResult


                                        Case gsMenu_Trova
                                            Call Common.Trova(WebText, Me.stringaRicerca)
                                            Exit Sub


                                        Case gsMenu_TrovaSuccessivo
                                            Call Common.TrovaSuccessivo(WebText, Me.stringaRicerca)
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

                                        Case Else
                                            Exit Sub
                                    End Select

                                End If

                            Case gsMenu_Leggi

                                sottomenu.sLabel = gsMsg_SelezionaSpazio
                                iCont = 0

                                For Each s2 In Elenco_Menu_Internet_IlMeteo_Leggi
                                    ReDim Preserve sottomenu.stringhe(iCont)
                                    sottomenu.stringhe(iCont) = Elenco_Menu_Internet_IlMeteo_Leggi(iCont)
                                    iCont = iCont + 1
                                Next

                                sottomenu.ShowDialog()

                                If sottomenu.escape = False Then


                                    Select Case sottomenu.sResult

                                        Case gsMenu_LeggiTestoSel
                                            LeggiIlTestoSelezionato(WebText)
                                            Exit Sub


                                        ' Reading from the start to the caret and reading from the
                                        ' caret to the end both stop current speech and pump
                                        ' messages before starting, in the same way as F5.
                                        Case gsMenu_LeggiDaInizioAlCursore
                                            'Leggo dall'inizio del testo fino al cursore
                                            Call StopAutoRead()
                                            System.Windows.Forms.Application.DoEvents()

                                            System.Windows.Forms.Application.DoEvents()
                                            Call LeggiDallInizioAlCursore(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                            System.Windows.Forms.Application.DoEvents()

                                            Exit Sub

                                        Case gsMenu_LeggiDaCursoreAllaFine
                                            'Setto la modalità leggi dal cursore alla fine
                                            Call StopAutoRead()
                                            System.Windows.Forms.Application.DoEvents()

                                            System.Windows.Forms.Application.DoEvents()
                                            Call LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                            System.Windows.Forms.Application.DoEvents()

                                            Exit Sub

                                        Case gsMenu_LeggiFraseCorrente
                                            LeggiFraseCorrente(WebText)
                                            Exit Sub

                                        Case gsMenu_Indietro

                                        Case Else
                                            Exit Sub
                                    End Select

                                End If


                            Case gsMenu_Esci
                                Me.Close()
                                Exit Sub

                            Case Else
                                Exit Sub

                        End Select

                    End If


                End While

            Case Else
        End Select

    End Sub


    ''' <summary>
    ''' Gives feedback after every key once the caret has moved. The braille line is always
    ''' refreshed and a changed selection is spoken; otherwise the key decides what is said.
    ''' Vertical moves and other keys fall to LeggiRiga, which speaks the line only when its index
    ''' differs from iCurrentVideoLineOld, so moving within one line stays quiet.
    ''' </summary>
    Private Sub WebText_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WebText.KeyUp


        'Segnalo le lettere, parole, righe
        Select Case e.KeyCode

            Case Else
                'Calcolo la linea sullo schermo in cui sono
                Dim firstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine
                iCurrentVideoLine = WebText.GetLineFromCharIndex(firstCharIndexOfCurrentLine)


                Dim testoInformatoRigaCorrente As String = ""
                Dim posCursore As Integer = 0
                Dim inizio As Integer = -1
                Dim fine As Integer = -1

                'Ottengo il testo della riga corrente "normalizzata" nel caso venga letto il numero di riga
                Call getCurrentTesto1RowAtScreen(WebText, firstCharIndexOfCurrentLine, iCurrentVideoLine, testoInformatoRigaCorrente, posCursore, inizio, fine)
                Braille.BrailleOutString(testoInformatoRigaCorrente, Len(testoInformatoRigaCorrente), True, posCursore, inizio - firstCharIndexOfCurrentLine, fine - firstCharIndexOfCurrentLine)

                'Se è cambiato il testo selezionato lo leggo
                sSelectedText = WebText.SelectedText.ToString()

                ' A selection cleared back to empty only updates the stored value and says
                ' nothing.
                If sSelectedText <> sSelectedTextOld Then

                    sSelectedTextOld = sSelectedText

                    If sSelectedText <> "" Then
                        Speech.SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
                    End If

                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine


                    End If

                Else

                    'Determino se sto tornando a capo, visto dalla parte sinistra,
                    'con la freccia destra
                    Select Case e.KeyCode

                        ' Home announces the line start and Ctrl+Home the document start. The
                        ' Shift variants reach this point only when the selection did not change,
                        ' and then they read the line.
                        Case Keys.Home
                            If ((ModifierKeys And Keys.Control) = Keys.Control) Then
                                If ((ModifierKeys And Keys.Shift) = Keys.Shift) Then
                                    GoTo LeggiRiga
                                Else
                                    Speech.SayString(gsMsg_InizioDocumento, 1)
                                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                        iCurrentVideoLineOld = iCurrentVideoLine

                                    End If
                                End If

                            Else
                                If ((ModifierKeys And Keys.Shift) = Keys.Shift) Then
                                    GoTo LeggiRiga
                                Else
                                    Speech.SayString(gsMsg_InizioRiga, 1)
                                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                        iCurrentVideoLineOld = iCurrentVideoLine

                                    End If
                                End If
                            End If

                        Case Keys.End
                            If ((ModifierKeys And Keys.Control) = Keys.Control) Then
                                If ((ModifierKeys And Keys.Shift) = Keys.Shift) Then
                                    GoTo LeggiRiga
                                Else
                                    Speech.SayString(gsMsg_FineDocumento, 1)
                                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                        iCurrentVideoLineOld = iCurrentVideoLine

                                    End If
                                End If
                            Else
                                If ((ModifierKeys And Keys.Shift) = Keys.Shift) Then
                                    GoTo LeggiRiga
                                Else
                                    Speech.SayString(gsMsg_FineRiga, 1)
                                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                        iCurrentVideoLineOld = iCurrentVideoLine

                                    End If
                                End If
                            End If

                        ' Ctrl+Left/Right speaks the word at the caret, or the line when the caret
                        ' is not on a word. Plain Left/Right speaks the character after the caret,
                        ' or the line at the end of the text where there is no such character.
                        Case Keys.Right, Keys.Left

                            If ((ModifierKeys And Keys.Control) = Keys.Control) Then

                                If ((ModifierKeys And Keys.Shift) = Keys.Shift) Then

                                    GoTo LeggiRiga

                                Else

                                    Dim testoInformatoParolaCorrente As String = GetParolaCorrente(WebText)
                                    Select Case testoInformatoParolaCorrente
                                        Case ""
                                            GoTo LeggiRiga
                                        Case Else

                                            Speech.SayString(testoInformatoParolaCorrente, 1)
                                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                                iCurrentVideoLineOld = iCurrentVideoLine

                                            End If

                                    End Select

                                End If

                            Else

                                If ((ModifierKeys And Keys.Shift) = Keys.Shift) Then

                                    If WebText.SelectionStart >= WebText.TextLength Then
                                        GoTo LeggiRiga
                                    Else

                                        GoTo LeggiRiga
                                    End If

                                Else

                                    If WebText.SelectionStart >= WebText.TextLength Then
                                        GoTo LeggiRiga
                                    Else

                                        ' The character at SelectionStart is the one just after
                                        ' the caret.
                                        Speech.SayCar(WebText.Text.Chars(WebText.SelectionStart))
                                        If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                            iCurrentVideoLineOld = iCurrentVideoLine

                                        End If

                                    End If

                                End If

                            End If

                        Case Else
' Lines that are empty or hold only whitespace, CR or LF are announced with gsMsg_RigaVuota
' instead of being spoken as nothing.
LeggiRiga:
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine

                                If testoInformatoRigaCorrente = "" Or testoInformatoRigaCorrente = vbCr Or Trim(testoInformatoRigaCorrente) = "" Or testoInformatoRigaCorrente = vbLf Then
                                    Speech.SayString(gsMsg_RigaVuota, 1)
                                    Exit Sub
                                Else
                                    Speech.SayString(testoInformatoRigaCorrente, 1)
                                End If
                            End If

                    End Select

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Any key combination that includes Alt is reported as handled, so the form's standard command
    ''' processing never acts on it.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean

        If ((keyData And Keys.Alt) = Keys.Alt) Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' GESTIONE DEL FOCUS
    ' Salvo il riferimento al controllo che ha realmente il focus
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub WebText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.Enter
        ' Common's current-control and current-form references tell the shared reading and braille
        ' helpers which box and form to act on. Enter and GotFocus set them, and Leave and
        ' LostFocus clear them to Nothing.
        Common.CurrentControlRTB_ReadOnly = WebText
        Common.CurrentMe = Me
    End Sub

    Private Sub WebText_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebText.GotFocus
        CurrentControlRTB_ReadOnly = WebText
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
    ''' Progress callback during automatic reading, where iPos is an offset from
    ''' autoReadStartPosition. With a start of 120 and iPos 35, the caret goes to 155. The routine
    ''' moves the caret, optionally highlights the current word, and refreshes braille only when the
    ''' screen line changes. Once iPos + iLenght reaches autoReadEndPosition it waits for the
    ''' synthesizer and stops. Calls made while autoReadMode is off do nothing.
    ''' </summary>
    Public Sub UpdatePositionDuringAutoRead(ByVal iPos As Long, ByVal iLenght As Long)

        If autoReadMode Then
            'Update the cursor position in the RichTextBox so the user can see the reading text
            Dim absoluteCharIndex As Integer = autoReadStartPosition + CInt(iPos)
            ' Positions at or past the end of the text skip the caret update but still reach the
            ' end check below.
            If absoluteCharIndex < WebText.Text.Length Then
                WebText.SelectionStart = absoluteCharIndex


                'Metodo alternativo per il calcolo della parola da far vedere
                If gbAutoReadModeKaraoke Then

                    Try

                        ' Karaoke mode selects from the caret up to the next whitespace, or to the
                        ' end of the text, and any exception leaves the selection as it was.
                        Dim ii As Integer = absoluteCharIndex + 1

                        ' Scanning starts one past the caret, so at least one character is
                        ' selected. In "sole e vento" with the caret at 0, the scan stops at the
                        ' space at index 4 and selects "sole".
                        While ii < WebText.Text.Length

                            If Char.IsWhiteSpace(WebText.Text.Substring(ii, 1)) Then
                                Exit While
                            End If

                            ii = ii + 1

                        End While

                        WebText.Select(absoluteCharIndex, ii - absoluteCharIndex)

                    Catch ex As Exception

                    End Try


                End If


                ' iCurrentVideoLineOld is shared with the key handlers, so a line that a key has
                ' already announced is not sent to braille again here.
                iCurrentVideoLine = WebText.GetLineFromCharIndex(absoluteCharIndex)

                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine

                    If Common.useBraille = True Then


                        Dim firstCharIndexOfCurrentLine As Integer = WebText.GetFirstCharIndexOfCurrentLine
                        Dim testoInformatoRigaCorrente As String = ""
                        Dim posCursore As Integer = 0
                        Dim inizio As Integer = -1
                        Dim fine As Integer = -1

                        'Ottengo il testo della prima riga
                        Call Common.getCurrentTesto1RowAtScreen(WebText, firstCharIndexOfCurrentLine, iCurrentVideoLine, testoInformatoRigaCorrente, posCursore, inizio, fine)
                        System.Windows.Forms.Application.DoEvents()
                        Call Braille.BrailleOutString(testoInformatoRigaCorrente, Len(testoInformatoRigaCorrente), True, posCursore, inizio - firstCharIndexOfCurrentLine, fine - firstCharIndexOfCurrentLine)
                    End If
                End If

            End If


            'Check to see if we have reached end of selection for autoread
            If (CInt(iPos) + CInt(iLenght)) >= Me.autoReadEndPosition Then


                ' WaitUntilDone(1) is polled with DoEvents between calls so the form stays
                ' responsive until it returns True, and then StopAutoRead clears the mode.
                Do
                    System.Windows.Forms.Application.DoEvents()
                Loop While Not Common.sintesi.WaitUntilDone(1)

                Call Me.StopAutoRead()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Can be called whether or not reading is active. It clears autoReadMode, which makes
    ''' UpdatePositionDuringAutoRead ignore later callbacks, and stops speech when speech output is
    ''' enabled.
    ''' </summary>
    Public Sub StopAutoRead()
        If autoReadMode Then

            'Set flag to off
            autoReadMode = False

        End If

        'Stop the speech :-)
        If useSpeech = True Then Speech.StopSpeech()

    End Sub

    ''' <summary>
    ''' Escape on the form, and likewise in the box, stops reading before closing.
    ''' </summary>
    Private Sub WebIlMeteo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = ChrW(Keys.Escape) Then
            Call StopAutoRead()
            Me.Close()
        End If

    End Sub

    Private Sub WebText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles WebText.KeyPress

        If e.KeyChar = ChrW(Keys.Escape) Then
            Call StopAutoRead()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs the request cycle after the form appears: it maximizes in full-screen mode, asks for
    ''' the kind and place, and loads the forecast. Cancelling announces the cancelled search and
    ''' closes the form. A place missing from the municipality list sends control back to
    ''' tornaDaCapo, so the prompts repeat until a known place is entered or the user cancels.
    ''' </summary>
    Private Sub WebIlMeteo_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown


        If Common.bFullScreen Then
            statoForm.Maximize(Me)
        End If

tornaDaCapo:

        If Not RichiestaPaeseELocalita() Then

            Dim mex As New Messaggio()
            mex.sLabel = gsMsg_RicercaAnnullata
            mex.ShowDialog()

            Me.Close()
            Exit Sub

        Else

            If Not addonMeteo(sLuogo, ricercaIn) Then
                GoTo tornaDaCapo
            End If

        End If

    End Sub

    ''' <summary>
    ''' Performs a synchronous GET and reads the whole body as UTF-8. A WebException returns
    ''' Nothing, and its error response, if there is one, is closed in Finally like a normal
    ''' response. Any other exception propagates to the caller. creds may be Nothing, which is what
    ''' GetDataFromTempoItaliaWebSite passes.
    ''' </summary>
    Shared Function RetrieveUri(ByVal uriName As String, ByVal creds As System.Net.NetworkCredential) As String

        Dim resp As System.Net.HttpWebResponse = Nothing

        Try

            Dim req As System.Net.HttpWebRequest = System.Net.HttpWebRequest.Create(uriName)
            ' AuthenticationLevel None requests no mutual authentication for the request.
            req.AuthenticationLevel = System.Net.Security.AuthenticationLevel.None
            req.Credentials = creds
            resp = req.GetResponse()

            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(resp.GetResponseStream(), System.Text.Encoding.UTF8)
            Dim sdata As String = sr.ReadToEnd()

            sr.Close()

            Return sdata

        Catch wex As System.Net.WebException

            resp = wex.Response

            Return Nothing

        Finally

            If Not IsNothing(resp) Then resp.Close()

        End Try

    End Function

    ''' <summary>
    ''' Wraps RetrieveUri so that any failure, not only a WebException, becomes Nothing, which
    ''' PrevisioniGiornaliereTempoItalia reports as no answer from the server.
    ''' </summary>
    Private Function GetDataFromTempoItaliaWebSite(ByVal sResource As String) As String
        Try

            Dim creds As System.Net.NetworkCredential = Nothing
            Dim sUri As String = sResource

            Try
                Return RetrieveUri(sUri, creds)
            Catch ex As Exception
                Return Nothing
            End Try


        Catch ex As Exception

            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' Adds one per Elapsed event, so elapsedSeconds counts roughly the seconds since the timer was
    ''' started.
    ''' </summary>
    Private Sub timerTicks() Handles wbLoadingTimer.Elapsed
        elapsedSeconds += 1
    End Sub

    Private Sub WebIlMeteo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' Looks up a municipality ID in the embedded resource, which holds one entry per line. The
    ''' first space-separated token is the ID, and the rest, trimmed and lower-cased, is the name.
    ''' Matching ignores letter case on both sides, so "ROMA" finds a line named "Roma". No match,
    ''' or any exception, returns an empty string.
    ''' </summary>
    Private Function GetIDComuneItaliano(ByVal sNomeComune As String) As String

        Try

            Dim sAll As String = My.Resources.Comuni_IlMeteo
            ' Splitting on CR alone leaves any LF at the start of the next line, and Trim removes
            ' it. A blank line gives an empty ID and name, which is the same value as the
            ' not-found result.
            Dim asAll() As String = sAll.Split(Chr(13))
            For Each sLine As String In asAll
                sLine = sLine.Trim
                Dim aus As String() = sLine.Split(Chr(32))
                Dim sId = aus(0)
                Dim sNome = sLine.Substring(sId.Length)
                sNome = sNome.Trim
                sNome = sNome.ToLower

                If sNome = sNomeComune.ToLower Then
                    Return sId
                End If

            Next

            Return ""

        Catch ex As Exception

            Return ""

        End Try

    End Function

End Class
End Namespace
