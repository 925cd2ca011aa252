' Drives the program's text-to-speech through the SAPI COM library. It picks a voice that matches
' the current language, speaks strings and single characters, adjusts volume and rate, lets the
' user choose voice, volume, rate and echo options through dialogs, and renders text to a wave
' file. Live speech goes through the shared voice object sintesi, and the chosen voice name,
' volume and rate are cached in nomeSintesi, volumeSintesi and velocitaSintesi so they can be
' restored or copied. Every speaking and setting method acts only when USEDOTNETSPEECH is False,
' useSpeech is True and sintesi exists, so one of the init or select functions must run first.
' Wave output uses a second voice, sintesiWave, which copies the cached settings once and then
' writes to a file stream.
Imports SpeechLib
Imports System.IO
Module Speech

   ''' <summary>
   ''' Speed limits for the synthesis, enforced by the rate methods and SelectSpeechRate.
   ''' </summary>
   Public Const MIN_VEL_SINTESI As Integer = -8
   Public Const MAX_VEL_SINTESI As Integer = 8
#Region "Private"
    ''' <summary>
    ''' Length of the text last sent to the wave writer; it is set in CreaWaveDaTesto just before
    ''' speaking and read by the EndStream handler.
    ''' </summary>
    Private lenTesto As Integer = 0

    ''' <summary>
    ''' Target path for wave output, stored by Text2WaveFile and consumed by CreaWaveDaTesto, so the
    ''' two must be called in that order.
    ''' </summary>
    Private sWaveFileName As String
    Private sTesto As String
    ''' <summary>
    ''' Voice used only for wave output. Keeping it apart from sintesi means that redirecting its
    ''' AudioOutputStream to a file does not silence live speech. It is declared WithEvents so its
    ''' EndStream event can be handled below.
    ''' </summary>
    Private WithEvents sintesiWave As New SpVoice
    ''' <summary>
    ''' Set by InitWaveCreator or CreaWaveDaTesto on failure, and checked by Text2WaveFile after
    ''' each of those steps.
    ''' </summary>
    Private WaveError As Boolean = False
    ''' <summary>
    ''' Set once a file has been fully written; nothing in this module clears it again.
    ''' </summary>
    Private creazioneWaveCompletata As Boolean = False

    Private Sub sintesiWave_EndStream(ByVal StreamNumber As Long, ByVal StreamPosition As Object) Handles sintesiWave.EndStream
        Dim lunghezza As Integer = lenTesto
    End Sub

#End Region
#Region "Public"
    Public stringa As String = ""

   ''' <summary>
   ''' Looks for a voice whose description equals nome exactly and whose Language attribute appears
   ''' in the list for gsLanguageName. On success it enables speech, caches the name, echo flags,
   ''' volume and rate, and applies volume and rate to the voice. If several voices qualify, the
   ''' last one wins, because each match overwrites iVoceTrovata. An empty nome returns False
   ''' without touching sintesi. An empty voice list, no match, a language name outside the six
   ''' cases, or any exception sets sintesi to Nothing and returns False.
   ''' </summary>
   Public Function initSpeech(ByVal nome As String, ByVal vol As Integer, ByVal vel As Integer, ByVal bEchoChar As Boolean, ByVal bEchoWord As Boolean) As Boolean
      ' Inizializza la sintesi vocale indicata, se disponibile per il corrente linguaggio.
      If nome <> "" Then
         Try

            ' Creates the shared voice only when none exists yet; an existing instance is reused.
            If sintesi Is Nothing Then
                sintesi = New SpVoice()
            End If


            Dim vc As ISpeechObjectTokens = sintesi.GetVoices()
            Dim iVoceTrovata As Integer = -1

            If vc.Count > 0 Then
               For i As Integer = 0 To vc.Count - 1
                  Dim name As String = vc.Item(i).GetDescription()
                  ' The attribute is upper-cased before the lookup, so the gsLanguages lists must
                  ' hold upper-case entries to match.
                  Dim nomeLin As String = vc.Item(i).GetAttribute("Language").ToUpper
                  ' Each branch runs the same name test against a different language list; any
                  ' other gsLanguageName leaves iVoceTrovata at -1.
                  Select Case gsLanguageName
                     Case "IT"
                        If Enumerable.Contains(gsLanguagesIT, nomeLin) Then
                           If name = nome Then
                              iVoceTrovata = i
                           End If
                        End If
                     Case "EN"
                        If Enumerable.Contains(gsLanguagesEN, nomeLin) Then
                           If name = nome Then
                              iVoceTrovata = i
                           End If
                        End If
                     Case "HR"
                        If Enumerable.Contains(gsLanguagesHR, nomeLin) Then
                           If name = nome Then
                              iVoceTrovata = i
                           End If
                        End If
                     Case "ES"
                        If Enumerable.Contains(gsLanguagesES, nomeLin) Then
                           If name = nome Then
                              iVoceTrovata = i
                           End If
                        End If
                     Case "FR"
                        If Enumerable.Contains(gsLanguagesFR, nomeLin) Then
                           If name = nome Then
                              iVoceTrovata = i
                           End If
                        End If
                     Case "AL"
                        If Enumerable.Contains(gsLanguagesAL, nomeLin) Then
                           If name = nome Then
                              iVoceTrovata = i
                           End If
                        End If

                  End Select
               Next
            Else

               sintesi = Nothing
               Return False

            End If


            If iVoceTrovata <> -1 Then
               useSpeech = True
               ' The token is fetched again by index from a fresh GetVoices call, which relies on
               ' the voices coming back in the same order as in the loop above.
               sintesi.Voice = sintesi.GetVoices().Item(iVoceTrovata)
               nomeSintesi = sintesi.GetVoices().Item(iVoceTrovata).GetDescription.ToString
               echoCarattere = bEchoChar
               echoParola = bEchoWord
               ' The requested volume and rate are cached as well as applied, so later dialogs and
               ' InitWaveCreator start from these values.
               volumeSintesi = vol
               velocitaSintesi = vel
               sintesi.Volume = vol
               sintesi.Rate = vel
               Return True
            Else
               sintesi = Nothing
               Return False
            End If

         Catch ex As Exception
            sintesi = Nothing
            Return False
         End Try
      Else
         Return False
      End If
   End Function


   ''' <summary>
   ''' Both modes first replace underscores with spaces and then purge whatever is being spoken
   ''' before queuing the new text. Mode 1 returns at once, and a one-character string is handed to
   ''' SayCar so it is spelled out; for example "_" becomes " " and is announced with the space
   ''' message. Mode 0 also speaks asynchronously, but then pumps the message loop until the voice
   ''' finishes, so the caller waits while the window keeps repainting. Any other typeSpeech value
   ''' says nothing. All errors are swallowed.
   ''' </summary>
   Public Sub SayString(ByVal s As String, Optional ByVal typeSpeech As Integer = 1)
      ' typeSpeech: 0 = sincrono 1 = asincrono
      Try

         s = s.Replace("_", " ")
         If Not USEDOTNETSPEECH Then
            If useSpeech Then
               If typeSpeech = 1 Then
                  If sintesi IsNot Nothing Then
                     Try
                        If s.Length = 1 Then
                           SayCar(s.ToString)
                        Else
                           ' Speaking an empty string with the purge flag cancels current and
                           ' queued speech, so the new text starts at once instead of waiting its
                           ' turn.
                           sintesi.Speak("", SpeechLib.SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak)
                           sintesi.Speak(s.ToString, SpeechLib.SpeechVoiceSpeakFlags.SVSFlagsAsync)
                        End If
                     Catch ex As Exception

                     End Try
                  End If


               ElseIf typeSpeech = 0 Then
                  If sintesi IsNot Nothing Then
                     Try
                        sintesi.Speak("", SpeechLib.SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak)
                        sintesi.Speak(s.ToString, SpeechLib.SpeechVoiceSpeakFlags.SVSFlagsAsync)
                        ' WaitUntilDone(1) waits at most one millisecond and returns False while
                        ' speech is still running. DoEvents between polls keeps the UI responsive,
                        ' which also lets user events run re-entrantly during this loop.
                        Do
                           Application.DoEvents()
                        Loop While sintesi.WaitUntilDone(1) = False

                     Catch ex As Exception

                     End Try
                  End If
               End If
            End If
         End If
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Uses the same empty-string purge as SayString to cut off current and queued speech; it has no
   ''' effect unless speech is active.
   ''' </summary>
   Public Sub StopSpeech()
      ' Arresta la pronuncia della corrente sintesi vocale.
      Try
         If Not USEDOTNETSPEECH Then
            If useSpeech Then
               If sintesi IsNot Nothing Then
                  sintesi.Speak("", SpeechLib.SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak)
               End If
            End If
         End If
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Writes vol straight to the voice, whose volume scale runs from 0 to 100, and passes it
   ''' through unchanged. The cache is written after the voice, so if the voice rejects the value
   ''' the cached volume keeps its old value.
   ''' </summary>
   Public Sub SetVolume(ByVal vol As Integer)
      ' Imposta il volume di uscita.
      Try
         If Not USEDOTNETSPEECH Then
            If useSpeech Then
               If sintesi IsNot Nothing Then

                  sintesi.Volume = vol
                  volumeSintesi = vol
               End If
            End If
         End If
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Raises the volume by one step up to the 100 ceiling. The cached volume is incremented
   ''' alongside rather than read back, so it equals the voice's volume only if the two matched
   ''' beforehand.
   ''' </summary>
   Public Sub AlzaVolumeSintesi()
      Try
         If Not USEDOTNETSPEECH Then
            If useSpeech Then
               If sintesi IsNot Nothing Then
                  If sintesi.Volume < 100 Then
                     sintesi.Volume += 1
                     volumeSintesi += 1
                  End If

               End If
            End If
         End If
      Catch ex As Exception

      End Try
   End Sub
   ''' <summary>
   ''' Lowers the volume by one step but stops at 10. From 11 it goes to 10; at 10 or below, for
   ''' instance after SetMinVolume's 5, it does nothing.
   ''' </summary>
   Public Sub AbbassaVolumeSintesi()
      Try
         If Not USEDOTNETSPEECH Then
            If useSpeech Then
               If sintesi IsNot Nothing Then
                  If sintesi.Volume > 10 Then
                     sintesi.Volume -= 1
                     volumeSintesi -= 1
                  End If
               End If
            End If
         End If
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Delegates to SetVolume, so like the other presets it does nothing while speech is inactive.
   ''' </summary>
   Public Sub SetMaxVolume()
      ' Imposta il volume di uscita al massimo.
      Try
         SetVolume(100)
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Uses 5, which is below the floor of 10 kept both by AbbassaVolumeSintesi and by the
   ''' SelectSpeechVolume dialog.
   ''' </summary>
   Public Sub SetMinVolume()
      ' Imposta il volume di uscita al minimo.
      Try
         SetVolume(5)
      Catch ex As Exception

      End Try
   End Sub

   Public Sub SetMediumVolume()
      ' Imposta il volume dell'uscita di un valore intermedio tra il minimo e il massimo .
      Try
         SetVolume(50)
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Returns the cached rate rather than querying the voice, so it still answers with the last
   ''' stored value when sintesi is Nothing.
   ''' </summary>
   Public Function GetSpeechSpeed() As Integer
      ' Restituisce la velocita' corrente della sintesi vocale.
      Return velocitaSintesi
   End Function

   ''' <summary>
   ''' Caches the rate read back from the voice instead of speed, so the stored value is whatever
   ''' the voice reports after the assignment.
   ''' </summary>
   Public Sub SetSpeechSpeed(ByVal speed As Integer)
      ' Imposta la velocita' della sintesi vocale.
      Try
         If Not USEDOTNETSPEECH Then
            If useSpeech Then
               If sintesi IsNot Nothing Then
                  sintesi.Rate = speed
                  velocitaSintesi = sintesi.Rate
               End If
            End If
         End If
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Steps the rate up by one while it is below MAX_VEL_SINTESI. From 7 it goes to 8; at 8,
   ''' further calls change nothing.
   ''' </summary>
   Public Sub AlzaVelocitaSintesi()
      Try
         If Not USEDOTNETSPEECH Then
            If useSpeech Then
               If sintesi IsNot Nothing Then
                  If sintesi.Rate < MAX_VEL_SINTESI Then
                     sintesi.Rate += 1
                     velocitaSintesi = sintesi.Rate
                  End If
               End If
            End If
         End If
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Mirror of AlzaVelocitaSintesi: from -7 it goes to -8, and then there is no further change.
   ''' </summary>
   Public Sub AbbassaVelocitaSintesi()
      Try
         If Not USEDOTNETSPEECH Then
            If useSpeech Then
               If sintesi IsNot Nothing Then
                  If sintesi.Rate > MIN_VEL_SINTESI Then
                     sintesi.Rate -= 1
                     velocitaSintesi = sintesi.Rate
                  End If
               End If
            End If
         End If
      Catch ex As Exception

      End Try
   End Sub


   Public Sub SetMinSpeed()
      ' Imposta la velocita' della sintesi vocale al minimo.
      Try
         If Not USEDOTNETSPEECH Then
            If useSpeech Then
               If sintesi IsNot Nothing Then
                  sintesi.Rate = MIN_VEL_SINTESI
                  velocitaSintesi = MIN_VEL_SINTESI
               End If
            End If
         End If
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Zero is SAPI's normal speaking rate and lies midway between the two limits.
   ''' </summary>
   Public Sub SetMediumSpeed()
      ' Imposta la velocita' della sintesi vocale ad un valore intermedio tra il minimo e il massimo.
      Try
         If Not USEDOTNETSPEECH Then
            If useSpeech Then
               If sintesi IsNot Nothing Then
                  sintesi.Rate = 0
                  velocitaSintesi = 0
               End If
            End If
         End If
      Catch ex As Exception

      End Try
   End Sub

   Public Sub SetMaxSpeed()
      ' Imposta la velocita' della sintesi vocale al massimo.
      Try
         If Not USEDOTNETSPEECH Then
            If useSpeech Then
               If sintesi IsNot Nothing Then
                  sintesi.Rate = MAX_VEL_SINTESI
                  velocitaSintesi = MAX_VEL_SINTESI
               End If
            End If
         End If
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Chooses how to voice one character by testing categories in order. Plain lowercase letters,
   ''' digits, a fixed set of accented lowercase letters and two symbols are spoken as they are.
   ''' Uppercase letters and the matching accented capitals get gsMsg_SpazioMaiuscola appended. A
   ''' space speaks gsMsg_Spazio. Punctuation, symbols, other accented letters and anything left
   ''' over are spelled through CharToSpell. Because the first two tests run before IsAccentata and
   ''' IsAccentataMaiuscola, the characters they list never reach those helpers.
   ''' </summary>
   Public Sub SayCar(ByVal c As Char)
      ' Pronuncia il carattere specificato.
      Try

         If Not USEDOTNETSPEECH Then
            If useSpeech Then
               If sintesi IsNot Nothing Then
                  ' The first two branches pass purge and async together in one Speak call, while
                  ' the later branches purge with a separate empty Speak; both forms cancel
                  ' earlier speech before the character is heard.
                  If (c >= "a" And c <= "z") Or (c >= "0" And c <= "9") Or (c = "č" Or c = "ž" Or c = "ć" Or c = "š" Or c = "đ") Or (c = "á" Or c = "í" Or c = "ó" Or c = "ú" Or c = "ñ") Or (c = "ä" Or c = "ë" Or c = "ï" Or c = "ö" Or c = "ü" Or c = "ÿ") Or (c = "~" Or c = "·") Then
                     Try
                           sintesi.Speak(c.ToString, SpeechLib.SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak Or SpeechLib.SpeechVoiceSpeakFlags.SVSFlagsAsync)
                     Catch ex As Exception

                     End Try
                  ElseIf (c >= "A" And c <= "Z") Or (c = "Č" Or c = "Ž" Or c = "Ć" Or c = "Š" Or c = "Đ") Or (c = "Á" Or c = "Í" Or c = "Ó" Or c = "Ú" Or c = "Ñ") Or (c = "Ä" Or c = "Ë" Or c = "Ï" Or c = "Ö" Or c = "Ü" Or c = "Ÿ") Then
                     Dim s As String
                     Try
                        ' For example, 'B' is spoken as the letter followed by the capital-letter
                        ' message text.
                        s = c & gsMsg_SpazioMaiuscola
                           sintesi.Speak(s.ToString, SpeechLib.SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak Or SpeechLib.SpeechVoiceSpeakFlags.SVSFlagsAsync)
                     Catch ex As Exception

                     End Try
                  ElseIf c = " " Then
                     Try
                        sintesi.Speak("", SpeechLib.SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak)
                        sintesi.Speak(gsMsg_Spazio.ToString, SpeechLib.SpeechVoiceSpeakFlags.SVSFlagsAsync)
                     Catch ex As Exception

                     End Try
                  ElseIf IsPunteggiatura(c) Or IsSimbolo(c) Then
                     Dim s As String = ""
                     Dim lung As Integer
                     ' CharToSpell is given s and lung to fill; only the text in s is spoken, and
                     ' lung is not used here.
                     CharToSpell(c, s, lung)
                     Try
                           sintesi.Speak("", SpeechLib.SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak)
                           sintesi.Speak(s.ToString, SpeechLib.SpeechVoiceSpeakFlags.SVSFlagsAsync)
                     Catch ex As Exception

                     End Try
                  ElseIf IsAccentata(c) Then
                     Dim s As String = ""
                     Dim lung As Integer
                     CharToSpell(c, s, lung)
                     Try
                           sintesi.Speak("", SpeechLib.SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak)
                           sintesi.Speak(s.ToString, SpeechLib.SpeechVoiceSpeakFlags.SVSFlagsAsync)
                     Catch ex As Exception

                     End Try
                  ElseIf IsAccentataMaiuscola(c) Then
                     Dim s As String = ""
                     Dim lung As Integer
                     ' The capital is lowered first so CharToSpell works on the lowercase form.
                     ' The capital marker is then appended, matching how plain capitals are
                     ' announced.
                     CharToSpell(Char.ToLower(c), s, lung)
                     Dim strOutput As String = s & gsMsg_SpazioMaiuscola
                     Try
                           sintesi.Speak("", SpeechLib.SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak)
                           sintesi.Speak(strOutput.ToString, SpeechLib.SpeechVoiceSpeakFlags.SVSFlagsAsync)
                     Catch ex As Exception

                     End Try
                  Else
                     ' Fallback for any character the earlier tests did not claim; it is also
                     ' spelled through CharToSpell.
                     Dim s As String = ""
                     Dim lung As Integer
                     CharToSpell(c, s, lung)
                     Try
                        sintesi.Speak("", SpeechLib.SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak)
                        sintesi.Speak(s.ToString, SpeechLib.SpeechVoiceSpeakFlags.SVSFlagsAsync)
                     Catch ex As Exception

                     End Try
                  End If
               End If
            End If
         End If
      Catch ex As Exception

      End Try
   End Sub


