' Provides the editor's caret navigation by sentence, paragraph and page in a RichTextBox, thin
' wrappers over document open, save and close, combined speech and braille messages, asynchronous
' WAV playback, an internet connection check, string encryption helpers, and list-based date and
' time pickers. The sentence functions scan characters around SelectionStart, treating '.', '!'
' and '?' as terminators, and return an index without moving the caret. The pickers chain
' SelezionaStringaInLista dialogs (year, month, day, or hour and minute). Escape either steps back
' to the previous dialog through GoTo labels or abandons the picker, and the ByRef date outputs
' are written only when the last dialog is confirmed.
Imports Microsoft.Win32
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.IO

Partial Module Common

    ' Gestione navigazione movimento nel testo
    Public Function TrovaInizioFrasePrecedente(ByRef rtb As RichTextBox) As Integer
        ' Finds where the sentence before the current one starts. A first backward scan finds the
        ' terminator that ends the previous sentence. A second scan goes further back to the
        ' terminator before that one, and the result skips the whitespace after it. Example: in
        ' "Uno. Due. Tre" with the caret at 12, the first scan stops on the '.' at 8 and the
        ' second on the '.' at 3. The space at 4 is skipped, so 5 (the "D" of "Due") is returned.
        Dim iSelStart As Integer = rtb.SelectionStart
        Dim elemT As Char
        Dim bSoloTerminatori As Boolean
        Dim bTrovatoInizioFrase As Boolean
        Dim bNessunaLetteraAncora As Boolean
        Dim i As Integer
        ' bSoloTerminatori stays True while only terminators and whitespace have been seen. A full
        ' stop right behind the caret, as at the end of a finished sentence, is therefore passed
        ' over instead of being taken as a boundary.
        bTrovatoInizioFrase = False : bSoloTerminatori = True
        ' Scans backward from the character just before the caret. At caret 0 the loop body never
        ' runs, nothing is found, and 0 is returned.
        For i = rtb.SelectionStart - 1 To 0 Step -1
            If i >= 0 Then
                elemT = CChar(rtb.Text.Substring(i, 1))
                If elemT <> "." And elemT <> "!" And elemT <> "?" And Not (Char.IsWhiteSpace(elemT)) Then
                    bSoloTerminatori = False
                End If
                If (elemT = "." Or elemT = "!" Or elemT = "?") And bSoloTerminatori = False Then
                    bTrovatoInizioFrase = True
                    Exit For
                End If
            Else
                Exit For
            End If
        Next i
        ' Once the first loop has exited, bSoloTerminatori is already False, so in the second scan
        ' only bNessunaLetteraAncora can hold back a match.
        If bTrovatoInizioFrase = True Then
            bTrovatoInizioFrase = False
            ' Steps off the terminator just found so that the second scan does not match it again.
            i = i - 1
            bNessunaLetteraAncora = True
            While i >= 0 And Not bTrovatoInizioFrase
                elemT = CChar(rtb.Text.Substring(i, 1))
                If bNessunaLetteraAncora Then
                    ' Only a character that is neither punctuation nor whitespace counts as
                    ' sentence content. A run such as "?!" or '."' after the previous sentence is
                    ' therefore passed over instead of being taken as its start.
                    If elemT <> "." And elemT <> "!" And elemT <> "?" And Not (Char.IsPunctuation(elemT) Or Char.IsWhiteSpace(elemT)) Then
                        bNessunaLetteraAncora = False
                    End If
                End If
                If elemT <> "." And elemT <> "!" And elemT <> "?" And Not (Char.IsWhiteSpace(elemT)) Then
                    bSoloTerminatori = False
                End If
                If (elemT = "." Or elemT = "!" Or elemT = "?") And bSoloTerminatori = False And bNessunaLetteraAncora = False Then
                    bTrovatoInizioFrase = True
                Else
                    i = i - 1
                End If
            End While
            ' A second terminator was found, so the previous sentence begins after it. Otherwise
            ' the previous sentence is the first one in the text.
            If bTrovatoInizioFrase = True Then
                bTrovatoInizioFrase = False
                ' Moves past the terminator and skips whitespace. If only whitespace remains up to
                ' the end of the text, the caret position is returned unchanged.
                i = i + 1
                While i < rtb.TextLength
                    elemT = CChar(rtb.Text.Substring(i, 1))
                    If Char.IsWhiteSpace(elemT) Then
                        i = i + 1
                    Else
                        bTrovatoInizioFrase = True
                        Exit While
                    End If
                End While
                If bTrovatoInizioFrase Then
                    Return i
                Else
                    Return iSelStart
                End If
            Else
                ' No terminator lies before the previous sentence, so it starts at the beginning
                ' of the text.
                Return 0
            End If
        End If
        ' No terminator was found before the caret, so the current sentence is the first one and 0
        ' is returned.
        Return 0
    End Function

    ''' <summary>
    ''' Returns the start of the sentence holding the caret, using the same backward scan as the
    ''' previous-sentence search. Because terminators directly behind the caret are skipped, a caret
    ''' that already sits at a sentence start gets the start of the sentence before it. Example: in
    ''' "Uno. Due" with the caret at 5, the '.' at 3 is passed over, no other terminator is found,
    ''' and 0 is returned. With the caret at 7, the '.' at 3 matches and 5 is returned.
    ''' </summary>
    Public Function TrovaInizioFraseCorrente(ByRef rtb As RichTextBox) As Integer
        Dim iSelStart As Integer = rtb.SelectionStart
        Dim elemT As Char
        Dim bSoloTerminatori As Boolean
        Dim bTrovatoInizioFrase As Boolean
        Dim i As Integer
        bTrovatoInizioFrase = False : bSoloTerminatori = True
        For i = rtb.SelectionStart - 1 To 0 Step -1
            If i >= 0 Then
                elemT = CChar(rtb.Text.Substring(i, 1))
                If elemT <> "." And elemT <> "!" And elemT <> "?" And Not (Char.IsWhiteSpace(elemT)) Then
                    bSoloTerminatori = False
                End If
                If (elemT = "." Or elemT = "!" Or elemT = "?") And bSoloTerminatori = False Then
                    bTrovatoInizioFrase = True
                    Exit For
                End If
            Else
                Exit For
            End If
        Next i
        ' Skips the whitespace after the terminator to land on the sentence's first character.
        If bTrovatoInizioFrase = True Then
            bTrovatoInizioFrase = False
            i = i + 1
            While i < rtb.TextLength
                elemT = CChar(rtb.Text.Substring(i, 1))
                If Char.IsWhiteSpace(elemT) Then
                    i = i + 1
                Else
                    bTrovatoInizioFrase = True
                    Exit While
                End If
            End While
            If bTrovatoInizioFrase Then
                Return i
            Else
                Return iSelStart
            End If
        End If
        ' No boundary lies behind the caret, so the sentence starts at the beginning of the text.
        Return 0
    End Function

    ''' <summary>
    ''' Returns the start of the next sentence by scanning forward for the first terminator. The
    ''' scan has no terminator-only rule, and it includes the character under the caret, so a caret
    ''' sitting on a '.' uses that very '.'. Example: in "Uno. Due" with the caret at 0, the '.' at
    ''' 3 is found, the space at 4 is skipped, and 5 is returned.
    ''' </summary>
    Public Function TrovaInizioFraseSuccessiva(ByRef rtb As RichTextBox) As Integer
        Dim iSelStart As Integer = rtb.SelectionStart
        Dim elemT As Char
        Dim bTrovatoInizioFrase As Boolean
        Dim i As Integer
        bTrovatoInizioFrase = False
        ' At the end of the text the range is empty, nothing is found, and the caret position is
        ' returned.
        For i = rtb.SelectionStart To rtb.TextLength - 1
            elemT = CChar(rtb.Text.Substring(i, 1))
            If (elemT = "." Or elemT = "!" Or elemT = "?") Then
                bTrovatoInizioFrase = True
                Exit For
            End If
        Next i
        ' When the terminator is followed only by whitespace, the caret position is returned, so
        ' the caller's caret does not move.
        If bTrovatoInizioFrase Then
            bTrovatoInizioFrase = False
            i = i + 1
            While i < rtb.TextLength
                elemT = CChar(rtb.Text.Substring(i, 1))
                If Char.IsWhiteSpace(elemT) Then
                    i = i + 1
                Else
                    bTrovatoInizioFrase = True
                    Exit While
                End If
            End While
            If bTrovatoInizioFrase Then
                Return i
            Else
                Return iSelStart
            End If
        Else
            ' With no terminator ahead, the caret stays where it is.
            Return iSelStart
        End If
    End Function

    ''' <summary>
    ''' The paragraph and page moves send keystrokes (Ctrl+Up, Ctrl+Down, Page Up, Page Down) to
    ''' whichever control has focus. They work only while the editor control holds the focus.
    ''' </summary>
    Public Sub VaiAlParagrafoPrecedente()
        SendKeys.Send("^{UP}")
    End Sub

    Public Sub VaiAlParagrafoSuccessivo()
        SendKeys.Send("^{DOWN}")
    End Sub

    Public Sub VaiAllaPaginaPrecedente()
        SendKeys.Send("{PGUP}")
    End Sub

    Public Sub VaiAllaPaginaSuccessiva()
        SendKeys.Send("{PGDN}")
    End Sub

    ''' <summary>
    ''' The document wrappers forward every argument to the File type's methods. The ByRef file name
    ''' and modified flag let the callee update the caller's state. The bookmark array is ByRef only
    ''' when opening, so only the open call can hand back a new array to the caller.
    ''' </summary>
    Public Function ApriDoc(ByRef testo1 As RichTextBox, ByRef nomeFileCompleto As String, ByRef bfilemodificato As Boolean, ByRef segnalibri As String()) As Boolean
        Return File.ApriDocumento(testo1, nomeFileCompleto, bfilemodificato, segnalibri)
    End Function

    Public Function SalvaDoc(ByRef testo1 As RichTextBox, ByRef nomeFileCompleto As String, ByRef bfilemodificato As Boolean, ByVal segnalibri As String()) As Boolean
        Return File.SalvaDocumento(testo1, nomeFileCompleto, bfilemodificato, segnalibri)
    End Function

    Public Function SalvaDocConNome(ByRef testo1 As RichTextBox, ByRef nomeFileCompleto As String, ByRef bfilemodificato As Boolean, ByVal segnalibri As String()) As Boolean
        Return File.SalvaDocumentoConNome(testo1, nomeFileCompleto, bfilemodificato, segnalibri)
    End Function

    Public Sub ChiudiDoc(ByRef testo1 As RichTextBox, ByRef nomeFileCompleto As String, ByRef bfilemodificato As Boolean, ByVal segnalibri As String())
        File.ChiudiDocumento(testo1, nomeFileCompleto, bfilemodificato, segnalibri)
    End Sub

    ''' <summary>
    ''' Closing the editor currently does exactly what closing the document does.
    ''' </summary>
    Public Sub ChiudiEditor(ByRef testo1 As RichTextBox, ByRef nomeFileCompleto As String, ByRef bfilemodificato As Boolean, ByVal segnalibri As String())
        ChiudiDoc(testo1, nomeFileCompleto, bfilemodificato, segnalibri)
    End Sub

#Region "FUNZIONI HELPER DI LETTURA/SCRITTURA DI VOCI IN LISTA"

    '*************************************************************************************************
    ' FUNZIONI HELPER DI LETTURA/SCRITTURA DI VOCI IN LISTA    INIZIO
    '*************************************************************************************************

    Public Sub MessaggioBS(ByVal s As String, Optional ByVal sayUntilTheEnd As Boolean = False)
        ' The same text always goes to both speech and braille. The flag only changes the second
        ' argument passed to SayString.
        Dim sMsg As String = s
        If sayUntilTheEnd Then
            Speech.SayString(sMsg, 0)
        Else
            Speech.SayString(sMsg, 1)
        End If
        ' The braille output gets the character count of the message together with it.
        Braille.BrailleOutString(sMsg, Len(sMsg), False, 0, -1, -1)
    End Sub

#End Region

    ''' <summary>
    ''' A missing file is ignored without any error. Each call creates its own SoundPlayer.
    ''' </summary>
    Public Sub PlaySoundFileWav(ByVal SoundPath As String)
        If IO.File.Exists(SoundPath) Then
            Dim wavPlayer As Media.SoundPlayer = New Media.SoundPlayer
            wavPlayer.SoundLocation = SoundPath

            ' The correct thing (tm)... do this to make sure the load finished
            AddHandler wavPlayer.LoadCompleted, AddressOf wavPlayer_LoadCompleted
            ' Playback starts in wavPlayer_LoadCompleted once loading has finished, so the caller
            ' is not blocked while the file loads.
            wavPlayer.LoadAsync()
        End If
    End Sub

    ''' <summary>
    ''' The sender is the player whose load has just completed.
    ''' </summary>
    Private Sub wavPlayer_LoadCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        CType(sender, Media.SoundPlayer).Play()
    End Sub

    ''' <summary>
    ''' Queries the WinINet connection state. The outcome is stored as text in the shared
    ''' gsConnectionStateString, and success is reported as the return value.
    ''' </summary>
    Function CheckInternetConnection() As Boolean
        Dim iFlags As Int64
        ' The checks run in this order, so when several bits are set the first match wins. If none
        ' matches, gsConnectionStateString keeps its previous text. True is returned whenever the
        ' call succeeds, even with the offline bit set.
        If InternetGetConnectedState(iFlags, 0) Then
            If (iFlags And InetConnState.lan) Then
                gsConnectionStateString = "LAN."
            ElseIf (iFlags And InetConnState.modem) Then
                gsConnectionStateString = "Modem."
            ElseIf (iFlags And InetConnState.configured) Then
                gsConnectionStateString = "Configured."
            ElseIf (iFlags And InetConnState.proxy) Then
                gsConnectionStateString = "Proxy"
            ElseIf (iFlags And InetConnState.ras) Then
                gsConnectionStateString = "RAS."
            ElseIf (iFlags And InetConnState.offline) Then
                gsConnectionStateString = "Offline."
            End If
            Return True
        Else
            ' A failed query is the only path that returns False.
            gsConnectionStateString = "Not Connected."
            Return False
        End If
    End Function
    ''' <summary>
    ''' Any exception thrown during the check, for example from the native call, is reported as not
    ''' connected.
    ''' </summary>
    Function ConnectedToInternet() As Boolean
        Try
            If Not Common.CheckInternetConnection() Then
                Return False
            Else
                Return True
            End If
        Catch e As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Encrypts with the module's fixed passphrase through EncryptDecryptClass. On any exception it
    ''' returns an empty string instead of throwing, so callers cannot tell a failure apart from an
    ''' empty result.
    ''' </summary>
    Function EncryptString(s As String) As String
        Dim ret As String = ""
        Dim passwd As String = "<ENCRYPTION_PASSWORD>"
        Try
            ret = EncryptDecryptClass.EncryptPasswordMD5(s, passwd)
        Catch ex As Exception
            Return ret
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Must use the same passphrase as EncryptString to reverse it. A failure yields an empty
    ''' string.
    ''' </summary>
    Function DecryptString(s As String) As String
        'dichiarazioni
        Dim ret As String = ""
        Dim passwd As String = "<ENCRYPTION_PASSWORD>"

        'operazioni
        Try
            ret = EncryptDecryptClass.DecryptPasswordMD5(s, passwd)
        Catch ex As Exception
            Return ret
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Works like EncryptString but with a key supplied by the caller. The same key is needed to
    ''' decrypt, and a failure returns an empty string.
    ''' </summary>
    Function EncryptStringByKey(s As String, key As String) As String
        Dim ret As String = ""
        Try
            ret = EncryptDecryptClass.EncryptPasswordMD5(s, key)
        Catch ex As Exception
            Return ret
        End Try
        Return ret
    End Function
    Function DecryptStringByKey(s As String, key As String) As String
        'dichiarazioni
        Dim ret As String = ""

        'operazioni
        Try
            ret = EncryptDecryptClass.DecryptPasswordMD5(s, key)
        Catch ex As Exception
            Return ret
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Asks for a date from today onward through three dialogs. Escape on the year returns False
    ''' and leaves gg, mm and aa untouched. Escape on the month goes back to the year, and escape on
    ''' the day goes back to the month. The iIndex*Old variables remember the last chosen list
    ''' index, so a dialog shown again preselects the earlier choice.
    ''' </summary>
    Function RichiediGGMMAADaOggi(ByRef gg As Integer, ByRef mm As Integer, ByRef aa As Integer, Optional ByVal sEtichettaAggiuntiva As String = "") As Boolean
        'dichiarazioni
        Dim iIndexAAOld As Integer = 0
        Dim iIndexMMOld As Integer = 0
        Dim iIndexGGOld As Integer = 0

        'operazioni
