' The Internet screens (I1–I7), Wikipedia (C6) and the almanac, through the browser engine
' stand-in (stubs/MonoWebKit) and the stand-in web server of tests/run, which serves each site
' from stubs/webserver/data/<host>/ and stubs/webserver/sites/.
Public Class InternetTests

    ''' <summary>
    ''' Reads a text file as trimmed, non-blank lines, so assertions compare whole lines regardless
    ''' of indentation or empty lines, and testo.Last() is the last line with text even when the
    ''' file ends in blank lines; a missing file makes ReadAllLines throw, which fails the test.
    ''' </summary>
    Private Shared Function Righe(file As String) As String()
        Return System.IO.File.ReadAllLines(file).Select(Function(r) r.Trim()).Where(Function(r) r <> "").ToArray()
    End Function

    ''' <summary>
    ''' The page is saved after going back and then forward again, so it must be the linked news
    ''' page and not the home page: Assert.Equal on the first saved line expects the page's heading
    ''' to come before any other non-blank text.
    ''' </summary>
    <Fact>
    Public Sub I1_WebBrowsingOpensAnAddressFollowsALinkGoesBackAndForwardAndSaves()
        Dim u As New Utente(registrato:=True)
        u.Usa("{ESC}", "@Internet", "@Navigazione web", "www.uiciechi.it{ENTER}", "WebBrowserFree>{ALT}", "@Link", "@Notizie",
              "WebBrowserFree>{ALT}", "@Pagina web precedente", "WebBrowserFree>{ALT}", "@Pagina web successiva",
              "WebBrowserFree>{ALT}", "@Documento", "@Salva documento con nome", "notizie{ENTER}", "@.txt", "{ENTER}",
              "WebBrowserFree>{ALT}", "@Esci", "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        ' The name typed in the save prompt with the .txt choice gives notizie.txt in the user's
        ' Documenti folder; Righe throws if nothing was written there.
        Dim testo = Righe(Path.Combine(u.Dati, "Documenti", "notizie.txt"))
        Assert.Equal("Notizie", testo(0))
        Assert.Contains("Corsi di braille per adulti", testo)
    End Sub

    ''' <summary>
    ''' Three fields are filled (a text, an email and a choice from a list) before submitting, and
    ''' the expected reply sentence repeats all three values, so losing any one of them makes the
    ''' assertion fail.
    ''' </summary>
    <Fact>
    Public Sub I1_AFormIsFilledInFieldByFieldAndSent()
        Dim u As New Utente(registrato:=True)
        u.Usa("{ESC}", "@Internet", "@Navigazione web", "www.uiciechi.it{ENTER}", "WebBrowserFree>{ALT}", "@Campi di inserimento",
              "@INPUT text", "Anna{ENTER}", "@INPUT email", "anna@example.org{ENTER}", "@SELECT", "@Torino", "@INPUT submit",
              "WebBrowserFree>{ALT}", "@Esci", "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Grazie Anna: la newsletter della sezione di Torino arriverà a anna@example.org.", u.Parlato())
    End Sub

    <Fact>
    Public Sub I1_AddsAFavouriteRefusesAWrongAddressAndSearchesWithGoogle()
        Dim u As New Utente(registrato:=True)
        ' The favourite is added from the news page, then a text with a space is typed as an
        ' address; the plain {ENTER} after it comes before the next address is typed.
        u.Usa("{ESC}", "@Internet", "@Navigazione web", "www.uiciechi.it/notizie.html{ENTER}", "WebBrowserFree>{ALT}", "@Aggiungi ai preferiti", "{ENTER}",
              "WebBrowserFree>{ALT}", "@Nuovo indirizzo web", "pagina sbagliata{ENTER}", "{ENTER}", "www.google.it{ENTER}", "alpi wikipedia{ENTER}",
              "WebBrowserFree>{ALT}", "@Esci", "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        ' Trimmed lines of browserlibero.txt are searched, so the favourite may sit on any line of
        ' the file.
        Assert.Contains("www.uiciechi.it/notizie.html", Righe(Path.Combine(u.Dati, "Impostazioni", "browserlibero.txt")))
        Dim parlato = u.Parlato()
        ' The refusal repeats the text exactly as typed, followed by the syntax message.
        Assert.Contains("pagina sbagliata sintassi errata.", parlato)
        ' of a search only the titles of the results (h3) are shown
        Assert.Contains("Monte Bianco - Wikipedia", parlato)
        ' The snippet line belongs to the same search result whose title is spoken, so its absence
        ' shows that only the titles are read.
        Assert.DoesNotContain("La montagna più alta delle Alpi", parlato)
    End Sub

    <Fact>
    Public Sub I1_ALinkOfAMailMessageOpensInTheBrowser()
        Dim u As New Utente(registrato:=True)
        ' The received folder must exist before WriteAllText, which does not create directories.
        Directory.CreateDirectory(Path.Combine(u.Dati, "Posta", "Ricevute"))
        ' Lines are joined with CRLF and an empty line separates the headers from the HTML body;
        ' the final empty element ends the file with a line break.
        File.WriteAllText(Path.Combine(u.Dati, "Posta", "Ricevute", "20261214193000000 notizie.eml"), String.Join(vbCrLf,
            "From: Carla Bianchi <carla@example.org>", "To: anna@example.org", "Subject: Notizie", "Date: Mon, 14 Dec 2026 19:30:00 +0100",
            "MIME-Version: 1.0", "Content-Type: text/html; charset=utf-8", "", "<p>Guarda le <a href=""http://www.uiciechi.it/notizie.html"">notizie della UICI</a>.</p>", ""))
        u.Usa("{ESC}", "@Posta elettronica", "@Posta in arrivo", "{ENTER}", "{ENTER}", "{ALT}", "@Link", "@notizie della UICI", "@Sì",
              "WebBrowserFree>{ESC}", "{ESC}", "{ESC}", "{ESC}", "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        ' This line is also what the first I1 test finds on the news page, so it proves the
        ' browser opened the link's target.
        Assert.Contains("Corsi di braille per adulti", u.Parlato())
    End Sub

    <Fact>
    Public Sub I2_TelevideoReadsAPageWithItsSubpagesFollowsALinkAndSaves()
        Dim u As New Utente(registrato:=True)
        ' After choosing the METEO heading, F5 reads on from it; the link and the save use the
        ' same Documento menu path as the web browser.
        u.Usa("{ESC}", "@Internet", "@Televideo", "101{ENTER}", "WebTelevideo>{ALT}", "@Intestazioni", "@METEO", "WebTelevideo>{F5}",
              "WebTelevideo>{ALT}", "@Link", "@Treni", "WebTelevideo>{ALT}", "@Documento", "@Salva documento con nome", "treni{ENTER}", "@.txt", "{ENTER}",
              "WebTelevideo>{ALT}", "@Esci", "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        ' Subpage 1 of page 101 must be announced, showing the page was read with its subpages.
        Assert.Contains("pagina 101/1", parlato)
        ' Only the speech after the heading prompt is checked; if that prompt was never spoken
        ' IndexOf gives -1 and Substring throws, failing the test.
        Dim dopo = parlato.Substring(parlato.IndexOf("Seleziona l'intestazione"))
        Assert.Contains("Pioggia e vento forte", dopo)
        ' Text that must not follow the chosen heading, so reading restarted at METEO instead of
        ' reading the whole page again.
        Assert.DoesNotContain("Borse europee", dopo)
        ' Lines are joined with spaces so the expected sentence still matches if the saved text
        ' splits it across lines.
        Dim testo = String.Join(" ", Righe(Path.Combine(u.Dati, "Documenti", "treni.txt")))
        Assert.Contains("Garantiti i treni regionali delle fasce pendolari.", testo)
    End Sub

    <Fact>
    Public Sub I2_APageNumberOutOfRangeIsAskedAgain()
        Dim u As New Utente(registrato:=True)
        ' and a number too long for a page is refused as well
        u.Usa("{ESC}", "@Internet", "@Televideo", "950{ENTER}", "Messaggio>{ENTER}", "{BS}{BS}{BS}{BS}12345678901{ENTER}", "Messaggio>{ENTER}",
              String.Concat(Enumerable.Repeat("{BS}", 12)) & "102{ENTER}", "WebTelevideo>{ESC}",
              "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        ' Both refusals speak the same message with the allowed range.
        Assert.Contains("Numero errato. Minimo 100, massimo 899", parlato)
        ' Text of page 102, reached only after the two refusals.
        Assert.Contains("La protezione civile ha diramato l'allerta gialla", parlato)
    End Sub

    <Fact>
    Public Sub I3_TrainTimesFindTheStationAndListItsDepartures()
        Dim u As New Utente(registrato:=True)
        ' Two {DOWN} steps move through the station's list before {ESC} closes it.
        u.Usa("{ESC}", "@Internet", "@Orari treni", "torino{ENTER}", "OrarioFerroviario>{DOWN}", "{DOWN}", "{ESC}",
              "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        ' One departure line carries the train type and number, destination, time and expected
        ' platform together.
        Assert.Contains("REG 10203 per MILANO CENTRALE delle ore 07:20 binario previsto 5", parlato)
    End Sub

    <Fact>
    Public Sub I3_AStationWithNoDeparturesSaysSo()
        Dim u As New Utente(registrato:=True)
        ' The station is found but has no departures, so the message below replaces the list.
        u.Usa("{ESC}", "@Internet", "@Orari treni", "asti{ENTER}", "OrarioFerroviario>{ESC}", "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.Contains("Nessun viaggio trovato.", u.Parlato())
    End Sub

    <Fact>
    Public Sub I4_WeatherGivesTheNextHoursOfATownAndSaves()
        Dim u As New Utente(registrato:=True)
        ' The next-hours forecast is saved as meteo.txt through the window's Documento menu.
        u.Usa("{ESC}", "@Internet", "@Meteo", "@Dettaglio prossime ore", "Roma{ENTER}", "Meteo>{ALT}", "@Documento", "@Salva documento con nome", "meteo{ENTER}", "@.txt", "{ENTER}",
              "Meteo>{ESC}", "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim testo = Righe(Path.Combine(u.Dati, "Documenti", "meteo.txt"))
        ' The saved text opens with the town's heading.
        Assert.Equal("Previsioni per Roma", testo(0))
        ' Each hour becomes one line with sky, temperature, wind and precipitation.
        Assert.Contains("ore 12:00: sereno, 15 gradi, vento debole da ovest, precipitazioni assenti.", testo)
        ' The credit line closes the file; Last() relies on Righe dropping trailing blank lines.
        Assert.Equal("Previsioni a cura di ilMeteo.it", testo.Last())
    End Sub

    <Fact>
    Public Sub I4_AnUnknownTownIsAskedAgainThenTheWeekHasNoHours()
        Dim u As New Utente(registrato:=True)
        ' After the unknown town is refused the week forecast is chosen again; nine backspaces
        ' clear the nine letters of Atlantide before the valid town is typed.
        u.Usa("{ESC}", "@Internet", "@Meteo", "@Meteo della settimana", "Atlantide{ENTER}", "Messaggio>{ENTER}", "@Meteo della settimana", "{BS}{BS}{BS}{BS}{BS}{BS}{BS}{BS}{BS}Milano{ENTER}",
              "Meteo>{ESC}", "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        Assert.Contains("Atlantide non trovato.", parlato)
        ' six days, without the hours of the first
        Assert.Contains("Previsioni per Milano", parlato)
        ' Days carry a minimum and a maximum temperature instead of hourly lines.
        Assert.Contains("sereno, minima -3 gradi, massima 7 gradi.", parlato)
        Assert.DoesNotContain("ore 09:00", parlato)
    End Sub

    <Fact>
    Public Sub I5_WhitePagesFindTheSubscribersOfANameInATown()
        Dim u As New Utente(registrato:=True)
        ' The surname and then the town are asked in turn; the results window is closed with
        ' {ESC}, and a second {ESC} follows.
        u.Usa("{ESC}", "@Internet", "@Pagine Bianche", "@Nome", "Rossi{ENTER}", "Torino{ENTER}", "VisualizzaTesto>{ESC}", "{ESC}",
              "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        Assert.Contains("Rossi Mario", parlato)
        ' A second entry with the same surname must not be spoken, so the search returns only part
        ' of that surname's entries.
        Assert.DoesNotContain("Rossi Giuseppe", parlato)
    End Sub

    <Fact>
    Public Sub I5_ANumberFindsItsSubscriberAndNoResultSaysSo()
        Dim u As New Utente(registrato:=True)
        ' Twelve backspaces exceed the ten digits of the number searched before, so the surname
        ' prompt is empty before the new text even if it still holds that number.
        u.Usa("{ESC}", "@Internet", "@Pagine Bianche", "@Numero", "0115550042{ENTER}", "VisualizzaTesto>{ESC}",
              "@Nome", "{BS}{BS}{BS}{BS}{BS}{BS}{BS}{BS}{BS}{BS}{BS}{BS}Neri{ENTER}", "Napoli{ENTER}", "VisualizzaTesto>{ESC}", "{ESC}",
              "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        Assert.Contains("Bianchi Luisa", parlato)
        ' The empty result names both the surname and the town that were searched.
        Assert.Contains("Nessun risultato per Neri Napoli.", parlato)
    End Sub

    <Fact>
    Public Sub I6_StockExchangeFindsSharesAndReadsAQuote()
        Dim u As New Utente(registrato:=True)
        ' A two-letter search is accepted; {DOWN} then {ENTER} opens a share from the list and
        ' four {DOWN} steps read through its fields.
        u.Usa("{ESC}", "@Internet", "@Borsa e Finanza", "en{ENTER}", "{DOWN}", "{ENTER}", "{DOWN}", "{DOWN}", "{DOWN}", "{DOWN}", "{ESC}", "{ESC}",
              "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        Assert.Contains("Nome: ENEL", parlato)
        ' The price is spoken with a decimal comma.
        Assert.Contains("Prezzo: 6,873", parlato)
    End Sub

    <Fact>
    Public Sub I6_AOneLetterSearchIsRefusedAndRepeated()
        Dim u As New Utente(registrato:=True)
        ' A one-letter term is refused; after the refusal the search is typed again with a longer
        ' term and its share is opened.
        u.Usa("{ESC}", "@Internet", "@Borsa e Finanza", "e{ENTER}", "{ENTER}", "intesa{ENTER}", "{ENTER}", "{ESC}", "{ESC}",
              "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        Assert.Contains("Valore non valido.", parlato)
        Assert.Contains("Nome: INTESA SANPAOLO", parlato)
    End Sub

    <Fact>
    Public Sub I7_RoadMapsGiveTheWalkingRouteAndItsTotalDistance()
        Dim u As New Utente(registrato:=True)
        ' Start and destination are typed in turn, then the walking mode is chosen before stepping
        ' through the route with {DOWN}.
        u.Usa("{ESC}", "@Internet", "@Mappe stradali", "Stazione Porta Nuova, Torino{ENTER}", "Piazza Castello, Torino{ENTER}", "@A piedi",
              "{DOWN}", "{DOWN}", "{DOWN}", "{ESC}", "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        Assert.Contains("Procedi in direzione nord su Via Roma 650 m", parlato)
        ' The total distance uses a decimal comma and kilometres, while single steps are in
        ' metres.
        Assert.Contains("Distanza totale 1,3 km", parlato)
    End Sub

    <Fact>
    Public Sub I7_AnUnknownPlaceGivesAnError()
        Dim u As New Utente(registrato:=True)
        ' An unknown destination is only reported after a travel mode is chosen; {ENTER} on the
        ' message window returns to the main form.
        u.Usa("{ESC}", "@Internet", "@Mappe stradali", "Torino{ENTER}", "Atlantide{ENTER}", "@Auto", "Messaggio>{ENTER}",
              "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        ' The error text ends by asking for Enter, which the step before the main form answers.
        Assert.Contains("Errore: Non trovato. Premi invio.", u.Parlato())
    End Sub

    <Fact>
    Public Sub C6_WikipediaFindsAnArticleFollowsALinkJumpsToAHeadingAndSaves()
        Dim u As New Utente(registrato:=True)
        ' After following the link, the Clima heading is chosen and F5 reads on from it before the
        ' article is saved as alpi.txt.
        u.Usa("{ESC}", "@Cultura", "@Wikipedia", "Monte Bianco{ENTER}", "WebWikipedia>{ALT}", "@Link", "@Alpi",
              "WebWikipedia>{ALT}", "@Intestazioni", "@Clima", "WebWikipedia>{F5}", "WebWikipedia>{ALT}", "@Documento", "@Salva documento con nome", "alpi{ENTER}", "@.txt", "{ENTER}",
              "WebWikipedia>{ALT}", "@Esci", "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        ' The opening of the first article found for the search.
        Assert.Contains("Il Monte Bianco è la montagna più alta delle Alpi", u.Parlato())
        ' after the heading is chosen, its line is spoken and F5 reads on from there
        Dim dopo = u.Parlato().Substring(u.Parlato().IndexOf("Seleziona l'intestazione"))
        ' Text that follows the chosen heading.
        Assert.Contains("Il clima cambia con l'altitudine", dopo)
        ' Text that must not be read after the heading prompt.
        Assert.DoesNotContain("placca africana", dopo)
        Dim testo = Righe(Path.Combine(u.Dati, "Documenti", "alpi.txt"))
        ' Only the start of the first saved line is compared, and it is the linked article, not
        ' the first one.
        Assert.StartsWith("Le Alpi sono la principale catena montuosa d", testo(0))
        ' Headings are kept as lines of their own in the saved text.
        Assert.Contains("Clima", testo)
        ' No line of the saved text is Indice.
        Assert.DoesNotContain("Indice", testo)
    End Sub

    <Fact>
    Public Sub C6_ASearchWithNoSuchArticleListsTheResultsOrNone()
        Dim u As New Utente(registrato:=True)
        ' The first search finds no article of the same name and lists results; a new search from
        ' the menu then finds nothing.
        u.Usa("{ESC}", "@Cultura", "@Wikipedia", "ghiaccio{ENTER}", "WebWikipedia>{ALT}", "@Nuova ricerca", "unicorno{ENTER}",
              "WebWikipedia>{ALT}", "@Esci", "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        ' One result, counted in the list's range header.
        Assert.Contains("Risultati 1 - 1 di 1", parlato)
        Assert.Contains("La ricerca non ha prodotto risultati.", parlato)
    End Sub

    <Fact>
    Public Sub O2_TheAgendasAlmanacGivesToday()
        Dim u As New Utente(registrato:=True)
        File.WriteAllBytes(Path.Combine(u.Dati, "Impostazioni", "almanac.wlc"), {0})   ' no greeting at start
        u.Usa("{ESC}", "@Organizer", "@Agenda", "@Almanacco", "VisualizzaTesto>{ESC}", "{ESC}", "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.DoesNotContain("almanacco", u.Finestre)
        Dim parlato = u.Parlato()
        ' Today's date in Italian long form: day without a leading zero, full month name and
        ' four-digit year.
        Assert.Contains(Date.Today.ToString("d MMMM yyyy", New Globalization.CultureInfo("it-IT")), parlato)
        Assert.Contains("ACCADDE OGGI:", parlato)
    End Sub

End Class