#Region "TEXT2WAVE"

   ''' <summary>
   ''' Guards InitWaveCreator so the wave voice is configured only once; later changes to the chosen
   ''' voice, volume or rate are not copied to it.
   ''' </summary>
   Private SpeechCreated As Boolean = False
   ''' <summary>
   ''' Stores the arguments in module fields, clears WaveError, and then runs InitWaveCreator and
   ''' CreaWaveDaTesto in that order. It returns False as soon as either one flags an error. Writing
   ''' the file blocks until synthesis ends.
   ''' </summary>
   Public Function Text2WaveFile(ByVal s As String, ByVal sfn As String) As Boolean
      ' Crea un file wave dalla sintesi vocale.

      sTesto = s
      sWaveFileName = sfn


      WaveError = False
      InitWaveCreator()
      If WaveError = True Then
         Return False
      End If
      CreaWaveDaTesto()
      If WaveError = True Then
         Return False
      Else
         Return True
      End If
   End Function

   ''' <summary>
   ''' Copies the cached voice name, volume and rate onto sintesiWave the first time it succeeds. If
   ''' several voices share the name, the last one is used; if none matches, the voice object's
   ''' default voice stays in place. An empty voice list or an exception sets WaveError and leaves
   ''' SpeechCreated False, so the next call tries again.
   ''' </summary>
   Public Sub InitWaveCreator()
      ' Inizializza le risorse per la crazione dei wave.
      If SpeechCreated = False Then
         Try
            ' Selezione del linguaggio
            Dim sLang As String = Convert.ToString(giLanguageID, 16)
            Dim sVendor As String = "Language=" & sLang


            Dim vc As ISpeechObjectTokens = sintesiWave.GetVoices()
            If vc.Count > 0 Then
               For i As Integer = 0 To vc.Count - 1
                  Dim name As String = vc.Item(i).GetDescription()
                  If name = nomeSintesi Then
                     sintesiWave.Voice = vc.Item(i)
                  End If
               Next
               sintesiWave.Volume = volumeSintesi
               sintesiWave.Rate = velocitaSintesi
               SpeechCreated = True
            Else
               WaveError = True
               Return
            End If
         Catch ex As Exception
            WaveError = True
            Return
         End Try
         ' Reached only when setup succeeded within this call.
         WaveError = False
      End If
   End Sub

   ''' <summary>
   ''' Opens a new file stream for writing, points sintesiWave's output at it, queues the text, and
   ''' waits with no time limit before closing the file, so the call returns only once the wave is
   ''' complete. On failure it shows the exception message in a dialog, closes the stream and sets
   ''' WaveError.
   ''' </summary>
   Public Sub CreaWaveDaTesto()
      ' Crea il file wave in output a partire da una stringa della corrente sintesi vocale.


      Dim stream As SpeechLib.SpFileStream = Nothing
      Try

         stream = New SpeechLib.SpFileStream

         stream.Open(sWaveFileName, SpeechStreamFileMode.SSFMCreateForWrite, False)

         sintesiWave.AudioOutputStream = stream
         ' Recorded before Speak so that the EndStream handler sees the length of this text.
         lenTesto = sTesto.Length

         sintesiWave.Speak(sTesto, SpeechVoiceSpeakFlags.SVSFlagsAsync)

         ' -1 means wait indefinitely; without this wait, the stream would be closed while audio
         ' is still being written to it.
         sintesiWave.WaitUntilDone(-1)

         stream.Close()
         creazioneWaveCompletata = True

         WaveError = False
      Catch ex As Exception
         ex.Data.ToString()
         Dim msg As New Messaggio
         msg.sLabel = gsMsg_ErroreCreazioneFileAudio & " " & ex.Message
         msg.ShowDialog()
         stream.Close()

         WaveError = True
         Return
      End Try
   End Sub

#End Region
   ''' <summary>
   ''' Counts the installed voices whose language matches gsLanguageName. With none, it tells the
   ''' user, offers a synthesizer download followed by a restart, and turns speech off. Otherwise
   ''' the list dialog shows every installed voice, not only those of the current language, with the
   ''' current voice preselected. Cancelling restores the previous voice, volume and rate;
   ''' confirming switches to the picked index and stores its name. Any exception shows an error,
   ''' sets speechError and clears sintesi.
   ''' </summary>
   Public Function SelectSpeech() As Boolean

		' Visualizza l'elenco delle sintesi vocali disponibili per il linguaggio corrente.

		Dim tmpSintesi As String = nomeSintesi
		' The current name, rate and volume are kept here so that a cancelled dialog can put them
		' back.
		Dim tmpVelocitaSintesi As Integer = velocitaSintesi
		Dim tmpVolumeSintesi As Integer = volumeSintesi

      Dim msg As New SelezionaSintesiInLista
      Dim vs As SpVoice = sintesi

      Try

         ' A missing voice object is created so the installed voices can be listed even before any
         ' initialization.
         If sintesi Is Nothing Then
            sintesi = New SpVoice()
         End If
         Dim sLang As String = Convert.ToString(giLanguageID, 16)
         Dim sVendor As String = "Language=" & sLang


         Dim st As ISpeechObjectTokens = sintesi.GetVoices
         Dim numeroSpeech As Integer = 0
         For i As Integer = 0 To st.Count - 1
            Dim nomeLin As String = st.Item(i).GetAttribute("Language").ToUpper
            Select Case gsLanguageName
               Case "IT"
                  If Enumerable.Contains(gsLanguagesIT, nomeLin) Then
                     numeroSpeech += 1
                  End If
               Case "EN"
                  If Enumerable.Contains(gsLanguagesEN, nomeLin) Then
                     numeroSpeech += 1
                  End If
               Case "HR"
                  If Enumerable.Contains(gsLanguagesHR, nomeLin) Then
                     numeroSpeech += 1
                  End If
               Case "ES"
                  If Enumerable.Contains(gsLanguagesES, nomeLin) Then
                     numeroSpeech += 1
                  End If
               Case "FR"
                  If Enumerable.Contains(gsLanguagesFR, nomeLin) Then
                     numeroSpeech += 1
                  End If
               Case "AL"
                  If Enumerable.Contains(gsLanguagesAL, nomeLin) Then
                     numeroSpeech += 1
                  End If
            End Select
         Next

         ' If the user accepts, the download dialog is shown and the application is restarted. In
         ' the lines that follow, echo and speech are disabled and sintesi is released.
         If numeroSpeech = 0 Then
            Dim msg2 As New Messaggio()
            msg2.sLabel = gsMsg_NoSintesi
            msg2.ShowDialog()
            Dim sn As New SiNo()
            sn.sLabel = gsMsg_ScaricareInstEspeak
            sn.escape = False
            sn.ShowDialog()
            If sn.sResult = gsMsg_Si Then
               Dim esp As New EspeakDownload()
               esp.ShowDialog()
               Application.Restart()
            End If
            echoCarattere = False
            speechError = False
            useSpeech = False
            sintesi = Nothing
            Return False
         Else
            msg.sLabel = gsMsg_SelSintesi
            If st.Count > 0 Then

               Dim indiceSelezionato As Integer = -1
               ' ReDim Preserve grows msg.stringhe by one slot per voice, so with three voices it
               ' ends with indices 0 to 2 in enumeration order. This keeps the dialog's iResult
               ' usable as a direct GetVoices index.
               For i As Integer = 0 To st.Count - 1
                  ' The preselected entry is the last voice whose description equals the cached
                  ' name; with no match, the index stays -1.
                  If st.Item(i).GetDescription = nomeSintesi Then
                     indiceSelezionato = i
                  End If

                  ReDim Preserve msg.stringhe(i)
                  msg.stringhe(i) = st.Item(i).GetDescription
               Next
               msg.iElemToSelect = indiceSelezionato
               msg.ShowDialog()

               ' useSpeech is set True before SetVolume and SetSpeechSpeed run, because both do
               ' nothing while it is False.
               If msg.escape Then
                  ' Torniamo alla voce vecchia e alla sua velocita' e volume
                  speechError = False
                  useSpeech = True
                  nomeSintesi = tmpSintesi
                  If indiceSelezionato <> -1 Then sintesi.Voice = sintesi.GetVoices().Item(indiceSelezionato)
                  SetVolume(tmpVolumeSintesi)
                  SetSpeechSpeed(tmpVelocitaSintesi)
                  Return False
               End If

               Dim iScelto As Integer = msg.iResult
               ' Only the voice changes in this branch; volume and rate are not reapplied here.
               sintesi.Voice = sintesi.GetVoices().Item(iScelto)
               Dim sScelto As String = msg.sResult
               speechError = False
               useSpeech = True
               nomeSintesi = sScelto
               Return True
            Else
               Return False
            End If
         End If
      Catch ex As Exception
         Dim msg2 As New Messaggio
         msg2.sLabel = gsMsg_ErroreInitSintesi
         msg2.ShowDialog()
         speechError = True
         useSpeech = False
         If (sintesi IsNot Nothing) Then
            sintesi = Nothing
         End If
         Return False
      End Try
   End Function

   ''' <summary>
   ''' Asks for a number between 10 and 100, prefilled with the cached volume; Cancel returns False
   ''' with nothing changed. The result goes through SetVolume and is also written to volumeSintesi
   ''' directly, so the cached volume updates even when speech is inactive and SetVolume skips the
   ''' voice. A value that CInt cannot convert lands in the catch, which shows the volume error
   ''' message.
   ''' </summary>
   Public Function SelectSpeechVolume() As Boolean
      ' Permette di selezionare il volume della corrente sintesi vocale.
      Try
      Dim radio As New WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa(gsMsg_VolumeDa & "10" & gsMsg_SpazioASpazio & "100: ", CStr(volumeSintesi), WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Numeri)
      radio.MinValue = 10
   radio.MaxValue = 100
      radio.Text = gsMsg_VolumeDa & "10" & gsMsg_SpazioASpazio & "100: "
      radio.ShowDialog()
      If radio.DialogResult = Windows.Forms.DialogResult.Cancel Then
         Return False
      End If

        Dim iScelto As Integer = CInt(radio.Value)
        SetVolume(iScelto)
        volumeSintesi = iScelto
        Return True
    Catch ex As Exception
        Dim msg2 As New Messaggio
        msg2.sLabel = gsMsg_ErroreVolume
        msg2.ShowDialog()
        Return False
    End Try
    End Function

   ''' <summary>
   ''' Same flow as SelectSpeechVolume but for the rate, bounded by MIN_VEL_SINTESI and
   ''' MAX_VEL_SINTESI. The prompt spells the limits -8 and 8 as literals, so it must change
   ''' together with the constants. velocitaSintesi receives the typed value directly, replacing
   ''' what SetSpeechSpeed read back from the voice.
   ''' </summary>
   Public Function SelectSpeechRate() As Boolean
      ' Permette di selezionare la velocita' della corrente sintesi vocale.
      Try

      Dim radio As New WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa(gsMsg_VelocitaDa & "-8" & gsMsg_SpazioASpazio & "8: ", CStr(velocitaSintesi), WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa.InputType.Numeri)
      radio.MinValue = MIN_VEL_SINTESI
   radio.MaxValue = MAX_VEL_SINTESI
      radio.Text = gsMsg_VelocitaDa & "-8" & gsMsg_SpazioASpazio & "8: "
      radio.ShowDialog()
      If radio.DialogResult = Windows.Forms.DialogResult.Cancel Then
         Return False
      End If

      Dim iScelto As Integer = CInt(radio.Value)
      SetSpeechSpeed(iScelto)
      velocitaSintesi = iScelto
      Return True
      Catch ex As Exception
         Dim msg2 As New Messaggio
         msg2.sLabel = gsMsg_ErroreVelocita
         msg2.ShowDialog()
         Return False
      End Try
   End Function

   ''' <summary>
   ''' Shows a yes/no dialog preset to the current echo setting. Escape returns False and leaves
   ''' echoCarattere unchanged; any answer other than gsMsg_No turns the echo on.
   ''' </summary>
   Public Function SelectEchoCaratteri() As Boolean
      ' Permette di chiedere se si preferisce il testo digitato venga eco verbale.

      Dim msg As New SiNo
      msg.sLabel = gsMsg_DireCaratteri
      ' escape is cleared before the dialog is shown, so afterwards it reports only whether this
      ' dialog was dismissed.
      msg.escape = False
      msg.defaultOption = echoCarattere
      msg.ShowDialog()
      If msg.escape Then
         Return False
      End If
      If (msg.sResult = gsMsg_No) Then
         echoCarattere = False
      Else
         echoCarattere = True
      End If
      Return True
   End Function

   ''' <summary>
   ''' Same pattern as SelectEchoCaratteri, applied to echoParola.
   ''' </summary>
   Public Function SelectEchoParole() As Boolean
      ' Permette di chiedere se si preferisce le parole al posto dei caratteri.

      Dim msg As New SiNo
      msg.sLabel = gsMsg_DireParole
      msg.escape = False
      msg.defaultOption = echoParola
      msg.ShowDialog()
      If msg.escape Then
         Return False
      End If
      If (msg.sResult = gsMsg_No) Then
         echoParola = False
      Else
         echoParola = True
      End If
      Return True
   End Function

   ''' <summary>
   ''' Scans the installed voices whose Language attribute is in the list for gsLanguageName. It
   ''' remembers the first such index and, separately, the first whose description contains a fixed
   ''' preferred substring; for IT two substrings must both appear, and for HR there is no preferred
   ''' voice. The preferred voice wins over the first one, the cached volume and rate are applied,
   ''' and the name is stored. useSpeech is left as it was, and the speaking methods act only when
   ''' it is True. No voices, no language match or an exception leave sintesi as Nothing and return
   ''' False.
   ''' </summary>
   Public Function initFirstAvailableSpeech() As Boolean
      ' Individua la prima sintesi vocale disponibile per il corrente linguaggio.
      ' Nota:
      ' Non essendoci la possibilita' di scegliere una specifica sintesi (TTS), 
      ' la soluzione adottata e' quella di ricercare tra quelle utilizzabili solo
      ' la prima e impostarla, eventualmente applicandovi velocita' e volume suggeriti.
      Try
         If sintesi Is Nothing Then
            sintesi = New SpVoice()
         End If

         Dim spToken As ISpeechObjectTokens
         ' A failure to enumerate the voices is reported with its own fixed message, before the
         ' general handler below gets involved.
         Try
            spToken = sintesi.GetVoices()
         Catch ex As Exception
            Dim msg As New Messaggio()
            msg.sLabel = "Errore nella creazione dell'elenco delle voci. Premi invio per continuare."
            msg.ShowDialog()
            If sintesi IsNot Nothing Then
               sintesi = Nothing
            End If
            Return False
         End Try


         Dim iVoceTrovata As Integer = -1
         Dim iVoceTrovataIvona As Integer = -1
         Dim contatoreSintesiLinguaggio As Integer = 0
         If spToken.Count > 0 Then
            For i As Integer = 0 To spToken.Count - 1
               Dim name As String = spToken.Item(i).GetDescription()
               Dim nomeLin As String = spToken.Item(i).GetAttribute("Language").ToUpper
               Select Case gsLanguageName
                  Case "IT"
                     If Enumerable.Contains(gsLanguagesIT, nomeLin) Then
                        contatoreSintesiLinguaggio += 1
                        If iVoceTrovata = -1 Then iVoceTrovata = i
                        ' Unlike iVoceTrovata, this index is set only by a description test, so it
                        ' can point to a later voice than the first language match.
                        If iVoceTrovataIvona = -1 And name.ToLower.Contains("ivona") And name.ToLower.Contains("giorgio") Then
                           iVoceTrovataIvona = i
                        End If
                     End If
                  Case "EN"
                     If Enumerable.Contains(gsLanguagesEN, nomeLin) Then
                        contatoreSintesiLinguaggio += 1
                        If iVoceTrovata = -1 Then iVoceTrovata = i
                        If iVoceTrovataIvona = -1 And name.ToLower.Contains("ivona") Then
                           iVoceTrovataIvona = i
                        End If
                     End If
                  Case "HR"
                     If Enumerable.Contains(gsLanguagesHR, nomeLin) Then
                        contatoreSintesiLinguaggio += 1
                        If iVoceTrovata = -1 Then iVoceTrovata = i
                     End If
                  Case "ES"
                     If Enumerable.Contains(gsLanguagesES, nomeLin) Then
                        contatoreSintesiLinguaggio += 1
                        If iVoceTrovata = -1 Then iVoceTrovata = i
                        If iVoceTrovataIvona = -1 And name.ToLower.Contains("ivona") Then
                           iVoceTrovataIvona = i
                        End If
                     End If
                  Case "FR"
                     If Enumerable.Contains(gsLanguagesFR, nomeLin) Then
                        contatoreSintesiLinguaggio += 1
                        If iVoceTrovata = -1 Then iVoceTrovata = i
                        If iVoceTrovataIvona = -1 And name.ToLower.Contains("ivona") Then
                           iVoceTrovataIvona = i
                        End If
                     End If
                  Case "AL"
                     If Enumerable.Contains(gsLanguagesAL, nomeLin) Then
                        contatoreSintesiLinguaggio += 1
                        If iVoceTrovata = -1 Then iVoceTrovata = i
                        If iVoceTrovataIvona = -1 And name.ToLower.Contains("ivona") Then
                           iVoceTrovataIvona = i
                        End If
                     End If
               End Select
            Next
         Else

            sintesi = Nothing
            Return False

         End If


         ' A positive count means iVoceTrovata was also set, since both are updated in the same
         ' matching branch.
         If contatoreSintesiLinguaggio > 0 Then
            If iVoceTrovataIvona <> -1 Then
               sintesi.Voice = sintesi.GetVoices().Item(iVoceTrovataIvona)
               nomeSintesi = sintesi.GetVoices().Item(iVoceTrovataIvona).GetDescription.ToString
               sintesi.Volume = volumeSintesi
               sintesi.Rate = velocitaSintesi
               Return True
            ElseIf iVoceTrovata <> -1 Then
               sintesi.Voice = sintesi.GetVoices().Item(iVoceTrovata)
               nomeSintesi = sintesi.GetVoices().Item(iVoceTrovata).GetDescription.ToString
               sintesi.Volume = volumeSintesi
               sintesi.Rate = velocitaSintesi
               Return True
            Else
               sintesi = Nothing
               Return False
            End If
         Else
            sintesi = Nothing
            Return False
         End If

      Catch ex As Exception
         Dim msg As New Messaggio()
         msg.sLabel = gsMsg_ErroreSintesi + ex.StackTrace.ToString
         msg.ShowDialog()
         If sintesi IsNot Nothing Then
            sintesi = Nothing
         End If
         Return False
      End Try
   End Function

