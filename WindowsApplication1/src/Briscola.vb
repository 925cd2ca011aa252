' Plays briscola between the user and the computer, running whole games synchronously from the
' form's Shown event through a chain of modal dialogs. Gioca lays out the 40-card deck with
' CreaMazzoDiCarte, deals and turns up the trump card with DaiLeCarte, then loops over tricks: the
' leader's card comes from ComputerEstraiUnaCartadaGiocarePerPrimo or a selection dialog, the
' reply from the other side, CartaVince settles the trick, and both cards go to the winner's pile
' before the hands draw back to three while the deck lasts. The hands, deck, piles, table flags
' and semeBriscola are form fields shared by the strategy, scoring and drawing code, so DaiLeCarte
' must run before any of them and AggiornaCarteAVideo after each change. Card order comes from
' GetPuntiCarta, with GetNumeroLiscio breaking ties among zero-point cards, and the result is the
' user's pile total out of 120.
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Hands, deck and piles are ArrayLists of boxed Carta values, so ArrayList.Remove finds a card by
''' comparing its rank and suit fields rather than by reference.
''' </summary>
Public Class Briscola
    Inherits Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' Read only by Briscola_Shown, which uses it to maximize the form when Common.bFullScreen is
    ''' set.
    ''' </summary>
    Private statoForm As FormState = New FormState

    ''' <summary>
    ''' GetNomeRisorsa appends "1" to every image name when this is exactly "Piacentine"; any other
    ''' value, including the default, uses the unsuffixed names.
    ''' </summary>
    Private tipoCarte As String = "Napoletane" 'Piacentine o Napoletane
    ''' <summary>
    ''' Single source for every random card choice in the game, reached through GetRandom: dealing,
    ''' drawing and the strategies' final random picks.
    ''' </summary>
    Private Generator As System.Random = New System.Random

    ''' <summary>
    ''' Points in the user's pile, recomputed from CartePozzoGiocatore after each trick rather than
    ''' added to, so it always matches the pile.
    ''' </summary>
    Private puntiGiocatore As Integer = 0
    ''' <summary>
    ''' Last score shown to the user; a trick message carries the score line only when
    ''' puntiGiocatore differs from it, e.g. a trick of two lisci adds 0 points and the line is left
    ''' out.
    ''' </summary>
    Private puntiGiocatoreManoPrecedente As Integer = 0

    ''' <summary>
    ''' Trick counter, set to 1 at the start of each game and increased once after every trick.
    ''' </summary>
    Private numeroMano As Integer = 1


    ''' <summary>
    ''' Cards not yet dealt; the face-up trump card is kept apart in cartaScopertaSulTavolo and is
    ''' not in this list.
    ''' </summary>
    Private CarteMazzo As ArrayList
    ''' <summary>
    ''' Computer's hand, at most three cards; the strategy functions remove the card they return
    ''' from this list themselves.
    ''' </summary>
    Private CartePC As ArrayList
    ''' <summary>
    ''' User's hand; its order is both the order of the three picture boxes and the order of the
    ''' choices in the selection dialog.
    ''' </summary>
    Private CarteGiocatore As ArrayList
    ''' <summary>
    ''' Card led in the current trick, meaningful only while bCartaInTavola is True; a Structure
    ''' can't be Nothing, so the reset after each trick leaves it holding its default value.
    ''' </summary>
    Private CartaInTavola As Carta
    Private bCartaInTavola As Boolean = False

    ''' <summary>
    ''' Reply to the led card; AggiornaCarteAVideo draws the two-card overlay only while
    ''' bCartaInTavolaRisposta is True.
    ''' </summary>
    Private CartaInTavolaRisposta As Carta
    Private bCartaInTavolaRisposta As Boolean = False

    ''' <summary>
    ''' Won cards: each trick adds the led card and the reply to the winner's list, so at the end of
    ''' a game the two piles hold all 40 cards and 120 points between them.
    ''' </summary>
    Private CartePozzoGiocatore As ArrayList
    Private CartePozzoPC As ArrayList

    ''' <summary>
    ''' Read by CartaDiBriscola, TreDiBriscola, AssoDiBriscola and the strategy functions. It is valid only after
    ''' DaiLeCarte.
    ''' </summary>
    Private semeBriscola As Semi

    ''' <summary>
    ''' Face-up card drawn by DaiLeCarte after the hands; its suit fixes semeBriscola for the whole
    ''' game.
    ''' </summary>
    Private cartaScopertaSulTavolo As Carta
    ''' <summary>
    ''' True while the face-up card lies on the table; cleared in Gioca when the card is handed to a
    ''' player, which makes AggiornaCarteAVideo hide its picture.
    ''' </summary>
    Private bCartaScopertaSulTavolo As Boolean

    ''' <summary>
    ''' Denari is 0, and Due in Carte is 0 too, so a default Carta (New Carta or Nothing) is the Due
    ''' of Denari.
    ''' </summary>
    Public Enum Semi
        Denari = 0
        Coppe = 1
        Bastoni = 2
        Spade = 3
    End Enum

    ''' <summary>
    ''' The declared order is not playing strength: Tre sits just above Due here but is the second
    ''' strongest card, so ranking goes through GetPuntiCarta and GetNumeroLiscio, not these values.
    ''' </summary>
    Public Enum Carte
        Due = 0
        Tre = 1
        Quattro = 2
        Cinque = 3
        Sei = 4
        Sette = 5
        Fante = 6
        Cavallo = 7
        Re = 8
        Asso = 9
    End Enum

    ''' <summary>
    ''' A value type: each ArrayList.Add stores a boxed copy, and two Carta values are equal when
    ''' both rank and suit match, which is how Remove locates a card.
    ''' </summary>
    Public Structure Carta
        Dim carta As Carte
        Dim seme As Semi
    End Structure

    ''' <summary>
    ''' Builds the display name as the localized rank text, one space, then the localized suit text,
    ''' e.g. the Asso of Coppe gives gsMsg_CartaAssoDi, a space and gsMsg_SemeCoppe.
    ''' </summary>
    Public Function GetNomeCarta(ByVal c As Carta) As String
        GetNomeCarta = ""
        Select Case c.carta
            Case Carte.Due
                GetNomeCarta = Common.gsMsg_CartaDueDi + " "
            Case Carte.Tre
                GetNomeCarta = Common.gsMsg_CartaTreDi + " "
            Case Carte.Quattro
                GetNomeCarta = Common.gsMsg_CartaQuattroDi + " "
            Case Carte.Cinque
                GetNomeCarta = Common.gsMsg_CartaCinqueDi + " "
            Case Carte.Sei
                GetNomeCarta = Common.gsMsg_CartaSeiDi + " "
            Case Carte.Sette
                GetNomeCarta = Common.gsMsg_CartaSetteDi + " "
            Case Carte.Fante
                GetNomeCarta = Common.gsMsg_CartaFanteDi + " "
            Case Carte.Cavallo
                GetNomeCarta = Common.gsMsg_CartaCavalloDi + " "
            Case Carte.Re
                GetNomeCarta = Common.gsMsg_CartaReDi + " "
            Case Carte.Asso
                GetNomeCarta = Common.gsMsg_CartaAssoDi + " "
        End Select

        Select Case c.seme
            Case Semi.Bastoni
                GetNomeCarta = GetNomeCarta + Common.gsMsg_SemeBastoni
            Case Semi.Coppe
                GetNomeCarta = GetNomeCarta + Common.gsMsg_SemeCoppe
            Case Semi.Denari
                GetNomeCarta = GetNomeCarta + Common.gsMsg_SemeDenari
            Case Semi.Spade
                GetNomeCarta = GetNomeCarta + Common.gsMsg_SemeSpade
        End Select

    End Function

    ''' <summary>
    ''' These values put 4 × (11 + 10 + 4 + 3 + 2) = 120 points in the deck, the total that the
    ''' end-of-game check and the strategy's 60-point test split in half.
    ''' </summary>
    Private Function GetPuntiCarta(ByVal c As Carta) As Integer
        Select Case c.carta
            Case Carte.Due
                GetPuntiCarta = 0
            Case Carte.Tre
                GetPuntiCarta = 10
            Case Carte.Quattro
                GetPuntiCarta = 0
            Case Carte.Cinque
                GetPuntiCarta = 0
            Case Carte.Sei
                GetPuntiCarta = 0
            Case Carte.Sette
                GetPuntiCarta = 0
            Case Carte.Fante
                GetPuntiCarta = 2
            Case Carte.Cavallo
                GetPuntiCarta = 3
            Case Carte.Re
                GetPuntiCarta = 4
            Case Carte.Asso
                GetPuntiCarta = 11
            ' Reached only by an integer outside the Carte values, which then counts as a
            ' zero-point card.
            Case Else
                GetPuntiCarta = 0
        End Select
    End Function

    ''' <summary>
    ''' Face number used only when two cards tie on points, that is between zero-point cards; Tre
    ''' and the figures return -1 because their points already separate them.
    ''' </summary>
    Private Function GetNumeroLiscio(ByVal c As Carta) As Integer
        Select Case c.carta
            Case Carte.Due
                GetNumeroLiscio = 2
            Case Carte.Quattro
                GetNumeroLiscio = 4
            Case Carte.Cinque
                GetNumeroLiscio = 5
            Case Carte.Sei
                GetNumeroLiscio = 6
            Case Carte.Sette
                GetNumeroLiscio = 7
            Case Else
                GetNumeroLiscio = -1
        End Select
    End Function

    ''' <summary>
    ''' Equals the 10 ranks times 4 suits that CreaMazzoDiCarte adds.
    ''' </summary>
    Private Const NUMERO_CARTE_TOTALI As Integer = 40

    ''' <summary>
    ''' Fills a fresh CarteMazzo in fixed rank-then-suit order; no shuffle is needed because every
    ''' draw takes a random index.
    ''' </summary>
    Private Sub CreaMazzoDiCarte()
        ' c is a Structure, so each Add boxes a copy and the later changes to c leave the cards
        ' already in the list untouched.
        Dim c As Carta
        CarteMazzo = New ArrayList

        CarteMazzo.Clear()


        c.carta = Carte.Due

        c.seme = Semi.Bastoni
        CarteMazzo.Add(c)
        c.seme = Semi.Coppe
        CarteMazzo.Add(c)
        c.seme = Semi.Denari
        CarteMazzo.Add(c)
        c.seme = Semi.Spade
        CarteMazzo.Add(c)

        c.carta = Carte.Tre

        c.seme = Semi.Bastoni
        CarteMazzo.Add(c)
        c.seme = Semi.Coppe
        CarteMazzo.Add(c)
        c.seme = Semi.Denari
        CarteMazzo.Add(c)
        c.seme = Semi.Spade
        CarteMazzo.Add(c)

        c.carta = Carte.Quattro

        c.seme = Semi.Bastoni
        CarteMazzo.Add(c)
        c.seme = Semi.Coppe
        CarteMazzo.Add(c)
        c.seme = Semi.Denari
        CarteMazzo.Add(c)
        c.seme = Semi.Spade
        CarteMazzo.Add(c)

        c.carta = Carte.Cinque

        c.seme = Semi.Bastoni
        CarteMazzo.Add(c)
        c.seme = Semi.Coppe
        CarteMazzo.Add(c)
        c.seme = Semi.Denari
        CarteMazzo.Add(c)
        c.seme = Semi.Spade
        CarteMazzo.Add(c)

        c.carta = Carte.Sei

        c.seme = Semi.Bastoni
        CarteMazzo.Add(c)
        c.seme = Semi.Coppe
        CarteMazzo.Add(c)
        c.seme = Semi.Denari
        CarteMazzo.Add(c)
        c.seme = Semi.Spade
        CarteMazzo.Add(c)

        c.carta = Carte.Sette

        c.seme = Semi.Bastoni
        CarteMazzo.Add(c)
        c.seme = Semi.Coppe
        CarteMazzo.Add(c)
        c.seme = Semi.Denari
        CarteMazzo.Add(c)
        c.seme = Semi.Spade
        CarteMazzo.Add(c)

        c.carta = Carte.Fante

        c.seme = Semi.Bastoni
        CarteMazzo.Add(c)
        c.seme = Semi.Coppe
        CarteMazzo.Add(c)
        c.seme = Semi.Denari
        CarteMazzo.Add(c)
        c.seme = Semi.Spade
        CarteMazzo.Add(c)

        c.carta = Carte.Cavallo

        c.seme = Semi.Bastoni
        CarteMazzo.Add(c)
        c.seme = Semi.Coppe
        CarteMazzo.Add(c)
        c.seme = Semi.Denari
        CarteMazzo.Add(c)
        c.seme = Semi.Spade
        CarteMazzo.Add(c)

        c.carta = Carte.Re

        c.seme = Semi.Bastoni
        CarteMazzo.Add(c)
        c.seme = Semi.Coppe
        CarteMazzo.Add(c)
        c.seme = Semi.Denari
        CarteMazzo.Add(c)
        c.seme = Semi.Spade
        CarteMazzo.Add(c)

        c.carta = Carte.Asso

        c.seme = Semi.Bastoni
        CarteMazzo.Add(c)
        c.seme = Semi.Coppe
        CarteMazzo.Add(c)
        c.seme = Semi.Denari
        CarteMazzo.Add(c)
        c.seme = Semi.Spade
        CarteMazzo.Add(c)

    End Sub

    ''' <summary>
    ''' Returns an integer from Min to Max inclusive; Random.Next excludes its upper bound, hence
    ''' Max + 1. E.g. GetRandom(0, 2) yields 0, 1 or 2.
    ''' </summary>
    Private Function GetRandom(ByVal Min As Integer, ByVal Max As Integer) As Integer
        Randomize()
        Return Generator.Next(Min, Max + 1)
    End Function
    ''' <summary>
    ''' Takes a uniformly chosen card out of CarteMazzo and returns it; on an empty deck it changes
    ''' nothing and returns a default Carta, so callers check CarteMazzo.Count first, as Gioca does
    ''' before each draw.
    ''' </summary>
    Public Function EstraiUnaCartaDalMazzoACaso() As Carta
        Dim num As Integer
        Dim numeroCartePresenti As Integer
        Dim cartaSpostataDalMazzo As Carta

        numeroCartePresenti = CarteMazzo.Count
        If numeroCartePresenti > 0 Then
            'prendi una carta a caso dal mazzo
            num = GetRandom(0, numeroCartePresenti - 1)


            cartaSpostataDalMazzo = CType(CarteMazzo(num), Carta)
            ' Remove deletes the first element equal to the picked value; the deck holds each rank
            ' and suit pair once, so this is exactly the card at num.
            CarteMazzo.Remove(cartaSpostataDalMazzo)
            EstraiUnaCartaDalMazzoACaso = cartaSpostataDalMazzo
        Else
            EstraiUnaCartaDalMazzoACaso = New Carta
        End If

    End Function

    ''' <summary>
    ''' Same draw as EstraiUnaCartaDalMazzoACaso, but on the list passed in, which loses the chosen
    ''' card; an empty list returns a default Carta and is left as it is.
    ''' </summary>
    Public Function EstraiUnaCartaACaso(ByRef elencoCarte As ArrayList) As Carta
        Dim num As Integer
        Dim numeroCartePresenti As Integer
        Dim cartaSpostataDalMazzo As Carta

        numeroCartePresenti = elencoCarte.Count
        If numeroCartePresenti > 0 Then
            'prendi una carta a caso dall'elenco carte
            num = GetRandom(0, numeroCartePresenti - 1)

            cartaSpostataDalMazzo = CType(elencoCarte(num), Carta)
            elencoCarte.Remove(cartaSpostataDalMazzo)
            EstraiUnaCartaACaso = cartaSpostataDalMazzo
        Else
            EstraiUnaCartaACaso = New Carta
        End If
    End Function


    ' definizione di carta di briscola (semebriscola è una 
    ' variabile gloabale al gioco, quindi non va usato come
    ' parametro)
    Public Function CartaDiBriscola(ByVal c As Carta) As Boolean
        ' Every category test below starts from this comparison, so the value of semeBriscola
        ' decides at once which cards count as carichi, lisci or figures.
        If c.seme = semeBriscola Then
            CartaDiBriscola = True
        Else
            CartaDiBriscola = False
        End If
    End Function
    ' definizione di tre di briscola
    Public Function TreDiBriscola(ByVal c As Carta) As Boolean
        ' Only one card can match: the Tre in the trump suit, which ranks second among trumps.
        If c.seme = semeBriscola And c.carta = Carte.Tre Then
            TreDiBriscola = True
        Else
            TreDiBriscola = False
        End If
    End Function
    ' definizione di asso di briscola
    Public Function AssoDiBriscola(ByVal c As Carta) As Boolean
        ' The trump Asso is the single strongest card of the game; no reply can take a trick it
        ' leads.
        If c.seme = semeBriscola And c.carta = Carte.Asso Then
            AssoDiBriscola = True
        Else
            AssoDiBriscola = False
        End If
    End Function
    ' definizione di carico: può essere
    ' - un asso o un tre
    ' - non di briscola
    Public Function Carico(ByVal c As Carta) As Boolean
        If CartaDiBriscola(c) Then
            Carico = False
        Else
            ' Carico, Liscio and FiguraNonDiBriscola split the non-trump cards into three disjoint
            ' groups: Asso and Tre, 2/4/5/6/7, and Fante/Cavallo/Re; the strategies try these
            ' groups in different orders.
            If c.carta = Carte.Asso Or c.carta = Carte.Tre Then
                Carico = True
            Else
                Carico = False
            End If
        End If
    End Function
    ' definizione di carta liscia: può essere
    ' - una carta da 2 a 7 (escluso il tre)
    ' - non di briscola
    Public Function Liscio(ByVal c As Carta) As Boolean
        ' A trump 2 to 7 is not a liscio here; the strategies reach such cards only through the
        ' trump searches or the final random pick.
        If CartaDiBriscola(c) Then
            Liscio = False
        Else
            If c.carta = Carte.Due Or
                c.carta = Carte.Quattro Or
                c.carta = Carte.Cinque Or
                c.carta = Carte.Sei Or
                c.carta = Carte.Sette _
            Then
                Liscio = True
            Else
                Liscio = False
            End If
        End If
    End Function

    ' definizione di figure
    ' - non di briscola
    Public Function FiguraNonDiBriscola(ByVal c As Carta) As Boolean
        If CartaDiBriscola(c) Then
            FiguraNonDiBriscola = False
        Else
            ' Figures are worth 2, 3 or 4 points, between the zero-point lisci and the 10 and 11
            ' point carichi.
            If c.carta = Carte.Fante Or
                c.carta = Carte.Cavallo Or
                c.carta = Carte.Re Then
                FiguraNonDiBriscola = True
            Else
                FiguraNonDiBriscola = False
            End If

        End If
    End Function

    ' definizione di figure
    ' - di briscola
    Public Function FiguraDiBriscola(ByVal c As Carta) As Boolean
        ' Called only to classify the user's lead when it is a trump, choosing the figure branch
        ' of the computer's reply.
        If Not CartaDiBriscola(c) Then
            FiguraDiBriscola = False
        Else
            If c.carta = Carte.Fante Or
                c.carta = Carte.Cavallo Or
                c.carta = Carte.Re Then
                FiguraDiBriscola = True
            Else
                FiguraDiBriscola = False
            End If

        End If
    End Function

    ' trova la briscola piu' piccola nell'elenco di carte
    ' restituisce l'indice nell'arraylist
    Public Function TrovaLaBriscolaPiuPiccola(ByVal elencoCarte As ArrayList) As Integer
        ' Scans once and keeps the lowest trump seen: CartaPiuAlta(current, candidate) True means
        ' the candidate is lower, so it takes over. E.g. trump Re at 0, trump 4 at 1, non-trump
        ' Asso at 2: Re is taken, the 4 replaces it, result 1. Returns -1 when the list has no
        ' trump.
        Dim ctemp As Carta
        TrovaLaBriscolaPiuPiccola = -1
        ' Read only after the result has left -1, so its initial default value never affects the
        ' outcome.
        Dim nBriscolaPiccolaTrovata As Carta

        For i As Integer = 0 To elencoCarte.Count - 1
            ctemp = CType(elencoCarte.Item(i), Carta)
            If CartaDiBriscola(ctemp) Then
                If TrovaLaBriscolaPiuPiccola <> -1 Then
                    If CartaPiuAlta(nBriscolaPiccolaTrovata, ctemp) Then
                        TrovaLaBriscolaPiuPiccola = i
                        nBriscolaPiccolaTrovata = ctemp
                    End If
                Else
                    TrovaLaBriscolaPiuPiccola = i
                    nBriscolaPiccolaTrovata = ctemp
                End If
            End If
        Next
    End Function

    ' trova la carta piu' piccola nell'elenco di carte
    ' restituisce l'indice nell'arraylist
    '
    ' le carte di briscola, in questa funzione sono ESCLUSE
    Public Function TrovaLaPiuPiccolaNonDiBriscola(ByVal elencoCarte As ArrayList) As Integer
        ' Same scan as TrovaLaBriscolaPiuPiccola over non-trump cards, ignoring suit: with trump
        ' Spade, [Re di Coppe, 5 di Bastoni, Asso di Spade] gives 1, since the 5 ranks below the
        ' Re and the Asso is trump. Returns -1 for an empty or all-trump list.
        Dim ctemp As Carta
        TrovaLaPiuPiccolaNonDiBriscola = -1
        Dim nCartaPiccolaTrovata As Carta

        For i As Integer = 0 To elencoCarte.Count - 1
            ctemp = CType(elencoCarte.Item(i), Carta)
            If Not CartaDiBriscola(ctemp) Then
                If TrovaLaPiuPiccolaNonDiBriscola <> -1 Then
                    If CartaPiuAlta(nCartaPiccolaTrovata, ctemp) Then
                        TrovaLaPiuPiccolaNonDiBriscola = i
                        nCartaPiccolaTrovata = ctemp
                    End If
                Else
                    TrovaLaPiuPiccolaNonDiBriscola = i
                    nCartaPiccolaTrovata = ctemp
                End If
            End If
        Next
    End Function

    ' il computer estrae una carta dal suo mazzo con cui giocare il primo
    Public Function ComputerEstraiUnaCartadaGiocarePerPrimo(ByRef elencoCarte As ArrayList) As Carta
        ' Picks the computer's lead by trying groups in order and removing the chosen card: a
        ' non-trump, non-carico card that no unplayed card of its suit outranks, any liscio, any
        ' non-trump figure, the lowest trump below Tre and Asso, then a random card. The random
        ' step is reached only when the hand holds nothing but non-trump carichi and the trump Tre
        ' or Asso.
        Dim nCartaTemporanea As Carta
        Dim nIndiceCartaDaOttenere As Integer

        ' An empty hand returns Nothing, which for this Structure is the default Due of Denari
        ' rather than a missing value.
        If elencoCarte.Count > 0 Then
            'lo scopo e' ritrovare indietro tutte le carte passate al gioco:
            'quindi  prima consideriamo tutte quelle del mazzo e degli 
            'avversari, se aggiungiamo anche quelle sue...
            Dim elencoCartePassatealGioco As ArrayList

            ' Cards the user may still play or draw: CarteMazzo plus CarteGiocatore. The face-up
            ' trump, both piles and the computer's own hand are left out, so a higher card held by
            ' the computer doesn't block a lead.
            elencoCartePassatealGioco = New ArrayList
            elencoCartePassatealGioco.Clear()

            For i As Integer = 0 To CarteMazzo.Count - 1
                elencoCartePassatealGioco.Add(CarteMazzo(i))
            Next
            For i As Integer = 0 To CarteGiocatore.Count - 1
                elencoCartePassatealGioco.Add(CarteGiocatore(i))
            Next
            ' ok,ora abbiamo tutte le carte passate al gioco in un elenco temporaneo

            For i As Integer = 0 To elencoCarte.Count - 1
                ' E.g. with trump Spade and the Re di Coppe in hand: when neither the Asso nor the
                ' Tre of Coppe is in the temporary list, only a trump can take the Re, so it is
                ' led.
                nCartaTemporanea = CType(elencoCarte.Item(i), Carta)

                ' scartiamo per prima una carta che non sia un carico ne' una briscola
                If Not (Carico(nCartaTemporanea) Or CartaDiBriscola(nCartaTemporanea)) Then
                    ' solo se non esiste una carta piu alta dello stesso seme ancora in gioco
                    If Not EsisteUnaCartaPiuAltaStessoSemeInElenco(nCartaTemporanea, elencoCartePassatealGioco) Then
                        ' Removing and then leaving at once matters: a For loop fixes its upper
                        ' bound on entry, so continuing after Remove would index past the
                        ' shortened list.
                        elencoCarte.Remove(nCartaTemporanea)
                        ComputerEstraiUnaCartadaGiocarePerPrimo = nCartaTemporanea
                        Exit Function
                    End If
                End If
            Next
            ' Lisci carry no points, so leading one gives nothing away whoever takes the trick.
            For i As Integer = 0 To elencoCarte.Count - 1
                nCartaTemporanea = CType(elencoCarte.Item(i), Carta)
                ' scartiamo poi una carta liscia
                If Liscio(nCartaTemporanea) Then
                    elencoCarte.Remove(nCartaTemporanea)
                    ComputerEstraiUnaCartadaGiocarePerPrimo = nCartaTemporanea
                    Exit Function
                End If
            Next
            ' poi una figura (se ci sono ancora delle figure non di briscola)
            For i As Integer = 0 To elencoCarte.Count - 1
                nCartaTemporanea = CType(elencoCarte.Item(i), Carta)
                If FiguraNonDiBriscola(nCartaTemporanea) Then
                    elencoCarte.Remove(nCartaTemporanea)
                    ComputerEstraiUnaCartadaGiocarePerPrimo = nCartaTemporanea
                    Exit Function
                End If
            Next
            ' a questo punto tenta di buttare la briscola piu' piccola (tranne il tre e l'asso)
            nIndiceCartaDaOttenere = TrovaLaBriscolaPiuPiccola(CartePC)
            If nIndiceCartaDaOttenere <> -1 Then
                nCartaTemporanea = CType(elencoCarte(nIndiceCartaDaOttenere), Carta)
                If Not TreDiBriscola(nCartaTemporanea) And Not AssoDiBriscola(nCartaTemporanea) Then
                    elencoCarte.Remove(nCartaTemporanea)
                    ComputerEstraiUnaCartadaGiocarePerPrimo = nCartaTemporanea
                    Exit Function
                End If
            End If
            ' se è rimasto solo il tre e l'asso le sceglie di getto cosi
            ' ottiene il risultato che suppuntiamo il computer meriti finche 
            ' non diventa un tortellino....

            ' scegliamo casualmente una delle carte rimaste
            nIndiceCartaDaOttenere = GetRandom(0, elencoCarte.Count - 1)
            nCartaTemporanea = CType(elencoCarte(nIndiceCartaDaOttenere), Carta)
            elencoCarte.Remove(nCartaTemporanea)
            ComputerEstraiUnaCartadaGiocarePerPrimo = nCartaTemporanea
        Else
            ComputerEstraiUnaCartadaGiocarePerPrimo = Nothing
        End If

    End Function

    ''' <summary>
    ''' Chooses the computer's reply to the user's lead and removes it from elencocarte. It first
    ''' looks for a winning card that lifts the computer past 60 points, then branches on the kind
    ''' of lead (liscio, non-trump figure, carico, trump) with its own preference list; whatever no
    ''' branch settles ends in a random pick. Expects a non-empty hand and, for its TrovaLa...
    ''' steps, elencocarte being CartePC.
    ''' </summary>
    Public Function ComputerEstraiUnaCartadaGiocarePerSecondo(ByRef elencocarte As ArrayList, ByVal cartaGiocataDaAvversario As Carta) As Carta
        Dim nCartaTemporanea As Carta
        Dim nCartaPiuAltaStessoSeme As Carta
        Dim nCartaPiuAltaStessoSemeLiscio As Carta
        Dim nIndiceCartaDaOttenere As Integer
        Dim nPuntiPozzo As Integer
        Dim bTrovata As Boolean

        ' se posso vincere ottimizzando tutto : ho un asso e gli do' uno schiaffone
        ' questo serve a migliorare le strategie	
        nPuntiPozzo = ContaPuntiCarte(CartePozzoPC)
        For i As Integer = 0 To elencocarte.Count - 1
            nCartaTemporanea = CType(elencocarte.Item(i), Carta)
            ' The led card is the first argument, so CartaVince returning False means this reply
            ' takes the trick.
            If Not CartaVince(cartaGiocataDaAvversario, nCartaTemporanea, semeBriscola) Then
                ' il computer puo' vincere questa mano, quindi, per le strategie
                ' vediamo se sta gia' facendo molti punti, se è gia' superiore a 60 sicuramente
                ' io sarò in perdita: quindi è inutile fare il furbo, meltio sparare il tuono piu'
                ' grande nello schiaffone, (cioe' il valore di cartaGiocataDaAvversario +
                ' la carta che passera' (quella con cui vince))
                If nPuntiPozzo + GetPuntiCarta(nCartaTemporanea) + GetPuntiCarta(cartaGiocataDaAvversario) > 60 Then
                    elencocarte.Remove(nCartaTemporanea)
                    ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                    Exit Function
                End If
            End If
        Next


        ' se hanno messo una carta liscia...
        If Liscio(cartaGiocataDaAvversario) Then
            ' i.	Se ho una carta dello stesso seme, piu' alta, la gioco
            Dim bTrovataLiscio As Boolean = False
            ' Looks for a same-suit card above the led liscio; a Tre is played at once, otherwise
            ' the highest such card is kept. E.g. led 5 di Coppe holding Re and Asso di Coppe: the
            ' Re is kept, then the Asso replaces it and is played. The lead is non-trump, so these
            ' cards are too.
            For i As Integer = 0 To elencocarte.Count - 1
                nCartaTemporanea = CType(elencocarte(i), Carta)
                If nCartaTemporanea.seme = cartaGiocataDaAvversario.seme Then
                    If CartaPiuAlta(nCartaTemporanea, cartaGiocataDaAvversario) Then
                        If nCartaTemporanea.carta = Carte.Tre Then
                            elencocarte.Remove(nCartaTemporanea)
                            ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                            Exit Function
                        Else
                            If bTrovataLiscio Then
                                ' Replaces the kept card only with a stronger one, so the loop
                                ' ends holding the highest same-suit card above the lead.
                                If CartaPiuAlta(nCartaTemporanea, nCartaPiuAltaStessoSemeLiscio) Then
                                    nCartaPiuAltaStessoSemeLiscio = nCartaTemporanea
                                End If
                            Else
                                bTrovataLiscio = True
                                nCartaPiuAltaStessoSemeLiscio = nCartaTemporanea
                            End If
                        End If
                    End If
                End If
            Next
            If bTrovataLiscio Then
                elencocarte.Remove(nCartaPiuAltaStessoSemeLiscio)
                ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaPiuAltaStessoSemeLiscio
                Exit Function
            End If

            ' g.	Se ho un liscio, lo gioco	
            For i As Integer = 0 To elencocarte.Count - 1
                nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                If Liscio(nCartaTemporanea) Then
                    elencocarte.Remove(nCartaTemporanea)
                    ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                    Exit Function
                End If
            Next

            ' ciclo x trovare la prima figura non briscola
            ' f.	Se ho una figura non di briscola, la gioco
            For i As Integer = 0 To elencocarte.Count - 1
                nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                If FiguraNonDiBriscola(nCartaTemporanea) Then
                    elencocarte.Remove(nCartaTemporanea)
                    ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                    Exit Function
                End If
            Next
            ' j.	Infine cerco di buttare la briscola piccola, il tre e l'asso vanno buttati 
            ' come ultima carta
            nIndiceCartaDaOttenere = TrovaLaBriscolaPiuPiccola(CartePC)
            If nIndiceCartaDaOttenere <> -1 Then
                nCartaTemporanea = CType(elencocarte(nIndiceCartaDaOttenere), Carta)
                If Not TreDiBriscola(nCartaTemporanea) And Not AssoDiBriscola(nCartaTemporanea) Then
                    elencocarte.Remove(nCartaTemporanea)
                    ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                    Exit Function
                End If
            End If
            ' se è rimasto solo il tre e l'asso le sceglie di getto cosi
            ' ottiene il risultato che suppuntiamo il computer meriti finche 
            ' non diventa un tortellino....
        End If

        ' caso 2 :quando chi apre mette uno qualunque di figura
        ' figure non di briscola
        ' ho briscola : cerco se ho una briscola piu' grande (di figura ovviamente)
        ' e se la trovo la butto.
        ' se non la trovo cerco la piu' piccola delle briscole ... il 3-Dd escluso

        ' cerco dunque il 3 di briscola (ma solo se l'avversario mette una carta liscia potrò poi 
        ' meditare di rompere psicologicamente (solo nel caso di 
        ' liscio, ovviamente)
        If FiguraNonDiBriscola(cartaGiocataDaAvversario) Then

            ' c.	se ho una carta della stessa seme, di valore piu' alto
            bTrovata = False
            ' Same same-suit search as for a liscio lead: a Tre at once, else the highest card
            ' above the figure. E.g. led Fante di Bastoni holding Cavallo and Asso di Bastoni: the
            ' Asso is played.
            For i As Integer = 0 To elencocarte.Count - 1
                nCartaTemporanea = CType(elencocarte(i), Carta)
                If nCartaTemporanea.seme = cartaGiocataDaAvversario.seme Then
                    If CartaPiuAlta(nCartaTemporanea, cartaGiocataDaAvversario) Then
                        If nCartaTemporanea.carta = Carte.Tre Then
                            elencocarte.Remove(nCartaTemporanea)
                            ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                            Exit Function
                        Else
                            If bTrovata Then
                                If CartaPiuAlta(nCartaTemporanea, nCartaPiuAltaStessoSeme) Then
                                    nCartaPiuAltaStessoSeme = nCartaTemporanea
                                End If
                            Else
                                bTrovata = True
                                nCartaPiuAltaStessoSeme = nCartaTemporanea
                            End If
                        End If
                    End If
                End If
            Next
            If bTrovata Then
                elencocarte.Remove(nCartaPiuAltaStessoSeme)
                ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaPiuAltaStessoSeme
                Exit Function
            End If

            '                d.	Cerco di buttare la briscola piu' piccola
            nIndiceCartaDaOttenere = TrovaLaBriscolaPiuPiccola(CartePC)
            If nIndiceCartaDaOttenere <> -1 Then
                nCartaTemporanea = CType(elencocarte(nIndiceCartaDaOttenere), Carta)
                If Not TreDiBriscola(nCartaTemporanea) And Not AssoDiBriscola(nCartaTemporanea) Then
                    elencocarte.Remove(nCartaTemporanea)
                    ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                    Exit Function
                End If
            End If
            'e.	Se ho un liscio, lo gioco
            For i As Integer = 0 To elencocarte.Count - 1
                nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                If Liscio(nCartaTemporanea) Then
                    elencocarte.Remove(nCartaTemporanea)
                    ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                    Exit Function
                End If
            Next

            ' b.	Se ho un tre,.. nel qual caso lo gioco per rompere
            For i As Integer = 0 To elencocarte.Count - 1
                nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                If TreDiBriscola(nCartaTemporanea) Then
                    elencocarte.Remove(nCartaTemporanea)
                    ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                    Exit Function
                End If
            Next

            ' a.	gioco una figura non di Briscola
            For i As Integer = 0 To elencocarte.Count - 1
                nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                If FiguraNonDiBriscola(nCartaTemporanea) Then
                    elencocarte.Remove(nCartaTemporanea)
                    ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                    Exit Function
                End If
            Next

            ' Last specific choice for a figure lead; a hand left with only non-trump carichi
            ' matches none of the later branches and reaches the random pick.
            For i As Integer = 0 To elencocarte.Count - 1
                nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                If AssoDiBriscola(nCartaTemporanea) Then
                    elencocarte.Remove(nCartaTemporanea)
                    ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                    Exit Function
                End If
            Next

        End If

        'carico
        If Carico(cartaGiocataDaAvversario) Then
            ' Only a Tre lead checks the same suit: the Asso is the one card of that suit above a
            ' Tre. Against an Asso lead no same-suit card wins, so it goes straight to the trump
            ' search.
            If cartaGiocataDaAvversario.carta = Carte.Tre Then
                For i As Integer = 0 To elencocarte.Count - 1
                    nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                    'a.	Se ho l'asso del seme sfruttalo. 
                    If nCartaTemporanea.carta = Carte.Asso And
                        nCartaTemporanea.seme = cartaGiocataDaAvversario.seme Then
                        elencocarte.Remove(nCartaTemporanea)
                        ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                        Exit Function
                    End If
                Next
            End If
            'b.	Se ho la briscola lo sfrutto x vincere

            nIndiceCartaDaOttenere = TrovaLaBriscolaPiuPiccola(CartePC)
            If nIndiceCartaDaOttenere <> -1 Then
                nCartaTemporanea = CType(elencocarte(nIndiceCartaDaOttenere), Carta)
                elencocarte.Remove(nCartaTemporanea)
                ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                Exit Function
            End If
            'c.	Sfrutto dei liscio

            For i As Integer = 0 To elencocarte.Count - 1
                nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                If Liscio(nCartaTemporanea) Then
                    elencocarte.Remove(nCartaTemporanea)
                    ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                    Exit Function
                End If
            Next

            'd.	per ultimo butto la piu' piccola non di briscola
            nIndiceCartaDaOttenere = TrovaLaPiuPiccolaNonDiBriscola(CartePC)
            If nIndiceCartaDaOttenere <> -1 Then
                nCartaTemporanea = CType(elencocarte(nIndiceCartaDaOttenere), Carta)
                elencocarte.Remove(nCartaTemporanea)
                ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                Exit Function
            End If
        End If
        ' caso 3 briscola
        ' se io eventualmente rompo  perdo, salvo pareggio (e moltissimo dipende dalla mano,
        ' quindi è proprio il caso di ragionare con l'umanita' e vedere il da farsi a seconda
        ' della presa precedente, ad esempio se rompe e io ho 3 assi e relative figure non butto 
        ' un asso ...idem con tre figure di briscola di seguito ecc..
        ' ha messo una briscola....
        If CartaDiBriscola(cartaGiocataDaAvversario) Then
            ' Trump 2 to 7 led: the order is lisci, non-trump figures, a trump the lead beats, a
            ' trump that beats the lead, then the lowest non-trump.
            If cartaGiocataDaAvversario.carta = Carte.Due Or
                cartaGiocataDaAvversario.carta = Carte.Quattro Or
                cartaGiocataDaAvversario.carta = Carte.Cinque Or
                cartaGiocataDaAvversario.carta = Carte.Sei Or
                cartaGiocataDaAvversario.carta = Carte.Sette _
            Then
                ' si mette a giocare soprattutto nel caso di carta liscia

                ' a.	Se ho un liscio lo metto in gioco, la massima perdita è 1/60 di punto (meno di una botta ).
                For i As Integer = 0 To elencocarte.Count - 1
                    nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                    If Liscio(nCartaTemporanea) Then
                        elencocarte.Remove(nCartaTemporanea)
                        ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                        Exit Function
                    End If
                Next

                ' ciclo x trovare la prima figura non briscola
                ' b.	Se ho una figura non di briscola (quindi non un tre  NDR)
                ' lo schiaffone consiste nella figura non di briscola e
                ' (se vinco)nella zecca, quindi è opportuno (dato che nel caso di briscola
                ' so che la mano servira' meglio dopo ) spararlo
                For i As Integer = 0 To elencocarte.Count - 1
                    nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                    If FiguraNonDiBriscola(nCartaTemporanea) Then
                        elencocarte.Remove(nCartaTemporanea)
                        ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                        Exit Function
                    End If
                Next

                ' c.	se ho una briscola e cosi facendo rompo lo faccio
                ' dato che una briscola mi permette di spararmi
                ' subito carta non di briscola

                For i As Integer = 0 To elencocarte.Count - 1
                    ' CartaVince(lead, card) True selects a trump that the led card outranks, i.e.
                    ' one that loses the trick. E.g. led 6 of trump holding the 4 of trump: both 0
                    ' points, 6 > 4, so the 4 is chosen.
                    nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                    If CartaDiBriscola(nCartaTemporanea) Then
                        If CartaVince(cartaGiocataDaAvversario, nCartaTemporanea, semeBriscola) Then
                            elencocarte.Remove(nCartaTemporanea)
                            ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                            Exit Function
                        End If
                    End If
                Next

                ' c.	e infine la butto nella lucida speranza non vinca.
                ' per ora la piu' piccola non di briscola

                For i As Integer = 0 To elencocarte.Count - 1
                    ' Arguments swapped: with both cards trump, CartaVince(card, lead) True means
                    ' the card outranks the lead and takes the trick.
                    nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                    If CartaDiBriscola(nCartaTemporanea) Then
                        If CartaVince(nCartaTemporanea, cartaGiocataDaAvversario, semeBriscola) Then
                            elencocarte.Remove(nCartaTemporanea)
                            ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                            Exit Function
                        End If
                    End If
                Next
                ' A different trump is either above or below the lead, so the two loops above have
                ' taken any trump in hand; this returns the lowest remaining non-trump and the
                ' branch always ends here for a non-empty hand.
                nIndiceCartaDaOttenere = TrovaLaPiuPiccolaNonDiBriscola(CartePC)
                If nIndiceCartaDaOttenere <> -1 Then
                    nCartaTemporanea = CType(elencocarte(nIndiceCartaDaOttenere), Carta)
                    elencocarte.Remove(nCartaTemporanea)
                    ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                    Exit Function
                End If
            Else
                ' Trump figure led: lisci first, then a trump that beats it, non-trump figures, a
                ' trump it beats, and finally the lowest non-trump, which is found whenever the
                ' hand is non-empty.
                If FiguraDiBriscola(cartaGiocataDaAvversario) Then
                    ' se ho un liscio, è conveniente mettere in gioco le figure, ma
                    ' solo se non sono in prossimita' del tortellino, in questo caso verifico che
                    ' l'avversario non possa vincere e aprire una seconda presa cosi da dmolestarlo con le figure (sognare per un attimo....)
                    For i As Integer = 0 To elencocarte.Count - 1
                        nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                        If Liscio(nCartaTemporanea) Then
                            elencocarte.Remove(nCartaTemporanea)
                            ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                            Exit Function
                        End If
                    Next
                    ' subito se io vinco faccio il colore senza provare...
                    For i As Integer = 0 To elencocarte.Count - 1
                        nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                        If CartaDiBriscola(nCartaTemporanea) Then
                            ' E.g. led Cavallo of trump (3 points): a Re (4), Tre or Asso of trump
                            ' outranks it and is played here.
                            If CartaVince(nCartaTemporanea, cartaGiocataDaAvversario, semeBriscola) Then
                                elencocarte.Remove(nCartaTemporanea)
                                ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                                Exit Function
                            End If
                        End If
                    Next

                    For i As Integer = 0 To elencocarte.Count - 1
                        nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                        If FiguraNonDiBriscola(nCartaTemporanea) Then
                            elencocarte.Remove(nCartaTemporanea)
                            ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                            Exit Function
                        End If
                    Next

                    For i As Integer = 0 To elencocarte.Count - 1
                        nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                        If CartaDiBriscola(nCartaTemporanea) Then
                            If CartaVince(cartaGiocataDaAvversario, nCartaTemporanea, semeBriscola) Then
                                elencocarte.Remove(nCartaTemporanea)
                                ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                                Exit Function
                            End If
                        End If
                    Next
                    nIndiceCartaDaOttenere = TrovaLaPiuPiccolaNonDiBriscola(CartePC)
                    If nIndiceCartaDaOttenere <> -1 Then
                        nCartaTemporanea = CType(elencocarte(nIndiceCartaDaOttenere), Carta)
                        elencocarte.Remove(nCartaTemporanea)
                        ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                        Exit Function
                    End If

                Else
                    ' se sei 3 cerco di rompere

                    If TreDiBriscola(cartaGiocataDaAvversario) Then
                        'Se ho l'asso di briscola lo metto in gioco
                        For i As Integer = 0 To elencocarte.Count - 1
                            ' Against the trump Tre only the trump Asso can win, so it is tried
                            ' before any card that would lose.
                            nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                            If AssoDiBriscola(nCartaTemporanea) Then
                                elencocarte.Remove(nCartaTemporanea)
                                ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                                Exit Function
                            End If
                        Next
                        ' se ho un liscio mi sparo psicologicamente
                        For i As Integer = 0 To elencocarte.Count - 1
                            nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                            If Liscio(nCartaTemporanea) Then
                                elencocarte.Remove(nCartaTemporanea)
                                ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                                Exit Function
                            End If
                        Next
                        ' se ho una figura non di briscola o lo sparo psicologicamente
                        For i As Integer = 0 To elencocarte.Count - 1
                            nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                            If FiguraNonDiBriscola(nCartaTemporanea) Then
                                elencocarte.Remove(nCartaTemporanea)
                                ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                                Exit Function
                            End If
                        Next
                        ' cerco di buttare la briscola piu' piccola
                        ' il tre e l'asso vanno buttati come ultima carta
                        nIndiceCartaDaOttenere = TrovaLaBriscolaPiuPiccola(CartePC)
                        ' With the Tre led and the Asso already tried above, any trump left is
                        ' below the Tre, so this search always finds one if a trump remains.
                        If nIndiceCartaDaOttenere <> -1 Then

                            nCartaTemporanea = CType(elencocarte(nIndiceCartaDaOttenere), Carta)
                            If Not TreDiBriscola(nCartaTemporanea) And Not AssoDiBriscola(nCartaTemporanea) Then
                                elencocarte.Remove(nCartaTemporanea)
                                ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                                Exit Function
                            End If
                        End If

                        ' se ho solo treasso di briscola cerco di buttare
                        ' una carta non di briscola
                        nIndiceCartaDaOttenere = TrovaLaPiuPiccolaNonDiBriscola(CartePC)
                        ' Reached with no trump in hand, so any non-empty hand yields a card here
                        ' and the Tre branch never falls through.
                        If nIndiceCartaDaOttenere <> -1 Then
                            nCartaTemporanea = CType(elencocarte(nIndiceCartaDaOttenere), Carta)
                            elencocarte.Remove(nCartaTemporanea)
                            ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                            Exit Function
                        End If
                    Else
                        ' caso 3; (che poi è il caso del cosiddetto coninciamo dal resto...) è un carico liscio

                        ' cerco di buttarmi un liscio. o una figura non
                        ' di briscola (qua è ancor meno strategico!!!....
                        For i As Integer = 0 To elencocarte.Count - 1
                            ' This branch handles the trump Asso led, which no reply can take:
                            ' lisci, then non-trump figures, then a low trump, then the lowest
                            ' non-trump.
                            nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                            If Liscio(nCartaTemporanea) Then
                                elencocarte.Remove(nCartaTemporanea)
                                ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                                Exit Function
                            End If
                        Next
                        For i As Integer = 0 To elencocarte.Count - 1
                            nCartaTemporanea = CType(elencocarte.Item(i), Carta)
                            If FiguraNonDiBriscola(nCartaTemporanea) Then
                                elencocarte.Remove(nCartaTemporanea)
                                ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                                Exit Function
                            End If
                        Next


                        ' cerco di buttare la briscola piu' piccola 
                        ' (non Asso e Tre 

                        nIndiceCartaDaOttenere = TrovaLaBriscolaPiuPiccola(CartePC)

                        If nIndiceCartaDaOttenere <> -1 Then
                            nCartaTemporanea = CType(elencocarte(nIndiceCartaDaOttenere), Carta)
                            If Not TreDiBriscola(nCartaTemporanea) And Not AssoDiBriscola(nCartaTemporanea) Then
                                elencocarte.Remove(nCartaTemporanea)
                                ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                                Exit Function
                            End If
                        End If

                        ' butto un liscio

                        nIndiceCartaDaOttenere = TrovaLaPiuPiccolaNonDiBriscola(CartePC)
                        ' Finds nothing only when the hand holds nothing but the trump Tre, which
                        ' then reaches the random pick below.
                        If nIndiceCartaDaOttenere <> -1 Then
                            nCartaTemporanea = CType(elencocarte(nIndiceCartaDaOttenere), Carta)
                            elencocarte.Remove(nCartaTemporanea)
                            ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
                            Exit Function
                        End If
                    End If

                End If
            End If
        End If
        ' se ti resta solo il tre ... il caso e' veramente interessante: gia micidiale allo sformamento della briscola!!!!
        ' coninciamo a giocare a briscola....

        ' scegliamo casualmente una delle carte rimaste
        nIndiceCartaDaOttenere = GetRandom(0, elencocarte.Count - 1)
        nCartaTemporanea = CType(elencocarte(nIndiceCartaDaOttenere), Carta)
        elencocarte.Remove(nCartaTemporanea)
        ComputerEstraiUnaCartadaGiocarePerSecondo = nCartaTemporanea
    End Function
    ''' <summary>
    ''' Deals three cards each, alternating and starting with the computer. It then turns up one
    ''' more card, whose suit becomes the trump. That card stays out of the deck until the last draw
    ''' gives it to a hand. semeBriscola must be set here before any strategy or CartaDiBriscola() call.
    ''' </summary>
    Private Sub DaiLeCarte()
        Dim mCarta As Carta
        Dim i As Integer

        ' Fresh lists on every deal, so nothing carries over from the previous game.
        CartePC = New ArrayList
        CartePC.Clear()
        CarteGiocatore = New ArrayList
        CarteGiocatore.Clear()

        ' Three rounds of two draws take 6 cards; the face-up card below makes 7, leaving 33 in
        ' CarteMazzo.
        For i = 0 To 2
            mCarta = EstraiUnaCartaDalMazzoACaso()
            CartePC.Add(mCarta)
            mCarta = EstraiUnaCartaDalMazzoACaso()
            CarteGiocatore.Add(mCarta)
        Next
        ' The piles start empty each game, so ContaPuntiCarte begins from 0 for both players.
        CartePozzoGiocatore = New ArrayList
        CartePozzoGiocatore.Clear()
        CartePozzoPC = New ArrayList
        CartePozzoPC.Clear()

        ' Nothing gives the default Carta here; whether a card is really on the table is told only
        ' by bCartaInTavola.
        CartaInTavola = Nothing
        bCartaInTavola = False
        ' With 33 cards left the deck count is odd: after 16 tricks with two draws one card
        ' remains, the next trick's first drawer takes it and this card completes the other hand.
        cartaScopertaSulTavolo = EstraiUnaCartaDalMazzoACaso()
        semeBriscola = cartaScopertaSulTavolo.seme
        bCartaScopertaSulTavolo = True
    End Sub

    ''' <summary>
    ''' Maps a card to its image resource name: underscore, rank code, suit letter, e.g. the Cavallo
    ''' of Coppe gives "_CC" and the Asso of Denari "_AD", which becomes "_AD1" when tipoCarte is
    ''' "Piacentine". AggiornaCarteAVideo loads images by this name, so it must match the resource
    ''' names exactly.
    ''' </summary>
    Public Function GetNomeRisorsa(ByVal c As Carta) As String
        GetNomeRisorsa = ""
        Select Case c.carta
            Case Carte.Due
                GetNomeRisorsa = GetNomeRisorsa + "_2"
            Case Carte.Tre
                GetNomeRisorsa = GetNomeRisorsa + "_3"
            Case Carte.Quattro
                GetNomeRisorsa = GetNomeRisorsa + "_4"
            Case Carte.Cinque
                GetNomeRisorsa = GetNomeRisorsa + "_5"
            Case Carte.Sei
                GetNomeRisorsa = GetNomeRisorsa + "_6"
            Case Carte.Sette
                GetNomeRisorsa = GetNomeRisorsa + "_7"
            Case Carte.Fante
                GetNomeRisorsa = GetNomeRisorsa + "_F"
            Case Carte.Cavallo
                GetNomeRisorsa = GetNomeRisorsa + "_C"
            Case Carte.Re
                GetNomeRisorsa = GetNomeRisorsa + "_R"
            Case Carte.Asso
                GetNomeRisorsa = GetNomeRisorsa + "_A"
        End Select

        Select Case c.seme
            Case Semi.Bastoni
                GetNomeRisorsa = GetNomeRisorsa + "B"
            Case Semi.Coppe
                GetNomeRisorsa = GetNomeRisorsa + "C"
            Case Semi.Denari
                GetNomeRisorsa = GetNomeRisorsa + "D"
            Case Semi.Spade
                GetNomeRisorsa = GetNomeRisorsa + "S"
        End Select

        If tipoCarte = "Piacentine" Then
            GetNomeRisorsa = GetNomeRisorsa + "1"
        End If

    End Function

    ''' <summary>
    ''' Redraws every card picture from the current state: the computer's hand face down, the user's
    ''' hand face up, the trick and the face-up trump. The pictures don't follow the lists by
    ''' themselves, so Gioca calls this after each change to hands or table flags.
    ''' </summary>
    Public Sub AggiornaCarteAVideo()
        Dim cTemp As Carta
        Dim NomeRisorsa As String

        ' Three fixed boxes per hand suffice because each player plays a card before drawing one,
        ' so a hand never holds more than three.
        For i As Integer = 0 To CartePC.Count - 1
            If i = 0 Then
                PictureBoxCarta1PC.Visible = True
                PictureBoxCarta1PC.Image = My.Resources.ResourceManager.GetObject("Retro")
            Else
                If i = 1 Then
                    PictureBoxCarta2PC.Visible = True
                    PictureBoxCarta2PC.Image = My.Resources.ResourceManager.GetObject("Retro")
                Else
                    If i = 2 Then
                        PictureBoxCarta3PC.Visible = True
                        PictureBoxCarta3PC.Image = My.Resources.ResourceManager.GetObject("Retro")
                    End If
                End If
            End If
        Next

        ' Hides the boxes past the hand size, e.g. with 2 cards only the third box goes; the loop
        ' above only shows boxes, it never hides one.
        If CartePC.Count = 0 Then
            PictureBoxCarta1PC.Visible = False
            PictureBoxCarta2PC.Visible = False
            PictureBoxCarta3PC.Visible = False
        ElseIf CartePC.Count = 1 Then
            PictureBoxCarta2PC.Visible = False
            PictureBoxCarta3PC.Visible = False
        ElseIf CartePC.Count = 2 Then
            PictureBoxCarta3PC.Visible = False
        End If

        ' Box order follows CarteGiocatore, which is also the order of the choices built in
        ' Gioca's selection dialog.
        For i As Integer = 0 To CarteGiocatore.Count - 1
            cTemp = CType(CarteGiocatore(i), Carta)
            NomeRisorsa = GetNomeRisorsa(cTemp)


            If i = 0 Then
                PictureBoxCarta1Giocatore.Visible = True

                PictureBoxCarta1Giocatore.Image = My.Resources.ResourceManager.GetObject(NomeRisorsa)
            Else

                If i = 1 Then
                    PictureBoxCarta2Giocatore.Visible = True
                    PictureBoxCarta2Giocatore.Image = My.Resources.ResourceManager.GetObject(NomeRisorsa)
                Else
                    If i = 2 Then
                        PictureBoxCarta3Giocatore.Visible = True
                        PictureBoxCarta3Giocatore.Image = My.Resources.ResourceManager.GetObject(NomeRisorsa)
                    End If
                End If
            End If
        Next

        If CarteGiocatore.Count = 0 Then
            PictureBoxCarta1Giocatore.Visible = False
            PictureBoxCarta2Giocatore.Visible = False
            PictureBoxCarta3Giocatore.Visible = False
        ElseIf CarteGiocatore.Count = 1 Then
            PictureBoxCarta2Giocatore.Visible = False
            PictureBoxCarta3Giocatore.Visible = False
        ElseIf CarteGiocatore.Count = 2 Then
            PictureBoxCarta3Giocatore.Visible = False
        End If


        ' carta in tavola
        If bCartaInTavola Then
            PictureBoxCartaGiocata.Visible = True
            NomeRisorsa = GetNomeRisorsa(CartaInTavola)
            PictureBoxCartaGiocata.Image = My.Resources.ResourceManager.GetObject(NomeRisorsa)

            ' Once the reply exists, the box shows a composite on the "Doppia2" background: the
            ' led card at the left edge and the reply drawn over it from three quarters of a card
            ' width.
            If bCartaInTavolaRisposta Then
                ' ok il computer ha gia risposto 
                Dim biCarta1 As Bitmap
                biCarta1 = New Bitmap(CType(My.Resources.ResourceManager.GetObject("Doppia2"), Image))
                Dim g1 As Graphics = Graphics.FromImage(biCarta1)

                Dim bi As Bitmap
                bi = New Bitmap(CType(My.Resources.ResourceManager.GetObject(NomeRisorsa), Image))
                Dim puntoPasteDopp1 As Point
                puntoPasteDopp1 = New Point(0, 0)
                g1.DrawImage(bi, puntoPasteDopp1)
                Dim NomeRisorsa2 As String = GetNomeRisorsa(CartaInTavolaRisposta)
                Dim brisCarta2Img As Image
                brisCarta2Img = DirectCast(My.Resources.ResourceManager.GetObject(NomeRisorsa2), Image)

                Dim brisCarta2bit As Bitmap
                brisCarta2bit = New Bitmap(brisCarta2Img)

                Dim puntoPasteDopp2 As Point
                ' x = width / 4 * 3, e.g. a 100-pixel card puts the reply at 75, so a quarter of
                ' the led card stays visible under it.
                puntoPasteDopp2 = New Point(bi.Width / 4 * 3, 0)
                g1.DrawImage(brisCarta2bit, puntoPasteDopp2)
                ' Drawing is finished, so the Graphics and the temporary bitmaps are released;
                ' biCarta1 stays alive as the box image.
                g1.Dispose()
                bi.Dispose()
                brisCarta2bit.Dispose()
                brisCarta2Img.Dispose()

                PictureBoxCartaGiocata.Image = biCarta1


            End If
        Else
            PictureBoxCartaGiocata.Visible = False
        End If

        ' carta scoperta sul tavolo
        If bCartaScopertaSulTavolo Then
            PictureBoxCartaScoperta.Visible = True
            NomeRisorsa = GetNomeRisorsa(cartaScopertaSulTavolo)
            PictureBoxCartaScoperta.Image = My.Resources.ResourceManager.GetObject(NomeRisorsa)

            Dim biCarta1 As Bitmap
            biCarta1 = New Bitmap(CType(My.Resources.ResourceManager.GetObject("Doppia2"), Image))
            Dim g1 As Graphics = Graphics.FromImage(biCarta1)

            Dim bi As Bitmap
            bi = New Bitmap(CType(My.Resources.ResourceManager.GetObject(NomeRisorsa), Image))
            Dim puntoPasteDopp1 As Point
            puntoPasteDopp1 = New Point(0, 0)
            g1.DrawImage(bi, puntoPasteDopp1)

            Dim brisCarta2bit As Bitmap
            brisCarta2bit = New Bitmap(My.Resources.Retro)

            Dim puntoPasteDopp2 As Point
            ' Same three-quarter offset as the trick picture, so the card back covers the right
            ' quarter of the trump card.
            puntoPasteDopp2 = New Point(bi.Width / 4 * 3, 0)
            g1.DrawImage(brisCarta2bit, puntoPasteDopp2)
            g1.Dispose()
            bi.Dispose()
            brisCarta2bit.Dispose()

            PictureBoxCartaScoperta.Image = biCarta1

        Else
            PictureBoxCartaScoperta.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Orders two cards by rank alone, ignoring suit and trump: points first, then face number for
    ''' zero-point ties, giving Asso &gt; Tre &gt; Re &gt; Cavallo &gt; Fante &gt; 7 &gt; 6 &gt; 5
    ''' &gt; 4 &gt; 2. E.g. (Sette, Cinque): both 0 points, 7 &gt; 5, so True. Equal ranks give
    ''' False.
    ''' </summary>
    Public Function CartaPiuAlta(ByVal carta1 As Carta, ByVal carta2 As Carta) As Boolean
        Dim puntiCarta1 As Integer
        Dim puntiCarta2 As Integer

        Dim NumeroLiscio1 As Integer
        Dim NumeroLiscio2 As Integer

        puntiCarta1 = Me.GetPuntiCarta(carta1)
        puntiCarta2 = Me.GetPuntiCarta(carta2)
        If puntiCarta1 > puntiCarta2 Then
            CartaPiuAlta = True
        Else
            If puntiCarta1 = puntiCarta2 Then
                NumeroLiscio1 = Me.GetNumeroLiscio(carta1)
                NumeroLiscio2 = Me.GetNumeroLiscio(carta2)
                If NumeroLiscio1 > NumeroLiscio2 Then
                    CartaPiuAlta = True
                Else
                    CartaPiuAlta = False
                End If
            Else
                CartaPiuAlta = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns True as soon as a card of c's suit outranks c; an empty list or one with no such
    ''' card gives False.
    ''' </summary>
    Public Function EsisteUnaCartaPiuAltaStessoSemeInElenco(ByVal c As Carta, ByVal elencoCarte As ArrayList) As Boolean
        Dim ctemp As Carta
        For i As Integer = 0 To elencoCarte.Count - 1
            ctemp = CType(elencoCarte(i), Carta)
            If ctemp.seme = c.seme Then
                If CartaPiuAlta(ctemp, c) Then
                    EsisteUnaCartaPiuAltaStessoSemeInElenco = True
                    Exit Function
                End If
            End If
        Next

        EsisteUnaCartaPiuAltaStessoSemeInElenco = False

    End Function

    ''' <summary>
    ''' Says whether carta1, played first, takes the trick against carta2. A trump beats any
    ''' non-trump; two trumps, or two cards of one suit, compare by points then face number; two
    ''' non-trumps of different suits go to the first card. Argument order decides the result only
    ''' in that last case.
    ''' </summary>
    Public Function CartaVince(ByVal carta1 As Carta, ByVal carta2 As Carta, ByVal sBriscola As Semi) As Boolean
        Dim puntiCarta1 As Integer
        Dim puntiCarta2 As Integer
        Dim NumeroLiscio1 As Integer
        Dim NumeroLiscio2 As Integer

        puntiCarta1 = Me.GetPuntiCarta(carta1)
        puntiCarta2 = Me.GetPuntiCarta(carta2)
        ' E.g. trump Spade: the 2 di Spade played first against the Asso di Coppe returns True,
        ' since any trump beats a non-trump.
        If carta1.seme = sBriscola Then
            If carta2.seme <> sBriscola Then
                CartaVince = True
            Else
                If puntiCarta1 > puntiCarta2 Then
                    CartaVince = True
                Else
                    If puntiCarta1 = puntiCarta2 Then
                        NumeroLiscio1 = Me.GetNumeroLiscio(carta1)
                        NumeroLiscio2 = Me.GetNumeroLiscio(carta2)
                        If NumeroLiscio1 > NumeroLiscio2 Then
                            CartaVince = True
                        Else
                            CartaVince = False
                        End If
                    Else
                        CartaVince = False
                    End If
                End If
            End If
        Else
            If carta2.seme <> sBriscola Then
                ' semi identici: vince la carta piu' alta
                ' semi diversi: vince la carta giocata per prima
                If carta1.seme = carta2.seme Then
                    If puntiCarta1 > puntiCarta2 Then
                        CartaVince = True
                    Else
                        If puntiCarta1 = puntiCarta2 Then
                            NumeroLiscio1 = Me.GetNumeroLiscio(carta1)
                            NumeroLiscio2 = Me.GetNumeroLiscio(carta2)
                            If NumeroLiscio1 > NumeroLiscio2 Then
                                CartaVince = True
                            Else
                                CartaVince = False
                            End If
                        Else
                            CartaVince = False
                        End If
                    End If
                Else
                    ' E.g. trump Spade, 7 di Coppe led and Asso di Denari replied: different
                    ' non-trump suits, so the 7 wins despite its 0 points.
                    CartaVince = True
                End If
            Else
                CartaVince = False
            End If
        End If
    End Function


    ''' <summary>
    ''' Runs complete games in a loop of modal dialogs until the user declines another game or
    ''' confirms quitting at a card choice, closing the form on both exits. Within a trick turnoIO
    ''' says who leads; after it, it says who won, which also decides who leads next and who draws
    ''' first.
    ''' </summary>
    Private Sub Gioca()

        Dim Chiudi As Boolean
        Dim turnoIO As Boolean
        ' Starts True so the user leads the first game; it is flipped each game, so the first lead
        ' alternates between games.
        Chiudi = True
        Dim mCartaDaGiocare As Carta
        Dim mCartaPC As Carta
        Dim r As SiNo
        Do
            CreaMazzoDiCarte()
            If Chiudi Then
                turnoIO = True
            Else
                turnoIO = False
            End If

            Chiudi = Not Chiudi ' cosi al giro dopo mi capita il contrario

            Dim msg As String = ""
            Dim finestraMessaggio As New Messaggio
            finestraMessaggio.bTrasparente = True
            finestraMessaggio.bMostraBordo = False

            ' Must precede the first screen update and any strategy call, since it fills the hands
            ' and sets semeBriscola.
            DaiLeCarte()
            AggiornaCarteAVideo()

            ' The opening message names the face-up card, which tells the user the trump suit for
            ' this game.
            msg = Common.gsMenu_GamesBriscola & vbCrLf & GetNomeCarta(cartaScopertaSulTavolo) & vbCrLf & Trim(Common.gsMsg_SpazioPremiInvio)
            finestraMessaggio.sLabel = msg
            finestraMessaggio.ShowDialog()
            ' start esp 2.6.1
            Dim result As SiNo

            'end esp 2.6.1
            Dim fineMano As Boolean

            ' start esp1.0.3
            Dim i As Integer = 0

            Dim numScelta As String
            ' end esp1.0.3


            fineMano = False
            ' Per-game counters; with puntiGiocatoreManoPrecedente at 0, the first trick that
            ' earns the user points shows the score.
            numeroMano = 1
            puntiGiocatore = 0
            puntiGiocatoreManoPrecedente = 0

            Do While Not (fineMano)
                ' User leads this trick.
                If turnoIO Then
                    Dim selezione As SelezionaStringaInLista
                    Dim msgTempRadioButtonForm As String

                    msgTempRadioButtonForm = ""

                    ' start esp 2.6.1
                    msgTempRadioButtonForm = Common.gsmsg_CosaGiochi

                    ' start esp1.0.3
                    Do
                        'end esp 2.6.1
                        selezione = New SelezionaStringaInLista
                        selezione.AllowTransparency = True
                        selezione.bTrasparente = True
                        selezione.bMostraBordo = False
                        ' The labels are rebuilt on every pass; a trump card gets a second line
                        ' with the briscola menu text to mark it.
                        i = 0
                        selezione.sLabel = msgTempRadioButtonForm
                        For Each cTemp As Carta In CarteGiocatore
                            ' ReDim Preserve grows the array by one slot per card, so its length
                            ' equals the hand size, from 3 down to 1.
                            ReDim Preserve selezione.stringhe(i)
                            If cTemp.seme = semeBriscola Then
                                selezione.stringhe(i) = GetNomeCarta(cTemp) & vbCrLf & Common.gsMenu_GamesBriscola
                            Else
                                selezione.stringhe(i) = GetNomeCarta(cTemp)
                            End If
                            i += 1
                        Next
                        selezione.ShowDialog()
                        ' A normal choice leaves the loop at once; Escape asks whether to quit,
                        ' and any answer other than the yes string shows the card list again.
                        If Not selezione.escape Then
                            Exit Do
                        End If
                        result = New SiNo
                        result.sLabel = Common.gsmsg_VuoiUscireDallaBriscola
                        result.ShowDialog()
                    Loop Until result.sResult = Common.gsMsg_Si

                    ' Only a confirmed quit arrives here with escape set; the form closes and the
                    ' game ends without a final score.
                    If selezione.escape Then
                        Me.Close()
                        Exit Sub
                    End If

                    ' iResult indexes a list built from CarteGiocatore in order, so it picks the
                    ' same card here.
                    numScelta = selezione.iResult

                    mCartaDaGiocare = CType(CarteGiocatore(numScelta), Carta)
                    ' Taken out of the hand before the screen update, so the played card appears
                    ' only in the trick box.
                    CarteGiocatore.Remove(mCartaDaGiocare)


                    CartaInTavola = mCartaDaGiocare
                    bCartaInTavola = True

                    'end esp1.0.3
                    mCartaPC = ComputerEstraiUnaCartadaGiocarePerSecondo(CartePC, CartaInTavola)
                    ' The strategy has already removed the reply from CartePC; setting the flag
                    ' makes the next update draw both cards together.
                    bCartaInTavolaRisposta = True
                    CartaInTavolaRisposta = mCartaPC

                    AggiornaCarteAVideo()

                    ' The user led, so CartaInTavola is the first argument; True means the user
                    ' takes the trick and leads the next one.
                    If CartaVince(CartaInTavola, mCartaPC, semeBriscola) Then
                        Dim fine As Messaggio
                        fine = New Messaggio
                        fine.bTrasparente = True
                        fine.bMostraBordo = False

                        CartePozzoGiocatore.Add(CartaInTavola)
                        CartePozzoGiocatore.Add(mCartaPC)
                        CarteGiocatore.Remove(mCartaPC)
                        ' Recounting the whole pile keeps the total equal to its contents, e.g. a
                        ' pile of Asso, Re, 5 and Fante gives 11 + 4 + 0 + 2 = 17.
                        puntiGiocatore = ContaPuntiCarte(CartePozzoGiocatore)

                        ' The score line is added only when the total changed since it was last
                        ' shown.
                        If puntiGiocatoreManoPrecedente <> puntiGiocatore Then
                            puntiGiocatoreManoPrecedente = puntiGiocatore
                            msg = Common.gsmsg_Computergioca & vbCrLf & GetNomeCarta(mCartaPC) & vbCrLf & Common.gsmsg_ePerdePunto & vbCrLf & Common.gsmsg_Hai & " " & ContaPuntiCarte(CartePozzoGiocatore) & " " & Common.gsmsg_Punti & vbCrLf & Trim(Common.gsMsg_SpazioPremiInvio)
                        Else
                            msg = Common.gsmsg_Computergioca & vbCrLf & GetNomeCarta(mCartaPC) & vbCrLf & Common.gsmsg_ePerdePunto & vbCrLf & Trim(Common.gsMsg_SpazioPremiInvio)
                        End If

                        fine.sLabel = msg
                        fine.ShowDialog()
                        turnoIO = True
                    Else
                        Dim fine As Messaggio
                        fine = New Messaggio
                        fine.bTrasparente = True
                        fine.bMostraBordo = False

                        ' Computer wins: both cards go to its pile and it leads the next trick.
                        CartePozzoPC.Add(CartaInTavola)
                        CartePozzoPC.Add(mCartaPC)
                        CartePC.Remove(mCartaPC)
                        puntiGiocatore = ContaPuntiCarte(CartePozzoGiocatore)

                        If puntiGiocatoreManoPrecedente <> puntiGiocatore Then
                            puntiGiocatoreManoPrecedente = puntiGiocatore
                            msg = Common.gsmsg_Computergioca & vbCrLf & GetNomeCarta(mCartaPC) & vbCrLf & Common.gsmsg_eVincePunto & vbCrLf & Common.gsmsg_Hai & " " & ContaPuntiCarte(CartePozzoGiocatore) & " " & Common.gsmsg_Punti & _
                                vbCrLf & "Premi invio."

                        Else
                            msg = Common.gsmsg_Computergioca & vbCrLf & GetNomeCarta(mCartaPC) & vbCrLf & Common.gsmsg_eVincePunto & vbCrLf & Trim(Common.gsMsg_SpazioPremiInvio)
                        End If

                        fine.sLabel = msg

                        fine.ShowDialog()
                        turnoIO = False
                    End If


                Else
                    ' Computer leads: the strategy picks and removes the card, and
                    ' bCartaInTavolaRisposta is cleared so only the led card is drawn until the
                    ' user answers.
                    mCartaPC = ComputerEstraiUnaCartadaGiocarePerPrimo(CartePC)
                    CartaInTavola = mCartaPC
                    bCartaInTavola = True
                    bCartaInTavolaRisposta = False

                    AggiornaCarteAVideo()

                    Dim msgTempRadioButtonForm As String
                    msgTempRadioButtonForm = ""
                    ' The prompt names the computer's card and marks it when it is trump, the same
                    ' marker used for the user's choices.
                    If (CartaInTavola.seme = semeBriscola) Then
                        msgTempRadioButtonForm = Common.gsmsg_Computergioca & vbCrLf & GetNomeCarta(CartaInTavola) & vbCrLf & _
                          Common.gsMenu_GamesBriscola & vbCrLf & Common.gsmsg_CosaGiochi
                    Else
                        ' start esp 2.6.1
                        msgTempRadioButtonForm = Common.gsmsg_Computergioca & vbCrLf & GetNomeCarta(CartaInTavola) & vbCrLf & Common.gsmsg_CosaGiochi
                    End If
                    'end esp 2.6.1

                    Dim selezione As SelezionaStringaInLista
                    ' start esp1.0.3


                    Do
                        'end esp 2.6.1
                        selezione = New SelezionaStringaInLista
                        selezione.AllowTransparency = True
                        selezione.bTrasparente = True
                        selezione.bMostraBordo = False

                        i = 0
                        selezione.sLabel = msgTempRadioButtonForm
                        For Each cTemp As Carta In CarteGiocatore
                            ReDim Preserve selezione.stringhe(i)
                            If cTemp.seme = semeBriscola Then
                                selezione.stringhe(i) = GetNomeCarta(cTemp) & vbCrLf & Common.gsMenu_GamesBriscola
                            Else
                                selezione.stringhe(i) = GetNomeCarta(cTemp)
                            End If
                            i += 1
                        Next
                        selezione.ShowDialog()


                        ' Same quit handling as on the user's lead: Escape asks for confirmation
                        ' and a refusal shows the list again.
                        If Not selezione.escape Then
                            Exit Do
                        End If
                        result = New SiNo
                        result.sLabel = Common.gsmsg_VuoiUscireDallaBriscola
                        result.ShowDialog()
                    Loop Until result.sResult = Common.gsMsg_Si
                    ' end esp 2.6.1
                    If selezione.escape Then
                        Me.Close()
                        Exit Sub
                    End If
                    numScelta = selezione.iResult
                    mCartaDaGiocare = CType(CarteGiocatore(numScelta), Carta)
                    ' end esp1.0.3
                    CarteGiocatore.Remove(mCartaDaGiocare)

                    ' On this path the user's card is the reply, so it goes into
                    ' CartaInTavolaRisposta for the composite picture.
                    CartaInTavolaRisposta = mCartaDaGiocare
                    bCartaInTavolaRisposta = True

                    AggiornaCarteAVideo()

                    ' The computer led, so True means the computer's card takes the trick and the
                    ' computer leads again.
                    If CartaVince(CartaInTavola, mCartaDaGiocare, semeBriscola) Then
                        CartePozzoPC.Add(CartaInTavola)
                        CartePozzoPC.Add(mCartaDaGiocare)
                        CarteGiocatore.Remove(mCartaDaGiocare)

                        Dim fine As Messaggio
                        fine = New Messaggio
                        fine.bTrasparente = True
                        fine.bMostraBordo = False

                        puntiGiocatore = ContaPuntiCarte(CartePozzoGiocatore)
                        If puntiGiocatoreManoPrecedente <> puntiGiocatore Then
                            puntiGiocatoreManoPrecedente = puntiGiocatore
                            msg = Common.gsmsg_ComputerVince & vbCrLf & Common.gsmsg_Hai & " " & ContaPuntiCarte(CartePozzoGiocatore) & " " & Common.gsmsg_Punti & vbCrLf & Trim(Common.gsMsg_SpazioPremiInvio)
                        Else
                            msg = Common.gsmsg_ComputerVince & vbCrLf & Trim(Common.gsMsg_SpazioPremiInvio)
                        End If
                        fine.sLabel = msg
                        fine.ShowDialog()
                        turnoIO = False
                    Else
                        CartePozzoGiocatore.Add(CartaInTavola)
                        CartePozzoGiocatore.Add(mCartaDaGiocare)
                        CarteGiocatore.Remove(mCartaDaGiocare)


                        Dim fine As Messaggio
                        fine = New Messaggio
                        fine.bTrasparente = True
                        fine.bMostraBordo = False

                        puntiGiocatore = ContaPuntiCarte(CartePozzoGiocatore)
                        If puntiGiocatoreManoPrecedente <> puntiGiocatore Then
                            puntiGiocatoreManoPrecedente = puntiGiocatore
                            ' The user won on the computer's lead, so the message names the user's
                            ' reply and the computer's led card.
                            msg = Common.gsmsg_VinciCon & vbCrLf & GetNomeCarta(CartaInTavolaRisposta) & vbCrLf & Common.gsmsg_su & " " & GetNomeCarta(CartaInTavola) & vbCrLf & Common.gsmsg_Hai & " " & ContaPuntiCarte(CartePozzoGiocatore) & " " & Common.gsmsg_Punti & vbCrLf & Trim(Common.gsMsg_SpazioPremiInvio)
                        Else
                            msg = Common.gsmsg_VinciCon & vbCrLf & GetNomeCarta(CartaInTavolaRisposta) & vbCrLf & Common.gsmsg_su & " " & GetNomeCarta(CartaInTavola) & vbCrLf & Trim(Common.gsMsg_SpazioPremiInvio)
                        End If

                        fine.sLabel = msg
                        fine.ShowDialog()
                        turnoIO = True
                    End If
                End If

                ' Clears the table before drawing, so the next AggiornaCarteAVideo hides the trick
                ' box.
                bCartaInTavola = False
                bCartaInTavolaRisposta = False
                CartaInTavola = Nothing
                CartaInTavolaRisposta = Nothing


                ' Both hands empty means all 40 cards are in the piles and this game is over.
                If CarteGiocatore.Count = 0 And CartePC.Count = 0 Then
                    fineMano = True
                Else
                    ' Draws follow the trick, winner first: turnoIO now holds the winner. When the
                    ' winner's draw empties the deck, the other player gets the face-up trump
                    ' instead.
                    If CarteMazzo.Count > 0 Then

                        ' Mando le carte ( inizializzate nel primo turno
                        If turnoIO Then
                            CarteGiocatore.Add(EstraiUnaCartaDalMazzoACaso())

                            ' E.g. one card left: the winner takes it, Count drops to 0, and the
                            ' other player receives cartaScopertaSulTavolo, whose flag is cleared
                            ' to take it off the table.
                            If CarteMazzo.Count = 0 Then
                                CartePC.Add(cartaScopertaSulTavolo)
                                bCartaScopertaSulTavolo = False
                            Else
                                CartePC.Add(EstraiUnaCartaDalMazzoACaso())
                            End If
                        Else
                            CartePC.Add(EstraiUnaCartaDalMazzoACaso())
                            If CarteMazzo.Count = 0 Then
                                CarteGiocatore.Add(cartaScopertaSulTavolo)
                                bCartaScopertaSulTavolo = False
                            Else
                                CarteGiocatore.Add(EstraiUnaCartaDalMazzoACaso())
                            End If
                        End If

                    End If
                    ' One card in the deck plus the face-up card means the next draw is the last,
                    ' so the user is told before the next trick.
                    If (CarteMazzo.Count = 1) Then

                        AggiornaCarteAVideo()
                        Dim fine As Messaggio
                        fine = New Messaggio
                        fine.bTrasparente = True
                        fine.bMostraBordo = False

                        fine.sLabel = Common.gsMenu_Ultime2CarteMazzo & vbCrLf & Trim(Common.gsMsg_SpazioPremiInvio)
                        fine.ShowDialog()
                    End If

                End If
                ' Redraws after the draw, so the new cards appear before the next prompt.
                AggiornaCarteAVideo()
                numeroMano = numeroMano + 1
            Loop
            Dim puntiF As Integer
            ' Only the user's pile is counted; the piles together hold all 120 points, so the
            ' computer has 120 minus this, e.g. 47 for the user means 73 for the computer.
            puntiF = ContaPuntiCarte(CartePozzoGiocatore)
            ' More than 60 wins, exactly 60 is a draw, anything less is a loss.
            If puntiF > 60 Then
                msg = Common.gsmsg_FinePartitaHaiVintoCon & " " & puntiF & " " & Common.gsmsg_Punti & " Bravissimo!"
            Else
                If puntiF = 60 Then
                    msg = Common.gsmsg_FinePartitaPareggioBravo
                Else
                    msg = Common.gsmsg_FinePartitaSpiacenteHaVintoIlPcCon & " " & 120 - puntiF & " " & Common.gsmsg_Punti & " Riprova!"
                End If
            End If
            ' Reuses the message window created at the start of this game to show the result.
            finestraMessaggio.sLabel = msg

            finestraMessaggio.ShowDialog()
            'end esp 2.6.1
            r = New SiNo
            r.sLabel = Common.gsmsg_VuoiGiocareAncora
            r.ShowDialog()

        Loop While r.sResult = Common.gsMsg_Si

        Me.Close()

    End Sub


    ''' <summary>
    ''' Sums GetPuntiCarta over the list; an empty list gives 0. Serves both piles: the computer's
    ''' in its reply strategy and the user's for the score.
    ''' </summary>
    Private Function ContaPuntiCarte(ByVal elencoCarte As ArrayList) As Integer
        Dim i As Integer
        Dim cTemp As Carta
        Dim punti As Integer
        punti = 0
        For i = 0 To elencoCarte.Count - 1
            cTemp = CType(elencoCarte(i), Carta)
            punti = punti + GetPuntiCarta(cTemp)

        Next
        Return punti
    End Function

    ''' <summary>
    ''' Applies the shared text and background colours from Common before the form is first shown.
    ''' </summary>
    Private Sub Briscola_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.ForeColor = Common.giColoreTesto
        Me.BackColor = Common.giColoreSfondo
    End Sub

    ''' <summary>
    ''' Starts play only once the form is visible, so the card boxes are on screen while the modal
    ''' dialogs run; Gioca doesn't return until the user stops playing, and it closes the form
    ''' itself.
    ''' </summary>
    Private Sub Briscola_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim msg As VisualizzaTesto

        If Common.bFullScreen Then
            statoForm.Maximize(Me)
        End If

        ' Shows the introduction named by the briscola menu string, passing Common.gbAutoReadMode
        ' as its automatic-reading flag, before the first deal.
        msg = New VisualizzaTesto
        msg.sRisorsaDaVisualizzare = Common.gsMenu_GamesBriscola
        msg.bLetturaAutomatica = Common.gbAutoReadMode
        msg.ShowDialog()

        Gioca()
    End Sub
End Class
