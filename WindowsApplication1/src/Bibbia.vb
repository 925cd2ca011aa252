Imports System.IO
Imports System.Text


Partial Public Class Bibbia
    Inherits Winlucy.GUI.WinlucyForm

#Region "Declares"

    Dim statoForm As New FormState
    Dim autoReadMode As Boolean = False
    Dim autoReadStartPosition As Integer = 0
    Dim autoReadEndPosition As Integer = 0
    Dim iCurrentVideoLine As Integer = 0 ' mi dice su che riga schermo sono
    Dim iCurrentVideoLineOld As Integer = 0 ' mi dice sulla riga schermo mi sono mosso x capire se leggere col SAPI o salutare uscita da rtfb in mode select
    ''' <summary>
    ''' Holds the text of the current selection, which is compared with sSelectedTextOld to decide
    ''' whether to speak.
    ''' </summary>
    Dim sSelectedText As String = ""
    ''' <summary>
    ''' The last selection that was spoken. It starts empty, so the first selection is always
    ''' spoken.
    ''' </summary>
    Dim sSelectedTextOld As String = ""

    ' variabili libri
    Dim sTestamenti As ArrayList
    ' Antico Testamento  - Nuovo Testamento
    '      Pentateuco           Vangeli
    '      Libri storici        Atti degli apostolo
    '      Libri poetici        Lettere di san Paolo
    '      Libri profetici      Lettera agli Ebrei
    '                           Letteraf di san Giacomo
    '                           Lettere di san Pietro
    '                           Lettere di san Giovanni
    '                           Lettera di san Giuda
    '                           Apocalisse

    Dim sLibriAnticoTestamento As ArrayList
    Dim sLibriAnticoTestamentoPentateuco As ArrayList
    Dim sLibriAnticoTestamentoPentateucoGenesi As ArrayList
    Dim sLibriAnticoTestamentoPentateucoEsodo As ArrayList
    Dim sLibriAnticoTestamentoPentateucoLevitico As ArrayList
    Dim sLibriAnticoTestamentoPentateucoNumeri As ArrayList
    Dim sLibriAnticoTestamentoPentateucoDeuteronomio As ArrayList

    Dim sLibriAnticoTestamentoLibriStorici As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciGiosue As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciGiudici As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciRuth As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciSamuele1 As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciSamuele2 As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciRe1 As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciRe2 As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciCronache1 As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciCronache2 As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciEsdra As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciNeemia As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciTobia As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciGiuditta As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciEster As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciMaccabei1 As ArrayList
    Dim sLibriAnticoTestamentoLibriStoriciMaccabei2 As ArrayList

    Dim sLibriAnticoTestamentoLibriPoetici As ArrayList
    Dim sLibriAnticoTestamentoLibriPoeticiGiobbe As ArrayList
    Dim sLibriAnticoTestamentoLibriPoeticiSalmi As ArrayList
    Dim sLibriAnticoTestamentoLibriPoeticiProverbi As ArrayList
    Dim sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet As ArrayList
    Dim sLibriAnticoTestamentoLibriPoeticiCanticoDeiCantici As ArrayList
    Dim sLibriAnticoTestamentoLibriPoeticiSapienza As ArrayList
    Dim sLibriAnticoTestamentoLibriPoeticiSiracide As ArrayList

    Dim sLibriAnticoTestamentoLibriProfetici As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiIsaia As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiGeremia As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiLamentazioni As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiBaruc As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiEzechiele As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiDaniele As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiOsea As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiGioele As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiAmos As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiAbdia As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiGiona As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiMichea As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiNahum As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiAbacuc As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiSofonia As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiAggeo As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiZaccaria As ArrayList
    Dim sLibriAnticoTestamentoLibriProfeticiMalachia As ArrayList

    Dim sLibriNuovoTestamento As ArrayList
    Dim sLibriNuovoTestamentoVangeli As ArrayList
    Dim sLibriNuovoTestamentoVangeliVangeloSecondoMatteo As ArrayList
    Dim sLibriNuovoTestamentoVangeliVangeloSecondoMarco As ArrayList
    Dim sLibriNuovoTestamentoVangeliVangeloSecondoLuca As ArrayList
    Dim sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni As ArrayList

    Dim sLibriNuovoTestamentoAttiDegliApostoli As ArrayList
    Dim sLibriNuovoTestamentoAttiDegliApostoliCapitoli As ArrayList


    Dim sLibriNuovoTestamentoLettereDiPaolo As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1 As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2 As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPaoloLetteraAiGalati As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPaoloLetteraAgliEfesini As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPaoloLetteraAiFilippesi As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPaoloLetteraAiColossesi As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi1 As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi2 As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo1 As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo2 As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPaoloLetteraATito As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPaoloLetteraAFilemone As ArrayList

    Dim sLibriNuovoTestamentoLetteraAgliEbrei As ArrayList
    Dim sLibriNuovoTestamentoLetteraAgliEbreiCapitoli As ArrayList

    Dim sLibriNuovoTestamentoLetteraDiGiacomo As ArrayList
    Dim sLibriNuovoTestamentoLetteraDiGiacomoCapitoli As ArrayList

    Dim sLibriNuovoTestamentoLettereDiPietro As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro1 As ArrayList
    Dim sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro2 As ArrayList

    Dim sLibriNuovoTestamentoLettereDiGiovanni As ArrayList
    Dim sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni1 As ArrayList
    Dim sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni2 As ArrayList
    Dim sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni3 As ArrayList

    Dim sLibriNuovoTestamentoLetteraDiGiuda As ArrayList
    Dim sLibriNuovoTestamentoLetteraDiGiudaCapitoli As ArrayList

    Dim sLibriNuovoTestamentoApocalisse As ArrayList
    Dim sLibriNuovoTestamentoApocalisseCapitoli As ArrayList

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Events manager Form"

    ''' <summary>
    ''' Colors, font and margin come from the shared settings, so this form follows the user's
    ''' chosen scheme rather than the black and white set in the designer.
    ''' </summary>
    Private Sub Bibbia_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        WebText.ForeColor = giColoreTesto
        WebText.BackColor = giColoreSfondo
        ' A fixed-width font gives every character the same width, so wrapping depends only on how
        ' many characters a line holds.
        WebText.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
        ' Lines wrap at this margin, so it decides what GetLineFromCharIndex counts as one screen
        ' line and so what is sent to the Braille bar.
        WebText.RightMargin = giAvailableWndWidth
    End Sub

    Private Sub Bibbia_Shown(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' The form is maximized only when full screen is enabled; otherwise it keeps the size and
        ' position the designer set.
        If bFullScreen = True Then
            statoForm.Maximize(Me)
        End If
        InitBooks()
        ' The form closes as soon as GestisciBibbia returns, so all reading happens inside that
        ' call, after the books are loaded and the window is shown.
        GestisciBibbia()
        Me.Close()
    End Sub

#End Region

    ''' <summary>
    ''' gestione selezione port. RTF-VIEW con spostamento anch barra Braille con seleziona e sintesi. 
    ''' facciamo riconoscere numero riga e spostamento in rtfb con up e down arrow non x enrambi
    ''' </summary>
    Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)
        ' numCR - numero carattere cui deve effettuare posizionamento da inizio buffer rtb
        Dim iUltimoCarRiga, iPrimoCarRiga, iCarCorrente As Integer
        Dim sCurrTesto As String = ""
        Dim iColonnaCursore As Integer = 0
        Dim iInizioSelezione As Integer = -1
        Dim iFineSelezione As Integer = -1
        ' determino posizione parola in rtfb in termini di char abs a partire da 0 corrispondente a numCR
        iPrimoCarRiga = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iPrimoCarRiga)
        ' numCR counts from 1 within the current line. With the line starting at char 120 and
        ' numCR 5, the cursor goes to char 124.
        iCarCorrente = iPrimoCarRiga + numCR - 1
        ' recupero testo videata visualizzata e setto puntatori
        getCurrentTesto1RowAtScreen(WebText, iPrimoCarRiga, iCurrentVideoLine, sCurrTesto, iColonnaCursore, iInizioSelezione, iFineSelezione)
        ' recupero testo videata visualizzata e setto puntatori
        iUltimoCarRiga = iPrimoCarRiga + sCurrTesto.Length - 1
        ' cerco la parola numCR posizionamento del cursore +1
        If iCarCorrente >= iPrimoCarRiga And iCarCorrente <= iUltimoCarRiga Then
            WebText.SelectionStart = iPrimoCarRiga + numCR - 1
            WebText.DeselectAll()
            ' ho trovato parola faccio uscita barra in posizione e con sintesi su parola
            BrailleOutString(sCurrTesto, Len(sCurrTesto), True, numCR - 1, -1, -1)
            ' Passes all the text from the cursor to the end of the buffer, not just the rest of
            ' the line.
            SayCar(WebText.Text.Substring(WebText.SelectionStart))
        End If
    End Sub

    ''' <summary>
    ''' gestione selezione port. RTF-VIEW in BibbiaReader
    ''' </summary>
    Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)
        ' numCR - numero carattere cui deve effettuare posizionamento da inizio buffer rtb
        Dim iUltimoCarRiga, iPrimoCarRiga, iCarCorrente As Integer
        Dim sCurrTesto As String = ""
        Dim iColonnaCursore As Integer = 0
        Dim iInizioSelezione As Integer = -1
        Dim iFineSelezione As Integer = -1
        Dim iFineParola As Integer
        Dim iInizioParola As Integer

        ' determino posizione parola in rtfb in termini di char abs a partire da 0 corrispondente a numCR
        iPrimoCarRiga = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iPrimoCarRiga)
        ' Same 1-based mapping as OnCRMoveCursorRtbReadOnly: line start plus numCR minus 1.
        iCarCorrente = iPrimoCarRiga + numCR - 1
        ' recupero testo videata visualizzata e setto puntatori
        getCurrentTesto1RowAtScreen(WebText, iPrimoCarRiga, iCurrentVideoLine, sCurrTesto, iColonnaCursore, iInizioSelezione, iFineSelezione)
        ' recupero testo videata visualizzata e setto puntatori
        iUltimoCarRiga = iPrimoCarRiga + sCurrTesto.Length - 1
        ' cerco la parola numCR posizionamento del cursore +1
        If iCarCorrente >= iPrimoCarRiga And iCarCorrente <= iUltimoCarRiga Then
            WebText.SelectionStart = iPrimoCarRiga + numCR - 1
            Dim sParolaCorrente As String = ""
            GetParolaAlCursoreFromRTB(WebText, sParolaCorrente, iInizioParola, iFineParola)
            ' gestione barra e riga in cui sono. leggo in maniera rudimentale.
            If iFineParola >= iInizioParola Then
                WebText.DeselectAll()
                WebText.Select(iInizioParola, iFineParola - iInizioParola + 1)
                ' ho trovato parola faccio uscita barra in posizione e con sintesi su parola
                BrailleOutString(sCurrTesto, Len(sCurrTesto), True, iFineParola - iPrimoCarRiga, iInizioParola - iPrimoCarRiga, iFineParola - iPrimoCarRiga)

                sSelectedText = WebText.SelectedText.ToString
                ' Speech happens only when the selection changes, so double clicking the same word
                ' again stays silent.
                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText
                    If sSelectedText <> "" Then
                        SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
                    Else
                        SayString(gsMsg_NienteSelezionato, 1)
                    End If
                    ' Tracks the last screen line on which a selection was spoken.
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every handler above recomputes iCurrentVideoLine from the caret, so a value set here lasts
    ''' only until the next one runs.
    ''' </summary>
    Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub

    Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function


    ''' <summary>
    ''' update su lato screen reader riga 1 testo
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateFirstRowOnBS()
        Dim iPrimoCarRiga As Integer
        Dim sCurrTesto As String = ""
        Dim iColonnaCursore As Integer = 0
        Dim iInizioSelezione As Integer = -1
        Dim iFineSelezione As Integer = -1
        ' determino posizione parola in rtfb in termini di char abs a partire da 0 corrispondente a numCR
        iPrimoCarRiga = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iPrimoCarRiga)
        ' recupero testo videata visualizzata e setto puntatori
        getCurrentTesto1RowAtScreen(WebText, iPrimoCarRiga, iCurrentVideoLine, sCurrTesto, iColonnaCursore, iInizioSelezione, iFineSelezione)
        ' recupero testo videata visualizzata e setto puntatori
        ' ho trovato parola faccio uscita barra in posizione e con sintesi su parola
        BrailleOutString(sCurrTesto, Len(sCurrTesto), True, iColonnaCursore, iInizioSelezione - iPrimoCarRiga, iFineSelezione - iPrimoCarRiga)
        ' This and UpdateFirstRowOnBSWaitingSpeech send the same line to the Braille bar and
        ' differ only in the second argument to SayString.
        SayString(sCurrTesto, 1)
    End Sub

    Private Sub UpdateFirstRowOnBSWaitingSpeech()
        Dim iPrimoCarRiga As Integer
        Dim sCurrTesto As String = ""
        Dim iColonnaCursore As Integer = 0
        Dim iInizioSelezione As Integer = -1
        Dim iFineSelezione As Integer = -1
        ' determino posizione parola in rtfb in termini di char abs a partire da 0 corrispondente a numCR
        iPrimoCarRiga = WebText.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iPrimoCarRiga)
        ' recupero testo videata visualizzata e setto puntatori
        getCurrentTesto1RowAtScreen(WebText, iPrimoCarRiga, iCurrentVideoLine, sCurrTesto, iColonnaCursore, iInizioSelezione, iFineSelezione)
        ' recupero testo videata visualizzata e setto puntatori
        ' ho trovato parola faccio uscita barra in posizione e con sintesi su parola
        BrailleOutString(sCurrTesto, Len(sCurrTesto), True, iColonnaCursore, iInizioSelezione - iPrimoCarRiga, iFineSelezione - iPrimoCarRiga)
        SayString(sCurrTesto, 0)
    End Sub

    ''' <summary>
    ''' converte i file htm della cartella in file txt
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ConvertAllHtmlFiles2TxtFiles()
        ' nella cartella ed eventualmente sotto cartelle ricerco tutti i file html e li converto in testo
        ' facendo una copia con estensione txt e cestinando i file html originali
        For Each foundFile As String In FileIO.FileSystem.GetFiles("c:\temp\La Sacra Bibbia CEI", FileIO.SearchOption.SearchAllSubDirectories, "*.htm")
            ' Skips any path that no longer exists when its turn comes, instead of failing on the
            ' read.
            If Directory.Exists(foundFile) Or File.Exists(foundFile) Then
                ' The whole file is read into memory and reduced to text before anything is
                ' written.
                Dim sTxt As String = GetOnlyTextFromHtmlString(File.ReadAllText(foundFile, Encoding.Default))
                sTxt = sTxt.Trim()
                Dim sFileNameTxt As String = ""
                ' The .txt file is written next to the .htm file with the same name, and an
                ' existing .txt with that name is overwritten.
                sFileNameTxt = Path.ChangeExtension(foundFile, ".txt")
                Try
                    Dim mystream As New StreamWriter(sFileNameTxt)
                    mystream.Write(sTxt)
                    mystream.Close()
                Catch e As Exception
                    MsgBox("Errore creazione file " & sFileNameTxt)
                    Continue For
                End Try
                Try
                    ' The .htm file is deleted once its text has been written, so running this
                    ' a second time finds nothing to convert.
                    File.Delete(foundFile)
                Catch e As Exception
                    MsgBox("Errore cancellazione file " & foundFile)
                End Try

            End If
        Next
    End Sub
    ''' <summary>
    ''' rinomino i file con numeri d'ordine 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RenameTxtFilesWithOrderNumber()
        Dim iNumOrdine As Integer = 1
        Dim sNumeroOrdine As String = ""
        ' GetFiles returns the whole list before the loop starts, so the numbered copies made here
        ' are not picked up and renumbered in the same run. Numbers follow the order of that list
        ' and keep rising across subfolders.
        For Each foundFile As String In FileIO.FileSystem.GetFiles("c:\temp\La Sacra Bibbia (Nuova traduzione)", FileIO.SearchOption.SearchAllSubDirectories, "*.txt")
            If Directory.Exists(foundFile) Or File.Exists(foundFile) Then
                ' Pads to four digits: 7 becomes 0007.txt and 42 becomes 0042.txt. From 10000 on
                ' the number is used as it is.
                sNumeroOrdine = iNumOrdine
                If sNumeroOrdine.Length = 1 Then
                    sNumeroOrdine = "000" & sNumeroOrdine
                ElseIf sNumeroOrdine.Length = 2 Then
                    sNumeroOrdine = "00" & sNumeroOrdine
                ElseIf sNumeroOrdine.Length = 3 Then
                    sNumeroOrdine = "0" & sNumeroOrdine
                End If
                sNumeroOrdine = sNumeroOrdine & ".txt"
                Dim FilePath1 As String = Path.GetDirectoryName(foundFile)
                FilePath1 = Path.Combine(FilePath1, sNumeroOrdine)
                Try
                    ' File.Copy throws if a file with the target name already exists, so running
                    ' this again on a folder that already holds numbered files reports copy
                    ' errors.
                    File.Copy(foundFile, FilePath1)
                Catch e As Exception
                    MsgBox("Errore copia file " & foundFile)
                    iNumOrdine = iNumOrdine + 1
                    Continue For
                End Try
                Try
                    File.Delete(foundFile)
                Catch e As Exception
                    MsgBox("Errore cancellazione file " & foundFile)
                End Try
                ' The counter goes up for every file that is handled, whether or not its copy
                ' succeeded, so a failed copy leaves a gap in the numbers.
                iNumOrdine = iNumOrdine + 1
            End If

        Next
    End Sub

End Class