RipetiAnno:

        'ANNO
        Dim oListBoxAnno As New SelezionaStringaInLista
        If sEtichettaAggiuntiva <> "" Then
            oListBoxAnno.sLabel = gsMsg_SelAnno & " " & sEtichettaAggiuntiva & ":"
        Else
            oListBoxAnno.sLabel = gsMsg_SelAnno & ":"
        End If
        Dim iIndexAA As Integer = 0

        ' Offers 81 years, from the current year to 80 years ahead.
        For i = Today.Year To Today.Year + 80
            'popolo la listbox
            ReDim Preserve oListBoxAnno.stringhe(iIndexAA + 1)
            oListBoxAnno.stringhe(iIndexAA) = i
            iIndexAA += 1
        Next
        If iIndexAAOld <> 0 Then
            oListBoxAnno.iElemToSelect = iIndexAAOld
        Else
            oListBoxAnno.iElemToSelect = 0
        End If
        oListBoxAnno.ShowDialog()
        If oListBoxAnno.escape Then
            Return False    'esce
        Else
            Dim sTmp As String = oListBoxAnno.sResult
            ' Choosing a different year clears the remembered month and day, because the month
            ' list may now start at another month.
            If oListBoxAnno.iResult <> iIndexAAOld Then iIndexMMOld = 0 : iIndexGGOld = 0
            iIndexAAOld = oListBoxAnno.iResult
            Dim iAA As Integer = CInt(sTmp)

