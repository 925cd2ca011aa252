' Turns a spoken command into an editor action, checking for it on each tick of a polling timer.
' Each tick reads the shared string gsComandoRiconoscimentoVocale. A non-empty value stops the
' timer, clears the recognition flag and is matched against the known command texts. The matched
' branch sends a keystroke to the editor, calls a navigation method, changes the speech
' synthesizer's volume, speed or voice and says the result, speaks help, or powers the machine
' off. A tick counter runs alongside: if no command text has arrived after
' TEMPO_DI_ATTESA_COMANDO_VOCALE ticks, the timer is stopped and a "not recognized" message is
' spoken.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Speech.Synthesis
Imports WindowsApplication1.Winlucy.GUI
Imports WindowsApplication1.Winlucy.OCR
Imports WindowsApplication1.Winlucy.Structures
Imports Xceed.Document.NET
Imports System.Threading
Imports System.Management
Imports AxWMPLib
Imports WindowsApplication1.Winlucy.ePub

Partial Public Class Editor
    Inherits WinlucyForm


    ''' <summary>
    ''' Runs on each tick of timer1 while a spoken command is awaited. It takes no input from its
    ''' arguments: everything comes from shared fields. A non-empty gsComandoRiconoscimentoVocale
    ''' leads to one branch of the Select, which runs exactly once because the timer is stopped
    ''' first. An empty value only advances the wait counter and may end the wait. The shared string
    ''' is not cleared in this method.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs)

        ' An empty string means nothing has been recognized yet, so the whole dispatch is skipped
        ' and only the timeout logic at the bottom runs.
        If (gsComandoRiconoscimentoVocale <> "") Then
            ' The recognition flag is dropped before any action runs. Slow branches, such as a
            ' blocking SendWait or a voice change, then start with recognition already marked as
            ' finished.
            bRecognitionInProgress = False
            ' Both Stop and Enabled = False are applied, so this tick is the last until something
            ' restarts the timer. A stale command string therefore cannot be dispatched twice by
            ' later ticks.
            With timer1
                .Stop()
                .Enabled = False
            End With

            ' The match is an exact, case-sensitive string comparison against message fields and
            ' literals. A recognized text that differs only in case or spacing matches no Case,
            ' and nothing happens for it. The wait counter below still advances.
            Select Case gsComandoRiconoscimentoVocale
                Case gsMsg_MaestroCmd_CopiaTesto
                    ' Both scan flags are set before the keystroke is sent. SendWait blocks until
                    ' the key is processed, so the flags are already in place when F1 is handled.
                    ' Here text mode is selected with bTableMode = False.
                    bStartScan = True
                    bTableMode = False
                    SendKeys.SendWait("{F1}")

                ' Same scan start as the text case, except that bTableMode = True asks for table
                ' mode. If you add another scan mode, set both flags the same way, before the
                ' SendWait.
                Case gsMsg_MaestroCmd_CopiaTabella
                    bStartScan = True
                    bTableMode = True
                    SendKeys.SendWait("{F1}")

                ' Reading is started by simulating F5, so it follows whatever the editor binds to
                ' that key and goes to the window that currently has focus.
                Case gsMsg_MaestroCmd_LeggiTesto
                    SendKeys.SendWait("{F5}")
                ' Volume is raised one step by the speech helper, and the new value is then spoken
                ' back so the user hears where it ended up.
                Case gsMsg_MaestroCmd_PiuAlto
                    Speech.AlzaVolumeSintesi()

                    ' The message is the localized label, a space, and the current volumeSintesi
                    ' value. For example, if volumeSintesi ends at 60, the label is followed by "
                    ' 60". The label is read after the change, so it reports the adjusted value.
                    Speech.SayString(gsMsg_Volume & " " & volumeSintesi, 0)
                ' Mirror of the raise branch: the volume is lowered, then the label is spoken with
                ' the updated volumeSintesi.
                Case gsMsg_MaestroCmd_PiuBasso
                    Speech.AbbassaVolumeSintesi()

                    Speech.SayString(gsMsg_Volume & " " & volumeSintesi, 0)
                ' "Slower" lowers the synthesis speed and then speaks gsMsg_Velocita followed by
                ' the new velocitaSintesi value.
                Case gsMsg_MaestroCmd_PiuLento
                    Speech.AbbassaVelocitaSintesi()

                    Speech.SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)
                ' "Faster" raises the speed. As with volume, the spoken number is read after the
                ' change.
                Case gsMsg_MaestroCmd_PiuVeloce
                    Speech.AlzaVelocitaSintesi()

                    Speech.SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)
                ' Automatic reading is stopped before F6 is simulated, so the backward step does
                ' not compete with speech that is still running.
                Case gsMsg_MaestroCmd_LeggiIndietro
                    StopAutoRead()
                    SendKeys.SendWait("{F6}")


                ' Same pattern as reading backward: stop auto reading first, then send F7 to read
                ' forward.
                Case gsMsg_MaestroCmd_LeggiAvanti
                    StopAutoRead()
                    SendKeys.SendWait("{F7}")


                ' Paging uses the dedicated method first. Any exception it throws is caught and
                ' replaced by a simulated Page Down, so the user still moves forward even when
                ' that method fails.
                Case gsMsg_MaestroCmd_AvantiDiUnaPagina
                    ' The error flag is declared inside this Case block, so it is separate from
                    ' the one in the backward-paging Case even though both have the same name.
                    Dim bError As Boolean = False
                    Try
                        AvantiDiUnaPaginaDaComandoVocale()

                    Catch ex As Exception
                        bError = True
                    End Try
                    ' The fallback key is sent outside the Catch block. Only a failed call
                    ' triggers it, and the exception itself is discarded.
                    If bError Then
                        SendKeys.SendWait("{PGDN}")

                    End If

                ' Backward counterpart of forward paging: the method is tried first, and a
                ' simulated Page Up is used only if it throws.
                Case gsMsg_MaestroCmd_IndietroDiUnaPagina
                    Dim bError As Boolean = False
                    Try
                        IndietroDiUnaPaginaDaComandoVocale()
                    Catch ex As Exception
                        bError = True
                    End Try
                    ' Page Up is sent only after a failure. A successful
                    ' IndietroDiUnaPaginaDaComandoVocale call produces no keystroke.
                    If bError Then
                        SendKeys.SendWait("{PGUP}")


                    End If
                ' The three speed presets call the matching Set method and then speak the command
                ' text itself rather than a number, so the confirmation reads back what the user
                ' said.
                Case gsMsg_MaestroCmd_VelocitaMassima
                    Speech.SetMaxSpeed()
                    Speech.SayString(gsMsg_MaestroCmd_VelocitaMassima, 0)
                Case gsMsg_MaestroCmd_VelocitaMinima
                    Speech.SetMinSpeed()
                    Speech.SayString(gsMsg_MaestroCmd_VelocitaMinima, 0)
                ' "Normal speed" is mapped to SetMediumSpeed, and the confirmation again speaks
                ' the command text.
                Case gsMsg_MaestroCmd_VelocitaNormale
                    Speech.SetMediumSpeed()
                    Speech.SayString(gsMsg_MaestroCmd_VelocitaNormale, 0)
                ' The volume presets follow the same pattern as the speed presets: set the level,
                ' then speak back the command text.
                Case gsMsg_MaestroCmd_VolumeMinimo
                    Speech.SetMinVolume()
                    Speech.SayString(gsMsg_MaestroCmd_VolumeMinimo, 0)
                Case gsMsg_MaestroCmd_VolumeMedio
                    Speech.SetMediumVolume()
                    Speech.SayString(gsMsg_MaestroCmd_VolumeMedio, 0)
                Case gsMsg_MaestroCmd_VolumeMassimo
                    Speech.SetMaxVolume()
                    Speech.SayString(gsMsg_MaestroCmd_VolumeMassimo, 0)
                ' Start and end of document are reached by simulating Ctrl+Home and Ctrl+End in
                ' the focused window, not by moving a caret in code.
                Case gsMsg_MaestroCmd_InizioDocumento
                    SendKeys.SendWait("^{HOME}")
                Case gsMsg_MaestroCmd_FineDocumento
                    SendKeys.SendWait("^{END}")

                ' Auto reading is stopped first so the help text is not mixed with text being
                ' read.
                Case gsMsg_MaestroCmd_ComandoAiuto
                    StopAutoRead()

                    ' The help text depends on the edition flags. MAESTRO_PLUS is checked first
                    ' and wins if both are set. If neither is set, no help is spoken.
                    If MAESTRO_PLUS Then
                        Speech.SayString(gsMsg_Aiuto_Maestro_Plus, 1)
                    ElseIf MAESTRO3 Then
                        Speech.SayString(gsMsg_Aiuto_Maestro_3, 1)
                    End If
                ' Power-off is allowed only when no scan or recognition is running. Every failure
                ' in this branch is swallowed by the empty Catch.
                Case gsMsg_MaestroCmd_ComandoSpegniMaestro
                    Try

                        ' During a scan the command is refused with a spoken message instead, so
                        ' an acquisition in progress is not cut off.
                        If Not bScanningAndRecognitionInProgress Then
                            StopAutoRead()

                            ' The "please wait" message is spoken in the current language before
                            ' the system call, followed by a half-second pause and a message pump.
                            Speech.SayString(gsMsg_MaestroAttendere, 1)
                            ' The 500 ms sleep and DoEvents give the spoken notice and pending
                            ' window messages a moment to run before the operating system shutdown
                            ' starts.
                            Thread.Sleep(500)

                            Application.DoEvents()

                            ' "shutdown -s -t 00" asks Windows to power off with a zero-second
                            ' delay. The process is started and not waited on, and the method
                            ' returns right after.
                            System.Diagnostics.Process.Start("shutdown", "-s -t 00")
                            Exit Sub

                        Else
                            ' This refusal message is a fixed Italian literal and does not follow
                            ' sLinguaVoceAttuale.
                            Speech.SayString("Comando non valido durante la scansione.", 1)

                            Application.DoEvents()

                        End If
                    Catch ex As Exception

                    End Try
                    ' Both power-off outcomes leave the method here. Unlike every other branch,
                    ' this one skips the wait counter increment and the timeout check at the
                    ' bottom.
                    Exit Sub

                ' Voice-switch cases are matched on fixed literals rather than message fields.
                ' Each one tries to start a synthesizer for a language and, if it succeeds,
                ' rewrites the shared status messages in that language.
                Case "Voce Italiana"

                    Log("Voce Italiana")
                    ' Passing "IT" with an empty voice name asks for the first available Italian
                    ' voice. On failure this branch, unlike the other languages, does not try to
                    ' restore any voice.
                    If Not Speech.initFirstAvailableSpeechOnLanguage("IT", False, "") Then
                        Log("Errore attivazione Voce Italiana")
                        ' The failure notice is spoken in the language still recorded in
                        ' sLinguaVoceAttuale, which has not changed. If that value is none of the
                        ' five handled codes, nothing is spoken and only the log entry remains.
                        If sLinguaVoceAttuale.ToLower = "it" Then

                            Speech.SayString("Nessuna sintesi vocale italiana trovata nel sistema", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "en" Then

                            Speech.SayString("No italian voices found on the system", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "de" Then
                            Speech.SayString("Keine Italienisch Sprach gefunden", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "fr" Then
                            Speech.SayString("Aucun voix italien trouvé", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "es" Then
                            Speech.SayString("No he encontrado ninguna voz italiano", 1)

                        End If

                    Else

                        ' Success path: the confirmation is spoken with the newly started voice,
                        ' and then the current language code is recorded.
                        Log("Voce Italiana attivata")

                        Speech.SayString("Voce Italiana attivata", 1)
                        ' sLinguaVoceAttuale is assigned before the message block, so the block's
                        ' test picks the set of strings for the language just activated.
                        sLinguaVoceAttuale = "it"
                        ' These six shared message fields are what other parts of the editor speak
                        ' or show during scanning, conversion, empty pages and command prompts.
                        ' Setting them here relocalizes those prompts at once.
                        If sLinguaVoceAttuale.ToLower = "it" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Acquisizione in corso, attendere..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversione in corso, attendere..."
                            gsMsg_PaginaVuota = "La pagina sembra essere vuota!"
                            gsMsg_MaestroAttendere = "Prego attendere"
                            gsMsg_MaestroCmd_NonRiconosciuto = "Non riconosciuto"
                            gsMsg_MaestroCmd_DireComando = "Dire comando"
                        ElseIf sLinguaVoceAttuale.ToLower = "en" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Scanning in progress, please wait..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversion in progress, please wait..."
                            gsMsg_PaginaVuota = "The page seems to be empty"
                            gsMsg_MaestroAttendere = "Please wait"
                            gsMsg_MaestroCmd_NonRiconosciuto = "Not recognized"
                            gsMsg_MaestroCmd_DireComando = "Say command"


                        ElseIf sLinguaVoceAttuale.ToLower = "de" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Scanning, bitte warten Sie..."
                            gsMsg_ConversioneInCorsoAttendere = "Umwandlung, bitte warten Sie..."
                            gsMsg_PaginaVuota = "Die Seite angezeigt wird leer sein"
                            gsMsg_MaestroAttendere = "Bitte warten"
                            gsMsg_MaestroCmd_NonRiconosciuto = "nicht erkannt"
                            gsMsg_MaestroCmd_DireComando = "Befehl sagen"

                        ElseIf sLinguaVoceAttuale.ToLower = "fr" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Importation en cours, patienter..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversion en cours, patienter..."
                            gsMsg_PaginaVuota = "La page semble être vide!"
                            gsMsg_MaestroAttendere = "Patienter s’il vous plait."
                            gsMsg_MaestroCmd_NonRiconosciuto = "Non reconnu!"
                            gsMsg_MaestroCmd_DireComando = "Dites commande"


                        ElseIf sLinguaVoceAttuale.ToLower = "es" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Escaneando, espere por favor..."
                            gsMsg_ConversioneInCorsoAttendere = "Convirtiendo, espere por favor..."
                            gsMsg_PaginaVuota = "¡La página parece estar vacía!"
                            gsMsg_MaestroAttendere = "Esperar."
                            gsMsg_MaestroCmd_NonRiconosciuto = "¡No reconocido!"
                            gsMsg_MaestroCmd_DireComando = "Decir comando"

                        End If
                    End If
                ' English switch: it asks for any English voice. If none can be started, it
                ' reactivates an Italian voice so speech output is not left without a working
                ' synthesizer.
                Case "Voce Inglese"

                    Log("Voce Inglese")
                    ' A false return means no English voice could be initialized. The Italian
                    ' fallback call's own result is not checked.
                    If Not Speech.initFirstAvailableSpeechOnLanguage("EN", False, "") Then

                        ' The fallback runs before the failure message, so the notice is spoken by
                        ' whatever voice this call leaves active, in the wording of the unchanged
                        ' sLinguaVoceAttuale.
                        Speech.initFirstAvailableSpeechOnLanguage("IT", False, "")

                        Log("Errore attivazione Voce Inglese")
                        ' For example, if the user was in German, sLinguaVoceAttuale is still
                        ' "de", so the German wording is chosen even though an Italian voice was
                        ' just requested.
                        If sLinguaVoceAttuale.ToLower = "it" Then

                            Speech.SayString("Nessuna sintesi vocale inglese trovata nel sistema", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "en" Then

                            Speech.SayString("No english voices found on the system", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "de" Then
                            Speech.SayString("Keine Englische Sprach gefunden", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "fr" Then
                            Speech.SayString("Aucun voix anglais trouvé", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "es" Then
                            Speech.SayString("No he encontrado ninguna voz inglés", 1)

                        End If

                    Else

                        ' Success path for English: the confirmation is spoken in English and the
                        ' code "en" is stored, so the English set of messages is applied below.
                        Log("Voce Inglese attivata")

                        Speech.SayString("English voice activated", 1)
                        ' From here the messages follow the same layout as the Italian case, keyed
                        ' on the code just stored.
                        sLinguaVoceAttuale = "en"
                        If sLinguaVoceAttuale.ToLower = "it" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Acquisizione in corso, attendere..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversione in corso, attendere..."
                            gsMsg_PaginaVuota = "La pagina sembra essere vuota!"
                            gsMsg_MaestroAttendere = "Prego attendere"
                            gsMsg_MaestroCmd_NonRiconosciuto = "Non riconosciuto"
                            gsMsg_MaestroCmd_DireComando = "Dire comando"
                        ElseIf sLinguaVoceAttuale.ToLower = "en" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Scanning in progress, please wait..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversion in progress, please wait..."
                            gsMsg_PaginaVuota = "The page seems to be empty"
                            gsMsg_MaestroAttendere = "Please wait"
                            gsMsg_MaestroCmd_NonRiconosciuto = "Not recognized"
                            gsMsg_MaestroCmd_DireComando = "Say command"

                        ElseIf sLinguaVoceAttuale.ToLower = "de" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Scanning, bitte warten Sie..."
                            gsMsg_ConversioneInCorsoAttendere = "Umwandlung, bitte warten Sie..."
                            gsMsg_PaginaVuota = "Die Seite angezeigt wird leer sein"
                            gsMsg_MaestroAttendere = "Bitte warten"
                            gsMsg_MaestroCmd_NonRiconosciuto = "nicht erkannt"
                            gsMsg_MaestroCmd_DireComando = "Befehl sagen"


                        ElseIf sLinguaVoceAttuale.ToLower = "fr" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Importation en cours, patienter..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversion en cours, patienter..."
                            gsMsg_PaginaVuota = "La page semble être vide!"
                            gsMsg_MaestroAttendere = "Patienter s’il vous plait."
                            gsMsg_MaestroCmd_NonRiconosciuto = "Non reconnu!"
                            gsMsg_MaestroCmd_DireComando = "Dites commande"

                        ElseIf sLinguaVoceAttuale.ToLower = "es" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Escaneando, espere por favor..."
                            gsMsg_ConversioneInCorsoAttendere = "Convirtiendo, espere por favor..."
                            gsMsg_PaginaVuota = "¡La página parece estar vacía!"
                            gsMsg_MaestroAttendere = "Esperar."
                            gsMsg_MaestroCmd_NonRiconosciuto = "¡No reconocido!"
                            gsMsg_MaestroCmd_DireComando = "Decir comando"


                        End If
                    End If
                ' Named-voice variant of the English switch: the third argument passes the voice
                ' name "Salli" along with the "EN" language code.
                Case "Voce Salli"

                    Log("Voce Salli")
                    ' If this exact English voice cannot be started, the branch behaves like the
                    ' generic English failure, including the English error log line.
                    If Not Speech.initFirstAvailableSpeechOnLanguage("EN", False, "Salli") Then

                        ' The Italian fallback here is the same as in the generic English case, so
                        ' a missing named voice leaves an Italian voice active.
                        Speech.initFirstAvailableSpeechOnLanguage("IT", False, "")

                        Log("Errore attivazione Voce Inglese")
                        If sLinguaVoceAttuale.ToLower = "it" Then

                            Speech.SayString("Nessuna sintesi vocale inglese trovata nel sistema", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "en" Then

                            Speech.SayString("No english voices found on the system", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "de" Then
                            Speech.SayString("Keine Englische Sprach gefunden", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "fr" Then
                            Speech.SayString("Aucun voix anglais trouvé", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "es" Then
                            Speech.SayString("No he encontrado ninguna voz inglés", 1)

                        End If

                    Else

                        ' On success the log and confirmation are the generic English ones.
                        ' Nothing records which named voice was chosen, only the language code
                        ' "en".
                        Log("Voce Inglese attivata")

                        Speech.SayString("English voice activated", 1)
                        sLinguaVoceAttuale = "en"
                        If sLinguaVoceAttuale.ToLower = "it" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Acquisizione in corso, attendere..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversione in corso, attendere..."
                            gsMsg_PaginaVuota = "La pagina sembra essere vuota!"
                            gsMsg_MaestroAttendere = "Prego attendere"
                            gsMsg_MaestroCmd_NonRiconosciuto = "Non riconosciuto"
                            gsMsg_MaestroCmd_DireComando = "Dire comando"
                        ElseIf sLinguaVoceAttuale.ToLower = "en" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Scanning in progress, please wait..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversion in progress, please wait..."
                            gsMsg_PaginaVuota = "The page seems to be empty"
                            gsMsg_MaestroAttendere = "Please wait"
                            gsMsg_MaestroCmd_NonRiconosciuto = "Not recognized"
                            gsMsg_MaestroCmd_DireComando = "Say command"

                        ElseIf sLinguaVoceAttuale.ToLower = "de" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Scanning, bitte warten Sie..."
                            gsMsg_ConversioneInCorsoAttendere = "Umwandlung, bitte warten Sie..."
                            gsMsg_PaginaVuota = "Die Seite angezeigt wird leer sein"
                            gsMsg_MaestroAttendere = "Bitte warten"
                            gsMsg_MaestroCmd_NonRiconosciuto = "nicht erkannt"
                            gsMsg_MaestroCmd_DireComando = "Befehl sagen"


                        ElseIf sLinguaVoceAttuale.ToLower = "fr" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Importation en cours, patienter..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversion en cours, patienter..."
                            gsMsg_PaginaVuota = "La page semble être vide!"
                            gsMsg_MaestroAttendere = "Patienter s’il vous plait."
                            gsMsg_MaestroCmd_NonRiconosciuto = "Non reconnu!"
                            gsMsg_MaestroCmd_DireComando = "Dites commande"

                        ElseIf sLinguaVoceAttuale.ToLower = "es" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Escaneando, espere por favor..."
                            gsMsg_ConversioneInCorsoAttendere = "Convirtiendo, espere por favor..."
                            gsMsg_PaginaVuota = "¡La página parece estar vacía!"
                            gsMsg_MaestroAttendere = "Esperar."
                            gsMsg_MaestroCmd_NonRiconosciuto = "¡No reconocido!"
                            gsMsg_MaestroCmd_DireComando = "Decir comando"

                        End If
                    End If

                ' Same flow as the Salli case, with "Brian" as the requested English voice name.
                Case "Voce Brian"

                    Log("Voce Brian")
                    ' Failure falls back to Italian and reports "no English voice", even if other
                    ' English voices exist, because only this named voice was requested.
                    If Not Speech.initFirstAvailableSpeechOnLanguage("EN", False, "Brian") Then

                        Speech.initFirstAvailableSpeechOnLanguage("IT", False, "")

                        Log("Errore attivazione Voce Inglese")
                        If sLinguaVoceAttuale.ToLower = "it" Then

                            Speech.SayString("Nessuna sintesi vocale inglese trovata nel sistema", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "en" Then

                            Speech.SayString("No english voices found on the system", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "de" Then
                            Speech.SayString("Keine Englische Sprach gefunden", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "fr" Then
                            Speech.SayString("Aucun voix anglais trouvé", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "es" Then
                            Speech.SayString("No he encontrado ninguna voz inglés", 1)

                        End If

                    Else

                        Log("Voce Inglese attivata")

                        Speech.SayString("English voice activated", 1)
                        sLinguaVoceAttuale = "en"
                        If sLinguaVoceAttuale.ToLower = "it" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Acquisizione in corso, attendere..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversione in corso, attendere..."
                            gsMsg_PaginaVuota = "La pagina sembra essere vuota!"
                            gsMsg_MaestroAttendere = "Prego attendere"
                            gsMsg_MaestroCmd_NonRiconosciuto = "Non riconosciuto"
                            gsMsg_MaestroCmd_DireComando = "Dire comando"
                        ElseIf sLinguaVoceAttuale.ToLower = "en" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Scanning in progress, please wait..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversion in progress, please wait..."
                            gsMsg_PaginaVuota = "The page seems to be empty"
                            gsMsg_MaestroAttendere = "Please wait"
                            gsMsg_MaestroCmd_NonRiconosciuto = "Not recognized"
                            gsMsg_MaestroCmd_DireComando = "Say command"

                        ElseIf sLinguaVoceAttuale.ToLower = "de" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Scanning, bitte warten Sie..."
                            gsMsg_ConversioneInCorsoAttendere = "Umwandlung, bitte warten Sie..."
                            gsMsg_PaginaVuota = "Die Seite angezeigt wird leer sein"
                            gsMsg_MaestroAttendere = "Bitte warten"
                            gsMsg_MaestroCmd_NonRiconosciuto = "nicht erkannt"
                            gsMsg_MaestroCmd_DireComando = "Befehl sagen"


                        ElseIf sLinguaVoceAttuale.ToLower = "fr" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Importation en cours, patienter..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversion en cours, patienter..."
                            gsMsg_PaginaVuota = "La page semble être vide!"
                            gsMsg_MaestroAttendere = "Patienter s’il vous plait."
                            gsMsg_MaestroCmd_NonRiconosciuto = "Non reconnu!"
                            gsMsg_MaestroCmd_DireComando = "Dites commande"


                        ElseIf sLinguaVoceAttuale.ToLower = "es" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Escaneando, espere por favor..."
                            gsMsg_ConversioneInCorsoAttendere = "Convirtiendo, espere por favor..."
                            gsMsg_PaginaVuota = "¡La página parece estar vacía!"
                            gsMsg_MaestroAttendere = "Esperar."
                            gsMsg_MaestroCmd_NonRiconosciuto = "¡No reconocido!"
                            gsMsg_MaestroCmd_DireComando = "Decir comando"


                        End If
                    End If

                ' German switch: the same three steps of request, Italian fallback and localized
                ' notice, using the "DE" language code.
                Case "Voce Tedesca"

                    Log("Voce Tedesca")
                    ' A false result leads to the Italian fallback and a notice worded for the
                    ' language the user was using before the request.
                    If Not Speech.initFirstAvailableSpeechOnLanguage("DE", False, "") Then

                        ' The Italian re-initialization happens before the log entry and the
                        ' notice are produced.
                        Speech.initFirstAvailableSpeechOnLanguage("IT", False, "")


                        Log("Errore attivazione Voce Tedesca")

                        If sLinguaVoceAttuale.ToLower = "it" Then

                            Speech.SayString("Nessuna sintesi vocale tedesca trovata nel sistema", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "en" Then

                            Speech.SayString("No german voices found on the system", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "de" Then
                            Speech.SayString("Kein Deutsch Sprach gefunden", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "fr" Then
                            Speech.SayString("Aucun voix allemand trouvé", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "es" Then
                            Speech.SayString("No he encontrado ninguna voz alemán", 1)

                        End If

                    Else

                        Log("Voce Tedesca attivata")

                        ' On success the confirmation is in German and "de" is stored, so the
                        ' German message set is applied below.
                        Speech.SayString("Deutsch sprachaktivierte", 1)
                        sLinguaVoceAttuale = "de"

                        If sLinguaVoceAttuale.ToLower = "it" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Acquisizione in corso, attendere..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversione in corso, attendere..."
                            gsMsg_PaginaVuota = "La pagina sembra essere vuota!"
                            gsMsg_MaestroAttendere = "Prego attendere"
                            gsMsg_MaestroCmd_NonRiconosciuto = "Non riconosciuto"
                            gsMsg_MaestroCmd_DireComando = "Dire comando"
                        ElseIf sLinguaVoceAttuale.ToLower = "en" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Scanning in progress, please wait..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversion in progress, please wait..."
                            gsMsg_PaginaVuota = "The page seems to be empty"
                            gsMsg_MaestroAttendere = "Please wait"
                            gsMsg_MaestroCmd_NonRiconosciuto = "Not recognized"
                            gsMsg_MaestroCmd_DireComando = "Say command"

                        ElseIf sLinguaVoceAttuale.ToLower = "de" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Scanning, bitte warten Sie..."
                            gsMsg_ConversioneInCorsoAttendere = "Umwandlung, bitte warten Sie..."
                            gsMsg_PaginaVuota = "Die Seite angezeigt wird leer sein"
                            gsMsg_MaestroAttendere = "Bitte warten"
                            gsMsg_MaestroCmd_NonRiconosciuto = "nicht erkannt"
                            gsMsg_MaestroCmd_DireComando = "Befehl sagen"


                        ElseIf sLinguaVoceAttuale.ToLower = "fr" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Importation en cours, patienter..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversion en cours, patienter..."
                            gsMsg_PaginaVuota = "La page semble être vide!"
                            gsMsg_MaestroAttendere = "Patienter s’il vous plait."
                            gsMsg_MaestroCmd_NonRiconosciuto = "Non reconnu!"
                            gsMsg_MaestroCmd_DireComando = "Dites commande"


                        ElseIf sLinguaVoceAttuale.ToLower = "es" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Escaneando, espere por favor..."
                            gsMsg_ConversioneInCorsoAttendere = "Convirtiendo, espere por favor..."
                            gsMsg_PaginaVuota = "¡La página parece estar vacía!"
                            gsMsg_MaestroAttendere = "Esperar."
                            gsMsg_MaestroCmd_NonRiconosciuto = "¡No reconocido!"
                            gsMsg_MaestroCmd_DireComando = "Decir comando"


                        End If


                    End If
                ' French switch, same pattern, with "FR" as the language code and "fr" stored on
                ' success.
                Case "Voce Francese"

                    Log("Voce Francese")
                    ' On failure an Italian voice is restored and the notice uses the previous
                    ' language's wording.
                    If Not Speech.initFirstAvailableSpeechOnLanguage("FR", False, "") Then

                        Speech.initFirstAvailableSpeechOnLanguage("IT", False, "")

                        Log("Errore attivazione Voce Francese")

                        If sLinguaVoceAttuale.ToLower = "it" Then

                            Speech.SayString("Nessuna sintesi vocale francese trovata nel sistema", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "en" Then

                            Speech.SayString("No franch voices found on the system", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "de" Then
                            Speech.SayString("Kein Französisch Sprach gefunden", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "fr" Then
                            Speech.SayString("Aucun voix françaises trouvé", 1)


                        ElseIf sLinguaVoceAttuale.ToLower = "es" Then
                            Speech.SayString("No he encontrado ninguna voz francés", 1)


                        End If

                    Else

                        ' The success log is written before the French confirmation is spoken and
                        ' before the language code changes.
                        Log("Voce Francese attivata")
                        Speech.SayString("Voix française activé", 1)
                        sLinguaVoceAttuale = "fr"
                        If sLinguaVoceAttuale.ToLower = "it" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Acquisizione in corso, attendere..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversione in corso, attendere..."
                            gsMsg_PaginaVuota = "La pagina sembra essere vuota!"
                            gsMsg_MaestroAttendere = "Prego attendere"
                            gsMsg_MaestroCmd_NonRiconosciuto = "Non riconosciuto"
                            gsMsg_MaestroCmd_DireComando = "Dire comando"
                        ElseIf sLinguaVoceAttuale.ToLower = "en" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Scanning in progress, please wait..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversion in progress, please wait..."
                            gsMsg_PaginaVuota = "The page seems to be empty"
                            gsMsg_MaestroAttendere = "Please wait"
                            gsMsg_MaestroCmd_NonRiconosciuto = "Not recognized"
                            gsMsg_MaestroCmd_DireComando = "Say command"


                        ElseIf sLinguaVoceAttuale.ToLower = "de" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Scanning, bitte warten Sie..."
                            gsMsg_ConversioneInCorsoAttendere = "Umwandlung, bitte warten Sie..."
                            gsMsg_PaginaVuota = "Die Seite angezeigt wird leer sein"
                            gsMsg_MaestroAttendere = "Bitte warten"
                            gsMsg_MaestroCmd_NonRiconosciuto = "nicht erkannt"
                            gsMsg_MaestroCmd_DireComando = "Befehl sagen"

                        ElseIf sLinguaVoceAttuale.ToLower = "fr" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Importation en cours, patienter..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversion en cours, patienter..."
                            gsMsg_PaginaVuota = "La page semble être vide!"
                            gsMsg_MaestroAttendere = "Patienter s’il vous plait."
                            gsMsg_MaestroCmd_NonRiconosciuto = "Non reconnu!"
                            gsMsg_MaestroCmd_DireComando = "Dites commande"


                        ElseIf sLinguaVoceAttuale.ToLower = "es" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Escaneando, espere por favor..."
                            gsMsg_ConversioneInCorsoAttendere = "Convirtiendo, espere por favor..."
                            gsMsg_PaginaVuota = "¡La página parece estar vacía!"
                            gsMsg_MaestroAttendere = "Esperar."
                            gsMsg_MaestroCmd_NonRiconosciuto = "¡No reconocido!"
                            gsMsg_MaestroCmd_DireComando = "Decir comando"


                        End If

                    End If


                ' Spanish switch, same pattern, with "ES" as the language code and "es" stored on
                ' success.
                Case "Voce Spagnola"
                    Log("Voce Spagnola")
                    ' On failure an Italian voice is restored and a "no Spanish voice" notice is
                    ' spoken in the previous language.
                    If Not Speech.initFirstAvailableSpeechOnLanguage("ES", False, "") Then

                        Speech.initFirstAvailableSpeechOnLanguage("IT", False, "")


                        Log("Errore attivazione Voce Spagnola")
                        If sLinguaVoceAttuale.ToLower = "it" Then

                            Speech.SayString("Nessuna sintesi vocale spagnola trovata nel sistema", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "en" Then

                            Speech.SayString("No spanish voices found on the system", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "de" Then
                            Speech.SayString("Kein Spanisch Sprach gefunden", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "fr" Then
                            Speech.SayString("Aucun voix espagnol trouvé", 1)

                        ElseIf sLinguaVoceAttuale.ToLower = "es" Then

                            Speech.SayString("No he encontrado ninguna voz española", 1)

                        End If

                    Else

                        Log("Voce Spagnola attivata")

                        ' Confirmation in Spanish, then "es" is recorded, so the Spanish message
                        ' set below is the one applied.
                        Speech.SayString("Voz española activado", 1)
                        sLinguaVoceAttuale = "es"
                        If sLinguaVoceAttuale.ToLower = "it" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Acquisizione in corso, attendere..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversione in corso, attendere..."
                            gsMsg_PaginaVuota = "La pagina sembra essere vuota!"
                            gsMsg_MaestroAttendere = "Prego attendere"
                            gsMsg_MaestroCmd_NonRiconosciuto = "Non riconosciuto"
                            gsMsg_MaestroCmd_DireComando = "Dire comando"
                        ElseIf sLinguaVoceAttuale.ToLower = "en" Then

                            gsMsg_AcquisizioneInCorsoAttendere = "Scanning in progress, please wait..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversion in progress, please wait..."
                            gsMsg_PaginaVuota = "The page seems to be empty"
                            gsMsg_MaestroAttendere = "Please wait"
                            gsMsg_MaestroCmd_NonRiconosciuto = "Not recognized"
                            gsMsg_MaestroCmd_DireComando = "Say command"

                        ElseIf sLinguaVoceAttuale.ToLower = "de" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Scanning, bitte warten Sie..."
                            gsMsg_ConversioneInCorsoAttendere = "Umwandlung, bitte warten Sie..."
                            gsMsg_PaginaVuota = "Die Seite angezeigt wird leer sein"
                            gsMsg_MaestroAttendere = "Bitte warten"
                            gsMsg_MaestroCmd_NonRiconosciuto = "nicht erkannt"
                            gsMsg_MaestroCmd_DireComando = "Befehl sagen"


                        ElseIf sLinguaVoceAttuale.ToLower = "fr" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Importation en cours, patienter..."
                            gsMsg_ConversioneInCorsoAttendere = "Conversion en cours, patienter..."
                            gsMsg_PaginaVuota = "La page semble être vide!"
                            gsMsg_MaestroAttendere = "Patienter s’il vous plait."
                            gsMsg_MaestroCmd_NonRiconosciuto = "Non reconnu!"
                            gsMsg_MaestroCmd_DireComando = "Dites commande"


                        ElseIf sLinguaVoceAttuale.ToLower = "es" Then
                            gsMsg_AcquisizioneInCorsoAttendere = "Escaneando, espere por favor..."
                            gsMsg_ConversioneInCorsoAttendere = "Convirtiendo, espere por favor..."
                            gsMsg_PaginaVuota = "¡La página parece estar vacía!"
                            gsMsg_MaestroAttendere = "Esperar."
                            gsMsg_MaestroCmd_NonRiconosciuto = "¡No reconocido!"
                            gsMsg_MaestroCmd_DireComando = "Decir comando"


                        End If

                    End If
            End Select


        End If

        ' The wait counter advances on every tick that reaches this point, including the tick that
        ' just dispatched a command. It is not reset in this method, so whatever starts a new
        ' recognition has to start it from a suitable value.
        tempoTrascorsoDaInizioRiconoscimentoVocale += 1

        ' The timeout applies only while no command text has arrived. For example, with a limit of
        ' 5, ticks one to four just count, and the fifth empty tick reaches 5, so the wait ends.
        ' The comparison uses >=, so a counter already past the limit also ends the wait on the
        ' next empty tick.
        If gsComandoRiconoscimentoVocale = "" AndAlso tempoTrascorsoDaInizioRiconoscimentoVocale >= TEMPO_DI_ATTESA_COMANDO_VOCALE Then
            ' The recognition flag is cleared and the timer stopped exactly as on the command
            ' path, so both ways out of the wait leave the same state.
            bRecognitionInProgress = False
            With timer1
                .Stop()
                .Enabled = False
            End With
            ' The "not recognized" message is read from the shared field, so it uses the language
            ' set by the most recent successful voice switch.
            Speech.SayString(gsMsg_MaestroCmd_NonRiconosciuto, 1)
        End If
    End Sub



End Class
