' Runs the main form's startup and shutdown work: it finds a braille display, loads a speech
' synthesizer, checks FineReader licensing and loads the OCR engine, builds the main menu, loads
' contacts and agenda, and shows an almanac greeting. On closing it releases speech, braille, OCR
' and the media player. It also writes the embedded wav sounds to disk. The routines share state
' through fields of Common, chiefly useBraille, useSpeech, useScanner, tipoRigaBraille and the
' menu arrays. Most Init steps log their progress with Common.Log and catch their own exceptions,
' logging "KO", so a failing step is not rethrown to the caller.
Imports TalteVan
Imports Microsoft.Win32
Imports System.IO
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports System.Management
Imports WindowsApplication1.Winlucy.GUI

Partial Public Class Form1 : Inherits WinlucyForm

    ''' <summary>
    ''' Works in two phases. First it probes only the display type and port stored in the settings.
    ''' Then, only if braille is not configured and no Maestro flag or startup-search block is set,
    ''' it searches every supported display in turn. Every successful probe calls InitChars and
    ''' returns at once. If useBraille is True and the configured display is not found, the method
    ''' ends without the general search.
    ''' </summary>
    Private Sub InitBraille()
        Common.Log("Braille...")
        Try
            If Common.useBraille = True Then
                ' TouchMe is probed only on the default COM port type; any other port type falls
                ' through with nothing logged.
                If Common.tipoRigaBraille = NOME_TOUCHME Then
                    If Common.portType = Common.PORT_TYPE_DEFAULT_COM Then
                        Common.Log("Init Touchme...")
                        ' Processes pending window messages so the log line can be shown before
                        ' the probe, which may take a while.
                        Application.DoEvents()
                        If Braille.initTouchMeBraille(Common.portType, Common.commPort) = True Then
                            Common.Log(Common.nomeRigaBraille & " found on Com" & Common.commPort & ".")
                            'Inizializzo.
                            InitChars()
                            Exit Sub
                        Else
                            Common.Log("not found.")
                        End If
                    End If
                ElseIf Common.tipoRigaBraille = NOME_LUCE Then
                    ' Luce has two paths: a USB search, or a COM probe for the Bluetooth
                    ' connection. Other port types do nothing.
                    If Common.portType = Common.PORT_TYPE_DEFAULT_USB Then
                        Common.Log("Init Luce on USB...")
                        Application.DoEvents()
                        If Braille.searchLuceBrailleUSB() = True Then
                            Common.Log("found!")
                            InitChars()
                            Exit Sub
                        Else
                            Common.Log("not found.")
                        End If
                    ElseIf Common.portType = Common.PORT_TYPE_DEFAULT_COM Then
                        Common.Log("Init Luce BT...")
                        Application.DoEvents()
                        ' The Luce Bluetooth connection is opened through the same
                        ' initTouchMeBraille routine used for TouchMe, with the stored port type
                        ' and COM port.
                        If Braille.initTouchMeBraille(Common.portType, Common.commPort) = True Then
                            Common.Log(Common.nomeRigaBraille & " found on Com" & Common.commPort & ".")
                            'Inizializzo.
                            InitChars()
                            Exit Sub
                        Else
                            Common.Log("not found.")
                        End If
                    End If
                ElseIf Common.tipoRigaBraille = NOME_HIMS Then
                    'Ricerco prima a USB.
                    If Common.portType = Common.PORT_TYPE_DEFAULT_USB Then
                        Common.Log("Init HIMS on USB...")
                        Application.DoEvents()
                        If Braille.searchHIMSBrailleUSB() = True Then
                            Common.Log(Common.nomeRigaBraille & " found!")
                            InitChars()
                            Exit Sub
                        Else
                            Common.Log("not found.")
                        End If
                    Else
                        Common.Log("Init HIMS on BT...")
                        Application.DoEvents()
                        If Braille.initHIMSBrailleBLUETOOTH(Common.portType, Common.commPort) = True Then
                            Common.Log(Common.nomeRigaBraille & " found on Com" & Common.commPort & "." & vbCrLf)
                            'Inizializzo.
                            InitChars()
                            Exit Sub
                        Else
                            Common.Log("not found.")
                        End If
                    End If

                End If
            Else
                Common.Log("not used")
            End If

            ' RICERCA GENERALE
            If Common.useBraille = False And Common.MAESTRO_PLUS = False And Common.DisableSearchBrailleAtStartup = False And Common.MAESTRO3 = False Then
                Common.Log("Touchme...")
                Application.DoEvents()
                If Braille.searchTouchMeBraille = True Then
                    Common.Log(Common.nomeRigaBraille & " found on Com" & Common.commPort & ".")
                    'Inizializzo.
                    InitChars()
                    Exit Sub
                Else
                    Common.Log("not found.")
                End If


                Common.Log("Luce USB...")
                Application.DoEvents()
                If Braille.searchLuceBrailleUSB() = True Then
                    Common.Log("found!")
                    InitChars()
                    Exit Sub
                Else
                    Common.Log("not found.")
                End If

                'Ricerco prima a USB.
                Common.Log("HIMS USB...")
                Application.DoEvents()
                If Braille.searchHIMSBrailleUSB() = True Then
                    Common.Log(Common.nomeRigaBraille & " found!")
                    InitChars()
                    Exit Sub
                Else
                    Common.Log("not found.")
                End If

                Common.Log("HIMS BT...")
                Application.DoEvents()
                If Braille.searchHIMSBrailleBLUETOOTH() = True Then
                    Common.Log(Common.nomeRigaBraille & " found on Com" & Common.commPort & "." & vbCrLf)
                    'Inizializzo.
                    InitChars()
                    Exit Sub
                Else
                    Common.Log("not found.")
                End If
                Application.DoEvents()
            End If
        Catch ex As Exception
            ' Any exception from a driver call ends the whole search here, so later candidates are
            ' not tried.
            Common.Log("KO")
        End Try
    End Sub
    ''' <summary>
    ''' Loads the configured synthesizer with the stored voice name, volume, rate and character and
    ''' word echo settings. If that fails it falls back to the first available voice. If none loads,
    ''' it offers a download through a Yes/No dialog and turns speech off. Braille and speech
    ''' settings are then saved in every case, in a separate Try.
    ''' </summary>
    Private Sub InitSynth()
        Common.Log("Loading speech...")
        Try
            Dim bTrovato As Boolean = False

            If Common.useSpeech = True Then
                If Speech.initSpeech(Common.nomeSintesi, Common.volumeSintesi, Common.velocitaSintesi, Common.echoCarattere, Common.echoParola) = False Then
                    Common.Log("failed")
                    Common.Log("Loading the first available speech...")
                    If Speech.initFirstAvailableSpeech() = False Then
                        Common.Log("No available speeches.")
                        Dim MsgLineEditor As New SiNo With {.sLabel = gsMsg_ScaricareInstEspeak, .escape = False}
                        MsgLineEditor.ShowDialog()
                        ' Yes is detected by comparing the dialog's result string with the
                        ' localized gsMsg_Si text.
                        If MsgLineEditor.sResult = gsMsg_Si Then
                            Dim oEsc As New EspeakDownload
                            oEsc.ShowDialog()
                        End If
                        ' Speech is switched off for this session whether or not the user chose to
                        ' open the download dialog.
                        Common.useSpeech = False
                    Else
                        Common.Log("Speech " & Common.nomeSintesi & " loaded")
                    End If
                Else
                    Common.Log("Speech " & Common.nomeSintesi & " loaded")
                End If
            Else
                Common.Log("not used.")
            End If

            If bTrovato = True Then Exit Sub
        Catch ex As Exception
            Common.Log("KO")
        End Try
        Try
            ' Saving runs even after a load failure. Errors from either save are swallowed, so a
            ' failed write is not reported.
            Common.SaveBrailleSettings(Common.NOMEFILE_BRAILLE_SETTINGS)
            Common.SaveSpeechSettings(Common.NOMEFILE_SPEECH_SETTINGS)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Builds the menu arrays without scanner entries first, and replaces them at the end only if
    ''' the OCR engine loads. Licensing has three outcomes, recorded in giFRE_License_Type. 0 means
    ''' not activated. 1 means the WinLucy activation was verified or entered. 2 means an SDK
    ''' license is installed. If neither license kind is present, useScanner keeps whatever value it
    ''' already had.
    ''' </summary>
    Private Sub InitFineReader()
        Common.Elenco_Menu_Impostazioni = New String() {gsMenu_ImpostazioniSintesi, gsMenu_ImpostazioniBraille, gsMenu_ImpostazioniAvvioAuto, gsMenu_ImpostazioniCartelle, gsMenu_ImpostazioniColori, gsMenu_ImpostazioniLingua, gsmenu_ImpostazioniCarattere, gsMenu_ImpostazioniModalitaPosta, gsMenu_ImpostazioniMediaPlayer, gsMenu_Almanacco, gsMenu_StampaInBraille, "Lettura automatica", gsMenu_AltreImpostazioni, gsMenu_Indietro}
        Common.Elenco_Menu_Editor = New String() {gsMenu_TornaAllEditor, "Inserisci pagina", "Cerca pagina", "Aggiorna pagine", gsMenu_Documento, gsMenu_CreaMp3, gsMenu_StampaInNero, gsMenu_StampaInBraille, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_Segnalibri, gsMenu_InserisciSimbolo, gsMenu_EsciDallEditor}
        'Vedo se nel pc son presenti le licenze di FineReader
        If FineReaderOcr.FineReaderAndOpenLicenseInstalled Then
            'Attivo la licenza (se non lo è già).
            Dim MsgFre As New Messaggio
            ' Reset before checking, so a missing license file leaves useScanner False and leads
            ' straight into the activation loop below.
            Common.giFRE_License_Type = 0
            common.useScanner = False
            If LicenzaFRE.CheckIfFRELicenseExist Then
                ' An existing license that fails the activation check shows an error. It then also
                ' enters the activation loop, because useScanner stays False.
                If LicenzaFRE.CheckActivationLicenseCodeFRE Then
                    Common.useScanner = True
                    Common.Log("WinLucy FRE License OK")
                    Common.giFRE_License_Type = 1
                    Common.useScanner = True
                Else
                    common.useScanner = False
                    Common.Log("Not a valid WinLucy FRE License!")
                    MsgFre.sLabel = "Licenza FineReader non valida per questo pc!"
                    MsgFre.ShowDialog()

                End If
            End If
            ' Repeats until the user enters the matching activation code or cancels; each pass
            ' recomputes the codes.
            While Not common.useScanner

                Dim sOcrKey As String = Common.FRE_RUNTIME_LICENSE_NUMBER
                ' The system code is built from the processor ID and mainboard ID, so the expected
                ' activation code is tied to this machine's hardware.
                Dim sSysCode As String = LicenzaFRE.GenerateSystemCode(LicenzaFRE.GetProcessorID, LicenzaFRE.GetMainBoardID)
                ' The expected activation code is computed locally from the system code and the
                ' runtime license number. The user's input must equal it exactly.
                Dim sActivationKey As String = LicenzaFRE.GenerateActivationCode(sSysCode, sOcrKey)
                Dim sInputString As String = ""

                ' The prompt shows the system code so the user can obtain the matching activation
                ' code.
                Dim dlgRichiediStringa = New Winlucy.Dialogs.WinlucyRichiediStringa("SysCode: " & sSysCode & " ActCode:", "")
                dlgRichiediStringa.ShowDialog()
                If dlgRichiediStringa.DialogResult = Windows.Forms.DialogResult.Cancel Then
                    MsgFre.sLabel = "Attivazione FineReader annullata!"
                    MsgFre.ShowDialog()
                    ' Cancelling builds the main menu and returns early. The engine load and the
                    ' scanner menu arrays below are skipped, and useScanner stays False.
                    InitMenu()
                    Exit Sub
                Else
                    sInputString = dlgRichiediStringa.Value
                End If

                'Se la stringa di input è vuota ridò il messaggio.
                If sInputString = "" Then
                    ' An empty entry only shows a message, and the loop asks again.
                    MsgFre.sLabel = gsMsg_StringaVuotaNonValida
                    MsgFre.ShowDialog()
                Else
                    'Se il codice inserito ha matchato salvo il file e esco dal ciclo
                    If sActivationKey = sInputString Then
                        ' The license is saved with the runtime license number. Setting useScanner
                        ' True afterwards is what ends the loop.
                        LicenzaFRE.SaveLicenseFRE(sOcrKey)
                        MsgFre.sLabel = "FineReader attivato! Premi invio."
                        MsgFre.ShowDialog()
                        Common.giFRE_License_Type = 1
                        Common.useScanner = True
                    Else
                        'Altrimenti ridò il messaggio di partenza.
                        MsgFre.sLabel = "Codice di attivazione errato! Riprova!"
                        MsgFre.ShowDialog()
                    End If
                End If
            End While
        ElseIf FineReaderOcr.FineReaderAndSDKLicenseInstalled Then
            Common.giFRE_License_Type = 2
            Common.useScanner = True
        End If

        'Carico i moduli OCR.
        If Common.useScanner Then
            Common.Log("Loading FineReader Engine...")
            Try
                ' A return value of 0 means the engine loaded. Any other value, or an exception,
                ' turns the scanner off so the scanner menus are not added.
                If FineReaderOcr.LoadFREngine() = 0 Then
                    common.useScanner = True
                    Common.Log("ok")
                Else
                    common.useScanner = False
                    Common.Log("failed")
                End If
            Catch ex As Exception
                common.useScanner = False
                Common.Log("KO")
            End Try
        End If
        If Common.useScanner Then
            ' Both scanner arrays hold 15 entries instead of 14. The settings array gains the
            ' scanner entry after the media player item, and the editor array gains the scan entry
            ' after "Aggiorna pagine". Later items shift by one; for example, Almanacco moves from
            ' index 9 to 10. Any code that picks entries by position must allow for both layouts.
            Common.Elenco_Menu_Impostazioni = New String() {gsMenu_ImpostazioniSintesi, gsMenu_ImpostazioniBraille, gsMenu_ImpostazioniAvvioAuto, gsMenu_ImpostazioniCartelle, gsMenu_ImpostazioniColori, gsMenu_ImpostazioniLingua, gsmenu_ImpostazioniCarattere, gsMenu_ImpostazioniModalitaPosta, gsMenu_ImpostazioniMediaPlayer, gsMenu_ImpostazioniScanner, gsMenu_Almanacco, gsMenu_StampaInBraille, "Lettura automatica", gsMenu_AltreImpostazioni, gsMenu_Indietro}
            Common.Elenco_Menu_Editor = New String() {gsMenu_TornaAllEditor, "Inserisci pagina", "Cerca pagina", "Aggiorna pagine", gsMenu_Scansione, gsMenu_Documento, gsMenu_CreaMp3, gsMenu_StampaInNero, gsMenu_StampaInBraille, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_Segnalibri, gsMenu_InserisciSimbolo, gsMenu_EsciDallEditor}
        End If
    End Sub
    ''' <summary>
    ''' Called at startup and also from InitFineReader when activation is cancelled.
    ''' </summary>
    Private Sub InitMenu()
        Common.Log("Loading menu...")
        Try
            ' Sets the selection of all three menu levels to -1, meaning nothing is chosen, before
            ' the main menu is rebuilt.
            nNumSceltaListaPrincipale = -1
            nNumSceltaListaSecondoLivello = -1
            nNumSceltaListaTerzoLivello = -1
            Me.MakeMainMenu()
            Common.Log("ok")
        Catch ex As Exception
            Common.Log("KO")
        End Try
    End Sub
    Private Sub InitRubrica()
        Common.Log("Loading contacts...")
        Try
            ' AddressBookCreation and LoadContactsFromXMLFile are given the same file name, in
            ' that order. The loaded count is then written to the log.
            Rubrica.AddressBookCreation(Common.NOMEFILE_RUBRICA)
            Rubrica.LoadContactsFromXMLFile(Common.NOMEFILE_RUBRICA)
            Common.Log(Rubrica.nContacts)
        Catch ex As Exception
            Common.Log("KO")
        End Try
    End Sub
    Private Sub InitOrganizer()
        Common.Log("Checking agenda...")
        Try
            ' Agenda loading and today's check share one Try. A load failure logs "KO" and skips
            ' the daily check.
            Common.AgendaAppuntamenti.LoadAppuntamentiDaFile(Common.NOMEFILE_APPUNTAMENTI)
            Common.Log("ok")
            Common.Log("Checking today's appointments...")

            Dim nAppuntamentiOggi As Int32 = Common.AgendaAppuntamenti.QuantiAppuntamentiOggi
            ' The consultation of today's appointments opens only when the count is not zero.
            If nAppuntamentiOggi <> 0 Then
                Common.Log(nAppuntamentiOggi & " for today!")
                Common.AgendaAppuntamenti.ConsultaAppuntamentiOdierni()
            Else
                Common.Log("none.")
            End If
        Catch ex As Exception
            Common.Log("KO")
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing unless automatic almanac start is enabled. The text is fetched only when an
    ''' Internet connection is detected. Otherwise sAlmanacco keeps its previous value, and nothing
    ''' is shown if that value is empty.
    ''' </summary>
    Private Sub InitAlmanacco()
        If Common.gbAvvioAutomaticoAlmanacco = True Then
            If Common.ConnectedToInternet Then
                sAlmanacco = Almanacco.GetAlmanaccoFromTelevideo()
            End If
            Dim sStringaInfoAggiuntiva As String = vbCrLf & " " & vbCrLf & vbCrLf & "Premere invio in qualunque momento per andare al menu principale." & vbCrLf
            If sAlmanacco <> "" Then
                If Common.useSpeech Then
                    ' Current speech is stopped before the almanac dialog opens.
                    Speech.StopSpeech()
                End If
                Dim oReg As New WinlucyRegistrazione
                'Saluto in base alla fascia oraria.
                If Now.Hour >= 6 And Now.Hour < 12 Then
                    ' The greeting, the hint about pressing Enter, and "Oggi è" come first. The
                    ' almanac text is appended directly after "Oggi è", with no separator added
                    ' here.
                    sAlmanacco = "Buongiorno " & oReg.GetNome & sStringaInfoAggiuntiva & vbCrLf & "Oggi è" & sAlmanacco

                ElseIf Now.Hour >= 12 And Now.Hour < 18 Then
                    sAlmanacco = "Buon pomeriggio " & oReg.GetNome & sStringaInfoAggiuntiva & vbCrLf & "Oggi è" & sAlmanacco

                ElseIf Now.Hour >= 18 And Now.Hour < 24 Then
                    sAlmanacco = "Buonasera " & oReg.GetNome & sStringaInfoAggiuntiva & vbCrLf & "Oggi è" & sAlmanacco

                ElseIf Now.Hour >= 0 And Now.Hour < 6 Then
                    sAlmanacco = "Buonanotte " & oReg.GetNome & sStringaInfoAggiuntiva & vbCrLf & "Oggi è" & sAlmanacco
                End If
                sAlmanacco = sAlmanacco & vbCrLf & " " & Common.gsMsg_PremiInvioPerCont   '"Premi invio per continuare."
                Dim oVis As VisualizzaTesto
                ' The dialog reads the text aloud automatically when gbAutoReadMode is set.
                oVis = New VisualizzaTesto With {.sTestoDaVisualizzare = sAlmanacco, .bLetturaAutomatica = gbAutoReadMode}
                oVis.ShowDialog()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Shuts down in order: speech, the synthesizer reference, the braille driver matching
    ''' tipoRigaBraille, the OCR engine (only when useScanner says it was loaded), and the media
    ''' player dialog. Any exception is logged with its message and stack trace and does not cancel
    ''' the close.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            shutDownSpeech()
            Application.DoEvents()

            If Common.sintesi IsNot Nothing Then Common.sintesi = Nothing
            ' Only the driver for the configured display type is shut down. A display found by the
            ' general search is covered only if tipoRigaBraille names its type.
            If Common.tipoRigaBraille = NOME_TOUCHME Then
                Braille.shutDownTouchMeBraille()
            ElseIf Common.tipoRigaBraille = NOME_HIMS Then
                Braille.shutDownHIMSBraille()
            ElseIf Common.tipoRigaBraille = NOME_LUCE Then
                Braille.shutDownLuceBraille()
            End If

            ' Processes pending window messages once more after the device shutdown calls.
            Application.DoEvents()

            If common.useScanner Then FineReaderOcr.UnloadFREngine()
            If Common.dlgMP IsNot Nothing Then
                Common.dlgMP.Dispose()

            End If
            If Common.MAESTRO3 = True Then
                Try
                    ' On a Maestro3 setup, speech settings are saved again at exit, and any
                    ' failure is ignored.
                    Common.SaveSpeechSettings(Common.NOMEFILE_SPEECH_SETTINGS)
                Catch ex As Exception
                End Try
                ' WaitToComplete blocks until the closing sound has finished, so the form does not
                ' finish closing before the sound ends.
                My.Computer.Audio.Play(My.Resources.Off, AudioPlayMode.WaitToComplete)
            End If

        Catch ex As Exception
            Common.Log("Error" & ex.Message & " " & ex.StackTrace.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Writes 17 embedded sound resources as wav files into the Suoni folder under the startup
    ''' path. Each file is written only when it does not already exist, so existing files are never
    ''' overwritten.
    ''' </summary>
    Public Sub CopyResourcesOnDisk()
        Try
            ' The Suoni folder itself is not created here. If it is missing, the first FileStream
            ' throws, and the catch block reports one error.
            Dim filePath As String = Path.Combine(Application.StartupPath, "Suoni\aquila.wav")
            Dim fs As FileStream
            If Not File.Exists(filePath) Then
                ' CreateNew throws if the file appears between the existence check and the create.
                ' Like any other exception here, that stops the remaining copies.
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Aquila.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\cane.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Cane.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\cavallo.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Cavallo.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\claps.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.claps.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\corvo.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Corvo.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\dino.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Dino.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\gabbiano.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Gabbiano.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\gallo.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Gallo.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\gatto.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Gatto.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\grillo.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Grillo.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\gufo.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Gufo.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\lupo.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Lupo.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\maiale.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Maiale.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\metronomo.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Metronomo.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\mucca.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Mucca.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\scimpanze.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Scimpanze.CopyTo(fs)
                fs.Close()
            End If
            filePath = Path.Combine(Application.StartupPath, "Suoni\tigre.wav")
            If Not File.Exists(filePath) Then
                fs = New FileStream(filePath, FileMode.CreateNew, FileAccess.Write)
                My.Resources.Tigre.CopyTo(fs)
                fs.Close()
            End If

        Catch ex As Exception

            ' A single generic wav-file error message is shown, whichever sound failed. Files
            ' copied before the failure stay on disk.
            Dim MsgLineEditor As New Messaggio With {.sLabel = gsMsg_ErroreFileWav}
            MsgLineEditor.ShowDialog()

        End Try

    End Sub

End Class
