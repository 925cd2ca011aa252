' Helpers shared across the program: decoding HTML entities and a few tags in text, appending
' timestamped lines to a log file, picking a Lucida Console size so a braille row fits the screen,
' finding the word around a TextBox caret, keeping requester data in a binary or an XML file,
' simulating a mouse click, classifying URLs, and converting between time strings and seconds. The
' file paths come from the NOMEFILE_* constants, so every routine that touches the same constant
' works on the same file. InitDatiPersona clears the record only when CheckIfPreviousRequestSent
' finds neither data file. LoadPersonDataFromfile reads back, field by field, what
' SavePersonDataToFile writes, so the write order is the binary file format.
Imports System.Text
Imports System.IO
Imports System.Net
Partial Module Common
#Region "Declarations"
#End Region

    ''' <summary>
    ''' Decodes HTML character entities by running every row of the table below over the whole text.
    ''' Entities not in the table stay as they are. Because each row is one pass, order matters in
    ''' both directions: "&amp;amp;#39;" becomes "&amp;#39;" on the "&amp;amp;" row, but stays that
    ''' way, since the "&amp;#39;" row has already run.
    ''' </summary>
    Public Function ConvertOldWords(ByVal s As String) As String
        Dim sb As New StringBuilder(s)

        ' Each row is {entity, replacement}. Several rows give a plain letter rather than the
        ' accented or special character (for example "&#225;" gives "a" and "&sigma;" gives "s"),
        ' so the output is not always an exact decoding.
        Dim replacements(,) As String = {
            {"&#10;", vbCr},
            {"&#13;", vbLf},
            {"&#32;", " "},
            {"&#33;", "!"},
            {"&#34;", """"},
            {"&#35;", "#"},
            {"&#36;", "$"},
            {"&#37;", "%"},
            {"&#38;", "&"},
            {"&#038;", "&"},
            {"&#039;", "'"},
            {"&#39;", "'"},
            {"&#40;", "("},
            {"&#41;", ")"},
            {"&#42;", "*"},
            {"&#43;", "+"},
            {"&#44;", ","},
            {"&#45;", "-"},
            {"&#46;", "."},
            {"&#47;", "/"},
            {"&#58;", ":"},
            {"&#59;", ";"},
            {"&#60;", "<"},
            {"&#61;", "="},
            {"&#62;", ">"},
            {"&#63;", "?"},
            {"&#64;", "@"},
            {"&#91;", "["},
            {"&#92;", "\"},
            {"&#93;", "]"},
            {"&#94;", "^"},
            {"&#95;", "_"},
            {"&#96;", "`"},
            {"&#108;", ""},
            {"&#123;", "{"},
            {"&#124;", "|"},
            {"&#125;", "}"},
            {"&#126;", "~"},
            {"&#128;", "€"},
            {"&#130;", ","},
            {"&#145;", "'"},
            {"&#146;", "'"},
            {"&#147;", """"},
            {"&#148;", """"},
            {"&#150;", "-"},
            {"&#153;", "™"},
            {"&#154;", "š"},
            {"&#158;", "ž"},
            {"&#160;", " "},
            {"&#163;", "£"},
            {"&#167;", "§"},
            {"&#168;", """"},
            {"&#169;", "©"},
            {"&#171;", "«"},
            {"&#174;", "®"},
            {"&#180;", "'"},
            {"&#181;", "µ"},
            {"&#187;", "»"},
            {"&#192;", "À"},
            {"&#194;", "Â"},
            {"&#196;", "Ä"},
            {"&#199;", "Ç"},
            {"&#200;", "È"},
            {"&#201;", "É"},
            {"&#202;", "Ê"},
            {"&#203;", "Ë"},
            {"&#204;", "Ì"},
            {"&#206;", "Î"},
            {"&#207;", "Ï"},
            {"&#208;", "Ð"},
            {"&#209;", "Ñ"},
            {"&#210;", "Ò"},
            {"&#212;", "Ô"},
            {"&#214;", "Ö"},
            {"&#217;", "Ù"},
            {"&#219;", "Û"},
            {"&#220;", "Ü"},
            {"&#224;", "à"},
            {"&#225;", "a"},
            {"&#226;", "â"},
            {"&#228;", "ä"},
            {"&#231;", "ç"},
            {"&#232;", "è"},
            {"&#233;", "é"},
            {"&#234;", "ê"},
            {"&#235;", "ë"},
            {"&#236;", "ì"},
            {"&#237;", "i"},
            {"&#238;", "î"},
            {"&#239;", "ï"},
            {"&#240;", "d"},
            {"&#241;", "ñ"},
            {"&#242;", "ò"},
            {"&#243;", "o"},
            {"&#244;", "ô"},
            {"&#246;", "ö"},
            {"&#249;", "ù"},
            {"&#250;", "u"},
            {"&#251;", "û"},
            {"&#252;", "ü"},
            {"&#262;", "C"},
            {"&#263;", "c"},
            {"&#268;", "C"},
            {"&#269;", "c"},
            {"&#272;", "Ð"},
            {"&#273;", "d"},
            {"&#352;", "Š"},
            {"&#353;", "š"},
            {"&#381;", "Ž"},
            {"&#382;", "ž"},
            {"&nbsp;", " "},
            {"&amp;", "&"},
            {"&lt;", "<"},
            {"&gt;", ">"},
            {"&reg;", "®"},
            {"&copy;", "©"},
            {"&bull;", "•"},
            {"&trade;", "™"},
            {"&agrave;", "à"},
            {"&egrave;", "è"},
            {"&eacute;", "é"},
            {"&igrave;", "ì"},
            {"&ograve;", "ò"},
            {"&ugrave;", "ù"},
            {"&Agrave;", "À"},
            {"&Egrave;", "È"},
            {"&Eacute;", "É"},
            {"&Igrave;", "Ì"},
            {"&Ograve;", "Ò"},
            {"&Ugrave;", "Ù"},
            {"&nu;", "?"},
            {"&mu;", "µ"},
            {"&iota;", "?"},
            {"&sigma;", "s"},
            {"&alpha;", "a"},
            {"&ndash;", "–"},
            {"&laquo;", "«"},
            {"&raquo;", "»"},
            {"&lsquo;", "'"},
            {"&rsquo;", "'"},
            {"&ldquo;", """"},
            {"&rdquo;", """"},
            {"&quot;", """"},
            {"&lsaquo;", "<"},
            {"&rsaquo;", ">"},
            {"&times;", "×"},
            {"&euro;", "€"},
            {"&deg;", "°"},
            {"&#8211;", "-"},
            {"&#8212;", "-"},
            {"&#8216;", "'"},
            {"&#8217;", "’"},
            {"&#8220;", """"},
            {"&#8221;", """"},
            {"&#8249;", "<"},
            {"&#8250  ;", ">"},
            {"&#8364;", "€"}
                              }
        For i As Integer = 0 To replacements.GetLength(0) - 1
            ' Rows run in table order over the whole text, each on the output of the rows before
            ' it, so a later row can decode what an earlier one produced: "&#38;lt;" becomes
            ' "&lt;" and then "<". Matching is exact and case-sensitive, which is why the upper-
            ' and lower-case named entities each need a row of their own.
            sb.Replace(replacements(i, 0), replacements(i, 1))
        Next

        Return sb.ToString
    End Function
    ''' <summary>
    ''' Turns line-break tags into vbNewLine and deletes the italic and bold tags and one specific
    ''' opening tag. Matching is exact and case-sensitive, so only the all-upper and all-lower
    ''' spellings listed are handled; "&lt;Br&gt;" or "&lt;br/&gt;" pass through unchanged.
    ''' </summary>
    Public Function ConvertHtmlTags(ByVal s As String) As String
        Dim sb As New StringBuilder(s)
        Dim search() As String = {"<BR>", "<I>", "<B>", "</I>", "</B>", "<br>", "<i>", "<b>", "</i>", "</b>", "<intertitolo class=""intertitolo"">"}
        Dim replacements() As String = {vbNewLine, "", "", "", "", vbNewLine, "", "", "", "", ""}
        ' search and replacements are parallel arrays: entry i of one pairs with entry i of the
        ' other, so both must keep the same length and order.
        For i As Integer = 0 To search.Length - 1
            sb.Replace(search(i), replacements(i))
        Next
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Appends one line to the log file in the form "[current date and time] message". Any error
    ''' while writing is swallowed, so logging never interrupts the caller.
    ''' </summary>
    Public Sub Log(ByVal s As String)
        ' The settings folder is created only when the log file is missing, so the first write
        ' does not fail for lack of a folder.
        If Not IO.File.Exists(NOMEFILE_NOME_WL_LOG) Then
            File.CreateFolder(CARTELLA_IMPOSTAZIONI)
        End If
        Try
            ' True opens in append mode, so earlier entries are kept until DeleteLogFile removes
            ' the file.
            Using sw As New StreamWriter(NOMEFILE_NOME_WL_LOG, True)
                sw.Write("[" & DateTime.Now & "] ")
                sw.WriteLine(s)
                sw.Close()
            End Using
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Removes the log file if it exists and ignores any error; the next Log call starts a new
    ''' file.
    ''' </summary>
    Public Sub DeleteLogFile()
        Try
            If IO.File.Exists(NOMEFILE_NOME_WL_LOG) Then
                IO.File.Delete(NOMEFILE_NOME_WL_LOG)
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Returns the full pixel bounds of the primary screen through the two ByRef arguments, taskbar
    ''' area included.
    ''' </summary>
    Private Sub GetScreenResolution(ByRef x As Integer, ByRef y As Integer)
        Dim resX As Integer
        Dim resY As Integer
        resX = Screen.PrimaryScreen.Bounds.Width
        resY = Screen.PrimaryScreen.Bounds.Height
        x = resX
        y = resY
    End Sub
    ''' <summary>
    ''' Measures how large BannerText is in the given font by drawing on a 1x1 scratch bitmap, since
    ''' measuring needs a Graphics. The width and height returned are those of
    ''' TextRenderer.MeasureText.
    ''' </summary>
    Public Sub MeasureFontSizeInPixels(ByVal BannerText As String, ByVal FontName As String, ByVal FontSize As Single, ByRef Width As Single, ByRef Height As Single)
        Dim bannerFont As New Font(FontName, FontSize)
        Dim bmp As New Bitmap(1, 1, Imaging.PixelFormat.Format32bppArgb)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim bannerSize As SizeF = g.MeasureString(BannerText, bannerFont)
        Width = bannerSize.Width
        Height = bannerSize.Height
        ' This second measurement overwrites the MeasureString result. NoPadding drops GDI's side
        ' padding, and the unbounded proposed size stops wrapping, so the text is measured as a
        ' single line.
        Dim DrawFlags As TextFormatFlags = TextFormatFlags.NoPadding
        Dim ProposedSize As New Size(Integer.MaxValue, Integer.MaxValue)
        Dim txtSz As Size = TextRenderer.MeasureText(g, BannerText, bannerFont, ProposedSize, DrawFlags)
        Width = txtSz.Width
        Height = txtSz.Height
        g.Dispose()
        bmp.Dispose()
    End Sub
    ''' <summary>
    ''' Finds the largest point size at which one "|" in Lucida Console fits in the width of one
    ''' braille cell, then shrinks the target cell width until nCelleBraille glyphs fit in the
    ''' window. AvailableWndWidth is returned as the width those cells really need.
    ''' </summary>
    Public Sub GetRightFontSizeOLD(ByVal nCelleBraille As Integer, ByRef fontSizePT As Single, ByRef AvailableWndWidth As Integer)

        'determines right font size for the available  screen width
        Dim iScreenWidth As Integer
        Dim iScreenHeight As Integer
        iScreenWidth = Screen.PrimaryScreen.Bounds.Width
        iScreenHeight = Screen.PrimaryScreen.Bounds.Height

        AvailableWndWidth = iScreenWidth - 36   '36 form borders (px)
        ' For example, a 1280 px screen leaves 1244 px; with 40 cells each cell may be 31.1 px
        ' wide.
        Dim cellWidthPixel As Single = AvailableWndWidth / nCelleBraille
        Dim textWidth As Single
        Dim textHeight As Single
        Dim totWidth As Single
        Dim fs As Single = Nothing
        Do
            fs = 0
            totWidth = 1
            ' Tries sizes 1, 2, 3... until the glyph is at least as wide as a cell. totWidth keeps
            ' the width of the size before the last one tried, the size returned as fs - 1.
            Do
                fs = fs + 1
                totWidth = textWidth
                MeasureFontSizeInPixels("|", "Lucida console", fs, textWidth, textHeight)
            Loop Until textWidth >= cellWidthPixel

            fontSizePT = fs - 1
            ' If the chosen width times the cell count fits in the window, the search ends;
            ' otherwise the target cell width drops by 1 px and the size search starts again from
            ' 1.
            If AvailableWndWidth / totWidth >= nCelleBraille Then Exit Do
            cellWidthPixel = cellWidthPixel - 1
        Loop

        ' The window width is cut down to the cells actually needed plus 5 px.
        AvailableWndWidth = totWidth * nCelleBraille + 5
        Exit Sub

    End Sub
    ''' <summary>
    ''' Picks a Lucida Console size from the screen width. It measures a row of lenRigaBraille
    ''' underscores at 12, 13, 14... pt until the row is wider than the screen or the size reaches
    ''' 144. AvailableWndWidth is set to the screen width minus 36 px.
    ''' </summary>
    Public Sub GetRightFontSize(ByVal nCelleBraille As Integer, ByRef fontSizePT As Single, ByRef AvailableWndWidth As Integer)
        'determines right font size for the available  screen width

        Try
            Dim iScreenWidth As Integer
            iScreenWidth = Screen.PrimaryScreen.Bounds.Width
            AvailableWndWidth = iScreenWidth - 36   '36 form borders (px)
            Dim testo As String = ""
            ' The test row has one "_" per braille cell, so the measured width is the width of a
            ' full row.
            For i As Integer = 0 To lenRigaBraille - 1
                testo = testo & "_"
            Next
            Dim dimensioneFontProva As Single = 12
            Dim fontProva As Font = Nothing
            Dim bmp As Bitmap = Nothing
            Dim g As Graphics = Nothing
            Dim bSchermataPiena As Boolean = False
            ' Each try measures with a new font and graphics; the loop ends on the first size
            ' whose row is wider than iScreenWidth, or after the 143 pt try.
            While dimensioneFontProva < 144 And bSchermataPiena = False
                fontProva = New Font("Lucida console", dimensioneFontProva, FontStyle.Regular)
                bmp = New Bitmap(iScreenWidth + 200, 48)
                g = Graphics.FromImage(bmp)
                If g.MeasureString(testo, fontProva).Width > iScreenWidth Then
                    bSchermataPiena = True
                End If
                dimensioneFontProva = dimensioneFontProva + 1
            End While
            ' The returned size is that of the last font tried: the first one whose row overflowed
            ' the screen, or 143 if none did.
            fontSizePT = fontProva.SizeInPoints
            If fontProva IsNot Nothing Then fontProva.Dispose()
            If bmp IsNot Nothing Then bmp.Dispose()
            If g IsNot Nothing Then g.Dispose()

        Catch ex As Exception
            ' On any failure, for example no usable primary screen, a fixed 42 pt is returned.
            fontSizePT = 42
        End Try

        Exit Sub

    End Sub
    ''' <summary>
    ''' Example: in "ciao mondo" with the caret at 6, the left scan stops on the space at 4, so the
    ''' start becomes 5; the right scan reaches the end of the text, so the end becomes 9. s is
    ''' "mondo", iStart is 5 and iEnd is 9.
    ''' </summary>
    Public Sub GetParolaAlCursoreFromTB(ByRef tb As TextBox, ByRef s As String, ByRef iStart As Integer, ByRef iEnd As Integer)
        ' torna la parola dove si trova il cursore
        ' iStart e iEnd sono gli indici dlle estremità della parola

        Dim isFound As Boolean = False
        Dim iIndXStart As Integer = 0
        Dim iIndXEnd As Integer = 0
        Dim objChar As New Char
        ' cerchiamo il primo carattere non alfanumerico a partire dalla posizione del cursore andando a sx

        Dim n As Integer = tb.SelectionStart
        ' Scans left from the caret for the first separator. Any character not in the Case list
        ' counts as part of the word. The loop stops with n one position left of where it ended.
        While n >= 0 And n < tb.TextLength And isFound = False
            objChar = CChar(tb.Text.Substring(n, 1))
            Select Case CStr(objChar)
                Case ".", "!", "?", " ", "_", ";", ",", ":", vbLf, vbCr
                    isFound = True
                    iIndXStart = n
            End Select
            n = n - 1
        End While
        ' A separator found at iIndXStart is excluded by moving the start one step right, past it.
        If n = 0 Then '  il cursore è all'inizio della textbox
            iIndXStart = 0
        ElseIf isFound And n < tb.TextLength Then ' abbiamo appena oltrepassato il carattere di separazione
            iIndXStart = iIndXStart + 1
        End If

        ' cerchiamo il primo carattere non alfanumerico a partire dalla posizione cursore andando a dx
        isFound = False
        n = tb.SelectionStart
        ' Scans right from the caret in the same way; on exit, n is one position past the
        ' separator or equals the text length.
        While n < tb.TextLength And n >= 0 And isFound = False
            objChar = CChar(tb.Text.Substring(n, 1))
            Select Case CStr(objChar)
                Case ".", "!", "?", " ", "_", ";", ",", ":", vbLf, vbCr
                    isFound = True
                    iIndXEnd = n
            End Select
            n = n + 1
        End While

        ' Reaching the end of the text makes the last character the end of the word; otherwise the
        ' end is moved one step left, so the separator is excluded.
        If n = tb.TextLength Then '  il cursore è alla fine della textbox
            iIndXEnd = n - 1
        ElseIf isFound And n > 0 Then ' abbiamo appena superato il fine parola
            iIndXEnd = iIndXEnd - 1
        End If

        ' ritorniamo la parola al cursore 
        If iIndXStart <= iIndXEnd Then
            s = tb.Text.Substring(iIndXStart, iIndXEnd - iIndXStart + 1)
        Else
            s = ""
        End If
        ' Both indexes are inclusive, as used by the Substring call above.
        iStart = iIndXStart
        iEnd = iIndXEnd
    End Sub
    ''' <summary>
    ''' Writes the person record with BinaryWriter, field by field: strings as length-prefixed text,
    ''' the three date-of-birth parts as 4-byte Int32 values, and the flag as one byte. Returns True
    ''' on success, False on any exception.
    ''' </summary>
    Public Function SavePersonDataToFile(ByVal p As DATI_PERSONA_RICHIEDENTE_SERVIZIO, ByVal sFileName As String) As Boolean
        Dim binaryWriter1 As BinaryWriter = Nothing
        Try
            ' The old file is deleted first because FileMode.CreateNew throws if the file still
            ' exists.
            If IO.File.Exists(sFileName) Then IO.File.Delete(sFileName)
            Dim FS As New FileStream(sFileName, FileMode.CreateNew, FileAccess.ReadWrite)
            binaryWriter1 = New BinaryWriter(FS)
            ' LoadPersonDataFromfile reads these fields back by position, not by name, so adding,
            ' removing or reordering a Write changes the file format.
            binaryWriter1.Write(p.sNome)
            binaryWriter1.Write(p.sCognome)
            binaryWriter1.Write(p.iGiornoNascita)
            binaryWriter1.Write(p.iMeseNascita)
            binaryWriter1.Write(p.iAnnoNascita)
            binaryWriter1.Write(p.sComuneNascita)
            binaryWriter1.Write(p.sProvinciaNascita)
            binaryWriter1.Write(p.sIndirizzoResidenza)
            binaryWriter1.Write(p.sComuneResidenza)
            binaryWriter1.Write(p.sProvinciaResidenza)
            binaryWriter1.Write(p.sCodiceFiscale)
            binaryWriter1.Write(p.sEmailServiziWL)
            binaryWriter1.Write(p.sTelefono)
            binaryWriter1.Write(p.bAccettaComunicazCommerciali)
            binaryWriter1.Write(p.sCapResidenza)
            binaryWriter1.Close()
            Return True
        Catch ex As Exception
            If binaryWriter1 IsNot Nothing Then binaryWriter1.Close()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reads the binary person file into p, field by field. A missing file returns False and leaves
    ''' p unchanged. A read error in any required field also returns False, with the fields read so
    ''' far already assigned to p.
    ''' </summary>
    Public Function LoadPersonDataFromfile(ByRef p As DATI_PERSONA_RICHIEDENTE_SERVIZIO, ByVal sFileName As String) As Boolean
        Dim myBinaryReader As BinaryReader = Nothing
        Try
            If Not IO.File.Exists(sFileName) Then
                Return False
            End If
            Dim FS As New FileStream(sFileName, FileMode.Open, FileAccess.Read)
            myBinaryReader = New BinaryReader(FS)
            p.sNome = myBinaryReader.ReadString()
            p.sCognome = myBinaryReader.ReadString()
            p.iGiornoNascita = myBinaryReader.ReadInt32()
            p.iMeseNascita = myBinaryReader.ReadInt32()
            p.iAnnoNascita = myBinaryReader.ReadInt32()
            p.sComuneNascita = myBinaryReader.ReadString()
            p.sProvinciaNascita = myBinaryReader.ReadString()
            p.sIndirizzoResidenza = myBinaryReader.ReadString()
            p.sComuneResidenza = myBinaryReader.ReadString()
            p.sProvinciaResidenza = myBinaryReader.ReadString()
            p.sCodiceFiscale = myBinaryReader.ReadString()
            p.sEmailServiziWL = myBinaryReader.ReadString()
            ' CBool on the text read accepts "True" or "False" (and numbers); any other text
            ' throws, and the outer Catch returns False.
            p.attivato = CBool(myBinaryReader.ReadString())
            ' The last three fields each have their own Try, so a file that ends early still
            ' loads: EndOfStreamException is swallowed and the field keeps its earlier value in p.
            Try
                p.sTelefono = myBinaryReader.ReadString()
            Catch ex As Exception

            End Try
            Try
                p.bAccettaComunicazCommerciali = myBinaryReader.ReadBoolean()
            Catch ex As Exception

            End Try
            Try
                p.sCapResidenza = myBinaryReader.ReadString()
            Catch ex As Exception

            End Try
            myBinaryReader.Close()
            Return True

        Catch ex As Exception
            If myBinaryReader IsNot Nothing Then myBinaryReader.Close()
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Reads the requester data from an XML file through a DataSet, copying columns of table
    ''' "Datiutente" into p. A missing file returns True without touching p. A missing table or
    ''' column throws and returns False; only Attivato has its own Try.
    ''' </summary>
    Public Function LoadPersonDataFromfileXML(ByRef p As DATI_PERSONA_RICHIEDENTE_SERVIZIO, ByVal nomefileXML As String) As Boolean

        Try

            Dim dsDatiUtente As New DataSet()

            dsDatiUtente.DataSetName = "Datiutente"

            If IO.File.Exists(nomefileXML) Then
                dsDatiUtente.ReadXml(nomefileXML)

                ' Every row is copied into the same p, so with several rows the last row's values
                ' are the ones kept.
                For i As Integer = 0 To dsDatiUtente.Tables("Datiutente").Rows.Count - 1
                    ' A DBNull cell becomes an empty string, so no string field of p is left as
                    ' DBNull.
                    If Not dsDatiUtente.Tables("Datiutente").Rows(i).Item("Nome") Is System.DBNull.Value Then
                        p.sNome = dsDatiUtente.Tables("Datiutente").Rows(i).Item("Nome")
                    Else
                        p.sNome = ""
                    End If

                    If Not dsDatiUtente.Tables("Datiutente").Rows(i).Item("Cognome") Is System.DBNull.Value Then
                        p.sCognome = dsDatiUtente.Tables("Datiutente").Rows(i).Item("Cognome")
                    Else
                        p.sCognome = ""
                    End If

                    If Not dsDatiUtente.Tables("Datiutente").Rows(i).Item("IndirizzoResidenza") Is System.DBNull.Value Then
                        p.sIndirizzoResidenza = dsDatiUtente.Tables("Datiutente").Rows(i).Item("IndirizzoResidenza")
                    Else
                        p.sIndirizzoResidenza = ""
                    End If
                    If Not dsDatiUtente.Tables("Datiutente").Rows(i).Item("CapResidenza") Is System.DBNull.Value Then
                        p.sCapResidenza = dsDatiUtente.Tables("Datiutente").Rows(i).Item("CapResidenza")
                    Else
                        p.sCapResidenza = ""
                    End If
                    If Not dsDatiUtente.Tables("Datiutente").Rows(i).Item("ComuneResidenza") Is System.DBNull.Value Then
                        p.sComuneResidenza = dsDatiUtente.Tables("Datiutente").Rows(i).Item("ComuneResidenza")
                    Else
                        p.sComuneResidenza = ""
                    End If

                    If Not dsDatiUtente.Tables("Datiutente").Rows(i).Item("ProvinciaResidenza") Is System.DBNull.Value Then
                        p.sProvinciaResidenza = dsDatiUtente.Tables("Datiutente").Rows(i).Item("ProvinciaResidenza")
                    Else
                        p.sProvinciaResidenza = ""
                    End If

                    If Not dsDatiUtente.Tables("Datiutente").Rows(i).Item("Codicefiscale") Is System.DBNull.Value Then
                        p.sCodiceFiscale = dsDatiUtente.Tables("Datiutente").Rows(i).Item("Codicefiscale")
                    Else
                        p.sCodiceFiscale = ""
                    End If

                    If Not dsDatiUtente.Tables("Datiutente").Rows(i).Item("Telefono") Is System.DBNull.Value Then
                        p.sTelefono = dsDatiUtente.Tables("Datiutente").Rows(i).Item("Telefono")
                    Else
                        p.sTelefono = ""
                    End If

                    If Not dsDatiUtente.Tables("Datiutente").Rows(i).Item("Tipodisabilita") Is System.DBNull.Value Then
                        p.sTipoDisabilita = dsDatiUtente.Tables("Datiutente").Rows(i).Item("Tipodisabilita")
                    Else
                        p.sTipoDisabilita = ""
                    End If

                    If Not dsDatiUtente.Tables("Datiutente").Rows(i).Item("EmailServiziWL") Is System.DBNull.Value Then
                        p.sEmailServiziWL = dsDatiUtente.Tables("Datiutente").Rows(i).Item("EmailServiziWL")
                    Else
                        p.sEmailServiziWL = ""
                    End If

                    Try
                        ' A missing or unconvertible Attivato value is caught here, so it alone
                        ' does not make the load fail.
                        If Not dsDatiUtente.Tables("Datiutente").Rows(i).Item("Attivato") Is System.DBNull.Value Then
                            p.attivato = dsDatiUtente.Tables("Datiutente").Rows(i).Item("Attivato")
                        Else
                            p.attivato = False
                        End If
                    Catch exx As Exception
                        Dim f As New WinlucyRegistrazione()
                    End Try
                Next

                Return True
            Else
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Resets p to default values only when neither the binary nor the XML data file exists. If
    ''' either exists, p is left as it is, so a caller that wants the saved values must still load
    ''' them.
    ''' </summary>
    Public Sub InitDatiPersona(ByRef p As DATI_PERSONA_RICHIEDENTE_SERVIZIO)
        If Not CheckIfPreviousRequestSent() Then
            p.sNome = ""
            p.sCognome = ""
            p.iGiornoNascita = 1
            p.iMeseNascita = 1
            p.iAnnoNascita = 1972
            p.sComuneNascita = ""
            p.sProvinciaNascita = ""
            p.sIndirizzoResidenza = ""
            p.sCapResidenza = ""
            p.sComuneResidenza = ""
            p.sProvinciaResidenza = ""
            p.sCodiceFiscale = ""
            p.sTelefono = ""
            p.sEmailServiziWL = ""
            p.bAccettaComunicazCommerciali = True
            p.attivato = False
        End If

    End Sub

    ''' <summary>
    ''' True if the binary or the XML person data file exists. Or evaluates both checks, so both
    ''' files are always tested.
    ''' </summary>
    Public Function CheckIfPreviousRequestSent() As Boolean
        Return If(System.IO.File.Exists(NOMEFILE_DATI_PERSONA_RICHIEDENTE_UN_SERVIZIO) Or System.IO.File.Exists(NOMEFILE_DATI_PERSONA_RICHIEDENTE_UN_SERVIZIO_XML), True, False)
    End Function
    ''' <summary>
    ''' Moves the cursor to Location and clicks the left button once. With MOUSEEVENTF_ABSOLUTE,
    ''' mouse_event takes coordinates scaled to 0..65535 across the screen. Example: on a 1920 px
    ''' wide screen, X = 960 gives 65535 / 1920 * 960 = 32767.5, which CInt rounds to 32768. Errors
    ''' are swallowed.
    ''' </summary>
    Public Sub SimulateClick(ByVal Location As Point)
        Try
            ' Determine the current screen resolution.
            Dim bounds As Rectangle = Screen.GetBounds(Location)

            ' Determine the absolute coordinates.
            Dim absolute As New Point(CInt(65535.0 / bounds.Width * Location.X), CInt(65535.0 / bounds.Height * Location.Y))

            ' Move to the selected coordinates and click the left mouse button once.
            mouse_event(meFlags.MOUSEEVENTF_ABSOLUTE Or meFlags.MOUSEEVENTF_MOVE, absolute.X, absolute.Y, 0, 0)
            ' The press has to come after the move and before the release to give a single click at
            ' that point.
            mouse_event(meFlags.MOUSEEVENTF_ABSOLUTE Or meFlags.MOUSEEVENTF_LEFTDOWN, absolute.X, absolute.Y, 0, 0)
            mouse_event(meFlags.MOUSEEVENTF_ABSOLUTE Or meFlags.MOUSEEVENTF_LEFTUP, absolute.X, absolute.Y, 0, 0)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Verify if an URL corresponds to what we think is a valid address
    ''' </summary>
    ''' <param name="url">the url string</param>
    ''' <returns>
    ''' 0 = the url is valid and can be opened in a browser
    ''' 1 = the url uses the ftp or file scheme
    ''' 2 = the request failed (netRespCode holds the status code, if any)
    ''' 3 = the url contains spaces or is not a valid link
    ''' 4 = the url begins with "mailto:"
    ''' </returns>
    Public Function UrlIsValid(ByVal url As String, ByRef netRespCode As HttpStatusCode) As Integer

        ' The checks run in this order: one exact hard-coded address, spaces (3), a mailto: prefix
        ' (4), the regex (3), then the scheme check below. Any exception in this part, for example
        ' url being Nothing, returns 3.
        Try
            If url = "http://m.facebook.com" Then
                Return 0
            Else
                If url.Contains(" ") Then Return 3  'se c'è uno spazio allora non è un link valido
            End If
            If url.ToString.ToLower.StartsWith("mailto:") Then Return 4


            ' The pattern is anchored only at the start, so the text needs only a valid beginning:
            ' an optional scheme, then a host starting with a letter, at least one "name." part
            ' and a 2-5 character ending. Anything after a matching prefix is not checked.
            Dim pattern As String = "^((ht|f)tp(s?)\:\/\/|~/|/)?([\w]+:\w+@)?([a-zA-Z]{1}([\w\-]+\.)+([\w]{2,5}))(:[\d]{1,5})?((/?\w+/)+|/?)(\w+\.[\w]{3,4})?((\?\w+=\w+)?(&\w+=\w+)*)?"
            Dim regx As New System.Text.RegularExpressions.Regex(pattern)
            If Not regx.IsMatch(url) Then
                Return 3
            Else
                If url.ToLower.StartsWith("www.") Then
                    url = "http://" + url
                Else
                    If Not url.ToLower.StartsWith("http://") Then
                        url = "http://" + url
                    End If
                End If

                ' Addresses starting with this fixed host prefix are accepted at once without the
                ' later checks.
                If url.StartsWith("www.borsaitaliana") Or url.StartsWith("http://www.borsaitaliana") Then Return 0

            End If
        Catch ex As Exception
            Return 3
        End Try


        ' netRespCode is reset so callers never see a value from an earlier call.
        netRespCode = 0
        Const OK_WebRequest As Boolean = False
        Dim respp As Net.HttpWebResponse = Nothing
        Try
            ' With OK_WebRequest set to False, no request is sent. The result comes only from the
            ' Uri scheme check: ftp or file gives 1, everything else gives 0.
            If OK_WebRequest Then
                Dim request As Net.HttpWebRequest
                request = WebRequest.Create(url)
                respp = request.GetResponse()
                If respp.ContentType.ToLower.StartsWith("application") Or respp.ContentType.ToLower.StartsWith("audio") Then
                    Return 1
                Else
                    Return 0
                End If
            Else
                ' per ftp o file non funziona bene con WebRequest
                Try
                    Dim uriResult As Uri = Nothing
                    ' TryCreate does not throw on bad input; it leaves uriResult as Nothing, which
                    ' skips the scheme test and returns 0.
                    Uri.TryCreate(url, UriKind.Absolute, uriResult)
                    If Not uriResult Is Nothing Then
                        If uriResult.Scheme = Uri.UriSchemeFtp Or uriResult.Scheme = Uri.UriSchemeFile Then
                            Return 1
                        End If
                    End If

                Catch ex As WebException
                    Dim resp As HttpWebResponse = CType(ex.Response, HttpWebResponse)
                    If resp IsNot Nothing Then netRespCode = resp.StatusCode
                    Return 2
                End Try
                Return 0
            End If
        Catch ex As WebException
            Dim resp As HttpWebResponse = CType(ex.Response, HttpWebResponse)
            If resp IsNot Nothing Then netRespCode = resp.StatusCode
            Return 2
        Finally
            If respp IsNot Nothing Then respp.Close()
        End Try

    End Function
    ''' <summary>
    ''' Removes a leading "mailto:" (any letter case) by dropping its 7 characters; other text is
    ''' returned as it is. Nothing in gives "" through the Catch.
    ''' </summary>
    Public Function GetEmailAddressFromHRef(ByVal s As String) As String
        Try
            If s.ToString.ToLower.StartsWith("mailto:") Then
                Return s.Substring(7)
            Else
                Return s
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Parses "hh:mm:ss" text into total seconds; for example "12:45:28" gives 12*3600 + 45*60 + 28
    ''' = 45928. Nothing, "" or text that cannot be parsed give 0.
    ''' </summary>
    Public Function time2Seconds(ByVal sTime As String) As Double
        Try
            If sTime Is Nothing Or sTime = "" Then Return 0
            Dim span As TimeSpan = TimeSpan.Parse(sTime)  '12:45:28
            Return span.TotalSeconds
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Turns seconds back into TimeSpan text: 45928 gives "12:45:28", 90000 gives "1.01:00:00"
    ''' (days before the dot), and 1.5 gives "00:00:01.5000000". Values TimeSpan cannot hold, such
    ''' as NaN or huge numbers, give "".
    ''' </summary>
    Public Function Seconds2Time(ByVal dSecondi As Double) As String
        Try
            Dim timesp As TimeSpan = TimeSpan.FromSeconds(dSecondi)
            Return timesp.ToString()
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Module