RipetiMese:
            'MESE
            Dim oListBoxMese As New SelezionaStringaInLista
            If sEtichettaAggiuntiva <> "" Then
                oListBoxMese.sLabel = gsMsg_SelMese & " " & sEtichettaAggiuntiva & ":"
            Else
                oListBoxMese.sLabel = gsMsg_SelMese & ":"
            End If
            Dim iIndexMM As Integer = 0
            Dim iStartMonth As Integer
            ' In the current year the months before the current one are left out. List index 0 is
            ' then the current month, and the chosen month is the index plus iStartMonth. Example:
            ' if the current month is 3, index 2 gives month 5.
            If iAA = Today.Year Then
                iStartMonth = Today.Month
            Else
                iStartMonth = 1
            End If

            For i = iStartMonth To 12
                'popolo la listbox
                ReDim Preserve oListBoxMese.stringhe(iIndexMM + 1)
                oListBoxMese.stringhe(iIndexMM) = GetNomeMese(i)
                iIndexMM += 1
            Next
            If iIndexMMOld <> 0 Then
                oListBoxMese.iElemToSelect = iIndexMMOld
            Else
                oListBoxMese.iElemToSelect = 0
            End If
            oListBoxMese.ShowDialog()
            If oListBoxMese.escape Then
                ' GoTo re-enters the year step with a new dialog object while keeping the
                ' remembered indexes.
                GoTo RipetiAnno
            Else
                Dim iMM As Integer = oListBoxMese.iResult + iStartMonth
                iIndexMMOld = oListBoxMese.iResult

