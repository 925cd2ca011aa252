' Speech-driven reading, searching and caret navigation for RichTextBox controls, built on a SAPI
' SpVoice whose Word events report reading progress. LeggiDalCursoreAllaFine,
' LeggiDallInizioAlCursore and LeggiTutto record the calling object in CurrentMe and the target
' box in CurrentControlRTB or CurrentControlRTB_ReadOnly, set the caller's arMode flag and hand
' text to Speech.SayString. As each word is spoken, sintesi_word passes its position back through
' CurrentMe.UpdatePositionDuringAutoRead. Trova returns the searched string through its ByRef
' argument so TrovaSuccessivo can continue from the caret, and Sostituisci replaces in place. The
' other helpers scan the text one character at a time for sentence terminators (. ! ?) or word
' delimiters to extract the current word, sentence or braille-row text, or to move the caret.
Partial Module Common


    ''' <summary>
    ''' Late-bound receiver of the word-position callbacks. The reading routines set it only while
    ''' it is Nothing, so a later caller does not replace the first one.
    ''' </summary>
    Public CurrentMe As Object
    Public WithEvents sintesi As SpeechLib.SpVoice

    ''' <summary>
    ''' Handles each Word event from the voice. CharacterPosition and Length locate the word within
    ''' the text the voice is speaking, not within the whole box, so mapping them back needs that
    ''' text's offset, such as the iStart returned by the reading routines. DoEvents processes
    ''' pending messages so the form can update while speech continues. Any exception from the
    ''' late-bound call is swallowed.
    ''' </summary>
    Private Sub sintesi_word (ByVal StreamNumber As Long, ByVal StreamPosition As Object, ByVal CharacterPosition As Long, ByVal Length As Long) Handles sintesi.Word

        ' Equivalent to If CurrentMe Is Nothing: with no registered receiver there is nowhere to
        ' report.
        If Not (CurrentMe IsNot Nothing) Then
            Return
        End If
        ' Both branches make the same call. Together they require that at least one of the two
        ' shared boxes has been registered, and the editable one is checked first.
        If Not (CurrentControlRTB Is Nothing) Then
            Try
                Call CurrentMe.UpdatePositionDuringAutoRead(CharacterPosition, Length)
                Call windows.forms.Application.DoEvents()
            Catch ex As Exception
            End Try
        ElseIf Not (CurrentControlRTB_ReadOnly Is Nothing) Then
            Try
                Call CurrentMe.UpdatePositionDuringAutoRead(CharacterPosition, Length)
                Call windows.forms.Application.DoEvents()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Extracts the part of one display line that a braille row shows, starting at indPrimoCar, and
    ''' reports where the caret and selection fall. selectionStart and selectionEnd are absolute box
    ''' indices, and they stay -1 unless the selection begins inside the window from indPrimoCar to
    ''' indPrimoCar + lenRigaBraille.
    ''' </summary>
    Public Sub getCurrentTesto1RowAtScreen(   ByRef rtb As RichTextBox,
                                                    ByVal indPrimoCar As Integer,
                                                    ByVal linePositionRet As Integer,
                                                    ByRef riga  As String,
                                                    ByRef posCursore As Integer,
                                                    ByRef selectionStart As Integer,
                                                    ByRef selectionEnd As Integer )


        Dim i                           As Integer
        Dim carLetto                    As Char

        selectionStart = -1
        selectionEnd = -1
        If rtb.SelectionLength > 0 Then

            Dim indPrimoSelezionato As Integer
            Dim indUltimoSelezionato As Integer
            indPrimoSelezionato = rtb.SelectionStart
            indUltimoSelezionato = rtb.SelectionStart + rtb.SelectionLength
            ' When the selection starts in the window, its end is clipped to the window's end.
            ' Example: with indPrimoCar 40 and lenRigaBraille 20, a selection at 45 of length 30
            ' gives 45 and 60. A selection starting at 30 gives -1 and -1, even though it overlaps
            ' the window.
            If indPrimoSelezionato >= indPrimoCar And indPrimoSelezionato <= indPrimoCar + lenRigaBraille Then
                selectionStart = indPrimoSelezionato
                If indUltimoSelezionato >= indPrimoCar Then

                    If indUltimoSelezionato <= indPrimoCar + lenRigaBraille Then
                        selectionEnd = indUltimoSelezionato
                    Else
                        selectionEnd = indPrimoCar + lenRigaBraille
                    End If
                End If
            End If

        End If


        ' riga collects characters from indPrimoCar up to, but not including, the first carriage
        ' return or the first character that GetLineFromCharIndex puts on a line other than
        ' linePositionRet. A word-wrapped line therefore stops at the wrap point. The result is
        ' not limited to lenRigaBraille characters.
        riga = ""

        i = indPrimoCar
        Dim fineRigaRtb As Boolean = False
        Do While i < rtb.TextLength And Not fineRigaRtb
            carLetto = rtb.Text.Chars(i)

            If carLetto = ControlChars.Cr Or Not (rtb.GetLineFromCharIndex(i) = linePositionRet) Then
                fineRigaRtb = True

            Else
                riga = riga & carLetto
                
            End If
            i += 1



        Loop

        Dim len_riga As Integer = Len(riga)

        ' posCursore is relative to indPrimoCar and is not clamped: a caret before the row gives a
        ' negative value, and one past it gives a value beyond Len(riga).
        posCursore = rtb.SelectionStart - indPrimoCar
        riga = riga

        Return

    End Sub

    ''' <summary>
    ''' Speaks the text between the nearest sentence terminator at or before the caret and the next
    ''' one at or after it.
    ''' </summary>
    Public Sub LeggiFraseCorrente(ByRef rtb As RichTextBox)
        Dim ll As Char
        Dim testo As String
        Dim fineFrase As Integer
        Dim inizioFrase As Integer
        Dim i As Integer
        Dim trovato As Boolean = False

        i = rtb.SelectionStart
        ' Scans forward; i ends one past the terminator, or at TextLength when none is found.
        Do While i < rtb.TextLength And Not trovato
            ll = Mid(rtb.Text.ToString, i + 1, 1)
            If CStr(ll) = "." Or CStr(ll) = "!" Or CStr(ll) = "?" Then
                trovato = True
            End If
            i = i + 1
        Loop
        ' fineFrase is the index of the first . ! or ? at or after the cursor, or TextLength - 1
        ' if there is none.
        fineFrase = i - 1

        trovato = False
        i = rtb.SelectionStart
        ' The backward scan includes the caret position itself, so a caret sitting on a terminator
        ' finds it at once on both scans.
        Do While i >= 0 And Not trovato
            ll = Mid(rtb.Text.ToString, i + 1, 1)
            If CStr(ll) = "." Or CStr(ll) = "!" Or CStr(ll) = "?" Then
                trovato = True
            End If
            i = i - 1
        Loop
        ' inizioFrase is the index of the nearest terminator at or before the cursor, or 0 if there
        ' is none.
        inizioFrase = i + 1
        ' Mid is 1-based, so this takes indices inizioFrase to fineFrase - 1. Example: in "Ciao. Va
        ' bene? Si." with the cursor at 9, fineStart is 13, inizioEnd is 4, and ". Va bene" is
        ' spoken. With the cursor on a terminator the length is 0 and nothing is heard.
        testo = Mid(rtb.Text.ToString, inizioFrase + 1, fineFrase - inizioFrase)
        Speech.SayString(testo, 1)
    End Sub

    ''' <summary>
    ''' Asks for a search string and a replacement, then replaces every match from the caret onward,
    ''' without wrapping to text before the caret, and reports the count. Cancelling either prompt
    ''' leaves the text untouched.
    ''' </summary>
    Public Sub Sostituisci(ByRef rtb As RichTextBox)
        Dim sLocateInto As String
        Dim sReplaceWith As String
        Dim i As Integer
        Dim NumRep As Integer = 0

        Dim dlg As New WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa(gsMsg_TestoDaSostituire, "")
        dlg.Text = gsMenu_Sostituisci
        dlg.ShowDialog()
        If dlg.DialogResult = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        sLocateInto = dlg.Value
        Dim dlg1 As New WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa(gsMsg_NuovoTesto, "")
        dlg1.Text = gsMenu_Sostituisci
        dlg1.ShowDialog()

        If dlg1.DialogResult = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        sReplaceWith = dlg1.Value
        ' RichTextBoxFinds.None does not include MatchCase, so matching ignores case.
        i = rtb.Find(sLocateInto, rtb.SelectionStart, RichTextBoxFinds.None)
        Do While i <> -1
            NumRep = (NumRep + 1)
            ' Mono's Find gives the position without selecting the match, as .NET's does.
            rtb.Select(i, sLocateInto.Length)
            rtb.SelectedText = sReplaceWith
            ' Assigning SelectedText leaves the caret just after the inserted text. The next
            ' search therefore starts past the replacement, and a replacement that contains the
            ' search string is not matched again.
            i = rtb.Find(sLocateInto, rtb.SelectionStart, RichTextBoxFinds.None)
        Loop
        Dim dlg2 As New Messaggio()
        If NumRep > 0 Then
            dlg2.sLabel = gsMsg_TestoSpazio & sLocateInto & gsMsg_SostituitoCon & sReplaceWith & " " & CStr(NumRep) & gsMsg_Volte
            dlg2.ShowDialog()
        Else
            dlg2.sLabel = gsMsg_TestoSpazio & sLocateInto & gsMsg_NonTrovato
            dlg2.ShowDialog()
        End If
        Return

    End Sub

    ''' <summary>
    ''' Prompts for a string, selects its first match and speaks the whole display line containing
    ''' it. The string is returned through s for TrovaSuccessivo. When there is no match, a yes/no
    ''' prompt offers a second search after moving the caret to the start.
    ''' </summary>
    Public Sub Trova(ByRef rtb As RichTextBox, ByRef s As String)
        Dim posTrovata As Integer
        Dim sLocateInto As String

        Dim dlg As New WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa(gsMenu_Trova, "")
        dlg.Text = gsMenu_Trova
        dlg.ShowDialog()
        If dlg.DialogResult = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        sLocateInto = dlg.Value
        ' s is set as soon as the prompt is confirmed, even when the string is then not found.
        s = sLocateInto
        ' The single-argument Find searches the whole text from its beginning, not from the caret.
        posTrovata = rtb.Find(sLocateInto)
        If posTrovata <> -1 Then
            ' Mono's Find gives the position without selecting the match, as .NET's does.
            rtb.Select(posTrovata, sLocateInto.Length)
            Dim indRiga As Integer
            Dim indPrimoCar   As Integer
            Dim indUltimCar   As Integer
            indRiga = rtb.GetLineFromCharIndex(posTrovata)
            indPrimoCar = rtb.GetFirstCharIndexFromLine(indRiga)
            indUltimCar = rtb.GetFirstCharIndexFromLine(indRiga + 1)
            If indUltimCar = -1 Then indUltimCar = rtb.TextLength

            ' These checks keep Substring inside the text. When indUltimCar equals TextLength the
            ' line runs to the end of the text.
            If indUltimCar >= 0 And indUltimCar <= rtb.TextLength And indPrimoCar >= 0 And indPrimoCar < rtb.TextLength And indUltimCar >= indPrimoCar Then
                Dim nuovaRiga As String = rtb.Text.Substring(indPrimoCar, indUltimCar - indPrimoCar)
                Speech.SayString((nuovaRiga), 1)
            End If
        Else
            Dim dlg1 As New SiNo()
            dlg1.sLabel = gsMsg_Stringa & sLocateInto & gsMsg_NonTrovataRicDaInizio
            dlg1.ShowDialog()
            ' sResult is compared with the localized yes string, not with a DialogResult.
            If dlg1.sResult = gsMsg_Si Then
                rtb.SelectionStart = 0
                posTrovata = rtb.Find(sLocateInto)
                If posTrovata <> -1 Then
                    rtb.Select(posTrovata, sLocateInto.Length)
                    Dim indRiga As Integer
                    Dim indPrimoCar   As Integer
                    Dim indUltimCar   As Integer
                    indRiga = rtb.GetLineFromCharIndex(posTrovata)
                    indPrimoCar = rtb.GetFirstCharIndexFromLine(indRiga)
                    indUltimCar = rtb.GetFirstCharIndexFromLine(indRiga + 1)
                    If indUltimCar = -1 Then indUltimCar = rtb.TextLength

                    If indUltimCar >= 0 And indUltimCar <= rtb.TextLength And indPrimoCar >= 0 And indPrimoCar < rtb.TextLength And indUltimCar >= indPrimoCar Then
                        Dim nuovaRiga As String = rtb.Text.Substring(indPrimoCar, indUltimCar - indPrimoCar)
                        Speech.SayString((nuovaRiga), 1)
                    End If
                Else
                    Dim dlg2 As New Messaggio()
                    dlg2.sLabel = gsMsg_Stringa & sLocateInto & gsMsg_SpazioNonTrovataPremiInvio
                    dlg2.ShowDialog()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Continues a search with the string saved by Trova, starting from the character after the
    ''' caret, then selects the match and speaks its line. It does not wrap. With no further match
    ''' it shows a message; with the caret on the last character or at the end, nothing happens at
    ''' all.
    ''' </summary>
    Public Sub TrovaSuccessivo(ByRef rtb As RichTextBox, s As String)
        Dim posTrovata As Integer


        ' cerca la parola se è diversa dal null string: ""
        If s <> "" Then
            ' Starting one past SelectionStart skips the match the previous search left selected,
            ' which starts at the caret. The guard keeps that start inside the text.
            If rtb.SelectionStart + 1 < rtb.TextLength Then
                posTrovata = rtb.Find(s, rtb.SelectionStart + 1, RichTextBoxFinds.None)

                If posTrovata <> -1 Then
                    rtb.Select(posTrovata, s.Length)
                    Dim indRiga As Integer
                    Dim indPrimoCar   As Integer
                    Dim indUltimCar   As Integer
                    indRiga = rtb.GetLineFromCharIndex(posTrovata)
                    indPrimoCar = rtb.GetFirstCharIndexFromLine(indRiga)
                    indUltimCar = rtb.GetFirstCharIndexFromLine(indRiga + 1)
                    If indUltimCar = -1 Then indUltimCar = rtb.TextLength

                    If indUltimCar >= 0 And indUltimCar <= rtb.TextLength And indPrimoCar >= 0 And indPrimoCar < rtb.TextLength And indUltimCar >= indPrimoCar Then
                        Dim nuovaRiga As String = rtb.Text.Substring(indPrimoCar, indUltimCar - indPrimoCar)
                        Speech.SayString((nuovaRiga), 1)
                    End If
                Else
                    Dim dlg2 As New Messaggio()
                    dlg2.sLabel = s & gsMsg_SpazioNonTrovataPremiInvio
                    dlg2.ShowDialog()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Toggles reading from the caret to the end. A call while arMode is True stops speech and
    ''' clears the flag. Otherwise it registers the caller and box for the Word callbacks, focuses
    ''' the box, sets arMode and speaks. iStart receives the box index of the first spoken
    ''' character; iEnd receives Stringhe.GetIndexLastValidChar of the spoken string, so it is
    ''' relative to iStart. Any exception is swallowed.
    ''' </summary>
    Public Sub LeggiDalCursoreAllaFine(ByRef _me As Object,
                                       ByRef rtb As RichTextBox,
                                       ByVal tipoRtb As Integer,
                                       ByRef arMode As Boolean,
                                       ByRef iStart As Integer,
                                       ByRef iEnd As Integer)
        Try
            If arMode Then
                arMode = False
                If useSpeech Then
                    Speech.StopSpeech()
                End If

            Else

                ' A caret on the last character ends the call without setting arMode, so the next
                ' call still tries to read.
                If rtb.SelectionStart = rtb.TextLength - 1 Then
                    Exit Sub
                End If
                If CurrentMe Is Nothing Then
                    CurrentMe = _me
                End If
                ' tipoRtb 0 uses CurrentControlRTB and 1 uses CurrentControlRTB_ReadOnly; any
                ' other value registers no box. Each shared box is kept once set, so a different
                ' rtb passed later is not registered, and the box registered earlier is the one
                ' focused.
                If tipoRtb = 0 Then
                    If CurrentControlRTB Is Nothing Then
                        CurrentControlRTB = rtb
                    End If
                    If Not CurrentControlRTB.Focused  Then
                        CurrentControlRTB.Focus()
                    End If
                ElseIf tipoRtb = 1 Then
                    If CurrentControlRTB_ReadOnly Is Nothing Then
                        CurrentControlRTB_ReadOnly = rtb
                    End If
                    If Not CurrentControlRTB_ReadOnly.Focused Then
                        CurrentControlRTB_ReadOnly.Focus()
                    End If
                End If
                ' arMode is set before the text is checked, so if nothing is spoken the next call
                ' takes the stop branch.
                arMode = True
           

                iStart = rtb.SelectionStart
                Dim s As String = rtb.Text.Substring(rtb.SelectionStart)

                iEnd = Stringhe.GetIndexLastValidChar(s)
                If iEnd <> -1 Then
                    ' Text beyond 100000 characters is dropped before speaking, and iEnd is
                    ' recomputed for the shortened string.
                    If s.Length > 100000 Then
                        s = s.Substring(0, 100000)
                        iEnd = Stringhe.GetIndexLastValidChar(s)
                    End If
                    Speech.SayString(s, 1)
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Toggles reading from the start of the text up to the character before the caret.
    ''' Registration and arMode are handled as in LeggiDalCursoreAllaFine, but there is no exception
    ''' handling. A caret at 0 does nothing and leaves arMode False.
    ''' </summary>
    Public Sub LeggiDallInizioAlCursore(ByRef _me As Object,
                                        ByRef rtb As RichTextBox,
                                        ByVal tipoRtb As Integer,
                                        ByRef arMode As Boolean,
                                        ByRef iStart As Integer,
                                        ByRef iEnd As Integer)
        If arMode Then
            arMode = False
            If useSpeech Then
                Speech.StopSpeech()
            End If

        Else

            If rtb.SelectionStart <> 0 Then
                If CurrentMe Is Nothing Then
                    CurrentMe = _me
                End If

                If tipoRtb = 0 Then
                    If CurrentControlRTB Is Nothing Then
                        CurrentControlRTB = rtb
                    End If
                    If Not CurrentControlRTB.Focused  Then
                        CurrentControlRTB.Focus()
                    End If
                ElseIf tipoRtb = 1 Then
                    If CurrentControlRTB_ReadOnly Is Nothing Then
                        CurrentControlRTB_ReadOnly = rtb
                    End If
                    If Not CurrentControlRTB_ReadOnly.Focused Then
                        CurrentControlRTB_ReadOnly.Focus()
                    End If
                End If
                arMode = True
                iStart = 0
                ' Mid is 1-based, so this takes indices 0 to SelectionStart - 1. Example: a caret
                ' at 5 in "Ciao mondo" gives "Ciao ".
                Dim s = Mid(rtb.Text.ToString, 1, rtb.SelectionStart)
                iEnd = Stringhe.GetIndexLastValidChar(s)
                If iEnd <> - 1  Then

                    ' Truncation keeps the first 100000 characters, so for a long text the part
                    ' nearest the caret is the part not spoken.
                    If s.Length > 100000 Then
                        s = s.Substring(0, 100000)
                        iEnd = Stringhe.GetIndexLastValidChar(s)
                    End If

                   Speech.SayString(s, 1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the whole text from the beginning. Unlike the other two reading routines it is not a
    ''' toggle: it stops any current speech, sets arMode and moves the caret to 0, then registers
    ''' the caller and box as they do.
    ''' </summary>
    Public Sub LeggiTutto(ByRef _me As Object,
                          ByRef rtb As RichTextBox,
                          ByVal tipoRtb As Integer,
                          ByRef arMode As Boolean,
                          ByRef iStart As Integer,
                          ByRef iEnd As Integer)
        Try
            arMode = True
            ' StopSpeech is called here whatever useSpeech holds, unlike in the toggle branches.
            Speech.StopSpeech()
            rtb.SelectionStart = 0


            If CurrentMe Is Nothing Then
                CurrentMe = _me
            End If
            If tipoRtb = 0 Then
                If CurrentControlRTB Is Nothing Then
                    CurrentControlRTB = rtb
                End If
                If Not CurrentControlRTB.Focused  Then
                    CurrentControlRTB.Focus()
                End If
            ElseIf tipoRtb = 1 Then
                If CurrentControlRTB_ReadOnly Is Nothing Then
                    CurrentControlRTB_ReadOnly = rtb
                End If
                If Not CurrentControlRTB_ReadOnly.Focused Then
                    CurrentControlRTB_ReadOnly.Focus()
                End If
            End If
            arMode = True
            iStart = 0
            Dim s As String = rtb.Text
            iEnd = Stringhe.GetIndexLastValidChar(s)
            If iEnd <> -1  Then
                If s.Length > 100000 Then
                    s = s.Substring(0, 100000)
                    iEnd = Stringhe.GetIndexLastValidChar(s)
                End If
                Speech.SayString(s, 1)
            End If
            
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Speaks the selection, truncated to 100000 characters, without touching arMode or the shared
    ''' registrations. With no selection, an empty string is passed to Speech.SayString.
    ''' </summary>
    Public Sub LeggiIlTestoSelezionato(ByRef rtb As RichTextBox)
        Dim s As String = rtb.SelectedText.ToString
        If s.Length > 100000 Then
            s = s.Substring(0, 100000)
        End If
        Speech.SayString(s, 1)
    End Sub

    ''' <summary>
    ''' Returns the characters from the caret forward up to, not including, the first delimiter (. !
    ''' ? space _ ; , : LF or CR). Only the part of the word at and after the caret is returned.
    ''' Example: in "casa bella" with the caret at 2 it returns "sa". A caret on a delimiter or at
    ''' the end returns an empty string.
    ''' </summary>
    Public Function GetParolaCorrente(ByRef rtb As RichTextBox) As String
        Dim riga As String = ""
        Dim i As Integer
        Dim chchar As Char
        Dim arTrovato As Boolean = False
        i = rtb.SelectionStart
        Do While i < rtb.TextLength And Not arTrovato
            chchar = rtb.Text.Substring(i, 1)
            If CStr(chchar) = "." Or CStr(chchar) = "!" Or CStr(chchar) = "?" Or CStr(chchar) = " " Or CStr(chchar) = "_" Or CStr(chchar) = ";" Or CStr(chchar) = "," Or CStr(chchar) = ":" Or CStr(chchar) = vbLf Or CStr(chchar) = vbCr Then
                arTrovato = True
            Else
                riga = riga & chchar
            End If
            i = i + 1
        Loop

        Return riga
    End Function

    ''' <summary>
    ''' Finds the whole word around the caret, bounded by the same delimiters as GetParolaCorrente.
    ''' It returns the word in s, with iStart and iEnd as inclusive box indices.
    ''' </summary>
    Public Sub GetParolaAlCursoreFromRTB(ByRef rtb As RichTextBox, ByRef s As String, ByRef iStart As Integer, ByRef iEnd As Integer)

        Dim i As Integer
        Dim chchar As Char
        Dim arTrovato As Boolean = False
        Dim iStartDef As Integer = 0
        Dim iEndDef As Integer = 0

        ' The backward scan starts at the caret clamped to the last character, so a caret at the
        ' end of the text still finds the word before it. Example: for "casa bella" with the caret
        ' at 6, the scan stops on the space at 4, so iStartDef becomes 5. The forward scan reaches
        ' the end, giving iEndDef 9 and s "bella".
        i = Math.Min(rtb.SelectionStart, rtb.TextLength - 1)
        Do While i >= 0 And i < rtb.TextLength And Not arTrovato
            chchar = rtb.Text.Substring(i, 1)
            If CStr(chchar) = "." Or CStr(chchar) = "!" Or CStr(chchar) = "?" Or CStr(chchar) = " " Or CStr(chchar) = "_" Or CStr(chchar) = ";" Or CStr(chchar) = "," Or CStr(chchar) = ":" Or CStr(chchar) = vbLf Or CStr(chchar) = vbCr Then
                arTrovato = True
                iStartDef = i

            End If
            i = i - 1
        Loop

        If Not arTrovato Then
            iStartDef = 0
        ElseIf arTrovato And i < rtb.TextLength Then
            iStartDef += 1
        End If


        arTrovato = False
        i = rtb.SelectionStart
        Do While i < rtb.TextLength And i >= 0 And Not arTrovato
            chchar = rtb.Text.Substring(i, 1)
            If CStr(chchar) = "." Or CStr(chchar) = "!" Or CStr(chchar) = "?" Or CStr(chchar) = " " Or CStr(chchar) = "_" Or CStr(chchar) = ";" Or CStr(chchar) = "," Or CStr(chchar) = ":" Or CStr(chchar) = vbLf Or CStr(chchar) = vbCr Then
                arTrovato = True
                iEndDef = i

            End If
            i = i + 1
        Loop
        ' With no delimiter, the word ends at the last character scanned; otherwise it ends one
        ' before the delimiter. A caret on a delimiter puts the end before the start, for example
        ' iStart 5 and iEnd 3 for the space in "casa bella", and s is then empty. An empty text
        ' gives iStart 0, iEnd -1 and an empty s.
        If Not arTrovato Then
            iEndDef = i - 1
        ElseIf arTrovato And i > 0 Then
            iEndDef -= 1
        End If
        If iStartDef <= iEndDef Then
            s = rtb.Text.Substring(iStartDef, iEndDef - iStartDef + 1)
        Else
            s = ""
        End If
        iStart = iStartDef
        iEnd = iEndDef
    End Sub

    ''' <summary>
    ''' Returns the text typed just before the caret, back to the nearest delimiter. LF and CR are
    ''' not delimiters here, so the result can cross line breaks. With no delimiter, the whole text
    ''' up to the caret is returned.
    ''' </summary>
    Public Function GetParolaScritta(ByRef rtb As RichTextBox) As String
        Dim riga As String = ""
        Dim i As Integer
        Dim chchar As Char
        Dim PrimaPosizInserita As Integer
        Dim trovato As Boolean = False

        i = rtb.SelectionStart - 1
        Do While i >= 0 And Not trovato
            chchar = Mid(rtb.Text.ToString, i + 1, 1)
            If CStr(chchar) = "." Or CStr(chchar) = "!" Or CStr(chchar) = "?" Or CStr(chchar) = " " Or CStr(chchar) = "_" Or CStr(chchar) = ";" Or CStr(chchar) = "," Or CStr(chchar) = ":" Then
                trovato = True
            End If
            i = i - 1
        Loop
        ' The loop steps once past a found delimiter, so PrimaPosizInserita is the delimiter's own
        ' index and the delimiter becomes the first character of the result. Example: "ciao mon"
        ' with the caret at 8 gives " mon".
        PrimaPosizInserita = i + 1

        If trovato Or PrimaPosizInserita = 0 Then
            riga = Mid(rtb.Text.ToString, PrimaPosizInserita + 1, rtb.SelectionStart - PrimaPosizInserita)
        Else
            riga = ""
        End If
        Return riga
    End Function

    ''' <summary>
    ''' Moves the caret to the start of the sentence it is in, or to the start of the previous
    ''' sentence when it is already at a sentence start. It scans backward for a terminator, then
    ''' skips the whitespace after it. It goes to 0 when no suitable terminator exists.
    ''' </summary>
    Public Sub VaiAllaFrasePrecedente(ByRef rtb As RichTextBox)
        Dim i As Integer
        Dim ll As Char
        Dim trovato As Boolean = False
        Dim FindSpace As Boolean = True

        i = rtb.SelectionStart - 1
        Do While i >= 0 And Not trovato
            ll = rtb.Text.Substring(i, 1)
            ' FindSpace stays True while only terminators and whitespace have been passed, so a
            ' terminator just behind the caret is skipped. Example: in "Uno. Due. Tre", a caret at
            ' 10 passes the space and the period at 8, stops at the period at 3 and lands on 5. A
            ' caret at 12 stops at the period at 8 and lands on 10.
            If CStr(ll) <> "." And CStr(ll) <> "!" And CStr(ll) <> "?" And Not Char.IsWhiteSpace(ll) Then FindSpace = False
            If (CStr(ll) = "." Or CStr(ll) = "!" Or CStr(ll) = "?") And Not FindSpace Then
                trovato = True

            Else
                i = i - 1
            End If
        Loop
        If trovato Then
            trovato = False
            i = i + 1
            Do While i < rtb.TextLength And Not trovato
                ll = rtb.Text.Substring(i, 1)
                If Char.IsWhiteSpace(ll) Then
                    i = i + 1
                Else
                    trovato = True
                End If
            Loop
            ' If only whitespace follows the terminator, the caret stays where it was.
            If trovato Then
                rtb.SelectionStart = i
            End If
        Else
            rtb.SelectionStart = 0
        End If
    End Sub

    ''' <summary>
    ''' Moves the caret to the first non-whitespace character after the next terminator at or after
    ''' the caret. A caret already on a terminator uses that terminator. With no terminator, or only
    ''' whitespace after it, the caret does not move. Example: in "Uno. Due." a caret at 0 finds the
    ''' period at 3 and lands on 5.
    ''' </summary>
    Public Sub VaiAllaFraseSuccessiva(ByRef rtb As RichTextBox)
        Dim i As Integer
        Dim ll As Char
        Dim trovato As Boolean = False

        i = rtb.SelectionStart
        Do While i < rtb.TextLength And Not trovato
            ll = rtb.Text.Substring(i, 1)
            If CStr(ll) = "." Or CStr(ll) = "!" Or CStr(ll) = "?" Then
                trovato = True
            Else
                i = i + 1
            End If
        Loop

        If trovato Then
            trovato = False
            i = i + 1
            Do While i < rtb.TextLength And Not trovato
                ll = rtb.Text.Substring(i, 1)
                If Char.IsWhiteSpace(ll) Then
                    i = i + 1
                Else
                    trovato = True
                End If
            Loop
            If trovato Then
                rtb.SelectionStart = i
            End If
        End If
    End Sub
End Module
