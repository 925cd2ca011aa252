' Sets up a Microsoft.Speech recognition engine that listens for one spoken command from a fixed
' phrase list for each culture, and stores the recognized phrase in the shared
' gsComandoRiconoscimentoVocale. LoadSpeechRecognitionEngine is the entry point: it switches the
' thread culture, rebuilds the culture-to-phrase dictionary, then builds a fresh engine whose
' grammar is one choice among that culture's phrases. StartRecognitionOneSentence uses the engine
' created there, so it must follow a successful load. The event handlers then either store the
' recognized text when confidence reaches the threshold or stop audio input, and
' RecognizeCompletedHandler sets completed on a clean finish.
Imports Microsoft.Speech.Synthesis
Imports Microsoft.Speech.Recognition
Imports System.Globalization
Imports System.Threading

Module SpeechRecognition

    ''' <summary>
    ''' Equals the number of entries in each phrase array below: 21 message phrases plus 7 voice
    ''' names.
    ''' </summary>
    Const _numWords As Integer = 28
    ''' <summary>
    ''' SpeechRecognizedHandler accepts a result whose Confidence is at least this value. A result
    ''' at exactly 0.5 is accepted; one at 0.49 triggers the spoken rejection and stops input.
    ''' </summary>
    Const minimalConfidenceRequired As Single = 0.5
    Const _numItalianWords As Integer = 60453
    ''' <summary>
    ''' Only RecognizeCompletedHandler sets this, and only to True. Nothing in this module sets it
    ''' back to False.
    ''' </summary>
    Public completed As Boolean = False
    ''' <summary>
    ''' Maps a culture name such as "it-IT" to its phrase array. SetupSREngineMicrosoftSpeech and
    ''' sre_SpeechRecognized both look phrases up by that key. The lookup is case-sensitive, because
    ''' no comparer is given.
    ''' </summary>
    Public _dictionary As New Dictionary(Of String, System.Array)
    Public SRActive As Boolean = False
    ''' <summary>
    ''' Holds the normalized name of the culture last passed to LoadSpeechRecognitionEngine.
    ''' sre_SpeechRecognized uses it as the dictionary key.
    ''' </summary>
    Private _strCulture As String = ""
    ''' <summary>
    ''' Phrases for it-IT: the command message strings first, then the voice names. The array holds
    ''' the values these message names have when the module is first initialized, so later changes
    ''' to those names do not reach it.
    ''' </summary>
    Private _words_itIT() As String = New String() {gsMsg_MaestroCmd_CopiaTesto,
                                        gsMsg_MaestroCmd_CopiaTabella,
                                        gsMsg_MaestroCmd_LeggiTesto,
                                        gsMsg_MaestroCmd_PiuAlto,
                                        gsMsg_MaestroCmd_PiuBasso,
                                        gsMsg_MaestroCmd_PiuLento,
                                        gsMsg_MaestroCmd_PiuVeloce,
                                        gsMsg_MaestroCmd_LeggiAvanti,
                                        gsMsg_MaestroCmd_LeggiIndietro,
                                        gsMsg_MaestroCmd_AvantiDiUnaPagina,
                                        gsMsg_MaestroCmd_IndietroDiUnaPagina,
                                        gsMsg_MaestroCmd_VelocitaMassima,
                                        gsMsg_MaestroCmd_VelocitaMinima,
                                        gsMsg_MaestroCmd_VelocitaNormale,
                                        gsMsg_MaestroCmd_VolumeMinimo,
                                        gsMsg_MaestroCmd_VolumeMedio,
                                        gsMsg_MaestroCmd_VolumeMassimo,
                                        gsMsg_MaestroCmd_InizioDocumento,
                                        gsMsg_MaestroCmd_FineDocumento,
                                        gsMsg_MaestroCmd_ComandoAiuto,
                                        gsMsg_MaestroCmd_ComandoSpegniMaestro,
                                        "Voce Italiana",
                                        "Voce Inglese",
                                        "Voce Tedesca",
                                        "Voce Francese",
                                        "Voce Spagnola",
                                        "Voce Salli",
                                        "Voce Brian"}

    ''' <summary>
    ''' Same entries as the Italian list. LoadDictionary registers this one array under both en-US
    ''' and hr-HR.
    ''' </summary>
    Private _words_enUS() As String = New String() {gsMsg_MaestroCmd_CopiaTesto,
                                        gsMsg_MaestroCmd_CopiaTabella,
                                        gsMsg_MaestroCmd_LeggiTesto,
                                        gsMsg_MaestroCmd_PiuAlto,
                                        gsMsg_MaestroCmd_PiuBasso,
                                        gsMsg_MaestroCmd_PiuLento,
                                        gsMsg_MaestroCmd_PiuVeloce,
                                        gsMsg_MaestroCmd_LeggiAvanti,
                                        gsMsg_MaestroCmd_LeggiIndietro,
                                        gsMsg_MaestroCmd_AvantiDiUnaPagina,
                                        gsMsg_MaestroCmd_IndietroDiUnaPagina,
                                        gsMsg_MaestroCmd_VelocitaMassima,
                                        gsMsg_MaestroCmd_VelocitaMinima,
                                        gsMsg_MaestroCmd_VelocitaNormale,
                                        gsMsg_MaestroCmd_VolumeMinimo,
                                        gsMsg_MaestroCmd_VolumeMedio,
                                        gsMsg_MaestroCmd_VolumeMassimo,
                                        gsMsg_MaestroCmd_InizioDocumento,
                                        gsMsg_MaestroCmd_FineDocumento,
                                        gsMsg_MaestroCmd_ComandoAiuto,
                                        gsMsg_MaestroCmd_ComandoSpegniMaestro,
                                        "Voce Italiana",
                                        "Voce Inglese",
                                        "Voce Tedesca",
                                        "Voce Francese",
                                        "Voce Spagnola",
                                        "Voce Salli",
                                        "Voce Brian"}

    ''' <summary>
    ''' Same entries as the Italian list, registered under es-ES.
    ''' </summary>
    Private _words_esES() As String = New String() {gsMsg_MaestroCmd_CopiaTesto,
                                        gsMsg_MaestroCmd_CopiaTabella,
                                        gsMsg_MaestroCmd_LeggiTesto,
                                        gsMsg_MaestroCmd_PiuAlto,
                                        gsMsg_MaestroCmd_PiuBasso,
                                        gsMsg_MaestroCmd_PiuLento,
                                        gsMsg_MaestroCmd_PiuVeloce,
                                        gsMsg_MaestroCmd_LeggiAvanti,
                                        gsMsg_MaestroCmd_LeggiIndietro,
                                        gsMsg_MaestroCmd_AvantiDiUnaPagina,
                                        gsMsg_MaestroCmd_IndietroDiUnaPagina,
                                        gsMsg_MaestroCmd_VelocitaMassima,
                                        gsMsg_MaestroCmd_VelocitaMinima,
                                        gsMsg_MaestroCmd_VelocitaNormale,
                                        gsMsg_MaestroCmd_VolumeMinimo,
                                        gsMsg_MaestroCmd_VolumeMedio,
                                        gsMsg_MaestroCmd_VolumeMassimo,
                                        gsMsg_MaestroCmd_InizioDocumento,
                                        gsMsg_MaestroCmd_FineDocumento,
                                        gsMsg_MaestroCmd_ComandoAiuto,
                                        gsMsg_MaestroCmd_ComandoSpegniMaestro,
                                        "Voce Italiana",
                                        "Voce Inglese",
                                        "Voce Tedesca",
                                        "Voce Francese",
                                        "Voce Spagnola",
                                        "Voce Salli",
                                        "Voce Brian"}

    ''' <summary>
    ''' Same entries as the Italian list, registered under fr-FR.
    ''' </summary>
    Private _words_frFR() As String = New String() {gsMsg_MaestroCmd_CopiaTesto,
                                        gsMsg_MaestroCmd_CopiaTabella,
                                        gsMsg_MaestroCmd_LeggiTesto,
                                        gsMsg_MaestroCmd_PiuAlto,
                                        gsMsg_MaestroCmd_PiuBasso,
                                        gsMsg_MaestroCmd_PiuLento,
                                        gsMsg_MaestroCmd_PiuVeloce,
                                        gsMsg_MaestroCmd_LeggiAvanti,
                                        gsMsg_MaestroCmd_LeggiIndietro,
                                        gsMsg_MaestroCmd_AvantiDiUnaPagina,
                                        gsMsg_MaestroCmd_IndietroDiUnaPagina,
                                        gsMsg_MaestroCmd_VelocitaMassima,
                                        gsMsg_MaestroCmd_VelocitaMinima,
                                        gsMsg_MaestroCmd_VelocitaNormale,
                                        gsMsg_MaestroCmd_VolumeMinimo,
                                        gsMsg_MaestroCmd_VolumeMedio,
                                        gsMsg_MaestroCmd_VolumeMassimo,
                                        gsMsg_MaestroCmd_InizioDocumento,
                                        gsMsg_MaestroCmd_FineDocumento,
                                        gsMsg_MaestroCmd_ComandoAiuto,
                                        gsMsg_MaestroCmd_ComandoSpegniMaestro,
                                        "Voce Italiana",
                                        "Voce Inglese",
                                        "Voce Tedesca",
                                        "Voce Francese",
                                        "Voce Spagnola",
                                        "Voce Salli",
                                        "Voce Brian"}


    ''' <summary>
    ''' sLanguage must be a culture name that CultureInfo accepts. An unknown name throws in the
    ''' constructor and returns 1 before any culture or engine changes. A failure later in setup,
    ''' such as no recognizer being installed, can leave the thread culture already switched.
    ''' </summary>
    Public Function LoadSpeechRecognitionEngine(ByVal sLanguage As String) As Integer

        Try

            Dim _CI As CultureInfo = New CultureInfo(sLanguage)
            ' Sets both cultures on the calling thread only. Other threads, including the ones
            ' that raise the recognition events, keep their own culture.
            Thread.CurrentThread.CurrentCulture = _CI
            Thread.CurrentThread.CurrentUICulture = _CI

            ' Name is the normalized form: an input of "it-it" gives "it-IT". That form matches
            ' the dictionary keys, which a lowercase input would not match with a case-sensitive
            ' lookup.
            _strCulture = _CI.Name

            ' Must run before the engine setup, because setup reads _dictionary. A culture absent
            ' from the dictionary still returns 0, with an engine that has no grammar.
            LoadDictionary()
            SetupSREngineMicrosoftSpeech(_CI.Name)

            ' Returning 0 means the engine was created. A failure to create it reaches the Catch
            ' below and returns 1.
            Return 0

        Catch ex As Exception
            Return 1
        End Try

    End Function


    ''' <summary>
    ''' Replaces the whole dictionary on each call, so repeated loads never hit the duplicate-key
    ''' exception that Add throws. The values are the module's arrays themselves.
    ''' </summary>
    Public Sub LoadDictionary()

        _dictionary = New Dictionary(Of String, System.Array)

        _dictionary.Add("it-IT", _words_itIT)
        _dictionary.Add("en-US", _words_enUS)
        _dictionary.Add("hr-HR", _words_enUS)
        _dictionary.Add("es-ES", _words_esES)
        _dictionary.Add("fr-FR", _words_frFR)

    End Sub

    ''' <summary>
    ''' Tears down any engine from an earlier load before creating one for strCulture. The handlers
    ''' are removed and the engine disposed and cleared first, so at most one engine created here is
    ''' alive and wired to this module's handlers.
    ''' </summary>
    Private Sub SetupSREngineMicrosoftSpeech(ByVal strCulture As String)

        If SpeechRecognitionEngine IsNot Nothing Then
            RemoveHandler SpeechRecognitionEngine.SpeechDetected, AddressOf SpeechDetectedHandler
            RemoveHandler SpeechRecognitionEngine.SpeechHypothesized, AddressOf SpeechHypothesizedHandler
            RemoveHandler SpeechRecognitionEngine.SpeechRecognitionRejected, AddressOf SpeechRecognitionRejectedHandler
            RemoveHandler SpeechRecognitionEngine.SpeechRecognized, AddressOf SpeechRecognizedHandler
            RemoveHandler SpeechRecognitionEngine.RecognizeCompleted, AddressOf RecognizeCompletedHandler
            SpeechRecognitionEngine.Dispose()
            SpeechRecognitionEngine = Nothing
        End If
        ' Create an instance of the speech recognition engine for the requested culture.

        ' If this throws, for example when no recognizer is installed for the culture, the engine
        ' stays Nothing and the error goes on to LoadSpeechRecognitionEngine.
        SpeechRecognitionEngine = New Microsoft.Speech.Recognition.SpeechRecognitionEngine(New CultureInfo(strCulture))

        ' Collects the culture's phrases as alternatives. The grammar matches exactly one of them
        ' per utterance.
        Dim strChoices As New Choices

        ' When the culture has no entry, no grammar is loaded and no handlers are attached. No
        ' recognized text can then reach gsComandoRiconoscimentoVocale.
        If _dictionary.ContainsKey(strCulture) = True Then
            Dim strWords() As String = _dictionary.Item(strCulture)
            ' Each command phrase becomes one choice of the grammar.
            For Each strWord As String In strWords
                ' Skips a phrase whose message string is Nothing at module initialization, so that
                ' phrase is left out of the grammar instead of being added.
                If Not strWord Is Nothing Then
                    strChoices.Add(New String() {strWord})
                End If
            Next

            Dim grammarBuilder As New GrammarBuilder()
            ' Uses the same culture as the engine built above, so the grammar and the recognizer
            ' agree.
            grammarBuilder.Culture = New CultureInfo(strCulture)
            ' The grammar is this single Choices and nothing else. An utterance must be one whole
            ' phrase; a phrase followed by extra words does not match it.
            grammarBuilder.Append(strChoices)

            Dim gLoader As Grammar = New Grammar(grammarBuilder)
            SpeechRecognitionEngine.LoadGrammar(gLoader)

            ' Register for the events
            ' These are just the common ones; however, many other useful events 
            ' are available
            AddHandler SpeechRecognitionEngine.SpeechDetected, AddressOf SpeechDetectedHandler
            ' Handlers are attached only after the grammar loads. A failure in LoadGrammar
            ' therefore leaves the new engine without handlers.
            AddHandler SpeechRecognitionEngine.SpeechHypothesized, AddressOf SpeechHypothesizedHandler
            AddHandler SpeechRecognitionEngine.SpeechRecognitionRejected, AddressOf SpeechRecognitionRejectedHandler
            AddHandler SpeechRecognitionEngine.SpeechRecognized, AddressOf SpeechRecognizedHandler
            AddHandler SpeechRecognitionEngine.RecognizeCompleted, AddressOf RecognizeCompletedHandler
        End If

    End Sub

    ''' <summary>
    ''' Clears the previous command first, so a caller can tell a new result from an old one.
    ''' RecognizeMode.Single ends after one recognition. Input is reset to the default audio device
    ''' on each call, which undoes the null input that StopRecognition leaves. Errors, including a
    ''' missing engine, are only written to the console; the caller gets no signal.
    ''' </summary>
    Public Sub StartRecognitionOneSentence()

        gsComandoRiconoscimentoVocale = ""

        Try
            SpeechRecognitionEngine.SetInputToDefaultAudioDevice()
            SpeechRecognitionEngine.RecognizeAsync(RecognizeMode.Single)
        Catch ex As Exception
            Console.WriteLine("Error: " + ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the stored command and detaches the audio input. Errors are ignored, so calling it
    ''' with no engine has no visible effect. SpeechRecognizedHandler calls it on a low-confidence
    ''' result or a result without a grammar.
    ''' </summary>
    Public Sub StopRecognition()

        gsComandoRiconoscimentoVocale = ""

        Try
            SpeechRecognitionEngine.SetInputToNull()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub sre_SpeechRecognized(ByVal sender As Object, ByVal e As SpeechRecognizedEventArgs)

        If _dictionary.ContainsKey(_strCulture) = True Then

            Dim strWords() As String = _dictionary.Item(_strCulture)

            For i As Integer = 0 To strWords.GetUpperBound(0)
                If String.Compare(strWords(i), e.Result.Text, True) = 0 Then

                End If
            Next i

        End If

    End Sub

    Private Sub SpeechDetectedHandler(ByVal sender As Object, ByVal e As SpeechDetectedEventArgs)

    End Sub

    Private Sub SpeechHypothesizedHandler(ByVal sender As Object, ByVal e As SpeechHypothesizedEventArgs)

        If Not e.Result Is Nothing Then

            Dim strGrammarName As String = String.Empty

            If (Not e.Result.Grammar Is Nothing) Then
                strGrammarName = e.Result.Grammar.Name
            End If

            Dim strText As String = e.Result.Text
        End If
    
    End Sub

    Private Sub SpeechRecognitionRejectedHandler(ByVal sender As Object, ByVal e As SpeechRecognitionRejectedEventArgs)

        If Not e.Result Is Nothing Then

            Dim strGrammarName As String = String.Empty
            If (Not e.Result.Grammar Is Nothing) Then
                strGrammarName = e.Result.Grammar.Name
            End If

            Dim strText As String = e.Result.Text
        End If

    End Sub

    ''' <summary>
    ''' Has three outcomes for a result. If it has a grammar and confidence 0.72, recognition stops
    ''' and its text is stored. If it has a grammar and confidence 0.3, "Non riconosciuto" is spoken
    ''' and input is stopped. If it has no grammar, input is stopped silently.
    ''' </summary>
    Private Sub SpeechRecognizedHandler(ByVal sender As Object, ByVal e As SpeechRecognizedEventArgs)

        If Not e.Result Is Nothing Then


            If Not e.Result.Grammar Is Nothing Then

                If e.Result.Confidence >= minimalConfidenceRequired Then

                    ' Stops the asynchronous operation before the text is stored. The engine then
                    ' raises RecognizeCompleted, which RecognizeCompletedHandler handles.
                    SpeechRecognitionEngine.RecognizeAsyncStop()
                    gsComandoRiconoscimentoVocale = e.Result.Text.ToString

                    Dim strGrammarName As String = e.Result.Grammar.Name

                Else
                    ' StopRecognition also empties gsComandoRiconoscimentoVocale, so after a
                    ' rejection no command is left stored.
                    Speech.SayString("Non riconosciuto", 1)
                    StopRecognition()
                End If

            Else
                StopRecognition()

            End If

            Dim strText As String = e.Result.Text

        End If

    End Sub

    ''' <summary>
    ''' Sets completed only when the recognition ended with no error and with neither an
    ''' initial-silence nor a babble timeout. For example, if nothing is said before the
    ''' initial-silence timeout, InitialSilenceTimeout is True and completed is left unchanged.
    ''' </summary>
    Private Sub RecognizeCompletedHandler(ByVal sender As Object, ByVal e As RecognizeCompletedEventArgs)

        If e.Error Is Nothing AndAlso Not e.InitialSilenceTimeout AndAlso Not e.BabbleTimeout Then

            Dim isStreamEnded As Boolean = e.InputStreamEnded
            Dim result As RecognitionResult = e.Result

            completed = True

        End If

    End Sub

End Module