RipetiGiorno:
                'GIORNO
                Dim iStartDay As Integer = 1
                ' The day list starts at today only when the chosen month and year are the current
                ' ones. Otherwise it starts at day 1.
                If (iMM = Today.Month) And (iAA = Today.Year) Then
                    iStartDay = Today.Day
                End If
                Dim iLastDay As Integer = System.DateTime.DaysInMonth(iAA, iMM)
                Dim oListBoxGiorno As New SelezionaStringaInLista
                If sEtichettaAggiuntiva <> "" Then
                    oListBoxGiorno.sLabel = gsMsg_SelGiorno & " " & sEtichettaAggiuntiva & ":"
                Else
                    oListBoxGiorno.sLabel = gsMsg_SelGiorno & ":"
                End If
                Dim iIndexGG As Integer = 0
                For i = iStartDay To iLastDay
                    'popolo la listbox
                    ReDim Preserve oListBoxGiorno.stringhe(iIndexGG + 1)
                    ' Each entry is a weekday name followed by the day number. Weekday with Sunday
                    ' as the first day yields 1 for Sunday through 7 for Saturday, and that value
                    ' is passed to GetNomeGiorno.
                    oListBoxGiorno.stringhe(iIndexGG) = GetNomeGiorno(Weekday(DateSerial(iAA, iMM, i), FirstDayOfWeek.Sunday)) & " " & i
                    iIndexGG += 1
                Next
                If iIndexGGOld <> 0 Then
                    oListBoxGiorno.iElemToSelect = iIndexGGOld
                Else
                    oListBoxGiorno.iElemToSelect = 0
                End If
                oListBoxGiorno.ShowDialog()
                If oListBoxGiorno.escape Then
                    GoTo RipetiMese
                Else
                    ' Maps the list index back to a day of the month. Example: if the list starts
                    ' at day 20, index 3 gives day 23.
                    Dim iGG As Integer = iStartDay + oListBoxGiorno.iResult
                    iIndexGGOld = oListBoxGiorno.iResult

                    aa = iAA
                    mm = iMM
                    gg = iGG
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Asks for any date with the year between now and 80 years ahead. gg, mm and aa carry the
    ''' initial choice in, with -1 meaning none, and the picked date out. Escape steps back one
    ''' dialog, or returns False at the year with the arguments unchanged.
    ''' </summary>
    Function RichiediGGMMAA(ByRef gg As Integer, ByRef mm As Integer, ByRef aa As Integer) As Boolean
        'dichiarazioni
        Dim iIndexAAOld As Integer = 0
        Dim iIndexMMOld As Integer = 0
        Dim iIndexGGOld As Integer = 0
        Dim iAA As Integer
        Dim iMM As Integer
        Dim iGG As Integer

        ' Starting values are copied only when they are not -1. Otherwise they stay 0, which
        ' matches no list entry, so the first entry is preselected.
        If gg <> -1 Then
            iGG = gg
        End If
        If mm <> -1 Then
            iMM = mm
        End If
        If aa <> -1 Then
            iAA = aa
        End If

        'operazioni
RipetiAnno:
        'ANNO
        Dim oListBoxAnno As New SelezionaStringaInLista
        oListBoxAnno.sLabel = gsMsg_SelAnno
        Dim iIndexAA As Integer = 0
        For i = Today.Year To Today.Year + 80
            'popolo la listbox
            ReDim Preserve oListBoxAnno.stringhe(iIndexAA)
            oListBoxAnno.stringhe(iIndexAA) = i
            ' Preselects the entry equal to the starting or last chosen year. A year outside the
            ' offered range falls back to index 0.
            If i = iAA Then iIndexAAOld = iIndexAA
            iIndexAA += 1
        Next
        If iIndexAAOld <> 0 Then
            oListBoxAnno.iElemToSelect = iIndexAAOld
        Else
            oListBoxAnno.iElemToSelect = 0
        End If
        oListBoxAnno.ShowDialog()
        If oListBoxAnno.escape Then
            Return False    'esce
        Else
            Dim sTmp As String = oListBoxAnno.sResult
            iIndexAAOld = oListBoxAnno.iResult
            iAA = CInt(sTmp)

RipetiMese:
            'MESE
            Dim oListBoxMese As New SelezionaStringaInLista
            oListBoxMese.sLabel = gsMsg_SelMese
            Dim iIndexMM As Integer = 0
            Dim iStartMonth As Integer = 1

            For i = iStartMonth To 12
                'popolo la listbox
                ReDim Preserve oListBoxMese.stringhe(iIndexMM)
                oListBoxMese.stringhe(iIndexMM) = GetNomeMese(i)
                If i = iMM Then iIndexMMOld = iIndexMM
                iIndexMM += 1
            Next
            If iIndexMMOld <> 0 Then
                oListBoxMese.iElemToSelect = iIndexMMOld
            Else
                oListBoxMese.iElemToSelect = 0
            End If
            oListBoxMese.ShowDialog()
            If oListBoxMese.escape Then
                GoTo RipetiAnno
            Else
                ' Months always run from 1 to 12 here, so the month is the index plus 1.
                iMM = oListBoxMese.iResult + iStartMonth
                iIndexMMOld = oListBoxMese.iResult

RipetiGiorno:
                'GIORNO
                Dim iStartDay As Integer = 1
                ' The number of days comes from the chosen year and month, so leap years give 29
                ' days in month 2.
                Dim iLastDay As Integer = System.DateTime.DaysInMonth(iAA, iMM)
                Dim oListBoxGiorno As New SelezionaStringaInLista
                oListBoxGiorno.sLabel = gsMsg_SelGiorno
                Dim iIndexGG As Integer = 0
                For i = iStartDay To iLastDay
                    'popolo la listbox
                    ReDim Preserve oListBoxGiorno.stringhe(iIndexGG)
                    oListBoxGiorno.stringhe(iIndexGG) = GetNomeGiorno(Weekday(DateSerial(iAA, iMM, i), FirstDayOfWeek.Sunday)) & " " & i
                    ' A remembered day that does not exist in the newly chosen month matches no
                    ' entry and keeps the previous index.
                    If i = iGG Then iIndexGGOld = iIndexGG
                    iIndexGG += 1
                Next
                If iIndexGGOld <> 0 Then
                    oListBoxGiorno.iElemToSelect = iIndexGGOld
                Else
                    oListBoxGiorno.iElemToSelect = 0
                End If
                oListBoxGiorno.ShowDialog()
                If oListBoxGiorno.escape Then
                    GoTo RipetiMese
                Else
                    iGG = iStartDay + oListBoxGiorno.iResult
                    iIndexGGOld = oListBoxGiorno.iResult

                    aa = iAA
                    mm = iMM
                    gg = iGG
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Asks for a date in the past 120 years, from 120 years ago up to last year; the current year
    ''' is not offered. Escape in any dialog returns False with no stepping back. The defaults, -1
    ''' meaning none, are found by comparing entry texts.
    ''' </summary>
    Function RichiediGGMMAAFinoAdOggi(ByRef gg As Integer, ByRef mm As Integer, ByRef aa As Integer, Optional ByVal ggDefault As Integer = -1, Optional ByVal mmDefault As Integer = -1, Optional ByVal aaDefault As Integer = -1) As Boolean
        'dichiarazioni
        Dim iIndexAAOld As Integer = 0
        Dim iIndexMMOld As Integer = 0
        Dim iIndexGGOld As Integer = 0

        'operazioni

