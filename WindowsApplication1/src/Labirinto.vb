' Runs a text-driven maze adventure on a 10x10 grid of single-letter cells, played through modal
' dialogs and sound effects. When the form is shown, Labirinto_Shown displays the help text and a
' Gioca/Esci menu; choosing Gioca enters Gioca, which repeats whole games until the player
' declines another. Each game starts with InitMappa10x10 resetting the grid, the text pools, the
' lives and the inventory, then GetPosizionePartenza locates the start cell. Inside a game, an
' outer loop reacts to the letter of the current cell and an inner loop reads typed commands until
' the player moves, wins, quits or runs out of lives.
Imports System.Math
Imports WindowsApplication1.Winlucy.Dialogs

Public Class Labirinto
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' A single Random instance is shared by GetRandom and GetRandomPari, so every draw in the
    ''' session comes from one sequence.
    ''' </summary>
    Private Generator As New System.Random()
    'variabili locali
    Private nVite As Integer = 3


    ''' <summary>
    ''' Becomes True only when the door is opened with the key; it ends the game loop and selects
    ''' the applause sound at the end of the game.
    ''' </summary>
    Private bTrovataUscita As Boolean = False

    Private indovinelli As ArrayList
    ''' <summary>
    ''' Story texts shown on H cells, filled from a resource by InitMappa10x10.
    ''' </summary>
    Private storie As ArrayList
    Private personaggi As ArrayList

    ''' <summary>
    ''' Current row index into map10x10 (first dimension); nord and sud change it.
    ''' </summary>
    Private posizioneAttualeX As Integer
    ''' <summary>
    ''' Current column index (second dimension); ovest and est change it.
    ''' </summary>
    Private posizioneAttualeY As Integer

    'strutture
    Private oggettiProtagonista As ArrayList

    '
    'funzione che ritorna valore random (int)
    '
    Private Function GetRandom(ByVal Min As Integer, ByVal Max As Integer) As Integer
        ' Random.Next excludes its upper bound, so passing Max + 1 makes both ends inclusive:
        ' GetRandom(0, 3) can return 0, 1, 2 or 3.
        If (True) Then
            Randomize()
            ' generate a random integer between Min and Max '
            Return Generator.Next(Min, Max + 1)
        End If
    End Function
    '
    'funzione che ritorna valore random pari (int)
    '
    Private Function GetRandomPari(ByVal Min As Integer, ByVal Max As Integer) As Integer
        If (True) Then
            Randomize()
            Dim iValoreDispari As Integer
            Dim iValorePari As Integer
            ' Draws an inclusive value in Min..Max and rounds odd results up by one. With the
            ' guard's call GetRandomPari(14, 48), a draw of 14 stays 14, 27 becomes 28 and 47
            ' becomes 48, so that call always yields an even number from 14 to 48, and 14 is half
            ' as likely as each other even value.
            iValoreDispari = Generator.Next(Min, Max + 1)

            If iValoreDispari Mod 2 = 0 Then
                GetRandomPari = iValoreDispari
            Else
                iValorePari = iValoreDispari + 1
                GetRandomPari = iValorePari
            End If
            Return GetRandomPari
        End If
    End Function


    'estrazione random di un indovinello
    Private Function GetIndovinelloRandom() As String
        'estrazione random tra gli indovinelli
        Dim iRandom As Integer
        ' The range 0 to Count - 1 covers every entry; the returned string still holds the
        ' question:answer pair, which the caller splits.
        iRandom = GetRandom(0, indovinelli.Count - 1)
        Return indovinelli.Item(iRandom)
    End Function

    'estrazione random di una storia
    Private Function GetStoriaRandom() As String
        'estrazione random tra le storie
        Dim iRandom As Integer
        ' After InitMappa10x10 storie holds one entry, so this index is 0.
        iRandom = GetRandom(0, storie.Count - 1)
        Return storie.Item(iRandom)
    End Function

    'estrazione random di un personaggio
    Private Function GetPersonaggioRandom() As String
        'estrazione random tra i personaggi
        Dim iRandom As Integer
        ' Returns one of the four names added by InitMappa10x10, each equally likely.
        iRandom = GetRandom(0, personaggi.Count - 1)
        Return personaggi.Item(iRandom)
    End Function

    ''' <summary>
    ''' Maze grid indexed (row, column). x marks a wall and 0 the start, a blank is open floor, and
    ''' every other letter triggers a branch in Gioca's Select Case.
    ''' </summary>
    Private map10x10 As String(,)

    ''' <summary>
    ''' Bounds used by GetPosizionePartenza and by the move checks; they must match the dimensions
    ''' of the literal assigned in InitMappa10x10.
    ''' </summary>
    Private Const map10x10Righe As Integer = 10
    Private Const map10x10Colonne As Integer = 10
    Private oggetti As String(,)


    ''' <summary>
    ''' Resets all per-game state, so Gioca calls it at the start of every game. Rebuilding the grid
    ''' from the literal restores cells that earlier play blanked, such as picked-up items, solved
    ''' riddles and the fed lion. It also refills the three text pools and resets lives, the win
    ''' flag and the inventory.
    ''' </summary>
    Private Sub InitMappa10x10()
        ' Row 4 holds the start 0 at column 4, the key C sits at row 5, column 2 and the door U at
        ' row 8, column 9. The outer ring is walls except the B at row 4 and the U at row 8, both
        ' in the last column.
        map10x10 = New String(,) {{"x", "x", "x", "x", "x", "x", "x", "x", "x", "x"}, {"x", "B", "K", " ", "I", "x", " ", "B", " ", "x"}, {"x", "x", " ", "x", "F", "M", "x", "x", "F", "x"}, {"x", " ", "I", "x", " ", "x", "O", "L", " ", "x"}, {"x", " ", "x", "x", "0", "x", " ", "x", "V", "B"}, {"x", "V", "C", "B", "x", "x", "H", "x", "I", "x"}, {"x", "I", "x", "x", "P", "x", " ", "x", " ", "x"}, {"x", " ", "W", " ", "T", "I", "V", "x", " ", "x"}, {"x", "x", "P", "x", "B", "x", "x", "x", "G", "U"}, {"x", "x", "x", "x", "x", "x", "x", "x", "x", "x"}}

        ' Each pool is created on first use and cleared on later games, so repeated games never
        ' accumulate duplicate entries.
        If personaggi Is Nothing Then
            personaggi = New ArrayList
        Else
            personaggi.Clear()
        End If
        personaggi.Add("un vecchietto")
        personaggi.Add("uno zombie")
        personaggi.Add("un fantasma")
        personaggi.Add("uno scheletro")

        If storie Is Nothing Then
            storie = New ArrayList
        Else
            storie.Clear()
        End If
        storie.Add(My.Resources.Labirinto___Storia_guardia_e_parola_dordine)

        If indovinelli Is Nothing Then
            indovinelli = New ArrayList
        Else
            indovinelli.Clear()
        End If
        ' Text after the colon is the expected answer; the question must not contain a colon
        ' itself, because the caller reads only the first two pieces of Split.
        indovinelli.Add("Più la pulisci e più diventa nera.:lavagna")
        indovinelli.Add("Ce l'hai sempre intorno ma non puoi toccarla.:ombra")
        indovinelli.Add("La getti quando ti serve e la riprendi quando non ti serve più.:ancora")
        indovinelli.Add("Può sorreggere pesi enormi ma non regge un sassolino.:mare")
        indovinelli.Add("Cosa fanno i 3 porcellini su un divano?:porci comodi")

        nVite = 3
        bTrovataUscita = False
        If oggettiProtagonista Is Nothing Then
            oggettiProtagonista = New ArrayList
        Else
            oggettiProtagonista.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Scans rows top to bottom and, within each row, columns left to right, and returns the first
    ''' cell equal to 0 through the ByRef arguments. If no start exists, both come back as -1, which
    ''' Gioca reports as a map error before leaving.
    ''' </summary>
    Private Sub GetPosizionePartenza(ByVal mappa As String(,), ByRef pX As Integer, ByRef pY As Integer)
        'scorre la tabella cercando la posizioni di inizio marcata con 0
        For x As Integer = 0 To map10x10Righe - 1
            For y As Integer = 0 To map10x10Colonne - 1
                If map10x10(x, y) = "0" Then
                    pX = x
                    pY = y
                    Exit Sub
                End If
            Next
        Next
        pX = -1
        pY = -1
    End Sub

    ''' <summary>
    ''' Runs the whole session. An outer Do repeats games, the While plays one game cell by cell,
    ''' and an inner Do reads commands. Exit While from any depth ends only the current game, after
    ''' which the end sound and the play-again question follow; Me.Close runs once the player
    ''' answers anything other than yes.
    ''' </summary>
    Private Sub Gioca()

        ' One SiNo instance serves both the retry questions and the final play-again question; the
        ' loop condition reads its last answer, which comes from the final prompt.
        Dim VuoiGiocareAncora As SiNo
        'Inizio partita
        Do
            VuoiGiocareAncora = New SiNo
            ' Must run before GetPosizionePartenza, because the grid is rebuilt here.
            InitMappa10x10()
            'imposta la posizione nella matrice
            GetPosizionePartenza(map10x10, posizioneAttualeX, posizioneAttualeY)

            ' One Messaggio dialog is reused for every short message of this game by setting
            ' sLabel before each ShowDialog.
            Dim message As New Messaggio()
            If posizioneAttualeX = -1 And posizioneAttualeY = -1 Then
                message.sLabel = "Errore nella mappa. Inizio non trovato. Premi invio"
                message.ShowDialog()
                Exit Sub
            End If

            ' Counts successful moves only; blocked moves and other commands leave it unchanged.
            ' It is used only to stay silent on the first visit to the start cell.
            Dim nPassi As Integer = 0

            'Tutti i loop *********************************

            While nVite > 0 And bTrovataUscita = False

                ' Each pass of the While handles the cell the player stands on, so a cell's event
                ' fires again on every re-entry unless the grid cell has been set to a blank.
                Dim cella As String = map10x10(posizioneAttualeX, posizioneAttualeY)

                Select Case cella

                    Case " "
                        'cella vuota

                    Case "0"
                        'inizio
                        If nPassi > 0 Then
                            message.sLabel = "Sei tornato al punto di partenza! Premi invio"
                            message.ShowDialog()
                        End If


                    Case "B"
                        'buca
                        My.Computer.Audio.Play(My.Resources.ScaryScream, AudioPlayMode.WaitToComplete)
                        My.Computer.Audio.Play(My.Resources.axe_throw, AudioPlayMode.WaitToComplete)
                        message.sLabel = "Si è aperta una botola sotto i tuoi piedi e sei precipitato! Hai perso una vita! Premi invio."
                        message.ShowDialog()
                        nVite = nVite - 1
                        If nVite = 0 Then
                            My.Computer.Audio.Play(My.Resources.gameover, AudioPlayMode.WaitToComplete)
                            Exit While

                        End If

                    Case "H"
                        'Storie
                        Dim sStoria As String
                        sStoria = GetStoriaRandom()

                        Dim sPersonaggio As String
                        ' The narrator is fixed here rather than drawn from personaggi, which
                        ' keeps the text in line with the vecchietto sound played next.
                        sPersonaggio = "un vecchietto"
                        My.Computer.Audio.Play(My.Resources.vecchietto, AudioPlayMode.WaitToComplete)

                        Dim vt As New VisualizzaTesto
                        vt.bLetturaAutomatica = gbAutoReadMode
                        vt.sTestoDaVisualizzare = "Hai incontrato " & sPersonaggio & " che ti racconta una storia." & vbNewLine & sStoria & vbNewLine & gsMsg_PremiInvioPerCont
                        vt.ShowDialog()

                    Case "I"
                        'indovinello
                        Dim sIndovinello As String
                        Dim sRisposta As String
                        sIndovinello = GetIndovinelloRandom()
                        ' Element 0 is the question shown to the player and element 1 the answer.
                        ' Example: the lavagna entry gives question 'Più la pulisci e più diventa
                        ' nera.' and answer 'lavagna'.
                        Dim asIndovinelloRisposta As String() = sIndovinello.Split(":")
                        Dim sIndovinelloDaFare As String = asIndovinelloRisposta(0)
                        sRisposta = asIndovinelloRisposta(1)

                        Dim sPersonaggio As String
                        sPersonaggio = GetPersonaggioRandom()
                        ' Picks the sound by matching the exact name strings added in
                        ' InitMappa10x10.
                        Select Case sPersonaggio
                            Case "uno scheletro"
                                My.Computer.Audio.Play(My.Resources.skeleton_a, AudioPlayMode.WaitToComplete)
                            Case "un fantasma"
                                My.Computer.Audio.Play(My.Resources.ScaryScream, AudioPlayMode.WaitToComplete)
                            Case "un vecchietto"
                                My.Computer.Audio.Play(My.Resources.vecchietto, AudioPlayMode.WaitToComplete)
                            Case "uno zombie"
                                My.Computer.Audio.Play(My.Resources.zombie_a, AudioPlayMode.WaitToComplete)
                        End Select


                        Dim vt As New VisualizzaTesto
                        vt.sTestoDaVisualizzare = "Hai incontrato " & sPersonaggio & " che ti fa un indovinello. Rispondi bene altrimenti perdi una vita! Ecco l'indovinello: " & vbNewLine & asIndovinelloRisposta(0) & vbNewLine & gsMsg_PremiInvioPerCont
                        vt.bLetturaAutomatica = gbAutoReadMode
                        vt.ShowDialog()

                        ' One input dialog is shown again on each retry, so the loop keeps asking
                        ' until a correct answer, a declined retry or the loss of the last life.
                        Dim chiediString As New WinlucyRichiediStringa("Scrivi la risposta: ", "")
                        Do
                            chiediString.ShowDialog()
                            ' Both sides are lowercased and the answer only has to appear
                            ' somewhere in the input: 'è l'ombra' passes for ombra, and 'i porci
                            ' comodi' passes for porci comodi.
                            If chiediString.Value.ToLower.Contains(sRisposta.ToLower) Then
                                'se la risposta è corretta
                                'în quanto l'utente  risponde bene la cella deve avere un nuovo contenuto "spazio vuoto"
                                indovinelli.Remove(sIndovinello)
                                ' Removing the exact entry from the pool and blanking the cell
                                ' keeps a solved riddle from coming back in this game; a new game
                                ' restores both.
                                map10x10(posizioneAttualeX, posizioneAttualeY) = " "
                                My.Computer.Audio.Play(My.Resources.woohoo, AudioPlayMode.WaitToComplete)
                                message.sLabel = "Bravo! Risposta esatta! Premi invio."
                                message.ShowDialog()
                                Exit Do
                            Else
                                'se la risposta è errata
                                'l'utente perde una vita
                                My.Computer.Audio.Play(My.Resources.axe_throw, AudioPlayMode.WaitToComplete)
                                message.sLabel = "Sbagliato! Hai perso una vita! Premi invio."
                                message.ShowDialog()
                                nVite = nVite - 1
                                If nVite = 0 Then
                                    My.Computer.Audio.Play(My.Resources.gameover, AudioPlayMode.WaitToComplete)
                                    ' Exit While leaves the retry Do and the cell Select together,
                                    ' ending the game with the loss sound.
                                    Exit While

                                Else
                                    VuoiGiocareAncora.sLabel = "Vuoi riprovare a rispondere?"
                                    VuoiGiocareAncora.ShowDialog()
                                    If VuoiGiocareAncora.sResult = gsMsg_Si Then

                                    Else
                                        ' Declining the retry leaves the cell as I, so the next
                                        ' visit asks a new random riddle.
                                        Exit Do
                                    End If

                                End If
                            End If
                        Loop

                    Case "M"

                        ' The milk, potion and key cells only announce the item; taking it needs
                        ' the matching prendi or raccogli command in the input loop, which also
                        ' clears the cell.
                        message.sLabel = "Camminando hai urtato una ciotola di latte! Premi invio."
                        message.ShowDialog()

                    Case "P"

                        message.sLabel = "Camminando hai urtato una pozione! Premi invio."
                        message.ShowDialog()
                    Case "C"

                        message.sLabel = "Camminando hai urtato una chiave! Premi invio."
                        message.ShowDialog()
                    Case "L"

                        'leone
                        My.Computer.Audio.Play(My.Resources.RuggitoLeone, AudioPlayMode.WaitToComplete)
                        message.sLabel = "Hai incontrato un leone assetato! Premi invio."
                        message.ShowDialog()

                        ' Asked once per visit, with no retry loop; the reply decides the outcome
                        ' immediately.
                        Dim chiediString As New WinlucyRichiediStringa("Cosa fai?", "")
                        chiediString.Text = "Cosa fai?"
                        chiediString.ShowDialog()

                        Dim sResult As String = ""
                        sResult = chiediString.Value


                        ' The reply is compared as typed, without lowercasing, so only these exact
                        ' lowercase phrases are accepted, with the accented forms listed
                        ' separately.
                        Select Case sResult

                            'se la stringa corrisponde con i seguenti comandi
                            Case "da latte a leone", "da latte al leone", "da il latte al leone", "da la ciotola al leone", "da la ciotola di latte al leone", "dà latte a leone", "dà latte al leone", "dà il latte al leone", "dà la ciotola al leone", "dà la ciotola di latte al leone", "dai latte a leone", "dai latte al leone", "dai il latte al leone", "dai la ciotola al leone", "dai la ciotola di latte al leone"
                                'se il protagonista possiede il latte
                                If oggettiProtagonista.Contains("M") Then
                                    ' Giving the milk consumes one M from the inventory and blanks
                                    ' the lion cell, so the lion does not return this game;
                                    ' without milk the lion stays and each visit repeats the
                                    ' encounter.
                                    oggettiProtagonista.Remove("M")
                                    map10x10(posizioneAttualeX, posizioneAttualeY) = " "
                                    My.Computer.Audio.Play(My.Resources.potion_a, AudioPlayMode.WaitToComplete)
                                    My.Computer.Audio.Play(My.Resources.woohoo, AudioPlayMode.WaitToComplete)
                                    message.sLabel = "Bravo! Il leone è andato via tutto contento! Premi invio."
                                    message.ShowDialog()
                                Else
                                    My.Computer.Audio.Play(My.Resources.axe_throw, AudioPlayMode.WaitToComplete)
                                    message.sLabel = "Non hai latte da dargli! Hai perso una vita! Premi invio."
                                    message.ShowDialog()
                                    nVite = nVite - 1
                                    If nVite = 0 Then
                                        My.Computer.Audio.Play(My.Resources.gameover, AudioPlayMode.WaitToComplete)
                                        Exit While
                                    End If
                                End If
                            ' Any other phrase, including an empty one, costs a life and leaves
                            ' the lion in place.
                            Case Else
                                'se il comando non è tra quelli previsti
                                'il leone sbrana il protagonista che perde una vita
                                My.Computer.Audio.Play(My.Resources.axe_throw, AudioPlayMode.WaitToComplete)
                                message.sLabel = "Sbagliato! Il leone ti ha sbranato e hai perso una vita! Premi invio."
                                message.ShowDialog()
                                nVite = nVite - 1
                                If nVite = 0 Then
                                    My.Computer.Audio.Play(My.Resources.gameover, AudioPlayMode.WaitToComplete)
                                    Exit While

                                End If

                        End Select


                    Case "T"

                        ' Sound-only cells: T, F, V, W, K and O change no state and play an animal
                        ' sound on each visit.
                        My.Computer.Audio.Play(My.Resources.Turkey, AudioPlayMode.WaitToComplete)
                    Case "F"
                        My.Computer.Audio.Play(My.Resources.Gufo, AudioPlayMode.WaitToComplete)
                    Case "V"
                        My.Computer.Audio.Play(My.Resources.Corvo, AudioPlayMode.WaitToComplete)
                    Case "W"
                        My.Computer.Audio.Play(My.Resources.Lupo, AudioPlayMode.WaitToComplete)
                    Case "K"
                        My.Computer.Audio.Play(My.Resources.Scimpanze, AudioPlayMode.WaitToComplete)
                    Case "O"
                        My.Computer.Audio.Play(My.Resources.griffin_a, AudioPlayMode.WaitToComplete)
                    Case "G"
                        'guardia
                        My.Computer.Audio.Play(My.Resources.Cavallo1, AudioPlayMode.WaitToComplete)

                        Dim iNumero As Integer
                        ' Drawn once before the retry loop, so the number stays the same across
                        ' retries of this encounter.
                        iNumero = GetRandomPari(14, 48)
                        Dim vt As New VisualizzaTesto
                        vt.sTestoDaVisualizzare = "Hai incontrato il guardiano a cavallo che ti dice quanto segue. " & vbNewLine & "Sono il guardiano del labirinto e se non vuoi morire mi devi rispondere correttamente! Il numero che ti dico è " & iNumero & "." & vbNewLine & gsMsg_PremiInvioPerCont
                        vt.bLetturaAutomatica = gbAutoReadMode
                        vt.ShowDialog()

                        ' Created once and shown again on each retry.
                        Dim chiediString As New WinlucyRichiediStringa("Scrivi la risposta: ", "", WinlucyRichiediStringa.InputType.Numeri)
                        Dim iRispostaAttesa As Integer
                        Do
                            chiediString.Text = "Scrivi la risposta: "
                            chiediString.ShowDialog()


                            ' Maps each even number GetRandomPari can return for 14..48 to the
                            ' answer the guard expects. A number missing here leaves iRispostaAttesa
                            ' at its previous value, which is 0 on the first try.
                            Select Case iNumero
                                Case 14
                                    iRispostaAttesa = 11
                                Case 16
                                    iRispostaAttesa = 6
                                Case 18
                                    iRispostaAttesa = 8
                                Case 20
                                    iRispostaAttesa = 5
                                Case 22
                                    iRispostaAttesa = 8
                                Case 24
                                    iRispostaAttesa = 12
                                Case 26
                                    iRispostaAttesa = 8
                                Case 28
                                    iRispostaAttesa = 8
                                Case 30
                                    iRispostaAttesa = 6
                                Case 32
                                    iRispostaAttesa = 9
                                Case 34
                                    iRispostaAttesa = 13
                                Case 36
                                    iRispostaAttesa = 9
                                Case 38
                                    iRispostaAttesa = 9
                                Case 40
                                    iRispostaAttesa = 8
                                Case 42
                                    iRispostaAttesa = 11
                                Case 44
                                    iRispostaAttesa = 15
                                Case 46
                                    iRispostaAttesa = 11
                                Case 48
                                    iRispostaAttesa = 11


                            End Select
                            Dim iRispostaData As Integer
                            ' TryParse rejects empty or non-numeric input, which counts as a wrong
                            ' answer and costs a life like a wrong number.
                            If Integer.TryParse(chiediString.Value, iRispostaData) AndAlso iRispostaData = iRispostaAttesa Then
                                ' The guard cell is not cleared after a correct answer, so coming
                                ' back starts a new question with a new number.
                                My.Computer.Audio.Play(My.Resources.woohoo, AudioPlayMode.WaitToComplete)
                                message.sLabel = "Bravo! Risposta esatta! Premi invio."
                                message.ShowDialog()
                                Exit Do
                            Else
                                My.Computer.Audio.Play(My.Resources.spear_a, AudioPlayMode.WaitToComplete)
                                My.Computer.Audio.Play(My.Resources.axe_throw, AudioPlayMode.WaitToComplete)
                                message.sLabel = "Sbagliato! Hai perso una vita! Premi invio."
                                message.ShowDialog()
                                nVite = nVite - 1
                                If nVite = 0 Then
                                    My.Computer.Audio.Play(My.Resources.gameover, AudioPlayMode.WaitToComplete)
                                    Exit While

                                Else
                                    VuoiGiocareAncora.sLabel = "Vuoi riprovare a rispondere?"
                                    VuoiGiocareAncora.ShowDialog()
                                    If VuoiGiocareAncora.sResult = gsMsg_Si Then

                                    Else
                                        ' Declining the retry drops to the command loop with the
                                        ' player still on the guard cell; the guard asks again
                                        ' only on a later re-entry.
                                        Exit Do
                                    End If

                                End If
                            End If
                        Loop

                    ' The door only describes itself; winning needs the apri porta command while
                    ' standing here with the key.
                    Case "U"
                        message.sLabel = "Davanti a te hai una porta. Premi invio."
                        message.ShowDialog()


                End Select 'switch cella
                '***********************************************************
                ' loop input
                Dim sCosaFai As WinlucyRichiediStringa
                Dim sInput As String
                Dim nX As Integer
                Dim nY As Integer
                'Input Loop
                Do

                    ' A fresh dialog on each iteration. Inside this Do, Continue Do and falling
                    ' out of the Select both ask for another command on the same cell; only Exit
                    ' Do, on a move or an attempt to leave the grid, returns to the While, which
                    ' processes a cell.
                    sCosaFai = New WinlucyRichiediStringa("Cosa fai?", "")
                    sCosaFai.Text = "Cosa fai?"
                    sCosaFai.ShowDialog()
                    ' Cancel asks whether to end the game; if the player says no, the dialog's
                    ' Value is still read below as an ordinary command.
                    If sCosaFai.DialogResult = DialogResult.Cancel Then

                        Dim siNoEsci As New SiNo
                        siNoEsci.sLabel = "Vuoi terminare la partita?"
                        siNoEsci.ShowDialog()
                        'se l'utente sceglie di uscire allora si esce dalla partita
                        If siNoEsci.sResult = gsMsg_Si Then Exit While
                    End If
                    ' Lowercasing makes direction and item commands case-insensitive, unlike the
                    ' lion reply.
                    sInput = sCosaFai.Value.ToLower

                    Select Case sInput

                        '*****************************************
                        'subito le direzioni
                        Case "n", "nord"
                            ' Nord decrements the row, sud increments it, ovest decrements the
                            ' column and est increments it. Example from the start at (4, 4): nord
                            ' targets (3, 4), a blank, so the move succeeds; est targets (4, 5),
                            ' an x, so the player stays.
                            nX = posizioneAttualeX - 1
                            nY = posizioneAttualeY
                            'controllo se le coordinate sono dentro la matrice
                            If nX >= 0 And nX < map10x10Righe And nY >= 0 And nY < map10x10Colonne Then

                                If map10x10(nX, nY) = "x" Then

                                    message.sLabel = "Di qui non puoi andare. Premi invio."
                                    message.ShowDialog()
                                    ' A wall keeps the player in place and stays in the input
                                    ' loop, so the cell event does not repeat.
                                    Continue Do
                                Else
                                    ' A successful move counts the step, updates the position and
                                    ' exits to the While, which then triggers the new cell.
                                    nPassi = nPassi + 1
                                    posizioneAttualeX = nX
                                    posizioneAttualeY = nY
                                    My.Computer.Audio.Play(My.Resources.Passi, AudioPlayMode.WaitToComplete)
                                    Exit Do

                                End If
                            Else
                                Exit Do
                            End If

                        Case "s", "sud"
                            nX = posizioneAttualeX + 1
                            nY = posizioneAttualeY
                            'controllo se le coordinate sono dentro la matrice
                            If nX >= 0 And nX < map10x10Righe And nY >= 0 And nY < map10x10Colonne Then

                                If map10x10(nX, nY) = "x" Then

                                    message.sLabel = "Di qui non puoi andare. Premi invio."
                                    message.ShowDialog()
                                    Continue Do
                                Else
                                    nPassi = nPassi + 1
                                    posizioneAttualeX = nX
                                    posizioneAttualeY = nY
                                    My.Computer.Audio.Play(My.Resources.Passi, AudioPlayMode.WaitToComplete)
                                    Exit Do

                                End If
                            Else
                                Exit Do
                            End If

                        Case "o", "ovest"
                            nX = posizioneAttualeX
                            nY = posizioneAttualeY - 1
                            'controllo se le coordinate sono dentro la matrice
                            If nX >= 0 And nX < map10x10Righe And nY >= 0 And nY < map10x10Colonne Then

                                If map10x10(nX, nY) = "x" Then

                                    message.sLabel = "Di qui non puoi andare. Premi invio."
                                    message.ShowDialog()
                                    Continue Do
                                Else
                                    nPassi = nPassi + 1
                                    posizioneAttualeX = nX
                                    posizioneAttualeY = nY
                                    My.Computer.Audio.Play(My.Resources.Passi, AudioPlayMode.WaitToComplete)
                                    Exit Do

                                End If
                            Else
                                Exit Do
                            End If

                        Case "e", "est"
                            nX = posizioneAttualeX
                            nY = posizioneAttualeY + 1
                            'controllo se le coordinate sono dentro la matrice
                            If nX >= 0 And nX < map10x10Righe And nY >= 0 And nY < map10x10Colonne Then

                                If map10x10(nX, nY) = "x" Then

                                    message.sLabel = "Di qui non puoi andare. Premi invio."
                                    message.ShowDialog()
                                    Continue Do
                                Else
                                    nPassi = nPassi + 1
                                    posizioneAttualeX = nX
                                    posizioneAttualeY = nY
                                    My.Computer.Audio.Play(My.Resources.Passi, AudioPlayMode.WaitToComplete)
                                    Exit Do

                                End If
                            Else
                                Exit Do
                            End If


                        'comandi di raccolta

                        Case "prendi ciotola", "prendi la ciotola", "prendi latte", "prendi ciotola di latte", "raccogli ciotola", "raccogli la ciotola", "raccogli latte", "raccogli ciotola di latte"
                            ' Tested against the local cella, which is set to blank after a
                            ' pickup, so a second pickup command on the same visit finds nothing;
                            ' the grid cell is blanked too, so the item is gone on later visits.
                            If cella = "M" Then
                                ' Inventory entries reuse the map letters M, P and C; other
                                ' branches test them with Contains and take one out with Remove.
                                oggettiProtagonista.Add("M")
                                map10x10(posizioneAttualeX, posizioneAttualeY) = " "
                                cella = " "
                                message.sLabel = "Hai preso la ciotola. Premi invio."
                                message.ShowDialog()
                                Continue Do
                            Else
                                message.sLabel = "Non c'è nessuna ciotola di latte qui. Premi invio."
                                message.ShowDialog()
                                Continue Do
                            End If


                        Case "prendi pozione", "prendi la pozione", "raccogli la pozione", "raccogli pozione"
                            If cella = "P" Then
                                oggettiProtagonista.Add("P")
                                map10x10(posizioneAttualeX, posizioneAttualeY) = " "
                                cella = " "
                                message.sLabel = "Hai preso la pozione. Premi invio."
                                message.ShowDialog()
                                Continue Do
                            Else
                                message.sLabel = "Non c'è nessuna pozione qui. Premi invio."
                                message.ShowDialog()
                                Continue Do
                            End If


                        Case "prendi chiave", "prendi la chiave", "raccogli chiave", "raccogli la chiave"
                            If cella = "C" Then
                                oggettiProtagonista.Add("C")
                                map10x10(posizioneAttualeX, posizioneAttualeY) = " "
                                cella = " "
                                message.sLabel = "Hai preso la chiave. Premi invio."
                                message.ShowDialog()
                                Continue Do
                            Else
                                message.sLabel = "Non c'è nessuna chiave qui. Premi invio."
                                message.ShowDialog()
                                Continue Do
                            End If


                        Case "bevi pozione", "bevi la pozione", "ingurgita la pozione", "ingurgita pozione"
                            ' One P is consumed per drink; with the two potions on the map
                            ' collected, two drinks give two extra lives.
                            If oggettiProtagonista.Contains("P") Then
                                oggettiProtagonista.Remove("P")
                                nVite = nVite + 1

                                'il giocatore pensa che quando bere una pozione che possiede aumentano le vite e aumenta quindi la sua forza srtarting da 3 valore standard delle vite * stesso * ; 
                                'infatti bevendo una pozione aumenta la somma complessiva delle vite totali, ma le vite standard rimarrano invariate se il protagonista riuscisse a trovare altre pozioni 
                                'nella sua avventura.
                                My.Computer.Audio.Play(My.Resources.potion_a, AudioPlayMode.WaitToComplete)
                                My.Computer.Audio.Play(My.Resources.woohoo, AudioPlayMode.WaitToComplete)
                                message.sLabel = "Hai riacquistato una vita. Hai " & nVite & " vite. Premi invio."
                                message.ShowDialog()
                                Continue Do
                            Else
                                message.sLabel = "Non hai nessuna pozione con te. Premi invio."
                                message.ShowDialog()
                                Continue Do
                            End If


                        Case "apri porta", "apri la porta"

                            ' Requires both standing on the U cell and holding C; if either is
                            ' missing the player gets a message and stays here.
                            If cella = "U" Then
                                'l'uscita è sbloccata soltanto se il giocatore possiede la chiave nel suo inventario 
                                ' che ha recuperato in una delle celle raccolta
                                If oggettiProtagonista.Contains("C") Then
                                    oggettiProtagonista.Remove("C")
                                    My.Computer.Audio.Play(My.Resources.Porta_che_si_apre, AudioPlayMode.WaitToComplete)
                                    My.Computer.Audio.Play(My.Resources.woohoo, AudioPlayMode.WaitToComplete)
                                    message.sLabel = "Bravo! Sei uscito dal labirinto! Premi invio."
                                    message.ShowDialog()
                                    ' Setting the flag before Exit While makes the end-of-game
                                    ' branch play applause instead of the loss sound.
                                    bTrovataUscita = True
                                    Exit While

                                Else
                                    message.sLabel = "Non hai la chiave per aprire! Premi invio."
                                    message.ShowDialog()
                                    Continue Do
                                End If
                            Else
                                message.sLabel = "Non c'è nessuna porta da aprire! Premi invio."
                                message.ShowDialog()
                                Continue Do
                            End If

                        ' Singular wording for exactly 1 life; any other count, including counts
                        ' above 3 after potions, uses the plural form.
                        Case "vite"
                            If nVite = 1 Then
                                message.sLabel = "Hai solo più 1 vita! Premi invio."
                                message.ShowDialog()
                            Else
                                message.sLabel = "Hai " & nVite & " vite! Premi invio."
                                message.ShowDialog()
                            End If


                        ' Shows the same help resource as the form's opening screen, then waits
                        ' for another command.
                        Case "aiuto"
                            Dim vt As New VisualizzaTesto
                            vt.sTestoDaVisualizzare = My.Resources.Labirinto___Aiuto
                            vt.bLetturaAutomatica = gbAutoReadMode
                            vt.ShowDialog()
                            Continue Do

                        ' Confirming ends only the current game; the play-again question still
                        ' follows.
                        Case "esci"
                            Dim siNoUscita As New SiNo
                            siNoUscita.sLabel = "Vuoi uscire dal gioco?"
                            siNoUscita.ShowDialog()
                            If siNoUscita.sResult = gsMsg_Si Then
                                Exit While
                            Else
                                Continue Do
                            End If
                        ' Unrecognised input, including an empty string, only shows a message and
                        ' asks again.
                        Case Else
                            message.sLabel = "Non capisco! Premi invio."
                            message.ShowDialog()
                    End Select
                Loop
                'Fine input Loop

            End While

            '****************************************************
            If bTrovataUscita Then
                ' Reached by a win, by losing the last life or by quitting; only the win plays
                ' applause.
                My.Computer.Audio.Play(My.Resources.Applause, AudioPlayMode.WaitToComplete)
            Else
                My.Computer.Audio.Play(My.Resources.axe_throw, AudioPlayMode.WaitToComplete)
            End If

            ' Because the same SiNo is reused, its sResult after this prompt decides whether the
            ' outer Do starts a fresh game.
            VuoiGiocareAncora.sLabel = gsmsg_VuoiGiocareAncora

            VuoiGiocareAncora.ShowDialog()


        Loop While VuoiGiocareAncora.sResult = gsMsg_Si
        ' Closes the form once the player declines another game; the Shown handler that called
        ' Gioca then returns.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Nothing runs at load; setup and play start in the Shown handler, once the form is visible.
    ''' </summary>
    Private Sub Labirinto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    ''' <summary>
    ''' Runs after the form is first displayed. It shows the help text, then a two-item menu; Gioca
    ''' runs the entire session synchronously from inside this handler, while Esci or escaping the
    ''' menu closes the form.
    ''' </summary>
    Private Sub Labirinto_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim vt As New VisualizzaTesto
        vt.sTestoDaVisualizzare = My.Resources.Labirinto___Aiuto
        vt.bLetturaAutomatica = gbAutoReadMode
        vt.ShowDialog()

        Dim elencoComandi As New ArrayList
        elencoComandi.Add("Gioca")
        elencoComandi.Add("Esci")
        Dim sOpzioneScelta As String = ""
        Dim sel As SelezionaStringaInLista
        sel = New SelezionaStringaInLista()

        sel.sLabel = gsMsg_SelezionaSpazio
        Dim nIndex As Integer = 0
        For Each Voce As String In elencoComandi
            ' ReDim Preserve grows sel.stringhe by one slot per command and keeps earlier entries,
            ' so the array ends with the two commands in list order.
            ReDim Preserve sel.stringhe(nIndex)
            sel.stringhe(nIndex) = elencoComandi(nIndex)
            nIndex += 1
        Next
        ' Stays -1 here, so no preselected item is passed to the menu.
        Dim nIndexSelected As Integer = -1

        If nIndexSelected <> -1 Then
            sel.iElemToSelect = nIndexSelected
        End If


        ' Lets pending window messages run so the form finishes painting before the modal menu
        ' opens.
        Application.DoEvents()
        sel.ShowDialog()
        ' Escaping the menu closes the form without starting a game.
        If sel.escape Then
            Me.Close()
            Exit Sub
        End If
        sOpzioneScelta = sel.sResult
        nIndexSelected = sel.iResult

        Select Case sOpzioneScelta
            Case "Gioca"
                Gioca()
            Case "Esci"
                Me.Close()

        End Select

    End Sub
End Class
