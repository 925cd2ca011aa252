' Lets the user pick one of the newspaper issues found on an FTP server for the last ten days,
' download and unpack it, then choose an edition, a section and an article, and show that article
' in a text viewer. WebIlGazzettino_Shown runs the whole process through GestisciGazzettino, which
' shows a chain of list dialogs and steps back through GoTo labels when the user presses Escape.
' After an edition is extracted, GetSectionsAndPagesFromPagineXMLFile fills the per-edition
' section lists from pagine.xml. GetArticlesFromEdizione then uses those lists to map each page to
' a section while it fills the per-edition article arrays, so the sections must be built first.
' While all this runs, the read-only box WebText shows status messages, and its key, click and
' auto-read handlers send the current line, word or character to Braille and speech.
Imports System.Xml
Imports System.IO
Imports System.Collections.ObjectModel

Public Class WebIlGazzettino

#Region "Dichiarazione Variabili"
    ''' <summary>
    ''' Base FTP URL. Archive names are appended to it as the newspaper code, then the date string,
    ''' then ".tar.gz", both when checking which issues exist and when downloading one.
    ''' </summary>
    Dim ServerIP As String = "ftp://203.0.113.10/"
    ''' <summary>
    ''' Used only to maximise the form when the global full-screen flag is set.
    ''' </summary>
    Dim statoForm As New FormState
    ''' <summary>
    ''' True while a read started by LeggiDalCursoreAllaFine or LeggiDallInizioAlCursore is running;
    ''' UpdatePositionDuringAutoRead ignores position callbacks unless it is set, and StopAutoRead
    ''' clears it.
    ''' </summary>
    Dim autoReadMode As Boolean = False
    ''' <summary>
    ''' Character index in WebText that the reading started from. The speech offsets reported to
    ''' UpdatePositionDuringAutoRead are added to it to place the caret.
    ''' </summary>
    Dim autoReadStartPosition As Integer = 0
    ''' <summary>
    ''' Passed by reference to the reading routines. UpdatePositionDuringAutoRead compares it with
    ''' the reported offset plus length to decide when reading has reached its end.
    ''' </summary>
    Dim autoReadEndPosition As Integer = 0
    ''' <summary>
    ''' Index of the WebText line that holds the caret, refreshed by every key, click and auto-read
    ''' handler before it is compared with iCurrentVideoLineOld.
    ''' </summary>
    Dim iCurrentVideoLine As Integer = 0
    ''' <summary>
    ''' Line index last seen by the handlers. A line is spoken or sent to Braille during auto read
    ''' only when iCurrentVideoLine differs from this value, and this value is then updated so the
    ''' same line is not repeated.
    ''' </summary>
    Dim iCurrentVideoLineOld As Integer = 0
    ''' <summary>
    ''' Selected text read after a click or key, compared with sSelectedTextOld so a selection is
    ''' announced only when it changes.
    ''' </summary>
    Dim sSelectedText As String = ""
    ''' <summary>
    ''' Last selection that was announced.
    ''' </summary>
    Dim sSelectedTextOld As String = ""
    ''' <summary>
    ''' File name of the saved document, passed by reference to SalvaDoc and SalvaDocConNome and
    ''' then shown in the form title after a successful save.
    ''' </summary>
    Dim sNomeFileCorrente As String = ""			'Nome del file
    ''' <summary>
    ''' Modified flag passed by reference to the save routines together with sNomeFileCorrente.
    ''' </summary>
    Dim bFileModificato As Boolean = False			'True - Il file è stato modificato
    ''' <summary>
    ''' Caret position stored by the "start selection" menu item; the "end selection" item later
    ''' selects from here.
    ''' </summary>
    Dim inizioSelezione As Integer = 0
    ''' <summary>
    ''' Caret position stored by the "end selection" menu item.
    ''' </summary>
    Dim fineSelezione As Integer = 0
    ''' <summary>
    ''' Search text kept between calls, so that F3 or "find next" continues the search started with
    ''' F2 or "find".
    ''' </summary>
    Dim stringaRicerca As String = ""
    ''' <summary>
    ''' Prefix of the archive names on the server and in the local folder, for example the code
    ''' followed by the date string and ".tar.gz".
    ''' </summary>
    Dim SIGLA_GAZZETTINO = "GAZ"
    ''' <summary>
    ''' Title shown in the form caption, alone or followed by the saved file name.
    ''' </summary>
    Dim NOME_TESTATA_GAZZETTINO = "Il Gazzettino"
    ''' <summary>
    ''' Edition names offered to the user. GestisciGazzettino turns "Nazionale" into "PG-VE" and
    ''' "Udine" into "PG-UD"; the other names are used as they are, as folder names and as edition
    ''' codes.
    ''' </summary>
    Dim EDIZIONI_GAZZETTINO() As String = {"Nazionale", "Belluno", "Padova", "Pordenone", "Rovigo", "Treviso", "Udine", "Venezia"}

    ''' <summary>
    ''' One list per edition of SEZIONE_GIORNALE_CGR items, each pairing a section name with the
    ''' page numbers that belong to it. InitSections creates or clears the lists and
    ''' GetSectionsAndPagesFromPagineXMLFile fills them in the order the sections first appear.
    ''' </summary>
    Dim PG_VE_Sections As ArrayList
    Dim BELLUNO_Sections As ArrayList
    Dim PADOVA_Sections As ArrayList
    Dim PORDENONE_Sections As ArrayList
    Dim ROVIGO_Sections As ArrayList
    Dim TREVISO_Sections As ArrayList
    Dim PG_UD_Sections As ArrayList
    Dim VENEZIA_Sections As ArrayList


    ''' <summary>
    ''' One array per edition of the articles read from disk. AddArticleToSection grows an array by
    ''' one element at a time, and GestisciGazzettino sets all eight back to Nothing before each
    ''' load, so only the latest load is kept.
    ''' </summary>
    Dim PG_VE_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim BELLUNO_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim PADOVA_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim PORDENONE_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim ROVIGO_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim TREVISO_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim PG_UD_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim VENEZIA_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
#End Region

