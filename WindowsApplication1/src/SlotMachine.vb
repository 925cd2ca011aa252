' Runs an audio and braille slot machine game inside a form: the Shown handler drives a betting
' loop that asks for a stake, spins the reels through GiocaAllaSlot, scores the result with
' CalcolaPunteggio and updates the cash. A spin picks reel indices with GeneraSequenzaCasuale,
' shows their pictures through CaricaSimboli and LoadSimbols, and sends a text row of the three
' names to the braille display on every frame. The fields for reel indices, score and the spinning
' and exit flags are the state shared between the loop, the spin and the key handler.
Imports System.Threading
Imports WindowsApplication1.Winlucy.GUI
Imports WindowsApplication1.Winlucy.Dialogs

Public Class SlotMachine
    Inherits WinlucyForm
    ''' <summary>
    ''' True only while GiocaAllaSlot runs, so the Escape handler ignores the key during a spin.
    ''' </summary>
    Private bStaGirandoLaRuota As Boolean = False
    ''' <summary>
    ''' Payout multiplier written by GiocaAllaSlot and read by the betting loop right after the spin
    ''' returns.
    ''' </summary>
    Private iPunteggio As Integer = 0
    ''' <summary>
    ''' Set by the Escape handler; it only takes effect when the betting loop next reaches its check
    ''' at the top of a round.
    ''' </summary>
    Private bUscitaForzata As Boolean = False

    Dim statoForm As New FormState

    Const NUMERO_SIMBOLI As Integer = 7
    Const MAX_LEN_SIMBOLO As Integer = 7
    ''' <summary>
    ''' The order of the names fixes the reel indices 0 to 6, and LoadSimbols uses each name as an
    ''' image resource key.
    ''' </summary>
    Private Simboli() As String = {"Banana", "Mela", "Uva", "Bar", "Anguria", "Arancia", "Limone"}

    Private Generator As New Random
    Private iCash As Integer = 100

    ''' <summary>
    ''' Current index shown on each reel; all start at 0 and keep their value from one spin to the
    ''' next.
    ''' </summary>
    Private iSimbolo1 As Integer = 0
    Private iSimbolo2 As Integer = 0
    Private iSimbolo3 As Integer = 0

    'form loads
    Private Sub SlotMachine_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.ForeColor = Common.giColoreTesto
        Me.BackColor = Common.giColoreSfondo
    End Sub

    'form is shown
    Private Sub SlotMachine_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' The form is maximized only when the global full-screen setting is on.
        If Common.bFullScreen Then statoForm.Maximize(Me)

        ' Failures showing the start image or the braille greeting are swallowed so the game still
        ' starts.
        Try
            Me.ImmagineSimbolo2.Image = My.Resources.Slot
            System.Windows.Forms.Application.DoEvents()
            Braille.BrailleOutString("Slot machine...", Len("Slot machine..."), False, 0, -1, -1)
        Catch ex As Exception

        End Try


        System.Threading.Thread.Sleep(100)
        Me.PlayResource("Win", AudioPlayMode.WaitToComplete)
        ' Cash and the exit request are reset each time the form is shown.
        iCash = 100
        bUscitaForzata = False

        Do 'mi gioco i soldi 
            If bUscitaForzata Then
                Dim sn As New SiNo
                sn.sLabel = "Vuoi uscire dal gioco?"
                sn.ShowDialog()
                If sn.sResult = Common.gsMsg_Si Then
                    Me.Close()
                    Return
                End If
                bUscitaForzata = False
            End If

            ' If the cash is exhausted at the top of a round, the handler returns without closing
            ' the form.
            If iCash <= 0 Then Return

            ' The suggested stake is the whole cash, and the dialog bounds are set from 1 to the
            ' current cash.
            Dim rs As New WinlucyRichiediStringa("Hai " & iCash & " dollari, " & "quanto giochi?", CStr(iCash), WinlucyRichiediStringa.InputType.Numeri)
            rs.MinValue = 1
            rs.MaxValue = iCash
            rs.Text = Common.gsMsg_InserisciMinuti
            rs.ShowDialog()

            ' Cancelling the stake only asks whether to quit; answering no starts the round again
            ' without spinning.
            If rs.DialogResult = Windows.Forms.DialogResult.Cancel Then
                Dim sn As New SiNo
                sn.sLabel = "Vuoi uscire dal gioco?"
                sn.ShowDialog()
                If sn.sResult = Common.gsMsg_Si Then
                    Me.Close()
                    Return
                End If
                Continue Do
            End If
            ' An empty answer skips the spin and asks for the stake again.
            If rs.Value = "" Then Continue Do

            Dim iPuntata As Integer = CInt(rs.Value)
            ' The flag is raised before the spin and lowered after it, so Escape is ignored for
            ' the whole spin.
            Me.bStaGirandoLaRuota = True
            Me.GiocaAllaSlot()

            Me.bStaGirandoLaRuota = False
            ' The multiplier returns the stake times the score, minus the stake itself: with a
            ' stake of 20, a pair (score 3) gives +40, three Bar (10) gives +180, and no match (0)
            ' gives -20.
            Dim iVincita As Integer = iPuntata * Me.iPunteggio - iPuntata
            Me.iCash += iVincita
            Dim m As New Messaggio
            If iVincita > 0 Then
                m.sLabel = "Hai vinto " & iVincita & " dollari! " &
                    "Hai " & Me.iCash & " dollari. Premi invio."
            ElseIf iVincita < 0 Then
                m.sLabel = "Hai perso " & -iVincita & " dollari! " &
                    "Hai " & Me.iCash & " dollari. Premi invio."
            ElseIf iVincita = 0 Then
                m.sLabel = "Pari! Hai " & Me.iCash & " dollari. Premi invio."
            End If
            m.ShowDialog()


            ' At zero cash the player either restarts with 100 dollars or leaves the loop, which
            ' closes the form.
            If iCash <= 0 Then
                System.Threading.Thread.Sleep(100)
                Me.PlayResource("gameover", AudioPlayMode.WaitToComplete)
                System.Windows.Forms.Application.DoEvents()
                Dim sn2 As New SiNo
                sn2.sLabel = "Game over. Giochi di nuovo?"
                sn2.ShowDialog()
                If sn2.sResult = Common.gsMsg_Si Then
                    bUscitaForzata = False
                    iCash = 100
                Else
                    Exit Do
                End If
            End If
        Loop
        Me.Close()
    End Sub

    'carica simboli Picturebox
    Private Sub LoadSimbols(ByVal nomeSimbolo1 As String,
                         ByVal nomeSimbolo2 As String,
                         ByVal nomeSimbolo3 As String,
                         ByVal bSimbolo1 As Boolean,
                         ByVal bSimbolo2 As Boolean,
                         ByVal bSimbolo3 As Boolean)

        Try
            ' Each picture is looked up by symbol name in the resources, so the resource names
            ' must match Simboli; a missing name yields Nothing and clears the picture.
            If bSimbolo1 Then Me.ImmagineSimbolo1.Image = CType(My.Resources.ResourceManager.GetObject(nomeSimbolo1), System.Drawing.Image)
            If bSimbolo2 Then Me.ImmagineSimbolo2.Image = CType(My.Resources.ResourceManager.GetObject(nomeSimbolo2), System.Drawing.Image)
            If bSimbolo3 Then Me.ImmagineSimbolo3.Image = CType(My.Resources.ResourceManager.GetObject(nomeSimbolo3), System.Drawing.Image)
        Catch ex As Exception

        End Try
    End Sub
    'restituisce valore random
    Private Function GetRandom(ByVal Min As Integer, ByVal Max As Integer) As Integer
        Randomize()
        ' Next excludes its upper bound, so Max + 1 makes Max itself possible.
        ' GetRandom(0, NUMERO_SIMBOLI - 1) covers all the indices of Simboli.
        Return Me.Generator.Next(Min, Max + 1)
    End Function

    'genera un nuovo simbolo casuale, diverso dal precedente, per ogni rullo indicato
    Private Sub GeneraSequenzaCasuale(ByVal bSimbolo1 As Boolean, ByVal bSimbolo2 As Boolean, ByVal bSimbolo3 As Boolean)
        ' Each selected reel is drawn again until its index differs from the current one, so every
        ' frame visibly changes that reel; with 7 symbols each draw succeeds with probability 6/7.
        Dim iLastNum As Integer = 0

        If bSimbolo1 Then
            Do
                iLastNum = Me.GetRandom(0, NUMERO_SIMBOLI - 1)
            Loop Until iLastNum <> Me.iSimbolo1
            Me.iSimbolo1 = iLastNum
        End If
        If bSimbolo2 Then
            Do
                iLastNum = Me.GetRandom(0, NUMERO_SIMBOLI - 1)
            Loop Until iLastNum <> Me.iSimbolo2
            Me.iSimbolo2 = iLastNum
        End If

        If bSimbolo3 Then
            Do
                iLastNum = Me.GetRandom(0, NUMERO_SIMBOLI - 1)
            Loop Until iLastNum <> Me.iSimbolo3
            Me.iSimbolo3 = iLastNum
        End If
    End Sub

    'elabora e carica in memoria stringhe
    Private Sub CaricaSimboli(ByVal bSimbolo1 As Boolean, ByVal bSimbolo2 As Boolean, ByVal bSimbolo3 As Boolean)
        Dim sSimbolo1 As String = ""
        Dim sSimbolo2 As String = ""
        Dim sSimbolo3 As String = ""

        ' Only flagged reels get a name; the others pass an empty string, and LoadSimbols skips
        ' them by the same flags.
        If bSimbolo1 Then sSimbolo1 = Me.Simboli(iSimbolo1)
        If bSimbolo2 Then sSimbolo2 = Me.Simboli(iSimbolo2)
        If bSimbolo3 Then sSimbolo3 = Me.Simboli(iSimbolo3)
        Me.LoadSimbols(sSimbolo1, sSimbolo2, sSimbolo3, bSimbolo1, bSimbolo2, bSimbolo3)
    End Sub

    'Gioca
    Private Sub GiocaAllaSlot()
        Try
            System.Windows.Forms.Application.DoEvents()
            Dim sRiga As String = ""
            ' iScroll is between 10 and 30, so each of the spinning phases runs 11 to 31 frames.
            Dim iScroll As Integer = Me.GetRandom(10, 30)
            ' First phase: all three reels change on every frame; afterwards reel 1 stops and is
            ' announced by speech.
            For i As Integer = 0 To iScroll
                Me.GeneraSequenzaCasuale(True, True, True)
                Me.CaricaSimboli(True, True, True)
                sRiga = ""
                ' Each name is padded with spaces to MAX_LEN_SIMBOLO and followed by one space, so
                ' every cell is 8 characters and the row is 24: "Mela" becomes "Mela" plus four
                ' spaces, while the 7-letter "Anguria" takes the Else branch and gets only the
                ' trailing space.
                If Len(Simboli(Me.iSimbolo1)) < MAX_LEN_SIMBOLO Then
                    sRiga &= Me.Simboli(Me.iSimbolo1) & Space(MAX_LEN_SIMBOLO - Len(Me.Simboli(Me.iSimbolo1))) & " "
                Else
                    sRiga &= Me.Simboli(Me.iSimbolo1) & " "
                End If

                If Len(Simboli(Me.iSimbolo2)) < MAX_LEN_SIMBOLO Then
                    sRiga &= Me.Simboli(Me.iSimbolo2) & Space(MAX_LEN_SIMBOLO - Len(Me.Simboli(Me.iSimbolo2))) & " "
                Else
                    sRiga &= Me.Simboli(Me.iSimbolo2) & " "
                End If

                If Len(Simboli(Me.iSimbolo3)) < MAX_LEN_SIMBOLO Then
                    sRiga &= Me.Simboli(Me.iSimbolo3) & Space(MAX_LEN_SIMBOLO - Len(Me.Simboli(Me.iSimbolo3))) & " "
                Else
                    sRiga &= Me.Simboli(Me.iSimbolo3) & " "
                End If

                System.Windows.Forms.Application.DoEvents()
                Braille.BrailleOutString(sRiga, Len(sRiga), False, 0, -1, -1)
                System.Windows.Forms.Application.DoEvents()
                ' The coin and handle sounds play only on the first frame, and they play
                ' synchronously, so the spin waits for them.
                If i = 0 Then
                    System.Threading.Thread.Sleep(100)
                    Me.PlayResource("InsertsCoins", AudioPlayMode.WaitToComplete)
                    System.Windows.Forms.Application.DoEvents()
                    System.Threading.Thread.Sleep(100)
                    Me.PlayResource("handle", AudioPlayMode.WaitToComplete)

                End If
                System.Windows.Forms.Application.DoEvents()
                Thread.Sleep(100)
                ' The crunch sound plays in the background so the frame loop is not held up by its
                ' length.
                Me.PlayResource("crunch", AudioPlayMode.Background)

            Next

            System.Threading.Thread.Sleep(100)

            'primo simbolo
            Me.PlayResource("Toc", AudioPlayMode.WaitToComplete)
            Speech.SayString(Me.Simboli(Me.iSimbolo1), 0)
            ' Second phase: reel 1 stays fixed while reels 2 and 3 keep changing, then reel 2
            ' stops and is announced.
            For i As Integer = 0 To iScroll
                Me.GeneraSequenzaCasuale(False, True, True)
                Me.CaricaSimboli(False, True, True)
                sRiga = ""
                If Len(Simboli(Me.iSimbolo1)) < MAX_LEN_SIMBOLO Then
                    sRiga &= Me.Simboli(Me.iSimbolo1) & Space(MAX_LEN_SIMBOLO - Len(Me.Simboli(Me.iSimbolo1))) & " "
                Else
                    sRiga &= Me.Simboli(Me.iSimbolo1) & " "
                End If

                If Len(Simboli(Me.iSimbolo2)) < MAX_LEN_SIMBOLO Then
                    sRiga &= Me.Simboli(Me.iSimbolo2) & Space(MAX_LEN_SIMBOLO - Len(Me.Simboli(Me.iSimbolo2))) & " "
                Else
                    sRiga &= Me.Simboli(Me.iSimbolo2) & " "
                End If

                If Len(Simboli(Me.iSimbolo3)) < MAX_LEN_SIMBOLO Then
                    sRiga &= Me.Simboli(Me.iSimbolo3) & Space(MAX_LEN_SIMBOLO - Len(Me.Simboli(Me.iSimbolo3))) & " "
                Else
                    sRiga &= Me.Simboli(Me.iSimbolo3) & " "
                End If

                Braille.BrailleOutString(sRiga, Len(sRiga), False, 0, -1, -1)
                System.Windows.Forms.Application.DoEvents()
                Thread.Sleep(100)
                My.Computer.Audio.Play(My.Resources.crunch, AudioPlayMode.Background)
            Next

            'secondo simbolo
            System.Threading.Thread.Sleep(100)
            Me.PlayResource("Toc", AudioPlayMode.WaitToComplete)
            Speech.SayString(Me.Simboli(Me.iSimbolo2), 0)
            ' Third phase: only reel 3 changes; its final index is announced after the loop.
            For i As Integer = 0 To iScroll
                Me.GeneraSequenzaCasuale(False, False, True)
                Me.CaricaSimboli(False, False, True)
                sRiga = ""
                If Len(Simboli(Me.iSimbolo1)) < MAX_LEN_SIMBOLO Then
                    sRiga &= Me.Simboli(Me.iSimbolo1) & Space(MAX_LEN_SIMBOLO - Len(Me.Simboli(Me.iSimbolo1))) & " "
                Else
                    sRiga &= Me.Simboli(Me.iSimbolo1) & " "
                End If

                If Len(Simboli(Me.iSimbolo2)) < MAX_LEN_SIMBOLO Then
                    sRiga &= Me.Simboli(Me.iSimbolo2) & Space(MAX_LEN_SIMBOLO - Len(Me.Simboli(Me.iSimbolo2))) & " "
                Else
                    sRiga &= Me.Simboli(Me.iSimbolo2) & " "
                End If

                If Len(Simboli(Me.iSimbolo3)) < MAX_LEN_SIMBOLO Then
                    sRiga &= Me.Simboli(Me.iSimbolo3) & Space(MAX_LEN_SIMBOLO - Len(Me.Simboli(Me.iSimbolo3))) & " "
                Else
                    sRiga &= Me.Simboli(Me.iSimbolo3) & " "
                End If

                Braille.BrailleOutString(sRiga, Len(sRiga), False, 0, -1, -1)
                System.Windows.Forms.Application.DoEvents()
                Thread.Sleep(100)
                My.Computer.Audio.Play(My.Resources.crunch, AudioPlayMode.Background)
                System.Windows.Forms.Application.DoEvents()
            Next

            'terzo simbolo
            System.Threading.Thread.Sleep(100)
            Me.PlayResource("Toc", AudioPlayMode.WaitToComplete)
            Speech.SayString(Me.Simboli(Me.iSimbolo3), 0)

            'calcola punteggio
            Me.iPunteggio = Me.CalcolaPunteggio()
            If Me.iPunteggio > 0 Then
                System.Threading.Thread.Sleep(100)
                Me.PlayResource("Win", AudioPlayMode.WaitToComplete)
            Else
                System.Threading.Thread.Sleep(100)
                Me.PlayResource("axe_throw", AudioPlayMode.WaitToComplete)
            End If

            System.Threading.Thread.Sleep(1000)
        Catch ex As Exception
            ' Any failure during the spin sets the multiplier to 1, so the payout formula gives 0
            ' and the stake is returned.
            Me.iPunteggio = 1
        End Try

    End Sub

    'Gestisce PlayResource
    Private Sub PlayResource(ByVal sRisorsa As String, ByVal iAudioMode As AudioPlayMode)
        ' Maps a sound name to its resource; a name not listed plays nothing, and playback errors
        ' are swallowed so a sound problem never stops the game.
        Try
            Select Case sRisorsa
                Case "Win"
                    My.Computer.Audio.Play(My.Resources.Win, iAudioMode)
                Case "axe_throw"
                    My.Computer.Audio.Play(My.Resources.axe_throw, iAudioMode)
                Case "Toc"
                    My.Computer.Audio.Play(My.Resources.Toc, iAudioMode)
                Case "crunch"
                    My.Computer.Audio.Play(My.Resources.crunch, iAudioMode)
                Case "InsertsCoins"
                    My.Computer.Audio.Play(My.Resources.InsertsCoins, iAudioMode)
                Case "handle"
                    My.Computer.Audio.Play(My.Resources.handle, iAudioMode)
                Case "gameover"
                    My.Computer.Audio.Play(My.Resources.gameover, iAudioMode)
            End Select
            ' Pending window messages are processed after every sound so the form repaints between
            ' the blocking calls.
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

    'calcolo punteggio
    Private Function CalcolaPunteggio() As Integer
        Dim iPnt As Integer = 0
        Dim iSim As Integer = 0
        Dim iTrovato As Integer = -1
        ' Only three equal reels, or equal reels 1 and 2, score; a match between reels 2 and 3
        ' alone scores 0.
        If Me.iSimbolo1 = Me.iSimbolo2 And Me.iSimbolo2 = Me.iSimbolo3 Then
            iSim = 3
        ElseIf Me.iSimbolo1 = Me.iSimbolo2 Then
            iSim = 2
            iTrovato = Me.iSimbolo1
        End If

        ' Three of a kind pays from 10 for Bar down to 4 for Arancia.
        If iSim = 3 Then
            Select Case Me.Simboli(Me.iSimbolo1)
                Case "Bar"
                    iPnt = 10
                Case "Mela"
                    iPnt = 9
                Case "Banana"
                    iPnt = 8
                Case "Uva"
                    iPnt = 7
                Case "Limone"
                    iPnt = 6
                Case "Anguria"
                    iPnt = 5
                Case "Arancia"
                    iPnt = 4
            End Select

        ElseIf iSim = 2 Then
            ' Any pair pays 3 whatever the symbol; iTrovato keeps its -1 only when this branch is
            ' not reached.
            Select Case Me.Simboli(iTrovato)
                Case "Bar"
                    iPnt = 3
                Case "Mela"
                    iPnt = 3
                Case "Banana"
                    iPnt = 3
                Case "Uva"
                    iPnt = 3
                Case "Limone"
                    iPnt = 3
                Case "Anguria"
                    iPnt = 3
                Case "Arancia"
                    iPnt = 3
            End Select
        End If

        Return iPnt
    End Function

    Private Sub SlotMachine_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown

    End Sub

    Private Sub SlotMachine_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Select Case e.KeyChar
            ' Enter is matched so it does nothing here; only Escape acts.
            Case Chr(Keys.Enter)
            Case Chr(Keys.Escape)
                ' Escape only asks to quit outside a spin; a yes just raises the flag, and the
                ' betting loop confirms again before closing.
                If bStaGirandoLaRuota = False Then
                    Dim sn As New SiNo
                    sn.sLabel = "Vuoi uscire dal gioco?"
                    sn.ShowDialog()
                    If sn.sResult = Common.gsMsg_Si Then
                        bUscitaForzata = True
                    End If
                End If
        End Select
    End Sub
End Class
