' Copies embedded sound resources to disk, loads, saves and resets the program's settings files,
' re-announces the focused list choice when the form is activated, and drives the two-level list
' menu. LoadSettings reads one settings area after another into shared fields such as
' gsLanguageName, useSpeech or gsCartellaDocumenti; an area whose loader returns False gets its
' LoadDefault* values and its file is written back. If any step throws, DeleteAllSettingsFiles
' removes the files and LoadDefaultSettings refills memory only. The menu relies on ListBox1 lines
' matching MainMenuItems index by index, so Enter on either list reaches the delegates of the
' MainMenuItems entry at ListBox1.SelectedIndex.
Imports WindowsApplication1.Winlucy.GUI
Imports System.Threading
Imports System.Web
Imports System.IO
Imports System.IO.Compression
Imports AxWMPLib
Imports WMPLib
Imports WindowsApplication1.COMMON

Partial Public Class Form1
    Inherits Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' Writes each embedded sound to CARTELLA_SUONI under a fixed .wav name, but only when no file
    ''' of that name exists, so sounds already on disk are never overwritten. All copies share one
    ''' Try, so the first failure skips every sound after it and shows the gsMsg_ErroreFileWav
    ''' message instead.
    ''' </summary>
    Sub CopyResourcesOnDisk2()
        ' Copio le risorse sonore (se non sono giŕ sul disco)...
        Try
            ' One path variable and one stream variable are reused by every block below.
            Dim sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "aquila.wav")
            Dim resorseFileStream As FileStream

            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                ' FileMode.CreateNew throws IOException if the file appears between the Exists
                ' check and this call; that lands in the Catch and stops the remaining copies.
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                ' CopyTo copies from the resource stream's current position to its end into the
                ' new file.
                My.Resources.Aquila.CopyTo(resorseFileStream)
                ' Closing flushes the data and frees the handle before the next file is opened.
                resorseFileStream.Close()
            End If

            ' Each following block repeats the same check, create, copy and close steps for one
            ' more sound; their order matters only because a failure in one block prevents all
            ' later ones.
            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "cane.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Cane.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "cavallo.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Cavallo.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "claps.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.claps.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "corvo.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Corvo.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "dino.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Dino.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "gabbiano.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Gabbiano.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "gallo.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Gallo.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "gatto.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Gatto.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "grillo.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Grillo.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "gufo.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Gufo.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "lupo.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Lupo.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "maiale.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Maiale.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "metronomo.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Metronomo.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "mucca.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Mucca.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "scimpanze.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Scimpanze.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

            ' Last sound of the list; adding a new sound means adding one more block of the same
            ' shape here, inside the Try.
            sFileSuonoDestinazione = Path.Combine(CARTELLA_SUONI, "tigre.wav")
            If Not System.IO.File.Exists(sFileSuonoDestinazione) Then
                resorseFileStream = New FileStream(sFileSuonoDestinazione, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Tigre.CopyTo(resorseFileStream)
                resorseFileStream.Close()
            End If

        Catch ex As Exception
            ' The dialog is modal, so ShowDialog blocks until the user closes it.
            Dim d As New Messaggio()
            d.sLabel = gsMsg_ErroreFileWav
            d.ShowDialog()

        End Try

    End Sub


    ''' <summary>
    ''' When the form closes with bLockWindowsTopMost set, LockSetForegroundWindow(LSFW_UNLOCK) lets
    ''' other processes bring windows to the foreground again; any exception is swallowed so the
    ''' close still completes.
    ''' </summary>
    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If (bLockWindowsTopMost = True) Then
            Try
                LockSetForegroundWindow(LSFW_UNLOCK)
            Catch ex As Exception

            End Try
        End If
    End Sub


    ''' <summary>
    ''' On each activation, shows the focused list's selected text in ZoomBox1, speaks it with
    ''' SayString and sends it to BrailleOutString. It returns early in either presentation mode, on
    ''' the first activation after loading and while inApp is set.
    ''' </summary>
    Private Sub Form1_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If PC_PRESENTAZIONE Or PC_PRESENTAZIONE_MUSEO Then
            Return
        End If

        Dim s As String = ""
        ' Checked before the justLoaded and inApp returns, so a pending restart is acted on at any
        ' activation outside the presentation modes.
        If RestartScheduled Then
            Application.Restart()
        End If

        ' The first activation after loading is skipped and the flag cleared, so only later
        ' activations announce.
        If justLoaded Then
            justLoaded = False
            Return
        End If

        If inApp Then
            Return
        End If

        ' ListBox1 is handled first; when it yields a non-empty text the handler returns without
        ' looking at ListBox2.
        If ListBox1 IsNot Nothing AndAlso ListBox1.Focused Then
            If ListBox1.SelectedItem IsNot Nothing Then
                s = ListBox1.SelectedItem.ToString
                If s <> "" Then
                    ZoomBox1.Text = s
                    SayString(s, 1)
                    ' Every announcement in this handler passes the same arguments: the text, its
                    ' length, False, 0, -1 and -1.
                    BrailleOutString(s, Len(s), False, 0, -1, -1)
                    Return
                End If
            Else
                ' With nothing selected, the stored choice is restored, or the first line when
                ' nNumSceltaListaPrincipale is -1. Example: a stored 3 in a list of 5 lines
                ' selects the fourth line. The stored index must lie within 0 to Items.Count - 1,
                ' or SetSelected throws.
                If ListBox1.Items.Count > 0 Then
                    If (nNumSceltaListaPrincipale = -1) Then
                        ListBox1.SetSelected(0, True)
                    Else
                        ListBox1.SetSelected(nNumSceltaListaPrincipale, True)
                    End If

                    ' SetSelected has just made a selection, so SelectedItem is not Nothing here.
                    s = ListBox1.SelectedItem.ToString
                    If s <> "" Then
                        ZoomBox1.Text = s
                        SayString(s, 1)
                        BrailleOutString(s, Len(s), False, 0, -1, -1)
                        Return
                    End If
                End If
            End If
        End If
        ' Reached when ListBox1 is not focused or its selected text is empty. The same steps then
        ' run for the second-level list with nNumSceltaListaSecondoLivello.
        If ListBox2 IsNot Nothing AndAlso ListBox2.Focused Then
            If ListBox2.SelectedItem IsNot Nothing Then
                s = ListBox2.SelectedItem.ToString
                If s <> "" Then
                    ZoomBox1.Text = s
                    SayString(s, 1)
                    BrailleOutString(s, Len(s), False, 0, -1, -1)
                    Return
                End If
            Else
                If ListBox2.Items.Count > 0 Then
                    If (nNumSceltaListaSecondoLivello = -1) Then
                        ListBox2.SetSelected(0, True)
                    Else
                        ListBox2.SetSelected(nNumSceltaListaSecondoLivello, True)
                    End If

                    s = ListBox2.SelectedItem.ToString
                    If s <> "" Then
                        ZoomBox1.Text = s
                        SayString(s, 1)
                        ' No Return is needed here because nothing follows in the handler.
                        BrailleOutString(s, Len(s), False, 0, -1, -1)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Resets in-memory values only and writes no file. LoadDefaultNVDASettings,
    ''' LoadDefaultScannerSettings and LoadDefaultBlackPrintSettings are not called here, so those
    ''' areas keep their current values.
    ''' </summary>
    Sub LoadDefaultSettings()
        ' Impostazioni del linguaggio...
        Log("Load default language settings")
        LoadDefaultLanguageSettings()

        ' Impostazioni della sintesi...
        Log("Load default speech settings")
        LoadDefaultSpeechSettings()

        ' Impostazioni della Braille...
        Log("Load default braille settings")
        LoadDefaultBrailleSettings()

        ' Impostazioni delle cartelle...
        Log("Load default folder settings")
        LoadDefaultFoldersSettings()

        ' Impostazioni dei colori...
        Log("Load default color settings")
        LoadDefaultColorsSettings()

        ' Impostazioni dei caratteri...
        Log("Load default char settings")
        LoadDefaultCharSettings()

        ' Impostazioni della posta elettronica...
        Log("Load default email settings")
        LoadDefaultEmailSettings()

        ' Tastiera
        Log("Load default keyboard settings")
        LoadDefaultKeyboardSettings()

        ' Media player...
        Log("Load default media player settings")
        LoadDefaultMediaPlayerSettings()

        ' Impostazioni dell'almanacco...
        Log("Load default almanac settings")
        LoadDefaultAlmanacSettings()

        ' Altre impostazioni...
        Log("Load default other settings")
        LoadDefaultOtherSettings()

    End Sub
    Sub LoadDefaultLanguageSettings()
        gsLanguageName = LANGUAGE_NAME_DEFAULT
        giLanguageID = LANGUAGE_ID_DEFAULT


    End Sub
    Sub LoadDefaultSpeechSettings()
        useSpeech = USE_SPEECH_DEFAULT
        nomeSintesi = TIPO_SINTESI_DEFAULT
        echoCarattere = ECHO_CARATTERE_DEFAULT
        echoParola = ECHO_PAROLA_DEFAULT
        volumeSintesi = VOLUME_SINTESI_DEFAULT
        velocitaSintesi = VELOCITA_SINTESI_DEFAULT

    End Sub

    ''' <summary>
    ''' Besides the plain defaults, COMMON.brailleType is derived from the default tipoRigaBraille.
    ''' </summary>
    Sub LoadDefaultBrailleSettings()
        useBraille = USE_BRAILLE_DEFAULT
        tipoRigaBraille = TIPORIGABRAILLE_DEFAULT
        lenRigaBraille = LENRIGA_DEFAULT
        commPort = COMMPORT_DEFAULT
        portType = PORT_TYPE_DEFAULT
        cursorBrailleBlinking = CURSORBRAILLEBLINKING_DEFAULT
        ' NOME_HIMS or NOME_LUCE select BRAILLE_TYPE_DEFAULT_HIMS_LUCE and NOME_TOUCHME selects
        ' BRAILLE_TYPE_DEFAULT_TOUCHME; any other value leaves COMMON.brailleType unchanged.
        If tipoRigaBraille = NOME_HIMS Or tipoRigaBraille = NOME_LUCE Then
            COMMON.brailleType = BRAILLE_TYPE_DEFAULT_HIMS_LUCE
        ElseIf tipoRigaBraille = NOME_TOUCHME Then
            COMMON.brailleType = BRAILLE_TYPE_DEFAULT_TOUCHME
        End If

        DisableSearchBrailleAtStartup = DISABLE_BRAILLE_SEARCH_AT_STARTUP_DEFAULT
    End Sub
    Sub LoadDefaultFoldersSettings()
        gsCartellaDocumenti = CARTELLA_DOCUMENTI_DEFAULT
        gsCartellaMusica = CARTELLA_MUSICA_DEFAULT
        gsCartellaImmagini = CARTELLA_IMMAGINI_DEFAULT
        gsCartellaAudioLibri = CARTELLA_AUDIOLIBRI_DEFAULT
    End Sub
    Sub LoadDefaultColorsSettings()
        giCurrentColorCombination = COMBINAZIONE_DEFAULT
        ' The combination index and both colors are reset together; CType requires the two default
        ' constants to be convertible to System.Drawing.Color.
        giColoreSfondo = CType(COLORE_SFONDO_DEFAULT, System.Drawing.Color)
        giColoreTesto = CType(COLORE_TESTO_DEFAULT, System.Drawing.Color)
    End Sub

    Sub LoadDefaultCharSettings()
        ' A literal size, not a named default constant as in the other areas.
        giCharSize = 42
    End Sub
    Sub LoadDefaultNVDASettings()
        disableNVDA = 0.0
    End Sub
    Sub LoadDefaultEmailSettings()
        gModalitaPostaElettronicaSemplificata = MODALITAPOSTAELETTRONICASEMPLIFICATA_DEFAULT
    End Sub

    Sub LoadDefaultKeyboardSettings()
        blockWindowsKeys = BLOCKWINDOWSKEYS_DEFAULT
    End Sub

    Sub LoadDefaultMediaPlayerSettings()
        gi_ListenTime = DEFAULT_LISTEN_TIME
    End Sub
    Sub LoadDefaultScannerSettings()
        gsNomeScanner = DEFAULT_SCANNER_NAME
        gbStartAutoReadAfterScan = DEFAULT_START_AUTO_READ_AFTER_SCAN
    End Sub
    Sub LoadDefaultBlackPrintSettings()
        ' Default print font size 10 and an empty printer name.
        giFontSizeStampaInNero = 10
        gsNomeStampanteInNero = ""
    End Sub
    Sub LoadDefaultAlmanacSettings()
        ' Impostazioni dell'almanacco
        gbAvvioAutomaticoAlmanacco = AVVIOAUTOMATICOALMANACCO_DEFAULT
    End Sub
    Sub LoadDefaultOtherSettings()
        bFullScreen = FULL_SCREEN_DEFAULT
        bLockWindowsTopMost = BLOCK_WINDOWS_DEFAULT
        bMenuRidottiPerLaScuola = MENU_RIDOTTI_PER_LA_SCUOLA_DEFAULT
    End Sub
    ''' <summary>
    ''' Loads each settings area from its file. A loader that returns False is followed by that
    ''' area's defaults, then a save, so the file exists at the next start. Language is loaded first
    ''' because it decides the almanac default used further down.
    ''' </summary>
    Sub LoadSettings()
        Try
            ' Impostazioni del linguaggio...
            Log("Load language settings")
            If LoadLanguageSettings(NOMEFILE_LANGUAGE_SETTINGS) = False Then
                LoadDefaultLanguageSettings()
                SaveLanguageSettings(NOMEFILE_LANGUAGE_SETTINGS)
            End If

            ' Con la versione 2.4.15
            ' Da riabilitare quando sarŕ pronta l'almanacco per i francesi
            If gsLanguageName = "IT" Then
                ' Set before the almanac block below, so when LoadAlmanacSettings fails, the
                ' default applied depends on the language just loaded: "IT" gives True and any
                ' other value gives False.
                AVVIOAUTOMATICOALMANACCO_DEFAULT = True
            Else
                AVVIOAUTOMATICOALMANACCO_DEFAULT = False
            End If

            ' Tastiera...
            Log("Load keyboard settings")
            ' The keyboard fallback assigns the default directly, which gives the same result as
            ' LoadDefaultKeyboardSettings.
            If LoadKeyboardSettings(NOMEFILE_KEYBOARD_SETTINGS) = False Then
                blockWindowsKeys = BLOCKWINDOWSKEYS_DEFAULT
                SaveKeyboardSettings(NOMEFILE_KEYBOARD_SETTINGS)
            End If

            ' Impostazioni della sintesi...
            Log("Load speech settings")
            If LoadSpeechSettings(NOMEFILE_SPEECH_SETTINGS) = False Then
                LoadDefaultSpeechSettings()
                SaveSpeechSettings(NOMEFILE_SPEECH_SETTINGS)
            End If

            ' Impostazioni della riga Braille...
            Log("Load braille settings")
            If LoadBrailleSettings(NOMEFILE_BRAILLE_SETTINGS) = False Then
                LoadDefaultBrailleSettings()
                SaveBrailleSettings(NOMEFILE_BRAILLE_SETTINGS)
            End If

            ' Impostazioni delle cartelle...
            Log("Load folder settings")
            ' A successful folder load is followed by an existence check on the two folders.
            If LoadFoldersSettings(NOMEFILE_FOLDER_SETTINGS) = False Then
                LoadDefaultFoldersSettings()
                SaveFoldersSettings(NOMEFILE_FOLDER_SETTINGS)
            Else
                ' Cartelle per i documenti e la musica: se dal file delle impostazioni leggo un percorso che non esiste,
                ' riporto il valore predefinito
                Dim bSave As Boolean = False

                ' Example: a saved documents path on a removed drive fails Directory.Exists; it is
                ' replaced by CARTELLA_DOCUMENTI_DEFAULT, that folder is created and bSave is set.
                ' File here is the project's helper class, not System.IO.File.
                If IO.Directory.Exists(gsCartellaDocumenti) = False Then
                    gsCartellaDocumenti = CARTELLA_DOCUMENTI_DEFAULT
                    ' Creo la cartella per i documenti
                    File.CreateFolder(gsCartellaDocumenti)
                    bSave = True
                End If

                If IO.Directory.Exists(gsCartellaMusica) = False Then
                    gsCartellaMusica = CARTELLA_MUSICA_DEFAULT
                    ' Creo la cartella per la musica (anche per la posta)
                    File.CreateFolder(gsCartellaMusica)
                    bSave = True
                End If

                ' Salvo le impostazioni
                If bSave = True Then
                    ' Written once, even when both folders were replaced.
                    SaveFoldersSettings(NOMEFILE_FOLDER_SETTINGS)
                End If
            End If

            Log("Load color settings")
            ' Impostazioni dei colori...
            If LoadColorsSettings(NOMEFILE_COLORS_SETTINGS) = False Then
                LoadDefaultColorsSettings()
                SaveColorsSettings(NOMEFILE_COLORS_SETTINGS)
            End If

            ' Impostazioni dei caratteri...
            Log("Load char settings")
            If LoadCharSettings(NOMEFILE_CHAR_SETTINGS) = False Then
                LoadDefaultCharSettings()
                SaveCharSettings(NOMEFILE_CHAR_SETTINGS)
            End If

            Log("Load NVDA exit script")
            ' Script NVDA 
            If LoadNVDASettings(NOMEFILE_NVDA_SETTINGS) = False Then
                LoadDefaultNVDASettings()
                SaveNVDASettings(NOMEFILE_NVDA_SETTINGS)
            End If

            Log("Load email settings")
            ' Impostazioni della posta elettronica...
            If LoadEmailSettings(NOMEFILE_EMAIL_SETTINGS) = False Then
                LoadDefaultEmailSettings()
                SaveEmailSettings(NOMEFILE_EMAIL_SETTINGS)
            End If

            Log("Load media player settings")
            ' Impostazioni del media player...
            If LoadMediaPlayerSettings(NOMEFILE_MEDIA_PLAYER_SETTINGS) = False Then
                LoadDefaultMediaPlayerSettings()
                SaveMediaPlayerSettings(NOMEFILE_MEDIA_PLAYER_SETTINGS)
            End If

            Log("Load scanner settings")
            ' Impostazioni dello scanner...
            If LoadScannerSettings(NOMEFILE_SCANNER_SETTINGS) = False Then
                LoadDefaultScannerSettings()
                SaveScannerSettings(NOMEFILE_SCANNER_SETTINGS)
            End If

            Log("Load black printer settings")
            ' Impostazioni di biancofy...
            If LoadBlackPrintSettings(NOMEFILE_BLACK_PRINT_SETTINGS) = False Then
                LoadDefaultBlackPrintSettings()
                SaveBlackPrintSettings(NOMEFILE_BLACK_PRINT_SETTINGS)
            End If
            ' Impostazioni dell'almanacco...
            Log("Load almanac settings")
            If LoadAlmanacSettings(NOMEFILE_ALMANAC_SETTINGS) = False Then
                LoadDefaultAlmanacSettings()
                SaveAlmanacSettings(NOMEFILE_ALMANAC_SETTINGS)
            End If

            ' Altre impostazioni...
            Log("Load other settings")
            If LoadOtherSettings(NOMEFILE_OTHER_SETTINGS) = False Then
                LoadDefaultOtherSettings()
                SaveOtherSettings(NOMEFILE_OTHER_SETTINGS)
            End If

            ' Impostazioni relative alla modalitŕ lettura automatica...
            Log("Load auto read mode settings")
            ' No defaults are applied on failure; whatever values are in memory at this point are
            ' written to the XML file.
            If LoadWinlucySettings(NOMEFILE_WINLUCY_SETTINGS_XML) = False Then
                SaveWinlucySettings(NOMEFILE_WINLUCY_SETTINGS_XML)
            End If

        Catch ex As Exception
            ' Le impostazioni non sono funzionanti, cancello i file e verranno ripristinati quelle predefinite
            DeleteAllSettingsFiles()
            ' Defaults are restored in memory only; the deleted files are written again the next
            ' time LoadSettings runs and finds them missing.
            LoadDefaultSettings()
        End Try
    End Sub

    ''' <summary>
    ''' Before deleting each settings file, waits until it is no longer in use, checking every 100
    ''' ms for about 5 seconds; a file still in use then fails to delete. The keyboard, NVDA and
    ''' auto-read settings files are not in this list. Any exception is swallowed and stops the
    ''' remaining deletions.
    ''' </summary>
    Sub DeleteAllSettingsFiles()
        ' File.FileInUse belongs to the project's own File helper, so System.IO.File is written
        ' out in full for Exists and Delete.
        Try
            Dim i As Integer = 0
            ' Impostazioni del linguaggio...
            While File.FileInUse(NOMEFILE_LANGUAGE_SETTINGS)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                i += 100
                If i > 5000 Then Exit While
            End While
            If System.IO.File.Exists(NOMEFILE_LANGUAGE_SETTINGS) Then System.IO.File.Delete(NOMEFILE_LANGUAGE_SETTINGS)

            ' Impostazioni della sintesi...
            i = 0
            ' The counter is set back to 0 before each file, so every file gets its own wait of
            ' about 5 seconds.
            While File.FileInUse(NOMEFILE_SPEECH_SETTINGS)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                i += 100
                If i > 5000 Then Exit While
            End While
            If System.IO.File.Exists(NOMEFILE_SPEECH_SETTINGS) Then System.IO.File.Delete(NOMEFILE_SPEECH_SETTINGS)

            ' Impostazioni della Braille...
            i = 0
            While File.FileInUse(NOMEFILE_BRAILLE_SETTINGS)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                i += 100
                If i > 5000 Then Exit While
            End While
            If System.IO.File.Exists(NOMEFILE_BRAILLE_SETTINGS) Then System.IO.File.Delete(NOMEFILE_BRAILLE_SETTINGS)

            ' Impostazioni delle cartelle...
            i = 0
            While File.FileInUse(NOMEFILE_FOLDER_SETTINGS)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                i += 100
                If i > 5000 Then Exit While
            End While
            If System.IO.File.Exists(NOMEFILE_FOLDER_SETTINGS) Then System.IO.File.Delete(NOMEFILE_FOLDER_SETTINGS)

            ' Impostazioni dei colori...
            i = 0
            While File.FileInUse(NOMEFILE_COLORS_SETTINGS)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                i = i + 100
                If i > 5000 Then Exit While
            End While
            If System.IO.File.Exists(NOMEFILE_COLORS_SETTINGS) Then System.IO.File.Delete(NOMEFILE_COLORS_SETTINGS)

            ' Impostazioni dei caratteri...
            i = 0
            While File.FileInUse(NOMEFILE_CHAR_SETTINGS)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                i += 100
                If i > 5000 Then Exit While
            End While
            If System.IO.File.Exists(NOMEFILE_CHAR_SETTINGS) Then System.IO.File.Delete(NOMEFILE_CHAR_SETTINGS)

            ' Impostazioni della posta elettronica...
            i = 0
            While File.FileInUse(NOMEFILE_EMAIL_SETTINGS)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                i += 100
                If i > 5000 Then Exit While
            End While
            If System.IO.File.Exists(NOMEFILE_EMAIL_SETTINGS) Then System.IO.File.Delete(NOMEFILE_EMAIL_SETTINGS)

            ' Impostazioni del media player...
            i = 0
            While File.FileInUse(NOMEFILE_MEDIA_PLAYER_SETTINGS)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                i += 100
                If i > 5000 Then Exit While
            End While
            If System.IO.File.Exists(NOMEFILE_MEDIA_PLAYER_SETTINGS) Then System.IO.File.Delete(NOMEFILE_MEDIA_PLAYER_SETTINGS)

            ' Impostazioni dello scanner...
            i = 0
            While File.FileInUse(NOMEFILE_SCANNER_SETTINGS)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                i += 100
                If i > 5000 Then Exit While
            End While
            If System.IO.File.Exists(NOMEFILE_SCANNER_SETTINGS) Then System.IO.File.Delete(NOMEFILE_SCANNER_SETTINGS)

            ' Impostazioni di biancofy...
            i = 0
            While File.FileInUse(NOMEFILE_BLACK_PRINT_SETTINGS)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                i += 100
                If i > 5000 Then Exit While
            End While
            If System.IO.File.Exists(NOMEFILE_BLACK_PRINT_SETTINGS) Then System.IO.File.Delete(NOMEFILE_BLACK_PRINT_SETTINGS)


            ' Impostazioni dell'almanacco...
            i = 0
            While File.FileInUse(NOMEFILE_ALMANAC_SETTINGS)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                i += 100
                If i > 5000 Then Exit While
            End While
            If System.IO.File.Exists(NOMEFILE_ALMANAC_SETTINGS) Then System.IO.File.Delete(NOMEFILE_ALMANAC_SETTINGS)

            ' Altre impostazioni...
            i = 0
            While File.FileInUse(NOMEFILE_OTHER_SETTINGS)
                Application.DoEvents()
                Threading.Thread.Sleep(100)
                i += 100
                If i > 5000 Then Exit While
            End While
            If System.IO.File.Exists(NOMEFILE_OTHER_SETTINGS) Then System.IO.File.Delete(NOMEFILE_OTHER_SETTINGS)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes every area in the same order as LoadSettings, including keyboard and NVDA, but not
    ''' the auto-read XML file. An exception stops the remaining saves without any message.
    ''' </summary>
    Sub SaveAllSettings()
        Try
            ' Impostazioni del linguaggio...
            SaveLanguageSettings(NOMEFILE_LANGUAGE_SETTINGS)

            ' Tastiera
            SaveKeyboardSettings(NOMEFILE_KEYBOARD_SETTINGS)

            ' Impostazioni della sintesi...
            SaveSpeechSettings(NOMEFILE_SPEECH_SETTINGS)

            ' Impostazioni della Braille...
            SaveBrailleSettings(NOMEFILE_BRAILLE_SETTINGS)

            ' Impostazioni delle cartelle...
            SaveFoldersSettings(NOMEFILE_FOLDER_SETTINGS)

            ' Impostazioni dei colori...
            SaveColorsSettings(NOMEFILE_COLORS_SETTINGS)

            ' Impostazioni dei caratteri...
            SaveCharSettings(NOMEFILE_CHAR_SETTINGS)

            ' Impostazioni degli script NVDA
            SaveNVDASettings(NOMEFILE_NVDA_SETTINGS)

            ' Impostazioni della posta elettronica...
            SaveEmailSettings(NOMEFILE_EMAIL_SETTINGS)

            ' Impostazioni del media player...
            SaveMediaPlayerSettings(NOMEFILE_MEDIA_PLAYER_SETTINGS)

            ' Impostazioni dello scanner...
            SaveScannerSettings(NOMEFILE_SCANNER_SETTINGS)

            ' Impostazioni di biancofy...
            SaveBlackPrintSettings(NOMEFILE_BLACK_PRINT_SETTINGS)

            ' Impostazioni dell'almanacco...
            SaveAlmanacSettings(NOMEFILE_ALMANAC_SETTINGS)

            ' Altre impostazioni...
            SaveOtherSettings(NOMEFILE_OTHER_SETTINGS)

        Catch ex As Exception
            ' Non riesco a salvare le impostazioni...
        End Try
    End Sub

    Sub shutDownSpeech()

        ' Only the reference is dropped; this method calls nothing on the object.
        If (sintesi IsNot Nothing) Then
            sintesi = Nothing
        End If


    End Sub


    ''' <summary>
    ''' The list is rebuilt from MainMenuItems in order, so line i of ListBox1 matches
    ''' MainMenuItems(i); DoEnter1 and DoEnter2 depend on this. SetSelected(0, True) throws if
    ''' MainMenuItems is empty.
    ''' </summary>
    Private Sub MakeMainMenu()
        ListBox1.Items.Clear()
        For Each item In MainMenuItems
            ListBox1.Items.Add(item.Name)
        Next
        ListBox1.SetSelected(0, True)

    End Sub

    ''' <summary>
    ''' ChrW(Keys.Enter) is the carriage-return character 13, so only Enter typed in ListBox1 acts
    ''' here.
    ''' </summary>
    Private Sub Listbox1KeyPress(sender As Object, e As KeyPressEventArgs) Handles ListBox1.KeyPress
        Dim c As Char = (e.KeyChar)
        Select Case c
            Case ChrW(Keys.Enter)
                DoEnter1()
        End Select

    End Sub

    ''' <summary>
    ''' The list's own EnterCommand event leads to the same action as the KeyPress path.
    ''' </summary>
    Private Sub ListBox1Enter(l As Winlucy.GUI.WinlucyListbox, s As String) Handles ListBox1.EnterCommand
        DoEnter1()

    End Sub

    ''' <summary>
    ''' Opens the MainMenuItems entry at ListBox1's selected index. Exceptions from Open are
    ''' swallowed, so a failing entry leaves the menu as it was.
    ''' </summary>
    Private Sub DoEnter1()
        If ListBox1.SelectedItem IsNot Nothing Then
            Try
                MainMenuItems(ListBox1.SelectedIndex).Open.Invoke
            Catch
            End Try
        End If
    End Sub

    Private Sub Listbox2KeyPress(sender As Object, e As KeyPressEventArgs) Handles ListBox2.KeyPress
        Dim c As Char = (e.KeyChar)
        Select Case c
            ' Enter opens the second-level choice and Escape leaves the second level.
            Case ChrW(Keys.Enter)
                DoEnter2()
            Case ChrW(Keys.Escape)
                DoExit2()

        End Select
    End Sub
    Private Sub ListBox2Enter(l As Winlucy.GUI.WinlucyListbox, s As String) Handles ListBox2.EnterCommand
        DoEnter2()


    End Sub

    ''' <summary>
    ''' ExitCommand leads to the same DoExit2 as Escape in the KeyPress handler.
    ''' </summary>
    Private Sub Listbox2Exit(l As WinlucyListbox) Handles ListBox2.ExitCommand
        DoExit2()

    End Sub
    ''' <summary>
    ''' Requires a selection in both lists, but calls the Enter delegate of the main-menu entry
    ''' chosen in ListBox1. The second-level index is not passed, so the delegate has to read
    ''' ListBox2 itself. Exceptions are swallowed.
    ''' </summary>
    Private Sub DoEnter2()
        If ListBox1.SelectedItem IsNot Nothing Then
            If ListBox2.SelectedItem IsNot Nothing Then
                Try
                    MainMenuItems(ListBox1.SelectedIndex).Enter.Invoke()
                Catch
                End Try
            End If
        End If

    End Sub


End Class