#Region "TEMPLATE WebForm"

    ''' <summary>
    ''' Applies the global text colour, background colour and character size to the form and to
    ''' WebText, and sets the right margin so lines wrap at the available window width.
    ''' </summary>
    Private Sub WebIlGazzettino_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        WebText.ForeColor = giColoreTesto
        WebText.BackColor = giColoreSfondo
        WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
        WebText.RightMargin = giAvailableWndWidth
    End Sub

    ''' <summary>
    ''' Handles a press on Braille cell numCR, a 1-based position on the current line: the caret
    ''' moves to line start plus numCR minus 1. For example, with the line starting at index 120 and
    ''' numCR 5, the caret goes to 124. Nothing happens unless that index falls inside the line's
    ''' text, which getCurrentTesto1RowAtScreen returns into currentCleanText.
    ''' </summary>
    Public Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)
        Dim iCurrentFirstCharIndexOfLine As Integer
        Dim iCurrentSelectionStart As Integer
        Dim iCurrentSelectionEnd As Integer
        Dim currentCleanText As String = ""
        Dim currentTextOffset As Integer = 0
        Dim currentSelectionStartOffset As Integer = -1
        Dim currentSelectionEndOffset As Integer = -1
        Dim currentStartCharIndex As Integer
        Dim currentEndCharIndex As Integer

        iCurrentFirstCharIndexOfLine = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iCurrentFirstCharIndexOfLine)

        iCurrentSelectionStart = iCurrentFirstCharIndexOfLine + numCR - 1
        iCurrentSelectionEnd = iCurrentSelectionStart

        getCurrentTesto1RowAtScreen(WebText, iCurrentFirstCharIndexOfLine, iCurrentVideoLine, currentCleanText, currentTextOffset, currentSelectionStartOffset, currentSelectionEndOffset)

        currentStartCharIndex = iCurrentFirstCharIndexOfLine
        ' Last index of the line, inclusive. With an empty line the end is one less than the
        ' start, so the range test below fails and the caret does not move.
        currentEndCharIndex = currentStartCharIndex + currentCleanText.Length() - 1

        ' With the example above and 40 characters of text, indexes 120 to 159 are accepted; a
        ' press past the end of a short line does nothing.
        If iCurrentSelectionStart >= currentStartCharIndex And iCurrentSelectionStart <= currentEndCharIndex Then
            WebText.SelectionStart = iCurrentFirstCharIndexOfLine + numCR - 1
            WebText.DeselectAll()
            ' Sends the whole line with the cursor at cell numCR minus 1 and -1 for both selection
            ' bounds, then passes the text from the new caret onward to SayCar.
            BrailleOutString(currentCleanText, (Len(currentCleanText)), True, numCR - 1, -1, -1)
            SayCar(WebText.Text.Substring(WebText.SelectionStart))
        End If
    End Sub

    ''' <summary>
    ''' Handles a double press on Braille cell numCR. It moves the caret the same way as
    ''' OnCRMoveCursorRtbReadOnly, selects the word at that position, sends the line to Braille with
    ''' the word bounds, and announces the selection when it has changed.
    ''' </summary>
    Public Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)
        Dim iCurrentFirstCharIndexOfLine As Integer
        Dim iCurrentSelectionStart As Integer
        Dim iCurrentSelectionEnd As Integer
        Dim currentCleanText As String = ""
        Dim currentTextOffset As Integer = 0
        Dim currentSelectionStartOffset As Integer = -1
        Dim currentSelectionEndOffset As Integer = -1
        Dim currentStartCharIndex As Integer
        Dim currentEndCharIndex As Integer

        iCurrentFirstCharIndexOfLine = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iCurrentFirstCharIndexOfLine)

        iCurrentSelectionStart = iCurrentFirstCharIndexOfLine + numCR - 1
        iCurrentSelectionEnd = iCurrentSelectionStart

        getCurrentTesto1RowAtScreen(WebText, iCurrentFirstCharIndexOfLine, iCurrentVideoLine, currentCleanText, currentTextOffset, currentSelectionStartOffset, currentSelectionEndOffset)

        currentStartCharIndex = iCurrentFirstCharIndexOfLine
        currentEndCharIndex = currentStartCharIndex + currentCleanText.Length() - 1

        If iCurrentSelectionStart >= currentStartCharIndex And iCurrentSelectionStart <= currentEndCharIndex Then
            WebText.SelectionStart = iCurrentFirstCharIndexOfLine + numCR - 1
            Dim sPar As String = ""
            Dim iStart As Integer
            Dim iEnd As Integer
            ' Returns the word at the caret together with its first and last character indexes,
            ' both inclusive, which Select below relies on.
            GetParolaAlCursoreFromRTB(WebText, sPar, iStart, iEnd)
            ' When iEnd is smaller than iStart, no word was found and nothing is selected or
            ' announced.
            If iEnd >= iStart Then
                WebText.DeselectAll()
                ' Inclusive bounds become a length: a word from 130 to 134 selects 5 characters.
                ' With the line starting at 120, Braille then gets the cursor at 14 and the
                ' selection from 10 to 14.
                WebText.Select(iStart, iEnd - iStart + 1)
                BrailleOutString(currentCleanText, (Len(currentCleanText)), True, iEnd - iCurrentFirstCharIndexOfLine, iStart - iCurrentFirstCharIndexOfLine, iEnd - iCurrentFirstCharIndexOfLine)
                sSelectedText = WebText.SelectedText.ToString
                ' Speaks only when the selection differs from the last one announced, so a second
                ' double press on the same word stays silent.
                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText
                    If sSelectedText <> "" Then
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
    ''' Lets other modules set the line index that this form compares with iCurrentVideoLineOld.
    ''' </summary>
    Public Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub

    ''' <summary>
    ''' Returns the line index last stored by a handler or by SetCurrentVideoLine.
    ''' </summary>
    Public Function GetCurrentVideoLine() As Integer
        GetCurrentVideoLine = iCurrentVideoLine
    End Function

    'Aggiorna la riga in prima posizione se la posizione corrente del cursore è a inizio riga
    Private Sub UpdateFirstRowOnBS()
        Dim iCurrentFirstCharIndexOfLine As Integer
        Dim currentTextOffset As Integer = 0
        Dim currentSelectionStartOffset As Integer = -1
        Dim currentSelectionEndOffset As Integer = -1

        ' The line is found from the caret position, so the caller must have set the text and
        ' caret before calling.
        iCurrentFirstCharIndexOfLine = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iCurrentFirstCharIndexOfLine)

        Dim currentCleanText As String = ""

        getCurrentTesto1RowAtScreen(WebText, iCurrentFirstCharIndexOfLine, iCurrentVideoLine, currentCleanText, currentTextOffset, currentSelectionStartOffset, currentSelectionEndOffset)

        ' The selection offsets are turned into positions relative to the start of the line by
        ' subtracting the line's first index before they are sent to Braille.
        BrailleOutString(currentCleanText, (Len(currentCleanText)), True, currentTextOffset, (currentSelectionStartOffset - iCurrentFirstCharIndexOfLine), (currentSelectionEndOffset - iCurrentFirstCharIndexOfLine))
        ' Also speaks the whole line. GestisciGazzettino calls this after putting each status
        ' message into WebText, so the message is both shown and heard.
        SayString(currentCleanText, 1)
    End Sub

    ''' <summary>
    ''' Keyboard commands for WebText: F2 and F3 search, F5 reads to the end, F6 and F7 move by
    ''' sentence, F9 to F12 change speech volume and speed, Ctrl stops reading, and Alt opens a menu
    ''' made of nested list dialogs. Every case except volume and speed calls StopAutoRead first, so
    ''' a running read is stopped before the caret is moved again.
    ''' </summary>
    Private Sub WebText_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles WebText.PreviewKeyDown
        Dim i As Integer = 0
        Select Case e.KeyCode
            Case Keys.F2
                ' Cerca nel testo in oggetto
                StopAutoRead()
                Trova(WebText, stringaRicerca)
            Case Keys.F3
                ' Cerca successivo
                StopAutoRead()
                TrovaSuccessivo(WebText, stringaRicerca)
            Case Keys.F5
                ' Leggi dalla posizione corrente alla fine
                ' del testo attivo
                StopAutoRead()
                ' Lets queued window messages run after the stop and before the new read begins.
                Application.DoEvents()
                Application.DoEvents()
                ' autoReadMode and both positions go by reference, so the values set by the
                ' reading routine are the ones UpdatePositionDuringAutoRead later checks.
                LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                Application.DoEvents()
            Case Keys.F6
                ' Leggi frase precedente
                StopAutoRead()
                VaiAllaFrasePrecedente(WebText)
            Case Keys.F7
                ' Leggi frase successiva
                StopAutoRead()
                VaiAllaFraseSuccessiva(WebText)
            Case Keys.F9
                ' Abbassa il volume
                AbbassaVolumeSintesi()
                ' Speaks the new level after the change so the user hears the result.
                SayString(gsMsg_Volume + " " + volumeSintesi, 0)
            Case Keys.F10
                ' Alza il volume
                AlzaVolumeSintesi()
                SayString(gsMsg_Volume + " " + volumeSintesi, 0)
            Case Keys.F11
                ' Abbassa la velocita'
                AbbassaVelocitaSintesi()
                SayString(gsMsg_Velocita + " " + velocitaSintesi, 0)
            Case Keys.F12
                ' Aumenta la velocita'
                AlzaVelocitaSintesi()
                SayString(gsMsg_Velocita + " " + velocitaSintesi, 0)
            Case Keys.ControlKey
                StopAutoRead()
            Case Keys.Menu
                StopAutoRead()
