''' <summary>
''' Lets the user pick a recent issue of the newspaper from an FTP server, download and unpack it
''' locally, then choose an edition, a section and an article to read in a text viewer, all driven
''' through speech and Braille. The Shown handler runs GestisciMattino, deletes the local copies
''' from the last ten days and closes the form. Per-edition section lists are rebuilt from
''' pagine.xml before GetArticlesFromEdizione uses them to map page numbers to sections while it
''' fills the per-edition article arrays. The WebText handlers echo the caret row to Braille and
''' speech. Auto reading moves the caret through UpdatePositionDuringAutoRead until StopAutoRead
''' runs.
''' </summary>
Public Class WebIlMattino
    Inherits Winlucy.GUI.WinlucyForm
#Region "Variabili Comuni a tutti i giornali"
    ''' <summary>
    ''' Base FTP URL. GetNomiFileGiornaliSulSitoFTP and GestisciMattino build each remote archive
    ''' name by appending SIGLA_GIORNALE, the date string and ".tar.gz" to it. The same value is
    ''' also passed as the server argument of DownloadFileFtpByIpAndCredentials, so it has to keep
    ''' its trailing slash for the concatenation to yield a valid path.
    ''' </summary>
    Dim ServerIP As String = "ftp://203.0.113.10/"
    ''' <summary>
    ''' Used only in the Shown handler, where it maximizes the form when bFullScreen is set.
    ''' </summary>
    Dim statoForm As New FormState()

    'Varibili di stato della lettura automatica
    Private autoReadMode As Boolean = False
    Private autoReadStartPosition As Integer = 0
    Private autoReadEndPosition As Integer = 0

    'Costanti del controllo RTB
    Dim iCurrentVideoLine As Integer = 0
    Dim iCurrentVideoLineOld As Integer = 0
    ''' <summary>
    ''' The selection last announced. KeyUp and the double-click routing compare the current
    ''' selection against sSelectedTextOld, so the same selection is not spoken twice in a row.
    ''' </summary>
    Dim sSelectedText As String = ""
    Dim sSelectedTextOld As String = ""

    'Dati relativi al file su cui lavoro
    Dim sNomeFileCorrente As String = ""
    Dim bFileModificato As Boolean = False

    'Gestione selezione testo
    Dim inizioSelezione As Integer = 0
    Dim fineSelezione As Integer = 0

    'Oggetto di ricerca
    Dim stringaRicerca As String = ""
    Dim caricamentoCompletato As Boolean = False
#End Region
#Region "Il mattino"
    'Dati del Mattino
    Dim SIGLA_GIORNALE = "MAT"
    Dim NOME_TESTATA = "Il Mattino"
    'AVELLINO"BENEVENTO,CASERTA,CIRC_NORD,CIRC_SU2,CITY,NAZIONALE,SALERNO
    Dim EDIZIONI_MATTINO() As String = {"Nazionale",
                                        "Città di Napoli",
                                        "Napoli Nord",
                                        "Napoli Sud",
                                        "Avellino",
                                        "Benevento",
                                        "Caserta",
                                        "Salerno"}
    ''' <summary>
    ''' Kept index-aligned with EDIZIONI_MATTINO. The user picks a display name, and GestisciMattino
    ''' swaps it for the folder name at the same index. For example, "Città di Napoli" at index 1
    ''' becomes "CITY". Reordering only one of the two arrays would send a choice to the wrong
    ''' edition folder.
    ''' </summary>
    Dim EDIZIONI_MATTINO_NOMI_CARTELLE() As String = {"NAZIONALE",
                                                      "CITY",
                                                      "CIRC_NORD",
                                                      "CIRC_SU2",
                                                      "AVELLINO",
                                                      "BENEVENTO",
                                                      "CASERTA",
                                                      "SALERNO"}

    'Gestione del giornalino
    Dim NAZIONALE_Sections As ArrayList
    ''' <summary>
    ''' Each edition has an ArrayList of SEZIONE_GIORNALE_CGR, each holding a section name and its
    ''' page numbers as strings. InitSections creates or clears these lists, and
    ''' GetSectionsAndPagesFromPagineXMLFile fills them. While they are Nothing,
    ''' AddSectionAndPageNumber2Edition ignores additions and GetSezioneFromEdizioneAndPageNumber
    ''' returns "".
    ''' </summary>
    Dim AVELLINO_Sections As ArrayList
    Dim BENEVENTO_Sections As ArrayList
    Dim CASERTA_Sections As ArrayList
    Dim CIRC_NORD_Sections As ArrayList
    Dim CIRC_SU2_Sections As ArrayList
    Dim CITY_Sections As ArrayList
    Dim SALERNO_Sections As ArrayList

    'Gestione degli articoli
    Dim NAZIONALE_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    ''' <summary>
    ''' Article arrays per edition, grown by one item at a time in AddArticleToSection.
    ''' GestisciMattino resets all of them to Nothing before each reload. Nothing means no articles,
    ''' and the listing loops turn it into an empty array with If().
    ''' </summary>
    Dim AVELLINO_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim BENEVENTO_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim CASERTA_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim CIRC_NORD_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim CIRC_SU2_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim CITY_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
    Dim SALERNO_Articles() As ARTICOLO_GIORNALE_CGR = Nothing
#End Region
    'Eventi della form stessa
    Private Sub WebIlMattino_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Applies the global color scheme and a monospaced font at giCharSize. RightMargin bounds
        ' the wrapped line width in the text box. The save paths in the menu restore these same
        ' four settings after temporarily switching to black on white at 12 points.
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        Me.WebText.ForeColor = giColoreTesto
        Me.WebText.BackColor = giColoreSfondo
        Me.WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
        Me.WebText.RightMargin = giAvailableWndWidth
    End Sub
    'Eventi sul WebText
    Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)
        ' Cursor routing. numCR is taken as a 1-based column in the current screen row, so column
        ' 1 is the row's first character. For example, a row starting at character 120 with 40
        ' characters accepts columns 1 to 40 (indices 120 to 159). Column 5 puts the caret at 124,
        ' and column 41 is ignored. On a valid column it clears any selection, redraws the row on
        ' Braille with the cursor at numCR - 1 and no highlight, and speaks from the caret.
        Dim numCarPrimoRigo As Integer
        Dim idxCarSuccessivoNuovaRiga As Integer
        Dim testoRigaCorrente As String = ""
        Dim numCarLineaIniziale As Integer = 0
        Dim numCarTestoEvidenziatoInizio As Integer = -1
        Dim numCarTestoEvidenziatoFine As Integer = -1
        Dim NewCursorPos As Integer
        Dim NewCursorPosEndRiga As Integer
        Dim numCarPrimoRigoPrgSucc As Integer

        numCarPrimoRigo = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(numCarPrimoRigo)
        ' Absolute character index that the routed column points at. It is checked against the row
        ' bounds before the caret is moved.
        idxCarSuccessivoNuovaRiga = numCarPrimoRigo + numCR - 1

        Call getCurrentTesto1RowAtScreen(WebText, numCarPrimoRigo, iCurrentVideoLine, testoRigaCorrente, numCarLineaIniziale, numCarTestoEvidenziatoInizio, numCarTestoEvidenziatoFine)

        ' Index of the last character of the row. Together with numCarPrimoRigo it forms the
        ' inclusive range that the routed column must fall in.
        NewCursorPosEndRiga = numCarPrimoRigo + testoRigaCorrente.Length - 1

        If idxCarSuccessivoNuovaRiga >= numCarPrimoRigo And idxCarSuccessivoNuovaRiga <= NewCursorPosEndRiga Then
            WebText.SelectionStart = numCarPrimoRigo + numCR - 1
            WebText.DeselectAll()
            ' The Braille cursor offset is relative to the row (numCR - 1). The two -1 values
            ' request no highlighted span.
            Call BrailleOutString(testoRigaCorrente, Len(testoRigaCorrente), True, numCR - 1, -1, -1)
            ' SayCar receives the whole remaining text from the caret onward.
            Call SayCar(WebText.Text.Substring(WebText.SelectionStart))
        End If
    End Sub
    ''' <summary>
    ''' Same routing check as OnCRMoveCursorRtbReadOnly, but it selects the word under the routed
    ''' column. It highlights that word on Braille and speaks it followed by the selection message,
    ''' but only when the selection differs from the one last announced.
    ''' </summary>
    Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)
        Dim numCarPrimoRigo As Integer
        Dim idxCarSuccessivoNuovaRiga As Integer
        Dim testoRigaCorrente As String = ""
        Dim numCarLineaIniziale As Integer = 0
        Dim numCarTestoEvidenziatoInizio As Integer = -1
        Dim numCarTestoEvidenziatoFine As Integer = -1

        Dim NewCursorPos As Integer
        Dim NewCursorPosEndRiga As Integer
        Dim numCarPrimoRigoPrgSucc As Integer

        numCarPrimoRigo = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(numCarPrimoRigo)
        idxCarSuccessivoNuovaRiga = numCarPrimoRigo + numCR - 1

        Call getCurrentTesto1RowAtScreen(WebText, numCarPrimoRigo, iCurrentVideoLine, testoRigaCorrente, numCarLineaIniziale, numCarTestoEvidenziatoInizio, numCarTestoEvidenziatoFine)

        NewCursorPosEndRiga = numCarPrimoRigo + testoRigaCorrente.Length - 1

        If idxCarSuccessivoNuovaRiga >= numCarPrimoRigo And idxCarSuccessivoNuovaRiga <= NewCursorPosEndRiga Then
            Dim NewCursorPosition As Integer
            Dim iPosizioneInizio As Integer
            Dim iPosizioneFine As Integer
            WebText.SelectionStart = numCarPrimoRigo + numCR - 1

            Dim sParolaCorrente As String = ""
            Call GetParolaAlCursoreFromRTB(WebText, sParolaCorrente, iPosizioneInizio, iPosizioneFine)

            ' GetParolaAlCursoreFromRTB returns inclusive bounds, so a found word has end >= start
            ' and length end - start + 1. For example, bounds 130 and 134 select 5 characters. The
            ' Braille cursor and highlight are then converted to offsets from the row start.
            If iPosizioneFine >= iPosizioneInizio Then
                WebText.DeselectAll()
                WebText.Select(iPosizioneInizio, iPosizioneFine - iPosizioneInizio + 1)

                Call BrailleOutString(testoRigaCorrente, Len(testoRigaCorrente), True, iPosizioneFine - numCarPrimoRigo, iPosizioneInizio - numCarPrimoRigo, iPosizioneFine - numCarPrimoRigo)

                sSelectedText = WebText.SelectedText.ToString
                ' Announces only a change of selection. A change to an empty selection speaks the
                ' nothing-selected message instead.
                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText
                    If sSelectedText <> "" Then
                        Call SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
                    Else
                        Call SayString(gsMsg_NienteSelezionato, 1)
                    End If
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then iCurrentVideoLineOld = iCurrentVideoLine
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Public accessors for the caret row index, which the handlers in this form also overwrite
    ''' every time they recompute the row.
    ''' </summary>
    Public Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub
    Public Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function
    ''' <summary>
    ''' Reads the row at the caret, sends it to Braille, and speaks it. GestisciMattino calls this
    ''' right after replacing WebText.Text with a status message, so the wait message is both shown
    ''' and heard. The highlight bounds are made row-relative by subtracting numCarPrimoRigo.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()
        'Aggiorniamo le informazioni sulla riga corrente
        Dim numCarPrimoRigo As Integer
        numCarPrimoRigo = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(numCarPrimoRigo)
        Dim testoRigaCorrente As String = ""
        Dim numCarLineaIniziale As Integer = 0
        Dim numCarTestoEvidenziatoInizio As Integer = -1
        Dim numCarTestoEvidenziatoFine As Integer = -1

        Call getCurrentTesto1RowAtScreen(WebText, numCarPrimoRigo, iCurrentVideoLine, testoRigaCorrente, numCarLineaIniziale, numCarTestoEvidenziatoInizio, numCarTestoEvidenziatoFine)

        Call BrailleOutString(testoRigaCorrente, Len(testoRigaCorrente), True, numCarLineaIniziale, numCarTestoEvidenziatoInizio - numCarPrimoRigo, numCarTestoEvidenziatoFine - numCarPrimoRigo)

        Call SayString(testoRigaCorrente, 1)
    End Sub
    ''' <summary>
    ''' Keyboard commands for the read-only text. F2/F3 search, F5 reads to the end, F6/F7 move by
    ''' sentence, F9–F12 change synthesizer volume and speed and announce the new value, the Control
    ''' key silences speech, and the Alt key opens the spoken menu. The search, reading and
    ''' navigation keys call StopAutoRead first, so any reading in progress ends before the new
    ''' action starts. The volume and speed keys do not stop it.
    ''' </summary>
    Private Sub WebText_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles WebText.PreviewKeyDown
        Dim mnuSelSp As SelezionaStringaInLista
        Dim mnuFile As SelezionaStringaInLista
        Dim mnuSelSplit As SelezionaStringaInLista

        Dim conta As Integer = 0

        Select Case e.KeyCode
            Case Keys.F2
                'Trova
                Call StopAutoRead()
                Call Trova(WebText, stringaRicerca)
            Case Keys.F3
                'Trova successivo
                Call StopAutoRead()
                Call TrovaSuccessivo(WebText, stringaRicerca)
            Case Keys.F5
                'Leggi dalla posizione attuale fino alla fine
                Call StopAutoRead()
                ' Pumps the message queue after the stop and before the new reading starts, so
                ' pending input and repaints are handled first. The same pattern appears in the
                ' Leggi menu entries.
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
                Call LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                System.Windows.Forms.Application.DoEvents()
            Case Keys.F6
                'Riga precedente
                Call StopAutoRead()
                Call VaiAllaFrasePrecedente(WebText)
            Case Keys.F7
                'Riga successiva
                Call StopAutoRead()
                Call VaiAllaFraseSuccessiva(WebText)
            Case Keys.F9
                'Diminuisci volume della sintesi
                Call AbbassaVolumeSintesi()
                Call SayString(gsMsg_Volume & " " & volumeSintesi, 0)
            Case Keys.F10
                'Aumenta volume della sintesi
                Call AlzaVolumeSintesi()
                Call SayString(gsMsg_Volume & " " & volumeSintesi, 0)
            Case Keys.F11
                'Diminuisci il ritmo della sintesi
                Call AbbassaVelocitaSintesi()
                Call SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)
            Case Keys.F12
                'Aumenta il ritmo della sintesi
                Call AlzaVelocitaSintesi()
                Call SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)
            Case Keys.ControlKey
                'Blocca la sintesi
                Call StopAutoRead()
            ' Menu loop. Each pass rebuilds and shows the main list. Choosing "Indietro" inside a
            ' submenu falls out of the inner Select without Exit While, which shows the main list
            ' again. Every other choice, an escape or an unknown item leaves the loop.
            Case Keys.Menu
                Call StopAutoRead()
                While True
                    mnuFile = New SelezionaStringaInLista()
                    mnuFile.sLabel = gsMsg_SelezionaSpazio
                    conta = 0
                    ' The dialog's stringhe array grows by one slot per item through ReDim
                    ' Preserve. The For Each variable is not used: items are copied by the running
                    ' index, so five items fill indices 0 to 4. The submenu loops below follow the
                    ' same pattern.
                    For Each s As String In Elenco_Menu_Internet_IlGazzettino
                        ReDim Preserve mnuFile.stringhe(conta)
                        mnuFile.stringhe(conta) = Elenco_Menu_Internet_IlGazzettino(conta)
                        conta = conta + 1
                    Next
                    mnuFile.ShowDialog()
                    If mnuFile.escape Then
                        Exit While
                    End If
                    Dim itemSelezionatoMenu As String = mnuFile.sResult
                    mnuSelSp = New SelezionaStringaInLista()
                    Select Case itemSelezionatoMenu
                        Case gsMenu_TornaAllaPagina 'Torna alla pagina
                            WebText.Focus()
                            Exit While
                        Case gsMenu_Indietro 'Indietro
                            Exit While
                        Case gsMenu_Documento 'Documento
                            mnuSelSp.sLabel = gsMsg_SelezionaSpazio
                            conta = 0
                            For Each s As String In Elenco_Menu_Internet_IlGazzettino_Documento
                                ReDim Preserve mnuSelSp.stringhe(conta)
                                mnuSelSp.stringhe(conta) = Elenco_Menu_Internet_IlGazzettino_Documento(conta)
                                conta = conta + 1
                            Next
                            mnuSelSp.ShowDialog()
                            If Not mnuSelSp.escape Then
                                Dim sResultSpazio As String = mnuSelSp.sResult
                                Select Case sResultSpazio
                                    ' Before SalvaDoc receives the control, all text is recolored
                                    ' black on white at 12 points, so the content it gets carries
                                    ' those formats instead of the screen scheme. Afterwards the
                                    ' screen colors, font and margin are reapplied whatever the
                                    ' save result, and the caret returns to the start.
                                    Case gsMenu_SalvaDocumento 'Salva documento
                                        Call WebText.SelectAll()
                                        WebText.ForeColor = Color.Black
                                        WebText.BackColor = Color.White
                                        WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                        Call WebText.DeselectAll()
                                        WebText.SelectionStart = 0
                                        ' A successful save shows the file name in the title. A
                                        ' failed or cancelled save leaves only the newspaper name.
                                        If SalvaDoc(WebText, sNomeFileCorrente, bFileModificato, Nothing) Then
                                            Me.Text = CStr(NOME_TESTATA) & " - " & sNomeFileCorrente.ToString
                                        Else
                                            Me.Text = CStr(NOME_TESTATA)
                                        End If
                                        Call WebText.SelectAll()
                                        WebText.ForeColor = giColoreTesto
                                        WebText.BackColor = giColoreSfondo
                                        WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                                        WebText.RightMargin = giAvailableWndWidth
                                        WebText.DeselectAll()
                                        WebText.SelectionStart = 0
                                        Exit While
                                    Case gsMenu_SalvaDocumentoConNome 'Salva documento con nome
                                        Call WebText.SelectAll()
                                        WebText.ForeColor = Color.Black
                                        WebText.BackColor = Color.White
                                        WebText.Font = New Font("Lucida console", 12, FontStyle.Regular)
                                        Call WebText.DeselectAll()
                                        WebText.SelectionStart = 0
                                        ' Same recolor, save and restore sequence as the plain
                                        ' save, but through SalvaDocConNome, which can change
                                        ' sNomeFileCorrente before it is shown in the title.
                                        If SalvaDocConNome(WebText, sNomeFileCorrente, bFileModificato, Nothing) Then
                                            Me.Text = CStr(NOME_TESTATA) & " - " & sNomeFileCorrente.ToString
                                        Else
                                            Me.Text = CStr(NOME_TESTATA)
                                        End If
                                        Call WebText.SelectAll()
                                        WebText.ForeColor = giColoreTesto
                                        WebText.BackColor = giColoreSfondo
                                        WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
                                        WebText.RightMargin = giAvailableWndWidth
                                        WebText.DeselectAll()
                                        WebText.SelectionStart = 0
                                        Exit While
                                    ' Without Exit While, control returns to the top of the menu
                                    ' loop and the main list is shown again.
                                    Case gsMenu_Indietro
                                        'Torna al menu principale
                                    Case Else
                                        Exit While
                                End Select
                            End If
                        Case gsMenu_Modifica 'Modifica
                            mnuSelSp.sLabel = gsMsg_SelezionaSpazio
                            conta = 0
                            For Each s As String In Elenco_Menu_Internet_IlGazzettino_Modifica
                                ReDim Preserve mnuSelSp.stringhe(conta)
                                mnuSelSp.stringhe(conta) = Elenco_Menu_Internet_IlGazzettino_Modifica(conta)
                                conta = conta + 1
                            Next
                            mnuSelSp.ShowDialog()
                            If Not mnuSelSp.escape Then
                                Dim sResultSpazio As String = mnuSelSp.sResult

                                Select Case sResultSpazio
                                    Case gsMenu_InizioSelezione ' "inizio selezione"
                                        ' Only records the caret as the start mark. Nothing is
                                        ' selected until "fine selezione" is chosen.
                                        inizioSelezione = WebText.SelectionStart
                                        Exit While
                                    Case gsMenu_FineSelezione ' "fine selezione"
                                        fineSelezione = WebText.SelectionStart
                                        ' Builds the selection from the start mark with a length
                                        ' equal to the distance between the two marks.
                                        Call WebText.Select(inizioSelezione, fineSelezione - inizioSelezione)
                                        Exit While
                                    Case gsMenu_SelezionaTutto ' "seleziona tutto"
                                        WebText.SelectAll()
                                        Exit While
                                    Case gsMenu_Copia
                                        WebText.Copy()
                                        Exit While
                                    Case gsMenu_Indietro
                                        'Torna al menu principale
                                    Case Else
                                        Exit While
                                End Select
                            End If

                        ' Navigation submenu. Paragraph and page moves call helpers without the
                        ' text box argument, unlike the sentence moves, which receive WebText.
                        Case gsMenu_Vai
                            mnuSelSp.sLabel = gsMsg_SelezionaSpazio
                            conta = 0
                            For Each s As String In Elenco_Menu_Internet_IlGazzettino_Vai
                                ReDim Preserve mnuSelSp.stringhe(conta)
                                mnuSelSp.stringhe(conta) = Elenco_Menu_Internet_IlGazzettino_Vai(conta)
                                conta = conta + 1
                            Next
                            mnuSelSp.ShowDialog()
                            If Not mnuSelSp.escape Then
                                Dim sResultSelezionaSpazio As String = mnuSelSp.sResult
                                Select Case sResultSelezionaSpazio
                                    Case gsMenu_Trova
                                        Call Trova(WebText, stringaRicerca)
                                        Exit While
                                    Case gsMenu_TrovaSuccessivo
                                        Call TrovaSuccessivo(WebText, stringaRicerca)
                                        Exit While
                                    Case gsMenu_FrasePrec
                                        Call VaiAllaFrasePrecedente(WebText)
                                        Exit While
                                    Case gsMenu_FraseSucc
                                        Call VaiAllaFraseSuccessiva(WebText)
                                        Exit While
                                    Case gsMenu_ParagrafoPrec
                                        Call VaiAlParagrafoPrecedente()
                                        Exit While
                                    Case gsMenu_ParagrafoSucc
                                        Call VaiAlParagrafoSuccessivo()
                                        Exit While
                                    Case gsMenu_PaginaPrec
                                        Call VaiAllaPaginaPrecedente()
                                        Exit While
                                    Case gsMenu_PaginaSucc
                                        Call VaiAllaPaginaSuccessiva()
                                        Exit While
                                    Case gsMenu_Indietro
                                        'Torna al menu principale
                                    Case Else
                                        Exit While
                                End Select
                            End If
                        ' Reading submenu. Both range readings stop any current reading and pump
                        ' messages before starting, as F5 does, and they share the auto-read
                        ' fields with UpdatePositionDuringAutoRead.
                        Case gsMenu_Leggi
                            mnuSelSp.sLabel = gsMsg_SelezionaSpazio
                            conta = 0
                            For Each s As String In Elenco_Menu_Internet_IlGazzettino_Leggi
                                ReDim Preserve mnuSelSp.stringhe(conta)
                                mnuSelSp.stringhe(conta) = Elenco_Menu_Internet_IlGazzettino_Leggi(conta)
                                conta = conta + 1
                            Next
                            mnuSelSp.ShowDialog()
                            If Not mnuSelSp.escape Then
                                Dim sResultSpazio As String = mnuSelSp.sResult
                                Select Case sResultSpazio
                                    Case gsMenu_LeggiTestoSel
                                        Call LeggiIlTestoSelezionato(WebText)
                                        Exit While
                                    Case gsMenu_LeggiDaInizioAlCursore
                                        'Leggi dall'inizio dell'articolo fino alla posizione attuale
                                        Call StopAutoRead()
                                        System.Windows.Forms.Application.DoEvents()
                                        System.Windows.Forms.Application.DoEvents()
                                        Call LeggiDallInizioAlCursore(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                        System.Windows.Forms.Application.DoEvents()
                                        Exit While
                                    Case gsMenu_LeggiDaCursoreAllaFine
                                        'Leggi dalla posizione attuale fino alla fine della pagina
                                        Call StopAutoRead()
                                        System.Windows.Forms.Application.DoEvents()
                                        System.Windows.Forms.Application.DoEvents()
                                        Call LeggiDalCursoreAllaFine(Me, WebText, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                        System.Windows.Forms.Application.DoEvents()
                                        Exit While
                                    Case gsMenu_LeggiFraseCorrente
                                        Call LeggiFraseCorrente(WebText)
                                        Exit While
                                    Case gsMenu_Indietro
                                        'Torna al menu principale
                                    Case Else
                                        Exit While
                                End Select
                            End If
                        Case gsMenu_Esci
                            'Finestra->Esci
                            Me.Close()
                            Exit While
                        Case Else
                            Exit While
                    End Select
                End While
        End Select
    End Sub
    ''' <summary>
    ''' Runs after every key in the text. It always refreshes the Braille row. If the selection
    ''' changed, it speaks the new selection. Otherwise it announces by key: start or end of line or
    ''' document for Home/End without Shift, the word for Ctrl+Left/Right, the character at the
    ''' caret for Left/Right, and for any other key the whole row, but only when the caret reached a
    ''' different row.
    ''' </summary>
    Private Sub WebText_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WebText.KeyUp
        Dim numCarPrimoRigo As Integer
        numCarPrimoRigo = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(numCarPrimoRigo)
        Dim testoRigaCorrente As String = ""
        Dim numCarLineaIniziale As Integer = 0
        Dim numCarTestoEvidenziatoInizio As Integer = -1
        Dim numCarTestoEvidenziatoFine As Integer = -1

        Call getCurrentTesto1RowAtScreen(WebText, numCarPrimoRigo, iCurrentVideoLine, testoRigaCorrente, numCarLineaIniziale, numCarTestoEvidenziatoInizio, numCarTestoEvidenziatoFine)
        Call BrailleOutString(testoRigaCorrente, Len(testoRigaCorrente), True, numCarLineaIniziale, numCarTestoEvidenziatoInizio - numCarPrimoRigo, numCarTestoEvidenziatoFine - numCarPrimoRigo)
        sSelectedText = WebText.SelectedText.ToString
        If sSelectedText <> sSelectedTextOld Then
            sSelectedTextOld = sSelectedText
            If sSelectedText <> "" Then Call SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
            If iCurrentVideoLine <> iCurrentVideoLineOld Then iCurrentVideoLineOld = iCurrentVideoLine
        Else
            Select Case e.KeyCode
                Case Keys.Home
                    ' ModifierKeys And Keys.Control is a bitwise test. Any non-zero result
                    ' converts to True, so Ctrl counts as held whatever other modifiers are down.
                    If (ModifierKeys And Keys.Control) Then
                        If (ModifierKeys And Keys.Shift) Then
                        Else
                            Call SayString(gsMsg_InizioDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    Else
                        If (ModifierKeys And Keys.Shift) Then
                        Else
                            Call SayString(gsMsg_InizioRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    End If
                Case Keys.End 'Sposta il cursore alla fine della pagina
                    If (ModifierKeys And Keys.Control) Then
                        If (ModifierKeys And Keys.Shift) Then
                        Else
                            Call SayString(gsMsg_FineDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    Else
                        If (ModifierKeys And Keys.Shift) Then
                        Else
                            Call SayString(gsMsg_FineRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    End If
                Case Keys.Left, Keys.Right
                    If (ModifierKeys And Keys.Control) Then
                        If (ModifierKeys And Keys.Shift) Then
                        Else
                            Dim sCurrentWord As String = GetParolaCorrente(WebText)
                            ' An empty word, for example with the caret on spaces, is not
                            ' announced.
                            Select Case sCurrentWord
                                Case ""
                                Case Else
                                    Call SayString(sCurrentWord, 1)
                                    If iCurrentVideoLine <> iCurrentVideoLineOld Then iCurrentVideoLineOld = iCurrentVideoLine
                            End Select
                        End If
                    Else
                        If (ModifierKeys And Keys.Shift) Then
                            If WebText.SelectionStart < WebText.TextLength Then
                            End If
                        Else
                            ' At the end of the text SelectionStart equals TextLength and indexing
                            ' Text there would throw, so the character is spoken only before the
                            ' end.
                            If WebText.SelectionStart < WebText.TextLength Then
                                Call SayCar(WebText.Text(WebText.SelectionStart))
                                If iCurrentVideoLine <> iCurrentVideoLineOld Then iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If
                Case Else
                    ' Speaks the row only on a row change, so keys that stay on the same row stay
                    ' silent here.
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                        ' A row counts as empty when it is "", a lone CR, a lone LF, or whitespace
                        ' only. Such rows speak the empty-row message instead of nothing.
                        If testoRigaCorrente = "" Or testoRigaCorrente = vbCr Or Trim(testoRigaCorrente) = "" Or testoRigaCorrente = vbLf Then
                            Call SayString(gsMsg_RigaVuota, 1)
                        Else
                            Call SayString(testoRigaCorrente, 1)
                        End If
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Any key combination that includes Alt is reported as handled without reaching the base
    ''' processing, so the form's default Alt handling, such as mnemonics, never acts. Other keys go
    ''' through the normal ProcessCmdKey path.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Dim translated As Boolean
        If (keyData And Keys.Alt) <> 0 Then
            translated = True
        Else
            translated = MyBase.ProcessCmdKey(msg, keyData)
        End If
        Return translated
    End Function
    Private Sub WebText_Enter(sender As Object, e As EventArgs) Handles WebText.Enter
        ' Publishes this text box and form in shared globals while WebText has the focus. Enter
        ' and GotFocus set them, and Leave and LostFocus reset both to Nothing, so code reading
        ' them sees Nothing whenever the text box is not focused.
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
    'Eventi della Riproduzione Automatica
    Public Sub UpdatePositionDuringAutoRead(ByVal iPos As Long, ByVal iLenght As Long)
        If autoReadMode Then
            Dim newPosition As Integer = autoReadStartPosition + CInt(iPos)
            ' Positions past the end of the text are ignored, but the end-of-reading check below
            ' still runs.
            If newPosition < WebText.Text.Length Then
                WebText.SelectionStart = newPosition

                If gbAutoReadModeKaraoke Then
                    Try
                        Dim endPos As Integer = newPosition + 1
                        ' Scans forward from one character after the caret until a whitespace
                        ' character or the end of the text. For "casa nuova" with the caret on
                        ' 'c', endPos stops at the space and the selection covers the 4 letters.
                        While endPos < WebText.Text.Length
                            If Char.IsWhiteSpace(WebText.Text.Substring(endPos, 1)) Then
                                Exit While
                            End If
                            endPos = endPos + 1
                        End While
                        ' Errors while building the karaoke selection are swallowed, so the caret
                        ' placement already made stays in effect.
                        WebText.Select(newPosition, endPos - newPosition)
                    Catch ex As Exception
                    End Try
                End If
                iCurrentVideoLine = WebText.GetLineFromCharIndex(newPosition)
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine
                    ' GetFirstCharIndexOfCurrentLine works from the caret, which was just moved to
                    ' newPosition, so the row sent to Braille is the one being read.
                    If useBraille Then
                        Dim numCarPrimoRigo As Integer
                        numCarPrimoRigo = WebText.GetFirstCharIndexOfCurrentLine
                        Dim testoRigaCorrente As String = ""
                        Dim numCarLineaIniziale As Integer = 0
                        Dim numCarTestoEvidenziatoInizio As Integer = -1
                        Dim numCarTestoEvidenziatoFine As Integer = -1

                        Call getCurrentTesto1RowAtScreen(WebText, numCarPrimoRigo, iCurrentVideoLine, testoRigaCorrente, numCarLineaIniziale, numCarTestoEvidenziatoInizio, numCarTestoEvidenziatoFine)
                        ' Lets queued messages run before the Braille output is sent.
                        System.Windows.Forms.Application.DoEvents()
                        Call BrailleOutString(testoRigaCorrente, Len(testoRigaCorrente), True, numCarLineaIniziale, numCarTestoEvidenziatoInizio - numCarPrimoRigo, numCarTestoEvidenziatoFine - numCarPrimoRigo)
                    End If
                End If
            End If
            If CInt(iPos) + CInt(iLenght) >= autoReadEndPosition Then
                ' Keeps the interface responsive while polling the synthesizer in 1-unit waits.
                ' StopAutoRead runs only after WaitUntilDone reports completion, so the last word
                ' is not cut off.
                Do
                    Application.DoEvents()
                Loop Until sintesi.WaitUntilDone(1)
                Call StopAutoRead()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears the auto-read flag, which makes UpdatePositionDuringAutoRead inert. It stops speech
    ''' whenever speech is enabled, even if no auto reading was active, which is why the Control key
    ''' uses it to silence any speech.
    ''' </summary>
    Public Sub StopAutoRead()
        If autoReadMode Then
            autoReadMode = False
        End If
        If useSpeech Then
            Call StopSpeech()
        End If
    End Sub
    'Gestione della roba
    Private Sub AddStringToArrayIfNotPresent(ByVal s As String, ByRef stringArray() As String)
        Dim iStringArraySize As Integer = 0

        If Not stringArray Is Nothing Then
            For idx As Integer = 0 To stringArray.Count - 1
                If String.Compare(stringArray(idx), s, True) = 0 Then
                    'La stringa esiste nell'array
                    Exit Sub
                End If
            Next
            'Se sono qui non la ho trovata quindi devo aggiungerla in coda all'array
            iStringArraySize = stringArray.Count()
        Else
            'L'array non esiste ancora
            iStringArraySize = 0
        End If
        'Ridimensiono e aggiungo la stringa all'array
        ReDim Preserve stringArray(iStringArraySize)
        stringArray(iStringArraySize) = s
    End Sub
    ''' <summary>
    ''' ArrayList version. Contains uses Equals, so unlike the array version, string matching here
    ''' is case-sensitive. A Nothing list is replaced by a new list holding s, and ByRef passes that
    ''' new list back to the caller.
    ''' </summary>
    Private Sub AddStringToArrayListIfNotPresent(ByVal s As String, ByRef stringArray As ArrayList)
        If stringArray Is Nothing Then
            stringArray = New ArrayList()
            stringArray.Add(s)
            Exit Sub
        End If
        If Not stringArray.Contains(s) Then
            stringArray.Add(s)
        End If
    End Sub
    ''' <summary>
    ''' Appends the article at the end, growing the array by one slot. A Nothing array becomes a
    ''' one-item array, so ByRef is needed for the field to receive it.
    ''' </summary>
    Private Sub AddArticleToSection(ByVal a As ARTICOLO_GIORNALE_CGR, ByRef sectionArticles() As ARTICOLO_GIORNALE_CGR)
        Dim iSectionArticlesSize As Integer = 0
        If Not sectionArticles Is Nothing Then
            iSectionArticlesSize = sectionArticles.Count()
        Else
            iSectionArticlesSize = 0
        End If
        ReDim Preserve sectionArticles(iSectionArticlesSize)
        sectionArticles(iSectionArticlesSize) = a
    End Sub
    ''' <summary>
    ''' Builds an article and files it under the edition named by sEdizione, compared in upper case.
    ''' An edition outside the eight known names is dropped without notice. Any failure, such as a
    ''' bad date, propagates to the caller, and GetArticlesFromEdizione swallows it, so the article
    ''' is lost.
    ''' </summary>
    Private Sub AddArticolo(ByVal stestata As String, ByVal sDataInformatica As String, ByVal sEdizione As String,
                            ByVal sSezione As String, ByVal sOcchiello As String, ByVal sTitolo As String,
                            ByVal sSottotitolo As String, ByVal sTesto As String)
        Dim oArticolo As ARTICOLO_GIORNALE_CGR = New ARTICOLO_GIORNALE_CGR()
        oArticolo.Testata = stestata
        ' The date string is read as year, month and day from characters 0–3, 4–5 and 6–7, with
        ' implicit string-to-integer conversion. A string shorter than 8 characters or with
        ' non-digits throws.
        oArticolo.DataGiornale = New DateTime(sDataInformatica.Substring(0, 4), sDataInformatica.Substring(4, 2), sDataInformatica.Substring(6, 2))
        oArticolo.Sezione = sSezione
        oArticolo.Occhiello = sOcchiello
        oArticolo.Titolo = sTitolo
        oArticolo.SottoTitolo = sSottotitolo
        oArticolo.Testo = sTesto
        Select Case sEdizione.ToUpper()
            Case "NAZIONALE"
                AddArticleToSection(oArticolo, NAZIONALE_Articles)
            Case "AVELLINO"
                AddArticleToSection(oArticolo, AVELLINO_Articles)
            Case "BENEVENTO"
                AddArticleToSection(oArticolo, BENEVENTO_Articles)
            Case "CASERTA"
                AddArticleToSection(oArticolo, CASERTA_Articles)
            Case "CIRC_NORD"
                AddArticleToSection(oArticolo, CIRC_NORD_Articles)
            Case "CIRC_SU2"
                AddArticleToSection(oArticolo, CIRC_SU2_Articles)
            Case "CITY"
                AddArticleToSection(oArticolo, CITY_Articles)
            Case "SALERNO"
                AddArticleToSection(oArticolo, SALERNO_Articles)
        End Select
    End Sub
    ''' <summary>
    ''' Reads every page folder under CARTELLA_MATTINO\date\edition. Each folder's titles.xml gives
    ''' the page's edition and number, which map to a section through the section lists, so those
    ''' lists must already be loaded. Each "Articolo" row links to an article XML in the same
    ''' folder, and each readable article with text is added. It returns False when the edition
    ''' folder is missing, or after showing the error when anything outside the per-article reads
    ''' throws, for example a page folder without titles.xml.
    ''' </summary>
    Private Function GetArticlesFromEdizione(ByVal sDataInformatica As String, ByVal sEdizione As String) As Boolean
        Dim sWallWriterCompleteFileName As String = ""
        Dim oMsg As Messaggio = New Messaggio()
        Try
            Dim sEdizioneCorrenteCompletePathName As String = CARTELLA_MATTINO & "\" & sDataInformatica & "\" & sEdizione
            If System.IO.Directory.Exists(sEdizioneCorrenteCompletePathName) Then
                For Each direct As String In FileIO.FileSystem.GetDirectories(sEdizioneCorrenteCompletePathName, FileIO.SearchOption.SearchTopLevelOnly, "*.*")
                    If System.IO.Directory.Exists(direct) Then
                        Dim ds As DataSet = New DataSet
                        ds.DataSetName = "SECTIONS"
                        Dim sFontiArticoliXmlCompleteFileName As String = System.IO.Path.Combine(direct, "titles.xml")
                        ' FileMode.Open throws when titles.xml is missing. That exception reaches
                        ' the outer Catch and ends the whole edition with False rather than
                        ' skipping the page.
                        Dim oFileFontiArticoliXmlStream As System.IO.FileStream = New System.IO.FileStream(sFontiArticoliXmlCompleteFileName, IO.FileMode.Open)
                        Dim OFileXmlTextReader As System.Xml.XmlTextReader = New System.Xml.XmlTextReader(oFileFontiArticoliXmlStream)
                        ' With no resolver, external DTDs and entities referenced by the XML are
                        ' not fetched.
                        OFileXmlTextReader.XmlResolver = Nothing
                        ds.ReadXml(OFileXmlTextReader)
                        OFileXmlTextReader.Close()
                        If ds.Tables.Contains("Page") Then
                            If ds.Tables("Page").Rows.Count > 0 Then
                                If ds.Tables("Page").Columns.Count > 0 Then
                                    If ds.Tables("Page").Columns.Contains("Edition") Then
                                        If Not ds.Tables("Page").Rows(0).Item("Edition") Is DBNull.Value Then
                                            Dim sEdition As String = ds.Tables("Page").Rows(0).Item("Edition")
                                            ' The page number is kept as a string and matched as a
                                            ' string against the page lists, so "5" and "05" do
                                            ' not match.
                                            Dim sPageNumber As String = ds.Tables("Page").Rows(0).Item("Number")
                                            Dim sSectionName As String = ""
                                            ' The section list is chosen by the Edition value
                                            ' inside titles.xml, while the article is filed under
                                            ' the sEdizione argument. A page whose number is in no
                                            ' section gets sSectionName "", so its articles are
                                            ' filed under an empty section that the section menu
                                            ' never lists.
                                            Select Case sEdition.ToUpper()
                                                Case "NAZIONALE"
                                                    sSectionName = GetSezioneFromEdizioneAndPageNumber(NAZIONALE_Sections, sPageNumber)
                                                Case "AVELLINO"
                                                    sSectionName = GetSezioneFromEdizioneAndPageNumber(AVELLINO_Sections, sPageNumber)
                                                Case "BENEVENTO"
                                                    sSectionName = GetSezioneFromEdizioneAndPageNumber(BENEVENTO_Sections, sPageNumber)
                                                Case "CASERTA"
                                                    sSectionName = GetSezioneFromEdizioneAndPageNumber(CASERTA_Sections, sPageNumber)
                                                Case "CIRC_NORD"
                                                    sSectionName = GetSezioneFromEdizioneAndPageNumber(CIRC_NORD_Sections, sPageNumber)
                                                Case "CIRC_SU2"
                                                    sSectionName = GetSezioneFromEdizioneAndPageNumber(CIRC_SU2_Sections, sPageNumber)
                                                Case "CITY"
                                                    sSectionName = GetSezioneFromEdizioneAndPageNumber(CITY_Sections, sPageNumber)
                                                Case "SALERNO"
                                                    sSectionName = GetSezioneFromEdizioneAndPageNumber(SALERNO_Sections, sPageNumber)
                                            End Select

                                            If ds.Tables.Contains("Lista") Then
                                                If ds.Tables("Lista").Rows.Count > 0 Then
                                                    ' Rows are processed in file order, so within a page
                                                    ' the articles keep the order of the Lista table.
                                                    For idx = 0 To ds.Tables("Lista").Rows.Count - 1
                                                        If ds.Tables("Lista").Columns.Count > 0 Then
                                                            If ds.Tables("Lista").Columns.Contains("Titolo") Then
                                                                If Not ds.Tables("Lista").Rows(idx).Item("Titolo") Is DBNull.Value Then
                                                                    Dim sTitle As String = ds.Tables("Lista").Rows(idx).Item("Titolo")
                                                                    If ds.Tables("Lista").Columns.Contains("Tipo") Then
                                                                        If Not ds.Tables("Lista").Rows(idx).Item("Tipo") Is DBNull.Value Then
                                                                            If CStr(ds.Tables("Lista").Rows(idx).Item("Tipo")) = "Articolo" Then
                                                                                If ds.Tables("Lista").Columns.Contains("Link") Then
                                                                                    If Not ds.Tables("Lista").Rows(idx).Item("Link") Is DBNull.Value Then
                                                                                        Dim sFileXml As String = ds.Tables("Lista").Rows(idx).Item("Link")
                                                                                        Dim dsArticolo As DataSet = New DataSet
                                                                                        dsArticolo.DataSetName = "SECTIONS"
                                                                                        ' An article file that is missing or unreadable
                                                                                        ' skips only that row through Continue For. The
                                                                                        ' remaining rows of the page are still processed.
                                                                                        Try
                                                                                            Dim sTitlesXmlCompleteFileName As String = System.IO.Path.Combine(direct, sFileXml)
                                                                                            Dim oFileTitlesXmlStream As System.IO.FileStream = New System.IO.FileStream(sTitlesXmlCompleteFileName, IO.FileMode.Open)
                                                                                            Dim OFileXmlTitlesTextReader As System.Xml.XmlTextReader = New System.Xml.XmlTextReader(oFileTitlesXmlStream)
                                                                                            OFileXmlTitlesTextReader.XmlResolver = Nothing
                                                                                            dsArticolo.ReadXml(OFileXmlTitlesTextReader)
                                                                                            OFileXmlTitlesTextReader.Close()
                                                                                        Catch ex As Exception
                                                                                            'Do not bother
                                                                                            Continue For
                                                                                        End Try
                                                                                        If dsArticolo.Tables.Contains("Articolo") Then
                                                                                            If dsArticolo.Tables("Articolo").Rows.Count > 0 Then
                                                                                                If dsArticolo.Tables("Articolo").Columns.Count > 0 Then
                                                                                                    If dsArticolo.Tables("Articolo").Columns.Contains("Testo") Then
                                                                                                        If Not dsArticolo.Tables("Articolo").Rows(0).Item("Testo") Is DBNull.Value Then
                                                                                                            Dim sText As String = dsArticolo.Tables("Articolo").Rows(0).Item("Testo")

                                                                                                            ' Each text field goes through ConvertOldWords and
                                                                                                            ' then ConvertHtmlTags, always in that order, as the
                                                                                                            ' optional fields below do too.
                                                                                                            sTitle = ConvertOldWords(sTitle)
                                                                                                            sTitle = ConvertHtmlTags(sTitle)

                                                                                                            sText = ConvertOldWords(sText)
                                                                                                            sText = ConvertHtmlTags(sText)

                                                                                                            Dim sEPS As String = ""
                                                                                                            If dsArticolo.Tables("Articolo").Columns.Contains("Occhiello") Then
                                                                                                                If Not dsArticolo.Tables("Articolo").Rows(0).Item("Occhiello") Is DBNull.Value Then
                                                                                                                    sEPS = dsArticolo.Tables("Articolo").Rows(0).Item("Occhiello")
                                                                                                                    sEPS = ConvertOldWords(sEPS)
                                                                                                                    sEPS = ConvertHtmlTags(sEPS)
                                                                                                                End If
                                                                                                            End If

                                                                                                            Dim sSUT As String = ""
                                                                                                            If dsArticolo.Tables("Articolo").Columns.Contains("Sottotitolo") Then
                                                                                                                If Not dsArticolo.Tables("Articolo").Rows(0).Item("Sottotitolo") Is DBNull.Value Then
                                                                                                                    sSUT = dsArticolo.Tables("Articolo").Rows(0).Item("Sottotitolo")
                                                                                                                    sSUT = ConvertOldWords(sSUT)
                                                                                                                    sSUT = ConvertHtmlTags(sSUT)
                                                                                                                End If
                                                                                                            End If
                                                                                                            'Gestire pagine meteo
                                                                                                            If sSectionName.ToLower() = "meteo" Then
                                                                                                                sSectionName = "OROSCOPO"
                                                                                                            End If
                                                                                                            ' An AddArticolo failure drops just this article.
                                                                                                            Try
                                                                                                                AddArticolo(NOME_TESTATA, sDataInformatica, sEdizione, sSectionName, sEPS, sTitle, sSUT, sText)
                                                                                                            Catch ex As Exception
                                                                                                            End Try
                                                                                                        End If
                                                                                                    Else
                                                                                                        'Non esiste il tag Testo quindi sarà una copertina 
                                                                                                        'che non ha testo web
                                                                                                        If sSectionName.ToLower() = "copertina" Then
                                                                                                            Dim sText As String = ""
                                                                                                            sTitle = ConvertOldWords(sTitle)
                                                                                                            sTitle = ConvertHtmlTags(sTitle)
                                                                                                            Dim sEPS As String = ""
                                                                                                            If dsArticolo.Tables("Articolo").Columns.Contains("Occhiello") Then
                                                                                                                If Not dsArticolo.Tables("Articolo").Rows(0).Item("Occhiello") Is DBNull.Value Then
                                                                                                                    sEPS = dsArticolo.Tables("Articolo").Rows(0).Item("Occhiello")
                                                                                                                    sEPS = ConvertOldWords(sEPS)
                                                                                                                    sEPS = ConvertHtmlTags(sEPS)
                                                                                                                End If
                                                                                                            End If
                                                                                                            Dim sSUT As String = ""
                                                                                                            If dsArticolo.Tables("Articolo").Columns.Contains("Sottotitolo") Then
                                                                                                                If Not dsArticolo.Tables("Articolo").Rows(0).Item("Sottotitolo") Is DBNull.Value Then
                                                                                                                    sSUT = dsArticolo.Tables("Articolo").Rows(0).Item("Sottotitolo")
                                                                                                                    sSUT = ConvertOldWords(sSUT)
                                                                                                                    sSUT = ConvertHtmlTags(sSUT)
                                                                                                                End If
                                                                                                            End If
                                                                                                            Try
                                                                                                                AddArticolo(NOME_TESTATA, sDataInformatica, sEdizione, sSectionName, sEPS, sTitle, sSUT, sText)
                                                                                                            Catch ex As Exception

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
            Else
                Return False
            End If

            Return True
        Catch ex As Exception
            oMsg.sLabel = gsMsg_ErroreSpazio & ex.Message
            oMsg.ShowDialog()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Probes the server for one archive per day, from today back through the nine previous days.
    ''' Each date found is appended to two parallel arrays, newest first: the raw date string and a
    ''' readable label, with today marked by the gsOggiSpazio prefix. GestisciMattino indexes the
    ''' raw array with the position chosen in the label list, so both arrays must stay
    ''' index-aligned. If nothing is found the arrays keep the caller's Nothing, and any exception
    ''' resets both to Nothing.
    ''' </summary>
    Private Sub GetNomiFileGiornaliSulSitoFTP(ByVal sSiglaGiornale As String, ByRef sElencoNomiGiornaliSuFtp() As String, ByRef sElencoNomiGiornaliSuFtpFormatoUserFriendly() As String)
        Try
            Dim mostraStessoGiorno As Boolean = True
            Dim iniz As DateTime = DateTime.Now
            Dim fine As DateTime = iniz
            Dim sDataInformatica As String = ""
            Dim sNomeGiornoUserFriendly As String = ""
            Dim sFileNameOnFtp As String = ""
            Dim appo As String = ""
            Dim iNumGiorniDaVisualizzare As Integer = 0
            Dim iContaGiorni As Integer = 0
            ' The counter reaches this value after the tenth probe, so ten days are checked in
            ' total.
            Const MaxGiorniRitornatiDaFtp = 10

            While mostraStessoGiorno
                sDataInformatica = GetDataInformatica(iniz)
                Log(sDataInformatica)
                ' iniz equals fine only on the first pass, before the first AddDays(-1), so only
                ' today's entry gets the "today" prefix.
                If iniz = fine Then
                    sNomeGiornoUserFriendly = gsOggiSpazio & iniz.Day & " " & GetNomeMese(iniz.Month) & " " & iniz.Year
                Else
                    sNomeGiornoUserFriendly = iniz.Day & " " & GetNomeMese(iniz.Month) & " " & iniz.Year
                End If
                sFileNameOnFtp = ServerIP & sSiglaGiornale & sDataInformatica & ".tar.gz"
                Log(sFileNameOnFtp)
                If CheckIfFtpFileExists(sFileNameOnFtp, "<FTP_USER>", "<FTP_PASSWORD>") Then
                    Log("Ftp File " & sFileNameOnFtp & "exists")
                    AddStringToArrayIfNotPresent(sDataInformatica, sElencoNomiGiornaliSuFtp)
                    AddStringToArrayIfNotPresent(sNomeGiornoUserFriendly, sElencoNomiGiornaliSuFtpFormatoUserFriendly)
                Else
                    Log("Ftp File " & sFileNameOnFtp & "doesn't exists")
                End If
                iniz = iniz.AddDays(-1)
                iContaGiorni = iContaGiorni + 1
                If iContaGiorni = MaxGiorniRitornatiDaFtp Then
                    mostraStessoGiorno = False
                End If
            End While
        Catch ex As Exception
            sElencoNomiGiornaliSuFtp = Nothing
            sElencoNomiGiornaliSuFtpFormatoUserFriendly = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Four nested choice loops: date, edition, section, article. Escaping a list returns to the
    ''' list one level up, and escaping the date list closes the form. Each list reopens on the item
    ''' chosen last through iElemToSelect. Downloaded and unpacked files are reused when already
    ''' present. Failures in downloading, extracting or reading articles show a message, remove the
    ''' file involved and close the form. Failures in decompression or in extracting pagine.xml show
    ''' a message and leave without closing.
    ''' </summary>
    Private Sub GestisciMattino()
        'Summary:
        '   It should download and decompress files
        '..Selecting date
        '..Selectin edition
        '..Getting articles xmls
        '   Finally it should delete the .tar file
        '   Maybe we can avoid gz deletion to avoid double downloading

        Dim oMsg As Messaggio = New Messaggio()
        Dim oSiNo As SiNo = New SiNo()
        Dim oMsg2 As Messaggio = New Messaggio()

        Dim sDataInformatica As String = ""
        Dim sLocalPath As String = ""
        Dim sFileGz As String = ""
        Dim sFileTar As String = ""

        Try
            'Downloading & Decampressing file
            WebText.Text = gsVerificaGiornaliDisponibiliAttendere
            Call UpdateFirstRowOnBS()
            System.Windows.Forms.Application.DoEvents()
            Dim saDateNamesOnFtp As String() = Nothing
            Dim saDateNamesoNFtpFriendlyNames As String() = Nothing
            Call GetNomiFileGiornaliSulSitoFTP(SIGLA_GIORNALE, saDateNamesOnFtp, saDateNamesoNFtpFriendlyNames)
            ' Nothing means either that no issue exists in the last ten days or that the probe
            ' threw.
            If saDateNamesOnFtp Is Nothing Then
                Log("sElencoNomiGiornaliSuFtp nothing")
                oMsg.sLabel = gsNessunGiornaleDisponibile
                oMsg.ShowDialog()
                Exit Sub
            End If
            Log("sElencoNomiGiornaliSuFtp ok")
            Dim selectStringList As SelezionaStringaInLista = New SelezionaStringaInLista()
            selectStringList.sLabel = gsSelezionaGiornale
            Dim conta As Integer = 0
            ' The labels, not the raw dates, are offered to the user. The chosen index is reused
            ' on saDateNamesOnFtp.
            For Each s As String In saDateNamesoNFtpFriendlyNames
                ReDim Preserve selectStringList.stringhe(conta)
                selectStringList.stringhe(conta) = saDateNamesoNFtpFriendlyNames(conta)
                conta = conta + 1
            Next
            Dim selectedItem As Integer = -1

            While True
                If Not selectedItem = -1 Then
                    selectStringList.iElemToSelect = selectedItem
                End If
                Windows.Forms.Application.DoEvents()
                selectStringList.ShowDialog()
                If selectStringList.escape Then
                    Me.Close()
                    Exit Sub
                End If
                Dim sResult As String = selectStringList.sResult
                selectedItem = selectStringList.iResult
                'Compute Paths and filenames
                sDataInformatica = saDateNamesOnFtp(selectedItem)
                ' The compressed archive is cached in CARTELLA_MATTINO and downloaded only when
                ' absent. After a failed download, any partial file is deleted so a later run does
                ' not take it for a complete copy.
                sFileGz = CARTELLA_MATTINO & "\" & SIGLA_GIORNALE & saDateNamesOnFtp(selectedItem) & ".tar.gz"
                If Not System.IO.File.Exists(sFileGz) Then
                    WebText.Text = gsScaricamentoGiornaleAttendere
                    Call UpdateFirstRowOnBS()
                    System.Windows.Forms.Application.DoEvents()
                    If Not DownloadFileFtpByIpAndCredentials(sFileGz, ServerIP & SIGLA_GIORNALE & saDateNamesOnFtp(selectedItem) & ".tar.gz", ServerIP, "<FTP_USER>", "<FTP_PASSWORD>") Then
                        oMsg.sLabel = gsMsg_ErroreRich
                        oMsg.ShowDialog()
                        Try
                            If System.IO.File.Exists(sFileGz) Then
                                System.IO.File.Delete(sFileGz)
                            End If
                        Catch ex As Exception
                        End Try
                        Me.Close()
                        Exit Sub
                    End If
                End If

                ' The .tar is expected next to the .tar.gz, and decompression runs only when it is
                ' absent.
                sFileTar = CARTELLA_MATTINO & "\" & SIGLA_GIORNALE & saDateNamesOnFtp(selectedItem) & ".tar"
                If Not System.IO.File.Exists(sFileTar) Then
                    Try
                        WebText.Text = gsEstrazioneSpazio & gsMsg_VirgolaSpazioAttendere
                        Call UpdateFirstRowOnBS()
                        System.Windows.Forms.Application.DoEvents()
                        If Not DecompressFileGZ(New System.IO.FileInfo(sFileGz)) Then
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
                'Edition selection
                Dim sEdition As String = ""
                Dim selectEdition As SelezionaStringaInLista = New SelezionaStringaInLista()
                selectEdition.sLabel = gsSelezionaArea
                conta = 0
                For Each s As String In EDIZIONI_MATTINO
                    ReDim Preserve selectEdition.stringhe(conta)
                    selectEdition.stringhe(conta) = EDIZIONI_MATTINO(conta)
                    conta = conta + 1
                Next
                Dim selectedEdition As Integer = -1
                While True
                    If Not selectedEdition = -1 Then
                        selectEdition.iElemToSelect = selectedEdition
                    End If
                    Windows.Forms.Application.DoEvents()
                    selectEdition.ShowDialog()
                    If selectEdition.escape Then
                        Exit While
                    End If
                    sEdition = selectEdition.sResult
                    selectedEdition = selectEdition.iResult
                    ' Replaces the chosen display name with the folder name at the same index. For
                    ' example, "Caserta" becomes "CASERTA". The comparison ignores case.
                    For idxEdition As Integer = 0 To EDIZIONI_MATTINO.Count - 1
                        If sEdition.ToLower() = EDIZIONI_MATTINO(idxEdition).ToLower() Then
                            sEdition = EDIZIONI_MATTINO_NOMI_CARTELLE(idxEdition)
                        End If
                    Next
                    WebText.Text = gsEstrazioneSpazio & gsMsg_VirgolaSpazioAttendere
                    Call UpdateFirstRowOnBS()
                    System.Windows.Forms.Application.DoEvents()
                    ' Extracts the files of the chosen edition from the tar. On failure the tar is
                    ' deleted, so the next run decompresses it again.
                    If Not ExtractAllFilesFromFolder(sFileTar, sEdition) Then
                        oMsg.sLabel = gsErroreEstrazione
                        oMsg.ShowDialog()
                        Try
                            If System.IO.File.Exists(sFileTar) Then
                                System.IO.File.Delete(sFileTar)
                            End If
                        Catch ex As Exception
                        End Try
                        Me.Close()
                        Exit Sub
                    End If

                    ' pagine.xml is looked for in the Website folder under the date. It is
                    ' extracted from the tar only when missing, and then parsed into the section
                    ' lists that the section menu and the article mapping use.
                    Dim sWallWriterCompleteFileName As String = CARTELLA_MATTINO & "\" & saDateNamesOnFtp(selectedItem) & "\Website\pagine.xml"
                    If Not System.IO.File.Exists(sWallWriterCompleteFileName) Then
                        Try
                            If Not Tar.ExtractFileFromTarFile(sFileTar, "pagine.xml") Then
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
                    'maybe pages.xml is stored in Website folder, maybe
                    Call GetSectionsAndPagesFromPagineXMLFile(sWallWriterCompleteFileName)

                    'Section selection
                    Dim sSection As String = ""
                    Dim selectSection As SelezionaStringaInLista = New SelezionaStringaInLista()
                    selectSection.sLabel = gsSelezionaSezione
                    conta = 0

                    ' Section names are listed in the order of their first appearance in
                    ' pagine.xml. An edition name that matches no case leaves the list empty.
                    Select Case sEdition.ToUpper()
                        Case "NAZIONALE"
                            For Each oSez As SEZIONE_GIORNALE_CGR In NAZIONALE_Sections
                                ReDim Preserve selectSection.stringhe(conta)
                                selectSection.stringhe(conta) = CType(NAZIONALE_Sections(conta), SEZIONE_GIORNALE_CGR).nomeSezione
                                conta = conta + 1
                            Next
                        Case "AVELLINO"
                            For Each oSez As SEZIONE_GIORNALE_CGR In AVELLINO_Sections
                                ReDim Preserve selectSection.stringhe(conta)
                                selectSection.stringhe(conta) = CType(AVELLINO_Sections(conta), SEZIONE_GIORNALE_CGR).nomeSezione
                                conta = conta + 1
                            Next
                        Case "BENEVENTO"
                            For Each oSez As SEZIONE_GIORNALE_CGR In BENEVENTO_Sections
                                ReDim Preserve selectSection.stringhe(conta)
                                selectSection.stringhe(conta) = CType(BENEVENTO_Sections(conta), SEZIONE_GIORNALE_CGR).nomeSezione
                                conta = conta + 1
                            Next
                        Case "CASERTA"
                            For Each oSez As SEZIONE_GIORNALE_CGR In CASERTA_Sections
                                ReDim Preserve selectSection.stringhe(conta)
                                selectSection.stringhe(conta) = CType(CASERTA_Sections(conta), SEZIONE_GIORNALE_CGR).nomeSezione
                                conta = conta + 1
                            Next
                        Case "CIRC_NORD"
                            For Each oSez As SEZIONE_GIORNALE_CGR In CIRC_NORD_Sections
                                ReDim Preserve selectSection.stringhe(conta)
                                selectSection.stringhe(conta) = CType(CIRC_NORD_Sections(conta), SEZIONE_GIORNALE_CGR).nomeSezione
                                conta = conta + 1
                            Next
                        Case "CIRC_SU2"
                            For Each oSez As SEZIONE_GIORNALE_CGR In CIRC_SU2_Sections
                                ReDim Preserve selectSection.stringhe(conta)
                                selectSection.stringhe(conta) = CType(CIRC_SU2_Sections(conta), SEZIONE_GIORNALE_CGR).nomeSezione
                                conta = conta + 1
                            Next
                        Case "CITY"
                            For Each oSez As SEZIONE_GIORNALE_CGR In CITY_Sections
                                ReDim Preserve selectSection.stringhe(conta)
                                selectSection.stringhe(conta) = CType(CITY_Sections(conta), SEZIONE_GIORNALE_CGR).nomeSezione
                                conta = conta + 1
                            Next
                        Case "SALERNO"
                            For Each oSez As SEZIONE_GIORNALE_CGR In SALERNO_Sections
                                ReDim Preserve selectSection.stringhe(conta)
                                selectSection.stringhe(conta) = CType(SALERNO_Sections(conta), SEZIONE_GIORNALE_CGR).nomeSezione
                                conta = conta + 1
                            Next
                    End Select
                    Dim selectedSection As Integer = -1
                    While True
                        If Not selectedSection = -1 Then
                            selectSection.iElemToSelect = selectedSection
                        End If
                        Windows.Forms.Application.DoEvents()
                        selectSection.ShowDialog()
                        If selectSection.escape Then
                            Exit While
                        End If
                        sSection = selectSection.sResult
                        selectedSection = selectSection.iResult

                        'Retrieving of articles from edition
                        NAZIONALE_Articles = Nothing
                        AVELLINO_Articles = Nothing
                        BENEVENTO_Articles = Nothing
                        CASERTA_Articles = Nothing
                        CIRC_NORD_Articles = Nothing
                        CIRC_SU2_Articles = Nothing
                        CITY_Articles = Nothing
                        SALERNO_Articles = Nothing

                        If Not GetArticlesFromEdizione(sDataInformatica, sEdition) Then
                            oMsg.sLabel = gsErroreElaborazioneDati
                            oMsg.ShowDialog()
                            Try
                                If System.IO.File.Exists(sFileTar) Then
                                    System.IO.File.Delete(sFileTar)
                                End If
                            Catch ex As Exception
                            End Try
                            Me.Close()
                            Exit Sub
                        End If
                        ' Maps each position in the article menu to the index of that article in
                        ' the edition array. For example, articles [A sport, B cronaca, C sport]
                        ' with section "sport" list A and C and give idxOfArticle = {0, 2}, so the
                        ' second menu item opens C. contaList counts every article, and conta
                        ' counts only the listed ones.
                        Dim idxOfArticle As Integer()
                        idxOfArticle = Nothing
                        'Article selection
                        Dim selectArticle As SelezionaStringaInLista = New SelezionaStringaInLista()
                        selectArticle.sLabel = gsSelezionaArticolo
                        conta = 0
                        Dim contaList As Integer = 0
                        Select Case sEdition.ToUpper()
                            Case "NAZIONALE"
                                ' If(…, New …{}) turns a Nothing array into an empty one, so For
                                ' Each does not fail when the edition has no articles.
                                For Each oArt As ARTICOLO_GIORNALE_CGR In If(NAZIONALE_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If oArt.Sezione.ToLower() = sSection.ToLower() Then
                                        ReDim Preserve selectArticle.stringhe(conta)
                                        selectArticle.stringhe(conta) = oArt.Titolo
                                        ReDim Preserve idxOfArticle(conta)
                                        idxOfArticle(conta) = contaList
                                        conta = conta + 1
                                    End If
                                    contaList = contaList + 1
                                Next
                            Case "AVELLINO"
                                For Each oArt As ARTICOLO_GIORNALE_CGR In If(AVELLINO_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If oArt.Sezione.ToLower() = sSection.ToLower() Then
                                        ReDim Preserve selectArticle.stringhe(conta)
                                        selectArticle.stringhe(conta) = oArt.Titolo
                                        ReDim Preserve idxOfArticle(conta)
                                        idxOfArticle(conta) = contaList
                                        conta = conta + 1
                                    End If
                                    contaList = contaList + 1
                                Next
                            Case "BENEVENTO"
                                For Each oArt As ARTICOLO_GIORNALE_CGR In If(BENEVENTO_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If oArt.Sezione.ToLower() = sSection.ToLower() Then
                                        ReDim Preserve selectArticle.stringhe(conta)
                                        selectArticle.stringhe(conta) = oArt.Titolo
                                        ReDim Preserve idxOfArticle(conta)
                                        idxOfArticle(conta) = contaList
                                        conta = conta + 1
                                    End If
                                    contaList = contaList + 1
                                Next
                            Case "CASERTA"
                                For Each oArt As ARTICOLO_GIORNALE_CGR In If(CASERTA_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If oArt.Sezione.ToLower() = sSection.ToLower() Then
                                        ReDim Preserve selectArticle.stringhe(conta)
                                        selectArticle.stringhe(conta) = oArt.Titolo
                                        ReDim Preserve idxOfArticle(conta)
                                        idxOfArticle(conta) = contaList
                                        conta = conta + 1
                                    End If
                                    contaList = contaList + 1
                                Next
                            Case "CIRC_NORD"
                                For Each oArt As ARTICOLO_GIORNALE_CGR In If(CIRC_NORD_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If oArt.Sezione.ToLower() = sSection.ToLower() Then
                                        ReDim Preserve selectArticle.stringhe(conta)
                                        selectArticle.stringhe(conta) = oArt.Titolo
                                        ReDim Preserve idxOfArticle(conta)
                                        idxOfArticle(conta) = contaList
                                        conta = conta + 1
                                    End If
                                    contaList = contaList + 1
                                Next
                            Case "CIRC_SU2"
                                For Each oArt As ARTICOLO_GIORNALE_CGR In If(CIRC_SU2_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If oArt.Sezione.ToLower() = sSection.ToLower() Then
                                        ReDim Preserve selectArticle.stringhe(conta)
                                        selectArticle.stringhe(conta) = oArt.Titolo
                                        ReDim Preserve idxOfArticle(conta)
                                        idxOfArticle(conta) = contaList
                                        conta = conta + 1
                                    End If
                                    contaList = contaList + 1
                                Next
                            Case "CITY"
                                For Each oArt As ARTICOLO_GIORNALE_CGR In If(CITY_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If oArt.Sezione.ToLower() = sSection.ToLower() Then
                                        ReDim Preserve selectArticle.stringhe(conta)
                                        selectArticle.stringhe(conta) = oArt.Titolo
                                        ReDim Preserve idxOfArticle(conta)
                                        idxOfArticle(conta) = contaList
                                        conta = conta + 1
                                    End If
                                    contaList = contaList + 1
                                Next
                            Case "SALERNO"
                                For Each oArt As ARTICOLO_GIORNALE_CGR In If(SALERNO_Articles, New ARTICOLO_GIORNALE_CGR() {})
                                    If oArt.Sezione.ToLower() = sSection.ToLower() Then
                                        ReDim Preserve selectArticle.stringhe(conta)
                                        selectArticle.stringhe(conta) = oArt.Titolo
                                        ReDim Preserve idxOfArticle(conta)
                                        idxOfArticle(conta) = contaList
                                        conta = conta + 1
                                    End If
                                    contaList = contaList + 1
                                Next
                        End Select
                        ' When no article matches the section, stringhe stays Nothing. The message
                        ' is shown and the section list reopens.
                        If selectArticle.stringhe Is Nothing Then
                            oMsg.sLabel = "Nessun articolo trovato nella sezione " & sSection & ". Premi invio."
                            oMsg.ShowDialog()
                        Else
                            Dim selectedArticle As Integer = -1
                            While True
                                If Not selectedArticle = -1 Then
                                    selectArticle.iElemToSelect = selectedArticle
                                End If
                                Windows.Forms.Application.DoEvents()
                                selectArticle.ShowDialog()
                                If selectArticle.escape Then
                                    Exit While
                                Else
                                    selectedArticle = selectArticle.iResult
                                    Dim articoloDaVisualizzare As ARTICOLO_GIORNALE_CGR = New ARTICOLO_GIORNALE_CGR
                                    Select Case sEdition.ToUpper()
                                        Case "NAZIONALE"
                                            articoloDaVisualizzare = NAZIONALE_Articles(idxOfArticle(selectedArticle))
                                        Case "AVELLINO"
                                            articoloDaVisualizzare = AVELLINO_Articles(idxOfArticle(selectedArticle))
                                        Case "BENEVENTO"
                                            articoloDaVisualizzare = BENEVENTO_Articles(idxOfArticle(selectedArticle))
                                        Case "CASERTA"
                                            articoloDaVisualizzare = CASERTA_Articles(idxOfArticle(selectedArticle))
                                        Case "CIRC_NORD"
                                            articoloDaVisualizzare = CIRC_NORD_Articles(idxOfArticle(selectedArticle))
                                        Case "CIRC_SU2"
                                            articoloDaVisualizzare = CIRC_SU2_Articles(idxOfArticle(selectedArticle))
                                        Case "CITY"
                                            articoloDaVisualizzare = CITY_Articles(idxOfArticle(selectedArticle))
                                        Case "SALERNO"
                                            articoloDaVisualizzare = SALERNO_Articles(idxOfArticle(selectedArticle))
                                    End Select
                                    Dim newText As String
                                    newText = ""
                                    ' The viewer text is the kicker, title, subtitle and body in
                                    ' that order, one per line. Empty parts are left out, so a
                                    ' cover article without text shows only its headings.
                                    If Not articoloDaVisualizzare.Occhiello = "" Then
                                        newText = newText & articoloDaVisualizzare.Occhiello & vbCrLf
                                    End If
                                    If Not articoloDaVisualizzare.Titolo = "" Then
                                        newText = newText & articoloDaVisualizzare.Titolo & vbCrLf
                                    End If
                                    If Not articoloDaVisualizzare.SottoTitolo = "" Then
                                        newText = newText & articoloDaVisualizzare.SottoTitolo & vbCrLf
                                    End If
                                    If Not articoloDaVisualizzare.Testo = "" Then
                                        newText = newText & articoloDaVisualizzare.Testo & vbCrLf
                                    End If
                                    ' Modal viewer. Its auto-read flag comes from the global
                                    ' setting. After it closes, the article list reopens on the
                                    ' same article.
                                    Dim fmV As New VisualizzaTesto()
                                    fmV.sTestoDaVisualizzare = newText
                                    fmV.bLetturaAutomatica = gbAutoReadMode
                                    Windows.Forms.Application.DoEvents()
                                    fmV.ShowDialog()
                                End If
                            End While
                        End If
                    End While
                End While
            End While
        Catch ex As Exception
            oMsg.sLabel = gsMsg_ErroreSpazio & ex.Message
            oMsg.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Removes the local copy of each day from today back through iNGiorniFa - 1 earlier days: the
    ''' unpacked date folder, the .tar and the .tar.gz. Errors are caught per day, so one
    ''' undeletable file does not stop the other days. The loop ends only when the counter equals
    ''' iNGiorniFa, so the value needs to be 1 or more. With 10, ten days are cleared, including the
    ''' issue just read.
    ''' </summary>
    Private Sub EliminaGiornaliInLocaleFinoAGiorniFa(ByVal iNGiorniFa As Integer)

        Try
            Dim bContinue As Boolean = True
            Dim dToday As DateTime = DateTime.Now
            Dim sDataInformatica As String = ""
            Dim sLocalPath As String = ""
            Dim sFileGz As String = ""
            Dim sFileTar As String = ""
            Dim iContaGiorni As Integer = 0

            While bContinue
                sDataInformatica = GetDataInformatica(dToday)
                sFileTar = CARTELLA_MATTINO & "\" & SIGLA_GIORNALE & sDataInformatica & ".tar"
                sFileGz = CARTELLA_MATTINO & "\" & SIGLA_GIORNALE & sDataInformatica & ".tar.gz"
                sLocalPath = CARTELLA_MATTINO & "\" & sDataInformatica
                Try
                    If System.IO.Directory.Exists(sLocalPath) Then
                        My.Computer.FileSystem.DeleteDirectory(sLocalPath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    End If
                    If System.IO.File.Exists(sFileTar) Then
                        My.Computer.FileSystem.DeleteFile(sFileTar)
                    End If
                    If System.IO.File.Exists(sFileGz) Then
                        My.Computer.FileSystem.DeleteFile(sFileGz)
                    End If
                Catch ex As Exception
                End Try

                dToday = dToday.AddDays(-1)
                iContaGiorni = iContaGiorni + 1
                If iContaGiorni = iNGiorniFa Then
                    bContinue = False
                End If
            End While
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The whole session runs synchronously inside Shown, and the nested dialogs are all modal.
    ''' Local copies are purged only after GestisciMattino returns, and then the form closes itself.
    ''' </summary>
    Private Sub WebIlMattino_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        'Inizio
        If bFullScreen Then statoForm.Maximize(Me)
        Call GestisciMattino()
        Call EliminaGiornaliInLocaleFinoAGiorniFa(10)
        Call Me.Close()
    End Sub
    ''' <summary>
    ''' Gives each edition an empty section list, creating it on first use and clearing it
    ''' afterwards, so the same list objects are reused. It returns False only if this throws.
    ''' </summary>
    Private Function InitSections() As Boolean
        Try
            If NAZIONALE_Sections Is Nothing Then
                NAZIONALE_Sections = New ArrayList()
            Else
                NAZIONALE_Sections.Clear()
            End If
            If AVELLINO_Sections Is Nothing Then
                AVELLINO_Sections = New ArrayList()
            Else
                AVELLINO_Sections.Clear()
            End If
            If BENEVENTO_Sections Is Nothing Then
                BENEVENTO_Sections = New ArrayList()
            Else
                BENEVENTO_Sections.Clear()
            End If
            If CASERTA_Sections Is Nothing Then
                CASERTA_Sections = New ArrayList()
            Else
                CASERTA_Sections.Clear()
            End If
            If CIRC_NORD_Sections Is Nothing Then
                CIRC_NORD_Sections = New ArrayList()
            Else
                CIRC_NORD_Sections.Clear()
            End If
            If CIRC_SU2_Sections Is Nothing Then
                CIRC_SU2_Sections = New ArrayList()
            Else
                CIRC_SU2_Sections.Clear()
            End If
            If CITY_Sections Is Nothing Then
                CITY_Sections = New ArrayList()
            Else
                CITY_Sections.Clear()
            End If
            If SALERNO_Sections Is Nothing Then
                SALERNO_Sections = New ArrayList()
            Else
                SALERNO_Sections.Clear()
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    'Array Lists version
    Private Sub AddSectionAndPageNumber2Edition(ByRef Edition As ArrayList, ByVal sNomeSezione As String, ByVal sNumeroPagina As String)
        ' Adds a page number to the section with exactly this name, compared case-sensitively,
        ' skipping a number already present. If no section has that name, it creates one. A
        ' Nothing list is ignored. For example, rows (CRONACA,5), (CRONACA,6), (SPORT,20),
        ' (CRONACA,5) give CRONACA {5,6} and SPORT {20}, in that order.
        If Edition Is Nothing Then
            Exit Sub
        End If
        Dim newSection As SEZIONE_GIORNALE_CGR = New SEZIONE_GIORNALE_CGR()
        newSection.nomeSezione = sNomeSezione
        Dim bFound As Boolean = False
        For idx As Integer = 0 To Edition.Count - 1
            If CType(Edition(idx), SEZIONE_GIORNALE_CGR).nomeSezione = sNomeSezione Then
                'Section already existing
                If Not CType(Edition(idx), SEZIONE_GIORNALE_CGR).NumeroPagineSezione.Contains(sNumeroPagina) Then
                    CType(Edition(idx), SEZIONE_GIORNALE_CGR).NumeroPagineSezione.Add(sNumeroPagina)
                End If
                bFound = True
                Exit For
            End If
        Next
        If Not bFound Then
            newSection.NumeroPagineSezione = New ArrayList()
            newSection.NumeroPagineSezione.Add(sNumeroPagina)
            Edition.Add(newSection)
        End If
    End Sub
    ''' <summary>
    ''' Returns the name of the first section whose pages include this number, compared as a string.
    ''' It returns "" when no section has it or when the list is Nothing.
    ''' </summary>
    Private Function GetSezioneFromEdizioneAndPageNumber(ByVal Edition As ArrayList, ByVal sNumeroPagina As String) As String
        If Edition Is Nothing Then
            Return ""
        End If
        For idx As Integer = 0 To Edition.Count - 1
            If CType(Edition(idx), SEZIONE_GIORNALE_CGR).NumeroPagineSezione.Contains(sNumeroPagina) Then
                Return CType(Edition(idx), SEZIONE_GIORNALE_CGR).nomeSezione
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Parses pagine.xml and fills the per-edition section lists from its Page table. Unlike
    ''' titles.xml, this file uses the columns Edizione, Sezione and Numero. A read failure returns
    ''' False before the lists are cleared. A failure while walking the rows returns False with the
    ''' lists partly filled.
    ''' </summary>
    Private Function GetSectionsAndPagesFromPagineXMLFile(ByVal sWebsitesPagineXmlCompleteFileName As String) As Boolean
        Dim ds As DataSet = New DataSet
        ds.DataSetName = "GIORNALINO"
        Try
            Dim oFilePagineXmlStream As System.IO.FileStream = New System.IO.FileStream(sWebsitesPagineXmlCompleteFileName, IO.FileMode.Open)
            Dim OFilePagineXmlTextReader As System.Xml.XmlTextReader = New System.Xml.XmlTextReader(oFilePagineXmlStream)
            OFilePagineXmlTextReader.XmlResolver = Nothing
            ds.ReadXml(OFilePagineXmlTextReader)
            OFilePagineXmlTextReader.Close()
        Catch ex As Exception
            Return False
        End Try
        'Devo dire qual è la sezione corrente. Potrei elaborarla a parte e non dire nulla
        If Not InitSections() Then Return False
        Try
            ' InitSections runs only after a successful parse, so an unreadable file leaves the
            ' previous lists unchanged.
            For i As Integer = 0 To ds.Tables("Page").Rows.Count - 1
                Dim sEdizione As String = ds.Tables("Page").Rows(i).Item("Edizione")
                Dim sSezione As String = ds.Tables("Page").Rows(i).Item("Sezione")
                Dim sNumeroPagina As String = ds.Tables("Page").Rows(i).Item("Numero")
                ' The two advertising section names are never added. Pages in those sections map
                ' to no section, and their articles are filed under an empty section name.
                If Not sSezione = "PUBBLICITA" And Not sSezione = "INFORMAZIONE_PUBBLICITARIA" Then
                    ' Unknown edition names are ignored, so their pages belong to no list.
                    Select Case sEdizione.ToUpper()
                        Case "NAZIONALE"
                            AddSectionAndPageNumber2Edition(NAZIONALE_Sections, sSezione, sNumeroPagina)
                        Case "AVELLINO"
                            AddSectionAndPageNumber2Edition(AVELLINO_Sections, sSezione, sNumeroPagina)
                        Case "BENEVENTO"
                            AddSectionAndPageNumber2Edition(BENEVENTO_Sections, sSezione, sNumeroPagina)
                        Case "CASERTA"
                            AddSectionAndPageNumber2Edition(CASERTA_Sections, sSezione, sNumeroPagina)
                        Case "CIRC_NORD"
                            AddSectionAndPageNumber2Edition(CIRC_NORD_Sections, sSezione, sNumeroPagina)
                        Case "CIRC_SU2"
                            AddSectionAndPageNumber2Edition(CIRC_SU2_Sections, sSezione, sNumeroPagina)
                        Case "CITY"
                            AddSectionAndPageNumber2Edition(CITY_Sections, sSezione, sNumeroPagina)
                        Case "SALERNO"
                            AddSectionAndPageNumber2Edition(SALERNO_Sections, sSezione, sNumeroPagina)
                    End Select
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