RipetiAnno:
        'ANNO
        Dim oListBoxAnno As New SelezionaStringaInLista
        oListBoxAnno.sLabel = gsMsg_SelAnno
        Dim iIndexAA As Integer = 0

        ' The year list ends one year before the current one.
        For i = Today.Year - 120 To Today.Year - 1
            'popolo la listbox
            ReDim Preserve oListBoxAnno.stringhe(iIndexAA + 1)
            oListBoxAnno.stringhe(iIndexAA) = i
            iIndexAA += 1
        Next
        If iIndexAAOld <> 0 Then
            oListBoxAnno.iElemToSelect = iIndexAAOld
        Else
            ' The default year is found by comparing texts. A default outside the range leaves
            ' iElemToSelect untouched.
            If aaDefault <> -1 Then
                For i As Integer = 0 To oListBoxAnno.stringhe.Length - 1
                    If oListBoxAnno.stringhe(i) = CStr(aaDefault) Then
                        oListBoxAnno.iElemToSelect = i
                    End If
                Next
            Else
                oListBoxAnno.iElemToSelect = 0
            End If
        End If
        oListBoxAnno.ShowDialog()
        If oListBoxAnno.escape Then
            Return False    'esce
        Else
            Dim sTmp As String = oListBoxAnno.sResult
            iIndexAAOld = oListBoxAnno.iResult
            Dim iAA As Integer = CInt(sTmp)


            'MESE
            Dim oListBoxMese As New SelezionaStringaInLista
            oListBoxMese.sLabel = gsMsg_SelMese
            Dim iIndexMM As Integer = 0

            For i = 1 To 12
                'popolo la listbox
                ReDim Preserve oListBoxMese.stringhe(iIndexMM + 1)
                oListBoxMese.stringhe(iIndexMM) = GetNomeMese(i)
                iIndexMM += 1
            Next
            If iIndexMMOld <> 0 Then
                oListBoxMese.iElemToSelect = iIndexMMOld
            Else
                If mmDefault <> -1 Then
                    For i As Integer = 0 To oListBoxMese.stringhe.Length - 1
                        If oListBoxMese.stringhe(i) = GetNomeMese(mmDefault) Then
                            oListBoxMese.iElemToSelect = i
                        End If
                    Next
                Else
                    oListBoxMese.iElemToSelect = 0
                End If
            End If
            oListBoxMese.ShowDialog()
            ' Unlike the other pickers, cancelling the month abandons the whole dialog sequence.
            If oListBoxMese.escape Then
                Return False    'esce
            Else
                Dim iMM As Integer = oListBoxMese.iResult + 1
                iIndexMMOld = oListBoxMese.iResult

                'GIORNO
                Dim iStartDay As Integer = 1
                Dim iLastDay As Integer = System.DateTime.DaysInMonth(iAA, iMM)
                Dim oListBoxGiorno As New SelezionaStringaInLista
                oListBoxGiorno.sLabel = gsMsg_SelGiorno
                Dim iIndexGG As Integer = 0
                For i = iStartDay To iLastDay
                    'popolo la listbox
                    ReDim Preserve oListBoxGiorno.stringhe(iIndexGG + 1)
                    oListBoxGiorno.stringhe(iIndexGG) = GetNomeGiorno(Weekday(DateSerial(iAA, iMM, i), FirstDayOfWeek.Sunday)) & " " & i
                    iIndexGG += 1
                Next
                If iIndexGGOld <> 0 Then
                    oListBoxGiorno.iElemToSelect = iIndexGGOld
                Else
                    If ggDefault <> -1 Then
                        ' The day default is matched as the label "weekday name + day" computed
                        ' from the default year, month and day. It is certain to match only when
                        ' the chosen year and month equal the defaults.
                        Dim iDay As Integer = Weekday(DateSerial(aaDefault, mmDefault, ggDefault), FirstDayOfWeek.Sunday)
                        For i As Integer = 0 To oListBoxGiorno.stringhe.Length - 1
                            If oListBoxGiorno.stringhe(i) = GetNomeGiorno(iDay) & " " & ggDefault Then
                                oListBoxGiorno.iElemToSelect = i
                            End If
                        Next
                    Else
                        oListBoxGiorno.iElemToSelect = 0
                    End If
                End If
                oListBoxGiorno.ShowDialog()
                If oListBoxGiorno.escape Then
                    Return False    'esce
                Else
                    iIndexGGOld = oListBoxGiorno.iResult
                    Dim iGG As Integer = iStartDay + oListBoxGiorno.iResult

                    aa = iAA
                    mm = iMM
                    gg = iGG
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Asks for an hour and a minute. On input, hh and mm preselect a value, with -1 meaning none.
    ''' Escape on the minutes goes back to the hours, and escape on the hours returns False.
    ''' </summary>
    Function RichiediOraDelGiorno(ByRef hh As Integer, ByRef mm As Integer) As Boolean
        'dichiarazioni
        Dim iIndexHHOld As Integer = 0
        Dim iIndexMMOld As Integer = 0
        Dim sHH As String = ""
        Dim sMM As String = ""

        'operazioni