#End Region
   ''' <summary>
   ''' Same scan as initFirstAvailableSpeech, but for the language code passed in, with DE also
   ''' recognized and each voice's description and language written to the log. When sNomeVoce is
   ''' not empty, each matching voice whose description contains it, ignoring case, overwrites the
   ''' preferred index. For example, with sNomeVoce "alpha" and voices "Voice Alpha" at 1 and "Alpha
   ''' Two" at 3, index 3 is chosen. bReportError controls the dialogs, and the exception handlers
   ''' reset sintesi only when it is True.
   ''' </summary>
   Public Function initFirstAvailableSpeechOnLanguage(sLanguageDaImpostare As String, bReportError As Boolean, Optional sNomeVoce As String = "") As Boolean
      ' Individua la prima sintesi vocale disponibile per il linguaggio specificato.
      ' Nota:
      ' Non essendoci la possibilita' di scegliere una specifica sintesi (TTS), 
      ' la soluzione adottata e' quella di ricercare tra quelle utilizzabili solo
      ' la prima e impostarla, eventualmente applicandovi velocita' e volume suggeriti.
      Try
         Log("initFirstAvailableSpeechOnLanguage")
         If sintesi Is Nothing Then
            sintesi = New SpVoice()
            Log("sintesi = New SpVoice() done")
         End If

         Log("Dim spToken As ISpeechObjectTokens done")
         Dim spToken As ISpeechObjectTokens
         Try
            spToken = sintesi.GetVoices()
            Log("spToken = sintesi.GetVoices done")
         Catch ex As Exception
            Log("Errore spToken = sintesi.GetVoices")
            If bReportError Then
               Dim msg As New Messaggio()
               msg.sLabel = "Errore nella creazione dell'elenco delle voci. Premi invio per continuare."
               msg.ShowDialog()
               If sintesi IsNot Nothing Then
                  sintesi = Nothing
               End If
            End If
            Return False
         End Try


         Dim iVoceTrovata As Integer = -1
         Dim iVoceTrovataIvona As Integer = -1
         Dim contatoreSintesiLinguaggio As Integer = 0
         If spToken.Count > 0 Then
            For i As Integer = 0 To spToken.Count - 1
               Dim sDesc As String = spToken.Item(i).GetDescription()
               Dim sLanguage As String = spToken.Item(i).GetAttribute("Language").ToUpper
               Log("sDesc= " + sDesc)
               Log("sLanguage= " + sLanguage)
               ' The code is upper-cased here, so callers may pass it in any case; an unrecognized
               ' code matches nothing, and the function returns False.
               Select Case sLanguageDaImpostare.ToUpper
                  Case "IT"
                     If Enumerable.Contains(gsLanguagesIT, sLanguage) Then
                        contatoreSintesiLinguaggio += 1
                        If iVoceTrovata = -1 Then iVoceTrovata = i
                        If iVoceTrovataIvona = -1 And sDesc.ToLower.Contains("ivona") And sDesc.ToLower.Contains("giorgio") Then
                           iVoceTrovataIvona = i
                        End If
                        ' This test is not guarded by the -1 check, so a voice matching sNomeVoce
                        ' replaces any earlier preferred pick, including a fixed-substring one.
                        If sNomeVoce <> "" And sDesc.ToLower.Contains(sNomeVoce.ToLower) Then
                           iVoceTrovataIvona = i
                        End If

                     End If
                  Case "EN"
                     If Enumerable.Contains(gsLanguagesEN, sLanguage) Then
                        contatoreSintesiLinguaggio += 1
                        If iVoceTrovata = -1 Then iVoceTrovata = i
                        If iVoceTrovataIvona = -1 And sDesc.ToLower.Contains("ivona") Then
                           iVoceTrovataIvona = i
                        End If
                        If sNomeVoce <> "" And sDesc.ToLower.Contains(sNomeVoce.ToLower) Then
                           iVoceTrovataIvona = i
                        End If
                     End If
                  ' HR has no fixed preferred voice; only sNomeVoce can set the preferred index
                  ' here.
                  Case "HR"
                     If Enumerable.Contains(gsLanguagesHR, sLanguage) Then
                        contatoreSintesiLinguaggio += 1
                        If iVoceTrovata = -1 Then iVoceTrovata = i
                        If sNomeVoce <> "" And sDesc.ToLower.Contains(sNomeVoce.ToLower) Then
                           iVoceTrovataIvona = i
                        End If
                     End If
                  Case "ES"
                     If Enumerable.Contains(gsLanguagesES, sLanguage) Then
                        contatoreSintesiLinguaggio += 1
                        If iVoceTrovata = -1 Then iVoceTrovata = i
                        If iVoceTrovataIvona = -1 And sDesc.ToLower.Contains("ivona") Then
                           iVoceTrovataIvona = i
                        End If
                        If sNomeVoce <> "" And sDesc.ToLower.Contains(sNomeVoce.ToLower) Then
                           iVoceTrovataIvona = i
                        End If
                     End If
                  Case "FR"
                     If Enumerable.Contains(gsLanguagesFR, sLanguage) Then
                        contatoreSintesiLinguaggio += 1
                        If iVoceTrovata = -1 Then iVoceTrovata = i
                        If iVoceTrovataIvona = -1 And sDesc.ToLower.Contains("ivona") Then
                           iVoceTrovataIvona = i
                        End If
                        If sNomeVoce <> "" And sDesc.ToLower.Contains(sNomeVoce.ToLower) Then
                           iVoceTrovataIvona = i
                        End If
                     End If
                  Case "AL"
                     If Enumerable.Contains(gsLanguagesAL, sLanguage) Then
                        contatoreSintesiLinguaggio += 1
                        If iVoceTrovata = -1 Then iVoceTrovata = i
                        If iVoceTrovataIvona = -1 And sDesc.ToLower.Contains("ivona") Then
                           iVoceTrovataIvona = i
                        End If
                        If sNomeVoce <> "" And sDesc.ToLower.Contains(sNomeVoce.ToLower) Then
                           iVoceTrovataIvona = i
                        End If
                     End If
                  Case "DE"
                     If Enumerable.Contains(gsLanguagesDE, sLanguage) Then
                        contatoreSintesiLinguaggio += 1
                        If iVoceTrovata = -1 Then iVoceTrovata = i
                        If iVoceTrovataIvona = -1 And sDesc.ToLower.Contains("ivona") Then
                           iVoceTrovataIvona = i
                        End If
                        If sNomeVoce <> "" And sDesc.ToLower.Contains(sNomeVoce.ToLower) Then
                           iVoceTrovataIvona = i
                        End If
                     End If
               End Select
            Next
         Else

            sintesi = Nothing
            Return False

         End If


         If contatoreSintesiLinguaggio > 0 Then
            If iVoceTrovataIvona <> -1 Then
               sintesi.Voice = sintesi.GetVoices().Item(iVoceTrovataIvona)
               nomeSintesi = sintesi.GetVoices().Item(iVoceTrovataIvona).GetDescription.ToString
               sintesi.Volume = volumeSintesi
               sintesi.Rate = velocitaSintesi
               Return True
            ElseIf iVoceTrovata <> -1 Then
               sintesi.Voice = sintesi.GetVoices().Item(iVoceTrovata)
               nomeSintesi = sintesi.GetVoices().Item(iVoceTrovata).GetDescription.ToString
               sintesi.Volume = volumeSintesi
               sintesi.Rate = velocitaSintesi
               Return True
            Else
               sintesi = Nothing
               Return False
            End If
         Else
            sintesi = Nothing
            Return False
         End If

      Catch ex As Exception
         ' The stack trace is logged whether or not the error is also shown to the user.
         Log("Errore " + ex.StackTrace.ToString)
         If bReportError Then
            Dim msg As New Messaggio()
            msg.sLabel = gsMsg_ErroreSintesi + ex.StackTrace.ToString
            msg.ShowDialog()
            If sintesi IsNot Nothing Then
               sintesi = Nothing
            End If
         End If
         Return False
      End Try
   End Function

End Module
