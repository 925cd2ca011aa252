' Runs an accessible memory game in which the player finds pairs of animal cards: the board is
' shown on a braille display, menu items are spoken, and cards are heard as animal sounds. The
' menu list picks a level, the records view or exit. A level runs inside Gioca as a polling loop
' that pumps Windows messages, reads the card number left in TastoCRPremuto and checks it against
' a random layout from CreaLivelloCasuale. A one-second timer shares secondiRimanenti and gameOver
' with that loop to end the level on time. Best times per level are read from a binary file when
' the form loads and written back when it closes.
Imports WindowsApplication1.Common
Imports WindowsApplication1.MenuStrip
Imports WindowsApplication1.Braille
Imports WindowsApplication1.Speech
Imports System.IO

Public Class BrailleCardsGame
    Private statoForm As New FormState
    ''' <summary>
    ''' True until the first Activated event, so the item that Load has just announced is not read a
    ''' second time.
    ''' </summary>
    Private justLoaded As Boolean = True
    ''' <summary>
    ''' Number of levels. Menu indexes 0 to 13 start levels 1 to 14, index 14 opens the records and
    ''' index 15 exits.
    ''' </summary>
    Public NUMLIVELLI_TESSERE As Integer = 14
    ''' <summary>
    ''' Best completion time in seconds per level, with level n at index n - 1. A value of 0 means
    ''' no record yet.
    ''' </summary>
    Dim records(NUMLIVELLI_TESSERE) As Integer
    ''' <summary>
    ''' Card contents of the running level, one animal name per slot. An empty string marks a slot
    ''' whose pair was already found.
    ''' </summary>
    Dim arrayLivelloCorrente() As String = Nothing
    ''' <summary>
    ''' Time limit in seconds for level n at index n - 1, which works out to 10 * n + 10: level 3
    ''' allows 40 seconds.
    ''' </summary>
    Dim tempiMaxLivelli() As Integer = {20, 30, 40, 50, 60, 70, 80, 90, 100, 110, 120, 130, 140, 150}
    ''' <summary>
    ''' Counts down from the level limit on each tick, while contaTempoTrascorso counts up. Gioca
    ''' resets both.
    ''' </summary>
    Dim secondiRimanenti As Integer = 0
    Dim contaTempoTrascorso As Integer = 0
    ''' <summary>
    ''' Either flag stops Gioca's loop: the timer sets gameOver at zero, and Escape sets
    ''' fineLivello.
    ''' </summary>
    Dim gameOver As Boolean = False
    Dim fineLivello As Boolean = False
    ''' <summary>
    ''' Animal names of the first and second card picked. An empty primaScelta means the next press
    ''' picks a first card.
    ''' </summary>
    Dim primaScelta As String = ""
    Dim secondaScelta As String = ""
    ''' <summary>
    ''' Zero-based slots of the two picks, compared so that the same card pressed twice cannot count
    ''' as a pair.
    ''' </summary>
    Dim indPrima As Integer = 0
    Dim indSeconda As Integer = 0
    Dim numCaselleLivelloCorrente As Integer = 0
    Dim nLivelloCorrente As Integer = 1
    ''' <summary>
    ''' Cards still on the board. The level is won when this reaches 0.
    ''' </summary>
    Dim tessereRimanenti As Integer
    ''' <summary>
    ''' Elapsed seconds captured at the second pick, reported as the finishing time and compared
    ''' with the record.
    ''' </summary>
    Dim tempoTMP As Integer
    ''' <summary>
    ''' True while a level runs. Menu speech and every key but Escape are ignored meanwhile.
    ''' </summary>
    Dim playing As Boolean = False
    ''' <summary>
    ''' Set in PreviewKeyDown when Down or Up is pressed on the last or first item, and consumed in
    ''' KeyUp to wrap the selection.
    ''' </summary>
    Dim ultimoElementoList1 As Boolean = False
    Dim primoElementoList1 As Boolean = False

    Private Sub BrailleCardsGame_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'legge i records
        LoadRecords()

        'visualizza la listbox del menu
        ListBox1.Focus()
        ' Assumes the list holds at least one item. Selecting item 0 changes the index and so also
        ' raises SelectedIndexChanged.
        ListBox1.SetSelected(0, True)
        Dim s As String = ListBox1.SelectedItem.ToString
        BrailleOutString(s, Len(s), False, 0, -1, -1)
        SayString(s, 1)

        'Coloro il suo sfondo
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        ListBox1.ForeColor = giColoreTesto
        ListBox1.BackColor = giColoreSfondo

    End Sub
    ''' <summary>
    ''' Saving here keeps any record set during the session, including when Escape closes the form
    ''' from inside a level.
    ''' </summary>
    Private Sub BrailleCardsGame_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        'Salva i records prima dell'uscita
        SaveRecords()
    End Sub
    ''' <summary>
    ''' Reads NUMLIVELLI_TESSERE Int32 values in level order. A missing file leaves every record at
    ''' 0. A short or unreadable file raises inside the Try, where the error is swallowed, and the
    ''' values read before the failure are kept.
    ''' </summary>
    Private Sub LoadRecords()
        'Carica i records
        Try
            If Not File.Exists(NOMEFILE_RECORDS_TESSERE_BRAILLE) Then
                Return
            End If

            Using oFilestream As New FileStream(NOMEFILE_RECORDS_TESSERE_BRAILLE, FileMode.Open, FileAccess.Read)
            Using oBinaryfile As New BinaryReader(oFilestream)

            Dim oData3 As Integer
            Dim i As Integer
            'legge i records
            For i = 0 To NUMLIVELLI_TESSERE - 1
                'legge il record i-esimo
                oData3 = oBinaryfile.ReadInt32
                'lo memorizza in array
                records(i) = oData3
            Next i
            oBinaryfile.Close()
            End Using
            End Using
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Replaces the file with 14 Int32 values, level 1 first, in the layout LoadRecords reads. The
    ''' old file is deleted first because FileMode.CreateNew fails if the file exists. Any I/O error
    ''' is swallowed, so a failed save goes unreported.
    ''' </summary>
    Private Sub SaveRecords()
        'Salva i records
        Try
            'cancella eventuale file esistente
            If System.IO.File.Exists(NOMEFILE_RECORDS_TESSERE_BRAILLE) Then
                File.Delete(NOMEFILE_RECORDS_TESSERE_BRAILLE)
            End If

            'crea il file nuovo
            Using oFilestream As New FileStream(NOMEFILE_RECORDS_TESSERE_BRAILLE, FileMode.CreateNew, FileAccess.ReadWrite)
            Using oBinaryfile As New BinaryWriter(oFilestream)

            'salva i records
            Dim i As Integer
            For i = 0 To NUMLIVELLI_TESSERE - 1
                oBinaryfile.Write(records(i))
            Next i
            oBinaryfile.Close()
            End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Announces each newly selected menu item in speech and braille, but only outside a level.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        'Gestisce la listbox principale GUI
        If playing = False Then
            Dim s As String = ListBox1.SelectedItem.ToString
            WriteStringToZoom(s)
            SayString(s, 1)
            BrailleOutString(s, Len(s), False, 0, -1, -1)
        End If
    End Sub
    Private Sub ListBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ListBox1.KeyPress
        Dim indice As Integer
        ' During a level only Escape is taken: it ends the level's loop and closes the game.
        If playing AndAlso e.KeyChar <> ChrW(Keys.Escape) Then Return
        ' Enter on indexes 0 to 13 starts level index + 1. The call to Gioca does not return until
        ' that level ends.
        If e.KeyChar = ChrW(Keys.Enter) Then
            'pressione del return
            indice = ListBox1.SelectedIndex
            If indice = NUMLIVELLI_TESSERE Then
                'records
                Dim dlg As New SelezionaStringaInLista
                dlg.sLabel = gsMsg_RecordsSpazio
                ' Only levels with a nonzero record add a line. ReDim Preserve grows stringhe up
                ' to index i, so levels without a record add no text.
                For i = 0 To NUMLIVELLI_TESSERE - 1
                    If records(i) <> 0 Then
                        ReDim Preserve dlg.stringhe(i)
                        dlg.stringhe(i) = gsMsg_LivelloSpazio & i + 1 & gsMsg_SpazioRecord & records(i) & gsMsg_Secondi
                    End If
                Next i
                dlg.ShowDialog()
            ElseIf indice = NUMLIVELLI_TESSERE + 1 Then
                'esci
                Me.Close()
                Return
            Else
                contaTempoTrascorso = 0
                'parte il gioco, il livello di Gioca() e' 1..numero
                Gioca(indice + 1)
            End If
        ElseIf e.KeyChar = ChrW(Keys.Escape) Then
            'pressione dell'escape
            StopTimer()
            ' Setting fineLivello makes a running Gioca loop exit. Closing the form then triggers
            ' the save in FormClosing.
            fineLivello = True
            Me.Close()
            Return
        End If
    End Sub
    ''' <summary>
    ''' Gioca overwrites nLivelloCorrente with its own argument when a level starts.
    ''' </summary>
    Sub SetLevel(n As Integer)
        'Imposta il livello corrente da 1 a 14
        nLivelloCorrente = n
    End Sub
    ''' <summary>
    ''' Builds the layout for level nLivello with 2n + 2 slots holding the first n + 1 names of
    ''' animali, each placed twice in random empty slots. Slots are drawn at random until an empty
    ''' one turns up, so animali must hold at least n + 1 names. For level 1, two animals A and B
    ''' fill four slots, for example B, A, A, B.
    ''' </summary>
    Public Function CreaLivelloCasuale(nLivello As Integer) As String()
        'crea un livello casuale con gli animali nelle caselle
        Dim sLivello() As String = Nothing
        ' The array gets upper bound 2n + 2, but only indexes 0 to 2n + 1 are cleared, filled and
        ' displayed.
        ReDim Preserve sLivello(nLivello * 2 + 2)

        For i = 0 To nLivello * 2 + 1
            sLivello(i) = "" 'casella vuota
        Next

        Dim bFINITO As Boolean = False
        Dim r As New Random
        ' CInt of (2n + 2) / 2 is exactly n + 1 pairs.
        Dim nAnimali As Integer = CInt((nLivello * 2 + 2) / 2)
        Dim j As Integer = 0
        While Not bFINITO
            Dim animaleCorrente As String = animali(j)
            For i = 0 To 1
                Dim b As Boolean = False
                While Not b
                    Dim casuale As Integer
                    ' Random.Next excludes its upper bound, so casuale runs from 0 to 2n + 1.
                    casuale = r.Next(0, nLivello * 2 + 2)
                    If casuale >= 0 And casuale < nLivello * 2 + 2 Then
                        If sLivello(casuale) = "" Then
                            b = True
                            'trovata casella libera che puo andare bene
                            sLivello(casuale) = animaleCorrente
                        End If
                    End If
                End While
            Next

            j += 1
            If j = nAnimali Then
                bFINITO = True
            End If
        End While
        Return sLivello
    End Function
    Sub StartTimer()
        'fa partire il timer
        With Timer1
            .Interval = 1000 'un secondo
            .Start()
            .Enabled = True
        End With
    End Sub
    Sub StopTimer()
        'ferma il timer
        With Timer1
            .Stop()
            .Enabled = False
        End With
    End Sub
    ''' <summary>
    ''' Runs every second on the UI thread while Gioca pumps messages with DoEvents. It plays the
    ''' metronome when 5 down to 1 seconds remain, and at 0 it sets gameOver, which Gioca's loop
    ''' checks on its next pass. The metronome plays with WaitToComplete, so each tick blocks until
    ''' the sound ends.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        contaTempoTrascorso += 1
        secondiRimanenti -= 1
        'suono metronomo negli ultimi 5 secondi
        If secondiRimanenti <= 5 And secondiRimanenti > 0 Then
            RiproduciSuono("metronomo")
        End If

        'occorrenza della fine del tempo
        If secondiRimanenti = 0 Then
            gameOver = True
        End If
    End Sub
    ''' <summary>
    ''' Runs level n, from 1 to 14, to completion before returning. It shows a hint, resets all
    ''' per-level state, builds and displays the board, starts the timer, and loops until every pair
    ''' is found, time runs out or Escape sets fineLivello. Escape in the hint dialog returns
    ''' without starting.
    ''' </summary>
    Sub Gioca(n As Integer)
        'n e' il numero dell'elemento selezionato (1..)
        playing = True

        Dim msg As New Messaggio

        'suggerimento
        msg.sLabel = gsMsg_SuggTessereBraille
        msg.ShowDialog()
        If msg.escape = True Then
            playing = False
            Return
        End If
        primaScelta = ""
        secondaScelta = ""
        indPrima = 0
        indSeconda = 0
        nLivelloCorrente = n
        ' For level 3 this gives 8 cards, 4 pairs and 40 seconds from tempiMaxLivelli(2).
        numCaselleLivelloCorrente = nLivelloCorrente * 2 + 2
        tessereRimanenti = numCaselleLivelloCorrente
        secondiRimanenti = tempiMaxLivelli(nLivelloCorrente - 1) 'parte il tempo
        contaTempoTrascorso = 0
        gameOver = False
        fineLivello = False

        'crea il livello corrente
        arrayLivelloCorrente = CreaLivelloCasuale(n)

        'visualizza il livello corrente
        VisualizzaLivelloInBraille(n, arrayLivelloCorrente, "")

        'parte il tempo
        StartTimer()

        'azzera campo tastiera
        TastoCRPremuto = -1

        'entra nel loop del gioco, primaScelta e secondaScelta sono i contenuti delle tessere scelte
        While gameOver = False And fineLivello = False
            ' DoEvents lets timer ticks and key events run. Without it the loop would freeze the
            ' form and the timer.
            Application.DoEvents()
            ' TastoCRPremuto holds a 1-based card number. Values outside 1 to the card count, and
            ' presses on slots already cleared, are ignored.
            If TastoCRPremuto > 0 And TastoCRPremuto <= numCaselleLivelloCorrente Then
                'controlla se non vuota
                If arrayLivelloCorrente(TastoCRPremuto - 1) <> "" Then
                    'puo andare se non vuota
                    If primaScelta = "" Then
                        'prendo la prima scelta
                        primaScelta = arrayLivelloCorrente(TastoCRPremuto - 1)
                        'visualizza la prima scelta
                        VisualizzaLivelloInBraille(nLivelloCorrente, arrayLivelloCorrente, primaScelta)
                        ' Plays the first card's animal sound.
                        RiproduciSuono(arrayLivelloCorrente(TastoCRPremuto - 1))
                        'memorizzo indice anche per il confronto posizionale
                        indPrima = TastoCRPremuto - 1

                    Else
                        'prendo la seconda scelta
                        tempoTMP = contaTempoTrascorso
                        'memorizzo indice anche per il confronto posizionale
                        secondaScelta = arrayLivelloCorrente(TastoCRPremuto - 1)
                        indSeconda = TastoCRPremuto - 1


                        'controllo prima - seconda scelta, non dovrebbero essere uguali ne' posizionalmente ne' come contenuto
                        If (indPrima <> indSeconda) And (primaScelta = secondaScelta) Then
                            'match trovato
                            'annullo caselle trovate e tessere rimanenti  
                            tessereRimanenti -= 2
                            ' Cleared slots are ignored by later presses and show as spaces on the
                            ' display.
                            arrayLivelloCorrente(indPrima) = ""
                            arrayLivelloCorrente(indSeconda) = ""

                            ' The board is not redrawn after the last pair, because the end dialog
                            ' follows instead.
                            If tessereRimanenti > 0 Then
                                'visualizza il nuovo stato del livello
                                VisualizzaLivelloInBraille(nLivelloCorrente, arrayLivelloCorrente, "")
                            End If

                            'azzero prima - seconda scelta
                            primaScelta = ""
                            secondaScelta = ""
                            indPrima = 0
                            indSeconda = 0


                            'controlla eventuale fine livello
                            If tessereRimanenti = 0 Then
                                'fine livello 
                                playing = False
                                ' Stopping the timer before the modal dialogs keeps further ticks
                                ' from setting gameOver.
                                StopTimer()
                                Dim msgInforecord As New Messaggio
                                'msg fine livello
                                msgInforecord.sLabel = gsMsg_FineLivello & nLivelloCorrente & gsMsg_SpazioTempo & tempoTMP & gsMsg_Secondi
                                msgInforecord.ShowDialog()

                                'controlla se record migliorato
                                If (tempoTMP <= tempiMaxLivelli(nLivelloCorrente - 1)) AndAlso ((tempoTMP < records(nLivelloCorrente - 1)) Or records(nLivelloCorrente - 1) = 0) Then
                                    records(nLivelloCorrente - 1) = tempoTMP
                                    ' Reuses the hint dialog object to show the new record.
                                    msg.sLabel = gsMsg_NuovoRecordLivello & nLivelloCorrente & gsMsg_SpazioTempo & tempoTMP & gsMsg_Secondi
                                    msg.ShowDialog()
                                End If
                                'termina messaggio 
                                playing = False
                                Exit Sub
                            End If

                            ' The applause plays to completion before the loop resumes.
                            RiproduciSuono("claps")
                            Application.DoEvents()
                        Else
                            'non sono uguali scendo col prossimo click come prima scelta
                            VisualizzaLivelloInBraille(nLivelloCorrente, arrayLivelloCorrente, secondaScelta)
                            ' Plays the second card's sound, and the choices are then cleared so
                            ' the next press starts a new pair. Pressing the first card again also
                            ' lands here, since its index matches indPrima.
                            RiproduciSuono(arrayLivelloCorrente(TastoCRPremuto - 1))
                            'azzero prima - seconda scelta
                            primaScelta = ""
                            secondaScelta = ""
                            indPrima = 0
                            indSeconda = 0
                        End If

                    End If
                End If
            End If
            ' Reset after every pass so each press is handled in one pass only.
            TastoCRPremuto = -1
        End While
        'qui sono fuori dal ciclo di gioco
        'tempo scaduto
        If gameOver = True Then
            'fine tempo senza scegliere tutte le tessere
            msg.sLabel = gsMsg_GameOverTempo & tempiMaxLivelli(nLivelloCorrente - 1) & gsMsg_Secondi
            ' Time ran out: the dialog shows the level limit, the timer is stopped and no record
            ' is checked.
            msg.ShowDialog()
            StopTimer()
            playing = False
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Plays the sound named sNomeSuono with WaitToComplete, blocking the caller until it ends.
    ''' Names that match no case play nothing.
    ''' </summary>
    Private Sub RiproduciSuono(sNomeSuono As String)
        'riproduce i suoni, uno per ciasciuna casella
        Select Case sNomeSuono
            Case "claps"
                My.Computer.Audio.Play(My.Resources.claps, AudioPlayMode.WaitToComplete)
            Case "metronomo"
                My.Computer.Audio.Play(My.Resources.Metronomo, AudioPlayMode.WaitToComplete)
                'Animali
            Case gs_AnimaliCane
                My.Computer.Audio.Play(My.Resources.Cane, AudioPlayMode.WaitToComplete)
            Case gs_AnimaliGatto
                My.Computer.Audio.Play(My.Resources.Gatto, AudioPlayMode.WaitToComplete)
            Case gs_AnimaliCavallo
                My.Computer.Audio.Play(My.Resources.Cavallo, AudioPlayMode.WaitToComplete)
            Case gs_AnimaliGrillo
                My.Computer.Audio.Play(My.Resources.Grillo, AudioPlayMode.WaitToComplete)
            Case gs_AnimaliMaiale
                My.Computer.Audio.Play(My.Resources.Maiale, AudioPlayMode.WaitToComplete)
            Case gs_AnimaliMucca
                My.Computer.Audio.Play(My.Resources.Mucca, AudioPlayMode.WaitToComplete)
            Case gs_AnimaliGallo
                My.Computer.Audio.Play(My.Resources.Gallo, AudioPlayMode.WaitToComplete)
            Case gs_AnimaliCorvo
                My.Computer.Audio.Play(My.Resources.Corvo, AudioPlayMode.WaitToComplete)
            Case gs_AnimaliGabbiano
                My.Computer.Audio.Play(My.Resources.Gabbiano, AudioPlayMode.WaitToComplete)
            Case gs_AnimaliGufo
                My.Computer.Audio.Play(My.Resources.Gufo, AudioPlayMode.WaitToComplete)
            Case gs_AnimaliLupo
                My.Computer.Audio.Play(My.Resources.Lupo, AudioPlayMode.WaitToComplete)
            Case gs_AnimaliTigre
                My.Computer.Audio.Play(My.Resources.Tigre, AudioPlayMode.WaitToComplete)
            Case gs_AnimaliScimpanze
                My.Computer.Audio.Play(My.Resources.Scimpanze, AudioPlayMode.WaitToComplete)
            Case gs_AnimaliAquila
                My.Computer.Audio.Play(My.Resources.Aquila, AudioPlayMode.WaitToComplete)
            Case gs_AnimaliDino
                My.Computer.Audio.Play(My.Resources.Dino, AudioPlayMode.WaitToComplete)
        End Select
    End Sub
    ''' <summary>
    ''' Sends the board to the braille display as one character per slot: % for a card still in play
    ''' and a space for a cleared one. A space and descrizione follow when descrizione is not empty.
    ''' Level 1 with slots 0 and 3 cleared and descrizione X gives " %%  X".
    ''' </summary>
    Sub VisualizzaLivelloInBraille(nlivello As Integer, livello() As String, descrizione As String)
        Dim s As String = ""
        For i = 0 To nlivello * 2 + 1
            If livello(i) <> "" Then
                s &= "%"
            Else
                s &= " "
            End If
        Next
        If descrizione <> "" Then
            s &= " " & descrizione
        End If
        BrailleOutString(s, Len(s), False, 0, -1, -1)
    End Sub
    ''' <summary>
    ''' keyData And Keys.Alt is nonzero for any key combined with Alt, so every such combination is
    ''' marked handled and goes no further, which keeps Windows from playing its alert sound.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        'per azzerare l'alert sonoro dell'alt+qualcosa, del tipo alt+numero carattere e altri stranissimi alert
        If keyData And Keys.Alt Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    Private Sub WriteStringToZoom(s As String)

    End Sub

    ''' <summary>
    ''' The first activation is skipped because Load has just announced the selection. Later
    ''' activations re-read the selected item of the focused list, but not during a level.
    ''' </summary>
    Private Sub BrailleCardsGame_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        If justLoaded Then
            'Non rileggo nulla se la finestra è appena partita
            justLoaded = False
        Else
            'Leggo l'item selezionato della listbox principale GUI
            If playing = False Then
                Dim s As String = ""
                If Not ListBox1 Is Nothing Then
                    If ListBox1.Focused = True Then
                        If Not ListBox1.SelectedItem Is Nothing Then
                            s = ListBox1.SelectedItem.ToString
                            If s <> "" Then
                                SayString(s, 1)
                                BrailleOutString(s, Len(s), False, 0, -1, -1)
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Completes the ring navigation begun in PreviewKeyDown: Up on the first item jumps to the
    ''' last, and Down on the last item jumps to the first. The flags are needed because by KeyUp
    ''' the list has already handled the key, and the index alone cannot show that it was at an end.
    ''' </summary>
    Private Sub ListBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles ListBox1.KeyUp
        If Not ListBox1 Is Nothing Then
            If ListBox1.Items.Count > 0 Then
                Select Case e.KeyCode
                    Case Keys.Up
                        If primoElementoList1 Then
                            primoElementoList1 = False
                            'Dal primo elemento passo all'ultimo perchè c'è riavvolgimento ad anello della lista
                            ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                        End If
                    Case Keys.Down
                        If ultimoElementoList1 Then
                            ultimoElementoList1 = False
                            'Dall'ultimo elemento della lista passo al primo perchè c'è riavvolgimento ad anello
                            ListBox1.SetSelected(0, True)
                        End If
                End Select
            End If
        End If


    End Sub

    ''' <summary>
    ''' Records whether the selection sat at an end before the list handles Up or Down, which KeyUp
    ''' then uses.
    ''' </summary>
    Private Sub ListBox1_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles ListBox1.PreviewKeyDown
        If Not ListBox1 Is Nothing Then
            If ListBox1.Items.Count > 0 Then
                Select Case e.KeyCode
                    Case Keys.Up
                        If ListBox1.SelectedIndex = 0 Then
                            primoElementoList1 = True
                        End If
                    Case Keys.Down
                        If ListBox1.SelectedIndex = ListBox1.Items.Count - 1 Then
                            ultimoElementoList1 = True
                        End If
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Maximizes the form through FormState when bFullScreen is set.
    ''' </summary>
    Private Sub BrailleCardsGame_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If bFullScreen = True Then
            statoForm.Maximize(Me)
        End If
    End Sub
End Class
