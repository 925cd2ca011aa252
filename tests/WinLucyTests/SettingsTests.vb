Imports System.Drawing
Imports System.Globalization
Imports System.Text.RegularExpressions

' Impostazioni (Z1–Z13) from the main menu, as a new user: each test opens the entry, answers its
' questions, and finds the setting in its Impostazioni\*.wlc file (and in force at the next start
' where the test says so). Speech is what the SpeechLib stand-in recorded; the braille display is
' the native stand-in's, whose cells land in WINLUCY_BRAILLE_OUT.
Public Class SettingsTests

    ' From the start (the news window first) to the entry, then the answers, then out of WinLucy.
    Private Shared Function Voce(nome As String, ParamArray risposte As String()) As String()
        ' Keys in the order WinLucy asks for them: Esc closes the news window, two menu choices
        ' reach the entry, then the test's answers follow, and the closing Esc returns to the main
        ' menu so Esci can be chosen.
        Return {"{ESC}", "@Impostazioni", "@" & nome}.Concat(risposte).Concat({"{ESC}", "@Esci", "@Esci senza spegnere"}).ToArray()
    End Function

    ''' <summary>
    ''' The caller must dispose the reader and read the fields in the order WinLucy wrote them.
    ''' BinaryReader takes one byte for a Boolean, four for an Int32 and a length prefix before a
    ''' string, so one read out of order shifts every later value.
    ''' </summary>
    Private Shared Function Leggi(u As Utente, nome As String) As BinaryReader
        Return New BinaryReader(File.OpenRead(Path.Combine(u.Dati, "Impostazioni", nome)))
    End Function

    ' Runs WinLucy with a braille display plugged in; returns the lines the display showed.
    Private Shared Function ConRigaBraille(u As Utente, riga As String, ParamArray risposte As String()) As String()
        Dim celle = Path.Combine(u.Dati, "riga.txt")
        ' Both are set on this process before Usa so the run sees them; the display name is
        ' cleared in Finally even when Usa throws, so the tests that follow run with no display.
        Environment.SetEnvironmentVariable("WINLUCY_BRAILLE_DISPLAY", riga)
        Environment.SetEnvironmentVariable("WINLUCY_BRAILLE_OUT", celle)
        Try
            u.Usa(risposte)
        Finally
            Environment.SetEnvironmentVariable("WINLUCY_BRAILLE_DISPLAY", Nothing)
        End Try
        ' No file means the display showed nothing; the empty array makes the callers'
        ' Assert.Contains fail on the lines rather than on a missing file.
        Return If(File.Exists(celle), File.ReadAllLines(celle), {})
    End Function

    <Fact>
    Public Sub Z1_SintesiVocaleSavesVoiceVolumeRateAndEchoAfterRefusingAVolumeOutOfRange()
        Dim u As New Utente(registrato:=True)
        ' Three backspaces clear the volume field before each value: 150 lies outside 10 to 100
        ' and is refused, so the same field then takes 60. The rate field gets one backspace and
        ' 3, and No and Yes answer the two echo questions.
        u.Usa(Voce("Sintesi Vocale", "@Sì", "@eSpeak NG Italian", "{BS}{BS}{BS}150{ENTER}", "{BS}{BS}{BS}60{ENTER}", "{BS}3{ENTER}", "@No", "@Sì"))
        Assert.Contains("Devi inserire un numero da 10 a 100", u.Parlato())
        ' The read order follows spc.wlc's layout: a Boolean, the voice name, two echo flags, then
        ' volume and rate as Int32.
        Using r = Leggi(u, "spc.wlc")
            Assert.True(r.ReadBoolean())
            Assert.Equal("eSpeak NG Italian", r.ReadString())
            Assert.False(r.ReadBoolean())   ' eco dei caratteri
            Assert.True(r.ReadBoolean())    ' eco delle parole
            Assert.Equal(60, r.ReadInt32())
            Assert.Equal(3, r.ReadInt32())
        End Using
    End Sub

    <Fact>
    Public Sub Z1_EscDuringTheSpeechQuestionsKeepsTheSettingsInForce()
        Dim u As New Utente(registrato:=True)
        ' First run: volume 60, Enter keeps the offered rate, then the two echo answers. The bytes
        ' this run saves are the reference for the second run.
        u.Usa(Voce("Sintesi Vocale", "@Sì", "@eSpeak NG Italian", "{BS}{BS}{BS}60{ENTER}", "{ENTER}", "@Sì", "@No"))
        Dim salvate = File.ReadAllBytes(Path.Combine(u.Dati, "Impostazioni", "spc.wlc"))
        ' At the next start the entry offers volume 60; 30, then Esc at the rate: it offers 60 again.
        u.Finestre.Clear()
        ' Second run: it types 30 and presses Esc at the rate question, then reopens the entry
        ' just far enough for the volume question to be spoken again.
        u.Usa(Voce("Sintesi Vocale", "@Sì", "@eSpeak NG Italian", "{BS}{BS}{BS}30{ENTER}", "{ESC}", "@Sintesi Vocale", "@Sì", "@eSpeak NG Italian", "{ESC}"))
        ' Byte equality shows that the Esc wrote nothing, not even the 30 typed before it.
        Assert.Equal(salvate, File.ReadAllBytes(Path.Combine(u.Dati, "Impostazioni", "spc.wlc")))
        ' The speech log still holds the first run, so three volume questions are expected; the
        ' last word of each is the value offered.
        Dim offerti = u.Parlato().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.StartsWith("Volume da 10 a 100")).ToArray()
        ' Worked: the first run offers 100 and saves 60. The second run offers 60, the 30 is
        ' dropped by Esc, and the reopened entry offers 60 again.
        Assert.Equal({"100", "60", "60"}, offerti.Select(Function(l) l.Trim().Split(" "c).Last()).ToArray())
    End Sub

    <Fact>
    Public Sub Z2_BrailleFoundAtStartShowsSixDotCellsOnceChosenEvenWithoutAUserName()
        Dim u As New Utente(registrato:=True)
        ' registration data with no name: the music-braille check on the name must not fail
        File.WriteAllText(Path.Combine(u.Dati, "Impostazioni", "datiUtente.xml"), "<Datiutente><Tipodisabilita>Cecità</Tipodisabilita><Sent>1</Sent></Datiutente>")
        ' No, then 6, answer the entry's questions; the 6 comes back as the last Int32 of brl.wlc.
        Dim celle = ConRigaBraille(u, "touchme", Voce("Braille", "@No", "@6"))
        ' 8 dots (the default): a capital has dot 7; 6 dots: it has not
        Assert.Contains(celle, Function(l) l.StartsWith("⡊⠍⠏⠕⠎⠞⠁⠵⠊⠕⠝⠊"))   ' Impostazioni
        Assert.Contains(celle, Function(l) l.StartsWith("⠃⠗⠁⠊⠇⠇⠑"))         ' Braille
        Using r = Leggi(u, "brl.wlc")
            Assert.True(r.ReadBoolean())
            ' The stored name's case differs from the lowercase value given in the environment, so
            ' it is WinLucy's own spelling for the display it found.
            Assert.Equal("TouchMe", r.ReadString())
            Assert.Equal(40, r.ReadInt32())
            r.ReadInt32() : r.ReadInt32()     ' porta
            Assert.False(r.ReadBoolean())     ' cursore lampeggiante
            Assert.Equal(6, r.ReadInt32())
        End Using
    End Sub

    <Fact>
    Public Sub Z2_WithNoDisplayTheSearchAtStartCanBeSwitchedOff()
        Dim u As New Utente(registrato:=True)
        ' Enter dismisses the no-display message, and Yes answers the question about searching at
        ' start.
        u.Usa(Voce("Braille", "{ENTER}", "@Sì"))
        Assert.Contains("Nessuna riga braille trovata", u.Parlato())
        Using r = Leggi(u, "brl.wlc")
            Assert.False(r.ReadBoolean())
            ' Skips the fields laid out as in the previous test (name, three Int32, blink flag,
            ' dot count) to reach the Boolean stored after them.
            r.ReadString() : r.ReadInt32() : r.ReadInt32() : r.ReadInt32() : r.ReadBoolean() : r.ReadInt32()
            Assert.True(r.ReadBoolean())      ' ricerca all'avvio disattivata
        End Using
    End Sub

    <Fact>
    Public Sub Z3_OpzioniAvvioClosesNvdaAtStart()
        Dim u As New Utente(registrato:=True)
        ' The answer is stored as the text "1", so it is read with ReadString rather than
        ' ReadBoolean.
        u.Usa(Voce("Opzioni avvio", "@Sì", "{ENTER}"))
        Using r = Leggi(u, "nvda.wlc")
            Assert.Equal("1", r.ReadString())
        End Using
    End Sub

    <Fact>
    Public Sub Z4_AvvioAutomaticoWritesTheDesktopsAutostartEntry()
        Dim u As New Utente(registrato:=True)
        Dim avvio = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "autostart", "winlucy.desktop")
        ' Removing any earlier entry means the file read below can only come from this run; the
        ' last line removes it again, so it does not outlive the test.
        If File.Exists(avvio) Then File.Delete(avvio)
        u.Usa(Voce("Avvio automatico", "@Sì", "{ENTER}"))
        ' The Exec line runs mono with MONO_IOMAP=all on the quoted path of the assembly holding
        ' Form1, so the path may contain spaces.
        Assert.Contains("Exec=env MONO_IOMAP=all mono """ & GetType(WindowsApplication1.Form1).Assembly.Location & """", File.ReadAllText(avvio))
        ' The same choice also lands in WLSettings.xml, matched by the start of the element's
        ' text.
        Assert.Contains("<gbAutoStartSelvavioAtWindowsStartup>True<", File.ReadAllText(Path.Combine(u.Dati, "Impostazioni", "WLSettings.xml")))
        File.Delete(avvio)
    End Sub

    <Fact>
    Public Sub Z5_CartelleSetsThePicturesFolderFromAFileChosenInIt()
        Dim u As New Utente(registrato:=True)
        ' The folder sits beside the data folder, in its parent. An empty mare.jpg is enough,
        ' because the folder is chosen through a file inside it.
        Dim cartella = Path.Combine(Path.GetDirectoryName(u.Dati), "Foto")
        Directory.CreateDirectory(cartella)
        File.WriteAllText(Path.Combine(cartella, "mare.jpg"), "")
        ' SelectFolder lists the drives, then each folder's full paths: "/" down to the folder
        Dim passi = {"@/"}.Concat(cartella.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(p, i) "@/" & String.Join("/", cartella.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries).Take(i + 1))))
        u.Usa(Voce("Cartelle", {"{ENTER}", "@No", "{ENTER}", "@No", "{ENTER}", "@Sì", "{ENTER}"}.Concat(passi).Concat({"@" & Path.Combine(cartella, "mare.jpg"), "@Sì", "{ENTER}"}).ToArray()))
        ' at the next start the entry tells the folder
        u.Finestre.Clear()
        ' Same opening answers with No where the first run said Yes; the assertion relies on the
        ' folder being kept across the restart.
        u.Usa(Voce("Cartelle", "{ENTER}", "@No", "{ENTER}", "@No", "{ENTER}", "@No"))
        Assert.Contains("La cartella delle immagini è: " & cartella, u.Parlato())
    End Sub

    <Fact>
    Public Sub Z6_ColoriRecoloursAndSavesTheCombination()
        Dim u As New Utente(registrato:=True)
        u.Usa(Voce("Colori", "@Nero su giallo"))
        Using r = Leggi(u, "colors.wlc")
            ' The combination is stored as its index, an Int32.
            Assert.Equal(3, r.ReadInt32())
        End Using
        ' Usa's run sets WinLucy's shared colour fields in this test process, so the colours are
        ' read from them directly.
        Assert.Equal(Color.Black, WindowsApplication1.Common.giColoreTesto)
        Assert.Equal(Color.Yellow, WindowsApplication1.Common.giColoreSfondo)
    End Sub

    <Fact>
    Public Sub Z6_EachColourOnBlackIsFollowedByBlackOnThatColour()
        ' The combination names come from the loaded Italian strings, so those strings are loaded
        ' before any ElencoModalitaColore lookup.
        WindowsApplication1.Common.LoadLanguageStrings("IT", 1040)
        Dim fc, bc, ec As Color
        ' Indexes 0 to 9 go in pairs: an even index is a colour on black, and the next is black on
        ' that colour. The third colour returned always matches the background.
        For i = 0 To 9
            WindowsApplication1.Common.GetColorsFromCombination(i, fc, bc, ec)
            Assert.Equal(bc, ec)
            If i Mod 2 = 0 Then
                Assert.EndsWith("su nero", WindowsApplication1.Common.ElencoModalitaColore(i))
                Assert.Equal(Color.Black, bc)
                ' The next call writes fc again, so the text colour is kept first. Worked: if
                ' index 0 gives yellow on black, index 1 must give black on yellow.
                Dim testo = fc
                WindowsApplication1.Common.GetColorsFromCombination(i + 1, fc, bc, ec)
                Assert.StartsWith("Nero su", WindowsApplication1.Common.ElencoModalitaColore(i + 1))
                Assert.Equal({Color.Black, testo}, {fc, bc})
            End If
        Next
    End Sub

    ' Waits (at most a minute) until WinLucy, running as a program of its own, has said testo the n-th time.
    Private Shared Sub Attendi(u As Utente, testo As String, Optional volte As Integer = 1)
        Dim fine = DateTime.Now.AddMinutes(1)
        ' Counts every match in the whole speech log, so volte counts the sayings since the log
        ' began. Regex.Escape keeps characters such as a dot literal.
        While Regex.Matches(u.Parlato(), Regex.Escape(testo)).Count < volte
            If DateTime.Now > fine Then Throw New TimeoutException("WinLucy did not say: " & testo)
            Threading.Thread.Sleep(250)
        End While
        ' The extra second lets WinLucy finish reacting before the caller sends its next keys.
        Threading.Thread.Sleep(1000)
    End Sub

    <Fact>
    Public Sub Z7_CarattereSavesTheSizeAndStartsWinLucyAgain()
        ' Application.Restart runs the process's command line again, which in the test runner's
        ' process is the runner: so WinLucy runs here as its users start it, mono WinLucy.exe.
        Dim u As New Utente(registrato:=True)
        ' A single zero byte reads back as False, the value Z11 shows WinLucy storing when the
        ' almanac is off.
        File.WriteAllBytes(Path.Combine(u.Dati, "Impostazioni", "almanac.wlc"), {0})   ' no greeting at start
        Dim exe = GetType(WindowsApplication1.Form1).Assembly.Location
        ' Lists the numeric /proc entries whose cmdline holds the exe path. A process that ends
        ' mid-read throws and is counted as not running.
        Dim programmi = Function() Directory.GetDirectories("/proc").Where(Function(d) Regex.IsMatch(d, "/\d+$")).Where(Function(d)
                                                                                                                    Try
                                                                                                                        Return File.ReadAllText(d & "/cmdline").Contains(exe)
                                                                                                                    Catch ex As Exception
                                                                                                                        Return False
                                                                                                                    End Try
                                                                                                                End Function).ToArray()
        ' Dispose releases only the Process object. WinLucy keeps running and is found later
        ' through /proc, not through this handle.
        Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False}).Dispose()
        Try
            Attendi(u, "Editor 1di13")
            Utente.Digita("{UP}{UP}{UP}{ENTER}")                                 ' Impostazioni
            Attendi(u, "Sintesi Vocale")
            Utente.Digita("{DOWN}{DOWN}{DOWN}{DOWN}{DOWN}{DOWN}{ENTER}")         ' Carattere
            Attendi(u, "Seleziona la dimensione del carattere")
            ' Counting the first entry's announcements before the size is chosen lets the wait
            ' below tell a new start from the first one.
            Dim avvii = Regex.Matches(u.Parlato(), "Editor 1di13").Count
            Utente.Digita("{DOWN}{DOWN}{ENTER}")                                 ' 42 -> 48
            Attendi(u, "Editor 1di13", avvii + 1)                                ' started again
            Utente.Digita("{UP}{ENTER}")
            Attendi(u, "Esci senza spegnere")
            Utente.Digita("{ENTER}")
            ' Up to 100 checks 200 ms apart, about 20 seconds, for every WinLucy process to end.
            For i = 1 To 100
                If programmi().Length = 0 Then Exit For
                Threading.Thread.Sleep(200)
            Next
            Assert.Empty(programmi())
        Finally
            ' Anything still running is killed even when a wait or an assertion failed, so no
            ' WinLucy outlives the test.
            For Each d In programmi()
                Process.GetProcessById(CInt(Path.GetFileName(d))).Kill()
            Next
        End Try
        ' The size is stored as a string.
        Using r = Leggi(u, "char.wlc")
            Assert.Equal("48", r.ReadString())
        End Using
    End Sub

    <Fact>
    Public Sub Z7_TheFontSizeGrowsUntilABrailleRowFillsTheScreen()
        Dim larghezza = Screen.PrimaryScreen.Bounds.Width
        ' Sets the shared row length and the argument to the same cell count, then returns the
        ' size GetRightFontSize gives for it.
        Dim dimensione = Function(celle As Integer) As Single
                             Dim fs As Single, disponibile As Integer
                             WindowsApplication1.Common.lenRigaBraille = celle
                             WindowsApplication1.Common.GetRightFontSize(celle, fs, disponibile)
                             ' The available width is the screen width less 36 for every cell
                             ' count tried.
                             Assert.Equal(larghezza - 36, disponibile)
                             Return fs
                         End Function
        Dim riga = Function(fs As Single) As Single
                       ' Measures 40 underscores in Lucida console on a small bitmap's Graphics,
                       ' which is the width one 40-cell row takes at size fs.
                       Using f As New Font("Lucida console", fs), b As New Bitmap(10, 10), g = Graphics.FromImage(b)
                           Return g.MeasureString(New String("_"c, 40), f).Width
                       End Using
                   End Function
        Dim per40 = dimensione(40)
        ' per40 must be the first whole size at which 40 characters run past the screen width,
        ' with one point smaller still fitting. The message shows the size found.
        Assert.True(riga(per40 - 1) <= larghezza AndAlso riga(per40) > larghezza, per40.ToString())
        ' Fewer cells per row must give a larger size.
        Assert.True(dimensione(16) > per40)
    End Sub

    <Fact>
    Public Sub Z8_ScannerTellsThatFineReaderIsMissing()
        Dim u As New Utente(registrato:=True)
        u.Usa(Voce("Scanner", "{ENTER}"))
        Assert.Contains("FineReader non trovato", u.Parlato())
    End Sub

    <Fact>
    Public Sub Z9_ModalitaPostaSavesTheSimplifiedModeAndDeletesARecentRecipient()
        Dim u As New Utente(registrato:=True)
        Dim destinatari = Path.Combine(u.Dati, "Posta", "Recipients.txt")
        ' The Posta folder may not yet exist for a new user, so it is made before the two
        ' recipients are written.
        Directory.CreateDirectory(Path.GetDirectoryName(destinatari))
        File.WriteAllLines(destinatari, {"luca@example.org", "sara@example.org"})
        u.Usa(Voce("Modalità posta elettronica", "@Sì", "@Sì", "@sara", "@Sì", "{ENTER}"))
        ' Only the recipient chosen by name is removed; the other line stays.
        Assert.Equal({"luca@example.org"}, File.ReadAllLines(destinatari))
        Using r = Leggi(u, "email.wlc")
            Assert.True(r.ReadBoolean())
        End Using
    End Sub

    <Fact>
    Public Sub Z10_MediaPlayerLimitRefusesZeroAndSavesTheMinutes()
        Dim u As New Utente(registrato:=True)
        ' Worked: two backspaces clear a two-digit value, and 0 is refused by the 1 to 10000
        ' check. One backspace then removes the 0, and 45 is accepted and stored as an Int32 of
        ' minutes.
        u.Usa(Voce("Media Player", "@Sì", "{BS}{BS}0{ENTER}", "{BS}45{ENTER}"))
        Assert.Contains("Devi inserire un numero da 1 a 10000", u.Parlato())
        Using r = Leggi(u, "mp.wlc")
            Assert.Equal(45, r.ReadInt32())
        End Using
    End Sub

    <Fact>
    Public Sub Z11_AlmanaccoOffMeansNoGreetingAtTheNextStart()
        Dim u As New Utente(registrato:=True)
        u.Usa(Voce("Almanacco", "@No"))
        ' The almanac window opens during this start, before the setting changes. After Finestre
        ' is cleared, the next start must not open it.
        Assert.Contains("almanacco", u.Finestre)
        u.Finestre.Clear()
        ' A bare start and exit, without the settings entry.
        u.Usa("{ESC}", "@Esci", "@Esci senza spegnere")
        Assert.DoesNotContain("almanacco", u.Finestre)
        Using r = Leggi(u, "almanac.wlc")
            Assert.False(r.ReadBoolean())
        End Using
    End Sub

    <Fact>
    Public Sub Z12_StampaInBrailleSavesPrinterTypeSheetAndPage()
        ' An Italian machine, as start.sh makes it: the sheet sizes are written "8,5"
        CultureInfo.DefaultThreadCurrentCulture = New CultureInfo("it-IT")
        Dim u As New Utente(registrato:=True)
        Try
            ' then Esc at the sheet lengths, which leaves the saved settings as they were
            u.Usa(Voce("Stampa in braille", "@Index", "@8,5", "@11,0", "@40", "@25", "@Sì", "@Stampa in braille", "@Index", "@9,0", "{ESC}"))
        Finally
            CultureInfo.DefaultThreadCurrentCulture = Nothing
        End Try
        ' The characters-per-line question is spoken only once, so the second pass ended before
        ' reaching it.
        Assert.Single(Regex.Matches(u.Parlato(), "Numero di caratteri per riga \d+"))
        Using r = Leggi(u, "stampaBraille.wlc")
            ' stampaBraille.wlc starts with characters per line and lines per page as Int32, then
            ' a string, the two sheet sizes as Single, a Boolean and the printer type.
            Assert.Equal({40, 25}, {r.ReadInt32(), r.ReadInt32()})
            Assert.Equal("", r.ReadString())
            ' The typed 8,5 is parsed under it-IT and comes back as 8.5.
            Assert.Equal({8.5F, 11.0F}, {r.ReadSingle(), r.ReadSingle()})
            Assert.True(r.ReadBoolean())
            Assert.Equal("Index", r.ReadString())
        End Using
    End Sub

    <Fact>
    Public Sub Z13_LetturaAutomaticaSavesBothAnswers()
        Dim u As New Utente(registrato:=True)
        u.Usa(Voce("Lettura automatica", "@No", "@Sì"))
        Dim impostazioni = File.ReadAllText(Path.Combine(u.Dati, "Impostazioni", "WLSettings.xml"))
        ' No answers the first question and Yes the second; they land in WLSettings.xml as False
        ' and True, matched by the start of each element.
        Assert.Contains("<gsAutoReadMode>False<", impostazioni)
        Assert.Contains("<gsAutoReadModeKaraoke>True<", impostazioni)
    End Sub
End Class
