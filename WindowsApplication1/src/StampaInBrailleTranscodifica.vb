''' <summary>
''' Converts plain text into the string sent to a braille printer: it marks number runs with "#" and
''' capitals with "$", rewrites dates and some symbols, and builds an ink copy aligned with it.
''' ConvertiStringaInBraille normalizes quotes, splits the text into words and single spaces with
''' GetNextWord, converts each piece with ConvertWordToBraille, and left-pads each ink word so both
''' outputs line up. CreateInkPatternFromBraillePattern works the other way over the shared
''' Common.BraillePattern array, stripping those markers into Common.InkPattern.
''' OnlyLettersAndNumbers stands alone and is not called by the other methods here.
''' </summary>
Module StampaInBrailleTranscodifica

    ''' <summary>
    ''' funzione riservata alla sola trascodifica per la stampante braille Mime/Index
    ''' </summary>
    ''' <param name="s">stringa da trascodificare</param>
    ''' <param name="sBrl">stringa trascodificata in output</param>
    ''' <param name="sInk">stringa in essi rispetto alla s iniziale</param>
    Public Sub ConvertiStringaInBraille(ByVal s As String, ByRef sBrl As String, Optional ByRef sInk As String = "")

        ' Empty input clears both outputs, including the optional sInk, and returns before any
        ' processing.
        If s = "" Then
            sBrl = ""
            sInk = ""
            Exit Sub
        End If

        Dim nextWord As String = ""
        Dim strBraille As String = ""
        Dim strBrailleElement As String = ""
        Dim strInkElement As String = ""

        ' Curly double quotes become straight ones first so that the next two replacements see
        ' them: a quote after a space becomes «, a quote before a space becomes ». For example 'a
        ' "b" c' becomes 'a «b» c', while a quote at the very start or end of s stays straight.
        s = s.Replace("“", Chr(34))
        s = s.Replace("”", Chr(34))
        s = s.Replace(" " & Chr(34), " «")
        s = s.Replace(Chr(34) & " ", "» ")
        s = s.Replace("’", "'")
        s = s.Replace("‘", "'")

        Dim index As Integer = 0

        ' While index < s.Length, GetNextWord always returns at least one character, either a word
        ' or a single space, so index advances and the loop ends.
        Do While (index < s.Length)

            nextWord = GetNextWord(s, index)
            Dim len As Integer = nextWord.Length
            index += len

            If nextWord <> "" Then
                strBrailleElement = ConvertWordToBraille(nextWord)
                strBraille += strBrailleElement

                Dim strBrlLen As Integer = strBrailleElement.Length
                ' The ink piece is left-padded by however many characters the conversion added, so
                ' each word in sInk ends at the same column as its braille form; "Roma" becomes
                ' "$Roma" and its ink becomes " Roma".
                If strBrlLen - len > 0 Then
                    strInkElement += Space(strBrlLen - len) & nextWord
                Else
                    strInkElement += nextWord
                End If
            End If
        Loop

        sBrl = strBraille
        sInk = strInkElement
    End Sub

    ''' <summary>
    ''' Reads from indexStart up to the next separator or whitespace, keeping punctuation inside the
    ''' word. A leading space is returned alone, so callers get words and spaces as alternating
    ''' tokens. indexStart is not changed, and the caller advances by the returned length.
    ''' </summary>
    Public Function GetNextWord(ByVal s As String, ByRef indexStart As Integer) As String

        Dim ret As String = ""
        Dim c As Char

        Dim index As Integer = indexStart
        Dim nCaratteri As Integer = 0

        Do
            If index >= s.Length Then
                Exit Do
            End If

            c = s.Substring(index, 1)

            If Char.IsPunctuation(c) Then
                ' è punteggiatura

            ElseIf Char.IsSeparator(c) Then
                ' è spazio
                If nCaratteri = 0 Then
                    ' Only a space that starts the token is kept. A space that ends a word is left
                    ' for the next call.
                    ret += c
                End If

                Return ret

            ElseIf Char.IsWhiteSpace(c) Then
                ' è spazio
                If nCaratteri = 0 Then
                    ret += c
                End If

                Return ret

            End If

            ret += c
            nCaratteri += 1

            index += 1
        Loop

        Return ret

    End Function

    ''' <summary>
    ''' Replaces symbols, handles single characters, and strips up to two trailing punctuation marks
    ''' and one leading punctuation or separator character. It then tries the date, number,
    ''' letters-only and mixed conversions in that order, re-attaching the stripped characters
    ''' around the result.
    ''' </summary>
    Public Function ConvertWordToBraille(ByVal s As String) As String

        ' These replacements run before the length checks below, so "%" alone becomes "#°" and is
        ' treated as a two-character word.
        s = s.Replace("©", "(c)")
        s = s.Replace("®", "(r)")
        s = s.Replace("™", "tm")
        s = s.Replace("±", "+-")
        s = s.Replace("€", "E.")
        s = s.Replace("%", "#°")
        s = s.Replace("‰", "#°°")
        s = s.Replace("n°", "n'")
        s = s.Replace("N°", "N'")

        ' A single character gets "#" if numeric ("7" → "#7") or "$" if uppercase ("A" → "$A").
        ' Any other single character is returned unchanged.
        If s.Length = 0 Then
            Return ""

        ElseIf s.Length = 1 Then
            If IsNumeric(s) Then
                Return "#" & s
            Else
                If Char.IsUpper(s) Then
                    s = "$" & s
                End If
                Return s
            End If

        End If

        Dim _before As String

        ' From here s has at least two characters, so both substrings are in range.
        Dim _c1 As String = s.Substring(s.Length - 1, 1)
        Dim _c2 As String = s.Substring(s.Length - 2, 1)

        ' When the last two characters are both punctuation, both are removed and kept in _c2 and
        ' _c1, but a two-character word such as "?!" is returned unchanged. Otherwise at most one
        ' trailing mark is removed, and unused slots become "" so the final concatenation adds
        ' nothing.
        If Char.IsPunctuation(_c2) And Char.IsPunctuation(_c1) Then
            If s.Length = 2 Then
                Return s
            ElseIf s.Length > 2 Then
                s = s.Substring(0, s.Length - 2)
            End If

        Else

            If Char.IsPunctuation(_c1) Then
                s = s.Substring(0, s.Length - 1)
            Else
                _c1 = ""
            End If
            _c2 = ""

        End If

        _before = ""

        ' A leading punctuation or separator character moves into _before. For "«Roma»," this
        ' gives _before "«", s "Roma" and the result "«$Roma»,". For "..." it leaves s empty, and
        ' the letters-only branch returns "...".
        _before = s.Substring(0, 1)
        If Char.IsPunctuation(_before) Or Char.IsSeparator(_before) Then
            s = s.Substring(1, s.Length - 1)
        Else
            _before = ""
        End If

        Dim d As Date

        ' Strings of six or more characters are tried as dates in the current culture. With
        ' NoCurrentDateDefault, a time-only string parses to the minimum date, which the MinValue
        ' check rejects. A match is written as "#dd-#mm-#yyyy", with day and month zero-padded.
        If s.Length >= 6 Then
            d = New Date

            Try
                If Date.TryParse(s, System.Globalization.CultureInfo.CurrentCulture, System.Globalization.DateTimeStyles.NoCurrentDateDefault, d) AndAlso d.Date <> Date.MinValue.Date Then

                    Dim sGiorno As String = d.Day.ToString
                    Dim sMese As String = d.Month.ToString
                    Dim sAnno As String = d.Year.ToString

                    If sGiorno.Length = 1 Then sGiorno = "0" & sGiorno
                    If sMese.Length = 1 Then sMese = "0" & sMese

                    Return _before & "#" & sGiorno & "-#" & sMese & "-#" & sAnno & _c2 & _c1

                End If
            Catch ex As Exception

            End Try

        End If

        ' Anything IsNumeric accepts gets one leading "#"; for example "123." is split to "123"
        ' and returns "#123.".
        If IsNumeric(s) Then
            Return _before & "#" & s & _c2 & _c1
        End If

        Dim numCaratteri As Integer

        Dim isSoloLettere As Boolean = True
        Dim isPrimaMaiuscola As Boolean = False
        Dim cc As String
        Dim stringFinale As String = ""

        ' This first pass only classifies the word: it checks whether every character is a letter
        ' and whether the first one is uppercase.
        For numCaratteri = 0 To s.Length - 1

            cc = s.Substring(numCaratteri, 1)

            If Not (Char.IsLetter(cc)) Then
                isSoloLettere = False
            End If

            If numCaratteri = 0 And Char.IsUpper(cc) Then
                isPrimaMaiuscola = True
            End If

        Next

        ' A word made only of letters keeps its case and gets a single "$" for an initial capital;
        ' later capitals are not marked.
        If isSoloLettere Then

            If isPrimaMaiuscola Then
                Return _before & "$" & s & _c2 & _c1
            Else
                Return _before & s & _c2 & _c1
            End If

        End If

        Dim isPrecLettera As Boolean = False
        Dim isPrecNumero As Boolean = False

        Dim stringa As String

        ' A mixed word is rebuilt run by run. The first letter of each letter run is lowered and
        ' gets "$" when it was an uppercase first character or follows a digit. The first digit of
        ' a digit run gets "#", and the digit flag is cleared only by a character that is neither
        ' letter nor digit. Example: "A12b" → "$a#12$b".
        For numCaratteri = 0 To s.Length - 1

            cc = s.Substring(numCaratteri, 1)

            If Char.IsLetter(cc) Then

                ' al che è lettera

                If isPrecLettera = False Then
                    'è il primo carattere alfa di una pseudostringa

                    isPrecLettera = True

                    If numCaratteri = 0 And Char.IsUpper(cc) Then
                        stringFinale += "$" & cc.ToLower

                    ElseIf numCaratteri > 0 Then

                        If Char.IsNumber(s.Substring(numCaratteri - 1, 1)) Then
                            stringFinale += "$" & cc.ToLower
                        Else
                            stringFinale += cc.ToLower
                        End If

                    Else
                        stringFinale += cc.ToLower
                    End If

                Else
                    'non è il primo carattere alfa di una pseudostringa
                    stringFinale += cc

                End If

            Else

                'non è lettera

                isPrecLettera = False

                If cc >= "0" And cc <= "9" Then

                    ' è la seconda cifra di una pseudocifra

                    If isPrecNumero = False Then
                        isPrecNumero = True
                        stringFinale += "#" & cc

                    Else
                        stringFinale += cc

                    End If

                Else
                    ' neppure numero....

                    isPrecNumero = False

                    ' Other characters, such as "-" or "/", are copied unchanged, and the next
                    ' digit starts a new "#" run.
                    stringFinale += cc

                End If

            End If

        Next

        stringa = stringFinale

        Return _before & stringa & _c2 & _c1

    End Function

    ''' <summary>
    ''' Returns True as soon as s has shown at least one ASCII letter of either case and one ASCII
    ''' digit, in any order. It does not check that other characters are absent, so "a-1" gives
    ''' True, while an empty string or one lacking either kind gives False.
    ''' </summary>
    Public Function OnlyLettersAndNumbers(ByVal s As String) As Boolean

        Dim isPrecLettera As Boolean = False
        Dim isPrecNumero As Boolean = False

        Dim cc As Char

        Dim i As Integer

        For i = 0 To s.Length - 1

            cc = s.Substring(i, 1).ToLower

            If cc >= "a" And cc <= "z" Then
                ' è lettera
                isPrecLettera = True
            End If

            If cc >= "0" And cc <= "9" Then

                ' è numero
                isPrecNumero = True

            End If

            If isPrecNumero And isPrecLettera Then Return True
        Next

        Return False

    End Function

    Public Sub CreateInkPatternFromBraillePattern()
        ' InkPattern is resized to the length of BraillePattern, keeping existing entries, before
        ' each entry is rebuilt from its braille counterpart.
        ReDim Preserve Common.InkPattern(Common.BraillePattern.Length - 1)
        For conta As Integer = 0 To Common.BraillePattern.Length - 1
            Dim cc As String = Common.BraillePattern(conta)
            ' "#" is removed only directly before a digit, so the "#" in "#°" stays. "$$" forms
            ' are replaced before "$" forms so "$$a" leaves no stray "$"; for example "$$ab#12"
            ' becomes "Ab12".
            cc = cc.Replace("#0", "0")
            cc = cc.Replace("#1", "1")
            cc = cc.Replace("#2", "2")
            cc = cc.Replace("#3", "3")
            cc = cc.Replace("#4", "4")
            cc = cc.Replace("#5", "5")
            cc = cc.Replace("#6", "6")
            cc = cc.Replace("#7", "7")
            cc = cc.Replace("#8", "8")
            cc = cc.Replace("#9", "9")

            cc = cc.Replace("$$a", "A")
            cc = cc.Replace("$$b", "B")
            cc = cc.Replace("$$c", "C")
            cc = cc.Replace("$$d", "D")
            cc = cc.Replace("$$e", "E")
            cc = cc.Replace("$$f", "F")
            cc = cc.Replace("$$g", "G")
            cc = cc.Replace("$$h", "H")
            cc = cc.Replace("$$i", "I")
            cc = cc.Replace("$$j", "J")
            cc = cc.Replace("$$k", "K")
            cc = cc.Replace("$$l", "L")
            cc = cc.Replace("$$m", "M")
            cc = cc.Replace("$$n", "N")
            cc = cc.Replace("$$o", "O")
            cc = cc.Replace("$$p", "P")
            cc = cc.Replace("$$q", "Q")
            cc = cc.Replace("$$r", "R")
            cc = cc.Replace("$$s", "S")
            cc = cc.Replace("$$t", "T")
            cc = cc.Replace("$$u", "U")
            cc = cc.Replace("$$v", "V")
            cc = cc.Replace("$$w", "W")
            cc = cc.Replace("$$x", "X")
            cc = cc.Replace("$$y", "Y")
            cc = cc.Replace("$$z", "Z")

            cc = cc.Replace("$$A", "A")
            cc = cc.Replace("$$B", "B")
            cc = cc.Replace("$$C", "C")
            cc = cc.Replace("$$D", "D")
            cc = cc.Replace("$$E", "E")
            cc = cc.Replace("$$F", "F")
            cc = cc.Replace("$$G", "G")
            cc = cc.Replace("$$H", "H")
            cc = cc.Replace("$$I", "I")
            cc = cc.Replace("$$J", "J")
            cc = cc.Replace("$$K", "K")
            cc = cc.Replace("$$L", "L")
            cc = cc.Replace("$$M", "M")
            cc = cc.Replace("$$N", "N")
            cc = cc.Replace("$$O", "O")
            cc = cc.Replace("$$P", "P")
            cc = cc.Replace("$$Q", "Q")
            cc = cc.Replace("$$R", "R")
            cc = cc.Replace("$$S", "S")
            cc = cc.Replace("$$T", "T")
            cc = cc.Replace("$$U", "U")
            cc = cc.Replace("$$V", "V")
            cc = cc.Replace("$$W", "W")
            cc = cc.Replace("$$X", "X")
            cc = cc.Replace("$$Y", "Y")
            cc = cc.Replace("$$Z", "Z")

            cc = cc.Replace("$a", "A")
            cc = cc.Replace("$b", "B")
            cc = cc.Replace("$c", "C")
            cc = cc.Replace("$d", "D")
            cc = cc.Replace("$e", "E")
            cc = cc.Replace("$f", "F")
            cc = cc.Replace("$g", "G")
            cc = cc.Replace("$h", "H")
            cc = cc.Replace("$i", "I")
            cc = cc.Replace("$j", "J")
            cc = cc.Replace("$k", "K")
            cc = cc.Replace("$l", "L")
            cc = cc.Replace("$m", "M")
            cc = cc.Replace("$n", "N")
            cc = cc.Replace("$o", "O")
            cc = cc.Replace("$p", "P")
            cc = cc.Replace("$q", "Q")
            cc = cc.Replace("$r", "R")
            cc = cc.Replace("$s", "S")
            cc = cc.Replace("$t", "T")
            cc = cc.Replace("$u", "U")
            cc = cc.Replace("$v", "V")
            cc = cc.Replace("$w", "W")
            cc = cc.Replace("$x", "X")
            cc = cc.Replace("$y", "Y")
            cc = cc.Replace("$z", "Z")

            cc = cc.Replace("$A", "A")
            cc = cc.Replace("$B", "B")
            cc = cc.Replace("$C", "C")
            cc = cc.Replace("$D", "D")
            cc = cc.Replace("$E", "E")
            cc = cc.Replace("$F", "F")
            cc = cc.Replace("$G", "G")
            cc = cc.Replace("$H", "H")
            cc = cc.Replace("$I", "I")
            cc = cc.Replace("$J", "J")
            cc = cc.Replace("$K", "K")
            cc = cc.Replace("$L", "L")
            cc = cc.Replace("$M", "M")
            cc = cc.Replace("$N", "N")
            cc = cc.Replace("$O", "O")
            cc = cc.Replace("$P", "P")
            cc = cc.Replace("$Q", "Q")
            cc = cc.Replace("$R", "R")
            cc = cc.Replace("$S", "S")
            cc = cc.Replace("$T", "T")
            cc = cc.Replace("$U", "U")
            cc = cc.Replace("$V", "V")
            cc = cc.Replace("$W", "W")
            cc = cc.Replace("$X", "X")
            cc = cc.Replace("$Y", "Y")
            cc = cc.Replace("$Z", "Z")

            Common.InkPattern(conta) = cc
        Next
        ' Every entry is finally uppercased, so "Ab12" ends as "AB12" and the letter case chosen
        ' by the replacements above does not survive.
        For conta As Integer = 0 To Common.InkPattern.Length - 1
            Dim cc As String = Common.InkPattern(conta)
            cc = cc.ToUpper
            Common.InkPattern(conta) = cc
        Next
    End Sub

End Module
