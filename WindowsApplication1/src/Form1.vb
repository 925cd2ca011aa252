' Builds WinLucy's main window and runs its start-up in three stages. The constructor prepares the
' folders and loads the settings before any control exists. HandleCreated closes the screen
' reader, shows a splash screen, logs the environment, sets the hardware-variant options, then
' loads the language strings, braille and speech, and checks for news and registration. Form1_Load
' then initialises the menus, contacts and organizer. The shared winlucyExit flag lets a failed
' language load or a refused registration stop the stages that follow. Each menu table pairs a
' label with the handler that runs when the entry is chosen.
Imports WindowsApplication1.Winlucy.Minesweeper.GUI
Imports System.Threading
Imports WindowsApplication1.Winlucy.GUI
Imports WindowsApplication1.Winlucy.Labirinto
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports OpenPop
Imports System.IO
Imports WindowsApplication1.Form1
Imports WMPLib

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits WinlucyForm

    Public trdCheckProcesses As Thread

    ''' <summary>
    ''' Field initialisers run in declaration order, so this process object already exists when
    ''' nomeProcesso reads its name on the next initialiser; keep these two lines in this order.
    ''' </summary>
    Dim objProcess As Process = Process.GetCurrentProcess()

    Dim nomeProcesso As String = objProcess.ProcessName


    Dim statoForm As New FormState
    Dim RestartScheduled As Boolean = False 'flag per riavvio macchina
    Dim ExitScheduled As Boolean = False 'flag per spegnimento macchina
    Dim FirstTimeExecute As Boolean = False 'flag per gestire il primo parametro interessante facendo a meno del NOME_PROGRAMMA
    Dim justLoaded As Boolean = True

    ''' <summary>
    ''' The integers start at 0 and the strings start empty rather than Nothing, so both can be
    ''' compared or concatenated before any assignment.
    ''' </summary>
    Dim nNumSceltaListaPrincipale As Integer
    Dim nNumSceltaListaSecondoLivello As Integer
    Dim nNumSceltaListaTerzoLivello As Integer

    Dim sSceltaListaPrincipale As String = ""
    Dim sSceltaListaSecondoLivello As String = ""
    Dim sSceltaListaTerzoLivello As String = ""


    Public sNomeFileCompleto As String = ""

    Dim inApp As Boolean = False

    Dim sAlmanacco As String = ""

    ''' <summary>
    ''' Becomes True when the language strings fail to load, or when registration is missing and
    ''' is not completed at start. Form1_Load then skips all initialisation.
    ''' </summary>
    Dim winlucyExit As Boolean = False


    ' dichiaro le variabili globali dei vari menù
    Dim MainMenuItems() As WinlucyMenuItem = {
        New WinlucyMenuItem("Editor", AddressOf OpenEditor, Nothing),
        New WinlucyMenuItem("Organizer", AddressOf OpenOrganizer, AddressOf EnterOrganizer),
        New WinlucyMenuItem("Media", AddressOf OpenMedia, AddressOf EnterMedia),
        New WinlucyMenuItem("Posta elettronica", AddressOf OpenMail, AddressOf EnterMail),
        New WinlucyMenuItem("Internet", AddressOf OpenInternet, AddressOf EnterInternet),
        New WinlucyMenuItem("Cultura", AddressOf OpenCultura, AddressOf EnterCultura),
        New WinlucyMenuItem("Gestione file", AddressOf OpenExplorer, Nothing),
        New WinlucyMenuItem("Giochi", AddressOf OpenGames, AddressOf EnterGames),
        New WinlucyMenuItem("Prodotti Garrovel", AddressOf OpenProducts, Nothing),
        New WinlucyMenuItem("Strumenti", AddressOf OpenTools, AddressOf EnterTools),
        New WinlucyMenuItem("Impostazioni", AddressOf OpenSettings, AddressOf EnterSettings),
        New WinlucyMenuItem("Manuale", AddressOf OpenManual, AddressOf EnterManual),
        New WinlucyMenuItem("Esci", AddressOf OpenExit, AddressOf EnterExit)
    }
    ''' <summary>
    ''' Every sub-menu entry passes Nothing as the third argument, which only some main menu entries
    ''' set. In every sub-menu the last entry, Indietro, is bound to DoExit2.
    ''' </summary>
    Dim menuOrganizer() As WinlucyMenuItem = {
        New WinlucyMenuItem("Rubrica", AddressOf OpenRubrica, Nothing),
        New WinlucyMenuItem("Agenda", AddressOf OpenAgenda, Nothing),
        New WinlucyMenuItem("Indietro", AddressOf DoExit2, Nothing)
    }
    Dim menuMail() As WinlucyMenuItem = {
        New WinlucyMenuItem("Nuovo messaggio", AddressOf OpenNewMessage, Nothing),
        New WinlucyMenuItem("Posta in arrivo", AddressOf OpenInBox, Nothing),
        New WinlucyMenuItem("Posta inviata", AddressOf OpenSentItems, Nothing),
        New WinlucyMenuItem("Posta in uscita", AddressOf OpenOutBox, Nothing),
        New WinlucyMenuItem("Bozze", AddressOf OpenDraft, Nothing),
        New WinlucyMenuItem("Cestino", AddressOf OpenDeletedEmails, Nothing),
        New WinlucyMenuItem("Archivio posta ricevuta", AddressOf OpenInBoxArchive, Nothing),
        New WinlucyMenuItem("Archivio posta inviata", AddressOf OpenSentItemsArchive, Nothing),
        New WinlucyMenuItem("Configurazione accounts", AddressOf OpenAccountSettings, Nothing),
        New WinlucyMenuItem("Indietro", AddressOf DoExit2, Nothing)
    }
    Dim menuMedia() As WinlucyMenuItem = {
        New WinlucyMenuItem("Lettore multimediale", AddressOf OpenPlayer, Nothing),
        New WinlucyMenuItem("Radio web", AddressOf OpenWebRadio, Nothing),
        New WinlucyMenuItem("Youtube", AddressOf OpenYoutube, Nothing),
        New WinlucyMenuItem("Indietro", AddressOf DoExit2, Nothing)
    }
    ''' <summary>
    ''' The label shown and the delegate are independent, so the text on screen can differ from the
    ''' handler's name. To change what an entry opens, change its AddressOf target, not its label.
    ''' </summary>
    Dim menuInternet() As WinlucyMenuItem = {
        New WinlucyMenuItem("Fondazione Lucia Zalbera", AddressOf OpenFondazioneGuderzo, Nothing),
        New WinlucyMenuItem("Marsilio Editori", AddressOf OpenMarsilioEditori, Nothing),
        New WinlucyMenuItem("Lega del Filo d'Oro", AddressOf OpenLegaFilo, Nothing),
        New WinlucyMenuItem("La Stampa", AddressOf OpenLaStampa, Nothing),
        New WinlucyMenuItem("Il Gazzettino", AddressOf OpenIlGazzettino, Nothing),
        New WinlucyMenuItem("Il Messaggero", AddressOf OpenIlMessaggero, Nothing),
        New WinlucyMenuItem("Navigazione web", AddressOf OpenWebBrowser, Nothing),
        New WinlucyMenuItem("Il Mattino", AddressOf OpenIlMattino, Nothing),
        New WinlucyMenuItem("Il Corriere Adriatico", AddressOf OpenIlCorriereAdriatico, Nothing),
        New WinlucyMenuItem("L'Adige", AddressOf OpenAdige, Nothing),
        New WinlucyMenuItem("Televideo", AddressOf OpenTelevideo, Nothing),
        New WinlucyMenuItem("Orari treni", AddressOf OpenOrarioTreni, Nothing),
        New WinlucyMenuItem("Meteo", AddressOf OpenIlMeteo, Nothing),
        New WinlucyMenuItem("Pagine Bianche", AddressOf OpenPagineBianche, Nothing),
        New WinlucyMenuItem("Borsa e Finanza", AddressOf OpenBorsaFinanza, Nothing),
        New WinlucyMenuItem("Mappe stradali", AddressOf OpenMappeStradali, Nothing),
        New WinlucyMenuItem("Indietro", AddressOf DoExit2, Nothing)
    }
    Dim menuCultura() As WinlucyMenuItem = {
        New WinlucyMenuItem("Vocabolario Treccani", AddressOf OpenVocabolarioTreccani, Nothing),
        New WinlucyMenuItem("La Biblioteca di Don Soltenix", AddressOf OpenBibliotecaDonSoltenix, Nothing),
        New WinlucyMenuItem("Libro Parlato Feltre", AddressOf OpenLibroParlatoFeltre, Nothing),
        New WinlucyMenuItem("Libro Parlato UICI", AddressOf OpenLibroParlatoUIC, Nothing),
        New WinlucyMenuItem("Libri in formato elettronico", AddressOf OpenLibroFormatoElettronico, Nothing),
        New WinlucyMenuItem("Wikipedia", AddressOf OpenWikipedia, Nothing),
        New WinlucyMenuItem("Obveza", AddressOf OpenObveza, Nothing),
        New WinlucyMenuItem("La Sacra Bibbia Cei", AddressOf OpenSacraBibbiaCei, Nothing),
        New WinlucyMenuItem("Indietro", AddressOf DoExit2, Nothing)
    }
    Dim menuGiochi() As WinlucyMenuItem = {
        New WinlucyMenuItem("Tessere braille", AddressOf OpenTessereBraille, Nothing),
        New WinlucyMenuItem("Briscola", AddressOf OpenBriscola, Nothing),
        New WinlucyMenuItem("Slot machine", AddressOf OpenSlotMachine, Nothing),
        New WinlucyMenuItem("Labirinto", AddressOf OpenLabirinto, Nothing),
        New WinlucyMenuItem("Indietro", AddressOf DoExit2, Nothing)
    }
    Dim menuStrumenti() As WinlucyMenuItem = {
        New WinlucyMenuItem("Aggiorna WinLucy", AddressOf OpenAggiornamentoWinLucy, Nothing),
        New WinlucyMenuItem("Versione di WinLucy", AddressOf OpenVersioneWinLucy, Nothing),
        New WinlucyMenuItem("Assistenza", AddressOf OpenSupport, Nothing),
        New WinlucyMenuItem("Velocità Internet", AddressOf OpenVelocitaInternet, Nothing),
        New WinlucyMenuItem("Calcolatrice", AddressOf OpenCalcolatrice, Nothing),
        New WinlucyMenuItem("Controllo data e ora", AddressOf OpenControlloDataOra, Nothing),
        New WinlucyMenuItem("Cronometro", AddressOf OpenCronometro, Nothing),
        New WinlucyMenuItem("Conto alla rovescia", AddressOf OpenContoRovescia, Nothing),
        New WinlucyMenuItem("Immagini", AddressOf OpenImmagini, Nothing),
        New WinlucyMenuItem("Dati account utente", AddressOf OpenDatiUtente, Nothing),
        New WinlucyMenuItem("Pulizia computer", AddressOf OpenPuliziaComputer, Nothing),
        New WinlucyMenuItem("Indietro", AddressOf DoExit2, Nothing)
    }
    Dim menuImpostazioni() As WinlucyMenuItem = {
        New WinlucyMenuItem("Sintesi Vocale", AddressOf OpenSintesiVocale, Nothing),
        New WinlucyMenuItem("Braille", AddressOf OpenBraille, Nothing),
        New WinlucyMenuItem("Opzioni avvio", AddressOf OpenNVDAStartup, Nothing),
        New WinlucyMenuItem("Avvio automatico", AddressOf OpenAvvioAutomatico, Nothing),
        New WinlucyMenuItem("Cartelle", AddressOf OpenCartelle, Nothing),
        New WinlucyMenuItem("Colori", AddressOf OpenColori, Nothing),
        New WinlucyMenuItem("Carattere", AddressOf OpenCarattere, Nothing),
        New WinlucyMenuItem("Scanner", AddressOf OpenScanner, Nothing),
        New WinlucyMenuItem("Modalità posta elettronica", AddressOf OpenModalitaPostaElettronica, Nothing),
        New WinlucyMenuItem("Media Player", AddressOf OpenMediaPlayer, Nothing),
        New WinlucyMenuItem("Almanacco", AddressOf OpenAlmanacco, Nothing),
        New WinlucyMenuItem("Stampa in braille", AddressOf OpenStampaBraille, Nothing),
        New WinlucyMenuItem("Lettura automatica", AddressOf OpenLetturaAutomatica, Nothing),
        New WinlucyMenuItem("Indietro", AddressOf DoExit2, Nothing)
    }
    ''' <summary>
    ''' Holds the same entries and handlers as menuImpostazioni, but without Carattere. A change to
    ''' any entry the two arrays share has to be made in both.
    ''' </summary>
    Dim menuImpostazioni1() As WinlucyMenuItem = {
        New WinlucyMenuItem("Sintesi Vocale", AddressOf OpenSintesiVocale, Nothing),
        New WinlucyMenuItem("Braille", AddressOf OpenBraille, Nothing),
        New WinlucyMenuItem("Opzioni avvio", AddressOf OpenNVDAStartup, Nothing),
        New WinlucyMenuItem("Avvio automatico", AddressOf OpenAvvioAutomatico, Nothing),
        New WinlucyMenuItem("Cartelle", AddressOf OpenCartelle, Nothing),
        New WinlucyMenuItem("Colori", AddressOf OpenColori, Nothing),
        New WinlucyMenuItem("Scanner", AddressOf OpenScanner, Nothing),
        New WinlucyMenuItem("Modalità posta elettronica", AddressOf OpenModalitaPostaElettronica, Nothing),
        New WinlucyMenuItem("Media Player", AddressOf OpenMediaPlayer, Nothing),
        New WinlucyMenuItem("Almanacco", AddressOf OpenAlmanacco, Nothing),
        New WinlucyMenuItem("Stampa in braille", AddressOf OpenStampaBraille, Nothing),
        New WinlucyMenuItem("Lettura automatica", AddressOf OpenLetturaAutomatica, Nothing),
        New WinlucyMenuItem("Indietro", AddressOf DoExit2, Nothing)
    }
    ''' <summary>
    ''' All eighteen topic entries share OpenManualByItem, so no delegate tells the topics apart.
    ''' What gets opened has to come from the item passed to that handler.
    ''' </summary>
    Dim menuManuale() As WinlucyMenuItem = {
        New WinlucyMenuItem("Licenza", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Requisiti", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Introduzione", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Registrazione (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Editor (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Organizer (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Media (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Posta elettronica (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Internet (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Cultura (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Libro Parlato UICI (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Gestione file (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Giochi (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Funzioni di servizio (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Impostazioni (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Cronologia aggiornamenti (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Contatti (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Esci da WinLucy (manuale)", AddressOf OpenManualByItem, Nothing),
        New WinlucyMenuItem("Indietro", AddressOf DoExit2, Nothing)
    }
    Dim menuEsci() As WinlucyMenuItem = {
        New WinlucyMenuItem("Esci senza spegnere", AddressOf OpenEsciSenzaSpegnere, Nothing),
        New WinlucyMenuItem("Esci e apri NVDA", AddressOf OpenEsciSenzaSpegnereNvda, Nothing),
        New WinlucyMenuItem("Spegni il computer", AddressOf OpenSpegni, Nothing),
        New WinlucyMenuItem("Riavvia il computer", AddressOf OpenRiavvia, Nothing),
        New WinlucyMenuItem("Indietro", AddressOf DoExit2, Nothing)
    }

    Dim ultimoElementoList1 As Boolean = False
    Dim primoElementoList1 As Boolean = False

    Dim ultimoElementoList2 As Boolean = False
    Dim primoElementoList2 As Boolean = False

    ''' <summary>
    ''' WithEvents lets handlers in the partial class bind with Handles clauses. Assigning a new
    ''' instance to either field moves those bindings to the new instance.
    ''' </summary>
    Friend WithEvents ListBox1 As WinlucyListbox
    Friend WithEvents ListBox2 As WinlucyListbox

    Private components As System.ComponentModel.IContainer


    ''' <summary>
    ''' Form1 used as a value resolves to the Visual Basic default form instance, so the constructor
    ''' below runs here, before the message loop starts.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(Form1)
    End Sub
    ''' <summary>
    ''' InitFolder runs before InitializeComponent, so the folders exist and the settings are loaded
    ''' before any control is created or any handle event fires.
    ''' </summary>
    Public Sub New()
        InitFolder()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' In Windows Forms, HandleCreated is raised before Load. Every flag set here, winlucyExit
    ''' above all, is therefore already final when Form1_Load checks it.
    ''' </summary>
    Private Sub Form1_HandleCreated(sender As Object, e As EventArgs) Handles MyBase.HandleCreated
        ' NVDA is closed first, before the splash screen and the sound, so it is no longer running
        ' during the rest of start-up.
        CloseNVDA()

        Dim objSplashScreen As splashScreen = New splashScreen()
        objSplashScreen.Show()
        ' Background mode returns at once, so the start-up sound plays while the initialisation
        ' below runs.
        My.Computer.Audio.Play(AppDomain.CurrentDomain.BaseDirectory & "WinlucyStart.wav", AudioPlayMode.Background)
        ' Pumps pending messages so the splash screen can paint before the long initialisation
        ' calls take over the UI thread.
        Application.DoEvents()


        ' The order matters: the environment is logged first, then the variant options are set,
        ' then the language strings load before braille and speech are initialised.
        InitExtras()
        InitMaestro()

        InitLanguage()
        InitBraille()
        InitSynth()

        objSplashScreen.Close()
        ' Stops the start-up sound if it is still playing once the splash screen closes.
        My.Computer.Audio.Stop()

        ' Both the splash screen and the sound are stopped before this check, so an early exit
        ' leaves neither behind.
        If winlucyExit Then
            Return
        End If

        ' News is downloaded only when the language strings loaded. Registration is checked last,
        ' after the splash screen has closed.
        CheckNews()

        ShowRegistrazione()

    End Sub
    Private Sub CloseNVDA()
        Try
            ' A value of 0 leaves any running NVDA untouched. Any other value closes every
            ' instance.
            If disableNVDA = 0 Then Return
            ' GetProcessesByName takes the name without the .exe extension. It returns an empty
            ' array when NVDA is not running, and the loop then does nothing.
            Dim pros As Process() = Process.GetProcessesByName("nvda")
            For Each pro As Process In pros
                ' Any exception from Kill, such as access being denied or the process having
                ' already ended, ends the loop. It is swallowed so that start-up continues.
                pro.Kill()
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Sub OpenNVDA()
        ' The executable is started by file name alone, with no path, so Windows has to resolve
        ' it.
        Process.Start("nvda.exe")
    End Sub
    Private Sub CheckNews()
        Dim update As WinLucyUpdate = New WinLucyUpdate()
        update.DownloadNews()
    End Sub
    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        ' Set in InitLanguage when the language strings fail to load, or in ShowRegistrazione when
        ' there is no registration and the first registration does not complete. In that case
        ' none of the menus, contacts or organizer are initialised.
        If winlucyExit Then
            Return
        End If

        ' If any of the five steps throws, the steps after it are skipped. "WinLucy started." is
        ' logged only when all five succeed.
        Try
            InitFineReader()
            InitAlmanacco()
            InitMenu()
            InitRubrica()
            InitOrganizer()
            Log("WinLucy started.")
        Catch ex As Exception
            ' All settings files are deleted before exiting. The inner Try keeps a failure during
            ' the deletion from stopping the log and the exit below.
            Try
                DeleteAllSettingsFiles()
            Catch ex2 As Exception

            End Try
            Log("Error loading WinLucy." & ex.StackTrace.ToString())
            ' Exit only asks the message loop to close. Nothing after this point in the handler
            ' runs.
            Application.Exit()
        End Try
    End Sub
    Private Sub InitFolder()

        Log("Checking folders...")
        Try
            ' winlucyInitialization runs before the folder constants below are used.
            winlucyInitialization()
            ' The update folder is deleted with its contents and then created again further down,
            ' so each start begins with an empty update folder.
            If Directory.Exists(CARTELLA_WLUPDATE) Then
                Directory.Delete(CARTELLA_WLUPDATE, True)
            End If

            ' A single Try covers all the folder creations. An exception in one of them skips the
            ' folders after it and logs "KO" in place of "ok".
            File.CreateFolder(CARTELLA_DOCUMENTI_DEFAULT)
            File.CreateFolder(CARTELLA_MUSICA_DEFAULT)
            File.CreateFolder(CARTELLA_RUBRICA)
            File.CreateFolder(CARTELLA_IMPOSTAZIONI)
            File.CreateFolder(CARTELLA_SUONI)
            File.CreateFolder(CARTELLA_OBVEZA)
            File.CreateFolder(CARTELLA_ESPEAK)
            File.CreateFolder(CARTELLA_MP3)
            File.CreateFolder(CARTELLA_WLUPDATE)
            File.CreateFolder(CARTELLA_GAZZETTINO)
            File.CreateFolder(CARTELLA_MESSAGGERO)
            File.CreateFolder(CARTELLA_MATTINO)
            File.CreateFolder(CARTELLA_CORRIERE_ADRIATICO)
            File.CreateFolder(CARTELLA_NUOVO_QUOTIDIANO_DI_PUGLIA)

            File.CreateFolder(CARTELLA_LASTAMPA)
            File.CreateFolder(CARTELLA_RIVISTE_TORVEVO)
            File.CreateFolder(CARTELLA_ADIGE)

            File.CreateFolder(CARTELLA_IMMAGINI_DEFAULT)

            File.CreateFolder(CARTELLA_POSTA)
            File.CreateFolder(CARTELLA_POSTA_RICEVUTE)
            File.CreateFolder(CARTELLA_POSTA_INVIATE)
            File.CreateFolder(CARTELLA_POSTA_INUSCITA)
            File.CreateFolder(CARTELLA_POSTA_BOZZE)
            File.CreateFolder(CARTELLA_POSTA_ELIMINATA)

            File.CreateFolder(CARTELLA_ARCHIVIO_POSTA_RICEVUTE)
            File.CreateFolder(CARTELLA_ARCHIVIO_POSTA_INVIATE)

            File.CreateFolder(CARTELLA_AUDIOLIBRI_DEFAULT)

            Log("ok")
        Catch ex As Exception
            Log("KO")

        End Try
        ' LoadSettings sits outside the Try, so it runs whether or not the folders were created,
        ' and any exception it throws reaches the constructor.
        LoadSettings()
        ' When braille is enabled, both automatic reading modes are forced off, whatever the
        ' settings file says.
        If useBraille Then
            gbAutoReadMode = False
            gbAutoReadModeKaraoke = False
        End If
    End Sub

    Private Sub InitExtras()
        ' The log file is deleted before the first entry of this stage, so the version line below
        ' is the first line this stage writes.
        DeleteLogFile()
        Dim sVersion As String
        sVersion = My.Application.Info.Version.Major.ToString + "." + _
                   My.Application.Info.Version.Minor.ToString + "." + _
                   My.Application.Info.Version.Build.ToString + "." & _
                   My.Application.Info.Version.Revision
        Log("Starting Winlucy version " + sVersion + "...")

        ' sComputerName is read as it stands here and is not computed in this method.
        Log("Pc Name: " & sComputerName)

        Dim osVers As String = System.Environment.OSVersion.Version.ToString()
        Log("OS version " & osVers)
        Dim netVers As String
        ' This reports the version of the runtime the process is running on, not the operating
        ' system version logged above.
        netVers = System.Runtime.InteropServices.RuntimeEnvironment.GetSystemVersion()
        Log(".Net version " & netVers)
        ' Lets the splash screen repaint between the logging steps.
        Application.DoEvents()

        Log("Loading settings...")

    End Sub

    Private Sub ShowRegistrazione()
        Dim registrazione As WinlucyRegistrazione = New WinlucyRegistrazione()

        ' AndAlso means FirstRegistrazione runs only when there is no registration. If a
        ' registration exists, nothing happens. If there is none and the first registration
        ' returns False, winlucyExit is set so that Form1_Load skips its initialisation.
        If registrazione.HasRegistrazione() = False AndAlso registrazione.FirstRegistrazione() = False Then
            winlucyExit = True
            Return
        End If

    End Sub

    Private Sub InitMaestro()
        ' Either variant flag selects the first branch. The scanner name and the speech
        ' recognition flag are overwritten on every start, whatever value they held before.
        If MAESTRO_PLUS Or MAESTRO3 Then
            DEFAULT_SCANNER_NAME = "CanoScan LiDE 210"

            'Imposta riconoscimento vocale
            useSpeechRecognition = True
        Else
            DEFAULT_SCANNER_NAME = "Plustek OpticSlim 2610 Plus"
            useSpeechRecognition = False
        End If

        If MAESTRO3 Then
            ' Only the MAESTRO3 variant plays the _On resource sound.
            My.Computer.Audio.Play(My.Resources._On, AudioPlayMode.Background)
        End If


        ' The speech engine is loaded only when the flag above is True. A return value of 0 is
        ' logged as success, any other value as "KO", and an exception is also logged as "KO"
        ' without stopping start-up.
        If (useSpeechRecognition) Then
            Log("Loading speech recognition...")
            Try
                If (LoadSpeechRecognitionEngine(gsLanguageCulture) = 0) Then
                    Log("ok")
                Else
                    Log("KO")
                End If
            Catch ex As Exception
                Log("KO")
            End Try

        End If
    End Sub

    Private Sub InitLanguage()
        Try
            ' An unrecognised language code leaves gsLanguageCulture unchanged. For example, "EN"
            ' gives "en-US", while "DE" keeps the previous culture.
            If gsLanguageName = "IT" Then
                gsLanguageCulture = "it-IT"
            ElseIf gsLanguageName = "EN" Then
                gsLanguageCulture = "en-US"
            ElseIf gsLanguageName = "HR" Then
                gsLanguageCulture = "hr-HR"
            ElseIf gsLanguageName = "ES" Then
                gsLanguageCulture = "es-ES"
            ElseIf gsLanguageName = "FR" Then
                gsLanguageCulture = "fr-FR"
            ElseIf gsLanguageName = "AL" Then
                gsLanguageCulture = "sq-AL"
            End If

            Log("ok")
        Catch ex As Exception
            Log("KO")
        End Try


        'Load language files
        Log("Loading language strings...")

        Try
            ' Application.Exit only asks the message loops to close and then returns, so
            ' winlucyExit is set to skip the rest of HandleCreated and Form1_Load.
            If Not LoadLanguageStrings(gsLanguageName, giLanguageID) Then
                Log("error, exit from WinLucy")
                winlucyExit = True
                Application.Exit()
                Return
            End If
            Log("ok")

        Catch ex As Exception
            ' An exception while loading the strings is only logged. winlucyExit stays False, so
            ' start-up goes on.
            Log("KO")
        End Try

    End Sub

    Private Sub InitChars()
        ' Same rule as in InitFolder: with braille enabled, both automatic reading modes are
        ' turned off before the size is calculated.
        If (useBraille) Then
            gbAutoReadMode = False
            gbAutoReadModeKaraoke = False
        End If

        Application.DoEvents()

        'procedura di settaggio dei caratteri
        'prima io setto a mano il valore di caract e poi questa procedura riconosce quale valore è più adatto all'esigenza di BW, braille e Citizen
        Log("Calculate optimal char size...")

        ' The value this local holds when read comes from the GetRightFontSize call below, which
        ' gets it together with the braille line length and the available window width.
        Dim giCharSizeRicalculated As Single      'prende il valore del font più consono. Dovrebbe essere =20 per default come impostato.
        Try
            GetRightFontSize(lenRigaBraille, giCharSizeRicalculated, giAvailableWndWidth)
            ' With braille enabled, the calculated size always replaces the current one, even when
            ' it is smaller.
            If useBraille Then
                giCharSize = giCharSizeRicalculated
            Else
                ' Without braille, the size can only grow. For example, with giCharSize 20, a
                ' calculated 24 gives 24, while a calculated 16 keeps 20.
                If giCharSize < giCharSizeRicalculated Then
                    giCharSize = giCharSizeRicalculated
                End If
            End If

            Application.DoEvents()
            Log(giCharSize)
        Catch ex As Exception
            ' After an exception giCharSize keeps its previous value and only "KO" is logged.
            Application.DoEvents()
            Log("KO")
        End Try
    End Sub


End Class
