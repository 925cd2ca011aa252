''' <summary>
''' Helpers for cleaning text, classifying characters and converting date strings, mostly pure
''' functions with no shared state. IsPunteggiatura, IsAccentata and IsSimbolo each accept a set of
''' characters that has matching branches in CharToSpell, which turns one character into a spoken
''' name taken mostly from Common's message strings. The cleaners take a string and return a new
''' one: they collapse or drop spaces, filter character categories, group digits in pairs, trim
''' trailing control characters, rejoin hyphenated line breaks, thin blank lines and strip HTML
''' tags. The date helpers write and parse yyyyMMdd and dd-MM-yyyy strings, and the parsers report
''' failure through a Boolean rather than an exception.
''' </summary>
Module Stringhe
    ''' <summary>
    ''' Builds a yyyyMMdd string. Day and Month are Integers converted implicitly to String and
    ''' left-padded to two digits, so day 7 of month 3 gives "07" and "03". The year is not padded,
    ''' so the result has eight characters, and sorts chronologically as text, only for years
    ''' 1000–9999. The output matches ConvertDateTime2DataInformatica.
    ''' </summary>
    Public Function GetDataInformatica(ByVal dataCorrente As Date) As String
        Dim sGiorno As String
        Dim sMese As String
        Dim sAnno As String

        sGiorno = dataCorrente.Day
        If sGiorno.Length = 1 Then
            sGiorno = "0" & sGiorno
        End If
        sMese = dataCorrente.Month
        If sMese.Length = 1 Then
            sMese = "0" & sMese
        End If
        sAnno = dataCorrente.Year

        GetDataInformatica = sAnno & sMese & sGiorno
    End Function

    ''' <summary>
    ''' Collapses each run of spaces into one after the VB Trim removes leading and trailing spaces,
    ''' so "  a   b " becomes "a b". Tabs and other whitespace are left alone.
    ''' </summary>
    Public Function CompattaStringa(ByVal s As String) As String
        Dim sTmp As String
        Dim i As Integer

        If s = "" Then
            CompattaStringa = ""
            Exit Function
        End If

        sTmp = Trim(s)
        CompattaStringa = ""
        For i = 1 To Len(sTmp)
            CompattaStringa = CompattaStringa & Mid$(sTmp, i, 1)
            ' After a space is copied, the loop index moves past the whole run of spaces and then
            ' steps back one, so the For loop's own Next increment lands on the first non-space
            ' character. The step back is skipped only when the run reaches the end, and the
            ' earlier Trim prevents that.
            If Mid$(sTmp, i, 1) = " " Then
                While (i <= Len(sTmp)) And (Mid$(sTmp, i, 1) = " ")
                    i = i + 1
                End While
                If i <= Len(sTmp) Then
                    i = i - 1
                End If
            End If
        Next
        Return CompattaStringa

    End Function

    ''' <summary>
    ''' Returns True only for the sixteen characters listed; hyphen, slash and underscore are
    ''' treated as symbols by IsSimbolo instead. Each listed character has a named branch in
    ''' CharToSpell.
    ''' </summary>
    Public Function IsPunteggiatura(ByVal c As Char) As Boolean
        If c = "," Or _
            c = ";" Or _
            c = "." Or _
            c = ":" Or _
            c = Chr(34) Or _
            c = "'" Or _
            c = "«" Or _
            c = "»" Or _
            c = "!" Or _
            c = "?" Or _
            c = "(" Or _
            c = ")" Or _
            c = "[" Or _
            c = "]" Or _
            c = "{" Or _
            c = "}" Then
            IsPunteggiatura = True
        Else
            IsPunteggiatura = False
        End If
    End Function

    Public Function IsAccentata(ByVal c As Char) As Boolean
        ' Accepts lowercase Latin letters with grave, acute, circumflex, diaeresis, cedilla or
        ' tilde. Uppercase forms return False here and are handled by IsAccentataMaiuscola.
        If c = "à" Or _
            c = "è" Or _
            c = "é" Or _
            c = "ì" Or _
            c = "ò" Or _
            c = "ù" Or _
            c = "â" Or _
            c = "ê" Or _
            c = "î" Or _
            c = "ô" Or _
            c = "û" Or _
            c = "ä" Or _
            c = "ë" Or _
            c = "ï" Or _
            c = "ö" Or _
            c = "ü" Or _
            c = "ç" Or _
            c = "ñ" Then
            IsAccentata = True
        Else
            IsAccentata = False
        End If
    End Function

    Public Function IsAccentataMaiuscola(ByVal c As Char) As Boolean
        ' Lowercases first, so this returns True for both the uppercase and lowercase form of any
        ' letter IsAccentata accepts, e.g. "È" and "è". Char.ToLower follows the current culture.
        If IsAccentata(Char.ToLower(c)) Then
            IsAccentataMaiuscola = True
        Else
            IsAccentataMaiuscola = False
        End If
    End Function

    Public Function IsSimbolo(ByVal c As Char) As Boolean
        ' Currency, math and typographic symbols, each with a branch in CharToSpell. "<" and ">"
        ' have spoken names there but are not in this set.
        If c = "£" Or _
            c = "$" Or _
            c = "%" Or _
            c = "&" Or _
            c = "/" Or _
            c = "°" Or _
            c = "§" Or _
            c = "@" Or _
            c = "#" Or _
            c = "+" Or _
            c = "-" Or _
            c = "*" Or _
            c = "=" Or _
            c = "_" Or _
            c = "^" Or _
            c = "\" Or _
            c = "|" Or _
            c = "€" Then
            IsSimbolo = True
        Else
            IsSimbolo = False
        End If
    End Function

    ''' <summary>
    ''' Maps one character to its spoken name through an If/ElseIf chain checked from top to bottom.
    ''' Most names come from Common message strings and a few are literals. A character with no
    ''' branch leaves spell empty and lenSpell 0, so a zero length signals that no name exists.
    ''' </summary>
    Public Sub CharToSpell(ByVal c As Char, ByRef spell As String, ByRef lenSpell As Integer)
        Dim s As String

        s = ""

        If c = "," Then
            s = Common.gsMsg_Virgola
        ElseIf c = "│" Then
            s = "Barra verticale"
        ElseIf c = "æ"c Then
            s = "Dittongo ae minuscolo"
        ElseIf c = "Æ"c Then
            s = "Dittongo ae maiuscolo"
        ElseIf c = "¢"c Then
            s = "Cent"
        ElseIf c = "¿"c Then
            s = "Interrogativo rovesciato"
        ElseIf c = "¡"c Then
            s = "Esclamativo rovesciato"
        ElseIf c = "α"c Then
            s = "Alfa"
        ElseIf c = "ß"c Then
            s = "Beta"
        ElseIf c = "γ"c Then
            s = "Gamma"
        ElseIf c = "π"c Then
            s = "Pi greco"
        ElseIf c = "σ"c Then
            s = "Sigma"
        ElseIf c = "µ"c Then
            s = "Mu"
        ElseIf c = "φ"c Then
            s = "Fi"
        ElseIf c = "θ"c Then
            s = "Teta"
        ElseIf c = "ω"c Then
            s = "Omega"
        ElseIf c = "δ"c Then
            s = "Delta"
        ElseIf c = "┌"c Then
            s = "Angolo alto sinistra"
        ElseIf c = ";" Then
            s = Common.gsMsg_PuntoEVirgola
        ElseIf c = "." Then
            s = Common.gsMsg_Punto
        ElseIf c = ":" Then
            s = Common.gsMsg_DuePunti
        ElseIf c = Chr(34) Then
            s = Common.gsMsg_Virgolette
        ElseIf c = "'" Then
            s = Common.gsMsg_Apostrofo
        ElseIf c = "«" Then
            s = Common.gsMsg_AperteVirgolette
        ElseIf c = "»" Then
            s = Common.gsMsg_ChiuseVirgolette
        ElseIf c = "!" Then
            s = Common.gsMsg_PuntoEsclamativo
        ElseIf c = "?" Then
            s = Common.gsMsg_PuntoDiDomanda
        ElseIf c = "(" Then
            s = Common.gsMsg_TondaAperta
        ElseIf c = ")" Then
            s = Common.gsMsg_TondaChiusa
        ElseIf c = "[" Then
            s = Common.gsMsg_QuadraAperta
        ElseIf c = "]" Then
            s = Common.gsMsg_QuadraChiusa
        ElseIf c = "{" Then
            s = Common.gsMsg_GraffaAperta
        ElseIf c = "}" Then
            s = Common.gsMsg_GraffaChiusa
        ElseIf c = "à" Then
            s = Common.gsMsg_AGrave
        ElseIf c = "è" Then
            s = Common.gsMsg_EGrave
        ElseIf c = "é" Then
            s = Common.gsMsg_EAcuta
        ElseIf c = "ì" Then
            s = Common.gsMsg_IGrave
        ElseIf c = "ò" Then
            s = Common.gsMsg_OGrave
        ElseIf c = "ù" Then
            s = Common.gsMsg_UGrave
        ElseIf c = "â" Then
            s = Common.gsMsg_ACirconfl
        ElseIf c = "ê" Then
            s = Common.gsMsg_ECirconfl
        ElseIf c = "î" Then
            s = Common.gsMsg_ICirconfl
        ElseIf c = "ô" Then
            s = Common.gsMsg_OCirconfl
        ElseIf c = "û" Then
            s = Common.gsMsg_UCirconfl
        ElseIf c = "ä" Then
            s = Common.gsMsg_ADieresi
        ElseIf c = "ë" Then
            s = Common.gsMsg_EDieresi
        ElseIf c = "ï" Then
            s = Common.gsMsg_IDieresi
        ElseIf c = "ö" Then
            s = Common.gsMsg_ODieresi
        ElseIf c = "ü" Then
            s = Common.gsMsg_UDieresi
        ElseIf c = "ç" Then
            s = Common.gsMsg_CCediglia
        ElseIf c = "ñ" Then
            s = Common.gsMsg_NTilde
        ElseIf c = "£" Then
            s = Common.gsMsg_Lira
        ElseIf c = "$" Then
            s = Common.gsMsg_Dollaro
        ElseIf c = "%" Then
            s = Common.gsMsg_Percento
        ElseIf c = "&" Then
            s = Common.gsMsg_EComm
        ElseIf c = "/" Then
            s = Common.gsMsg_Barra
        ElseIf c = "°" Then
            s = Common.gsMsg_Grado
        ElseIf c = "§" Then
            s = Common.gsMsg_Paragrafo
        ElseIf c = "@" Then
            s = Common.gsMsg_Chiocciola
        ElseIf c = "#" Then
            s = Common.gsMsg_Cancelletto
        ElseIf c = "+" Then
            s = Common.gsMsg_Piu
        ElseIf c = "-" Then
            s = Common.gsMsg_Meno
        ElseIf c = "*" Then
            s = Common.gsMsg_Asterisco
        ElseIf c = "=" Then
            s = Common.gsMsg_Uguale
        ElseIf c = "_" Then
            s = Common.gsMsg_Sottolineato
        ElseIf c = "^" Then
            s = Common.gsMsg_Circonflesso
        ElseIf c = "\" Then
            s = Common.gsMsg_ControBarra
        ElseIf c = "|" Then
            s = Common.gsMsg_BarraVert
        ElseIf c = "€" Then
            s = Common.gsMsg_Euro
        ElseIf c = "<" Then
            s = Common.gsMsg_Minore
        ElseIf c = ">" Then
            s = Common.gsMsg_Maggiore
        ElseIf c = "č" Then
            s = Common.gsMsg_Croatian_C_Caron
        ElseIf c = "ć" Then
            s = Common.gsMsg_Croatian_C_Acuta
        ElseIf c = "đ" Then
            s = Common.gsMsg_Croatian_D_Strike
        ElseIf c = "š" Then
            s = Common.gsMsg_Croatian_S_Caron
        ElseIf c = "ž" Then
            s = Common.gsMsg_Croatian_Z_Caron
        ElseIf c = ChrW(182) Then
            s = "A capo"
        End If

        ' spell and lenSpell are ByRef outputs written once at the end, so both are set on every
        ' path, including the one where nothing matched.
        spell = s
        lenSpell = Len(s)

    End Sub

    ''' <summary>
    ''' Keeps only comment lines, those whose first non-space character is an apostrophe, and
    ''' returns them without the marker. TrimStart removes any mix of leading apostrophes and
    ''' spaces, so "  '' note" becomes "note". All other lines are dropped.
    ''' </summary>
    Public Function StripComments(ByVal lines() As String) As String()
        Dim retList As New List(Of String)

        For Each line As String In lines
            If line.TrimStart(CChar(" ")).StartsWith("'") Then
                retList.Add(line.TrimStart(CChar("'"), CChar(" ")))
            End If
        Next

        Return retList.ToArray
    End Function

    ''' <summary>
    ''' Drops Nothing, empty and whitespace-only entries and keeps the rest in their original order.
    ''' </summary>
    Public Function StripEmptyLines(ByVal lines() As String) As String()
        Dim retList As New List(Of String)

        For Each line As String In lines
            If Not String.IsNullOrWhiteSpace(line) Then
                retList.Add(line)
            End If
        Next

        Return retList.ToArray
    End Function

    ''' <summary>
    ''' Keeps letters, digits, punctuation, separators and whitespace, and drops symbol and control
    ''' characters. For example, "5+3 €" gives "53 ". Hyphen and underscore count as punctuation in
    ''' .NET, so they are kept.
    ''' </summary>
    Public Function ExtractOnlyLNP(ByVal s As String) As String
        Dim st As String
        Dim i As Integer
        Dim c As Char

        If s = "" Then
            ExtractOnlyLNP = ""
            Exit Function
        End If

        ' The VB Trim removes only spaces, so an outer tab or line break survives here and is then
        ' kept as whitespace.
        st = Trim(s)
        ExtractOnlyLNP = ""
        For i = 0 To Len(st) - 1
            c = st(i)
            If Char.IsLetterOrDigit(c) Or _
               Char.IsPunctuation(c) Or _
               Char.IsSeparator(c) Or _
               Char.IsWhiteSpace(c) Then
                ExtractOnlyLNP = ExtractOnlyLNP & c
            End If
        Next
    End Function

    ''' <summary>
    ''' Uses the same filter as ExtractOnlyLNP, except that the plain space is the only whitespace
    ''' kept. Tabs, line breaks and separators such as the non-breaking space are dropped.
    ''' </summary>
    Public Function ExtractOnlyNumbersSignsLettersAndWhiteSpace(ByVal s As String) As String
        Dim st As String
        Dim i As Integer
        Dim c As Char

        If s = "" Then
            ExtractOnlyNumbersSignsLettersAndWhiteSpace = ""
            Exit Function
        End If

        st = Trim(s)
        ExtractOnlyNumbersSignsLettersAndWhiteSpace = ""
        For i = 0 To Len(st) - 1
            c = st(i)
            If Char.IsLetterOrDigit(c) Or _
               Char.IsPunctuation(c) Or _
               c = " " Then
                ExtractOnlyNumbersSignsLettersAndWhiteSpace = ExtractOnlyNumbersSignsLettersAndWhiteSpace & c
            End If
        Next
    End Function

    ''' <summary>
    ''' Splits each run of numeric characters whose length is at least lunghezzaMinima into pairs,
    ''' adding a space after every second digit up to the sixteenth. Shorter runs and all other
    ''' characters are copied unchanged. With lunghezzaMinima 4, "tel 12345" gives "tel 12 34 5".
    ''' </summary>
    Public Function SeparaNumeriLunghia2a2(ByVal s As String, ByVal lunghezzaMinima As Integer) As String
        Dim i As Integer
        Dim c As Char
        Dim sSequenza As String
        Dim sRet As String
        Dim lenRet As Integer

        If s = "" Then
            Return ""
        End If

        s = Trim(s)

        sSequenza = ""
        sRet = ""
        For i = 0 To Len(s) - 1
            c = CChar(s.Substring(i, 1))
            If IsNumeric(c) Then
                sSequenza = sSequenza & c
            Else  ' inserisco spazio tra numeri a due a due
                ' A non-numeric character closes the current run. The run is emitted, paired or as
                ' it is, and then the closing character itself is appended.
                If sSequenza.Length >= lunghezzaMinima Then
                    For j As Integer = 0 To sSequenza.Length - 1
                        sRet = sRet & sSequenza.Substring(j, 1)
                        ' j is zero-based, so an odd j is the second digit of a pair. Runs longer
                        ' than sixteen digits get no spaces after the eighth pair.
                        If j = 1 Or j = 3 Or j = 5 Or j = 7 Or j = 9 Or j = 11 Or j = 13 Or j = 15 Then
                            sRet = sRet & " "
                        End If
                    Next
                Else
                    sRet = sRet & sSequenza
                End If
                sSequenza = ""
                sRet = sRet & c
            End If
        Next
        ' Flushes a run that reaches the end of the string, because no non-numeric character
        ' follows to trigger the flush inside the loop.
        If sSequenza <> "" Then
            If sSequenza.Length >= lunghezzaMinima Then
                For j As Integer = 0 To sSequenza.Length - 1
                    sRet = sRet & sSequenza.Substring(j, 1)
                    If j = 1 Or j = 3 Or j = 5 Or j = 7 Or j = 9 Or j = 11 Or j = 13 Or j = 15 Then
                        sRet = sRet & " "
                    End If
                Next
            Else
                sRet = sRet & sSequenza
            End If
        End If
        lenRet = sRet.Length
        ' Removes a space that sits just before the last character. For example, "1234." with
        ' minimum 4 is built as "12 34 ." and returned as "12 34.".
        If lenRet >= 2 AndAlso sRet.Substring(lenRet - 2, 1) = " " Then
            sRet = sRet.Substring(0, lenRet - 2) & sRet.Substring(lenRet - 1, 1)
        End If

        Return sRet

    End Function

    ''' <summary>
    ''' Returns s cut after its last letter, digit, number, symbol, separator or punctuation
    ''' character, which drops trailing control characters such as CR, LF and tab. "abc " followed
    ''' by CRLF gives "abc ", because a space counts as a separator. The result is "" when s is
    ''' empty or made only of control characters. s must not be Nothing, because s.Length is read
    ''' first.
    ''' </summary>
    Public Function RemoveFinalControlChars(ByVal s As String) As String
        Dim iMax As Integer
        Dim i As Integer
        Dim c As Char
        Dim bIsValido As Boolean
        Dim bIsNumber As Boolean
        Dim bIsSymbol As Boolean
        Dim bIsSeparator As Boolean
        Dim bIsPunctuation As Boolean
        Dim ris As String

        ris = ""
        iMax = s.Length
        For i = s.Length - 1 To 0 Step -1
            c = CChar(s.Substring(i, 1))
            bIsValido = Char.IsLetterOrDigit(c)
            bIsNumber = Char.IsNumber(c)
            bIsSymbol = Char.IsSymbol(c)
            bIsSeparator = Char.IsSeparator(c)
            bIsPunctuation = Char.IsPunctuation(c)
            If bIsValido Or bIsNumber Or bIsSymbol Or bIsSeparator Or bIsPunctuation Then
                ris = s.Substring(0, i + 1)
                RemoveFinalControlChars = ris
                Exit Function
            End If
        Next

        RemoveFinalControlChars = ris

    End Function

    ''' <summary>
    ''' RemoveFinalControlChars(s) equals s.Substring(0, GetIndexLastValidChar(s) + 1) for any
    ''' string, including the -1 case, which gives "".
    ''' </summary>
    Public Function GetIndexLastValidChar(ByVal s As String) As Integer
        Dim iMax As Integer
        Dim i As Integer
        Dim c As Char
        Dim bIsValido As Boolean
        Dim bIsNumber As Boolean
        Dim bIsSymbol As Boolean
        Dim bIsSeparator As Boolean
        Dim bIsPunctuation As Boolean

        iMax = s.Length
        For i = s.Length - 1 To 0 Step -1
            c = CChar(s.Substring(i, 1))
            bIsValido = Char.IsLetterOrDigit(c)
            bIsNumber = Char.IsNumber(c)
            bIsSymbol = Char.IsSymbol(c)
            bIsSeparator = Char.IsSeparator(c)
            bIsPunctuation = Char.IsPunctuation(c)
            ' Same test as RemoveFinalControlChars, so the two agree on where valid text ends. Returns
            ' -1 for an empty string or one made only of control characters.
            If bIsValido Or bIsNumber Or bIsSymbol Or bIsSeparator Or bIsPunctuation Then
                Return i
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Returns the text from pos up to and including the first ".", "!" or "?", or up to the end if
    ''' none follows; a pos at or past the end gives "". Called repeatedly with pos advanced by the
    ''' returned length, "Ciao. Come va?" yields "Ciao." and then " Come va?" with its leading
    ''' space. s is ByRef but only read.
    ''' </summary>
    Public Function GetNextPhrase(ByRef s As String, ByVal pos As Integer) As String
        Dim c As Char
        Dim i As Integer
        Dim bTrovata As Boolean

        i = pos
        bTrovata = False
        Dim ris As String = ""
        While (i < s.Length) And Not bTrovata
            c = CChar(s.Substring(i, 1))
            If c = "." Or _
                c = "!" Or _
                c = "?" Then
                bTrovata = True
            End If
            ris = ris & c
            i = i + 1
        End While

        GetNextPhrase = ris

    End Function

    ''' <summary>
    ''' Rejoins words split across lines. Each lowercase ASCII letter followed by "-" or "_" and a
    ''' bare LF loses the marker and the LF, so "inter-", LF, "nazionale" becomes "internazionale".
    ''' Uppercase or accented letters before the marker are not matched, and neither are CRLF line
    ''' ends, so these stay as they are. The function returns a new string and leaves s unchanged.
    ''' </summary>
    Public Function CutFinalSeparators(ByRef s As String) As String
        Dim sRet As String = ""
        Dim sTmp As String = ""

        sTmp = s
        sRet = "a-" & vbLf
        sTmp = sTmp.Replace(sRet, "a")
        sRet = "b-" & vbLf
        sTmp = sTmp.Replace(sRet, "b")
        sRet = "c-" & vbLf
        sTmp = sTmp.Replace(sRet, "c")
        sRet = "d-" & vbLf
        sTmp = sTmp.Replace(sRet, "d")
        sRet = "e-" & vbLf
        sTmp = sTmp.Replace(sRet, "e")
        sRet = "f-" & vbLf
        sTmp = sTmp.Replace(sRet, "f")
        sRet = "g-" & vbLf
        sTmp = sTmp.Replace(sRet, "g")
        sRet = "h-" & vbLf
        sTmp = sTmp.Replace(sRet, "h")
        sRet = "i-" & vbLf
        sTmp = sTmp.Replace(sRet, "i")
        sRet = "j-" & vbLf
        sTmp = sTmp.Replace(sRet, "j")
        sRet = "k-" & vbLf
        sTmp = sTmp.Replace(sRet, "k")
        sRet = "l-" & vbLf
        sTmp = sTmp.Replace(sRet, "l")
        sRet = "m-" & vbLf
        sTmp = sTmp.Replace(sRet, "m")
        sRet = "n-" & vbLf
        sTmp = sTmp.Replace(sRet, "n")
        sRet = "o-" & vbLf
        sTmp = sTmp.Replace(sRet, "o")
        sRet = "p-" & vbLf
        sTmp = sTmp.Replace(sRet, "p")
        sRet = "q-" & vbLf
        sTmp = sTmp.Replace(sRet, "q")
        sRet = "r-" & vbLf
        sTmp = sTmp.Replace(sRet, "r")
        sRet = "r-" & vbLf
        sTmp = sTmp.Replace(sRet, "r")
        sRet = "s-" & vbLf
        sTmp = sTmp.Replace(sRet, "s")
        sRet = "t-" & vbLf
        sTmp = sTmp.Replace(sRet, "t")
        sRet = "u-" & vbLf
        sTmp = sTmp.Replace(sRet, "u")
        sRet = "v-" & vbLf
        sTmp = sTmp.Replace(sRet, "v")
        sRet = "w-" & vbLf
        sTmp = sTmp.Replace(sRet, "w")
        sRet = "x-" & vbLf
        sTmp = sTmp.Replace(sRet, "x")
        sRet = "y-" & vbLf
        sTmp = sTmp.Replace(sRet, "y")
        sRet = "z-" & vbLf
        sTmp = sTmp.Replace(sRet, "z")
        sRet = "a_" & vbLf
        sTmp = sTmp.Replace(sRet, "a")
        sRet = "b_" & vbLf
        sTmp = sTmp.Replace(sRet, "b")
        sRet = "c_" & vbLf
        sTmp = sTmp.Replace(sRet, "c")
        sRet = "d_" & vbLf
        sTmp = sTmp.Replace(sRet, "d")
        sRet = "e_" & vbLf
        sTmp = sTmp.Replace(sRet, "e")
        sRet = "f_" & vbLf
        sTmp = sTmp.Replace(sRet, "f")
        sRet = "g_" & vbLf
        sTmp = sTmp.Replace(sRet, "g")
        sRet = "h_" & vbLf
        sTmp = sTmp.Replace(sRet, "h")
        sRet = "i_" & vbLf
        sTmp = sTmp.Replace(sRet, "i")
        sRet = "j_" & vbLf
        sTmp = sTmp.Replace(sRet, "j")
        sRet = "k_" & vbLf
        sTmp = sTmp.Replace(sRet, "k")
        sRet = "l_" & vbLf
        sTmp = sTmp.Replace(sRet, "l")
        sRet = "m_" & vbLf
        sTmp = sTmp.Replace(sRet, "m")
        sRet = "n_" & vbLf
        sTmp = sTmp.Replace(sRet, "n")
        sRet = "o_" & vbLf
        sTmp = sTmp.Replace(sRet, "o")
        sRet = "p_" & vbLf
        sTmp = sTmp.Replace(sRet, "p")
        sRet = "q_" & vbLf
        sTmp = sTmp.Replace(sRet, "q")
        sRet = "r_" & vbLf
        sTmp = sTmp.Replace(sRet, "r")
        sRet = "r_" & vbLf
        sTmp = sTmp.Replace(sRet, "r")
        sRet = "s_" & vbLf
        sTmp = sTmp.Replace(sRet, "s")
        sRet = "t_" & vbLf
        sTmp = sTmp.Replace(sRet, "t")
        sRet = "u_" & vbLf
        sTmp = sTmp.Replace(sRet, "u")
        sRet = "v_" & vbLf
        sTmp = sTmp.Replace(sRet, "v")
        sRet = "w_" & vbLf
        sTmp = sTmp.Replace(sRet, "w")
        sRet = "x_" & vbLf
        sTmp = sTmp.Replace(sRet, "x")
        sRet = "y_" & vbLf
        sTmp = sTmp.Replace(sRet, "y")
        sRet = "z_" & vbLf
        sTmp = sTmp.Replace(sRet, "z")

        Return sTmp
    End Function

    ''' <summary>
    ''' Inserts sNew into stringList, which must already be sorted ascending by case-insensitive
    ''' String.Compare, and keeps it sorted. Returns 1 if an equal string (ignoring case) is already
    ''' present, 0 after an insert, and 2 if an exception was thrown. A list that is Nothing is
    ''' treated as empty and becomes a one-element array.
    ''' </summary>
    Public Function AddStringToArrList(ByVal sNew As String, ByRef stringList() As String) As Integer
        Dim lenNuovoArray As Integer
        Dim risConf As Integer

        Try
            lenNuovoArray = 0
            If stringList Is Nothing = False Then
                lenNuovoArray = stringList.Count
            End If

            For i As Integer = 0 To lenNuovoArray - 1
                ' The first element greater than sNew marks its slot. The array grows by one, the
                ' elements from i on shift right starting from the end, and sNew goes at i. With
                ' {"alfa","gamma"} and "Beta", i is 1, "gamma" is copied to index 2 and "Beta" is
                ' written at index 1.
                risConf = String.Compare(stringList(i), sNew, True)
                If risConf = 0 Then
                    ' già presente
                    AddStringToArrList = 1
                    Exit Function
                ElseIf risConf > 0 Then
                    ReDim Preserve stringList(lenNuovoArray)
                    For k As Integer = stringList.Count - 2 To i Step -1
                        stringList(k + 1) = stringList(k)
                    Next
                    stringList(i) = sNew
                    AddStringToArrList = 0
                    Exit Function
                End If
            Next

            ' Reached only when every existing element sorts before sNew, or the list is empty, so
            ' sNew is appended at the end.
            ReDim Preserve stringList(lenNuovoArray)
            stringList(lenNuovoArray) = sNew
            AddStringToArrList = 0

        Catch ex As Exception
            AddStringToArrList = 2
        End Try

    End Function

    ''' <summary>
    ''' Thins blank lines: runs of 3 to 7 CRLFs become exactly two, runs of bare LFs become CRLF
    ''' pairs, and the result is trimmed of leading and trailing whitespace. Nothing and "" both
    ''' return "".
    ''' </summary>
    Public Function RemoveExtraVbCrLfChars(ByVal s As String) As String
        Dim sReplace As String
        Dim sNew As String

        If s Is Nothing Then
            Return ""
        End If

        If s = "" Then
            Return ""
        End If

        ' A fixed pattern of spaces and CRLFs is deleted outright before the run reductions.
        sReplace = "   " & vbCrLf & vbCrLf & vbCrLf & " " & vbCrLf & vbCrLf & vbCrLf
        s = s.Replace(sReplace, "")

        'reduce runs of vbcrlf chars to a double one
        sNew = "" & vbCrLf & vbCrLf
        ' Replacing the longest run first matters. A run of seven CRLFs collapses to two in one
        ' pass, while replacing groups of three first would leave 2+2+1 = five. A run of eight
        ' becomes two plus one, and the final three-CRLF pass reduces that to two.
        sReplace = "" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf
        s = s.Replace(sReplace, sNew)
        sReplace = "" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf
        s = s.Replace(sReplace, sNew)
        sReplace = "" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf
        s = s.Replace(sReplace, sNew)
        sReplace = "" & vbCrLf & vbCrLf & vbCrLf & vbCrLf
        s = s.Replace(sReplace, sNew)
        sReplace = "" & vbCrLf & vbCrLf & vbCrLf
        s = s.Replace(sReplace, sNew)

        ' These passes also replace with sNew, which is two CRLFs, so text with bare LFs comes out
        ' with CRLF line ends. The CRLF pairs produced earlier contain no adjacent LFs, so they
        ' are not matched again.
        sReplace = vbLf & vbLf & vbLf
        s = s.Replace(sReplace, sNew)
        sReplace = vbLf & vbLf & vbLf & vbLf
        s = s.Replace(sReplace, sNew)
        sReplace = vbLf & vbLf & vbLf & vbLf & vbLf
        s = s.Replace(sReplace, sNew)
        sReplace = vbLf & vbLf & vbLf & vbLf & vbLf & vbLf
        s = s.Replace(sReplace, sNew)
        sReplace = vbLf & vbLf & vbLf & vbLf & vbLf & vbLf & vbLf
        s = s.Replace(sReplace, sNew)

        ' A blank line that holds a single space between line breaks is folded into a plain double
        ' break.
        sReplace = "" & vbCrLf & vbCrLf & " " & vbCrLf
        s = s.Replace(sReplace, sNew)
        sReplace = vbLf & vbLf & " " & vbLf
        s = s.Replace(sReplace, sNew)

        s = s.Trim()
        Return s
    End Function

    ''' <summary>
    ''' Round-trips s through Windows-1252 bytes. Characters with no 1252 mapping are replaced by
    ''' the encoder's fallback ("?" by default), and the rest come back unchanged through UTF-8. An
    ''' empty string gives a zero-length char array and returns "".
    ''' </summary>
    Private Function ConvertFromWindows1252ToUtf8Encoding(ByVal s As String) As String
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
        Dim enc8 As System.Text.Encoding = System.Text.Encoding.UTF8
        Dim bytText As Byte() = enc.GetBytes(s)
        Dim bytUtf8 As Byte() = System.Text.Encoding.Convert(enc, enc8, bytText)
        Dim azChars(enc8.GetCharCount(bytUtf8, 0, bytUtf8.Length) - 1) As Char
        enc8.GetChars(bytUtf8, 0, bytUtf8.Length, azChars, 0)
        Return New String(azChars)
    End Function

    ''' <summary>
    ''' Makes the same round trip as the UTF-8 version but decodes through UTF-7.
    ''' </summary>
    Private Function ConvertFromWindows1252ToUtf7Encoding(ByVal s As String) As String
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
        Dim enc7 As System.Text.Encoding = System.Text.Encoding.UTF7
        Dim bytText As Byte() = enc.GetBytes(s)
        Dim bytUtf7 As Byte() = System.Text.Encoding.Convert(enc, enc7, bytText)
        Dim azChars(enc7.GetCharCount(bytUtf7, 0, bytUtf7.Length) - 1) As Char
        enc7.GetChars(bytUtf7, 0, bytUtf7.Length, azChars, 0)
        Return New String(azChars)
    End Function

    ''' <summary>
    ''' Converts the 1252 bytes to ASCII, so every character outside 7-bit ASCII, accented letters
    ''' included, comes back as "?".
    ''' </summary>
    Private Function ConvertFromWindows1252ToAsciiEncoding(ByVal s As String) As String
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
        Dim bytText As Byte() = enc.GetBytes(s)
        Dim encAscii As System.Text.Encoding = System.Text.Encoding.ASCII
        Dim bytsAscii As Byte() = System.Text.Encoding.Convert(enc, encAscii, bytText)
        Dim azChars(encAscii.GetCharCount(bytsAscii, 0, bytsAscii.Length) - 1) As Char
        encAscii.GetChars(bytsAscii, 0, bytsAscii.Length, azChars, 0)
        Return New String(azChars)
    End Function

    ''' <summary>
    ''' Produces the same yyyyMMdd output as GetDataInformatica, wrapped in Try so that any failure
    ''' yields "" instead of an exception.
    ''' </summary>
    Public Function ConvertDateTime2DataInformatica(ByVal dt As Date) As String
        Try
            Dim GG As String = dt.Day
            If GG.Length = 1 Then
                GG = "0" & GG
            End If

            Dim MM As String = dt.Month
            If MM.Length = 1 Then
                MM = "0" & MM
            End If

            Dim Year As String = dt.Year

            Return Year & MM & GG
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Produces dd-MM-yyyy with a two-digit day and month, the format that
    ''' ConvertDataTradizionale2DateTime reads back.
    ''' </summary>
    Public Function ConvertDateTime2DataTradizionale(ByVal dt As Date) As String
        Dim GG As String = dt.Day
        If GG.Length = 1 Then
            GG = "0" & GG
        End If

        Dim MM As String = dt.Month
        If MM.Length = 1 Then
            MM = "0" & MM
        End If

        Dim Year As String = dt.Year

        Return GG & "-" & MM & "-" & Year
    End Function

    ''' <summary>
    ''' Parses yyyyMMdd from a string of exactly eight characters. A non-numeric part or an
    ''' impossible date, such as month 13 or day 31 in April, makes CInt or the DateTime constructor
    ''' throw; the exception is caught and False is returned. dt is written only on success, and a
    ''' Nothing input also ends in the catch.
    ''' </summary>
    Public Function ConvertDataInformatica2DateTime(ByVal sDataInformatica As String, ByRef dt As Date) As Boolean
        Try
            If sDataInformatica.Length <> 8 Then
                Return False
            End If

            Dim iYear As Integer = CInt(sDataInformatica.Substring(0, 4))
            Dim iMonth As Integer = CInt(sDataInformatica.Substring(4, 2))
            Dim iDay As Integer = CInt(sDataInformatica.Substring(6, 2))

            dt = New DateTime(iYear, iMonth, iDay)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses ten characters, reading the day at index 0, the month at 3 and the year at 6. The
    ''' characters at 2 and 5 are never inspected, so both "-" and "/" separators are accepted.
    ''' Failures return False, as in ConvertDataInformatica2DateTime.
    ''' </summary>
    Public Function ConvertDataTradizionale2DateTime(ByVal sDataTradizionale As String, ByRef dt As Date) As Boolean
        Try
            If sDataTradizionale.Length <> 10 Then
                Return False
            End If

            Dim iYear As Integer = CInt(sDataTradizionale.Substring(6, 4))
            Dim iMonth As Integer = CInt(sDataTradizionale.Substring(3, 2))
            Dim iDay As Integer = CInt(sDataTradizionale.Substring(0, 2))

            dt = New DateTime(iYear, iMonth, iDay)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lowercases s, then uppercases the first character of each space-separated word, so "mARIO
    ''' rossi" becomes "Mario Rossi". Double spaces produce empty tokens that still add a space, so
    ''' runs of spaces inside the text are kept and only the ends are trimmed. If s is Nothing, the
    ''' exception is caught and s is returned.
    ''' </summary>
    Public Function ConvertEveryWordFirstCaps(ByVal s As String) As String
        Try
            Dim sRet As String = ""
            Dim sTmp As String
            Dim sarr() As String

            sarr = s.ToLower.Split(New Char() {" "c})
            For Each sTmp In sarr
                sTmp = sTmp.Trim
                If sTmp.Length > 1 Then
                    sTmp = sTmp.Substring(0, 1).ToUpper & sTmp.Substring(1)
                ElseIf sTmp.Length = 1 Then
                    sTmp = sTmp.ToUpper
                End If
                sRet = sRet & sTmp & " "
            Next
            sRet = sRet.Trim

            Return sRet
        Catch ex As Exception
            Return s
        End Try
    End Function

    ''' <summary>
    ''' Deletes the first "/.../" segment including both slashes, then replaces each double space
    ''' with one in a single pass. For "ab /cd/ ef", the first slash is at index 3 and the second is
    ''' 2 characters into the remainder, so Remove(3, 4) cuts "/cd/" and "ab  ef" becomes "ab ef".
    ''' With no closing slash, only the double-space replacement runs.
    ''' </summary>
    Public Function RemovePhonetic(ByVal s As String) As String
        Try
            Dim iStartPhysicPos As Integer = 0
            Dim iEndPhysicPos As Integer = 0
            Dim sSub As String = s

            ' InStr is 1-based and returns 0 when nothing is found, so subtracting 1 gives a
            ' 0-based index or -1.
            iStartPhysicPos = InStr(sSub, "/", CompareMethod.Text) - 1
            If iStartPhysicPos >= 0 Then
                sSub = sSub.Substring(iStartPhysicPos + 1)
                iEndPhysicPos = InStr(sSub, "/", CompareMethod.Text) - 1
                If iEndPhysicPos >= 0 Then
                    s = s.Remove(iStartPhysicPos, iEndPhysicPos + 2)
                    s = s.Replace("  ", " ")
                    Return s
                End If
            End If

            s = s.Replace("  ", " ")
            Return s
        Catch ex As Exception
            Return s
        End Try
    End Function

    ''' <summary>
    ''' Script, title and comment blocks are removed together with their content before the generic
    ''' tag pass, since stripping tags alone would leave script code and the title as text.
    ''' Singleline lets "." cross line breaks so multi-line blocks match, and the lazy ".*?" stops
    ''' at the first closing tag so text between two blocks survives. The result then goes through
    ''' Common.ConvertOldWords and RemoveExtraVbCrLfChars.
    ''' </summary>
    Public Function GetOnlyTextFromHtmlString(ByVal sHtmlString As String) As String
        Dim st As String

        st = System.Text.RegularExpressions.Regex.Replace(sHtmlString, "<script.*?</script>", "",
                                                          System.Text.RegularExpressions.RegexOptions.IgnoreCase Or
                                                          System.Text.RegularExpressions.RegexOptions.Singleline)
        st = System.Text.RegularExpressions.Regex.Replace(st, "<SCRIPT.*?</SCRIPT>", "",
                                                          System.Text.RegularExpressions.RegexOptions.IgnoreCase Or
                                                          System.Text.RegularExpressions.RegexOptions.Singleline)
        st = System.Text.RegularExpressions.Regex.Replace(st, "<title.*?</title>", "",
                                                          System.Text.RegularExpressions.RegexOptions.IgnoreCase Or
                                                          System.Text.RegularExpressions.RegexOptions.Singleline)
        st = System.Text.RegularExpressions.Regex.Replace(st, "<!--.*?-->", "",
                                                          System.Text.RegularExpressions.RegexOptions.IgnoreCase Or
                                                          System.Text.RegularExpressions.RegexOptions.Singleline)
        ' Removes every remaining "<...>" tag and keeps only the text between tags. Entities such
        ' as "&amp;" are not decoded by these patterns.
        st = System.Text.RegularExpressions.Regex.Replace(st, "<[^>]*>", "")

        Return RemoveExtraVbCrLfChars(Common.ConvertOldWords(st))

    End Function

    ''' <summary>
    ''' Unlike CompattaStringa, this removes every space. After each copied character, any run of
    ''' spaces that follows is skipped without copying one, so "a  b c" becomes "abc". String.Trim
    ''' first removes all leading and trailing whitespace, not only spaces.
    ''' </summary>
    Public Function Compact(ByVal s As String) As String
        Dim sTmp As String
        Dim i As Integer

        If s = "" Then
            Return ""
        End If

        sTmp = s.Trim
        i = 0
        Compact = ""
        While i <= sTmp.Length - 1
            Compact = Compact & sTmp.Substring(i, 1)
            i += 1
            If i <= sTmp.Length - 1 Then
                If sTmp.Substring(i, 1) = " " Then
                    While i <= sTmp.Length - 1
                        If sTmp.Substring(i, 1) <> " " Then
                            Exit While
                        End If
                        i += 1
                    End While
                End If
            End If
        End While

        Compact = Compact
    End Function

End Module