RipetiHH:
        'ORE
        Dim oListBoxHH As New SelezionaStringaInLista
        oListBoxHH.sLabel = gsMsg_SelOraSpazio
        ReDim Preserve oListBoxHH.stringhe(23)
        Dim i As Integer
        For i = 0 To 23
            'popolo la listbox
            oListBoxHH.stringhe(i) = i
            ' Entries hold the hour numbers themselves, so the index equals the hour and the last
            ' selection is preselected.
            If hh <> -1 Then
                If hh = i Then
                    iIndexHHOld = i
                End If
            End If
        Next
        If iIndexHHOld <> 0 Then
            oListBoxHH.iElemToSelect = iIndexHHOld
        Else
            oListBoxHH.iElemToSelect = 0
        End If
        oListBoxHH.ShowDialog()
        If oListBoxHH.escape Then
            Return False    'esce
        Else
            iIndexHHOld = oListBoxHH.iResult
            sHH = oListBoxHH.sResult
            ' hh is written as soon as an hour is confirmed. If the user then escapes from the
            ' minutes and from the hours, False is returned but hh keeps the new hour, which is
            ' preselected when the hour dialog is shown again.
            hh = CInt(sHH)
            Dim oListBoxMM As New SelezionaStringaInLista

            'MINUTI
            oListBoxMM.sLabel = gsMsg_SelMinutiSpazio
            ' The minute list has 60 slots, indexes 0 to 59, one per minute value.
            ReDim Preserve oListBoxMM.stringhe(59)
            For i = 0 To TIMEOUT_WEBLOAD
                'popolo la listbox
                oListBoxMM.stringhe(i) = i
                If mm <> -1 Then
                    If mm = i Then
                        iIndexMMOld = i
                    End If
                End If
            Next
            If iIndexMMOld <> 0 Then
                oListBoxMM.iElemToSelect = iIndexMMOld
            Else
                oListBoxMM.iElemToSelect = 0
            End If
            oListBoxMM.ShowDialog()
            If oListBoxMM.escape Then
                ' Going back to the hours keeps mm unchanged, so the earlier minute is not
                ' preselected unless it was passed in.
                GoTo RipetiHH
            Else
                iIndexMMOld = oListBoxMM.iResult
                sMM = oListBoxMM.sResult
                mm = CInt(sMM)
                Return True
            End If
        End If
    End Function
End Module
