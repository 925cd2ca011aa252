Partial Public Class Editor
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

    '===========================================================
    ' VARIABILI AUTOREAD
    '===========================================================

    '==========================================================================================
    ' ROUTINES PER LA GESTIONE DEL DOCUMENTO
    '==========================================================================================

    '===================================================================
    ' routine per la pressione dei tasti funzione
    '===================================================================
    Private Sub TextEditor_PreviewKeyDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles TextEditor.PreviewKeyDown

        Select Case e.KeyCode
            Case Keys.F1
                PressF1()

            Case Keys.F2
                PressF2()

            Case Keys.F3
                PressF3()

            Case Keys.F4
                PressF4()

            Case Keys.F5
                PressF5()

            Case Keys.F6
                PressF6()

            Case Keys.F7
                PressF7()

            Case Keys.F8
                ' F8 is the only handler that receives the key event arguments.
                PressF8(e)

            Case Keys.F9
                PressF9()

            Case Keys.F10
                PressF10()

            Case Keys.F11
                PressF11()

            Case Keys.F12
                PressF12()

            Case Keys.ControlKey
                PressControl()

            Case Keys.Menu
                PressAlt()
        End Select
    End Sub


    '===================================================================
    ' routine per chiudere il Doc chiedendo conferma per il salvataggio
    '===================================================================
    Public Sub ChiudiEdEsci()
        ChiudiEditor(TextEditor, sNomeFileCorrente, bFileModificato, Segnalibri)
        ' Blocks the UI thread for one second between closing the document and closing the form.
        Threading.Thread.Sleep(1000)
        Me.Close()
    End Sub

    '--------------------------------------------------------------------------
    ' sposta il cursore sul carattere corrispondente alla cella braille (CR)
    '--------------------------------------------------------------------------
    Public Sub OnCRMoveCursorRtb(ByVal numCR As Integer)
        Dim sRiga As String = ""
        Dim gpFirstCar As Integer = -1
        Dim gpLastCar As Integer = -1
        Dim gpCurrentX As Integer = 0
        Dim posCursoreAssoluto As Integer
        Dim posIniziale As Integer
        Dim posFinale As Integer

        ' ------- riposiziona il Cursore.
        ' ---- posiziona il Cursore nella posizione del carattere desiderato
        ' la quale è data da posizione di partenza della frase + numCar - 1
        ' il -1 viene inserito poiché in generale il puntatore al cursore va da zero
        ' alla lunghezza della stringa.
        posIniziale = TextEditor.GetFirstCharIndexOfCurrentLine()                                                               ' trova la x riga in cui è posizionato il cursore.

        ' ----- legge l'ultima riga ed adatta la visualizzazione.
        iCurrentVideoLine = TextEditor.GetLineFromCharIndex(posIniziale)                                                               ' legge la riga in cui è posizionato il cursore
        ' numCR is the 1-based braille cell. For example, with the line starting at index 40, cell
        ' 1 maps to index 40 and cell 5 to index 44.
        posCursoreAssoluto = posIniziale + numCR - 1                                                                              ' legge la posizione del cursore (da zero)

        getCurrentTesto1RowAtScreen(TextEditor, posIniziale, iCurrentVideoLine, sRiga, gpCurrentX, gpFirstCar, gpLastCar)                  ' legge la riga corrente
        posFinale = posIniziale + sRiga.Length - 1

        ' mi posiziono alla prima colonna disponibile nel cr presso cui devo spostarmi
        If posCursoreAssoluto >= posIniziale And posCursoreAssoluto <= posFinale Then
            TextEditor.SelectionStart = posIniziale + numCR - 1                                                                 ' posiziona il cursore
            TextEditor.DeselectAll()                                                                                            ' deseleziona una parola se era selezionata.
            sSelectedText = ""
            BrailleOutString(sRiga, Len(sRiga), True, numCR - 1, -1, -1)
            Dim iPos As Integer
            iPos = TextEditor.SelectionStart

            ' Both reads check the bounds so Substring never runs past the text. At the first or
            ' last position, the missing side is NullChar.
            If iPos > 0 And iPos < TextEditor.TextLength Then
                SetPreviousCar(TextEditor.Text.Substring(iPos - 1, 1))
            Else
                SetPreviousCar(ControlChars.NullChar)
            End If

            If iPos >= 0 And iPos < TextEditor.TextLength Then
                SetCurrentCar(TextEditor.Text.Substring(iPos, 1))
            Else
                SetCurrentCar(ControlChars.NullChar)
            End If
            ' previousCar and currentCar are refreshed here so that a following Backspace or echo
            ' uses the routed position.
            SayCar(currentCar)
        End If
    End Sub

    '###########################################################
    ' ROUTINE PER IL DOPPIO CLICK DEL MOUSE RELATIVO A UN CR
    '###########################################################
    Public Sub OnCRDoubleClickRtb(ByVal numCR As Integer)
        Dim posIniziale As Integer
        Dim sRiga As String = ""
        Dim gpFirstCar As Integer = -1
        Dim gpLastCar As Integer = -1
        Dim gpCurrentX As Integer = 0
        Dim posCursoreAssoluto As Integer
        Dim posFinale As Integer
        Dim inizioParola As Integer
        Dim fineParola As Integer

        ' ------- riposiziona il Cursore.
        ' ---- posiziona il Cursore nella posizione del carattere desiderato
        ' la quale è data da posizione di partenza della frase + numCar - 1
        ' il -1 viene inserito poiché in generale il puntatore al cursore va da zero
        ' alla lunghezza della stringa.
        posIniziale = TextEditor.GetFirstCharIndexOfCurrentLine()                                                               ' trova la x riga in cui è posizionato il cursore.

        ' ----- legge l'ultima riga ed adatta la visualizzazione.
        iCurrentVideoLine = TextEditor.GetLineFromCharIndex(posIniziale)                                                               ' legge la riga in cui è posizionato il cursore
        posCursoreAssoluto = posIniziale + numCR - 1                                                                              ' legge la posizione del cursore (da zero)

        getCurrentTesto1RowAtScreen(TextEditor, posIniziale, iCurrentVideoLine, sRiga, gpCurrentX, gpFirstCar, gpLastCar)                  ' legge la riga corrente
        posFinale = posIniziale + sRiga.Length - 1

        ' mi posiziono alla prima colonna disponibile nel cr presso cui devo spostarmi
        If posCursoreAssoluto >= posIniziale And posCursoreAssoluto <= posFinale Then
            TextEditor.SelectionStart = posIniziale + numCR - 1                                                                 ' posiziona il cursore
            Dim parola As String

            parola = ""
            GetParolaAlCursoreFromRTB(TextEditor, parola, inizioParola, fineParola)
            If fineParola >= inizioParola Then
                TextEditor.DeselectAll()
                ' fineParola is used as the index of the word's last character, not as a length,
                ' so the selection spans fineParola - inizioParola + 1 characters. For example,
                ' with inizioParola 10 and fineParola 14, five characters are selected. The two
                ' highlight bounds passed to BrailleOutString are converted to offsets within the
                ' line by subtracting posIniziale.
                TextEditor.Select(inizioParola, fineParola - inizioParola + 1)
                BrailleOutString(sRiga, Len(sRiga), True, fineParola - posIniziale, inizioParola - posIniziale, fineParola - posIniziale)
                sSelectedText = TextEditor.SelectedText.ToString

                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText
                    If sSelectedText <> "" Then
                        SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
                    Else
                        SayString(gsMsg_NienteSelezionato, 1)
                    End If
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then               ' cambio di riga
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                End If
            End If
        End If
    End Sub

    '---------------------------------------------------------------------------------------------------------------------
    ' esegue una verifica dei tasti e delle relative azioni successive

    Private Sub TextEditor_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextEditor.KeyUp
        Dim posIniziale As Integer
        Dim sRiga As String = ""
        Dim gpFirstCar As Integer = -1
        Dim gpLastCar As Integer = -1
        Dim gpCurrentX As Integer = 0

        posIniziale = TextEditor.SelectionStart
        If posIniziale > 0 And posIniziale <= TextEditor.TextLength Then
            ' Mid is 1-based, so Mid(text, pos, 1) is the character before the caret and Mid(text,
            ' pos + 1, 1) the one after it. At the start or end of the text, the out-of-range side
            ' becomes NullChar.
            previousCar = CType(Mid(TextEditor.Text.ToString, posIniziale, 1), Char)
        Else
            previousCar = ControlChars.NullChar
        End If

        If posIniziale >= 0 And posIniziale <= TextEditor.TextLength Then
            currentCar = CType(Mid(TextEditor.Text.ToString, posIniziale + 1, 1), Char)
        Else
            currentCar = ControlChars.NullChar
        End If

        posIniziale = TextEditor.GetFirstCharIndexOfCurrentLine()                     ' trova la x riga in cui è posizionato il cursore.

        ' ----- legge l'ultima riga ed adatta la visualizzazione.
        iCurrentVideoLine = TextEditor.GetLineFromCharIndex(posIniziale)                     ' legge la riga in cui è posizionato il cursore corrente.        
        getCurrentTesto1RowAtScreen(TextEditor, posIniziale, iCurrentVideoLine, sRiga, gpCurrentX, gpFirstCar, gpLastCar)      ' legge la riga corrente
        ' The braille line is rewritten on every key release, before any speech, with the
        ' selection bounds made relative to the line start.
        BrailleOutString(sRiga, Len(sRiga), True, gpCurrentX, gpFirstCar - posIniziale, gpLastCar - posIniziale)

        sSelectedText = TextEditor.SelectedText.ToString
        ' dopo aver cambiato riga occorre verificare se è cambiata una riga!!!
        If sSelectedText <> sSelectedTextOld Then               ' la riga è cambiata ==> la legge 
            sSelectedTextOld = sSelectedText 'aggiorna l'ultima parola selezionata.
            If sSelectedText <> "" Then
                SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
            Else
                SayString(gsMsg_NienteSelezionato, 1)
            End If
            If iCurrentVideoLine <> iCurrentVideoLineOld Then               ' verifica se è cambiata riga.
                iCurrentVideoLineOld = iCurrentVideoLine
            End If
        Else
            Select Case (e.KeyCode)
                Case Keys.Delete
                    ' When there is no character under the caret after Delete, the line-change
                    ' check of the default case runs instead.
                    If currentCar = ControlChars.NullChar Then GoTo Default_case
                    SayCar(currentCar)

                Case Keys.Home
                    ' controllo se è stato premuto ==> questo controllo for "-"           
                    If Control.ModifierKeys.HasFlag(Keys.Control) Then
                        If Control.ModifierKeys.HasFlag(Keys.Shift) Then
                            GoTo Default_case
                        End If
                        SayString(gsMsg_InizioDocumento, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then               ' verifica se è cambiata riga.
                            iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    Else
                        ' controllo se è stato premuto ==> questo controllo for "-"
                        If Control.ModifierKeys.HasFlag(Keys.Shift) Then
                            GoTo Default_case
                        End If
                        SayString(gsMsg_InizioRiga, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then               ' verifica se è cambiata riga.
                            iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    End If

                Case Keys.End
                    If Control.ModifierKeys.HasFlag(Keys.Control) Then
                        ' controllo se è stato premuto ==> questo controllo for "-"
                        If Control.ModifierKeys.HasFlag(Keys.Shift) Then
                            GoTo Default_case
                        End If
                        SayString(gsMsg_FineDocumento, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then               ' verifica se è cambiata riga.
                            iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    Else
                        ' controllo se è stato premuto ==> questo controllo for "-"
                        If Control.ModifierKeys.HasFlag(Keys.Shift) Then
                            GoTo Default_case
                        End If
                        SayString(gsMsg_FineRiga, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then               ' verifica se è cambiata riga.
                            iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    End If

                Case Keys.Left, Keys.Right
                    If Control.ModifierKeys.HasFlag(Keys.Control) Then

                        ' controllo se è stato premuto ==> questo controllo for "-"
                        If Control.ModifierKeys.HasFlag(Keys.Shift) Then
                            GoTo Default_case
                        End If

                        Dim parola As String
                        parola = ""
                        parola = GetParolaCorrente(TextEditor)
                        ' When no word is found, the line-change check runs instead.
                        If parola = "" Then
                            GoTo Default_case
                        End If
                        SayString(parola, 1)
                        If iCurrentVideoLine <> iCurrentVideoLineOld Then               ' verifica se è cambiata riga.
                            iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    Else

                        ' controllo se è stato premuto ==> questo controllo for "-"
                        ' e l'evento riguarda una parola già selezionata.
                        If Control.ModifierKeys.HasFlag(Keys.Shift) Then
                            ' Shift with an arrow changes the selection, which is announced above,
                            ' so here only the line-change check runs.
                            If TextEditor.SelectionStart >= TextEditor.TextLength Then GoTo Default_case
                            GoTo Default_case
                        Else
                            ' At the end of the text there is no character to speak, so only the
                            ' line-change check runs.
                            If TextEditor.SelectionStart >= TextEditor.TextLength Then GoTo Default_case
                            SayCar(TextEditor.Text.Chars(TextEditor.SelectionStart))
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then               ' verifica se è cambiata riga.
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If

                    End If

                Case Keys.PageUp, Keys.PageDown, Keys.Up, Keys.Down, Keys.Print, Keys.Execute, Keys.PrintScreen, Keys.Insert, Keys.Alt ' per Alt+"-" e Ctrl_SHIFT PageUP ecc.
                    GoTo Default_case

                Case Else
' The whole line is spoken only when the line index differs from the last one announced. Each key
' branch above updates iCurrentVideoLineOld after speaking its own message, so that moving to a
' new line with Home, End or arrows does not read the line a second time.
Default_case:
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then               ' verifica se è cambiata riga.
                        iCurrentVideoLineOld = iCurrentVideoLine
                        ' Empty lines, and lines holding only CR or LF, are announced with a
                        ' message instead of silence.
                        If sRiga = "" Or sRiga = vbCr Or Trim(sRiga) = "" Or sRiga = vbLf Then
                            SayString(gsMsg_RigaVuota, 1)
                        Else
                            SayString(sRiga, 1)
                        End If
                    End If
            End Select
        End If
    End Sub

    '----------------------------------------------------------
    ' legge ciò che viene scritto e se è il caso la parola    
    Private Sub TextEditor_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextEditor.KeyPress
        ' Any typed key stops auto-read. StopAutoRead also silences speech whenever useSpeech is
        ' set, so the echo that follows always starts on a quiet voice.
        StopAutoRead()
        bFileModificato = True
        Dim carattere As Char

        ' controlla se è stato premuto il tasto cancella
        If e.KeyChar.ToString = vbBack Then
            If previousCar <> "" Then
                SayCar(previousCar)
            End If
            Exit Sub
        End If

        carattere = e.KeyChar
        If echoCarattere Then                           '  qui legge il carattere 
            SayCar(carattere)
        End If
        If echoParola Then
            ' Word echo fires only on these delimiters, reading the word that was just completed.
            If carattere = "." Or carattere = "!" Or carattere = "?" Or _             '  poi legge le parole
                    carattere = " " Or carattere = "_" Or carattere = ";" Or _
                    carattere = "," Or carattere = ":" Then
                Dim p As String
                p = GetParolaScritta(TextEditor)
                If p <> "" Then
                    SayString(p, 1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' inserimento del carattere nel testo.
    ''' </summary>
    ''' <param name="c">carattere da inserire</param>
    Public Sub OnScriviCarattere(c As String)
        Try
            ' gestione del testo in ingresso.
            Dim carattere As Char

            StopAutoRead()
            bFileModificato = True

            ' se c'è dello spazio selezionato ==> lo cancella
            If TextEditor.SelectedText <> "" Then
                ' Clearing SelectedText removes the selected text, so the typed
                ' character replaces the selection.
                TextEditor.SelectedText = ""
            End If

            ' The line start is read before the insertion. It stays valid because the character is
            ' inserted at or after it.
            Dim gpFirstCar As Integer = TextEditor.GetFirstCharIndexOfCurrentLine() ' legge la riga e la colonna presso le quali deve essere inserito il carattere.
            iCurrentVideoLine = TextEditor.GetLineFromCharIndex(gpFirstCar)    ' trova la x riga in cui è posizionato il cursore.        

            ' inserisce il carattere ed aggiorna la riga corrente
            Dim sRiga As String = ""
            Dim gpCurrentX As Integer = 0                           ' posizione corrente
            ' CurrentControlRTB is Nothing while the editor has no focus. The resulting exception
            ' ends this routine through the empty Catch.
            gpCurrentX = CurrentControlRTB.SelectionStart
            ' Reassigning Text rewrites the whole content, which is why the caret is set
            ' explicitly just after the inserted character.
            If c = vbBack Then
                If gpCurrentX > 0 Then
                    CurrentControlRTB.Text = CurrentControlRTB.Text.Remove(gpCurrentX - 1, 1)
                    CurrentControlRTB.SelectionStart = gpCurrentX - 1
                    gpFirstCar = TextEditor.GetFirstCharIndexOfCurrentLine()
                    iCurrentVideoLine = TextEditor.GetLineFromCharIndex(gpFirstCar)
                End If
            Else
                CurrentControlRTB.Text = CurrentControlRTB.Text.Insert(gpCurrentX, c)
                CurrentControlRTB.SelectionStart = gpCurrentX + 1
            End If
            Dim gpFirstCarLocal As Integer = -1
            Dim gpLastCarLocal As Integer = -1

            getCurrentTesto1RowAtScreen(TextEditor, gpFirstCar, iCurrentVideoLine, sRiga, gpCurrentX, gpFirstCarLocal, gpLastCarLocal)  ' legge la riga corrente
            BrailleOutString(sRiga, Len(sRiga), True, gpCurrentX, gpFirstCarLocal - gpFirstCar, gpLastCarLocal - gpFirstCar)

            'now controlla se è stato premuto il tasto cancella
            If c = vbBack Then
                If previousCar <> "" Then
                    SayCar(previousCar)
                End If
                Exit Sub
            End If

            ' dal momento che lo vede nella routine precedente lo legge
            If echoCarattere Then                           '  qui legge il carattere 
                ' Only the first character of c is spoken.
                carattere = CType(c, Char)
                SayCar(carattere)
            End If

            ' poi legge le parole
            If echoParola Then
                If c = "." Or c = "!" Or c = "?" Or _
                    c = " " Or c = "_" Or c = ";" Or _
                    c = "," Or c = ":" Then
                    Dim p As String
                    p = GetParolaScritta(TextEditor)
                    If p <> "" Then
                        SayString(p, 1)
                    End If
                End If
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub WriteStringToZoom(s As String, Optional ByVal curPos As Integer = -1, Optional ByVal startSel As Integer = -1, Optional ByVal endSel As Integer = -1)
    End Sub

    ' routine per creare il nuovo documento.

    Public Sub NuovoDoc(ByRef testo1 As RichTextBox, ByRef nomeFileCompletoPrecedente As String, bfilemodificato As Boolean)
        NuovoDocumento(testo1, nomeFileCompletoPrecedente, bfilemodificato, Segnalibri)
        ' The caller's file name, passed ByRef, is cleared after the new document is created.
        nomeFileCompletoPrecedente = ""
    End Sub

    '------------------------------------------------------------------
    ' Gestione dei Segnalibri
    '------------------------------------------------------------------
    '---------------------------------------
    ' Impostazione dei Segnalibri
    '---------------------------------------
    Public Sub ImpostaSegnalibro(ByVal posCorrente As Integer)
        Dim i As Integer
        Dim s As String
        Dim sx As New Messaggio()
        Dim segLiberoTrovato As Boolean

        segLiberoTrovato = False
        ' The first free slot takes the position. When all slots are used, slot 1 is overwritten.
        For i = 1 To NUMERO_SEGNALIBRI
            s = Segnalibri(i)
            If s = "-1" Then
                Segnalibri(i) = CStr(posCorrente)
                iSegnalibroCorrente = i
                segLiberoTrovato = True
                sx.sLabel = gsMsg_SegnalibroImpostato
                sx.ShowDialog()
                Exit For
            End If
        Next i
        If segLiberoTrovato = False Then
            Segnalibri(1) = CStr(posCorrente)
            iSegnalibroCorrente = 1
            sx.sLabel = gsMsg_SegnalibroImpostato
            sx.ShowDialog()
        End If
    End Sub

    '---------------------------
    ' Scorrimento dei segnalibri
    '---------------------------

    ''' <summary>
    ''' VaiAlSegnalibro: seleziona un segnalibro presente nell'elenco e si sposta alla relativa posizione al suo interno.
    '''                  La selezione del segnalibro viene effettuata mediante la visualizzazione di un elenco.
    ''' </summary>
    Public Sub VaiAlSegnalibro()
        Dim sf As New SelezionaStringaInLista
        Dim iCounter As Integer
        Dim j As Integer

        sf.sLabel = gsMsg_SelezionaSpazio
        j = 0
        For iCounter = 1 To NUMERO_SEGNALIBRI
            ' Each pass grows the list to iCounter + 1 elements. Entry iCounter - 1 holds slot
            ' iCounter, so the result index i maps back to slot i + 1.
            ReDim Preserve sf.stringhe(iCounter)
            If Segnalibri(iCounter) <> "-1" Then
                Dim sPos As Integer
                Dim s As String

                sPos = CInt(Segnalibri(iCounter))
                s = ""
                ' The preview is up to 20 characters of trimmed text following the position, with
                ' CR LF turned into a space. A position of 0, or one beyond the current text, is
                ' listed without preview.
                If sPos > 0 And sPos < TextEditor.TextLength Then
                    s = TextEditor.Text.Substring(CInt(Segnalibri(iCounter))).Trim
                    If s.Length > 20 Then s = s.Substring(0, 20)
                    s = s.Replace(vbCrLf, " ")
                End If
                sf.stringhe(iCounter - 1) = gsMsg_SegnalibroN & CStr(iCounter) & gsMsg_SegnalibroPos & Segnalibri(iCounter) & " " & s
                j = j + 1
            Else
                sf.stringhe(iCounter - 1) = gsMsg_SegnalibroN & CStr(iCounter) & " non definito"
            End If
        Next iCounter
        If j = 0 Then
            Dim x As New Messaggio
            ' nessun segnalibro
            x.sLabel = gsMsg_NoSegnalibri
            x.ShowDialog()
            sf.Dispose()
            Exit Sub
        End If
        sf.ShowDialog()
        If Not sf.escape Then
            Dim s As String
            Dim i As Integer
            Dim iSPos As Integer
            s = sf.sResult
            i = sf.iResult
            If i <> -1 Then
                iSPos = CInt(Segnalibri(i + 1))
                ' A bookmark that now lies beyond the end of the text is not jumped to, and the
                ' current bookmark stays unchanged.
                If iSPos >= 0 And iSPos < TextEditor.TextLength Then
                    iSegnalibroCorrente = i + 1
                    TextEditor.SelectionStart = CInt(Segnalibri(i + 1))
                End If
            End If
        End If
        sf.Dispose()
    End Sub

    '-------------------------------------
    ' scorrimento del segnalibro specifico

    Public Sub VaiAlSegnalibroPrecedente()
        Dim ok As Boolean
        Dim i As Integer
        Dim iSPos As Integer

        ' Starting from 2 makes the first decrement land on slot 1. Slot 0 wraps to
        ' NUMERO_SEGNALIBRI.
        If iSegnalibroCorrente = -1 Then iSegnalibroCorrente = 2
        ok = False
        ' At most NUMERO_SEGNALIBRI slots are tried. Free slots ("-1") and positions beyond the
        ' text fail the range test and are skipped, and the found slot becomes the current
        ' bookmark.
        For i = 0 To NUMERO_SEGNALIBRI - 1
            If ok Then Exit For
            iSegnalibroCorrente = iSegnalibroCorrente - 1
            If iSegnalibroCorrente = 0 Then iSegnalibroCorrente = NUMERO_SEGNALIBRI
            iSPos = CInt(Segnalibri(iSegnalibroCorrente))
            If iSPos >= 0 And iSPos < TextEditor.TextLength Then
                TextEditor.SelectionStart = iSPos
                ok = True
            End If
        Next i
        If ok = False Then
            Dim x As New Messaggio
            ' nessun segnalibro
            x.sLabel = gsMsg_NoSegnalibri
            x.ShowDialog()
        End If
    End Sub

    Public Sub VaiAlSegnalibroSuccessivo()
        Dim ok As Boolean
        Dim i As Integer
        Dim iSPos As Integer

        ' Starting from 0 makes the first increment land on slot 1, and stepping past
        ' NUMERO_SEGNALIBRI wraps to 1.
        If iSegnalibroCorrente = -1 Then iSegnalibroCorrente = 0
        ok = False
        For i = 0 To NUMERO_SEGNALIBRI - 1
            If ok Then Exit For
            iSegnalibroCorrente = iSegnalibroCorrente + 1
            If iSegnalibroCorrente > NUMERO_SEGNALIBRI Then iSegnalibroCorrente = 1
            iSPos = CInt(Segnalibri(iSegnalibroCorrente))
            If iSPos >= 0 And iSPos < TextEditor.TextLength Then
                TextEditor.SelectionStart = iSPos
                ok = True
            End If
        Next i
        If ok = False Then
            Dim x As New Messaggio
            ' nessun segnalibro
            x.sLabel = gsMsg_NoSegnalibri
            x.ShowDialog()
        End If
    End Sub

    '--------------------------
    ' Eliminazione dei segnalibri
    '--------------------------
    Public Sub EliminaSegnalibro()
        Dim sf As New SelezionaStringaInLista
        Dim s As String
        Dim sx As Messaggio
        Dim iCounter As Integer
        Dim j As Integer

        ' --- crea la lista dei segnalibri
        sf.sLabel = gsMsg_SelezionaSpazio
        j = 0
        For iCounter = 1 To NUMERO_SEGNALIBRI
            ReDim Preserve sf.stringhe(iCounter)
            Dim sPos As Integer
            Dim ss As String

            sPos = CInt(Segnalibri(iCounter))
            ss = ""
            If sPos > 0 And sPos < TextEditor.TextLength Then
                ss = TextEditor.Text.Substring(CInt(Segnalibri(iCounter))).Trim
                If ss.Length > 20 Then ss = ss.Substring(0, 20)
                ss = ss.Replace(vbCrLf, " ")
            End If
            If Segnalibri(iCounter) <> "-1" Then
                sf.stringhe(iCounter - 1) = gsMsg_SegnalibroN & CStr(iCounter) & gsMsg_SegnalibroPos & Segnalibri(iCounter) & " " & ss
                j = j + 1
            Else
                sf.stringhe(iCounter - 1) = gsMsg_SegnalibroN & CStr(iCounter) & " non definito"
            End If
        Next iCounter
        If j = 0 Then
            ' nessun segnalibro
            sx = New Messaggio
            sx.sLabel = gsMsg_NoSegnalibri
            sx.ShowDialog()
            sf.Dispose()
            Exit Sub
        End If
        sf.ShowDialog()

        ' --- controlla la risposta della lista.
        If Not sf.escape Then
            Dim i As Integer
            s = sf.sResult
            i = sf.iResult
            If i <> -1 Then
                sx = New Messaggio
                If Segnalibri(i + 1) <> "-1" Then
                    ' The slot is only marked free. Other bookmarks keep their slot numbers.
                    Segnalibri(i + 1) = "-1"              ' cancellazione del segnalibro.
                    sx.sLabel = gsMsg_SegnalibroN & CStr(i + 1) & gsMsg_EliminatoInvio
                    sx.ShowDialog()
                Else
                    sx.sLabel = "Nessun segnalibro alla posizione " & CStr(i + 1)
                    sx.ShowDialog()
                End If
            End If
        End If
    End Sub

    Private Sub CompattaEOrdinaSegnalibri()
        ' The array is 0-based, while Segnalibri is 1-based.
        Dim arr((NUMERO_SEGNALIBRI - 1)) As Integer
        Dim j As Integer
        Dim k As Integer

        For j = 1 To NUMERO_SEGNALIBRI
            arr(j - 1) = CInt(Segnalibri(j))
        Next j
        Array.Sort(arr, New IntegerCompare())
        k = 0
        ' Defined positions are moved to the front in sorted order and the tail is refilled with
        ' -1. For example, {-1, 10, -1, 30} becomes {10, 30, -1, -1}.
        For j = 0 To NUMERO_SEGNALIBRI - 1
            If arr(j) <> -1 Then
                arr(k) = arr(j)
                k = k + 1
            End If
        Next j
        For j = k To NUMERO_SEGNALIBRI - 1
            arr(j) = -1
        Next j
        For j = 1 To NUMERO_SEGNALIBRI
            Segnalibri(j) = CStr(arr(j - 1))
        Next j
    End Sub

    Public Sub AggiungiNumeriDiRiga()
        ' aggiunge i numeri di riga
        Dim rr As String()
        Dim j As Integer
        Dim i As Integer

        ' Lines is read before Clear, because clearing empties the text it comes from.
        rr = TextEditor.Lines
        TextEditor.Clear()
        j = rr.Length
        For i = 1 To j
            ' Numbers are padded to three characters: "1  ", "12 ", "123". Numbers from 1000 up
            ' widen the prefix. Every line, including the last, is followed by a newline.
            TextEditor.AppendText(i.ToString.PadRight(3, " "c) & rr(i - 1) & Environment.NewLine)     ' NewLine c'è sia CR che LF
        Next i
    End Sub

    ' sovrascrive il metodo base
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' ProcessCmdKey() is called before KeyPress()
        If keyData And Keys.Alt Then   ' solo Alt + combinazione
            Return True ' do not let the base class process it.
        Else
            Return MyBase.ProcessCmdKey(msg, keyData) ' let the base class process it.
        End If
    End Function

    Private Sub TextEditor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditor.Enter
        ' CurrentControlRTB and CurrentMe point to this editor only while it holds focus and are
        ' cleared on Leave and LostFocus. Routines that rely on them work only while the editor is
        ' focused.
        CurrentControlRTB = TextEditor
        CurrentMe = Me
    End Sub

    Private Sub TextEditor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditor.GotFocus
        CurrentControlRTB = TextEditor
        CurrentMe = Me
    End Sub

    Private Sub TextEditor_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditor.LostFocus
        CurrentControlRTB = Nothing
        CurrentMe = Nothing
    End Sub

    Private Sub TextEditor_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditor.Leave
        CurrentControlRTB = Nothing
        CurrentMe = Nothing
    End Sub

    Public Sub UpdatePositionDuringAutoRead(iPos As Long, iLenght As Long)
        If autoReadMode Then

            ' iPos is relative to autoReadStartPosition. For example, a start of 100 and iPos 25
            ' put the caret at 125.
            Dim iAbsPos As Integer = autoReadStartPosition + CInt(iPos)

            If iAbsPos < TextEditor.Text.Length Then
                TextEditor.SelectionStart = iAbsPos

                If gbAutoReadModeKaraoke Then
                    Try
                        ' Karaoke mode selects from the spoken position up to the next whitespace.
                        ' In "uno due tre" with iAbsPos 4, the scan stops at index 7 and Select(4,
                        ' 3) highlights "due".
                        Dim i As Integer = iAbsPos + 1

                        Do While i < TextEditor.Text.Length
                            If Char.IsWhiteSpace(TextEditor.Text.Substring(i, 1)) Then Exit Do
                            i = i + 1
                        Loop
                        TextEditor.[Select](iAbsPos, i - iAbsPos)
                    Catch ex As Exception
                    End Try
                End If

                iCurrentVideoLine = TextEditor.GetLineFromCharIndex(iAbsPos)                     ' legge la riga in cui è posizionato il cursore corrente.        
                ' The braille line is refreshed only when the spoken position enters a new line,
                ' not on every word.
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine

                    If useBraille Then
                        Dim sRiga As String = ""
                        Dim gpFirstCar As Integer = -1
                        Dim gpLastCar As Integer = -1
                        Dim gpCurrentX As Integer = 0
                        Dim posIniziale As Integer

                        posIniziale = TextEditor.GetFirstCharIndexOfCurrentLine()
                        getCurrentTesto1RowAtScreen(TextEditor, posIniziale, iCurrentVideoLine, sRiga, gpCurrentX, gpFirstCar, gpLastCar)      ' legge la riga corrente
                        Application.DoEvents()
                        BrailleOutString(sRiga, Len(sRiga), True, gpCurrentX, gpFirstCar - posIniziale, gpLastCar - posIniziale)
                    End If
                End If
            End If

            ' iPos + iLenght is compared directly with autoReadEndPosition. Once it reaches the
            ' end, messages are pumped while polling WaitUntilDone(1) until speech reports done,
            ' and only then is auto-read stopped, so the last words are not cut off.
            If CInt(iPos) + CInt(iLenght) >= autoReadEndPosition Then
                Do
                    Application.DoEvents()
                Loop Until sintesi.WaitUntilDone(1)
                StopAutoRead()
            End If
        End If
    End Sub

    Public Sub StopAutoRead()
        If autoReadMode Then
            autoReadMode = False
        End If
        If useSpeech Then StopSpeech()
    End Sub

End Class
