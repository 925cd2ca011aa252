Imports System.Drawing
Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Threading
Imports WL = WindowsApplication1

' Giochi (G1–G4), Prodotti Garrovel (P1) and Strumenti (T1–T11) from the main menu, as a new user;
' then the rules of the games (Briscola's taking, the slot payouts, the tile levels). Sites are
' the stand-in web server of tests/run; mail goes to stubs/mailserver, which a test starts on a
' free port; the braille line is the native stand-in's (WINLUCY_BRAILLE_*).
Public Class ToolsGamesTests

#Region "Giochi"

    <Fact>
    Public Sub G1_TessereBrailleLevelOneIsWonWithTheRoutingKeysAndKeptAsRecord()
        Dim u As New Utente(registrato:=True)
        Dim celle = Path.Combine(u.Dati, "riga.txt"), tasti = Path.Combine(u.Dati, "tasti.txt")
        Environment.SetEnvironmentVariable("WINLUCY_BRAILLE_DISPLAY", "touchme")
        Environment.SetEnvironmentVariable("WINLUCY_BRAILLE_OUT", celle)
        Environment.SetEnvironmentVariable("WINLUCY_BRAILLE_IN", tasti)
        Dim giocatore As New Thread(Sub() GiocaTessere(celle, tasti, 4)) With {.IsBackground = True}
        giocatore.Start()
        Try
            u.Usa(Menu("Giochi", "Tessere braille", "@Livello 1", "Messaggio>{ENTER}", "Messaggio>{ENTER}", "Messaggio>{ENTER}", "BrailleCardsGame>{ESC}"))
        Finally
            Environment.SetEnvironmentVariable("WINLUCY_BRAILLE_DISPLAY", Nothing)
        End Try
        Assert.Contains("Fine del livello 1", u.Parlato())
        Assert.Contains("Nuovo record per il livello 1", u.Parlato())
        ' the records file: one Int32 a level, level 1 holding the seconds taken
        Dim records = File.ReadAllBytes(Path.Combine(u.Dati, "Documenti", "RecordsTB.dat"))
        Assert.Equal(14 * 4, records.Length)
        Assert.InRange(BitConverter.ToInt32(records, 0), 1, 20)
    End Sub

    <Fact>
    Public Sub G1_EachLevelHoldsTwoOfEachOfItsAnimals()
        WL.Common.LoadLanguageStrings("IT", 1040)
        SulFiloDelleFinestre(Sub()
                                 Using gioco As New WL.BrailleCardsGame
                                     For livello = 1 To gioco.NUMLIVELLI_TESSERE
                                         Dim tessere = gioco.CreaLivelloCasuale(livello).Take(2 * livello + 2).ToArray()
                                         Assert.All(tessere, Sub(t) Assert.False(String.IsNullOrEmpty(t)))
                                         ' level n: 2n + 2 tiles, the first n + 1 animals twice each
                                         Assert.Equal(WL.Common.animali.Take(livello + 1).OrderBy(Function(a) a), tessere.Distinct().OrderBy(Function(a) a))
                                         Assert.All(tessere.GroupBy(Function(t) t), Sub(g) Assert.Equal(2, g.Count()))
                                     Next
                                 End Using
                             End Sub)
    End Sub

    <Fact>
    Public Sub G2_BriscolaWholeGameSharesOutTheHundredAndTwentyPoints()
        Dim u As New Utente(registrato:=True)
        ' the rules, the face-up trump, 16 tricks with a draw, the last two cards, 4 tricks, the result
        Dim mano = {"SelezionaStringaInLista>{ENTER}", "Messaggio>{ENTER}"}
        Dim partita = {"VisualizzaTesto>{ESC}", "Messaggio>{ENTER}"}.
            Concat(Enumerable.Repeat(mano, 16).SelectMany(Function(m) m)).Concat({"Messaggio>{ENTER}"}).
            Concat(Enumerable.Repeat(mano, 4).SelectMany(Function(m) m)).Concat({"Messaggio>{ENTER}", "@No"}).ToArray()
        u.Usa(Menu("Giochi", "Briscola", partita))
        Dim fine = Regex.Match(u.Parlato(), "Fine della partita\. (Hai vinto con (\d+) punti|Pareggio|Spiacente, ha vinto il computer con (\d+) punti)")
        Assert.True(fine.Success, u.Parlato())
        ' the player's last running total and the computer's points make 120
        Dim totali = Regex.Matches(u.Parlato(), "Hai (\d+) punti").Cast(Of Match)().Select(Function(m) CInt(m.Groups(1).Value)).ToList()
        Dim giocatore = If(totali.Count = 0, 0, totali.Last())
        If fine.Groups(2).Success Then Assert.Equal(giocatore, CInt(fine.Groups(2).Value)) : Assert.True(giocatore > 60)
        If fine.Groups(3).Success Then Assert.Equal(120 - giocatore, CInt(fine.Groups(3).Value)) : Assert.True(giocatore < 60)
        If fine.Groups(1).Value = "Pareggio" Then Assert.Equal(60, giocatore)
    End Sub

    <Fact>
    Public Sub G2_TrumpTakesElseTheLedSuitWithTheHigherCard()
        SulFiloDelleFinestre(Sub() GiudicaPrese())
    End Sub

    Private Shared Sub GiudicaPrese()
        Using b As New WL.Briscola
            Dim c = Function(carta As WL.Briscola.Carte, seme As WL.Briscola.Semi) New WL.Briscola.Carta With {.carta = carta, .seme = seme}
            Dim briscola = WL.Briscola.Semi.Coppe
            ' a two of trumps takes the ace led
            Assert.False(b.CartaVince(c(WL.Briscola.Carte.Asso, WL.Briscola.Semi.Denari), c(WL.Briscola.Carte.Due, WL.Briscola.Semi.Coppe), briscola))
            ' another suit, no trump: the card led takes
            Assert.True(b.CartaVince(c(WL.Briscola.Carte.Due, WL.Briscola.Semi.Denari), c(WL.Briscola.Carte.Asso, WL.Briscola.Semi.Bastoni), briscola))
            ' same suit: Asso over Tre over Re; among plain cards the higher number
            Assert.False(b.CartaVince(c(WL.Briscola.Carte.Re, WL.Briscola.Semi.Spade), c(WL.Briscola.Carte.Tre, WL.Briscola.Semi.Spade), briscola))
            Assert.True(b.CartaVince(c(WL.Briscola.Carte.Asso, WL.Briscola.Semi.Spade), c(WL.Briscola.Carte.Tre, WL.Briscola.Semi.Spade), briscola))
            Assert.True(b.CartaVince(c(WL.Briscola.Carte.Sette, WL.Briscola.Semi.Denari), c(WL.Briscola.Carte.Due, WL.Briscola.Semi.Denari), briscola))
            ' two trumps: the higher
            Assert.False(b.CartaVince(c(WL.Briscola.Carte.Fante, WL.Briscola.Semi.Coppe), c(WL.Briscola.Carte.Cavallo, WL.Briscola.Semi.Coppe), briscola))
        End Using
    End Sub

    <Fact>
    Public Sub G3_SlotMachineRefusesABetAboveTheCashAndPaysTheSpinByItsReels()
        Dim u As New Utente(registrato:=True)
        u.Usa(Menu("Giochi", "Slot machine", "{BS}{BS}{BS}{BS}150{ENTER}", "{BS}{BS}{BS}{BS}10{ENTER}", "Messaggio>{ENTER}", "{ESC}", "@Sì"))
        Dim parlato = u.Parlato()
        Assert.Contains("Devi inserire un numero da 1 a 100", parlato)
        ' the three reels as they stopped, and what the bet of 10 gave
        Dim rulli = parlato.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Trim()).
            Where(Function(l) {"Banana", "Mela", "Uva", "Bar", "Anguria", "Arancia", "Limone"}.Contains(l)).ToArray()
        Assert.Equal(3, rulli.Length)
        Dim tris = New Dictionary(Of String, Integer) From {{"Bar", 10}, {"Mela", 9}, {"Banana", 8}, {"Uva", 7}, {"Limone", 6}, {"Anguria", 5}, {"Arancia", 4}}
        Dim moltiplicatore = If(rulli(0) = rulli(1) AndAlso rulli(1) = rulli(2), tris(rulli(0)), If(rulli(0) = rulli(1), 3, 0))
        Dim vincita = 10 * moltiplicatore - 10
        Assert.Contains(If(vincita > 0, "Hai vinto " & vincita, "Hai perso " & -vincita) & " dollari! Hai " & (100 + vincita) & " dollari.", parlato)
        Assert.Contains("Hai " & (100 + vincita) & " dollari, quanto giochi?", parlato)
    End Sub

    <Fact>
    Public Sub G3_ThreeOfAKindPayByTheSymbolAndOnlyAPairOnTheFirstTwoReelsPaysThree()
        SulFiloDelleFinestre(Sub() Paga())
    End Sub

    Private Shared Sub Paga()
        ' Simboli: Banana 0, Mela 1, Uva 2, Bar 3, Anguria 4, Arancia 5, Limone 6
        Using slot As New WL.SlotMachine
            Dim privato = BindingFlags.NonPublic Or BindingFlags.Instance
            Dim punteggio = Function(a As Integer, b As Integer, c As Integer) As Integer
                                GetType(WL.SlotMachine).GetField("iSimbolo1", privato).SetValue(slot, a)
                                GetType(WL.SlotMachine).GetField("iSimbolo2", privato).SetValue(slot, b)
                                GetType(WL.SlotMachine).GetField("iSimbolo3", privato).SetValue(slot, c)
                                Return CInt(GetType(WL.SlotMachine).GetMethod("CalcolaPunteggio", privato).Invoke(slot, Nothing))
                            End Function
            Assert.Equal(10, punteggio(3, 3, 3))
            Assert.Equal(9, punteggio(1, 1, 1))
            Assert.Equal(4, punteggio(5, 5, 5))
            Assert.Equal(3, punteggio(2, 2, 6))
            Assert.Equal(0, punteggio(6, 2, 2))
            Assert.Equal(0, punteggio(2, 6, 2))
        End Using
    End Sub

    <Fact>
    Public Sub G4_LabirintoMovesTakesTheMilkAndARiddleAnsweredWrongCostsALife()
        Dim u As New Utente(registrato:=True)
        ' from the start: a wall to the south; north twice, east to the milk, back, north to a riddle
        Dim tutteLeRisposte = " lavagna ombra ancora mare porci comodi{ENTER}"
        u.Usa(Menu("Giochi", "Labirinto", "VisualizzaTesto>{ESC}", "@Gioca",
                   "s{ENTER}", "Messaggio>{ENTER}", "n{ENTER}", "n{ENTER}", "e{ENTER}", "Messaggio>{ENTER}",
                   "prendi ciotola{ENTER}", "Messaggio>{ENTER}", "o{ENTER}", "n{ENTER}",
                   "VisualizzaTesto>{ENTER}", "non lo so{ENTER}", "Messaggio>{ENTER}", "@Sì", tutteLeRisposte, "Messaggio>{ENTER}",
                   "vite{ENTER}", "Messaggio>{ENTER}", "esci{ENTER}", "@Sì", "@No"))
        Dim parlato = u.Parlato()
        Assert.Contains("Di qui non puoi andare", parlato)
        Assert.Contains("Camminando hai urtato una ciotola di latte", parlato)
        Assert.Contains("Hai preso la ciotola", parlato)
        Assert.Contains("Sbagliato! Hai perso una vita!", parlato)
        Assert.Contains("Bravo! Risposta esatta!", parlato)
        Assert.Contains("Hai 2 vite!", parlato)
    End Sub

    <Fact>
    Public Sub G4_TheGuardWantsTheLettersOfHisNumberNotItsHalf()
        Dim u As New Utente(registrato:=True)
        ' The guard stands 30 steps from the start: at the first "Cosa fai?" the player is put one
        ' step north of him, and the guard's number is made 28 ("ventotto": 8 letters, as the story
        ' of the guard and the password tells).
        u.UsaSchermo(Sub()
                         Dim privato = BindingFlags.NonPublic Or BindingFlags.Instance
                         Dim vicino As New System.Windows.Forms.Timer With {.Interval = 100}
                         AddHandler vicino.Tick, Sub()
                                                     Dim gioco = Application.OpenForms.OfType(Of WL.Labirinto)().FirstOrDefault()
                                                     If gioco Is Nothing OrElse Not Application.OpenForms.OfType(Of WL.Winlucy.Dialogs.WinlucyRichiediStringa)().Any(Function(f) f.Visible AndAlso f.Text = "Cosa fai?") Then Return
                                                     vicino.Stop()
                                                     GetType(WL.Labirinto).GetField("posizioneAttualeX", privato).SetValue(gioco, 7)
                                                     GetType(WL.Labirinto).GetField("posizioneAttualeY", privato).SetValue(gioco, 8)
                                                     GetType(WL.Labirinto).GetField("Generator", privato).SetValue(gioco, New NumeroFisso(28))
                                                 End Sub
                         vicino.Start()
                         WL.Form1.Main()
                         vicino.Stop()
                     End Sub, Menu("Giochi", "Labirinto", "VisualizzaTesto>{ESC}", "@Gioca", "s{ENTER}", "VisualizzaTesto>{ENTER}",
                                   "{ENTER}", "Messaggio>{ENTER}", "@Sì", "14{ENTER}", "Messaggio>{ENTER}", "@Sì", "{BS}{BS}{BS}8{ENTER}", "Messaggio>{ENTER}",
                                   "esci{ENTER}", "@Sì", "@No"))
        Dim parlato = u.Parlato()
        Assert.Contains("Il numero che ti dico è 28", parlato)
        Assert.Matches("Sbagliato! Hai perso una vita![\s\S]*Bravo! Risposta esatta!", parlato)
        ' no answer is a wrong answer too
        Assert.Equal(2, Regex.Matches(parlato, "Sbagliato! Hai perso una vita!").Count)
    End Sub

    ''' <summary>A Random that draws the number given whenever it can.</summary>
    Private Class NumeroFisso
        Inherits Random
        Private ReadOnly numero As Integer
        Public Sub New(numero As Integer)
            Me.numero = numero
        End Sub
        Public Overrides Function [Next](minValue As Integer, maxValue As Integer) As Integer
            Return If(numero >= minValue AndAlso numero < maxValue, numero, minValue)
        End Function
    End Class

#End Region

#Region "Prodotti Garrovel"

    <Fact>
    Public Sub P1_ProdottiGarrovelOrdersAProductOfTheCatalogueByMail()
        Dim u As New Utente(registrato:=True)
        Dim posta = Path.Combine(Path.GetTempPath(), "posta-" & Path.GetRandomFileName())
        Using server = ServerPosta(posta, "ServerSmtpVetrina", "PortaSmtpVetrina")
            ' a category with one product, without a description, seen, back; an empty one, back; then
            ' a product ordered, cancelled when the name and then the phone are asked again after being
            ' left empty; ordered again, shipped to the residence; the note is asked again when left
            ' empty, and Esc at the confirmation, not cancelled, asks it again
            u.Usa("{ESC}", "@Prodotti Garrovel", "@Motricità", "@Mouse a joystick Guida", "VisualizzaTesto>{ESC}", "{ESC}", "@Articoli ricondizionati", "{ESC}", "@Cecità", "@Barra braille Fila 40",
                  "VisualizzaTesto>{ENTER}", "@Sì", "{ENTER}", "Messaggio>{ENTER}", "{ESC}", "@Sì", "Messaggio>{ENTER}",
                  "@Prodotti Garrovel", "@Cecità", "@Barra braille Fila 40", "VisualizzaTesto>{ENTER}", "@Sì", "Anna{ENTER}", "Rossi{ENTER}", "Via Roma 1{ENTER}",
                  "00100{ENTER}", "Roma{ENTER}", "RM{ENTER}", "@Sì", "RSSNNA80A41H501X{ENTER}", "{ENTER}", "Messaggio>{ENTER}", "{ESC}", "@Sì", "Messaggio>{ENTER}",
                  "@Prodotti Garrovel", "@Cecità", "@Barra braille Fila 40",
                  "VisualizzaTesto>{ENTER}", "@Sì", "Anna{ENTER}", "Rossi{ENTER}", "Via Roma 1{ENTER}", "00100{ENTER}", "Roma{ENTER}", "RM{ENTER}", "@Sì",
                  "RSSNNA80A41H501X{ENTER}", "0612345678{ENTER}", "@Non vedente", "anna@example.org{ENTER}", "{ENTER}", "Messaggio>{ENTER}",
                  "Consegna al mattino{ENTER}", "Messaggio>{ENTER}", "VisualizzaTesto>{ESC}", "@Sì", "SelezionaStringaInLista>{ENTER}", "{ESC}", "@No", "@Sì",
                  "Messaggio>{ENTER}", "Messaggio>{ENTER}", "@Esci", "@Esci senza spegnere")
        End Using
        Assert.Contains("Mouse a joystick Guida", u.Parlato())
        Assert.Contains("Nessun prodotto.", u.Parlato())
        Assert.Contains("Ordine annnullato", u.Parlato())
        Assert.Contains("Ordine inviato", u.Parlato())
        Dim ordine = Corpo(Utente.Ricevuti(posta, "ordini@rivenditore.example").Single())
        Assert.Contains("Nome: Anna", ordine)
        Assert.Contains("Note: Consegna al mattino", ordine)
        Assert.Contains("Richiede: Barra braille Fila 40 al prezzo di: 2490.00 €", ordine)
    End Sub

#End Region

#Region "Strumenti"

    <Fact>
    Public Sub T1_AggiornaWinLucyDownloadsTheUpdateAndStartsTheUpdaterWithIt()
        Dim u As New Utente(registrato:=True)
        ' the running version (the test runner's) is not the site's: WinLucy offers the update
        u.Usa("{ESC}", "@Strumenti", "@Aggiorna WinLucy", "@Sì")
        Assert.Contains("E' presente un nuovo aggiornamento", u.Parlato())
        Dim cartella = Path.Combine(u.Dati, "WlUpdate")
        ' an installed WinLucy (no data folder beside the exe) gets the installer
        Assert.True(File.Exists(Path.Combine(cartella, "WU.exe")))
        For Each nome In {"update.exe", "update.exe.config", "libwinlucynative.so"}
            Assert.True(File.Exists(Path.Combine(cartella, nome)), nome)
        Next
        ' the updater runs from there with the download (after WinLucy has closed)
        Dim pid = 0
        For i = 1 To 50
            pid = Processo(Path.Combine(cartella, "update.exe") & " ")
            If pid <> 0 Then Exit For
            Thread.Sleep(100)
        Next
        Assert.NotEqual(0, pid)
        Assert.Contains("WU.exe", File.ReadAllText("/proc/" & pid & "/cmdline"))
        ' it reaches user32 (FindWindow: is WinLucy still open?) through the native stand-in
        Dim nativa = False
        Do While Not nativa AndAlso Directory.Exists("/proc/" & pid)
            Try
                nativa = File.ReadAllText("/proc/" & pid & "/maps").Contains("libwinlucynative.so")
            Catch ex As IOException
            End Try
            Thread.Sleep(10)
        Loop
        Assert.True(nativa)
        Dim limite = DateTime.UtcNow.AddSeconds(30)
        Do While Directory.Exists("/proc/" & pid) AndAlso DateTime.UtcNow < limite
            Thread.Sleep(100)
        Loop
    End Sub

    <Fact>
    Public Sub T1_AggiornaWinLucySaysSoWhenTheSiteCannotBeReached()
        Dim u As New Utente(registrato:=True)
        ' nothing listens on the proxy's port: the site's versions file can't be had
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & Utente.PortaLibera())
        u.Usa(Menu("Strumenti", "Aggiorna WinLucy", "Messaggio>{ENTER}"))
        Assert.Contains("Impossibile verificare la presenza di aggiornamenti", u.Parlato())
    End Sub

    <Fact>
    Public Sub T2_VersioneTellsTheVersion()
        Dim u As New Utente(registrato:=True)
        u.Usa(Menu("Strumenti", "Versione di WinLucy", "{ENTER}"))
        Assert.Matches("Versione di WinLucy: \d+\.\d+\.\d+\.\d+", u.Parlato())
    End Sub

    <Fact>
    Public Sub T3_AssistenzaMailsTheRequestAndRunsTheRemoteSessionWithoutHangingTheMenu()
        Dim u As New Utente(registrato:=True)
        Dim posta = Path.Combine(Path.GetTempPath(), "posta-" & Path.GetRandomFileName())
        ' the QuickSupport stand-in's window belongs to a "teamviewer" process while the session runs;
        ' the session ID it shows is the name of its pane (an X window) of nine digits
        Dim visto = False, fatto = False, id = ""
        Dim osservatore As New Thread(Sub()
                                          Do Until fatto
                                              If Processo(Nothing, "teamviewer") <> 0 Then visto = True
                                              If visto AndAlso id = "" Then
                                                  Using x = Process.Start(New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                                                      id = Regex.Match(x.StandardOutput.ReadToEnd(), """(\d{3} \d{3} \d{3})""").Groups(1).Value
                                                  End Using
                                              End If
                                              Thread.Sleep(200)
                                          Loop
                                      End Sub) With {.IsBackground = True}
        osservatore.Start()
        Using server = ServerPosta(posta, "ServerSmtpAssistenza", "PortaSmtpAssistenza")
            u.Usa(Menu("Strumenti", "Assistenza", "@Richiedi assistenza", "anna@example.org{ENTER}", "Non riesco a leggere la posta.{ENTER}", "Messaggio>{ENTER}",
                       "@Assistenza", "@Avvia sessione remota", "VisualizzaTesto>{DOWN}", "{DOWN}", "{DOWN}", "{DOWN}", "{ESC}"))
        End Using
        fatto = True
        Assert.Contains("Richiesta avvenuta con successo", u.Parlato())
        Dim richiesta = Corpo(Utente.Ricevuti(posta, "sviluppo@sviluppatori.example").Single())
        Assert.Contains("email dell'utente: anna@example.org", richiesta)
        Assert.Contains("Richiesta: Non riesco a leggere la posta.", richiesta)
        Assert.True(visto)
        ' the session text, read line by line, tells the ID the window showed
        Assert.Matches("^\d{3} \d{3} \d{3}$", id)
        Assert.Contains("Il Tuo ID: " & String.Join(" ", id.Replace(" ", "").Select(Function(c) c.ToString())), u.Parlato())
        ' the session's end closed the window
        Assert.Equal(0, Processo(Nothing, "teamviewer"))
    End Sub

    <Fact>
    Public Sub T4_VelocitaInternetTimesTheDownloadAndPingsThisMachine()
        Dim u As New Utente(registrato:=True)
        Utente.Impostazioni("HostPingVelocita") = "127.0.0.1"
        u.Usa(Menu("Strumenti", "Velocità Internet", "{DOWN}", "{DOWN}", "{DOWN}", "{ESC}"))
        Dim parlato = u.Parlato()
        Assert.Contains("Stato: online", parlato)
        Assert.Matches("Tempo download 1 MB: [\d.,]+ s", parlato)
        Assert.Matches("Velocità: \d+ kb/s", parlato)
        Assert.Matches("Ping: \d+ ms", parlato)
        Assert.False(File.Exists(Path.Combine(u.Dati, "Documenti", "speedtest.txt")))
    End Sub

    <Fact>
    Public Sub T5_CalcolatriceChainsTheFourOperationsAndRefusesADivisionByZero()
        Dim u As New Utente(registrato:=True)
        u.Usa(Menu("Strumenti", "Calcolatrice", "12{ENTER}", "@più", "{ENTER}", "5{ENTER}", "{ENTER}", "@diviso", "0{ENTER}", "Messaggio>{ENTER}",
                   "{ENTER}", "@per", "3{ENTER}", "{ENTER}", "@meno", "1{ENTER}", "{ENTER}", "@diviso", "2{ENTER}", "{ESC}"))
        Assert.Matches("Dato obbligatorio[\s\S]*Risultato 17[\s\S]*Divisione per zero non consentita[\s\S]*Risultato 17[\s\S]*Risultato 51[\s\S]*Risultato 50[\s\S]*Risultato 25", u.Parlato())
    End Sub

    <Fact>
    Public Sub T6_DataEOraTellsTodayAndTheTime()
        Dim u As New Utente(registrato:=True)
        Dim it = New CultureInfo("it-IT").DateTimeFormat, oggi = Date.Now
        u.Usa(Menu("Strumenti", "Controllo data e ora", "{ENTER}"))
        Assert.Contains(it.GetDayName(oggi.DayOfWeek) & " " & oggi.Day & " " & it.GetMonthName(oggi.Month) & " " & oggi.Year & ", sono le", u.Parlato())
    End Sub

    <Fact>
    Public Sub T7_CronometroStopsAtTheFirstKeyAndTellsTheTime()
        Dim u As New Utente(registrato:=True)
        ' Alt types nothing: the watch runs on; the space stops it
        u.Usa(Menu("Strumenti", "Cronometro", "{ALT}", "{ALT}", " ", "{ENTER}"))
        Dim secondi = Regex.Match(u.Parlato(), "(\d+) secondi\s*Premi invio")
        Assert.True(secondi.Success, u.Parlato())
        Assert.InRange(CInt(secondi.Groups(1).Value), 2, 10)
    End Sub

    <Fact>
    Public Sub T8_ContoAllaRovesciaCountsTheSecondsDownAfterRefusingANonNumber()
        Dim u As New Utente(registrato:=True)
        u.Usa(Menu("Strumenti", "Conto alla rovescia", "{ENTER}", "{BS}tre{ENTER}", "{BS}{BS}{BS}{BS}3{ENTER}", "Messaggio>{ENTER}"))
        Assert.Contains("Dati inseriti non validi", u.Parlato())
        Assert.Matches("3\s+2\s+1\s+Tempo scaduto", u.Parlato())
    End Sub

    <Fact>
    Public Sub T9_ImmaginiShowsThePicturesOneAfterTheOther()
        Dim u As New Utente(registrato:=True)
        Dim cartella = Path.Combine(u.Dati, "Immagini")
        Directory.CreateDirectory(cartella)
        For Each nome In {"mare", "monti"}
            Using b As New Bitmap(40, 20)
                b.Save(Path.Combine(cartella, nome & ".png"), Imaging.ImageFormat.Png)
            End Using
        Next
        u.Usa(Menu("Strumenti", "Immagini", "{DOWN}", "{ESC}"))
        ' the first picture's name at the start, the other's after the arrow
        Dim nomi = u.Parlato().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Trim()).Where(Function(l) l = "mare" OrElse l = "monti").Distinct()
        Assert.Equal(2, nomi.Count())
    End Sub

    <Fact>
    Public Sub T9_ImmaginiOnAnEmptyFolderSaysSoAndGoesBackToTheMenu()
        Dim u As New Utente(registrato:=True)
        Directory.CreateDirectory(Path.Combine(u.Dati, "Immagini"))
        u.Usa(Menu("Strumenti", "Immagini", "Messaggio>{ENTER}"))
        Assert.Contains("Nessuna immagine nella cartella", u.Parlato())
        Assert.DoesNotContain(u.Finestre, Function(f) f.StartsWith("VisualizzaImmagini"))
    End Sub

    <Fact>
    Public Sub T10_DatiAccountUtenteListsTheRegistrationData()
        Dim u As New Utente(registrato:=True)
        u.Usa(Menu("Strumenti", "Dati account utente", "{DOWN}", "{DOWN}", "{ESC}", "Messaggio>{ENTER}"))
        Assert.Contains("Nome: Anna", u.Parlato())
        Assert.Contains("Cognome: Rossi", u.Parlato())
        Assert.Contains("assistenza@ente.example", u.Parlato())
    End Sub

    <Fact>
    Public Sub T11_PuliziaComputerEmptiesTheTemporaryFoldersOfItsOwnRun()
        ' The temporary folder is fixed for a process (Path.GetTempPath reads TMPDIR once): WinLucy
        ' runs here as a process of its own, with a scratch TMPDIR and working folder (where the
        ' code's Windows temp folder, "Temp", lands), never the test run's.
        Dim prova = Path.Combine(Path.GetTempPath(), "pulizia-" & Path.GetRandomFileName())
        Dim temp = Path.Combine(prova, "tmp"), casa = Path.Combine(prova, "home"), parlato = Path.Combine(prova, "parlato.txt")
        Directory.CreateDirectory(Path.Combine(temp, "vecchia", "sotto"))
        File.WriteAllText(Path.Combine(temp, "vecchia", "sotto", "a.tmp"), "a")
        File.WriteAllText(Path.Combine(temp, "b.tmp"), "b")
        Directory.CreateDirectory(Path.Combine(prova, "Temp"))
        File.WriteAllText(Path.Combine(prova, "Temp", "c.tmp"), "c")
        Dim u As New Utente(registrato:=True)
        Directory.CreateDirectory(Path.Combine(casa, "Selvavio", "Impostazioni"))
        File.Copy(Path.Combine(u.Dati, "Impostazioni", "datiUtente.xml"), Path.Combine(casa, "Selvavio", "Impostazioni", "datiUtente.xml"))
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WinLucy.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = prova}
        info.EnvironmentVariables("TMPDIR") = temp
        info.EnvironmentVariables("HOME") = casa
        info.EnvironmentVariables("WINLUCY_SPEECH_LOG") = parlato
        Using p = Process.Start(info)
            Try
                ' the news of another version (if any) with Esc, the almanac with Enter
                If Attendi(parlato, "per andare al menu principale|Novità di WinLucy") = "Novità di WinLucy" Then Utente.Digita("{ESC}")
                Attendi(parlato, "per andare al menu principale")
                Utente.Digita("{ENTER}")
                Attendi(parlato, "Editor 1di13")
                Utente.Digita(String.Concat(Enumerable.Repeat("{DOWN}", 9)) & "{ENTER}")
                Attendi(parlato, "Aggiorna WinLucy")
                Utente.Digita("{UP}{UP}{ENTER}")
                Attendi(parlato, "Pulizia computer terminata")
            Finally
                p.Kill()
                p.WaitForExit()
            End Try
        End Using
        Assert.False(Directory.Exists(Path.Combine(temp, "vecchia")))
        Assert.False(File.Exists(Path.Combine(temp, "b.tmp")))
        Assert.False(File.Exists(Path.Combine(prova, "Temp", "c.tmp")))
        Assert.True(File.Exists(parlato))
    End Sub

#End Region

#Region "Helpers"

    ' Runs a check on the thread of WinLucy's windows, where its forms are made, with the
    ' character size WinLucy sets at start (LoadDefaultCharSettings) when no start came before.
    Private Shared Sub SulFiloDelleFinestre(prova As Action)
        If WL.Common.giCharSize = 0 Then WL.Common.giCharSize = 42
        Call New Utente(registrato:=True).UsaSchermo(prova)
    End Sub

    ' From the start (the news window first) to the entry of a main-menu item, the answers, then
    ' back to the main menu and out of WinLucy.
    Private Shared Function Menu(voce As String, sottovoce As String, ParamArray risposte As String()) As String()
        Return {"{ESC}", "@" & voce, "@" & sottovoce}.Concat(risposte).Concat({"{ESC}", "@Esci", "@Esci senza spegnere"}).ToArray()
    End Function

    ' The mail stand-in on a free port of 127.0.0.1, with the program's fixed sender accounts, and
    ' the SMTP setting given pointed at it; folder keeps what it receives. Disposing stops it.
    Private Shared Function ServerPosta(cartella As String, server As String, porta As String) As IDisposable
        Dim smtp = Utente.PortaLibera()
        Dim script = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "stubs", "mailserver", "mailserver.py"))
        Dim p = Process.Start(New ProcessStartInfo("python3", String.Format("""{0}"" --dir ""{1}"" --smtp {2} --pop3 {3} --account ""richieste@servizio.example:PASSWORD_PLACEHOLDER"" --account ""negozio@vetrina.example:<SMTP_PASSWORD>""",
                                                                            script, cartella, smtp, Utente.PortaLibera())) With {.UseShellExecute = False})
        Utente.AttendiPorta(smtp)
        Utente.Impostazioni(server) = "127.0.0.1"
        Utente.Impostazioni(porta) = smtp
        Return New Fermo(p)
    End Function

    Private Class Fermo
        Implements IDisposable
        Private ReadOnly p As Process
        Public Sub New(p As Process)
            Me.p = p
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            p.Kill()
            p.WaitForExit()
        End Sub
    End Class


    ' The text of a single-part message, decoded when it came in base64.
    Private Shared Function Corpo(eml As String) As String
        Dim parti = Regex.Split(eml.Replace(vbCrLf, vbLf), "\n\n")
        Dim testo = String.Join(vbLf & vbLf, parti.Skip(1))
        If Regex.IsMatch(parti(0), "Content-Transfer-Encoding:\s*base64", RegexOptions.IgnoreCase) Then
            Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(testo.Replace(vbLf, "").Trim()))
        End If
        Return testo
    End Function

    ' A running process whose command line contains parte (or whose name is nome); 0 if none.
    Private Shared Function Processo(parte As String, Optional nome As String = Nothing) As Integer
        For Each cartella In Directory.GetDirectories("/proc")
            Dim pid As Integer
            If Not Integer.TryParse(Path.GetFileName(cartella), pid) Then Continue For
            Try
                If nome IsNot Nothing AndAlso File.ReadAllText(Path.Combine(cartella, "comm")).Trim() = nome Then Return pid
                If parte IsNot Nothing AndAlso File.ReadAllText(Path.Combine(cartella, "cmdline")).Replace(ChrW(0), " ").Contains(parte) Then Return pid
            Catch ex As IOException
            Catch ex As UnauthorizedAccessException
            End Try
        Next
        Return 0
    End Function

    ' Waits until the speech log holds one of the texts (a regular expression); returns it.
    Private Shared Function Attendi(parlato As String, testi As String) As String
        Dim limite = DateTime.UtcNow.AddSeconds(60)
        Do
            Dim m = Regex.Match(If(File.Exists(parlato), File.ReadAllText(parlato), ""), testi)
            If m.Success Then Return m.Value
            Thread.Sleep(200)
        Loop Until DateTime.UtcNow > limite
        Throw New TimeoutException("not spoken: " & testi)
    End Function

    ' Plays a level of Tessere braille as a player with a braille line does: a routing key over a
    ' tile shows the board with that tile's animal; two tiles with the same animal are taken and
    ' show as blanks. Each tile is a cell of the board, ⠿ while in play.
    Private Shared Sub GiocaTessere(celle As String, tasti As String, tessere As Integer)
        Try
            Dim righe = Function() As String()
                            Try
                                Return If(File.Exists(celle), File.ReadAllLines(celle), {})
                            Catch ex As IOException
                                Return {}
                            End Try
                        End Function
            Dim tavola = Function(l As String) l.Length > tessere AndAlso l.Take(tessere).All(Function(c) c = "⠿"c OrElse c = "⠀"c) AndAlso l(tessere) = "⠀"c
            Dim limite = DateTime.UtcNow.AddSeconds(80)
            Do Until righe().Any(Function(l) l.StartsWith(New String("⠿"c, tessere) & "⠀", StringComparison.Ordinal)) OrElse DateTime.UtcNow > limite
                Thread.Sleep(100)
            Loop
            Thread.Sleep(1500)
            ' a routing key, then what the line shows: the animal of a board line, "" for a board
            ' with none, Nothing for another text (the level's end)
            Dim premi = Function(n As Integer) As String
                            Dim prima = righe().Length
                            File.WriteAllText(tasti, "cr " & n & vbLf)
                            Dim attesa = DateTime.UtcNow.AddSeconds(5)
                            Do While righe().Length <= prima AndAlso DateTime.UtcNow < attesa
                                Thread.Sleep(50)
                            Loop
                            Thread.Sleep(300)
                            Dim l = righe().Last()
                            Return If(tavola(l), l.Substring(tessere).Trim("⠀"c), Nothing)
                        End Function
            Dim visti As New Dictionary(Of Integer, String), presi As New HashSet(Of Integer)
            Dim ignota = Function() Enumerable.Range(1, tessere).First(Function(t) Not presi.Contains(t) AndAlso Not visti.ContainsKey(t))
            limite = DateTime.UtcNow.AddSeconds(18)
            Do While presi.Count < tessere AndAlso DateTime.UtcNow < limite
                Dim coppia = visti.Keys.Where(Function(a) Not presi.Contains(a)).
                    SelectMany(Function(a) visti.Keys.Where(Function(b) b > a AndAlso Not presi.Contains(b) AndAlso visti(b) = visti(a)).Select(Function(b) {a, b})).FirstOrDefault()
                If coppia IsNot Nothing Then
                    premi(coppia(0)) : premi(coppia(1))
                    presi.UnionWith(coppia)
                    Continue Do
                End If
                Dim prima = ignota()
                visti(prima) = premi(prima)
                Dim seconda = visti.Keys.FirstOrDefault(Function(t) t <> prima AndAlso Not presi.Contains(t) AndAlso visti(t) = visti(prima))
                If seconda = 0 Then seconda = ignota()
                Dim animale = premi(seconda)
                If String.IsNullOrEmpty(animale) Then
                    presi.UnionWith({prima, seconda})
                ElseIf Not visti.ContainsKey(seconda) Then
                    visti(seconda) = animale
                End If
            Loop
        Catch ex As Exception
            Console.WriteLine("GiocaTessere: " & ex.ToString())
        End Try
    End Sub

#End Region

End Class
