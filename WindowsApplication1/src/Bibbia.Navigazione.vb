' Walks the user through a chain of modal list dialogs to reach a passage of text: top menu,
' testament, book group, book, then chapter, after which the chapter text is shown in a reading
' window. A separate branch asks for a word, runs a search and reports how many matches it found.
' GestisciBibbia holds the whole navigation in one method. Each level is a nested Do loop that
' builds a fresh SelezionaStringaInLista from one of the ArrayList values referenced by name,
' shows it, and goes one level down when the user picks an item. Escape at any level jumps through
' a label to the end of the enclosing loop, so the user returns to the previous list with the
' earlier choice preselected.
#Region "Imports"

Imports System.Speech.Synthesis
Imports System.Windows.Forms
Imports WindowsApplication1.Winlucy.Common
Imports WindowsApplication1.Winlucy.GUI
Imports WindowsApplication1.Winlucy.Dialogs

#End Region

Partial Public Class Bibbia
    Inherits WinlucyForm

#Region "Variable Declarations"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Runs the whole navigation session. It returns only when the user escapes from the top list,
    ''' when the top selection matches no case, or when the word search gives back Nothing or at
    ''' least one result. Each dialog's escape, iResult and sResult are read right after its
    ''' ShowDialog call returns.
    ''' </summary>
    Private Sub GestisciBibbia()
        Dim iResult As Integer
        Dim sSelected As String
        sSelected = ""
        iResult = 0
        ' Top-level selector, reused on every pass of the outer loop so its last choice can be
        ' restored through iElemToSelect.
        Dim selettorelibro As New SelezionaStringaInLista

        selettorelibro.sLabel = "Seleziona:"
        ' The top list holds a single entry, which leads to the testament and book browser.
        Dim oSel As New ArrayList
        oSel.Add("I libri della Bibbia")

        Dim i As Integer
        i = 0
        ' Copies the entries into the dialog's stringhe array, growing it by one slot per item
        ' with ReDim Preserve, so after n items its bounds are 0 to n-1. Every list below is
        ' filled the same way, each time after the shared counter i is reset to 0.
        For Each o As Object In oSel
            ReDim Preserve selettorelibro.stringhe(i)
            selettorelibro.stringhe(i) = o
            i = i + 1
        Next

        ' -1 means nothing has been chosen yet. From the second pass on, the index of the previous
        ' pick is passed back so the list reopens on it. iResultTestamento, iResultLibro, iResult3
        ' and iResult2 follow the same convention.
        iResult = -1
        Do

            If (iResult <> -1) Then selettorelibro.iElemToSelect = iResult

            selettorelibro.ShowDialog()
            ' Escape at the top level leaves the outer loop and ends the method.
            If (selettorelibro.escape) Then Exit Do
            iResult = selettorelibro.iResult
            sSelected = selettorelibro.sResult


            ' Dispatch is by the displayed text, so these case labels must match the text of the
            ' list entries exactly.
            Select Case sSelected
                Case "Ricerca Parola"
                    ' Jumps forward into the word-search block after the Select, skipping the Exit
                    ' Do that would otherwise end the method.
                    GoTo RicercaParola
                Case "I libri della Bibbia"
                    Dim oSel2 As New SelezionaStringaInLista
                    Dim sSelectedTestamento As String
                    sSelectedTestamento = ""
                    oSel2.sLabel = "Seleziona Testamento:"
                    i = 0
                    ' The testament names come from sTestamenti. A new dialog is built each time
                    ' this branch is entered, so no testament is preselected on the first pass.
                    For Each o As Object In sTestamenti
                        ReDim Preserve oSel2.stringhe(i)
                        oSel2.stringhe(i) = o
                        i = i + 1
                    Next

                    Dim iResultTestamento As Integer
                    iResultTestamento = -1
                    ' Testament level. Like every level below it, this loop has no exit condition
                    ' of its own: the only way out is the GoTo on escape, which lands just before
                    ' the Loop of the enclosing level.
                    Do
                        If (iResultTestamento <> -1) Then oSel2.iElemToSelect = iResultTestamento

                        oSel2.ShowDialog()
                        ' Escape here goes back to the top list.
                        If (oSel2.escape) Then GoTo Pre_ultima
                        iResultTestamento = oSel2.iResult
                        sSelectedTestamento = oSel2.sResult

                        Dim sSelectedLibro As String
                        sSelectedLibro = ""
                        Dim oSel3 As New SelezionaStringaInLista
                        oSel3.sLabel = "Seleziona Libro:"
                        i = 0
                        Dim oArrayLocal1 As ArrayList
                        oArrayLocal1 = New ArrayList
                        ' Any testament name other than exactly "Antico Testamento" selects the
                        ' New Testament groups.
                        If (sSelectedTestamento = "Antico Testamento") Then
                            oArrayLocal1 = sLibriAnticoTestamento
                        Else
                            oArrayLocal1 = sLibriNuovoTestamento
                        End If

                        For Each o As Object In oArrayLocal1
                            ReDim Preserve oSel3.stringhe(i)
                            oSel3.stringhe(i) = o
                            i = i + 1
                        Next

                        Dim iResultLibro As Integer
                        iResultLibro = -1

                        ' Book-group level. oSel3 and iResultLibro are recreated each time a
                        ' testament is chosen, so a new testament starts with no group
                        ' preselected.
                        Do
                            If (iResultLibro <> -1) Then oSel3.iElemToSelect = iResultLibro

                            oSel3.ShowDialog()
                            ' Escape returns to the testament list with the previous testament
                            ' highlighted.
                            If (oSel3.escape) Then GoTo Pre_laterza
                            iResultLibro = oSel3.iResult
                            sSelectedLibro = oSel3.sResult


                            Dim sSelectedSottoLibro As String
                            sSelectedSottoLibro = ""
                            Dim oSel4 As New SelezionaStringaInLista
                            oSel4.sLabel = "Seleziona Sotto Libro:"
                            i = 0

                            Dim oArrayLocal As ArrayList
                            oArrayLocal = New ArrayList

                            ' Maps the group name to its list of books. A name with no case leaves
                            ' oArrayLocal as the empty ArrayList created just above, so the next
                            ' dialog gets no entries.
                            Select Case sSelectedLibro
                                Case "Pentateuco"
                                    oArrayLocal = sLibriAnticoTestamentoPentateuco
                                Case "Libri Storici"
                                    oArrayLocal = sLibriAnticoTestamentoLibriStorici
                                Case "Libri Profetici"
                                    oArrayLocal = sLibriAnticoTestamentoLibriProfetici
                                Case "Libri Poetici"
                                    oArrayLocal = sLibriAnticoTestamentoLibriPoetici
                                Case "Vangeli"
                                    oArrayLocal = sLibriNuovoTestamentoVangeli
                                Case "Atti degli apostoli"
                                    oArrayLocal = sLibriNuovoTestamentoAttiDegliApostoli
                                Case "Lettere di Paolo"
                                    oArrayLocal = sLibriNuovoTestamentoLettereDiPaolo
                                Case "Lettera agli ebrei"
                                    oArrayLocal = sLibriNuovoTestamentoLetteraAgliEbrei
                                Case "Lettera di Giacomo"
                                    oArrayLocal = sLibriNuovoTestamentoLetteraDiGiacomo
                                Case "Lettere di Pietro"
                                    oArrayLocal = sLibriNuovoTestamentoLettereDiPietro
                                Case "Lettere di Giovanni"
                                    oArrayLocal = sLibriNuovoTestamentoLettereDiGiovanni
                                Case "Lettera di Giuda"
                                    oArrayLocal = sLibriNuovoTestamentoLetteraDiGiuda
                                Case "Apocalisse"
                                    oArrayLocal = sLibriNuovoTestamentoApocalisse
                            End Select



                            For Each o As Object In oArrayLocal
                                ReDim Preserve oSel4.stringhe(i)
                                oSel4.stringhe(i) = o
                                i = i + 1
                            Next

                            Dim iResult3 As Integer
                            iResult3 = -1

                            ' Book level. The chosen book title selects the chapter collection
                            ' below.
                            Do
                                If (iResult3 <> -1) Then oSel4.iElemToSelect = iResult3

                                oSel4.ShowDialog()
                                ' Escape goes back to the group list.
                                If (oSel4.escape) Then GoTo Pre_seconda
                                iResult3 = oSel4.iResult
                                sSelectedSottoLibro = oSel4.sResult


                                Dim oSel9 As New SelezionaStringaInLista
                                oSel9.sLabel = "Seleziona Capitolo:"


                                Dim oArrayLocal2 As ArrayList
                                oArrayLocal2 = New ArrayList

                                ' Maps each book title to the ArrayList holding its chapter texts.
                                ' Groups that hold a single book use a title ending in " -
                                ' Capitoli", which keeps it distinct from the group name used one
                                ' level up. An unmatched title leaves oArrayLocal2 empty, so the
                                ' chapter list has no labels.
                                Select Case sSelectedSottoLibro

                                    Case "Genesi"
                                        oArrayLocal2 = sLibriAnticoTestamentoPentateucoGenesi
                                    Case "Esodo"
                                        oArrayLocal2 = sLibriAnticoTestamentoPentateucoEsodo
                                    Case "Levitico"
                                        oArrayLocal2 = sLibriAnticoTestamentoPentateucoLevitico
                                    Case "Numeri"
                                        oArrayLocal2 = sLibriAnticoTestamentoPentateucoNumeri
                                    Case "Deuteronomio"
                                        oArrayLocal2 = sLibriAnticoTestamentoPentateucoDeuteronomio

                                    Case "Giosuè"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciGiosue
                                    Case "Giudici"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciGiudici
                                    Case "Ruth"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciRuth
                                    Case "Il primo libro di Samuele"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciSamuele1
                                    Case "Il secondo libro di Samuele"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciSamuele2
                                    Case "Il primo libro dei Re"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciRe1
                                    Case "Il secondo libro dei Re"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciRe2
                                    Case "Il primo libro delle Cronache"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciCronache1
                                    Case "Il secondo libro delle Cronache"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciCronache2
                                    Case "Esdra"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciEsdra
                                    Case "Neemia"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciNeemia
                                    Case "Tobia"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciTobia
                                    Case "Giuditta"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciGiuditta
                                    Case "Ester"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciEster
                                    Case "Il primo libro dei Maccabei"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciMaccabei1
                                    Case "Il secondo libro dei Maccabei"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriStoriciMaccabei2

                                    Case "Giobbe"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriPoeticiGiobbe
                                    Case "Salmi"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriPoeticiSalmi
                                    Case "Proverbi"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriPoeticiProverbi
                                    Case "Ecclesiaste o qoelet"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet
                                    Case "Cantico dei cantici"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriPoeticiCanticoDeiCantici
                                    Case "Sapienza"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriPoeticiSapienza
                                    Case "Siracide"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriPoeticiSiracide

                                    Case "Isaia"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiIsaia
                                    Case "Geremia"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiGeremia
                                    Case "Lamentazioni"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiLamentazioni
                                    Case "Baruc"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiBaruc
                                    Case "Ezechiele"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiEzechiele
                                    Case "Daniele"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiDaniele
                                    Case "Osea"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiOsea
                                    Case "Gioele"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiGioele
                                    Case "Amos"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiAmos
                                    Case "Abdia"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiAbdia
                                    Case "Giona"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiGiona
                                    Case "Michea"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiMichea
                                    Case "Nahum"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiNahum
                                    Case "Abacuc"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiAbacuc
                                    Case "Sofonia"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiSofonia
                                    Case "Aggeo"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiAggeo
                                    Case "Zaccaria"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiZaccaria
                                    Case "Malachia"
                                        oArrayLocal2 = sLibriAnticoTestamentoLibriProfeticiMalachia

                                    Case "Vangelo secondo Matteo"
                                        oArrayLocal2 = sLibriNuovoTestamentoVangeliVangeloSecondoMatteo
                                    Case "Vangelo secondo Marco"
                                        oArrayLocal2 = sLibriNuovoTestamentoVangeliVangeloSecondoMarco
                                    Case "Vangelo secondo Luca"
                                        oArrayLocal2 = sLibriNuovoTestamentoVangeliVangeloSecondoLuca
                                    Case "Vangelo secondo Giovanni"
                                        oArrayLocal2 = sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni

                                    Case "Atti degli apostoli - Capitoli"
                                        oArrayLocal2 = sLibriNuovoTestamentoAttiDegliApostoliCapitoli

                                    Case "Lettera ai romani"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani
                                    Case "Prima lettera ai Corinzi"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1
                                    Case "Seconda lettera ai Corinzi"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2
                                    Case "Lettera ai galati"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPaoloLetteraAiGalati
                                    Case "Lettera agli efesini"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPaoloLetteraAgliEfesini
                                    Case "Lettera ai filippesi"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPaoloLetteraAiFilippesi
                                    Case "Lettera ai colossesi"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPaoloLetteraAiColossesi
                                    Case "Prima lettera ai Tessalonicesi"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi1
                                    Case "Seconda lettera ai Tessalonicesi"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi2
                                    Case "Prima lettera a Timoteo"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo1
                                    Case "Seconda lettera a Timoteo"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo2
                                    Case "Lettera a Tito"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPaoloLetteraATito
                                    Case "Lettera a Filemone"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPaoloLetteraAFilemone

                                    Case "Lettera agli ebrei - Capitoli"
                                        oArrayLocal2 = sLibriNuovoTestamentoLetteraAgliEbreiCapitoli

                                    Case "Lettera di Giacomo - Capitoli"
                                        oArrayLocal2 = sLibriNuovoTestamentoLetteraDiGiacomoCapitoli

                                    Case "Prima lettera di Pietro"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro1
                                    Case "Seconda lettera di Pietro"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro2

                                    Case "Prima lettera di Giovanni"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni1
                                    Case "Seconda lettera di Giovanni"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni2
                                    Case "Terza lettera di Giovanni"
                                        oArrayLocal2 = sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni3

                                    Case "Lettera di Giuda - Capitoli"
                                        oArrayLocal2 = sLibriNuovoTestamentoLetteraDiGiudaCapitoli

                                    Case "Apocalisse - Capitoli"
                                        oArrayLocal2 = sLibriNuovoTestamentoApocalisseCapitoli


                                End Select


                                ' The chapter list is generated rather than copied, with one label
                                ' per element of the collection, so list index k stands for
                                ' element k. For example, a collection of 50 elements yields
                                ' "Capitolo 1" to "Capitolo 50", and picking "Capitolo 3" gives
                                ' iResult2 = 2.
                                For i = 0 To oArrayLocal2.Count - 1
                                    ReDim Preserve oSel9.stringhe(i)
                                    oSel9.stringhe(i) = "Capitolo " & (i + 1)
                                Next

                                Dim iResult2 As Integer
                                iResult2 = -1

                                Do
                                    If (iResult2 <> -1) Then oSel9.iElemToSelect = iResult2

                                    oSel9.ShowDialog()
                                    ' Escape jumps to Pre_terza, leaving the chapter loop and
                                    ' reopening the book list.
                                    If (oSel9.escape) Then GoTo Pre_terza
                                    iResult2 = oSel9.iResult
                                    Dim sRes As String
                                    sRes = oSel9.sResult

                                    Dim SelectedString As String
                                    ' The text is fetched by index rather than from the returned
                                    ' label. This relies on the dialog's index following the order
                                    ' of the labels built above.
                                    SelectedString = CType(oArrayLocal2(iResult2), String)
                                    ' Turns inline markers into numbered lines: each "[n]" for n
                                    ' from 0 to 200 becomes a line break followed by "n.". For
                                    ' example, "[1]Testo[2]Altro" becomes CRLF "1.Testo" CRLF
                                    ' "2.Altro". Markers above 200 stay as they are, and "[1]"
                                    ' does not match inside "[12]" because the bracket must close
                                    ' right after the digit.
                                    For i = 0 To 200
                                        Dim srep1 As String = "[" & i & "]"
                                        Dim srep2 As String = vbCrLf & i & "."
                                        SelectedString = SelectedString.Replace(srep1, srep2)
                                    Next
                                    ' Hands the prepared text to the reading window.
                                    ' bLetturaAutomatica takes the value of gbAutoReadMode.
                                    Dim oForm As New VisualizzaTesto
                                    oForm.sTestoDaVisualizzare = SelectedString
                                    oForm.bLetturaAutomatica = gbAutoReadMode

                                    ' The reader is disposed as soon as ShowDialog returns. The
                                    ' loop then reopens the chapter list on the chapter just read.
                                    oForm.ShowDialog()
                                    oForm.Dispose()


                                Loop