' Target of every "back" or Escape in a submenu. Control loops between here and the submenus until
' an action ends the Sub with Exit Sub or the top menu is left.
MenuIlGiornale:
                Dim appForm As New SelezionaStringaInLista
                appForm.sLabel = gsMsg_SelezionaSpazio
                i = 0
                Dim sAppStringa As String
                ' Copies the menu entries one by one, growing the dialog's array with ReDim
                ' Preserve; i counts alongside the For Each so each item goes into the same
                ' position.
                For Each sAppStringa In Common.Elenco_Menu_Internet_IlGazzettino
                    ReDim Preserve appForm.stringhe(i)
                    appForm.stringhe(i) = Common.Elenco_Menu_Internet_IlGazzettino(i)
                    i = i + 1
                Next
                appForm.ShowDialog()
                ' Escape at the top menu jumps to EsciMenuIlGiornale at the end of the Sub,
                ' leaving the caret where it was.
                If appForm.escape = True Then
                    GoTo EsciMenuIlGiornale
                Else
                    Dim sResult As String
                    sResult = appForm.sResult
                    ' A single second-level dialog object is shared by all submenus; only the
                    ' entries of the chosen branch are copied into it.
                    Dim appForm1 As New SelezionaStringaInLista
                    Select Case sResult
                        Case gsMenu_TornaAllaPagina
                            WebText.Focus()
                            Exit Sub
                        Case gsMenu_Indietro
                            GoTo EsciMenuIlGiornale
                        Case gsMenu_Documento
                            appForm1.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            Dim sVoce As String
                            For Each sVoce In Elenco_Menu_Internet_IlGazzettino_Documento
                                ReDim Preserve appForm1.stringhe(i)
                                appForm1.stringhe(i) = Elenco_Menu_Internet_IlGazzettino_Documento(i)
                                i = i + 1
                            Next
                            appForm1.ShowDialog()
                            If appForm1.escape = True Then
                                GoTo MenuIlGiornale
                            Else
                                Dim sResult1 As String
                                sResult1 = appForm1.sResult
                                Select Case sResult1
                                    Case gsMenu_SalvaDocumento
                                        ' The whole text is made black on white at size 12 before
                                        ' SalvaDoc runs. After the save, the user's colours, size
                                        ' and margin are put back and the caret returns to the
                                        ' start, whether or not the save worked.
                                        WebText.SelectAll()
                                        WebText.ForeColor = Color.Black
                                        WebText.BackColor = Color.White
                                        WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                        WebText.DeselectAll()
                                        WebText.SelectionStart = 0
                                        ' On success the title shows the newspaper name and the
                                        ' file name; on failure only the newspaper name.
                                        If SalvaDoc(WebText, sNomeFileCorrente, bFileModificato, Nothing) = True Then
                                            Me.Text = CStr(NOME_TESTATA_GAZZETTINO) + " - " + sNomeFileCorrente.ToString
                                        Else
                                            Me.Text = CStr(NOME_TESTATA_GAZZETTINO)
                                        End If
                                        WebText.SelectAll()
                                        WebText.ForeColor = giColoreTesto
                                        WebText.BackColor = giColoreSfondo
                                        WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                                        WebText.RightMargin = giAvailableWndWidth
                                        WebText.DeselectAll()
                                        WebText.SelectionStart = 0
                                        Exit Sub
                                    ' Same steps as the plain save, but it calls SalvaDocConNome,
                                    ' which takes the same by-reference name and modified flag.
                                    Case gsMenu_SalvaDocumentoConNome
                                        WebText.SelectAll()
                                        WebText.ForeColor = Color.Black
                                        WebText.BackColor = Color.White
                                        WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                        WebText.DeselectAll()
                                        WebText.SelectionStart = 0
                                        If SalvaDocConNome(WebText, sNomeFileCorrente, bFileModificato, Nothing) = True Then
                                            Me.Text = CStr(NOME_TESTATA_GAZZETTINO) + " - " + sNomeFileCorrente.ToString
                                        Else
                                            Me.Text = CStr(NOME_TESTATA_GAZZETTINO)
                                        End If
                                        WebText.SelectAll()
                                        WebText.ForeColor = giColoreTesto
                                        WebText.BackColor = giColoreSfondo
                                        WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                                        WebText.RightMargin = giAvailableWndWidth
                                        WebText.DeselectAll()
                                        WebText.SelectionStart = 0
                                        Exit Sub
                                    Case gsMenu_Indietro
                                        GoTo MenuIlGiornale
                                End Select
                            End If
                        Case gsMenu_Modifica
                            appForm1.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            Dim sVoce As String
                            For Each sVoce In Elenco_Menu_Internet_IlGazzettino_Modifica
                                ReDim Preserve appForm1.stringhe(i)
                                appForm1.stringhe(i) = Elenco_Menu_Internet_IlGazzettino_Modifica(i)
                                i = i + 1
                            Next
                            appForm1.ShowDialog()
                            If appForm1.escape = True Then
                                GoTo MenuIlGiornale
                            Else
                                Dim sResult1 As String
                                sResult1 = appForm1.sResult
                                Select Case sResult1
                                    Case gsMenu_InizioSelezione
                                        ' Only stores the caret position; nothing is selected
                                        ' until "end selection" is chosen.
                                        inizioSelezione = WebText.SelectionStart
                                        Exit Sub
                                    Case gsMenu_FineSelezione
                                        fineSelezione = WebText.SelectionStart
                                        ' Selects from the stored start to the current caret:
                                        ' start 50 and end 80 select the 30 characters from 50 to
                                        ' 79.
                                        WebText.Select(inizioSelezione, fineSelezione - inizioSelezione)
                                        Exit Sub
                                    Case gsMenu_SelezionaTutto
                                        WebText.SelectAll()
                                        Exit Sub
                                    Case gsMenu_Copia
                                        ' Copies the current selection, whether it came from the
                                        ' mark items, "select all" or the keyboard.
                                        WebText.Copy()
                                        Exit Sub
                                    Case gsMenu_Indietro
                                        GoTo MenuIlGiornale
                                End Select
                            End If
                        Case gsMenu_Vai
                            appForm1.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            Dim sStringa As String
                            For Each sStringa In Elenco_Menu_Internet_IlGazzettino_Vai
                                ReDim Preserve appForm1.stringhe(i)
                                appForm1.stringhe(i) = Elenco_Menu_Internet_IlGazzettino_Vai(i)
                                i = i + 1
                            Next
                            appForm1.ShowDialog()
                            If appForm1.escape = True Then
                                GoTo MenuIlGiornale
                            Else
                                Dim sResult1 As String
                                sResult1 = appForm1.sResult
                                Select Case sResult1
                                    ' Each navigation item calls one routine and ends the Sub;
                                    ' "back" returns to the top menu.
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
                                        ' The paragraph and page moves take no argument, unlike
                                        ' the sentence moves, which receive WebText.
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
                                        GoTo MenuIlGiornale
                                End Select
                            End If
                        Case gsMenu_Leggi
                            appForm1.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            Dim sVoce As String
                            For Each sVoce In Elenco_Menu_Internet_IlGazzettino_Leggi
                                ReDim Preserve appForm1.stringhe(i)
                                appForm1.stringhe(i) = Elenco_Menu_Internet_IlGazzettino_Leggi(i)
                                i = i + 1
                            Next
                            appForm1.ShowDialog()
                            If appForm1.escape = True Then
                                GoTo MenuIlGiornale
                            Else
                                Dim sResult1 As String
                                sResult1 = appForm1.sResult
                                Select Case sResult1
                                    Case gsMenu_LeggiTestoSel
                                        LeggiIlTestoSelezionato(WebText)
                                        Exit Sub
                                    Case gsMenu_LeggiDaInizioAlCursore
                                        StopAutoRead()
                                        ' Same order as the F5 key: stop any current read, let
                                        ' messages run, then start the new read with the shared
                                        ' auto-read state passed by reference.
                                        Application.DoEvents()
                                        Application.DoEvents()
                                        LeggiDallInizioAlCursore(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                        Application.DoEvents()
                                        Exit Sub
                                    Case gsMenu_LeggiDaCursoreAllaFine
                                        StopAutoRead()
                                        Application.DoEvents()
                                        Application.DoEvents()
                                        LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                        Application.DoEvents()
                                        Exit Sub
                                    Case gsMenu_LeggiFraseCorrente
                                        ' Reads only the sentence at the caret and does not change
                                        ' the auto-read state.
                                        LeggiFraseCorrente(WebText)
                                        Exit Sub
                                    Case gsMenu_Indietro
                                        GoTo MenuIlGiornale
                                End Select
                            End If
                        Case gsMenu_Esci
                            ' Closes the form from inside the key handler; Exit Sub follows so no
                            ' further menu code runs.
                            Me.Close()
                            Exit Sub
                    End Select
                End If
            Case Else

        End Select
' Shared exit point for Escape and "back" at the top menu; the Sub simply ends.
EsciMenuIlGiornale:

    End Sub

    ''' <summary>
    ''' After each key is released, sends the current line to Braille, then chooses what to speak. A
    ''' changed selection is spoken first. Otherwise Home and End speak a position message, Ctrl
    ''' with Left or Right speaks the word, Left or Right alone speaks the character at the caret,
    ''' and other keys fall through to a line read.
    ''' </summary>
    Private Sub WebText_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WebText.KeyUp
        Dim iCurrentFirstCharIndexOfLine As Integer
        Dim currentTextOffset As Integer = 0
        Dim currentSelectionStartOffset As Integer = -1
        Dim currentSelectionEndOffset As Integer = -1

        iCurrentFirstCharIndexOfLine = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iCurrentFirstCharIndexOfLine)

        Dim currentCleanText As String = ""

        getCurrentTesto1RowAtScreen(WebText, iCurrentFirstCharIndexOfLine, iCurrentVideoLine, currentCleanText, currentTextOffset, currentSelectionStartOffset, currentSelectionEndOffset)

        ' Braille is refreshed on every key release, even when nothing is spoken afterwards.
        BrailleOutString(currentCleanText, (Len(currentCleanText)), True, currentTextOffset, (currentSelectionStartOffset - iCurrentFirstCharIndexOfLine), (currentSelectionEndOffset - iCurrentFirstCharIndexOfLine))
        sSelectedText = WebText.SelectedText.ToString
        ' When the selection goes from text back to nothing, the change is recorded but nothing is
        ' spoken here, unlike the double-press handler, which says that nothing is selected.
        If sSelectedText <> sSelectedTextOld Then
            sSelectedTextOld = sSelectedText
            If sSelectedText <> "" Then
                SayString(sSelectedText + gsMsg_SpazioSelezionato, 1)
            End If
            ' Records the line so that the line read below is not repeated after the selection
            ' message.
            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
            End If
        Else
            Dim bLeggiRigaCorrente As Boolean = False
            Select Case e.KeyCode
                ' With Shift, Home and End only set the line-read flag. Without Shift, they speak
                ' "start/end of document" when Ctrl is held and "start/end of line" when it is
                ' not.
                Case Keys.Home
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            bLeggiRigaCorrente = True
                        Else
                            SayString(gsMsg_InizioDocumento, 1)
                            ' Whether or not the line changed, the line is not read after the
                            ' position message: a changed line is recorded and the handler
                            ' returns, and an unchanged line leaves the read flag False.
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                                Return
                            End If
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            bLeggiRigaCorrente = True
                        Else
                            SayString(gsMsg_InizioRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                                Return
                            End If
                        End If
                    End If
                Case Keys.End
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            bLeggiRigaCorrente = True
                        Else
                            SayString(gsMsg_FineDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                                Return
                            End If
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            bLeggiRigaCorrente = True
                        Else
                            SayString(gsMsg_FineRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                                Return
                            End If
                        End If
                    End If
                Case Keys.Left, Keys.Right
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            bLeggiRigaCorrente = True
                        Else
                            ' Ctrl plus an arrow speaks the word at the caret. An empty word, for
                            ' example at a line break, falls back to reading the whole line.
                            Dim parola As String = GetParolaCorrente(WebText)
                            Select Case parola
                                Case ""
                                    bLeggiRigaCorrente = True
                                Case Else
                                    SayString(parola, 1)
                                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                        iCurrentVideoLineOld = iCurrentVideoLine
                                        Return
                                    End If
                            End Select
                        End If
                    Else
                        ' With Shift held, both branches set the same flag, so a selection step
                        ' always ends in a line read if the line changed.
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            If WebText.SelectionStart < WebText.TextLength Then
                                bLeggiRigaCorrente = True
                            Else
                                bLeggiRigaCorrente = True
                            End If
                        Else
                            ' Text(SelectionStart) can only be read while the caret is before the
                            ' end of the text; at the very end the line is read instead.
                            If WebText.SelectionStart < WebText.TextLength Then
                                SayCar(WebText.Text(WebText.SelectionStart))
                                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                    iCurrentVideoLineOld = iCurrentVideoLine
                                    Return
                                End If
                            Else
                                bLeggiRigaCorrente = True
                            End If
                        End If
                    End If
                Case Else
                    bLeggiRigaCorrente = True
            End Select
            ' A line is read only when the caret has moved to a different line, so moving within
            ' the same line with other keys is silent.
            If bLeggiRigaCorrente Then
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine
                    ' Treats an empty line, a lone CR or LF, or a line of only spaces as blank and
                    ' says the blank-line message instead of the text.
                    If currentCleanText = "" Or currentCleanText = Chr(&HD) Or Trim(currentCleanText) = "" Or currentCleanText = Chr(&HA) Then
                        SayString(gsMsg_RigaVuota, 1)
                    Else
                        SayString(currentCleanText, 1)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Marks any key combination containing Alt as handled by returning True, so the base
    ''' command-key processing of the form does not run for it.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If (keyData And Keys.Alt) <> 0 Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub WebText_Enter(sender As Object, e As System.EventArgs) Handles WebText.Enter
        ' Registers this box and this form in shared globals while WebText has focus, so routines
        ' elsewhere in the program can reach it.
        CurrentControlRTB_ReadOnly = WebText
        CurrentMe = Me
    End Sub

    Private Sub WebText_GotFocus(sender As Object, e As System.EventArgs) Handles WebText.GotFocus
        ' Same registration as on Enter, repeated here because focus can come back without an
        ' Enter event.
        CurrentControlRTB_ReadOnly = WebText
        CurrentMe = Me
    End Sub

    Private Sub WebText_LostFocus(sender As Object, e As System.EventArgs) Handles WebText.LostFocus
        ' Clears the shared globals, so they never point at this form once WebText has lost focus.
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub

    Private Sub WebText_Leave(sender As Object, e As System.EventArgs) Handles WebText.Leave
        ' Same clearing as on LostFocus, for the case where focus leaves the control.
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Callback during auto read: iPos is the offset of the word being spoken, counted from
    ''' autoReadStartPosition, and iLenght is its length. For example, with start 200 and iPos 15,
    ''' the caret moves to 215. It updates Braille on a line change and stops reading once the
    ''' spoken range reaches autoReadEndPosition.
    ''' </summary>
    Public Sub UpdatePositionDuringAutoRead(ByVal iPos As Long, ByVal iLenght As Long)

        If autoReadMode = True Then
            ' aggiorna la posizione nel testo
            Dim iCurrentSelectionStart As Integer = autoReadStartPosition + CInt(iPos)

            ' Offsets past the end of the text are skipped, but the end test below still runs for
            ' them.
            If iCurrentSelectionStart < WebText.Text.Length Then
                WebText.SelectionStart = iCurrentSelectionStart

                ' Karaoke mode selects from the caret up to the next whitespace. If text at 215
                ' begins "casa nuova", the scan stops at the space at 219 and 4 characters are
                ' selected. Any exception during the scan is ignored and the caret alone stays.
                If gbAutoReadModeKaraoke Then
                    Try
                        Dim iCounter As Integer = iCurrentSelectionStart + 1
                        Do While iCounter < WebText.Text.Length
                            If Char.IsWhiteSpace(WebText.Text.Substring(iCounter, 1)) Then
                                Exit Do
                            End If
                            iCounter += 1
                        Loop
                        WebText.Select(iCurrentSelectionStart, iCounter - iCurrentSelectionStart)
                    Catch ex As Exception

                    End Try
                End If

                iCurrentVideoLine = WebText.GetLineFromCharIndex(iCurrentSelectionStart)
                ' Braille is redrawn only when the spoken word moves to a new line, which keeps
                ' the display from being rewritten on every word.
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine
                    If useBraille Then
                        Dim iCurrentFirstCharIndexOfLine As Integer
                        Dim iCurrentSelectionEnd As Integer
                        Dim currentCleanText As String = ""
                        Dim currentTextOffset As Integer = 0
                        Dim currentSelectionStartOffset As Integer = -1
                        Dim currentSelectionEndOffset As Integer = -1

                        iCurrentFirstCharIndexOfLine = WebText.GetFirstCharIndexOfCurrentLine()
                        iCurrentSelectionStart = iCurrentFirstCharIndexOfLine
                        iCurrentSelectionEnd = iCurrentSelectionStart

                        getCurrentTesto1RowAtScreen(WebText, iCurrentFirstCharIndexOfLine, iCurrentVideoLine, currentCleanText, currentTextOffset, currentSelectionStartOffset, currentSelectionEndOffset)

                        ' Lets window messages run before the Braille output, as the other reading
                        ' loops do.
                        Application.DoEvents()

                        BrailleOutString(currentCleanText, (Len(currentCleanText)), True, currentTextOffset, (currentSelectionStartOffset - iCurrentFirstCharIndexOfLine), (currentSelectionEndOffset - iCurrentFirstCharIndexOfLine))
                    End If
                End If
            End If

            ' Once offset plus length reaches the end value, it polls sintesi.WaitUntilDone(1) and
            ' lets messages run until it returns True, then calls StopAutoRead so the flag is
            ' cleared only after speech has finished.
            If CInt(iPos) + CInt(iLenght) >= autoReadEndPosition Then
                Do
                    Application.DoEvents()
                Loop While sintesi.WaitUntilDone(1) = False
                StopAutoRead()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Clears the auto-read flag so later position callbacks are ignored, and stops speech only
    ''' when speech is enabled in the global settings.
    ''' </summary>
    Public Sub StopAutoRead()
        If autoReadMode = True Then
            autoReadMode = False
        End If
        If useSpeech = True Then
            StopSpeech()
        End If
    End Sub

    ''' <summary>
    ''' Appends s unless an equal string is already present, comparing without regard to case, so
    ''' adding "B" to {"a","b"} leaves the array unchanged. A Nothing array becomes a one-element
    ''' array, and the array grows by one element per call.
    ''' </summary>
    Private Sub AddStringToArrayIfNotPresent(ByVal s As String, ByRef stringArray As String())
        Dim l As Integer = 0

        If stringArray IsNot Nothing Then
            For i As Integer = 0 To stringArray.Count - 1
                If String.Compare(stringArray(i), s, True) = 0 Then ' Ignora maiuscole-minuscole
                    Return
                End If
            Next
            l = stringArray.Count
        Else
            l = 0
        End If
        ReDim Preserve stringArray(l)
        stringArray(l) = s
    End Sub

    ''' <summary>
    ''' When the list exists, s is added only if ArrayList.Contains finds no item equal to it, and
    ''' that comparison is case-sensitive for strings. A Nothing reference is replaced by a new
    ''' list.
    ''' </summary>
    Private Sub AddStringToArrayListIfNotPresent(ByVal s As String, ByRef stringArray As ArrayList)
        If stringArray Is Nothing Then
            stringArray = New ArrayList
        Else
            If stringArray.Contains(s) = False Then
                stringArray.Add(s)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends the article at the end, using ReDim Preserve to grow the array by one and creating
    ''' it on the first call when it is Nothing.
    ''' </summary>
    Private Sub AddArticleToSection(ByVal a As ARTICOLO_GIORNALE_CGR, ByRef sectionArticles() As ARTICOLO_GIORNALE_CGR)
        Dim i As Integer = 0
        If sectionArticles IsNot Nothing Then
            i = sectionArticles.Count
        Else
            i = 0
        End If
        ReDim Preserve sectionArticles(i)
        sectionArticles(i) = a
    End Sub

    ''' <summary>
    ''' Builds one article record and appends it to the array of its edition. sDataInformatica must
    ''' start with eight digits: four for the year, then two for the month and two for the day. A
    ''' shorter or invalid string throws, and the caller catches this and shows the message. The
    ''' edition is used only to pick the array and is not stored in the record.
    ''' </summary>
    Private Sub AddArticolo(ByVal stestata As String, ByVal sDataInformatica As String, ByVal sEdizione As String, ByVal sSezione As String, ByVal sOcchiello As String, ByVal sTitolo As String, ByVal sSottotitolo As String, ByVal sTesto As String)
        Dim r As New ARTICOLO_GIORNALE_CGR

        r.Testata = stestata ' Giornale
        r.DataGiornale = New Date(CInt(sDataInformatica.Substring(0, 4)), CInt(sDataInformatica.Substring(4, 2)), CInt(sDataInformatica.Substring(6, 2)))
        r.Sezione = sSezione
        r.Occhiello = sOcchiello
        r.Titolo = sTitolo
        r.SottoTitolo = sSottotitolo
        r.Testo = sTesto

        ' Matching is done in lower case against the eight edition codes; an article for any other
        ' edition is dropped without error.
        Select Case sEdizione.ToLower
            Case "pg-ve"
                AddArticleToSection(r, PG_VE_Articles)
            Case "belluno"
                AddArticleToSection(r, BELLUNO_Articles)
            Case "padova"
                AddArticleToSection(r, PADOVA_Articles)
            Case "pordenone"
                AddArticleToSection(r, PORDENONE_Articles)
            Case "rovigo"
                AddArticleToSection(r, ROVIGO_Articles)
            Case "treviso"
                AddArticleToSection(r, TREVISO_Articles)
            Case "pg-ud"
                AddArticleToSection(r, PG_UD_Articles)
            Case "venezia"
                AddArticleToSection(r, VENEZIA_Articles)
        End Select
    End Sub

    ''' <summary>
    ''' Walks the folders under CARTELLA_GAZZETTINO\date\edition. Each folder is a page with a
    ''' titles.xml whose first "Page" row gives the edition and page number; the number is mapped to
    ''' a section through the section lists. Rows in "Lista" of type "Articolo" name, under "Link",
    ''' an article XML in the same folder, which is read, cleaned and passed to AddArticolo. Returns
    ''' False if the edition folder is missing or an error escapes the inner handlers.
    ''' </summary>
    Private Function GetArticlesFromEdizione(ByVal sDataInformatica As String, ByVal sEdizione As String) As Boolean
        ' Restituisce  True se è andato tutto bene, False altrimenti

        ' Aggiunge gli articoli agli array PG_VE_Articles, BELLUNO_Articles,
        ' PADOVA_Articles, PORDENONE_Articles, ROVIGO_Articles, TREVISO_Articles,
        ' PG_UD_Articles, VENEZIA_Articles

        Dim oMsg As New Messaggio

        Try
            Dim percorsoCartellaGazzettinoEdizione As String = CARTELLA_GAZZETTINO + "\" + sDataInformatica + "\" + sEdizione

            If Directory.Exists(percorsoCartellaGazzettinoEdizione) = False Then
                Return False
            End If

            ' Only the first level of folders is listed; each is treated as one page folder.
            Dim sSections As ReadOnlyCollection(Of String) = FileIO.FileSystem.GetDirectories(percorsoCartellaGazzettinoEdizione, FileIO.SearchOption.SearchTopLevelOnly, New String() {"*.*"})

            For Each s In sSections
                If Directory.Exists(s) = True Then
                    Dim dsTitles As New DataSet
                    dsTitles.DataSetName = "SECTIONS"

                    Dim sTitlesXmlCompleteFileName As String = Path.Combine(s, "titles.xml")

                    ' A folder without titles.xml throws here, and the outer Catch shows the error
                    ' and ends the whole load with False.
                    Dim fsTitles As New FileStream(sTitlesXmlCompleteFileName, FileMode.Open)
                    Dim xtrTitles As New XmlTextReader(fsTitles)
                    ' Setting XmlResolver to Nothing stops the reader from resolving external
                    ' resources referenced in the XML.
                    xtrTitles.XmlResolver = Nothing
                    dsTitles.ReadXml(xtrTitles)
                    xtrTitles.Close()

                    If dsTitles.Tables.Contains("Page") = True Then
                        If dsTitles.Tables("Page").Rows.Count > 0 Then
                            If dsTitles.Tables("Page").Columns.Count > 0 Then
                                If dsTitles.Tables("Page").Columns.Contains("Edition") = True Then
                                    ' Only the first Page row is read; it supplies the edition
                                    ' code and the page number used to find the section.
                                    If dsTitles.Tables("Page").Rows(0)("Edition") IsNot DBNull.Value Then
                                        Dim sGazzettinoEdizione As String = dsTitles.Tables("Page").Rows(0)("Edition")
                                        Dim sGazzettinoNumeroPagina As String = dsTitles.Tables("Page").Rows(0)("Number")
                                        Dim sGazzettinoSezione As String = ""

                                        ' The edition code in titles.xml picks which section list
                                        ' is searched. An unknown code, or a page number that is
                                        ' in no section, leaves the section as "", and such
                                        ' articles match no section the user can choose.
                                        Select Case sGazzettinoEdizione.ToUpper
                                            Case "PG-VE"
                                                sGazzettinoSezione = GetSezioneFromEdizioneAndPageNumber(PG_VE_Sections, sGazzettinoNumeroPagina)
                                            Case "PG-UD"
                                                sGazzettinoSezione = GetSezioneFromEdizioneAndPageNumber(PG_UD_Sections, sGazzettinoNumeroPagina)
                                            Case "VENEZIA"
                                                sGazzettinoSezione = GetSezioneFromEdizioneAndPageNumber(VENEZIA_Sections, sGazzettinoNumeroPagina)
                                            Case "PADOVA"
                                                sGazzettinoSezione = GetSezioneFromEdizioneAndPageNumber(PADOVA_Sections, sGazzettinoNumeroPagina)
                                            Case "BELLUNO"
                                                sGazzettinoSezione = GetSezioneFromEdizioneAndPageNumber(BELLUNO_Sections, sGazzettinoNumeroPagina)
                                            Case "ROVIGO"
                                                sGazzettinoSezione = GetSezioneFromEdizioneAndPageNumber(ROVIGO_Sections, sGazzettinoNumeroPagina)
                                            Case "TREVISO"
                                                sGazzettinoSezione = GetSezioneFromEdizioneAndPageNumber(TREVISO_Sections, sGazzettinoNumeroPagina)
                                            Case "PORDENONE"
                                                sGazzettinoSezione = GetSezioneFromEdizioneAndPageNumber(PORDENONE_Sections, sGazzettinoNumeroPagina)
                                        End Select
                                        If dsTitles.Tables.Contains("Lista") = True Then
                                            If dsTitles.Tables("Lista").Rows.Count > 0 Then
                                                ' Each row of Lista is a title entry; rows whose
                                                ' type is not "Articolo", or that lack a title or
                                                ' link, are skipped.
                                                For y As Integer = 0 To dsTitles.Tables("Lista").Rows.Count - 1
                                                    If dsTitles.Tables("Lista").Columns.Count > 0 Then
                                                        If dsTitles.Tables("Lista").Columns.Contains("Titolo") = True Then
                                                            If dsTitles.Tables("Lista").Rows(y)("Titolo") IsNot DBNull.Value Then
                                                                Dim sTitolo As String = dsTitles.Tables("Lista").Rows(y)("Titolo")
                                                                If dsTitles.Tables("Lista").Columns.Contains("Tipo") = True Then
                                                                    If dsTitles.Tables("Lista").Rows(y)("Tipo") IsNot DBNull.Value Then
                                                                        If CStr(dsTitles.Tables("Lista").Rows(y)("Tipo")) = "Articolo" Then
                                                                            If dsTitles.Tables("Lista").Columns.Contains("Link") = True Then
                                                                                If dsTitles.Tables("Lista").Rows(y)("Link") IsNot DBNull.Value Then
                                                                                    Dim sLink As String = dsTitles.Tables("Lista").Rows(y)("Link")
                                                                                    Dim dsArticolo As New DataSet
                                                                                    dsArticolo.DataSetName = "SECTIONS"
                                                                                    ' An article file that cannot be opened or parsed
                                                                                    ' skips only this title row; Continue For moves on
                                                                                    ' to the next row.
                                                                                    Try
                                                                                        Dim sArticoloXmlCompleteFileName As String = Path.Combine(s, sLink)

                                                                                        Dim fsArticolo As New FileStream(sArticoloXmlCompleteFileName, FileMode.Open)
                                                                                        Dim xtrArticolo As New XmlTextReader(fsArticolo)
                                                                                        xtrArticolo.XmlResolver = Nothing
                                                                                        dsArticolo.ReadXml(xtrArticolo)
                                                                                        xtrArticolo.Close()
                                                                                    Catch ex As Exception
                                                                                        Continue For
                                                                                    End Try

                                                                                    If dsArticolo.Tables.Contains("Articolo") = True Then
                                                                                        If dsArticolo.Tables("Articolo").Rows.Count > 0 Then
                                                                                            If dsArticolo.Tables("Articolo").Columns.Count > 0 Then
                                                                                                ' A normal article carries a Testo column. Title,
                                                                                                ' text, kicker and subtitle each go through
                                                                                                ' ConvertOldWords and then ConvertHtmlTags, in that
                                                                                                ' order.
                                                                                                If dsArticolo.Tables("Articolo").Columns.Contains("Testo") = True Then
                                                                                                    If dsArticolo.Tables("Articolo").Rows(0)("Testo") IsNot DBNull.Value Then
                                                                                                        Dim sTesto As String = dsArticolo.Tables("Articolo").Rows(0)("Testo")
                                                                                                        'Titolo
                                                                                                        sTitolo = ConvertOldWords(sTitolo)
                                                                                                        sTitolo = ConvertHtmlTags(sTitolo)
                                                                                                        sTesto = ConvertOldWords(sTesto)
                                                                                                        sTesto = ConvertHtmlTags(sTesto)
                                                                                                        'Occhiello
                                                                                                        Dim sOcchiello As String = ""
                                                                                                        If dsArticolo.Tables("Articolo").Columns.Contains("Occhiello") = True Then
                                                                                                            If dsArticolo.Tables("Articolo").Rows(0)("Occhiello") IsNot DBNull.Value Then
                                                                                                                sOcchiello = dsArticolo.Tables("Articolo").Rows(0)("Occhiello")
                                                                                                                sOcchiello = ConvertOldWords(sOcchiello)
                                                                                                                sOcchiello = ConvertHtmlTags(sOcchiello)
                                                                                                            End If
                                                                                                        End If
                                                                                                        'Sottotitolo
                                                                                                        Dim sSottotitolo As String = ""
                                                                                                        If dsArticolo.Tables("Articolo").Columns.Contains("Sottotitolo") = True Then
                                                                                                            If dsArticolo.Tables("Articolo").Rows(0)("Sottotitolo") IsNot DBNull.Value Then
                                                                                                                sSottotitolo = dsArticolo.Tables("Articolo").Rows(0)("Sottotitolo")
                                                                                                                sSottotitolo = ConvertOldWords(sSottotitolo)
                                                                                                                sSottotitolo = ConvertHtmlTags(sSottotitolo)
                                                                                                            End If
                                                                                                        End If
                                                                                                        If sGazzettinoSezione.ToLower = "meteo" Then
                                                                                                            sGazzettinoSezione = "OROSCOPO" ' Così facendo,nella procedura di copia,
                                                                                                            ' non compare come sottosezione nel giornale del mattino
                                                                                                        End If
                                                                                                        Try
                                                                                                            ' A failure to add one article shows a message and
                                                                                                            ' goes on with the next row instead of stopping the
                                                                                                            ' load.
                                                                                                            AddArticolo(NOME_TESTATA_GAZZETTINO, sDataInformatica, sEdizione, sGazzettinoSezione, sOcchiello, sTitolo, sSottotitolo, sTesto)
                                                                                                        Catch exAdd As Exception
                                                                                                            oMsg.sLabel = gsMsg_ErroreSpazio + exAdd.Message
                                                                                                            oMsg.ShowDialog()
                                                                                                        End Try
                                                                                                    End If
                                                                                                Else ' Qui gestisco il caso dell'unico articolo senza separazione in titoli e articoli della sezione Copertina del Gazzettino
                                                                                                    ' (ed eventualmente anche delle altre testate)
                                                                                                    If sGazzettinoSezione.ToLower = "copertina" Then
                                                                                                        ' For the cover section the article has no body, so
                                                                                                        ' it is stored with empty text and only its title,
                                                                                                        ' kicker and subtitle.
                                                                                                        Dim sAppTesto As String = ""
                                                                                                        sTitolo = ConvertOldWords(sTitolo)
                                                                                                        sTitolo = ConvertHtmlTags(sTitolo)
                                                                                                        Dim sAppOcchiello As String = ""
                                                                                                        If dsArticolo.Tables("Articolo").Columns.Contains("Occhiello") = True Then
                                                                                                            If dsArticolo.Tables("Articolo").Rows(0)("Occhiello") IsNot DBNull.Value Then
                                                                                                                sAppOcchiello = dsArticolo.Tables("Articolo").Rows(0)("Occhiello")
                                                                                                                sAppOcchiello = ConvertOldWords(sAppOcchiello)
                                                                                                                sAppOcchiello = ConvertHtmlTags(sAppOcchiello)
                                                                                                            End If
                                                                                                        End If
                                                                                                        Dim sSottotitolo As String = ""
                                                                                                        If dsArticolo.Tables("Articolo").Columns.Contains("Sottotitolo") = True Then
                                                                                                            If dsArticolo.Tables("Articolo").Rows(0)("Sottotitolo") IsNot DBNull.Value Then
                                                                                                                sSottotitolo = dsArticolo.Tables("Articolo").Rows(0)("Sottotitolo")
                                                                                                                sSottotitolo = ConvertOldWords(sSottotitolo)
                                                                                                                sSottotitolo = ConvertHtmlTags(sSottotitolo)
                                                                                                            End If
                                                                                                        End If
                                                                                                        Try
                                                                                                            AddArticolo(NOME_TESTATA_GAZZETTINO, sDataInformatica, sEdizione, sGazzettinoSezione, sAppOcchiello, sTitolo, sSottotitolo, sAppTesto)
                                                                                                        Catch exAdd As Exception
                                                                                                            oMsg.sLabel = gsMsg_ErroreSpazio + exAdd.Message
                                                                                                            oMsg.ShowDialog()
                                                                                                        End Try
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
                                                Next
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' Returns True once all folders have been visited, even when no article was added.
            Return True
        Catch ex As Exception
            ' Any other error shows its message and makes the caller close the form.
            oMsg.sLabel = gsMsg_ErroreSpazio + ex.Message
            oMsg.ShowDialog()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks today and the nine days before it, newest first, for an archive named code plus date
    ''' plus ".tar.gz" on the server. Each date found is added both as the raw date string and as a
    ''' readable label, so the two arrays share indexes. If no date is found, both arrays are left
    ''' as passed, which is Nothing in GestisciGazzettino; an exception also sets both to Nothing.
    ''' </summary>
    Private Sub GetNomiFileGiornaliSulSitoFTP(ByVal sSiglaGiornale As String, ByRef sElencoNomiGiornaliSuFtp As String(), ByRef sElencoNomiGiornaliSuFtpFormatoUserFriendly As String())
        Try
            Dim bScansione As Boolean = True
            Dim dataOdierna As DateTime = DateTime.Now
            Dim dataAppo As DateTime = dataOdierna
            Dim dataInformatica As String = ""
            Dim dataUserFriendly As String = ""
            Dim sFileName As String = ""
            Dim sUrl As String = ""
            Dim iGiorniTestati As Integer = 0
            Do While bScansione = True
                dataInformatica = GetDataInformatica(dataAppo)
                Log(dataInformatica)
                ' Only the first pass is equal to today, because each pass subtracts exactly one
                ' day, so only today's label gets the "today" prefix.
                If dataAppo = dataOdierna Then
                    dataUserFriendly = gsOggiSpazio & dataAppo.Day & " " & GetNomeMese(dataAppo.Month) & " " & dataAppo.Year
                Else
                    dataUserFriendly = dataAppo.Day & " " & GetNomeMese(dataAppo.Month) & " " & dataAppo.Year
                End If
                sUrl = ServerIP + sSiglaGiornale + dataInformatica + ".tar.gz"
                Log(sUrl)
                ' The remote file is checked one day at a time, so ten requests are made in total.
                If CheckIfFtpFileExists(sUrl, "FTP_USER", "FTP_PASSWORD") Then
                    Log("Ftp File " + sUrl + "exists")
                    AddStringToArrayIfNotPresent(dataInformatica, sElencoNomiGiornaliSuFtp)
                    AddStringToArrayIfNotPresent(dataUserFriendly, sElencoNomiGiornaliSuFtpFormatoUserFriendly)
                Else
                    Log("Ftp File " + sUrl + "doesn't exists")
                End If
                dataAppo = dataAppo.AddDays(-1)
                iGiorniTestati += 1
                ' Stops after the tenth day, which matches the ten days cleared by
                ' EliminaGiornaliGazzettinoInLocaleFinoAGiorniFa.
                If iGiorniTestati = 10 Then
                    bScansione = False
                End If
            Loop

        Catch ex As Exception
            sElencoNomiGiornaliSuFtp = Nothing
            sElencoNomiGiornaliSuFtpFormatoUserFriendly = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole selection as nested Do loops, one per level: date, edition, section, article.
    ''' Escape goes one level back through ScegliGiornale, SelArea and SelSezione, and Escape at the
    ''' date level closes the form. Archives are downloaded and unpacked only when their local copy
    ''' is missing. A viewer is opened for each article chosen, and after it closes the article list
    ''' is shown again.
    ''' </summary>
    Private Sub GestisciGazzettino()
        Dim oMsg As New Messaggio
        Dim sAppDataGiornale As String = ""
        Try
            WebText.Text = gsVerificaGiornaliDisponibiliAttendere
            UpdateFirstRowOnBS()
            Application.DoEvents()

            Dim sDateGiornali As String()
            Dim sDateGiornaliFormatoUserFriendly As String()
            sDateGiornali = Nothing
            sDateGiornaliFormatoUserFriendly = Nothing
            ' Fills the raw dates and readable labels with matching indexes; Nothing here means no
            ' issue was found or the scan failed.
            GetNomiFileGiornaliSulSitoFTP(SIGLA_GAZZETTINO, sDateGiornali, sDateGiornaliFormatoUserFriendly)
            If sDateGiornali Is Nothing Then
                Log("sElencoNomiGiornaliSuFtp nothing")
                oMsg.sLabel = gsNessunGiornaleDisponibile
                oMsg.ShowDialog()
            Else
                Log("sElencoNomiGiornaliSuFtp ok")
                Dim SelManager2 As SelezionaStringaInLista
                SelManager2 = New SelezionaStringaInLista
                SelManager2.sLabel = gsSelezionaGiornale
                Dim iIndice As Integer = 0
                Dim Data As String
                For Each Data In sDateGiornaliFormatoUserFriendly
                    ReDim Preserve SelManager2.stringhe(iIndice)
                    SelManager2.stringhe(iIndice) = sDateGiornaliFormatoUserFriendly(iIndice)
                    iIndice += 1
                Next
                ' Remembers the last chosen date so the list opens on it again when the user comes
                ' back with Escape.
                Dim iIndiceGiornale As Integer = -1
ScegliGiornale:
                Do While True
                    If iIndiceGiornale <> -1 Then
                        SelManager2.iElemToSelect = iIndiceGiornale
                    End If
                    Application.DoEvents()
                    SelManager2.ShowDialog()
                    If SelManager2.escape = True Then
                        Me.Close()
                        Exit Sub
                    Else
                        Dim sStringaScelta As String = SelManager2.sResult
                        iIndiceGiornale = SelManager2.iResult
                        ' The index chosen in the readable list is used in the raw-date array,
                        ' which works because both arrays were filled together.
                        sAppDataGiornale = sDateGiornali(iIndiceGiornale)
                        ' The local .tar.gz doubles as a cache: it is downloaded only when not
                        ' already in the folder.
                        Dim sPercorsoscompattamento As String = CARTELLA_GAZZETTINO + "\" + SIGLA_GAZZETTINO + sDateGiornali(iIndiceGiornale) + ".tar.gz"
                        If File.Exists(sPercorsoscompattamento) = False Then
                            ' Scarico il giornale 
                            WebText.Text = gsScaricamentoGiornaleAttendere
                            UpdateFirstRowOnBS()
                            Application.DoEvents()
                            ' A failed download removes any partial file, so a later run does not
                            ' take it for a cached copy, and closes the form.
                            If DownloadFileFtpByIpAndCredentials(sPercorsoscompattamento, ServerIP + SIGLA_GAZZETTINO + sDateGiornali(iIndiceGiornale) + ".tar.gz", ServerIP, "FTP_USER", "FTP_PASSWORD") = False Then
                                oMsg.sLabel = gsMsg_ErroreRich
                                oMsg.ShowDialog()
                                Try
                                    If System.IO.File.Exists(sPercorsoscompattamento) Then
                                        System.IO.File.Delete(sPercorsoscompattamento)
                                    End If
                                Catch ex As Exception

                                End Try
                                Me.Close()
                                Exit Sub
                            End If
                        End If
                        Dim sPercorsoTarFile As String = CARTELLA_GAZZETTINO + "\" + SIGLA_GAZZETTINO + sDateGiornali(iIndiceGiornale) + ".tar"
                        ' The .tar is looked for next to the archive under the same name without
                        ' ".gz"; the .gz is decompressed only when it is absent.
                        If File.Exists(sPercorsoTarFile) = False Then
                            Try
                                WebText.Text = gsEstrazioneSpazio & gsMsg_VirgolaSpazioAttendere
                                UpdateFirstRowOnBS()
                                Application.DoEvents()

                                If DecompressFileGZ(New FileInfo(sPercorsoscompattamento)) = False Then
                                    oMsg.sLabel = "Errore nella decompressione del file. Premi invio"
                                    oMsg.ShowDialog()
                                    Exit Sub
                                End If
                            Catch ex As Exception
                                oMsg.sLabel = "Errore nella decompressione del file. Premi invio"
                                oMsg.ShowDialog()
                                Exit Sub
                            End Try
                        End If
                        Dim sEdizioneGiornale As String = ""
                        Dim SelManager3 As SelezionaStringaInLista
                        SelManager3 = New SelezionaStringaInLista
                        SelManager3.sLabel = gsSelezionaArea
                        iIndice = 0
                        Dim Area As String
                        For Each Area In EDIZIONI_GAZZETTINO
                            ReDim Preserve SelManager3.stringhe(iIndice)
                            SelManager3.stringhe(iIndice) = EDIZIONI_GAZZETTINO(iIndice)
                            iIndice += 1
                        Next
                        Dim iIndiceArea As Integer = -1
SelArea:
                        Do While True
                            If iIndiceArea <> -1 Then
                                SelManager3.iElemToSelect = iIndiceArea
                            End If
                            Application.DoEvents()
                            SelManager3.ShowDialog()
                            If SelManager3.escape = True Then
                                GoTo ScegliGiornale
                            Else
                                sEdizioneGiornale = SelManager3.sResult
                                iIndiceArea = SelManager3.iResult
                                ' Maps the two labels whose edition codes differ from their names;
                                ' the other labels are used as they are.
                                If sEdizioneGiornale.ToLower = "nazionale" Then
                                    sEdizioneGiornale = "PG-VE"
                                End If
                                If sEdizioneGiornale.ToLower = "udine" Then
                                    sEdizioneGiornale = "PG-UD"
                                End If
                                WebText.Text = gsEstrazioneSpazio + gsMsg_VirgolaSpazioAttendere
                                UpdateFirstRowOnBS()
                                Application.DoEvents()
                                ' Extracts the files of the chosen edition. On failure the .tar is
                                ' deleted, so the next run decompresses it again, and the form
                                ' closes.
                                If ExtractAllFilesFromFolder(sPercorsoTarFile, sEdizioneGiornale) = False Then
                                    oMsg.sLabel = gsErroreEstrazione
                                    oMsg.ShowDialog()
                                    Try
                                        If System.IO.File.Exists(sPercorsoTarFile) Then
                                            System.IO.File.Delete(sPercorsoTarFile)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Me.Close()
                                    Exit Sub
                                Else
                                    ' pagine.xml lives under the date folder in Website; if
                                    ' extraction did not produce it, it is taken from the .tar on
                                    ' its own.
                                    Dim sPercorsoFilePagineXml As String = CARTELLA_GAZZETTINO + "\" + sDateGiornali(iIndiceGiornale) + "\Website\pagine.xml"
                                    If File.Exists(sPercorsoFilePagineXml) = False Then
                                        Try
                                            If ExtractFileFromTarFile(sPercorsoTarFile, "pagine.xml") = False Then
                                                oMsg.sLabel = "Errore nella decompressione del file. Premi invio"
                                                oMsg.ShowDialog()
                                                Exit Sub
                                            End If
                                        Catch ex As Exception
                                            oMsg.sLabel = "Errore nella decompressione del file. Premi invio"
                                            oMsg.ShowDialog()
                                            Exit Sub
                                        End Try
                                    End If
                                    ' The returned flag is not checked; if reading fails, the
                                    ' section lists stay empty and no section is offered.
                                    GetSectionsAndPagesFromPagineXMLFile(sPercorsoFilePagineXml)

                                    ' A questo punto ho selezionato la data del giornale e li edizione a cui
                                    ' sono interessato
                                    Dim sSezioneGiornale As String = ""
                                    Dim SelManager4 As SelezionaStringaInLista
                                    SelManager4 = New SelezionaStringaInLista
                                    SelManager4.sLabel = gsSelezionaSezione
                                    iIndice = 0
                                    ' Section names are listed in the order they were first met in
                                    ' pagine.xml for the chosen edition.
                                    Select Case sEdizioneGiornale.ToLower
                                        Case "pg-ve"
                                            Dim s As SEZIONE_GIORNALE_CGR
                                            For Each s In PG_VE_Sections
                                                ReDim Preserve SelManager4.stringhe(iIndice)
                                                SelManager4.stringhe(iIndice) = (CType(PG_VE_Sections.Item(iIndice), SEZIONE_GIORNALE_CGR)).nomeSezione
                                                iIndice += 1
                                            Next
                                        Case "pg-ud"
                                            Dim s As SEZIONE_GIORNALE_CGR
                                            For Each s In PG_UD_Sections
                                                ReDim Preserve SelManager4.stringhe(iIndice)
                                                SelManager4.stringhe(iIndice) = (CType(PG_UD_Sections.Item(iIndice), SEZIONE_GIORNALE_CGR)).nomeSezione
                                                iIndice += 1
                                            Next
                                        Case "belluno"
                                            Dim s As SEZIONE_GIORNALE_CGR
                                            For Each s In BELLUNO_Sections
                                                ReDim Preserve SelManager4.stringhe(iIndice)
                                                SelManager4.stringhe(iIndice) = (CType(BELLUNO_Sections.Item(iIndice), SEZIONE_GIORNALE_CGR)).nomeSezione
                                                iIndice += 1
                                            Next
                                        Case "padova"
                                            Dim s As SEZIONE_GIORNALE_CGR
                                            For Each s In PADOVA_Sections
                                                ReDim Preserve SelManager4.stringhe(iIndice)
                                                SelManager4.stringhe(iIndice) = (CType(PADOVA_Sections.Item(iIndice), SEZIONE_GIORNALE_CGR)).nomeSezione
                                                iIndice += 1
                                            Next
                                        Case "pordenone"
                                            Dim s As SEZIONE_GIORNALE_CGR
                                            For Each s In PORDENONE_Sections
                                                ReDim Preserve SelManager4.stringhe(iIndice)
                                                SelManager4.stringhe(iIndice) = (CType(PORDENONE_Sections.Item(iIndice), SEZIONE_GIORNALE_CGR)).nomeSezione
                                                iIndice += 1
                                            Next
                                        Case "rovigo"
                                            Dim s As SEZIONE_GIORNALE_CGR
                                            For Each s In ROVIGO_Sections
                                                ReDim Preserve SelManager4.stringhe(iIndice)
                                                SelManager4.stringhe(iIndice) = (CType(ROVIGO_Sections.Item(iIndice), SEZIONE_GIORNALE_CGR)).nomeSezione
                                                iIndice += 1
                                            Next
                                        Case "treviso"
                                            Dim s As SEZIONE_GIORNALE_CGR
                                            For Each s In TREVISO_Sections
                                                ReDim Preserve SelManager4.stringhe(iIndice)
                                                SelManager4.stringhe(iIndice) = (CType(TREVISO_Sections.Item(iIndice), SEZIONE_GIORNALE_CGR)).nomeSezione
                                                iIndice += 1
                                            Next
                                        Case "venezia"
                                            Dim s As SEZIONE_GIORNALE_CGR
                                            For Each s In VENEZIA_Sections
                                                ReDim Preserve SelManager4.stringhe(iIndice)
                                                SelManager4.stringhe(iIndice) = (CType(VENEZIA_Sections.Item(iIndice), SEZIONE_GIORNALE_CGR)).nomeSezione
                                                iIndice += 1
                                            Next
                                    End Select
                                    Dim iIndiceSezione As Integer = -1
SelSezione:
                                    Do While True
                                        If iIndiceSezione <> -1 Then
                                            SelManager4.iElemToSelect = iIndiceSezione
                                        End If
                                        Application.DoEvents()
                                        SelManager4.ShowDialog()
                                        If SelManager4.escape = True Then
                                            ' Escape goes back to choosing the edition, which
                                            ' extracts the edition again when it is picked.
                                            GoTo SelArea
                                        Else
                                            sSezioneGiornale = SelManager4.sResult
                                            iIndiceSezione = SelManager4.iResult

                                            ' Ok sezione selezionata 
                                            PG_VE_Articles = Nothing
                                            BELLUNO_Articles = Nothing
                                            PADOVA_Articles = Nothing
                                            PORDENONE_Articles = Nothing
                                            ROVIGO_Articles = Nothing
                                            TREVISO_Articles = Nothing
                                            PG_UD_Articles = Nothing
                                            VENEZIA_Articles = Nothing

                                            If Not GetArticlesFromEdizione(sAppDataGiornale, sEdizioneGiornale) Then
                                                oMsg.sLabel = gsErroreElaborazioneDati
                                                oMsg.ShowDialog()
                                                Try
                                                    If System.IO.File.Exists(sPercorsoTarFile) Then
                                                        System.IO.File.Delete(sPercorsoTarFile)
                                                    End If
                                                Catch ex As Exception

                                                End Try
                                                Me.Close()
                                                Exit Sub
                                            End If
                                            ' Articoli
                                            Dim aArticoli() As Integer = Nothing
                                            Dim SelManager5 As SelezionaStringaInLista
                                            SelManager5 = New SelezionaStringaInLista
                                            SelManager5.sLabel = gsSelezionaArticolo
                                            Dim iIndice2 As Integer = 0
                                            iIndice = 0

                                            Select Case sEdizioneGiornale.ToLower
                                                Case "pg-ve"
                                                    Dim a As ARTICOLO_GIORNALE_CGR
                                                    ' If() turns a Nothing array into an empty one, so
                                                    ' an edition with no articles gives an empty list
                                                    ' instead of an exception.
                                                    For Each a In If(PG_VE_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                                        ' The section match ignores case on both sides.
                                                        If a.Sezione.ToLower = sSezioneGiornale.ToLower Then
                                                            ReDim Preserve SelManager5.stringhe(iIndice2)
                                                            SelManager5.stringhe(iIndice2) = a.Titolo
                                                            ReDim Preserve aArticoli(iIndice2)
                                                            aArticoli(iIndice2) = iIndice
                                                            iIndice2 += 1
                                                        End If
                                                        iIndice += 1
                                                    Next
                                                Case "pg-ud"
                                                    Dim a As ARTICOLO_GIORNALE_CGR
                                                    For Each a In If(PG_UD_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                                        If a.Sezione.ToLower = sSezioneGiornale.ToLower Then
                                                            ReDim Preserve SelManager5.stringhe(iIndice2)
                                                            SelManager5.stringhe(iIndice2) = a.Titolo
                                                            ReDim Preserve aArticoli(iIndice2)
                                                            aArticoli(iIndice2) = iIndice
                                                            iIndice2 += 1
                                                        End If
                                                        iIndice += 1
                                                    Next
                                                Case "belluno"
                                                    Dim a As ARTICOLO_GIORNALE_CGR
                                                    For Each a In If(BELLUNO_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                                        If a.Sezione.ToLower = sSezioneGiornale.ToLower Then
                                                            ReDim Preserve SelManager5.stringhe(iIndice2)
                                                            SelManager5.stringhe(iIndice2) = a.Titolo
                                                            ReDim Preserve aArticoli(iIndice2)
                                                            aArticoli(iIndice2) = iIndice
                                                            iIndice2 += 1
                                                        End If
                                                        iIndice += 1
                                                    Next
                                                Case "padova"
                                                    Dim a As ARTICOLO_GIORNALE_CGR
                                                    For Each a In If(PADOVA_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                                        If a.Sezione.ToLower = sSezioneGiornale.ToLower Then
                                                            ReDim Preserve SelManager5.stringhe(iIndice2)
                                                            SelManager5.stringhe(iIndice2) = a.Titolo
                                                            ReDim Preserve aArticoli(iIndice2)
                                                            aArticoli(iIndice2) = iIndice
                                                            iIndice2 += 1
                                                        End If
                                                        iIndice += 1
                                                    Next
                                                Case "pordenone"
                                                    Dim a As ARTICOLO_GIORNALE_CGR
                                                    For Each a In If(PORDENONE_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                                        If a.Sezione.ToLower = sSezioneGiornale.ToLower Then
                                                            ReDim Preserve SelManager5.stringhe(iIndice2)
                                                            SelManager5.stringhe(iIndice2) = a.Titolo
                                                            ReDim Preserve aArticoli(iIndice2)
                                                            aArticoli(iIndice2) = iIndice
                                                            iIndice2 += 1
                                                        End If
                                                        iIndice += 1
                                                    Next
                                                Case "rovigo"
                                                    Dim a As ARTICOLO_GIORNALE_CGR
                                                    For Each a In If(ROVIGO_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                                        If a.Sezione.ToLower = sSezioneGiornale.ToLower Then
                                                            ReDim Preserve SelManager5.stringhe(iIndice2)
                                                            SelManager5.stringhe(iIndice2) = a.Titolo
                                                            ReDim Preserve aArticoli(iIndice2)
                                                            aArticoli(iIndice2) = iIndice
                                                            iIndice2 += 1
                                                        End If
                                                        iIndice += 1
                                                    Next
                                                Case "treviso"
                                                    Dim a As ARTICOLO_GIORNALE_CGR
                                                    For Each a In If(TREVISO_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                                        If a.Sezione.ToLower = sSezioneGiornale.ToLower Then
                                                            ReDim Preserve SelManager5.stringhe(iIndice2)
                                                            SelManager5.stringhe(iIndice2) = a.Titolo
                                                            ReDim Preserve aArticoli(iIndice2)
                                                            aArticoli(iIndice2) = iIndice
                                                            iIndice2 += 1
                                                        End If
                                                        iIndice += 1
                                                    Next
                                                Case "venezia"
                                                    Dim a As ARTICOLO_GIORNALE_CGR
                                                    For Each a In If(VENEZIA_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                                        If a.Sezione.ToLower = sSezioneGiornale.ToLower Then
                                                            ReDim Preserve SelManager5.stringhe(iIndice2)
                                                            SelManager5.stringhe(iIndice2) = a.Titolo
                                                            ReDim Preserve aArticoli(iIndice2)
                                                            aArticoli(iIndice2) = iIndice
                                                            iIndice2 += 1
                                                        End If
                                                        iIndice += 1
                                                    Next
                                            End Select

                                            ' With no matching article, a message is shown and the
                                            ' section loop runs again, so the user is back at the
                                            ' section list.
                                            If SelManager5.stringhe Is Nothing Then
                                                oMsg.sLabel = "Nessun articolo trovato nella sezione " & sSezioneGiornale & ". Premi invio."
                                                oMsg.ShowDialog()
                                            Else
                                                Dim iIndiceArticolo As Integer = -1
                                                Do While True
                                                    If iIndiceArticolo <> -1 Then
                                                        SelManager5.iElemToSelect = iIndiceArticolo
                                                    End If
                                                    Application.DoEvents()
                                                    SelManager5.ShowDialog()
                                                    If SelManager5.escape = True Then
                                                        ' Escape goes back to the section list, which keeps
                                                        ' its last choice preselected.
                                                        GoTo SelSezione
                                                    Else
                                                        iIndiceArticolo = SelManager5.iResult
                                                        Dim articoloSelezionato As ARTICOLO_GIORNALE_CGR = Nothing
                                                        Select Case sEdizioneGiornale.ToLower
                                                            Case "pg-ve"
                                                                articoloSelezionato = PG_VE_Articles(aArticoli(iIndiceArticolo))
                                                            Case "pg-ud"
                                                                articoloSelezionato = PG_UD_Articles(aArticoli(iIndiceArticolo))
                                                            Case "belluno"
                                                                articoloSelezionato = BELLUNO_Articles(aArticoli(iIndiceArticolo))
                                                            Case "padova"
                                                                articoloSelezionato = PADOVA_Articles(aArticoli(iIndiceArticolo))
                                                            Case "pordenone"
                                                                articoloSelezionato = PORDENONE_Articles(aArticoli(iIndiceArticolo))
                                                            Case "rovigo"
                                                                articoloSelezionato = ROVIGO_Articles(aArticoli(iIndiceArticolo))
                                                            Case "treviso"
                                                                articoloSelezionato = TREVISO_Articles(aArticoli(iIndiceArticolo))
                                                            Case "venezia"
                                                                articoloSelezionato = VENEZIA_Articles(aArticoli(iIndiceArticolo))
                                                        End Select
                                                        ' A questo punto ho tutti gli elementi selezionati e devo visualizzare il giornale scelto
                                                        Dim s As String
                                                        ' Builds the text as kicker, title, subtitle and
                                                        ' body, each followed by CRLF; empty parts are left
                                                        ' out.
                                                        s = ""
                                                        If articoloSelezionato.Occhiello <> "" Then
                                                            s = s & articoloSelezionato.Occhiello & vbCrLf
                                                        End If
                                                        If articoloSelezionato.Titolo <> "" Then
                                                            s = s & articoloSelezionato.Titolo & vbCrLf
                                                        End If
                                                        If articoloSelezionato.SottoTitolo <> "" Then
                                                            s = s & articoloSelezionato.SottoTitolo & vbCrLf
                                                        End If
                                                        If articoloSelezionato.Testo <> "" Then
                                                            s = s & articoloSelezionato.Testo & vbCrLf
                                                        End If
                                                        Dim oVT As New VisualizzaTesto
                                                        oVT.sTestoDaVisualizzare = s
                                                        ' The viewer reads the text automatically when the
                                                        ' global auto-read setting is on.
                                                        oVT.bLetturaAutomatica = gbAutoReadMode
                                                        Application.DoEvents()
                                                        oVT.ShowDialog()
                                                    End If
                                                Loop
                                            End If
                                        End If
                                    Loop
                                End If
                            End If
                        Loop
                    End If
                Loop
            End If
        Catch ex As Exception
            ' Any error not handled above shows its message; the Sub then ends and Shown closes
            ' the form.
            oMsg.sLabel = gsMsg_ErroreSpazio + ex.Message
            oMsg.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the extracted date folder, the .tar and the .tar.gz for today and the days before
    ''' it, iNGiorniFa days in all. An error on one day is ignored and the scan goes on with the
    ''' previous day.
    ''' </summary>
    Private Sub EliminaGiornaliGazzettinoInLocaleFinoAGiorniFa(ByVal iNGiorniFa As Integer)
        Try
            Dim bScansione As Boolean = True
            Dim dataOdierna As DateTime = DateTime.Now
            Dim dataAppo As DateTime = dataOdierna
            Dim dataInformatica As String = ""
            Dim percorsoCartella As String = ""
            Dim percorsoTar As String = ""
            Dim percorsoTarGz As String = ""
            Dim iGiorniTestati As Integer = 0
            Do While bScansione = True
                dataInformatica = GetDataInformatica(dataAppo)
                percorsoCartella = CARTELLA_GAZZETTINO + "\" + dataInformatica
                percorsoTar = CARTELLA_GAZZETTINO + "\" + SIGLA_GAZZETTINO + dataInformatica + ".tar"
                percorsoTarGz = CARTELLA_GAZZETTINO + "\" + SIGLA_GAZZETTINO + dataInformatica + ".tar.gz"
                Try
                    If Directory.Exists(percorsoCartella) Then
                        ' Removes the folder with all its contents, including every edition
                        ' extracted for that date.
                        My.Computer.FileSystem.DeleteDirectory(percorsoCartella, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    End If
                    If File.Exists(percorsoTar) Then
                        My.Computer.FileSystem.DeleteFile(percorsoTar)
                    End If
                    If File.Exists(percorsoTarGz) Then
                        My.Computer.FileSystem.DeleteFile(percorsoTarGz)
                    End If
                Catch ex As Exception

                End Try
                dataAppo = dataAppo.AddDays(-1)
                iGiorniTestati += 1
                If iGiorniTestati = iNGiorniFa Then
                    bScansione = False
                End If
            Loop

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The whole workflow runs here, after the form is first shown. When GestisciGazzettino
    ''' returns, the last ten days of local files are deleted and the form closes, so downloads are
    ''' kept only while the form is open.
    ''' </summary>
    Private Sub WebIlGazzettino_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If bFullScreen = True Then
            statoForm.Maximize(Me)
        End If
        GestisciGazzettino()
        EliminaGiornaliGazzettinoInLocaleFinoAGiorniFa(10)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Creates each of the eight section lists when it is Nothing and empties it otherwise, so a
    ''' new pagine.xml never adds to sections left from an earlier one.
    ''' </summary>
    Private Function InitSections() As Boolean
        Try
            If PG_VE_Sections Is Nothing Then
                PG_VE_Sections = New ArrayList
            Else
                PG_VE_Sections.Clear()
            End If
            If PADOVA_Sections Is Nothing Then
                PADOVA_Sections = New ArrayList
            Else
                PADOVA_Sections.Clear()
            End If
            If BELLUNO_Sections Is Nothing Then
                BELLUNO_Sections = New ArrayList
            Else
                BELLUNO_Sections.Clear()
            End If
            If ROVIGO_Sections Is Nothing Then
                ROVIGO_Sections = New ArrayList
            Else
                ROVIGO_Sections.Clear()
            End If
            If TREVISO_Sections Is Nothing Then
                TREVISO_Sections = New ArrayList
            Else
                TREVISO_Sections.Clear()
            End If
            If PORDENONE_Sections Is Nothing Then
                PORDENONE_Sections = New ArrayList
            Else
                PORDENONE_Sections.Clear()
            End If
            If PG_UD_Sections Is Nothing Then
                PG_UD_Sections = New ArrayList
            Else
                PG_UD_Sections.Clear()
            End If
            If VENEZIA_Sections Is Nothing Then
                VENEZIA_Sections = New ArrayList
            Else
                VENEZIA_Sections.Clear()
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Groups page numbers by section name in an edition's list. Names and numbers are compared
    ''' case-sensitively as strings, and a page already listed is not added again. For example, the
    ''' rows (Sport,12), (Sport,13), (News,14), (Sport,12) give Sport {12,13} and News {14}. A
    ''' Nothing list is left unchanged.
    ''' </summary>
    Private Sub AddSectionAndPageNumber2Edition(ByRef Edition As ArrayList, ByVal sNomeSezione As String, ByVal sNumeroPagina As String)
        If Edition IsNot Nothing Then
            Dim s As New SEZIONE_GIORNALE_CGR
            s.nomeSezione = sNomeSezione
            Dim bTrovato As Boolean = False
            For i As Integer = 0 To Edition.Count - 1
                If CType(Edition.Item(i), SEZIONE_GIORNALE_CGR).nomeSezione = sNomeSezione Then
                    If CType(Edition.Item(i), SEZIONE_GIORNALE_CGR).NumeroPagineSezione.Contains(sNumeroPagina) = False Then
                        CType(Edition.Item(i), SEZIONE_GIORNALE_CGR).NumeroPagineSezione.Add(sNumeroPagina)
                    End If
                    bTrovato = True
                    Exit For
                End If
            Next
            If bTrovato = False Then
                s.NumeroPagineSezione = New ArrayList
                s.NumeroPagineSezione.Add(sNumeroPagina)
                Edition.Add(s)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the name of the first section whose page list contains sNumeroPagina, or "" when
    ''' there is none or the list is Nothing. The match is an exact string comparison, so "5" and
    ''' "05" are different pages.
    ''' </summary>
    Private Function GetSezioneFromEdizioneAndPageNumber(ByVal Edition As ArrayList, ByVal sNumeroPagina As String) As String
        If Edition Is Nothing Then
            Return ""
        Else
            For i As Integer = 0 To Edition.Count - 1
                If CType(Edition.Item(i), SEZIONE_GIORNALE_CGR).NumeroPagineSezione.Contains(sNumeroPagina) = True Then
                    Return CType(Edition.Item(i), SEZIONE_GIORNALE_CGR).nomeSezione
                End If
            Next
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Reads pagine.xml into a DataSet and, for each row of its Page table, uses the Edizione,
    ''' Sezione and Numero columns to fill the section list of that edition. Returns False if the
    ''' file cannot be read, the lists cannot be reset, or a table or column is missing, in which
    ''' case the lists may be only partly filled.
    ''' </summary>
    Private Function GetSectionsAndPagesFromPagineXMLFile(ByVal sWebsitesPagineXmlCompleteFileName As String) As Boolean
        ' Legge tutte le pagine del giornale e per ogni edizione
        ' memorizza l'elenco delle sezioni, e per ogni sezione il
        ' numero di pagine

        ' Restituisce True se è andata bene, False altrimenti

        Dim dsPagine As New DataSet
        dsPagine.DataSetName = "GIORNALINO"

        Try
            Dim fsPagineXml As New FileStream(sWebsitesPagineXmlCompleteFileName, FileMode.Open)
            Dim xtrPagineXml As New XmlTextReader(fsPagineXml)
            xtrPagineXml.XmlResolver = Nothing
            dsPagine.ReadXml(xtrPagineXml)
            xtrPagineXml.Close()
        Catch ex As Exception
            Return False
        End Try

        ' The lists are reset only after the file has been read, so a file that cannot be read
        ' leaves the previous sections in place.
        If InitSections() = False Then
            Return False
        End If

        Try
            Dim x As Integer
            For x = 0 To dsPagine.Tables("Page").Rows.Count - 1
                Dim sEdizione As String = dsPagine.Tables("Page").Rows(x)("Edizione")
                Dim sSezione As String = dsPagine.Tables("Page").Rows(x)("Sezione")
                Dim Numero As String = dsPagine.Tables("Page").Rows(x)("Numero")
                ' Rows whose section name equals this exact literal are never added to any
                ' edition.
                If sSezione <> "PIEMME INTERA" Then
                    ' The edition code is compared in upper case; rows for any other edition are
                    ' ignored.
                    Select Case sEdizione.ToUpper
                        Case "PG-VE"
                            AddSectionAndPageNumber2Edition(PG_VE_Sections, sSezione, Numero)
                        Case "PG-UD"
                            AddSectionAndPageNumber2Edition(PG_UD_Sections, sSezione, Numero)
                        Case "VENEZIA"
                            AddSectionAndPageNumber2Edition(VENEZIA_Sections, sSezione, Numero)
                        Case "PADOVA"
                            AddSectionAndPageNumber2Edition(PADOVA_Sections, sSezione, Numero)
                        Case "BELLUNO"
                            AddSectionAndPageNumber2Edition(BELLUNO_Sections, sSezione, Numero)
                        Case "ROVIGO"
                            AddSectionAndPageNumber2Edition(ROVIGO_Sections, sSezione, Numero)
                        Case "TREVISO"
                            AddSectionAndPageNumber2Edition(TREVISO_Sections, sSezione, Numero)
                        Case "PORDENONE"
                            AddSectionAndPageNumber2Edition(PORDENONE_Sections, sSezione, Numero)
                    End Select

                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
