' Runs a dictionary lookup as a chain of modal dialogs and closes itself once the menu loop ends.
' Entries are tab-separated "headword<TAB>meaning" lines. The path the menu uses decrypts an
' embedded resource once into the VocabolarioTreccani list, narrows the scan to a fixed index
' range per initial letter with GetRangeWord, and collects every entry whose headword starts with
' the typed text; the chosen meaning then has its abbreviations expanded by
' ConvertTreccaniAbbreviations before it is shown. Other lookups read per-letter text files or an
' encrypted file line by line, while the cursor-routing handlers keep the current line of WebText
' in step with braille and speech output, and the account and user-list helpers keep encrypted
' strings in binary files.
Imports System.Text

Public Class Treccani : Inherits Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' Treccani_Shown uses it to maximize the window when bFullScreen is set, before the menu loop
    ''' starts.
    ''' </summary>
    Private statoForm As New FormState


    ''' <summary>
    ''' One dictionary entry, made from field 0 and field 1 of a tab-split line. Instances are
    ''' stored boxed in ArrayLists, so every read goes through CType, and each search builds new
    ''' copies rather than handing out the cached ones.
    ''' </summary>
    Private Structure PAROLA_E_SIGNIFICATO_TRECCANI
        Public sParola, sSignificato As String
    End Structure


    Private autoReadMode As Boolean = False
    Dim autoReadStartPosition, autoReadEndPosition As Integer
    ''' <summary>
    ''' iCurrentVideoLine is recomputed from the caret by every cursor handler before it is used,
    ''' and can also be set from outside through SetCurrentVideoLine; iCurrentVideoLineOld is
    ''' written only by the double-click handler.
    ''' </summary>
    Private iCurrentVideoLine, iCurrentVideoLineOld As Integer
    ''' <summary>
    ''' sSelectedTextOld holds the last selection announced by OnCRDoubleClickRtbReadOnly, so
    ''' double-clicking the same word again produces no speech.
    ''' </summary>
    Private sSelectedText As String = "", sSelectedTextOld As String = ""

    ' Cartella dove verranno messi tutti i file treccani *.wlc
    Private CARTELLA_TRECCANI = Common.CARTELLA_DOCUMENTI_PERSONALI & "\Winlucy\Treccani"
    Private CARTELLA_TRECCANI_NO_PHONETIC = Common.CARTELLA_DOCUMENTI_PERSONALI & "\Winlucy\Treccani_SENZA_FONETICA"
    Private CARTELLA_TRECCANI_FILE_UNICO = Common.CARTELLA_DOCUMENTI_PERSONALI & "\Winlucy\Treccani_FILE_UNICO"
    Dim sNomeFileVocabolarioUnico As String = System.IO.Path.Combine(CARTELLA_TRECCANI, "Treccani.txt")
    ''' <summary>
    ''' Key handed to DecryptStringByKey for every line of the encrypted file and of the embedded
    ''' resource; it must match the key those lines were encrypted with.
    ''' </summary>
    Dim PWD As String = "<TRECCANI_KEY>"
    ''' <summary>
    ''' One encrypted line per entry; read by GetAllWordsAndMeaningsMatchingAWord and
    ''' ReadTreccaniToMemory, while the menu path loads from the embedded resource instead.
    ''' </summary>
    Dim sNomeFileVocabolarioFinaleCriptato As String = System.IO.Path.Combine(CARTELLA_TRECCANI, "Treccani.wlc")

    Private Sub Treccani_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Text and background colours come from the shared Common settings so the form matches the
        ' rest of the program.
        Me.ForeColor = Common.giColoreTesto
        Me.BackColor = Common.giColoreSfondo
        WebText.ForeColor = Common.giColoreTesto
        WebText.BackColor = Common.giColoreSfondo

        ' A monospaced font gives every character the same width, so a character offset on a line
        ' matches its visual column; size and right margin also come from Common.
        WebText.Font = New Font("Lucida console", Common.giCharSize, FontStyle.Regular)
        WebText.RightMargin = Common.giAvailableWndWidth 'iWndCharWidth * giCharSize

    End Sub

    ' ####################################################################################################################
    ' ######################################## GESTIONE VISUALIZZAZIONE STRINGA / LISTA ##################################
    ' ####################################################################################################################

    Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)

        ' Moves the caret to the cell the user pressed on the routing row. numCR is 1-based, so
        ' the target index is the line's first character plus numCR - 1. For a line starting at
        ' index 120 whose text is 40 characters long, numCR 5 gives 124, which lies inside
        ' 120..159, and the caret moves there; a numCR past the end of the line does nothing.
        Dim iPos As Integer
        Dim iEndPos As Integer
        Dim iX As Integer

        ' The line is taken from the caret's position, so routing always acts on the line the
        ' caret is already on.
        iPos = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iPos)

        iX = iPos + numCR - 1

        Dim s As String = ""
        Dim n As Integer = 0
        Dim iStart As Integer = -1
        Dim iEnd As Integer = -1

        ' Fills s with the text of that line; the other outputs n, iStart and iEnd are only needed
        ' by UpdateFirstRowOnBS and its twin.
        getCurrentTesto1RowAtScreen(WebText, iPos, iCurrentVideoLine, s, n, iStart, iEnd)

        ' Inclusive last index of the line, used to reject cells beyond the line's text.
        iEndPos = iPos + s.Length() - 1

        If (iX >= iPos And iX <= iEndPos) Then
            WebText.SelectionStart = iPos + numCR - 1
            ' DeselectAll keeps SelectionStart and only zeroes the length, leaving a bare caret at
            ' the routed cell.
            WebText.DeselectAll()

            ' aggiorno il display braille
            BrailleOutString(s, Len(s), True, numCR - 1)

            ' After the braille refresh with the cursor at column numCR - 1, SayCar receives all
            ' text from the new caret onward, not just one character.
            SayCar(WebText.Text.Substring(WebText.SelectionStart))
        End If

    End Sub


    Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)

        ' Routing double-click: same range check as OnCRMoveCursorRtbReadOnly, but instead of a
        ' bare caret it selects the whole word at the routed cell, then shows and speaks that
        ' selection.
        Dim iPos As Integer
        Dim iEndPos As Integer
        Dim iX As Integer

        iPos = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iPos)

        iX = iPos + numCR - 1

        Dim s As String = ""
        Dim n As Integer = 0
        Dim iStart As Integer = -1
        Dim iEnd As Integer = -1

        getCurrentTesto1RowAtScreen(WebText, iPos, iCurrentVideoLine, s, n, iStart, iEnd)

        iEndPos = iPos + s.Length() - 1

        If (iX >= iPos And iX <= iEndPos) Then
            ' GetParolaAlCursoreFromRTB receives only WebText, so the caret set here is the only
            ' position it can work from.
            WebText.SelectionStart = iPos + numCR - 1

            Dim parola As String = ""
            Dim iParolaStart As Integer
            Dim iParolaStop As Integer

            GetParolaAlCursoreFromRTB(WebText, parola, iParolaStart, iParolaStop)
            ' The bounds are inclusive; stop below start means no word was found and nothing
            ' changes. With start 130 and stop 134 the selection is 5 characters long, and braille
            ' gets offsets relative to the line start: for a line at 120, cursor 14 and selection
            ' 10..14.
            If (iParolaStop >= iParolaStart) Then
                WebText.DeselectAll()
                WebText.Select(iParolaStart, iParolaStop - iParolaStart + 1)

                ' aggiorno il display braille
                BrailleOutString(s, Len(s), True, iParolaStop - iPos, iParolaStart - iPos, iParolaStop - iPos)

                ' Speech happens only when the selected text differs from the last one announced:
                ' the word plus the selected-suffix message, or the nothing-selected message for
                ' an empty selection.
                sSelectedText = WebText.SelectedText.ToString()
                If (sSelectedText <> sSelectedTextOld) Then
                    sSelectedTextOld = sSelectedText
                    If (sSelectedText <> "") Then
                        SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
                    Else
                        SayString(gsMsg_NienteSelezionato, 1)
                    End If
                    ' Only this handler writes iCurrentVideoLineOld, and only after a new
                    ' selection was announced.
                    If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Lets callers force the line number; the handlers overwrite it from the caret on their next
    ''' call.
    ''' </summary>
    Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub

    Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function

    ' ##########################################################################################################
    ' ############# FUNZIONI PER MUOVERSI NELLA PRIMA RIGA, CHE CONTIENE LE INFO ################################
    ' ##########################################################################################################


    Private Sub UpdateFirstRowOnBS()

        ' Rebuilds braille from the caret's current line, with n as the cursor column and
        ' iStart..iEnd, made relative to the line start, as the marked span. It then speaks the
        ' whole line with 1 as the second argument of SayString. GestisciTreccani calls it right
        ' after writing the status text into WebText.
        Dim iPos As Integer

        iPos = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iPos)

        Dim s As String = ""
        Dim n As Integer = 0
        Dim iStart As Integer = -1
        Dim iEnd As Integer = -1

        getCurrentTesto1RowAtScreen(WebText, iPos, iCurrentVideoLine, s, n, iStart, iEnd)

        ' aggiorno il display braille
        BrailleOutString(s, Len(s), True, n, iStart - iPos, iEnd - iPos)

        SayString(s, 1)

    End Sub

    ''' <summary>
    ''' Same refresh as UpdateFirstRowOnBS; the only difference is the 0 passed to SayString instead
    ''' of 1.
    ''' </summary>
    Private Sub UpdateFirstRowOnBSWaitingSpeech()

        Dim iPos As Integer

        iPos = WebText.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = WebText.GetLineFromCharIndex(iPos)

        Dim s As String = ""
        Dim n As Integer = 0
        Dim iStart As Integer = -1
        Dim iEnd As Integer = -1

        getCurrentTesto1RowAtScreen(WebText, iPos, iCurrentVideoLine, s, n, iStart, iEnd)

        ' aggiorno il display braille
        BrailleOutString(s, Len(s), True, n, iStart - iPos, iEnd - iPos)

        SayString(s, 0)

    End Sub

    ' ########################################################################################################
    ' ################# FINE GESTIONE VISUALIZZAZIONE STRINGA ################################################
    ' ########################################################################################################

    Private Sub Treccani_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Shown rather than Load runs the menu, so the window is already visible, and maximized if
        ' requested, when the first dialog opens.
        If bFullScreen = True Then
            statoForm.Maximize(Me)
        End If

        ' GestisciTreccani blocks in modal dialogs until the user escapes the command menu or a
        ' search fails. The form then closes itself, so it serves only as a host for the dialogs
        ' and the WebText status line.
        GestisciTreccani()
        Me.Close()
    End Sub


    ''' <summary>
    ''' Looks up one exact headword, ignoring case, in the text file named after the word's first
    ''' character; for example "Casa" reads C.txt in CARTELLA_TRECCANI. The first matching line
    ''' wins. The result is "" when the file is missing or no line matches, and Nothing after an
    ''' exception has been shown in a Messaggio dialog.
    ''' </summary>
    Private Function GetFirstMeaningFromWord(ByVal sParolaDaCercare As String) As String
        If (sParolaDaCercare.Length() < 1) Then Return ""

        Dim sCarattereIniziale As String = sParolaDaCercare.Substring(0, 1)
        Dim sNomeFileVocabolario As String = System.IO.Path.Combine(CARTELLA_TRECCANI, sCarattereIniziale & ".txt")
        Dim sSignificato As String = ""
        Dim sRigaVocabolario As String
        Dim ar As String()

        Try
            If System.IO.File.Exists(sNomeFileVocabolario) Then

                Dim objReader As New System.IO.StreamReader(sNomeFileVocabolario)
                sRigaVocabolario = ""
                Do
                    sRigaVocabolario = objReader.ReadLine()
                    If Not sRigaVocabolario Is Nothing Then
                        ' Lines with fewer than two tab-separated fields are skipped; anything
                        ' after the second field is ignored.
                        ar = sRigaVocabolario.Split(vbTab)
                        If ar IsNot Nothing AndAlso ar.Count > 1 Then
                            Dim s As String = ar(0)
                            If (Not s Is Nothing) Then
                                If s.ToLower = sParolaDaCercare.ToLower Then
                                    If Not ar(1) Is Nothing Then
                                        sSignificato = ar(1)
                                        ' Leaving the loop here still reaches objReader.Close
                                        ' below.
                                        Exit Do
                                    End If
                                End If
                            End If
                        End If

                    End If
                Loop Until sRigaVocabolario Is Nothing
                objReader.Close()
            End If
            Return sSignificato
        Catch ex As Exception
            Dim m As New Messaggio
            m.sLabel = "Errore: " & ex.Message
            m.ShowDialog()
            ' Nothing here, as opposed to "" for a word not found, lets a caller tell a read
            ' failure from a missing word.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Collects every meaning of one headword, in file order, from the same per-letter file. Empty
    ''' input returns Nothing rather than an empty list, while a missing file returns an empty list.
    ''' </summary>
    Private Function GetAllMeaningsFromWord(ByVal sParolaDaCercare As String) As ArrayList
        Dim listaSignificati As New ArrayList
        If (sParolaDaCercare.Length() < 1) Then Return Nothing

        Dim sCarattereIniziale As String = sParolaDaCercare.Substring(0, 1)
        Dim sNomeFileVocabolario As String = System.IO.Path.Combine(CARTELLA_TRECCANI, sCarattereIniziale & ".txt")
        Dim sSignificato As String = ""
        Dim sRigaVocabolario As String
        Dim ar As String()

        Try
            If System.IO.File.Exists(sNomeFileVocabolario) Then

                Dim objReader As New System.IO.StreamReader(sNomeFileVocabolario)
                sRigaVocabolario = ""
                Do
                    sRigaVocabolario = objReader.ReadLine()
                    If Not sRigaVocabolario Is Nothing Then
                        ar = sRigaVocabolario.Split(vbTab)
                        If ar IsNot Nothing AndAlso ar.Count > 1 Then
                            Dim s As String = ar(0)

                            ' gestisco qui il caso che ci siano omonimi senza simbolo
                            Dim s1 As String = ""
                            ' Homographs may carry a trailing digit, so s1 is the headword without
                            ' its last character when that character is numeric: "riso2" gives
                            ' "riso" and matches a search for "riso". Only one digit is dropped,
                            ' so "riso12" gives "riso1".
                            If s.Length > 1 AndAlso IsNumeric(s.Substring(s.Length - 1, 1)) Then
                                s1 = s.Substring(0, (s.Length - 1))
                            End If


                            If (Not s Is Nothing) Then
                                ' GESTIONE PIU PARAGRAFI CON STESSA PAROLA (ES: PRIMO PARAGRAFO, SECONDO PARAGRAFO TESTO....... )

                                If Not listaSignificati Is Nothing AndAlso listaSignificati.Count > 0 Then
                                    If Not s.ToLower.StartsWith(sParolaDaCercare.ToLower) Then
                                        Exit Do
                                    End If
                                End If

                                If s.ToLower = sParolaDaCercare.ToLower Or s1.ToLower = sParolaDaCercare.ToLower Then
                                    If Not ar(1) Is Nothing Then
                                        sSignificato = ar(1)
                                        listaSignificati.Add(sSignificato)
                                    End If
                                End If
                            End If
                        End If

                    End If
                Loop Until sRigaVocabolario Is Nothing
                objReader.Close()
            End If
            Return listaSignificati
        Catch ex As Exception
            Dim m As New Messaggio
            m.sLabel = "Errore: " & ex.Message
            m.ShowDialog()
            Return Nothing
        End Try


    End Function


    ''' <summary>
    ''' Prefix search over the per-letter text file: every line whose headword starts with the
    ''' search text, ignoring case, becomes a word-meaning pair. Unlike the other scans it never
    ''' stops early and always reads the whole file.
    ''' </summary>
    Private Function GetAllWordsAndMeaningsMatchingAWordCLEAR_TXT_FILES(ByVal sParolaDaCercare As String) As ArrayList

        Dim listaParoleSignificati As New ArrayList

        If (sParolaDaCercare.Length() < 1) Then Return Nothing

        Dim sCarattereIniziale As String = sParolaDaCercare.Substring(0, 1)
        Dim sNomeFileVocabolario As String = System.IO.Path.Combine(CARTELLA_TRECCANI, sCarattereIniziale & ".txt")
        Dim sSignificato As String = ""
        Dim sRigaVocabolario As String
        Dim par_sign As PAROLA_E_SIGNIFICATO_TRECCANI
        Dim ar As String()

        Try
            If System.IO.File.Exists(sNomeFileVocabolario) Then

                Dim objReader As New System.IO.StreamReader(sNomeFileVocabolario)
                sRigaVocabolario = ""
                Do
                    sRigaVocabolario = objReader.ReadLine()
                    If Not sRigaVocabolario Is Nothing Then
                        ar = sRigaVocabolario.Split(vbTab)
                        If ar IsNot Nothing AndAlso ar.Count > 1 Then
                            Dim s As String = ar(0)
                            If (Not s Is Nothing) Then
                                If s.ToLower.StartsWith(sParolaDaCercare.ToLower) Then
                                    If Not ar(1) Is Nothing Then
                                        sSignificato = ar(1)
                                        par_sign = New PAROLA_E_SIGNIFICATO_TRECCANI
                                        par_sign.sParola = s
                                        par_sign.sSignificato = sSignificato
                                        listaParoleSignificati.Add(par_sign)
                                    End If
                                End If
                            End If
                        End If

                    End If
                Loop Until sRigaVocabolario Is Nothing
                objReader.Close()
            End If
            Return listaParoleSignificati
        Catch ex As Exception
            Dim m As New Messaggio
            m.sLabel = "Errore: " & ex.Message
            m.ShowDialog()
            Return Nothing
        End Try


    End Function


    ''' <summary>
    ''' Prefix search over the single encrypted file. Each line is decrypted with PWD before
    ''' splitting, and matching pairs are collected in file order. The scan stops at the first
    ''' non-matching headword after a match, so it expects the file to be sorted, with all words
    ''' sharing a prefix adjacent.
    ''' </summary>
    Private Function GetAllWordsAndMeaningsMatchingAWord(ByVal sParolaDaCercare As String) As ArrayList

        Dim listaParoleSignificati As New ArrayList

        If (sParolaDaCercare.Length() < 1) Then Return Nothing

        Dim sCarattereIniziale As String = sParolaDaCercare.Substring(0, 1)

        Dim sSignificato As String = ""
        Dim par_sign As PAROLA_E_SIGNIFICATO_TRECCANI

        Try

            If System.IO.File.Exists(sNomeFileVocabolarioFinaleCriptato) Then

                Dim sRigaVocabolario As String
                Dim ar As String()
                Dim objReader As New System.IO.StreamReader(sNomeFileVocabolarioFinaleCriptato)
                sRigaVocabolario = ""
                Do
                    ' At end of file ReadLine gives Nothing, and the loop ends only when the
                    ' decrypted value is Nothing, so termination depends on what
                    ' DecryptStringByKey returns for that input.
                    sRigaVocabolario = DecryptStringByKey(objReader.ReadLine(), PWD)

                    If Not sRigaVocabolario Is Nothing Then
                        ar = sRigaVocabolario.Split(vbTab)
                        If ar IsNot Nothing AndAlso ar.Count > 1 Then
                            Dim s As String = ar(0)
                            If (Not s Is Nothing) Then
                                ' GESTIONE PIU PARAGRAFI CON STESSA PAROLA (ES: PRIMO PARAGRAFO, SECONDO PARAGRAFO TESTO....... )
                                If Not listaParoleSignificati Is Nothing AndAlso listaParoleSignificati.Count > 0 Then
                                    If Not s.ToLower.StartsWith(sParolaDaCercare.ToLower) Then
                                        Exit Do
                                    End If

                                End If

                                If s.ToLower.StartsWith(sParolaDaCercare.ToLower) Then
                                    If Not ar(1) Is Nothing Then
                                        sSignificato = ar(1)
                                        par_sign = New PAROLA_E_SIGNIFICATO_TRECCANI
                                        par_sign.sParola = s
                                        par_sign.sSignificato = sSignificato
                                        listaParoleSignificati.Add(par_sign)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop Until sRigaVocabolario Is Nothing
                objReader.Close()

            End If
            Return listaParoleSignificati
        Catch ex As Exception
            Dim m As New Messaggio
            m.sLabel = "Errore: " & ex.Message
            m.ShowDialog()
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Fills VocabolarioTreccani from the encrypted file, leaving a list that already holds entries
    ''' as it is. If the file is missing, the list stays empty and the next call tries again. An
    ''' error part way through leaves a partial list that later calls treat as fully loaded.
    ''' </summary>
    Private Sub ReadTreccaniToMemory()
        If VocabolarioTreccani Is Nothing Then
            VocabolarioTreccani = New ArrayList
        ElseIf VocabolarioTreccani.Count > 0 Then
            Exit Sub
        End If

        Dim sCurrentWord As String = ""
        Dim sCurrentMeaning As String = ""
        Dim par_sign As PAROLA_E_SIGNIFICATO_TRECCANI
        Dim sRigaVocabolario As String
        Dim ar As String()
        Try

            If System.IO.File.Exists(sNomeFileVocabolarioFinaleCriptato) Then

                Dim objReader As New System.IO.StreamReader(sNomeFileVocabolarioFinaleCriptato)
                sRigaVocabolario = ""
                Do
                    sRigaVocabolario = DecryptStringByKey(objReader.ReadLine(), PWD)

                    If Not sRigaVocabolario Is Nothing Then
                        ar = sRigaVocabolario.Split(vbTab)
                        If ar IsNot Nothing AndAlso ar.Count > 1 Then
                            sCurrentWord = ar(0)
                            If (Not sCurrentWord Is Nothing) Then
                                If Not ar(1) Is Nothing Then
                                    sCurrentMeaning = ar(1)
                                    par_sign = New PAROLA_E_SIGNIFICATO_TRECCANI
                                    par_sign.sParola = sCurrentWord
                                    par_sign.sSignificato = sCurrentMeaning
                                    VocabolarioTreccani.Add(par_sign)
                                End If
                            End If
                        End If
                    End If
                Loop Until sRigaVocabolario Is Nothing
                objReader.Close()
            End If

        Catch ex As Exception
            Dim m As New Messaggio
            m.sLabel = "Errore: " & ex.Message
            m.ShowDialog()
        End Try

    End Sub


    ''' <summary>
    ''' Loader for the menu path: fills VocabolarioTreccani from the TreccaniCRY resource, one
    ''' encrypted line per entry, in resource order, which is the order GetRangeWord's fixed bounds
    ''' assume. Returns True when the list is loaded or already had entries, and False after an
    ''' exception. As with ReadTreccaniToMemory, a failure part way through leaves a partial list
    ''' that later calls accept as complete.
    ''' </summary>
    Private Function ReadTreccaniToMemoryFromResource() As Boolean

        If VocabolarioTreccani Is Nothing Then
            VocabolarioTreccani = New ArrayList
        ElseIf VocabolarioTreccani.Count > 0 Then
            Return True
        End If

        Try

            Dim sCurrentWord As String
            Dim sCurrentMeaning As String
            Dim par_sign As PAROLA_E_SIGNIFICATO_TRECCANI
            Dim ar As String()

            sCurrentWord = ""
            sCurrentMeaning = ""

            ar = My.Resources.TreccaniCRY.Split(vbCrLf)

            For Each riga As String In ar

                ' Blank lines are skipped before decryption.
                If Not riga Is Nothing AndAlso riga <> "" Then

                    ' decripto riga
                    riga = Common.DecryptStringByKey(riga, PWD)

                    ' A decrypted line without a tab is not an entry and is dropped.
                    If riga.Length >= 1 AndAlso riga.Contains(vbTab) Then

                        Dim buffer As String() = riga.Split(vbTab)
                        If buffer IsNot Nothing AndAlso buffer.Count > 1 Then
                            sCurrentWord = buffer(0)
                            If (Not sCurrentWord Is Nothing) Then
                                If Not buffer(1) Is Nothing Then
                                    sCurrentMeaning = buffer(1)
                                    par_sign = New PAROLA_E_SIGNIFICATO_TRECCANI
                                    par_sign.sParola = sCurrentWord
                                    par_sign.sSignificato = sCurrentMeaning
                                    VocabolarioTreccani.Add(par_sign)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            Return True

        Catch ex As Exception

            Dim m As New Messaggio
            ' This dialog shows the stack trace, not the exception message the other readers show.
            m.sLabel = "Errore: " & ex.StackTrace.ToString
            m.ShowDialog()
            Return False

        End Try

    End Function


    ' per non scorrere ogni volta tutto il vocabolario treccani sfrutto l'ordinamento crescente della lista:
    ' cerco solo nell'intervallo di elementi che iniziano con la lettera iniziale della parola (vedi GetRangeWord).
    Private Function GetAllWordsAndMeaningsMatchingAWordFromMemory(ByVal sParolaDaCercare As String) As ArrayList

        ' There are two Try levels. The inner one reports a failure during the scan and returns
        ' Nothing; the outer one reports a failure while loading or narrowing and falls through to
        ' the final Return Nothing. Either way GestisciTreccani gets Nothing and ends the menu.
        Try

            ' Loads the cache on the first call. The result is not checked, so a failed load
            ' leaves an empty or partial list, and an empty list yields an empty result.
            ReadTreccaniToMemoryFromResource()

            Dim listaParoleSignificati As New ArrayList

            ' Checked after the load, so even a Nothing or empty search fills the cache first.
            If (sParolaDaCercare Is Nothing) Then Return Nothing

            If (sParolaDaCercare.Length() < 1) Then Return Nothing

            Dim sCarattereIniziale As String = sParolaDaCercare.Substring(0, 1)
            Dim sCurrentWord As String = ""
            Dim sCurrentMeaning As String = ""
            Dim par_sign As PAROLA_E_SIGNIFICATO_TRECCANI

            ' Whole-list defaults, kept only if GetRangeWord does not replace them. For "Bar" the
            ' range becomes 7754..11486, the 'b' bounds with the start moved back 10. Each entry
            ' there whose lowercase headword starts with "bar" is copied into the result in list
            ' order.
            Dim StartIndex As Integer = 0
            Dim EndIndex As Integer = VocabolarioTreccani.Count - 1

            GetRangeWord(sCarattereIniziale, StartIndex, EndIndex)

            Try

                Dim x As Integer
                For x = StartIndex To EndIndex

                    sCurrentWord = CType(VocabolarioTreccani(x), PAROLA_E_SIGNIFICATO_TRECCANI).sParola

                    ' Both sides are lowercased, so the prefix test ignores case; entries with a
                    ' Nothing headword are skipped.
                    If Not (sCurrentWord Is Nothing) AndAlso sCurrentWord.ToLower.StartsWith(sParolaDaCercare.ToLower) Then
                        sCurrentMeaning = CType(VocabolarioTreccani(x), PAROLA_E_SIGNIFICATO_TRECCANI).sSignificato
                        par_sign = New PAROLA_E_SIGNIFICATO_TRECCANI
                        par_sign.sParola = sCurrentWord
                        par_sign.sSignificato = sCurrentMeaning
                        listaParoleSignificati.Add(par_sign)
                    End If


                Next

                Return listaParoleSignificati

            Catch ex As Exception
                Dim m As New Messaggio
                m.sLabel = "Errore: " & ex.Message
                m.ShowDialog()
                Return Nothing
            End Try

        Catch ex As Exception
            Dim m As New Messaggio
            m.sLabel = "Errore: " & ex.Message
            m.ShowDialog()
        End Try
        Return Nothing

    End Function


    ''' <summary>
    ''' Drives the whole interaction: a command menu, then, for a search, a prompt, a results list
    ''' and a viewer for the chosen meaning. Escape at each level goes one level back: from the
    ''' results list to the prompt, from the prompt to the menu, and from the menu out of the
    ''' method.
    ''' </summary>
    Private Sub GestisciTreccani()
        Dim m As New Messaggio
        Dim s2Choice As New SiNo
        Dim mConverter As New Messaggio
        Dim iIndice As Integer = 0
        Dim iUltimaScelta As Integer
        Dim sComando As String = ""


        Dim Scelte As ArrayList
        Dim sel As SelezionaStringaInLista
        sel = New SelezionaStringaInLista
        sel.sLabel = "Seleziona comando"

        Scelte = New ArrayList
        Scelte.Add("Ricerca Parola")
        Scelte.Add("Legenda delle abbreviazioni")

        ' QUESTE LINEE SONO PER COSTRUIRE L'ARRAY
        iIndice = 0
        ' Copies the menu choices into sel.stringhe, growing the array by one element with each
        ' ReDim Preserve.
        For Each st In Scelte
            ReDim Preserve sel.stringhe(iIndice)
            sel.stringhe(iIndice) = st
            iIndice += 1
        Next


        ' iUltimaScelta remembers the last chosen menu index so the menu reopens on it; -1 means
        ' nothing has been chosen yet and leaves the dialog's default selection.
        iUltimaScelta = -1
        Do
            If (iUltimaScelta <> -1) Then
                sel.iElemToSelect = iUltimaScelta
            End If
            sel.ShowDialog()

            If sel.escape = False Then
                iUltimaScelta = sel.iResult
                sComando = sel.sResult

                ' Any result other than the three named commands is also treated as a search, so
                ' only the legend and the two information entries take other branches.
                If sComando = "Ricerca Parola" OrElse (sComando <> "Legenda delle abbreviazioni" AndAlso sComando <> "Informazioni su" AndAlso sComando <> "Condizioni d'uso") Then

                    Dim m1 As New Messaggio
                    Dim inputRequestP As New Winlucy.Dialogs.WinlucyRichiediStringa("Parola da cercare:", "")
                    inputRequestP.Text = "Treccani - Ricerca parola"

                    Dim sParolaDaCercare As String

                    Dim listaParoleCorrispondenti As New ArrayList

' Target of the GoTo jumps below. The prompt is shown again, reusing the same dialog, after an
' empty entry, after no matches, and after escaping the results list.
listenSelString:

                    inputRequestP.ShowDialog()

                    ' Cancel on the prompt returns to the command menu, not out of the method.
                    If inputRequestP.DialogResult = Windows.Forms.DialogResult.Cancel Then Continue Do ' gestione dell'ESCAPE

                    sParolaDaCercare = inputRequestP.Value()

                    If sParolaDaCercare = "" Then
                        m1.sLabel = gsMsg_StringaVuotaNonValida
                        m1.ShowDialog()
                        GoTo listenSelString
                    End If

                    ' The status text is written and sent to braille and speech, and DoEvents lets
                    ' the window repaint before the search blocks the UI thread.
                    WebText.Text = "Ricerca in corso, attendere..."
                    UpdateFirstRowOnBS()
                    Application.DoEvents()

                    If Not listaParoleCorrispondenti Is Nothing Then listaParoleCorrispondenti.Clear()

                    ' Nothing here means the search failed and an error dialog has already been
                    ' shown.
                    listaParoleCorrispondenti = GetAllWordsAndMeaningsMatchingAWordFromMemory(sParolaDaCercare)


                    ' When the result is Nothing this block is skipped and the Exit Do below ends
                    ' the menu, which closes the form. Non-Nothing results never reach that Exit
                    ' Do, because both the no-match case and the results loop leave only by GoTo.
                    If Not listaParoleCorrispondenti Is Nothing Then

                        Dim SelezionaStringa As New SelezionaStringaInLista

                        If listaParoleCorrispondenti.Count = 0 Then
                            m1.sLabel = "Nessuna corrispondenza trovata! Premi invio."
                            m1.ShowDialog()
                            GoTo listenSelString
                        ElseIf listaParoleCorrispondenti.Count = 1 Then
                            ' The label is the count followed by the singular or plural found
                            ' message, e.g. "1" plus gsMsg_spazioTrovato or "12" plus
                            ' gsMsg_spazioTrovati.
                            SelezionaStringa.sLabel = listaParoleCorrispondenti.Count & gsMsg_spazioTrovato
                        Else
                            SelezionaStringa.sLabel = listaParoleCorrispondenti.Count & gsMsg_spazioTrovati
                        End If

                        Dim iIndex As Integer
                        Dim par_sign As PAROLA_E_SIGNIFICATO_TRECCANI
                        Dim sWord As String

                        ' The list shows headwords in result order, so the index the dialog
                        ' returns is also the index into listaParoleCorrispondenti.
                        For iIndex = 0 To listaParoleCorrispondenti.Count - 1

                            ReDim Preserve SelezionaStringa.stringhe(iIndex)
                            SelezionaStringa.stringhe(iIndex) = CType(listaParoleCorrispondenti(iIndex), PAROLA_E_SIGNIFICATO_TRECCANI).sParola

                        Next

                        Dim iIndexParola As Integer

                        iIndexParola = -1
                        ' Results loop: after each viewed meaning the list reopens on the last
                        ' chosen word, and only escape leaves it, back to the prompt.
                        Do
                            If (iIndexParola <> -1) Then
                                SelezionaStringa.iElemToSelect = iIndexParola
                            End If
                            SelezionaStringa.ShowDialog()

                            If SelezionaStringa.escape = False Then
                                iIndexParola = SelezionaStringa.iResult
                                sWord = SelezionaStringa.sResult

                                Dim sSignificato As String
                                ' iIndexParola, not sWord, picks the entry, so duplicate headwords
                                ' in the list still lead to their own meanings.
                                par_sign = listaParoleCorrispondenti(iIndexParola)
                                sSignificato = par_sign.sSignificato
                                ' Abbreviations are expanded only for display; the cached entry
                                ' keeps its original text.
                                sSignificato = ConvertTreccaniAbbreviations(sSignificato)
                                Dim vm As New VisualizzaTesto
                                vm.sTestoDaVisualizzare = sSignificato
                                ' The viewer's automatic reading follows the global gbAutoReadMode
                                ' setting, as in the other branches.
                                vm.bLetturaAutomatica = gbAutoReadMode
                                vm.ShowDialog()

                            Else
                                GoTo listenSelString
                            End If
                        Loop

                    End If
                    Exit Do

                ElseIf sComando = "Legenda delle abbreviazioni" Then

                    ' The viewer is given a resource name instead of text; closing it returns to
                    ' the command menu.
                    Dim vm As New VisualizzaTesto
                    vm.sRisorsaDaVisualizzare = "Legenda Treccani"
                    vm.bLetturaAutomatica = gbAutoReadMode
                    vm.ShowDialog()

                ElseIf sComando = "Informazioni su" Then

                    Dim vm As New VisualizzaTesto
                    vm.sRisorsaDaVisualizzare = "Info Treccani"
                    vm.bLetturaAutomatica = gbAutoReadMode
                    vm.ShowDialog()

                ElseIf sComando = "Condizioni d'uso" Then

                    Dim vm As New VisualizzaTesto
                    vm.sRisorsaDaVisualizzare = "Condizioni uso Treccani"
                    vm.bLetturaAutomatica = gbAutoReadMode
                    vm.ShowDialog()

                End If
            Else
                ' Escape on the command menu is the normal way out; Treccani_Shown then closes the
                ' form.
                Exit Do

            End If
        Loop
    End Sub

    ''' <summary>
    ''' Expands dictionary abbreviations by running every pair of the table through
    ''' StringBuilder.Replace, top to bottom. Each pattern begins with a space, so an abbreviation
    ''' at the very start of the text, or right after a tab or a bracket, is left alone. The match
    ''' is case-sensitive, which is why " ss." and " Ss." have separate expansions.
    ''' </summary>
    Private Function ConvertTreccaniAbbreviations(ByVal s As String) As String

        Dim textBuilder As New StringBuilder(s)

        ' Row order matters because each replacement works on the output of the previous ones.
        ' Multi-word forms come before their parts: " v. tr." becomes " verbo transitivo" before
        ' the " tr." row could turn it into " v. transitivo", and " agg. num." becomes " aggettivo
        ' numerale" before " agg." is applied.
        Dim abbreviations(,) As String = { _
                {" dir. rom.", " diritto romano"}, _
                {" s. f.", " sostantivo femminile"}, _
                {" s. m.", " sostantivo maschile"}, _
                {" part. pres.", " participio presente"}, _
                {" part. pass.", " participio passato"}, _
                {" pred. nom.", " predicato nominale"}, _
                {" agg. num.", " aggettivo numerale"}, _
                {" compl. ogg.", " complemento oggetto"}, _
                {" num. ord.", " numero ordinale"}, _
                {" num. card.", " numero cardinale"}, _
                {" pron. pers.", " pronome personale"}, _
                {" nome pr.", " nome proprio"}, _
                {" prec.", " precedente"}, _
                {" pred. nom.", " predicato nominale"}, _
                {" pred. verb.", " predicato verbale"}, _
                {" pl. m.", " plurale maschile"}, _
                {" pl. f.", " plurale femminile"}, _
                {" radd. sint.", " raddoppiamento sintattico"}, _
                {" pron. rel.", " pronome relativo"}, _
                {" pass. rem.", " passato remoto"}, _
                {" v. tr.", " verbo transitivo"}, _
                {" v. intr.", " verbo intransitivo"}, _
                {" lat. uman.", " latino umanistico"}, _
                {" locuz. verb.", " locuzione verbale"}, _
                {" prep. art.", " preposizione articolata"}, _
                {" locuz. prep.", " locuzione preposizionale"}, _
                {" nome pr. di pers.", " nome proprio di persona"}, _
                {" abbigl.", " abbigliamento"}, _
                {" abl.", " ablativo"}, _
                {" abbr.", " abbreviato"}, _
                {" abruzz.", " abruzzese"}, _
                {" accorc.", " accorciamento"}, _
                {" accr.", " accrescitivo"}, _
                {" accus.", " accusativo"}, _
                {" adattam.", " adattamento"}, _
                {" agg.", " aggettivo"}, _
                {" amer.", " americano"}, _
                {" analogam.", " analogamente"}, _
                {" anat.", " anatomia umana e comparata"}, _
                {" angloamer.", " angloamericano"}, _
                {" anticam.", " anticamente"}, _
                {" antrop.", " antropologia fisica"}, _
                {" arc.", " arcaico"}, _
                {" arred.", " arredamento"}, _
                {" artist.", " artistico"}, _
                {" att.", " attivo"}, _
                {" attrav.", " attraverso"}, _
                {" aus.", " ausiliare"}, _
                {" austr.", " austriaco"}, _
                {" austral.", " australiano"}, _
                {" biz.", " bizantino"}, _
                {" bret.", " bretone"}, _
                {" burocr.", " burocratico"}, _
                {" canad.", " canadese"}, _
                {" cap.", " capitolo"}, _
                {" catal.", " catalano"}, _
                {" celt.", " celtico"}, _
                {" Centr.", " Centrale"}, _
                {" cfr.", " confronta"}, _
                {" cin.", " cinese"}, _
                {" cit.", " citato"}, _
                {" class.", " classico"}, _
                {" comp.", " composto"}, _
                {" compar.", " comparativo"}, _
                {" compl.", " complemento"}, _
                {" comunem.", " comunemente"}, _
                {" concretam.", " concretamente"}, _
                {" condiz.", " condizionale"}, _
                {" cons.", " consonante"}, _
                {" contr.", " contrario"}, _
                {" copul.", " copulativo"}, _
                {" crist.", " cristiano"}, _
                {" dan.", " danese"}, _
                {" dat.", " dativo"}, _
                {" det.", " determinativo"}, _
                {" der.", " derivato"}, _
                {" difett.", " difettivo"}, _
                {" dim.", " diminutivo"}, _
                {" dimostr.", " dimostrativo"}, _
                {" disus.", " disusato"}, _
                {" ebr.", " ebraico"}, _
                {" ecc.", " eccetera"}, _
                {" eccles.", " ecclesiastico"}, _
                {" egiz.", " egiziano"}, _
                {" emil.", " emiliano"}, _
                {" equit.", " equitazione"}, _
                {" es.", " esempio"}, _
                {" esclus.", " esclusivamente"}, _
                {" esclusivam.", " esclusivamente"}, _
                {" fam.", " familiare"}, _
                {" femm.", " femminile"}, _
                {" fior.", " fiorentino"}, _
                {" fisiol.", " fisiologia umana e comparata"}, _
                {" fot.", " fotografia"}, _
                {" fr.", " francese"}, _
                {" frequent.", " frequentativo"}, _
                {" friul.", " friulano"}, _
                {" funz.", " funzione"}, _
                {" fut.", " futuro"}, _
                {" generalm.", " generalmente"}, _
                {" genericam.", " genericamente"}, _
                {" genit.", " genitivo"}, _
                {" genov.", " genovese"}, _
                {" ger.", " gerundio"}, _
                {" germ.", " germanico"}, _
                {" giapp.", " giapponese"}, _
                {" giard.", " giardinaggio"}, _
                {" gio.", " giochi"}, _
                {" giur.", " giuridico"}, _
                {" got.", " gotico"}, _
                {" gloss.", " glossari"}, _
                {" gr.", " greco"}, _
                {" id.", " idem"}, _
                {" imperat.", " imperativo"}, _
                {" imperf.", " imperfetto"}, _
                {" impers.", " impersonale"}, _
                {" impropr.", " impropriamente"}, _
                {" impropriam.", " impropriamente"}, _
                {" indecl.", " indeclinabile"}, _
                {" indef.", " indefinito"}, _
                {" indet.", " indeterminativo"}, _
                {" indic.", " indicativo"}, _
                {" indoeur.", " indoeuropeo"}, _
                {" indost.", " indostano"}, _
                {" inf.", " infinito"}, _
                {" inform.", " informatica"}, _
                {" ingl.", " inglese"}, _
                {" intens.", " intensivo"}, _
                {" interiez.", " interiezione"}, _
                {" interr.", " interrogativo"}, _
                {" intr.", " intransitivo"}, _
                {" invar.", " invariabile"}, _
                {" irland.", " irlandese"}, _
                {" irreg.", " irregolare"}, _
                {" island.", " islandese"}, _
                {" ispanoamer.", " ispanoamericano"}, _
                {" ital.", " italiano"}, _
                {" it.", " italiano"}, _
                {" lat.", " latino"}, _
                {" letteralm.", " letteralmente"}, _
                {" lig.", " ligure"}, _
                {" locuz.", " locuzione"}, _
                {" lomb.", " lombardo"}, _
                {" longob.", " longobardo"}, _
                {" maiusc.", " maiuscolo"}, _
                {" masch.", " maschile"}, _
                {" massm.", " massmedia"}, _
                {" mediev.", " medievale"}, _
                {" Merid.", " Meridionale"}, _
                {" metr.", " metrica"}, _
                {" milan.", " milanese"}, _
                {" milit.", " militare"}, _
                {" minusc.", " minuscolo"}, _
                {" mod.", " moderno"}, _
                {" napol.", " napoletano"}, _
                {" neerl.", " neerlandese"}, _
                {" nomin.", " nominativo"}, _
                {" norv.", " norvegese"}, _
                {" occid.", " occidentale"}, _
                {" oland.", " olandese"}, _
                {" orient.", " orientale"}, _
                {" partic.", " particolare"}, _
                {" particolarm.", " particolarmente"}, _
                {" pegg.", " peggiorativo"}, _
                {" piem.", " piemontese"}, _
                {" pl.", " plurale"}, _
                {" plur.", " plurale"}, _
                {" pol.", " polacco"}, _
                {" pop.", " popolare"}, _
                {" port.", " portoghese"}, _
                {" poss.", " possessivo"}, _
                {" prec.", " precedente"}, _
                {" pag.", " pagina"}, _
                {" pp.", " pagine"}, _
                {" preindoeur.", " preindoeuropeo"}, _
                {" pres.", " presente"}, _
                {" priv.", " privativo"}, _
                {" prof.", " professioni"}, _
                {" prop.", " proposizione"}, _
                {" propr.", " propriamente"}, _
                {" propriam.", " propriamente"}, _
                {" pass. pross.", " passato prossimo"}, _
                {" provenz.", " provenzale"}, _
                {" pseudofr.", " pseudofrancese"}, _
                {" pseudoingl.", " pseudoinglese"}, _
                {" raram.", " raramente"}, _
                {" recipr.", " reciproco"}, _
                {" region.", " regionale"}, _
                {" rifl.", " riflessivo"}, _
                {" rispettivam.", " rispettivamente"}, _
                {" roman.", " romanesco"}, _
                {" sanscr.", " sanscrito"}, _
                {" sc.", " scena"}, _
                {" scand.", " scandinavo"}, _
                {" scient.", " scientifico"}, _
                {" scozz.", " scozzese"}, _
                {" seg.", " seguente"}, _
                {" segg.", " seguenti"}, _
                {" semplicem.", " semplicemente"}, _
                {" serbocr.", " serbocroato"}, _
                {" Settentr.", " Settentrionale"}, _
                {" sicil.", " siciliano"}, _
                {" sign.", " significato"}, _
                {" simil.", " similitudine"}, _
                {" sing.", " singolare"}, _
                {" sinon.", " sinonimo"}, _
                {" slov.", " sloveno"}, _
                {" sogg.", " soggetto"}, _
                {" sottint.", " sottinteso"}, _
                {" sp.", " spagnolo"}, _
                {" spec.", " specialmente"}, _
                {" sport.", " sportivo"}, _
                {" ss.", " santi"}, _
                {" Ss.", " santissimo"}, _
                {" superl.", " superlativo"}, _
                {" sved.", " svedese"}, _
                {" ted.", " tedesco"}, _
                {" telecom.", " telecomunicazioni"}, _
                {" tosc.", " toscano"}, _
                {" tr.", " transitivo"}, _
                {" traduz.", " traduzione"}, _
                {" trascriz.", " trascrizione"}, _
                {" traslitt.", " traslitterazione"}, _
                {" trasp.", " trasporti"}, _
                {" ungh.", " ungherese"}, _
                {" var.", " variante"}, _
                {" ven.", " veneto"}, _
                {" venez.", " veneziano"}, _
                {" veter.", " veterinaria"}, _
                {" vezz.", " vezzeggiativo"}, _
                {" voc.", " vocale"}, _
                {" volg.", " volgare"}, _
                {" vol.", " volume"}, _
                {" voll.", " volumi"}, _
                {" mest.", " mestieri"} _
                }

        ' GetLength(0) is the number of rows; column 0 is searched for and column 1 replaces it.
        For x As Integer = 0 To abbreviations.GetLength(0) - 1
            textBuilder.Replace(abbreviations(x, 0), abbreviations(x, 1))
        Next

        Return textBuilder.ToString()

    End Function


    ''' <summary>
    ''' Maps the first letter of a word to a fixed index range in VocabolarioTreccani. The bounds
    ''' are positions in the list as filled from the TreccaniCRY resource in ascending order. They
    ''' stay valid only while that resource keeps the same entries in the same order. Any change to
    ''' its content means recomputing every pair; bounds past the end of the list give the whole
    ''' list. Nothing or an empty word leaves the caller's bounds as they were.
    ''' </summary>
    Private Sub GetRangeWord(ByVal sParola As String, ByRef startIndex As Integer, ByRef endIndex As Integer)
        Try

            If Not (sParola Is Nothing) AndAlso sParola.Length > 0 Then
                ' Only the first character is lowercased and matched, so "Bar" and "bar" share the
                ' 'b' range. A first character outside a..z, such as a digit or an accented
                ' letter, takes the Case Else range, and the whole list is scanned.
                Dim lettera As String = sParola.Substring(0, 1).ToLower

                Select Case lettera

                    Case "a"
                        startIndex = 0
                        endIndex = 7763
                        Exit Select
                    Case "b"
                        startIndex = 7764
                        endIndex = 11486
                        Exit Select
                    Case "c"
                        startIndex = 11487
                        endIndex = 20059
                        Exit Select
                    Case "d"
                        startIndex = 20060
                        endIndex = 24024
                        Exit Select
                    Case "e"
                        startIndex = 24025
                        endIndex = 27034
                        Exit Select
                    Case "f"
                        startIndex = 27035
                        endIndex = 30473
                        Exit Select
                    Case "g"
                        startIndex = 30474
                        endIndex = 33231
                        Exit Select
                    Case "h"
                        startIndex = 33232
                        endIndex = 33394
                        Exit Select
                    Case "i"
                        startIndex = 33395
                        endIndex = 39127
                        Exit Select
                    Case "j"
                        startIndex = 39128
                        endIndex = 39189
                        Exit Select
                    Case "k"
                        startIndex = 39190
                        endIndex = 39336
                        Exit Select
                    Case "l"
                        startIndex = 39337
                        endIndex = 41639
                        Exit Select
                    Case "m"
                        startIndex = 41640
                        endIndex = 46777
                        Exit Select
                    Case "n"
                        startIndex = 46778
                        endIndex = 48431
                        Exit Select
                    Case "o"
                        startIndex = 48432
                        endIndex = 50573
                        Exit Select
                    Case "p"
                        startIndex = 50574
                        endIndex = 59016
                        Exit Select
                    Case "q"
                        startIndex = 59017
                        endIndex = 59500
                        Exit Select
                    Case "r"
                        startIndex = 59501
                        endIndex = 64275
                        Exit Select
                    Case "s"
                        startIndex = 64276
                        endIndex = 75695
                        Exit Select
                    Case "t"
                        startIndex = 75696
                        endIndex = 79954
                        Exit Select
                    Case "u"
                        startIndex = 79955
                        endIndex = 80781
                        Exit Select
                    Case "v"
                        startIndex = 80782
                        endIndex = 82968
                        Exit Select
                    Case "w"
                        startIndex = 82969
                        endIndex = 83057
                        Exit Select
                    Case "x"
                        startIndex = 83058
                        endIndex = 83146
                        Exit Select
                    Case "y"
                        startIndex = 83147
                        endIndex = 83191
                        Exit Select
                    Case "z"
                        startIndex = 83192
                        ' 'z' has no fixed end and runs to the last entry, however long the list
                        ' is.
                        endIndex = VocabolarioTreccani.Count - 1
                        Exit Select

                    Case Else

                        startIndex = 0
                        endIndex = VocabolarioTreccani.Count - 1
                        Exit Select

                End Select

            End If

            ' A list shorter than the fixed bounds (a dictionary other than the full one) is
            ' scanned whole.
            If startIndex >= VocabolarioTreccani.Count Or endIndex >= VocabolarioTreccani.Count Then startIndex = 0 : endIndex = VocabolarioTreccani.Count - 1

            ' Moves the start back ten positions, e.g. 'c' scans from 11477 instead of 11487, so
            ' the last entries before the letter's fixed start are checked too; the caller's
            ' prefix test discards those that do not match. A start of 10 or less, as for 'a', is
            ' left unchanged, and the end bound is never widened.
            If startIndex > 10 Then
                startIndex -= 10
            End If

        Catch ex As Exception
            ' Any exception falls back to the whole list. With an empty list that is 0..-1, and
            ' the caller's loop then runs zero times.
            startIndex = 0
            endIndex = VocabolarioTreccani.Count - 1
        End Try

    End Sub


    ''' <summary>
    ''' Reads back what SaveAccountSettingsTRECCANI writes: two length-prefixed strings, email then
    ''' password, each passed through DecryptString. Returns False when the file is missing or any
    ''' read or decryption throws. In that case sEmail may already have been set while sPassword has
    ''' not.
    ''' </summary>
    Private Function LoadAccountSettingsTRECCANI(ByRef sEmail As String, ByRef sPassword As String, ByVal nomefile As String) As Boolean

        Dim brAccountSettings As System.IO.BinaryReader = Nothing

        Try

            If Not System.IO.File.Exists(nomefile) Then
                Return False
            End If

            ' Closing the BinaryReader also closes this FileStream, so only the reader is closed
            ' below.
            Dim fsAccountSettings As New System.IO.FileStream(nomefile, IO.FileMode.Open, IO.FileAccess.Read)
            brAccountSettings = New IO.BinaryReader(fsAccountSettings)

            sEmail = DecryptString(brAccountSettings.ReadString)
            sPassword = DecryptString(brAccountSettings.ReadString)

            brAccountSettings.Close()

            Return True

        Catch ex As Exception
            If Not brAccountSettings Is Nothing Then
                brAccountSettings.Close()
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes email then password, each passed through EncryptString, as length-prefixed strings;
    ''' this order must match LoadAccountSettingsTRECCANI. Returns False if any step throws.
    ''' </summary>
    Private Function SaveAccountSettingsTRECCANI(ByVal sEmail As String, ByVal sPassword As String, ByVal nomefile As String) As Boolean

        ' così è meno facile decompilare a "vista" e salvare una password in chiaro
        Dim bwAccountSettings As System.IO.BinaryWriter = Nothing

        Try

            ' An existing file is deleted first because CreateNew fails when the file exists;
            ' together the two steps replace the whole file rather than overwrite part of it.
            If System.IO.File.Exists(nomefile) Then
                System.IO.File.Delete(nomefile)
            End If

            Dim fsAccountSettings As New IO.FileStream(nomefile, IO.FileMode.CreateNew, IO.FileAccess.ReadWrite)
            bwAccountSettings = New IO.BinaryWriter(fsAccountSettings)

            bwAccountSettings.Write(EncryptString(sEmail))
            bwAccountSettings.Write(EncryptString(sPassword))

            bwAccountSettings.Close()

            Return True

        Catch ex As Exception
            If Not bwAccountSettings Is Nothing Then
                bwAccountSettings.Close()
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' File layout: an Int32 user count, then, for each user, four encrypted length-prefixed
    ''' strings: name, email, password and license end date. ConvertDataInformatica2DateTime
    ''' converts the date text into usersdateTimesEndLicense. The four arrays are resized in place
    ''' through ByRef, so index i refers to the same user in each.
    ''' </summary>
    Private Function loadUsersFromFile(ByVal nomeFile As String, ByRef users As String(), ByRef usersEmails As String(), ByRef usersPasswords As String(), ByRef usersdateTimesEndLicense As Date()) As Boolean

        Dim brfile As System.IO.BinaryReader = Nothing
        Dim i, campo As Integer

        Try

            If Not System.IO.File.Exists(nomeFile) Then
                Return False
            End If

            Dim fsDatabase As New System.IO.FileStream(nomeFile, IO.FileMode.Open, IO.FileAccess.Read)
            brfile = New IO.BinaryReader(fsDatabase)

            campo = brfile.ReadInt32()

            ' A count of zero or less returns False without touching the arrays. For a count of 3
            ' the arrays get indices 0..2, and ReDim Preserve keeps any elements the caller's
            ' arrays already held up to that size.
            If campo > 0 Then
                ReDim Preserve users(campo - 1)
                ReDim Preserve usersEmails(campo - 1)
                ReDim Preserve usersPasswords(campo - 1)
                ReDim Preserve usersdateTimesEndLicense(campo - 1)
            Else
                Return False
            End If

            ' An exception part way through returns False with the arrays already resized and
            ' filled up to the failing user.
            For i = 0 To campo - 1
                users(i) = DecryptString(brfile.ReadString())
                usersEmails(i) = DecryptString(brfile.ReadString())
                usersPasswords(i) = DecryptString(brfile.ReadString())
                ConvertDataInformatica2DateTime(DecryptString(brfile.ReadString), usersdateTimesEndLicense(i))
            Next

            brfile.Close()

            Return True

        Catch ex As Exception
            If Not brfile Is Nothing Then
                brfile.Close()
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Looks up credentials in two parallel arrays, comparing both email and password
    ''' case-insensitively. The first entry whose email matches decides the result: its index if the
    ''' password also matches, -2 if not. A later entry with the same email is never examined, and
    ''' -1 means no email matched. usersPasswords must be at least as long as usersEmails.
    ''' </summary>
    Private Function GetUserIndex(ByVal sEmail As String, ByVal sPasswrod As String, ByVal usersEmails As String(), ByVal usersPasswords As String()) As Integer

        For i As Integer = 0 To usersEmails.Count - 1
            If usersEmails(i).ToLower = sEmail.ToLower Then
                If usersPasswords(i).ToLower = sPasswrod.ToLower Then
                    Return i         ' email e password che hanno fornito corrispondono
                Else
                    Return -2        ' email corrisponde a quella di utente registrato, ma password non corrisponde -> errore
                End If
            End If
        Next

        Return -1                    ' utente non registrato

    End Function

End Class
