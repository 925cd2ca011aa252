Imports System.Text.RegularExpressions

' Media (D1–D3) from the main menu, as a new user. The music is WAV files the test makes with sox;
' the radio directory and YouTube are the stand-in web server's (stubs/webserver/sites/radio.py and
' youtube.py). What reached the sound device is the Windows Media Player stand-in's record
' (WINLUCY_AUDIO_LOG: each command it gave mpv, one JSON line each).
Public Class MediaTests

    ' Makes a WAV of a tone lasting secondi, as the user's music.
    Private Shared Sub Brano(file As String, secondi As Integer)
        Using p = Process.Start(New ProcessStartInfo("sox", String.Format("-n -r 22050 -c 1 ""{0}"" synth {1} sine 440 vol 0.3", file, secondi)) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

    Private Shared Function Musica(u As Utente, ParamArray brani As String()) As String
        Dim cartella = Path.Combine(u.Dati, "Musica")
        Directory.CreateDirectory(cartella)
        For Each b In brani
            Brano(Path.Combine(cartella, b), 30)
        Next
        Return cartella
    End Function

    ' Where the sound device's record goes for this run.
    Private Shared Function Registro(u As Utente) As String
        Dim file = Path.Combine(u.Dati, "audio.txt")
        Environment.SetEnvironmentVariable("WINLUCY_AUDIO_LOG", file)
        Return file
    End Function

    Private Shared Function Comandi(file As String) As String()
        Return If(IO.File.Exists(file), IO.File.ReadAllLines(file).Where(Function(l) l.StartsWith("{""command""")).ToArray(), {})
    End Function

    ' The media the player opened, in order.
    Private Shared Function Aperti(file As String) As String()
        Return Comandi(file).Select(Function(l) Regex.Match(l, """loadfile"",""([^""]*)""")).Where(Function(m) m.Success).Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    Private Shared ReadOnly Fine As String() = {"@Esci", "@Esci senza spegnere"}

    <Fact>
    Public Sub D1_LettoreMultimediale_SuonaIlBranoScelto_PassaAlSuccessivo_AlzaIlVolumeEMetteInPausa()
        Dim u As New Utente(registrato:=True)
        Dim cartella = Musica(u, "Primo brano.wav", "Secondo brano.wav")
        Dim audio = Registro(u)
        u.Usa({"{ESC}", "@Media", "@Lettore multimediale", "{ENTER}", "{ALT}", "@Brano successivo", "{ALT}", "@Alza il volume",
               "{ALT}", "@Pausa", "{ESC}", "{ESC}"}.Concat(Fine).ToArray())
        Assert.Contains("Primo brano.wav 1di2", u.Parlato())
        ' the first track is opened when the list is shown, again when Enter plays it
        Dim primo = Path.Combine(cartella, "Primo brano.wav")
        Assert.Equal({primo, primo, Path.Combine(cartella, "Secondo brano.wav")}, Aperti(audio))
        Dim inviati = Comandi(audio)
        Assert.Contains("{""command"":[""set_property"",""volume"",60]}", inviati)
        Assert.Equal("{""command"":[""set_property"",""pause"",true]}", inviati.Last(Function(l) l.Contains("""pause""")))
    End Sub

    <Fact>
    Public Sub D1_InSottofondoIlBranoContinuaMentreSiUsaIlMenu_CheRiapreIlLettore()
        Dim u As New Utente(registrato:=True)
        Dim cartella = Musica(u, "Primo brano.wav", "Secondo brano.wav", "Terzo brano.wav")
        Dim audio = Registro(u)
        u.Usa({"{ESC}", "@Media", "@Lettore multimediale", "@Secondo brano.wav", "{ALT}", "@Riproduci in sottofondo",
               "{DOWN}", "{UP}", "@Lettore multimediale", "{ESC}", "{ESC}", "{ESC}"}.Concat(Fine).ToArray())
        Dim parlato = u.Parlato()
        Assert.Contains("Radio web", parlato)
        ' opened with the list, then the second track played with Enter; the player shown again
        ' goes back to it and speaks it
        Assert.Equal({Path.Combine(cartella, "Primo brano.wav"), Path.Combine(cartella, "Secondo brano.wav")}, Aperti(audio))
        Dim inviati = Comandi(audio)
        Dim suonato = Array.FindLastIndex(inviati, Function(l) l.Contains("""loadfile"""))
        Assert.DoesNotContain(inviati.Skip(suonato), Function(l) l.Contains("""pause"",true"))
        ' Esc on the player shown again stops the track still playing and tells its name
        Assert.Contains("{""command"":[""stop""]}", inviati.Skip(suonato))
        Assert.Contains("Secondo brano.wav", parlato.Substring(parlato.IndexOf("Radio web")))
    End Sub

    <Fact>
    Public Sub D1_UnBranoApertoDaGestioneFile_SuccessivoEPrecedenteLoRiprendono()
        Dim u As New Utente(registrato:=True)
        Dim cartella = Musica(u, "Canzone.wav")
        Dim audio = Registro(u)
        Dim risali = Enumerable.Repeat("{ESC}", cartella.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries).Length + 2)
        ' in the file manager: the third entry is the music folder, whose only file is the song
        u.Usa({"{ESC}", "@Gestione file", "{DOWN}{DOWN}{ENTER}", "{ENTER}", "{ALT}", "@Brano successivo",
               "{ALT}", "@Brano precedente", "{ESC}", "{ESC}"}.Concat(risali).Concat(Fine).ToArray())
        Assert.Equal(Enumerable.Repeat(Path.Combine(cartella, "Canzone.wav"), 3), Aperti(audio))
    End Sub

    <Fact>
    Public Sub D1_IlLimiteDiAscoltoMetteInPausaIlBrano()
        Dim u As New Utente(registrato:=True)
        Musica(u, "Lungo brano.wav")
        Dim audio = Registro(u)
        ' a limit of 1 second; while the player menu is open and closed the limit passes, and the
        ' paused player (not playing) closes at the first Esc
        u.Usa({"{ESC}", "@Impostazioni", "@Media Player", "@Sì", "{BS}{BS}1{ENTER}", "{ESC}",
               "@Media", "@Lettore multimediale", "{ENTER}", "{ALT}", "{ESC}", "{ESC}", "{ESC}"}.Concat(Fine).ToArray())
        Assert.Contains("{""command"":[""set_property"",""pause"",true]}", Comandi(audio))
    End Sub

    <Fact>
    Public Sub D1_ConLaCartellaDellaMusicaVuotaLoDiceETornaAlMenu()
        Dim u As New Utente(registrato:=True)
        Musica(u)
        u.Usa({"{ESC}", "@Media", "@Lettore multimediale", "{ENTER}", "{ESC}"}.Concat(Fine).ToArray())
        Assert.Contains("Nessun brano nella cartella della musica", u.Parlato())
    End Sub

    <Fact>
    Public Sub D2_RadioWeb_UnaStazioneDelGenereScelto_ERadio24_VannoAlLettore()
        Dim u As New Utente(registrato:=True)
        Dim audio = Registro(u)
        u.Usa({"{ESC}", "@Media", "@Radio web", "@Ricerca per genere", "@Jazz & Blues", "@Jazz al Porto", "{UP}", "{ESC}", "{ESC}",
               "{ESC}", "@Radio24", "{UP}", "{ESC}", "{ESC}", "{ESC}", "{ESC}"}.Concat(Fine).ToArray())
        Assert.Contains("2 trovate Jazz al Porto", u.Parlato())
        Assert.Contains("Paused Jazz al Porto", u.Parlato())
        Assert.Equal({"http://jazzalporto.example:8010/stream", "http://shoutcast2.radio24.it:8000/live"}, Aperti(audio))
        Assert.Equal(2, Comandi(audio).Count(Function(l) l = "{""command"":[""set_property"",""volume"",60]}"))
    End Sub

    <Fact>
    Public Sub D2_UnaStazioneSpentaChiudeIlLettore_ESiTornaAiRisultati()
        Dim u As New Utente(registrato:=True)
        Dim audio = Registro(u)
        ' a station gone from the directory has no playlist: it is said, and no player opens; one off
        ' the air: the player says so and closes: the next Esc goes to the results list
        u.Usa({"{ESC}", "@Media", "@Radio web", "@Ricerca generica", "silenzio{ENTER}", "@Silenzio Notturno", "Messaggio>{ENTER}", "Messaggio>{ENTER}",
               "SelezionaStringaInLista>@Radio Silenzio", "Messaggio>{ENTER}",
               "SelezionaStringaInLista>{ESC}", "{ESC}", "{ESC}"}.Concat(Fine).ToArray())
        Assert.Contains("Errore durante lo scaricamento", u.Parlato())
        Assert.Equal({"http://radiosilenzio.example:8000/live"}, Aperti(audio))
        Assert.Contains("Errore nel Media Player", u.Parlato())
    End Sub

    <Fact>
    Public Sub D3_YouTube_CercaLegge_ETutteLePagineDeiRisultati_ESuonaQuelloScelto()
        Dim u As New Utente(registrato:=True)
        Dim audio = Registro(u)
        ' the first Esc after the search is passed over by the player, the second closes it
        u.Usa({"{ESC}", "@Media", "@Youtube", "musica classica{ENTER}", "@Vivaldi", "{UP}", "{ALT}", "@Alza il volume",
               "{ESC}", "{ESC}", "{ESC}"}.Concat(Fine).ToArray())
        Assert.Contains("Musica classica per studiare 1di8", u.Parlato())
        Assert.Equal(1, Aperti(audio).Length)
        Assert.StartsWith("https://rr1---sn-standin.googlevideo.com/videoplayback?id=uK6l7M8n9O0&", Aperti(audio)(0))
        Assert.Contains("{""command"":[""set_property"",""volume"",100]}", Comandi(audio))
    End Sub

    <Fact>
    Public Sub D3_YouTube_UnaRicercaVuotaONullaTrovato_RichiedeLaRicerca_EAnnullareTornaAlMenu()
        Dim u As New Utente(registrato:=True)
        u.Usa({"{ESC}", "@Media", "@Youtube", "{ENTER}", "{ENTER}", "canzoni marziane{ENTER}", "{ENTER}", "{ESC}", "{ENTER}",
               "{ESC}"}.Concat(Fine).ToArray())
        Dim parlato = u.Parlato()
        Assert.Contains("Il testo non può essere vuoto", parlato)
        Assert.Contains("canzoni marziane  non trovato", parlato)
        Assert.Contains("Ricerca annullata", parlato)
    End Sub

End Class