' Target of escape from the chapter list. Falling through to the Loop below repeats the book
' level.
Pre_terza:

                            Loop

' Target of escape from the book list. Falling through repeats the group level.
Pre_seconda:

                        Loop
' Target of escape from the group list. Falling through repeats the testament level.
Pre_laterza:


                    Loop
            End Select
            ' Reached only when the top selection matches neither case, since both cases leave by
            ' GoTo. It ends the outer loop and so the method.
            Exit Do

' Word search. It is entered only through the GoTo in the "Ricerca Parola" case, because the Exit
' Do above keeps normal flow from falling into it.
RicercaParola:
            Dim oMsg As New Messaggio
            Dim oRic As WinlucyRichiediStringa
            ' The prompt dialog and the result list are created once and reused on every retry of
            ' the loop below.
            oRic = New WinlucyRichiediStringa("Parola da cercare:", "")
            oRic.Text = "La Sacra Bibbia - Ricerca parola"
            Dim oSel8 As ArrayList
            oSel8 = New ArrayList

            ' Repeats the prompt after an empty entry or a search with no matches.
            Do
                Dim sVal As String

                oRic.ShowDialog()

                ' Cancel returns to the top-level list through Pre_ultima.
                If (oRic.DialogResult = System.Windows.Forms.DialogResult.Cancel) Then
                    GoTo Pre_ultima
                End If

                sVal = oRic.Value

                ' An empty string is rejected with a message, and the prompt is shown again.
                If (sVal = "") Then
                    oMsg.sLabel = gsMsg_StringaVuotaNonValida
                    oMsg.ShowDialog()
                    Continue Do
                End If

                ' Sets a waiting message and pumps pending window messages with
                ' Application.DoEvents, so the message can be painted before the synchronous
                ' SearchWord call holds this thread.
                Me.WebText.Text = "Ricerca in corso, attendere..."
                UpdateFirstRowOnBS()
                Application.DoEvents()

                ' Empties the previous result before the variable is replaced by the new search
                ' result.
                If Not (oSel8 Is Nothing) Then
                    oSel8.Clear()
                End If

                oSel8 = SearchWord(sVal)

                ' A Nothing result from SearchWord ends the method.
                If (oSel8 Is Nothing) Then
                    Exit Sub
                End If

                Dim oSel6 As New SelezionaStringaInLista

                ' With no matches the user is told so, and the same prompt is shown again.
                If (oSel8.Count = 0) Then
                    oMsg.sLabel = "Nessuna corrispondenza trovata! Premi invio."
                    oMsg.ShowDialog()
                    Continue Do
                End If

                ' The count is followed by the singular or the plural message: for example, 1 is
                ' followed by gsMsg_spazioTrovato and 7 by gsMsg_spazioTrovati.
                If (oSel8.Count = 1) Then
                    oSel6.sLabel = oSel8.Count & gsMsg_spazioTrovato
                Else
                    oSel6.sLabel = oSel8.Count & gsMsg_spazioTrovati
                End If
                Exit Sub

            Loop
' Target of Cancel in the search and of escape from the testament list. The outer Loop follows and
' reopens the top list with the last choice preselected.
Pre_ultima:
        Loop

    End Sub


#End Region

End Class
