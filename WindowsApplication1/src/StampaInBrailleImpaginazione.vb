' Lays out a braille text string as fixed-width rows in the BraillePattern array, grouped into
' pages, and stores the page count in ginPagineTotaliStampaBraille. ImpaginaBraille takes one
' token at a time from StampaInBrailleTranscodifica.GetNextWord and appends it to a working line
' of ginCarPerRigaStampaBraille characters. It writes that line out when a line feed arrives, when
' the line fills exactly, or when the next token would overflow it. An overflowing token is cut
' into width-sized pieces when it is longer than a whole line; otherwise it is hyphenated at the
' syllable breaks that SillabaParola derives from a vowel/consonant pattern of the word. When
' gbPageNumber is set, a right-aligned page-number row is inserted at each write point where the
' row count is a multiple of ginRighePerPaginaStampaBraille, and a last pass pads the array to
' whole pages of full-width rows.
Imports System.Windows.Forms
Imports System.IO.Ports
Imports DMSInkjetLib

Module StampaInBrailleImpaginazione

    ''' <summary>
    ''' Must equal the number of entries in RegoleSillabazione, since both scan loops in
    ''' SillabaParola index that array from 0 to this count minus one.
    ''' </summary>
    Const NUM_REGOLE_SILLABAZIONE As Integer = 9

    ''' <summary>
    ''' Y counts as a vowel here; SillabaParola maps each of these letters to V.
    ''' </summary>
    Dim Vocali() As Char = {"A", "E", "I", "O", "U", "Y"}
    ''' <summary>
    ''' Mapped to C by SillabaParola, except S, which is tested before this list and kept as the
    ''' letter S so that the VS and LS rules can see it.
    ''' </summary>
    Dim ConsonantiDure() As Char = {"B", "C", "D", "F", "G", "J", "P", "Q", "S", "T", "V", "W", "X", "Z"}
    ''' <summary>
    ''' H, L, M, N and R are mapped to L, a class the rules treat apart from C.
    ''' </summary>
    Dim ConsonantiLiquide() As Char = {"H", "L", "M", "N", "R"}
    ''' <summary>
    ''' Letter-class patterns; a match starting at position p puts a syllable break just after p, so
    ''' VCV on A-T-E splits A|TE. The two-letter window is tried before the three-letter one at each
    ''' position.
    ''' </summary>
    Dim RegoleSillabazione() As String = {"CC", "VS", "LS", "VCV", "VCL", "LCV", "LCL", "VLV", "LLV"}

    ''' <summary>
    ''' Rebuilds BraillePattern from row 0; each write resizes the array to the current row count,
    ''' so rows left from an earlier call past that count are dropped. Empty or all-blank input
    ''' returns at once and leaves BraillePattern and the page total as they were.
    ''' </summary>
    Public Sub ImpaginaBraille(ByVal sBraille As String)
        Dim iPagina As Integer
        Dim sRigaAttuale As String
        Dim iNumCarRigaAttuale As Integer
        Dim iNumRighe As Integer
        Dim sParolaAttuale As String
        Dim iPosizione As Integer
        Dim bRigaCompletata As Boolean
        Dim dRighePerPagina As Double
        Dim dPagine As Double
        Dim iPagineIntere As Integer
        Dim iNumRigheTotaliSuPagineIntere As Integer

        If sBraille.Trim = "" Then Exit Sub

        iPagina = 1
        sRigaAttuale = ""
        iNumCarRigaAttuale = 0
        iNumRighe = 0
        sParolaAttuale = ""
        iPosizione = 0
        bRigaCompletata = False
        ' iPosizione advances by the length of each returned token, so the tokens must be
        ' consecutive pieces of sBraille for the loop to reach its end.
        While iPosizione < sBraille.Length
            sParolaAttuale = StampaInBrailleTranscodifica.GetNextWord(sBraille, iPosizione)
            iPosizione += sParolaAttuale.Length

            If sParolaAttuale = "" Then
            ElseIf sParolaAttuale = vbLf Then

                'vado a capo
                If gbPageNumber AndAlso iNumRighe Mod ginRighePerPaginaStampaBraille = 0 Then
                    'stampo il numero pagina

                    Dim sNumeroPagina As String = ""
                    ' Page-number row: '#' plus the page counter, right-aligned by left padding to
                    ' the line width, so width 28 and page 3 give 26 spaces then #3. Because it is
                    ' written when the row count is a multiple of the rows per page, it becomes
                    ' the first row of that page.
                    sNumeroPagina = "#" & iPagina
                    sNumeroPagina = Space(ginCarPerRigaStampaBraille - sNumeroPagina.Length) & sNumeroPagina
                    ' Each write grows the array by one slot, keeping earlier rows, and iNumRighe
                    ' follows it.
                    ReDim Preserve BraillePattern(iNumRighe)
                    BraillePattern(iNumRighe) = sNumeroPagina
                    iNumRighe += 1
                    iPagina += 1
                End If

                ' A line that was just written because it filled exactly sets bRigaCompletata, so
                ' the line feed after it adds no empty row; otherwise the current line, possibly
                ' empty and giving a blank row, is written.
                If bRigaCompletata = False Then
                    ReDim Preserve BraillePattern(iNumRighe)
                    BraillePattern(iNumRighe) = sRigaAttuale
                    iNumRighe += 1
                    sRigaAttuale = ""
                    iNumCarRigaAttuale = 0
                End If

                ' Reset so a second consecutive line feed produces a blank row.
                bRigaCompletata = False

            ElseIf iNumCarRigaAttuale + sParolaAttuale.Length > ginCarPerRigaStampaBraille Then
                'la parola supera i limiti di riga

                bRigaCompletata = False

                ' Token longer than a whole line: any partial current line is written first, then
                ' the token is cut into width-sized pieces.
                If sParolaAttuale.Length > ginCarPerRigaStampaBraille Then
                    If sRigaAttuale <> "" Then
                        If gbPageNumber AndAlso iNumRighe Mod ginRighePerPaginaStampaBraille = 0 Then
                            Dim sNumeroPagina As String = "#" & iPagina
                            sNumeroPagina = Space(ginCarPerRigaStampaBraille - sNumeroPagina.Length) & sNumeroPagina
                            ReDim Preserve BraillePattern(iNumRighe)
                            BraillePattern(iNumRighe) = sNumeroPagina
                            iNumRighe += 1
                            iPagina += 1
                        End If
                        ReDim Preserve BraillePattern(iNumRighe)
                        BraillePattern(iNumRighe) = sRigaAttuale
                        iNumRighe += 1
                        sRigaAttuale = ""
                        iNumCarRigaAttuale = 0
                    End If
                    'caso particolare in cui la parola e' lunga quanto una riga
                    'intera o non sta neppure nell'ultima riga.
                    'occorre prima di tutto dividerla in frammenti e fare un ciclo
                    'fino al penultimo frammento, poi tritare l'ultimo,
                    'poi lasciare l'ultimo frammento nella riga attuale


                    '1. divido la parola
                    Dim lstParole As New List(Of String)
                    ' The loop step equals the width, since Next adds 1 after the explicit jump of
                    ' width minus 1. With width 10 and a 23-character token the pieces start at 0,
                    ' 10 and 20, giving 10, 10 and 3 characters.
                    For i As Integer = 0 To sParolaAttuale.Length - 1
                        ' Takes a full width while more than a width remains; otherwise the
                        ' remainder, which can be exactly one width long.
                        If (sParolaAttuale.Length - i) > ginCarPerRigaStampaBraille Then
                            lstParole.Add(sParolaAttuale.Substring(i, ginCarPerRigaStampaBraille))
                        Else
                            'inserisci quello che resta
                            lstParole.Add(sParolaAttuale.Substring(i))
                        End If

                        i += ginCarPerRigaStampaBraille - 1
                    Next

                    '2. faccio il ciclo su tutte le parole tranne l'ultima
                    Dim sFrammentoParola As String = ""
                    ' Every piece but the last is written as a whole row, each with the
                    ' page-number check.
                    For i As Integer = 0 To lstParole.Count - 2
                        sFrammentoParola = lstParole(i)
                        'stampo la parola sulla pagina attuale
                        If gbPageNumber AndAlso iNumRighe Mod ginRighePerPaginaStampaBraille = 0 Then
                            'stampo il numero pagina

                            Dim sNumeroPagina As String = ""
                            sNumeroPagina = "#" & iPagina
                            sNumeroPagina = Space(ginCarPerRigaStampaBraille - sNumeroPagina.Length) & sNumeroPagina
                            ReDim Preserve BraillePattern(iNumRighe)
                            BraillePattern(iNumRighe) = sNumeroPagina
                            iNumRighe += 1
                            iPagina += 1
                        End If
                        ReDim Preserve BraillePattern(iNumRighe)
                        BraillePattern(iNumRighe) = sFrammentoParola
                        iNumRighe += 1
                    Next

                    '3. prendo l'ultima parola ed analizzo i casi possibili
                    sFrammentoParola = lstParole(lstParole.Count - 1)
                    ' A last piece of exactly one width is written as a full row; a shorter one
                    ' becomes the start of the next line so that following tokens are appended to
                    ' it.
                    If sFrammentoParola.Length = ginCarPerRigaStampaBraille Then
                        'stampo la parola sulla pagina attuale
                        If gbPageNumber AndAlso iNumRighe Mod ginRighePerPaginaStampaBraille = 0 Then
                            'stampo il numero pagina

                            Dim sNumeroPagina As String = ""
                            sNumeroPagina = "#" & iPagina
                            sNumeroPagina = Space(ginCarPerRigaStampaBraille - sNumeroPagina.Length) & sNumeroPagina
                            ReDim Preserve BraillePattern(iNumRighe)
                            BraillePattern(iNumRighe) = sNumeroPagina
                            iNumRighe += 1
                            iPagina += 1
                        End If
                        ReDim Preserve BraillePattern(iNumRighe)
                        BraillePattern(iNumRighe) = sFrammentoParola
                        iNumRighe += 1

                        'ci resta da preparare lo spazio per la riga successiva
                        sRigaAttuale = ""
                        iNumCarRigaAttuale = 0
                    Else
                        'è la parola che mi entrerà nella prossima riga
                        sRigaAttuale = sFrammentoParola
                        iNumCarRigaAttuale = sFrammentoParola.Length

                    End If
                Else

                    'lo spazio disponibile in una riga non basta per la parola che si vuole inserire
                    'sillabo la parola
                    Dim aSillabe() As String = Nothing
                    ' Token fits in one line but not in the space left: it is split at syllable
                    ' breaks so that its first part can end this line with a hyphen.
                    aSillabe = SillabaParola(sParolaAttuale)

                    'ottengo colonna dalla quale scendere capo con numeri sotto
                    Dim iUltimaSillabaInRiga As Integer = 0

                    Dim sSillabeAccumulate As String = ""
                    Dim sFraseFineriga As String = ""
                    Dim sFraseInizioNuovaRiga As String = ""
                    If aSillabe IsNot Nothing Then
                        ' Syllables are accumulated until the line plus one hyphen column would
                        ' pass the width. With width 20, 15 characters used and syllables CA, SA,
                        ' LE: CA gives 18 and CASA gives 20, both allowed, but CASALE gives 22, so
                        ' CASA- ends the line and LE starts the next.
                        For j As Integer = 0 To aSillabe.Length - 1
                            sSillabeAccumulate += aSillabe(j)

                            'se con l'aggiunta della prossima sillaba posso sforare nella riga successiva mi fermo qui
                            If iNumCarRigaAttuale + sSillabeAccumulate.Length + 1 > ginCarPerRigaStampaBraille Then
                                ' If even the first syllable and its hyphen do not fit, nothing is
                                ' split.
                                If j <= 0 Then Exit For

                                iUltimaSillabaInRiga = j - 1
                                For m As Integer = 0 To iUltimaSillabaInRiga
                                    sFraseFineriga += aSillabe(m)
                                Next
                                For m As Integer = iUltimaSillabaInRiga + 1 To aSillabe.Length - 1
                                    sFraseInizioNuovaRiga += aSillabe(m)
                                Next
                                Exit For
                            End If
                        Next
                    End If

                    ' sFraseFineriga stays empty when the first syllable did not fit or
                    ' SillabaParola returned Nothing; then the whole token moves to the next line.
                    If sFraseFineriga <> "" Then
                        sRigaAttuale += sFraseFineriga & "-"
                        iNumCarRigaAttuale += sFraseFineriga.Length + 1
                    Else
                        'caso particolare in cui la parola è più lunga dell'intera riga e non si riesce neppure a mandarla nella riga successiva
                        'perché dovrebbe sforare in troppe righe
                        'in questo caso la scrivo a capo
                        sFraseInizioNuovaRiga = sParolaAttuale
                    End If


                    '****** Praticamente sto facendo un padding con spazi  *********
                    If ginCarPerRigaStampaBraille > iNumCarRigaAttuale Then
                        ' The row being closed is right-padded with spaces to the full width
                        ' before it is written.
                        sRigaAttuale += Space(ginCarPerRigaStampaBraille - iNumCarRigaAttuale)
                    End If

                    If gbPageNumber AndAlso iNumRighe Mod ginRighePerPaginaStampaBraille = 0 Then
                        'stampo il numero pagina

                        Dim sNumeroPagina As String = ""
                        sNumeroPagina = "#" & iPagina
                        sNumeroPagina = Space(ginCarPerRigaStampaBraille - sNumeroPagina.Length) & sNumeroPagina
                        ReDim Preserve BraillePattern(iNumRighe)
                        BraillePattern(iNumRighe) = sNumeroPagina
                        iNumRighe += 1
                        iPagina += 1
                    End If
                    ReDim Preserve BraillePattern(iNumRighe)
                    BraillePattern(iNumRighe) = sRigaAttuale
                    iNumRighe += 1

                    ' A lone leftover space is not carried, so the next line does not start with a
                    ' blank.
                    If sFraseInizioNuovaRiga <> " " Then
                        'nella prossima riga mando solo se va a capo
                        sRigaAttuale = sFraseInizioNuovaRiga
                        iNumCarRigaAttuale = sFraseInizioNuovaRiga.Length
                    Else
                        sRigaAttuale = ""
                        iNumCarRigaAttuale = 0
                    End If

                End If

            Else 'la parola entra nella riga attuale

                bRigaCompletata = False

                ' A space token at the start of an empty line is dropped, so wrapped lines do not
                ' begin with a blank.
                If sRigaAttuale = "" And (sParolaAttuale = " ") Then

                Else
                    sRigaAttuale += sParolaAttuale
                    iNumCarRigaAttuale += sParolaAttuale.Length

                    ' A line filled exactly is written at once and marked, so that a following
                    ' line feed does not add an empty row.
                    If iNumCarRigaAttuale = ginCarPerRigaStampaBraille Then
                        bRigaCompletata = True
                        If gbPageNumber AndAlso iNumRighe Mod ginRighePerPaginaStampaBraille = 0 Then
                            'stampo il numero pagina

                            Dim sNumeroPagina As String = ""
                            sNumeroPagina = "#" & iPagina
                            sNumeroPagina = Space(ginCarPerRigaStampaBraille - sNumeroPagina.Length) & sNumeroPagina
                            ReDim Preserve BraillePattern(iNumRighe)
                            BraillePattern(iNumRighe) = sNumeroPagina
                            iNumRighe += 1
                            iPagina += 1
                        End If
                        ReDim Preserve BraillePattern(iNumRighe)
                        BraillePattern(iNumRighe) = sRigaAttuale
                        iNumRighe += 1
                        sRigaAttuale = ""
                        iNumCarRigaAttuale = 0
                    End If
                End If

            End If


        End While
        'una volta inseriti tutte parole stampo l'ultima se c'è e non è solo una serie di spazi
        If sRigaAttuale.Trim() <> "" Then
            If gbPageNumber AndAlso iNumRighe Mod ginRighePerPaginaStampaBraille = 0 Then
                'stampo il numero pagina

                Dim sNumeroPagina As String = ""
                sNumeroPagina = "#" & iPagina
                sNumeroPagina = Space(ginCarPerRigaStampaBraille - sNumeroPagina.Length) & sNumeroPagina
                ReDim Preserve BraillePattern(iNumRighe)
                BraillePattern(iNumRighe) = sNumeroPagina
                iNumRighe += 1
                iPagina += 1
            End If
            ' Writes the last open line; one holding only spaces was skipped by the test above, so
            ' no trailing blank row is added.
            ReDim Preserve BraillePattern(iNumRighe)
            BraillePattern(iNumRighe) = sRigaAttuale
            iNumRighe += 1
        End If

        'pulizia dei caratteri a capo che si sono introdotti nel processo ed occorre riparare
        'e riempimento di spazzi vuotni a fine riga se le righe sono più corte
        If Not BraillePattern Is Nothing Then
            ' Removes CR and LF characters that tokens carried into rows: CRLF pairs first, then
            ' lone CR and LF.
            For i As Integer = 0 To BraillePattern.Count - 1
                BraillePattern(i) = BraillePattern(i).Replace(vbCrLf, "")
                BraillePattern(i) = BraillePattern(i).Replace(vbCr, "")
                BraillePattern(i) = BraillePattern(i).Replace(vbLf, "")
            Next

            ' The page count is the ceiling of rows over rows per page: 61 rows at 28 per page
            ' give 2.18, whose floor is 2 with a nonzero fraction, so 3 pages.
            Dim dNumRighe As Double = iNumRighe
            dRighePerPagina = ginRighePerPaginaStampaBraille
            dPagine = dNumRighe / dRighePerPagina
            Dim decResto As Decimal = CDec(dPagine - Math.Floor(dPagine))
            iPagineIntere = CInt(Math.Floor(dPagine))
            If decResto = 0 Then
                ginPagineTotaliStampaBraille = iPagineIntere
            Else
                ginPagineTotaliStampaBraille = iPagineIntere + 1
            End If
            ' Rows needed to fill every page, so 3 pages of 28 rows give 84.
            iNumRigheTotaliSuPagineIntere = ginPagineTotaliStampaBraille * ginRighePerPaginaStampaBraille

            ' Grows the array to whole pages; the new slots are Nothing until the next loop fills
            ' them with a blank row of full width.
            ReDim Preserve BraillePattern(iNumRigheTotaliSuPagineIntere - 1)

            'riempimento dell'intera pagina con spazi nel caso ci sia qualche spazio non riempito con un oggetto
            For i As Integer = 0 To BraillePattern.Length - 1
                If BraillePattern(i) Is Nothing Then
                    BraillePattern(i) = Space(ginCarPerRigaStampaBraille)
                End If
            Next

            ' Rows shorter than the width are right-padded with spaces so they reach exactly the
            ' width; longer rows are left as they are.
            For i As Integer = 0 To BraillePattern.Length - 1
                If BraillePattern(i).Length < ginCarPerRigaStampaBraille Then
                    Dim iLunghezzaRigaAttuale As Integer = BraillePattern(i).Length
                    Dim iLunghezzaDaRiempireConSpazi As Integer = ginCarPerRigaStampaBraille - iLunghezzaRigaAttuale
                    BraillePattern(i) = BraillePattern(i) & Space(iLunghezzaDaRiempireConSpazi)
                End If
                BraillePattern(i) = BraillePattern(i).Replace(vbLf, "")
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the word cut at syllable breaks, in order, or Nothing when no break is found or any
    ''' exception occurs. Breaks come from matching RegoleSillabazione against a string with one
    ''' class letter per character, not from the letters themselves.
    ''' </summary>
    Function SillabaParola(parola As String) As String()
        Try
            Dim aSillabe() As String = Nothing
            Dim aPosSillabe() As Integer = Nothing

            'trasforma la parola in sequenza
            Dim sequenza As String = ""
            ' Builds the class string: V for vowels, C for hard consonants, L for liquids, S kept
            ' as is, and any other character copied in upper case so that it matches no rule.
            ' CASALE becomes CVSVLV.
            For i As Integer = 0 To parola.Length - 1
                Dim c As Char = parola.Substring(i, 1).ToUpper
                ' S is tested first because it is also in ConsonantiDure.
                If c = "S" Then
                    sequenza += c
                Else
                    If Vocali.Contains(c) Then
                        sequenza += "V"
                    ElseIf ConsonantiDure.Contains(c) Then
                        sequenza += "C"
                    ElseIf ConsonantiLiquide.Contains(c) Then
                        sequenza += "L"
                    Else
                        sequenza += c
                    End If
                End If
            Next

            ' StrTmp(iPosizione) always points at the same character as sequenza(pos): with no
            ' match both advance by one, and with a match StrTmp is cut to start at the new pos
            ' and iPosizione is reset to 0. So the rules are tried at each position pos in turn.
            Dim StrTmp As String = sequenza
            Dim iNumSillabe As Integer = -1
            Dim pos As Integer = 0
            Dim iPosizione As Integer = 0
            Do
                Dim StrToCheck As String = ""
                Dim StrToCheck3 As String = ""
                Dim bStrTrovato As Boolean = False
                Dim b3StrTrovato As Boolean = False
                ' Two-letter window first; it can only match the two-letter rules.
                If StrTmp.Length - iPosizione > 1 Then
                    StrToCheck = StrTmp.Substring(iPosizione, 2)
                    For i As Integer = 0 To NUM_REGOLE_SILLABAZIONE - 1
                        If StrToCheck = RegoleSillabazione(i) Then
                            iNumSillabe += 1
                            ReDim Preserve aPosSillabe(iNumSillabe)
                            ' The break is recorded after the first letter of the match, at index
                            ' pos+1; since pos rises on every pass, the breaks rise strictly and
                            ' no syllable is empty.
                            aPosSillabe(iNumSillabe) = pos + 1
                            bStrTrovato = True
                            Exit For
                        End If
                    Next
                End If
                ' Three-letter window, tried only when no two-letter rule matched at this
                ' position.
                If bStrTrovato = False AndAlso StrTmp.Length - iPosizione > 2 Then
                    StrToCheck3 = StrTmp.Substring(iPosizione, 3)
                    For i As Integer = 0 To NUM_REGOLE_SILLABAZIONE - 1
                        If StrToCheck3 = RegoleSillabazione(i) Then
                            iNumSillabe += 1
                            ReDim Preserve aPosSillabe(iNumSillabe)
                            aPosSillabe(iNumSillabe) = pos + 1
                            b3StrTrovato = True
                            Exit For
                        End If
                    Next
                End If
                ' The loop stops once pos reaches the last index. Trace for CVSVLV: VS matches at
                ' pos 1, giving break 2; VLV matches at pos 3, giving break 4; nothing else
                ' matches, so CASALE splits into CA, SA, LE.
                If bStrTrovato = False And b3StrTrovato = False Then
                    pos += 1
                    iPosizione += 1
                Else
                    iPosizione = 0
                    pos += 1
                    'nella prossima iterazione do la nuova conformazione da esaminare
                    StrTmp = sequenza.Substring(pos)
                End If


            Loop While pos < parola.Length - 1
            'separa la parola in base alle posizioni delle sillabe
            If aPosSillabe IsNot Nothing Then
                ' One more piece than breaks, so breaks 2 and 4 in CASALE give three pieces.
                ReDim Preserve aSillabe(aPosSillabe.Length)
                Dim p As Integer = 0
                ' The first piece runs from the start to the first break, middle pieces run
                ' between consecutive breaks, and the last runs from the final break to the end.
                aSillabe(p) = parola.Substring(0, aPosSillabe(0))
                p += 1
                For i As Integer = 0 To aPosSillabe.Length - 1
                    If i < aPosSillabe.Length - 1 Then
                        aSillabe(p) = parola.Substring(aPosSillabe(i), aPosSillabe(i + 1) - aPosSillabe(i))
                        p += 1
                    End If
                Next
                aSillabe(p) = parola.Substring(aPosSillabe(aPosSillabe.Length - 1))
            End If
            Return aSillabe
        Catch ex As Exception
            ' Any exception yields Nothing, which ImpaginaBraille handles by moving the whole word
            ' to the next line.
            Return Nothing
        End Try
    End Function

End Module
