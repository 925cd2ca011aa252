''' <summary>
''' Keeps an agenda of appointments in memory, each with a day, month, year, hour, minute and text,
''' and runs the modal dialogs that list, add, change and delete them. Entries sit in one array
''' whose live size is a separate counter. Queries collect matching entries into new arrays that are
''' Nothing when nothing matches, and the dialog routines sort those arrays with AppCompare before
''' turning them into rows for SelezionaStringaInLista. An edit is a delete followed by an append,
''' and a delete finds its entry by matching every field rather than by position.
''' LoadAppuntamentiDaFile and SaveAppuntamentiSuFile share one binary layout, and several routines
''' reach the data through AgendaAppuntamenti instead of Me.
''' </summary>
Public Class Agenda
    ''' <summary>
    ''' Number of live entries; the searches and the save loop stop at nAppuntamenti - 1, so they
    ''' read only that many slots.
    ''' </summary>
    Private nAppuntamenti As Integer
    ''' <summary>
    ''' Nothing until the first AddAppuntamento or a load with a positive count; it grows one slot
    ''' at a time with ReDim Preserve.
    ''' </summary>
    Private Appuntamenti() As APPUNTAMENTO
    ' API per la manipolazione degli appuntamenti 
    Public Sub New()
        ' An empty agenda is a count of 0 with a Nothing array; the search loops then run zero
        ' times and return Nothing.
        nAppuntamenti = 0
        Appuntamenti = Nothing
    End Sub
    Private Sub OrdinaAppuntamentiTemporalmente(ByVal app() As APPUNTAMENTO)
        If app IsNot Nothing Then
            ' Sorts the array it is given in place with the AppCompare comparer, so the caller's
            ' array is reordered and the agenda is not; the shown order is whatever AppCompare
            ' defines. The guard matters because Array.Sort throws on Nothing.
            Array.Sort(app, New AppCompare)
        End If
    End Sub
    Public Function GetElencoAppuntamenti() As APPUNTAMENTO()
        ' Returns the stored array itself, so a caller can change entries in place; it is Nothing
        ' until an entry is added or loaded.
        Return Appuntamenti
    End Function
    Public Sub AddAppuntamento(ByVal app As APPUNTAMENTO)
        nAppuntamenti += 1
        ' Grows the array to exactly nAppuntamenti slots, keeping earlier entries, and puts the
        ' new entry in the last slot: with 2 entries the count becomes 3 and the entry lands at
        ' index 2. Entries stay in insertion order.
        ReDim Preserve Appuntamenti(nAppuntamenti - 1)
        Appuntamenti(nAppuntamenti - 1) = app
    End Sub

    Public Function GetAppuntamentiDelGiorno(ByVal gg As Integer, ByVal mm As Integer, ByVal aa As Integer) As APPUNTAMENTO()
        ' Stays Nothing when no entry matches; each caller here tests for Nothing rather than for
        ' an empty array.
        Dim restituiscimi() As APPUNTAMENTO = Nothing
        Dim nApp As Integer = 0
        Dim i As Integer = 0
        For i = 0 To nAppuntamenti - 1
            ' Day, month and year must all match, and hour and minute play no part, so every entry
            ' of that day is returned in stored order.
            If Appuntamenti(i).giorno = gg And Appuntamenti(i).mese = mm And Appuntamenti(i).anno = aa Then
                ' The result grows by one slot per match, so its length equals the number of
                ' matches.
                ReDim Preserve restituiscimi(nApp)
                restituiscimi(nApp) = Appuntamenti(i)
                nApp += 1
            End If
        Next
        Return restituiscimi
    End Function
    Public Function GetTuttiAppuntamentiDaOggi() As APPUNTAMENTO()
        Dim restituiscimi() As APPUNTAMENTO = Nothing
        Dim nApp As Integer = 0
        Dim i As Integer = 0
        For i = 0 To nAppuntamenti - 1
            ' The current time is cut to the minute and rebuilt for each entry. An entry at 10:30
            ' today still counts at 10:30:45, because both sides then read 10:30, but it no longer
            ' counts at 10:31.
            Dim oraAttuale As New Date(Today.Year, Today.Month, Today.Day, Now.Hour, Now.Minute, 0)
            ' The Date constructor throws ArgumentOutOfRangeException for a field out of range,
            ' such as month 13 or day 31 in April, and nothing here catches it.
            Dim dataApp As New Date(Appuntamenti(i).anno, Appuntamenti(i).mese, Appuntamenti(i).giorno, Appuntamenti(i).ora, Appuntamenti(i).minuti, 0)
            ' >= keeps entries at the current minute and later; earlier ones are left out even
            ' when they fall today.
            If dataApp >= oraAttuale Then
                ReDim Preserve restituiscimi(nApp)
                restituiscimi(nApp) = Appuntamenti(i)
                nApp += 1
            End If
        Next
        Return restituiscimi
    End Function
    Public Sub EliminaAppuntamentodaOggi()
        Dim messaggio As New Messaggio
        Dim App() As APPUNTAMENTO = Nothing
        ' Works only on the future entries of AgendaAppuntamenti, so past entries are never
        ' offered for removal here.
        App = AgendaAppuntamenti.GetTuttiAppuntamentiDaOggi
        If Not (App Is Nothing) Then
            Me.OrdinaAppuntamentiTemporalmente(App)
            Dim nStringa As Integer
            Dim stringaAPP As New SelezionaStringaInLista
            stringaAPP.sLabel = gsMsg_Appuntamenti
            Dim appunt As APPUNTAMENTO = Nothing
            nStringa = 0
            For Each appunt In App
                ' Entries whose description is Nothing get no row.
                If appunt.descrizione IsNot Nothing Then
                    ReDim Preserve stringaAPP.stringhe(nStringa)
                    ' A row holds the day, month name, year, the hours label, then hour:minute and
                    ' the text. Minutes are not padded, so 9:05 shows as 9:5.
                    stringaAPP.stringhe(nStringa) = appunt.giorno.ToString & " " & GetNomeMese(appunt.mese) & " " & appunt.anno.ToString & " " & gsMsg_OreSpazio & appunt.ora.ToString & ":" & appunt.minuti.ToString & " " & appunt.descrizione
                    nStringa += 1
                End If
            Next
            ' No entry had a description, so there is nothing to offer.
            If nStringa = 0 Then
                messaggio.sLabel = gsMsg_NessunAppInAgenda
                messaggio.ShowDialog()
            Else
                stringaAPP.ShowDialog()
                If stringaAPP.escape = False Then
                    Dim iint As Integer = stringaAPP.iResult
                    Dim sResult As String = stringaAPP.sResult
                    ' iResult indexes the sorted App array, which is the order the rows were built
                    ' in.
                    Dim sele As APPUNTAMENTO = App(iint)
                    ' EliminaAppuntamento finds the entry again by its field values, because App
                    ' holds entries collected from the agenda and not their positions in it.
                    Me.EliminaAppuntamento(sele)

                    messaggio.sLabel = gsMsg_AppuntamEliminato
                    messaggio.ShowDialog()
                End If
            End If
        Else
            messaggio.sLabel = gsMsg_NessunAppInAgenda
            messaggio.ShowDialog()
        End If
    End Sub
    Public Sub EliminaAppuntamento(ByVal app As APPUNTAMENTO)
        Dim i As Integer = 0
        Dim nSel As Integer = -1
        For i = 0 To nAppuntamenti - 1
            ' Matching uses date, time and descrizione. When several entries are alike in all of
            ' them, nSel ends on the last of them and only that one is removed.
            If Appuntamenti(i).giorno = app.giorno And Appuntamenti(i).mese = app.mese And Appuntamenti(i).anno = app.anno And _
                Appuntamenti(i).ora = app.ora And Appuntamenti(i).minuti = app.minuti And Appuntamenti(i).descrizione = app.descrizione Then
                nSel = i
            End If
        Next
        ' nSel stays -1 when nothing matched, and the agenda is then left untouched.
        If nSel >= 0 And nSel <= nAppuntamenti - 1 Then
            ' Shifts each later entry one slot left over the removed one: with 4 slots and nSel 1,
            ' slots 2 and 3 move to slots 1 and 2.
            For i = nSel To Appuntamenti.Length - 2
                Appuntamenti(i) = Appuntamenti(i + 1)
            Next
            nAppuntamenti -= 1
            ReDim Preserve Appuntamenti(nAppuntamenti)
        End If
    End Sub
    Public Sub ModificaAppuntamentodaOggi()
        Dim messaggio As New Messaggio
        Dim App() As APPUNTAMENTO = Nothing
        ' Offers the same future list as EliminaAppuntamentodaOggi, but hands the chosen entry to
        ' ModificaAppuntamento, which asks for the new values.
        App = AgendaAppuntamenti.GetTuttiAppuntamentiDaOggi
        If Not (App Is Nothing) Then
            Me.OrdinaAppuntamentiTemporalmente(App)
            Dim nStringa As Integer
            Dim stringaAPP As New SelezionaStringaInLista
            stringaAPP.sLabel = gsMsg_Appuntamenti
            Dim appunt As APPUNTAMENTO = Nothing
            nStringa = 0
            For Each appunt In App
                If appunt.descrizione IsNot Nothing Then
                    ReDim Preserve stringaAPP.stringhe(nStringa)
                    stringaAPP.stringhe(nStringa) = appunt.giorno.ToString & " " & GetNomeMese(appunt.mese) & " " & appunt.anno.ToString & " " & gsMsg_OreSpazio & appunt.ora.ToString & ":" & appunt.minuti.ToString & " " & appunt.descrizione
                    nStringa += 1
                End If
            Next
            If nStringa = 0 Then
                messaggio.sLabel = gsMsg_NessunAppInAgenda
                messaggio.ShowDialog()
            Else
                stringaAPP.ShowDialog()
                If stringaAPP.escape = False Then
                    Dim iint As Integer = stringaAPP.iResult
                    Dim sResult As String = stringaAPP.sResult
                    Dim sele As APPUNTAMENTO = App(iint)
                    Me.ModificaAppuntamento(sele)

                    messaggio.sLabel = "Appuntamento modificato. Premi invio."
                    messaggio.ShowDialog()
                End If
            End If
        Else
            messaggio.sLabel = gsMsg_NessunAppInAgenda
            messaggio.ShowDialog()
        End If
    End Sub
    Public Function LoadAppuntamentiDaFile(ByVal nomeFile As String) As Boolean
        Try
            If System.IO.File.Exists(nomeFile) = False Then
                Return False
            Else
                ' File layout: an Int32 count, then for each entry five Int32 values (day, month,
                ' year, hour, minute) and a string read by BinaryReader.ReadString, which expects
                ' the length prefix that BinaryWriter.Write(String) writes.
                Dim fs As New System.IO.FileStream(nomeFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Dim br As New System.IO.BinaryReader(fs)
                nAppuntamenti = br.ReadInt32
                Dim app As APPUNTAMENTO
                ' A stored count of 0 or less returns False. SaveAppuntamentiSuFile writes exactly
                ' such a file when the agenda is empty.
                If nAppuntamenti > 0 Then
                    ' Sizes the array to the stored count; the loop below then overwrites every
                    ' slot.
                    ReDim Preserve Appuntamenti(nAppuntamenti - 1)
                Else
                    br.Close()
                    Return False
                End If
                Dim i As Integer
                For i = 0 To nAppuntamenti - 1
                    app.giorno = br.ReadInt32
                    app.mese = br.ReadInt32
                    app.anno = br.ReadInt32
                    app.ora = br.ReadInt32
                    app.minuti = br.ReadInt32
                    app.descrizione = br.ReadString
                    Appuntamenti(i) = app
                Next
                br.Close()
                Return True
            End If
        Catch ex As Exception
            ' Any failure to open or read returns False. BinaryReader throws EndOfStreamException
            ' when a file is shorter than its count says.
            Return False
        End Try
    End Function
    Public Function SaveAppuntamentiSuFile(ByVal nomeFile As String) As Boolean
        Try
            If System.IO.File.Exists(nomeFile) Then
                ' The old file is deleted first because FileMode.CreateNew throws when the file
                ' already exists.
                System.IO.File.Delete(nomeFile)
            End If
            Dim fs As New System.IO.FileStream(nomeFile, System.IO.FileMode.CreateNew, System.IO.FileAccess.ReadWrite)
            Dim bw As New System.IO.BinaryWriter(fs)
            bw.Write(nAppuntamenti)
            ' With no entries, the file holds only the count 0 and the result is False, which
            ' pairs with the load returning False for such a file.
            If nAppuntamenti = 0 Then
                bw.Close()
                Return False
            End If
            Dim i As Integer
            For i = 0 To nAppuntamenti - 1
                bw.Write(Appuntamenti(i).giorno)
                bw.Write(Appuntamenti(i).mese)
                bw.Write(Appuntamenti(i).anno)
                bw.Write(Appuntamenti(i).ora)
                bw.Write(Appuntamenti(i).minuti)
                ' Written with a length prefix that ReadString reads back; a Nothing description
                ' makes Write throw, and the Catch turns that into False.
                bw.Write(Appuntamenti(i).descrizione)
            Next
            bw.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Sub ElencoAppuntamentiDaOggi()
        Dim messaggio As New Messaggio
        Dim App() As APPUNTAMENTO = Nothing
        ' Shows the future entries sorted, in the same row format as the delete list; picking a
        ' row changes nothing.
        App = AgendaAppuntamenti.GetTuttiAppuntamentiDaOggi
        If Not (App Is Nothing) Then
            Me.OrdinaAppuntamentiTemporalmente(App)
            Dim nStringa As Integer
            Dim stringaAPP As New SelezionaStringaInLista
            stringaAPP.sLabel = gsMsg_Appuntamenti
            Dim appunt As APPUNTAMENTO = Nothing
            nStringa = 0
            For Each appunt In App
                If appunt.descrizione IsNot Nothing Then
                    ReDim Preserve stringaAPP.stringhe(nStringa)
                    stringaAPP.stringhe(nStringa) = appunt.giorno.ToString & " " & GetNomeMese(appunt.mese) & " " & appunt.anno.ToString & " " & gsMsg_OreSpazio & appunt.ora.ToString & ":" & appunt.minuti.ToString & " " & appunt.descrizione
                    nStringa += 1
                End If
            Next
            If nStringa = 0 Then
                messaggio.sLabel = gsMsg_NessunAppInAgenda
                messaggio.ShowDialog()
            Else
                stringaAPP.ShowDialog()
                If stringaAPP.escape = False Then
                    Dim sResult As String = stringaAPP.sResult
                End If
            End If
        Else
            messaggio.sLabel = gsMsg_NessunAppInAgenda
            messaggio.ShowDialog()
        End If
    End Sub
    Public Sub ConsultaAppuntamentiDaOggi()
        Dim messaggio As New Messaggio
        ' An empty agenda ends here at once. Otherwise the drill-down below ends only when the
        ' year list is escaped.
        If nAppuntamenti = 0 Then
            messaggio.sLabel = gsMsg_NessunAppInAgenda
            messaggio.ShowDialog()
            Exit Sub
        Else

            ' Indices last chosen in each list, passed back as iElemToSelect on a return to that
            ' list. 0 stands both for no earlier choice and for the first row.
            Dim precAnno As Integer = 0
            Dim precMese As Integer = 0
            Dim precGiorno As Integer = 0
' The year, month and day lists form a drill-down held together by GoTo. Escape on the month list
' returns here, escape on the day list returns to SelMese, and after a day is shown control goes
' back to SelGiorno.
SelAnno:
            Dim anno As Integer
            ' A Dim with New runs again on each jump back to a label above it, so every visit
            ' builds a fresh dialog.
            Dim quantianni As New SelezionaStringaInLista
            quantianni.sLabel = gsMsg_SelAnno
            Dim n As Integer = 0
            ' Offers the current year and the next 80, 81 rows in all, each row being the year as
            ' text.
            For anno = Today.Year To Today.Year + 80
                ReDim Preserve quantianni.stringhe(n)
                quantianni.stringhe(n) = anno
                n += 1
            Next
            If precAnno <> 0 Then
                quantianni.iElemToSelect = precAnno
            Else
                quantianni.iElemToSelect = 0
            End If
            quantianni.ShowDialog()
            If quantianni.escape = False Then
                Dim sResult As String = quantianni.sResult
                precAnno = quantianni.iResult
                Dim aa As Integer
                ' The chosen row's text is the year itself, so CInt turns it straight back into a
                ' number.
                aa = CInt(sResult)

SelMese:

                Dim quantomesi As New SelezionaStringaInLista
                quantomesi.sLabel = gsMsg_SelMese
                n = 0
                Dim mm As Integer
                ' This year's list starts at the current month, later years at January, so in
                ' April of this year index 2 gives June.
                Dim meseIniziale As Integer = If(aa = Today.Year, Today.Month, 1)
                For mm = meseIniziale To 12
                    ReDim Preserve quantomesi.stringhe(n)
                    quantomesi.stringhe(n) = GetNomeMese(mm)
                    n += 1
                Next
                If precMese <> 0 Then
                    quantomesi.iElemToSelect = precMese
                Else
                    quantomesi.iElemToSelect = 0
                End If
                quantomesi.ShowDialog()
                If quantomesi.escape = True Then
                    GoTo SelAnno
                End If
                Dim iii As Integer = quantomesi.iResult
                precMese = quantomesi.iResult
                Dim mese As Integer = iii + meseIniziale

SelGiorno:

                Dim first, last, giorno As Integer
                first = 1
                ' Only the current month of the current year starts at today's day, so earlier
                ' days can't be picked there.
                If mese = Today.Month And aa = Today.Year Then
                    first = Today.Day
                End If

                ' DaysInMonth takes leap years into account, so February gives 29 rows in a leap
                ' year and 28 otherwise.
                last = Date.DaysInMonth(aa, mese)

                Dim quantigiorni As New SelezionaStringaInLista
                quantigiorni.sLabel = gsMsg_SelGiorno
                n = 0
                For giorno = first To last
                    ReDim Preserve quantigiorni.stringhe(n)
                    ' A row is the weekday name from GetNomeGiorno, given Weekday with Sunday as
                    ' day 1, followed by the day number.
                    quantigiorni.stringhe(n) = GetNomeGiorno(Weekday(DateSerial(aa, mese, giorno), vbSunday)) & " " & giorno
                    n += 1
                Next
                If precGiorno <> 0 Then
                    quantigiorni.iElemToSelect = precGiorno
                Else
                    quantigiorni.iElemToSelect = 0
                End If
                quantigiorni.ShowDialog()
                If quantigiorni.escape = True Then
                    GoTo SelMese
                End If
                precGiorno = quantigiorni.iResult

                ' Rows start at first, so the row index is an offset from it: on the 20th of the
                ' current month, index 3 means day 23.
                Dim giornoScelto As Integer = first + quantigiorni.iResult
                Dim App() As APPUNTAMENTO = Nothing
                ' Reads the chosen day's entries from AgendaAppuntamenti and shows only
                ' hour:minute and text, since the date is already known.
                App = AgendaAppuntamenti.GetAppuntamentiDelGiorno(giornoScelto, mese, aa)
                If Not (App Is Nothing) Then
                    Me.OrdinaAppuntamentiTemporalmente(App)
                    Dim nStringa As Integer
                    Dim stringaAPP As New SelezionaStringaInLista
                    stringaAPP.sLabel = gsMsg_Appuntamenti
                    Dim appunt As APPUNTAMENTO = Nothing
                    nStringa = 0
                    For Each appunt In App
                        If appunt.descrizione IsNot Nothing Then
                            ReDim Preserve stringaAPP.stringhe(nStringa)
                            stringaAPP.stringhe(nStringa) = appunt.ora.ToString & ":" & appunt.minuti.ToString & " " & appunt.descrizione
                            nStringa += 1
                        End If
                    Next
                    If nStringa = 0 Then
                        messaggio.sLabel = gsMsg_NessunAppPerIl & giornoScelto & "-" & mese & "-" & aa & gsMsg_PuntoSpazioPremiInvio
                        messaggio.ShowDialog()
                    Else
                        stringaAPP.ShowDialog()
                        If stringaAPP.escape = False Then
                            Dim sResultApp As String = stringaAPP.sResult
                        End If

                    End If

                Else
                    messaggio.sLabel = gsMsg_NessunAppPerIl & giornoScelto & "-" & mese & "-" & aa & gsMsg_PuntoSpazioPremiInvio
                    messaggio.ShowDialog()
                End If

                ' Goes back to the day list so another day of the same month can be picked, with
                ' precGiorno preselecting the last one.
                GoTo SelGiorno

            End If

        End If

    End Sub

    Public Sub NuovoAppuntamento()
        Dim popup As Boolean = True
        Dim messaggio As New Messaggio
        Dim gg, mm, aa, oo, mi As Integer
        ' The date helper's result decides whether to go on; False ends the routine before any
        ' time is asked.
        popup = RichiediGGMMAADaOggi(gg, mm, aa, "")
        If popup Then
            ' For today, the time helper ending in DaAdesso is used and its result can stop the
            ' entry. For another day, RichiediOraDelGiorno is called without reading a result, so
            ' popup stays True.
            If gg = Today.Day And mm = Today.Month And aa = Today.Year Then
                popup = RichiediOraDelGiornoDaAdesso(oo, mi)
            Else
                RichiediOraDelGiorno(oo, mi)
            End If
        Else
            Exit Sub
        End If

        If popup Then
            Dim input As String

            ' Asks again until a non-empty description is given. Cancel leaves without adding
            ' anything and without the saved message.
            Do
                Dim d As New Winlucy.Dialogs.WinlucyRichiediStringa(gsMsg_Appuntamento, "")
                d.Text = gsMsg_Appuntamento
                d.ShowDialog()
                If d.DialogResult = DialogResult.Cancel Then
                    Exit Sub
                End If
                input = d.Value

                If input <> "" Then
                    Dim app As APPUNTAMENTO = Nothing
                    app.giorno = gg
                    app.mese = mm
                    app.anno = aa
                    app.ora = oo
                    app.minuti = mi
                    app.descrizione = input
                    ' Appended at the end of the agenda; ordering is left to the sort done
                    ' whenever a list is shown.
                    AgendaAppuntamenti.AddAppuntamento(app)
                    Exit Do
                Else
                    messaggio.sLabel = gsMsg_StringaVuotaNonValida
                    messaggio.ShowDialog()
                End If
            Loop
            messaggio.sLabel = gsMsg_NuovoAppuntamSalvato
            messaggio.ShowDialog()
        End If

    End Sub

    Public Sub ModificaAppuntamento(ByVal app As APPUNTAMENTO)
        ' The locals start from the old entry, go through the date and time prompts, and the new
        ' entry is built from what they hold afterwards.
        Dim gg As Integer = app.giorno
        Dim mm As Integer = app.mese
        Dim aa As Integer = app.anno
        Dim oo As Integer = app.ora
        Dim mi As Integer = app.minuti
        Dim descr As String = app.descrizione
        Dim popup As Boolean = True
        'tolta autorizzazione a modificare date in passato (daoggi)
        Dim messaggio As New Messaggio
        ' A False result here leaves popup False, so the entry stays unchanged.
        popup = RichiediGGMMAA(gg, mm, aa)
        If popup Then
            If gg = Today.Day And mm = Today.Month And aa = Today.Year Then
                popup = RichiediOraDelGiornoDaAdesso(oo, mi)
            Else
                RichiediOraDelGiorno(oo, mi)
            End If
        End If
        If popup Then
            Dim input As String
            Do
                ' The description prompt starts from the old text, and Cancel leaves the loop with
                ' the entry unchanged.
                Dim d As New Winlucy.Dialogs.WinlucyRichiediStringa(gsMsg_Appuntamento, app.descrizione)
                d.Text = gsMsg_Appuntamento
                d.ShowDialog()
                If d.DialogResult = DialogResult.Cancel Then
                    Exit Do
                End If

                input = d.Value
                If input <> "" Then
                    ' The old entry is removed only now, when its replacement is added. An empty
                    ' input reprompts and leaves it in place.
                    Me.EliminaAppuntamento(app)
                    Dim a As APPUNTAMENTO = Nothing
                    a.giorno = gg
                    a.mese = mm
                    a.anno = aa
                    a.ora = oo
                    a.minuti = mi
                    a.descrizione = input
                    ' The edited entry is appended, so it moves to the end of the stored array.
                    AgendaAppuntamenti.AddAppuntamento(a)
                    Exit Do
                Else
                    messaggio.sLabel = gsMsg_StringaVuotaNonValida
                    messaggio.ShowDialog()
                End If
            Loop

        End If

    End Sub

    Public Sub ConsultaAppuntamentiOdierni()
        ' Uses today's day, month and year, so unlike GetTuttiAppuntamentiDaOggi this also
        ' includes entries earlier today that have already passed.
        Dim gg As Integer = Date.Now.Day
        Dim mm As Integer = Date.Now.Month
        Dim aa As Integer = Date.Now.Year
        Dim nStringa As Integer
        Dim App() As APPUNTAMENTO = Nothing
        App = AgendaAppuntamenti.GetAppuntamentiDelGiorno(gg, mm, aa)
        If Not (App Is Nothing) Then
            Me.OrdinaAppuntamentiTemporalmente(App)
            Dim stringaAPP As New SelezionaStringaInLista
            stringaAPP.sLabel = gsMenu_AppuntamentiOggi
            Dim appunt As APPUNTAMENTO = Nothing
            nStringa = 0
            For Each appunt In App
                If appunt.descrizione IsNot Nothing Then
                    ReDim Preserve stringaAPP.stringhe(nStringa)
                    ' Rows show only hour:minute and text, because the day is implied.
                    stringaAPP.stringhe(nStringa) = appunt.ora.ToString & ":" & appunt.minuti.ToString & " " & appunt.descrizione
                    nStringa += 1
                End If
            Next
            If nStringa = 0 Then
                Dim messaggio As New Messaggio
                messaggio.sLabel = gsMsg_NessunAppuntamPerOggi
                messaggio.ShowDialog()
            Else
                stringaAPP.ShowDialog()
                If stringaAPP.escape = False Then
                    Dim sResult As String = stringaAPP.sResult
                End If

            End If

        Else
            Dim messaggio As New Messaggio
            messaggio.sLabel = gsMsg_NessunAppuntamPerOggi
            messaggio.ShowDialog()
        End If

    End Sub

    Public Function QuantiAppuntamentiOggi() As Integer
        Dim gg As Integer = Date.Now.Day
        Dim mm As Integer = Date.Now.Month
        Dim aa As Integer = Date.Now.Year
        Dim App() As APPUNTAMENTO = Nothing
        App = AgendaAppuntamenti.GetAppuntamentiDelGiorno(gg, mm, aa)
        If Not (App Is Nothing) Then
            ' Counts every entry dated today, including any whose description is Nothing, which
            ' the listings leave out; it returns 0 when there are none.
            Return App.Count
        Else
            Return 0
        End If
    End Function
End Class
