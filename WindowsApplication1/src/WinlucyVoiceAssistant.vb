Imports System.Threading
Imports System.Threading.Thread
Imports System.Globalization


Public Class WinlucyVoiceAssistant
    '' Microsoft Reference
    Public _dictionary As New Dictionary(Of String, Array)()
    ''' <summary>
    ''' Set to True only by RecognizeCompletedHandler, after a completion with no error and no
    ''' timeout. Nothing here resets it to False.
    ''' </summary>
    Public completed As Boolean = False
    Public SRActive As Boolean = False
    ''' <summary>
    ''' Holds the culture name chosen by LoadSpeechRecognitionEngine. It is used as the key into
    ''' _dictionary.
    ''' </summary>
    Private _strCulture As String = ""
    ''' <summary>
    ''' Equals the number of entries in _words_itIT: 21 messages from Common plus 7 voice names.
    ''' </summary>
    Private Const _numWords As Integer = 28
    ''' <summary>
    ''' A recognized phrase with a confidence below this value is treated as not recognized in
    ''' SpeechRecognizedHandler. For example, a confidence of 0.42 leads to the spoken "Non
    ''' riconosciuto".
    ''' </summary>
    Private Const minimalConfidenceRequired As Single = 0.5F
    Private Const _numItalianWords As Integer = 60453


    Private SpeechRecognitionEngine As Microsoft.Speech.Recognition.SpeechRecognitionEngine = Nothing

    ''' <summary>
    ''' These are the phrases the grammar accepts, one alternative each. The field initializer runs
    ''' at construction, so later changes to the Common messages are not seen. Entries that are
    ''' Nothing are skipped when the grammar is built.
    ''' </summary>
    Private _words_itIT() As String = {Common.gsMsg_MaestroCmd_CopiaTesto,
                                       Common.gsMsg_MaestroCmd_CopiaTabella,
                                       Common.gsMsg_MaestroCmd_LeggiTesto,
                                       Common.gsMsg_MaestroCmd_PiuAlto,
                                       Common.gsMsg_MaestroCmd_PiuBasso,
                                       Common.gsMsg_MaestroCmd_PiuLento,
                                       Common.gsMsg_MaestroCmd_PiuVeloce,
                                       Common.gsMsg_MaestroCmd_LeggiAvanti,
                                       Common.gsMsg_MaestroCmd_LeggiIndietro,
                                       Common.gsMsg_MaestroCmd_AvantiDiUnaPagina,
                                       Common.gsMsg_MaestroCmd_IndietroDiUnaPagina,
                                       Common.gsMsg_MaestroCmd_VelocitaMassima,
                                       Common.gsMsg_MaestroCmd_VelocitaMinima,
                                       Common.gsMsg_MaestroCmd_VelocitaNormale,
                                       Common.gsMsg_MaestroCmd_VolumeMinimo,
                                       Common.gsMsg_MaestroCmd_VolumeMedio,
                                       Common.gsMsg_MaestroCmd_VolumeMassimo,
                                       Common.gsMsg_MaestroCmd_InizioDocumento,
                                       Common.gsMsg_MaestroCmd_FineDocumento,
                                       Common.gsMsg_MaestroCmd_ComandoAiuto,
                                       Common.gsMsg_MaestroCmd_ComandoSpegniMaestro,
                                       "Voce Italiana",
                                       "Voce Inglese",
                                       "Voce Tedesca",
                                       "Voce Francese",
                                       "Voce Spagnola",
                                       "Voce Salli",
                                       "Voce Brian"
                                       }


    ' Constructor of the class
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns 0 on success and 1 on any failure, including a missing recognizer for the culture.
    ''' The dictionary must be loaded before the engine setup, because the setup looks up the phrase
    ''' list by culture name.
    ''' </summary>
    Function LoadSpeechRecognitionEngine(ByVal sLanguage As String) As Integer

        'Very important to set the culture in accordance with the language provided. Otherwise, sometimes strange characters will be chosen.
        Try
            Dim newCult As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(sLanguage)
            ' This changes the culture of the calling thread. Any later parsing on that thread
            ' that uses the current culture, such as number formats, follows it.
            Threading.Thread.CurrentThread.CurrentCulture = newCult
            Threading.Thread.CurrentThread.CurrentUICulture = newCult
            _strCulture = newCult.Name

            LoadDictionary()  ' Initialize _dictionary
            SetupSREngineMicrosoftSpeech(newCult.Name)

            LoadSpeechRecognitionEngine = 0

        Catch ex As Exception
            Console.WriteLine("LoadSpeech Error: " + ex.Message + "\n" + ex.StackTrace)
            LoadSpeechRecognitionEngine = 1
        End Try

    End Function

    Sub LoadDictionary()
        ' The dictionary is rebuilt on each load. Only "it-IT" has a phrase list, so any other
        ' culture gets an engine with no grammar and no event handlers attached.
        _dictionary = New Dictionary(Of String, Array)()

        _dictionary.Add("it-IT", _words_itIT)

    End Sub

    Private Sub SetupSREngineMicrosoftSpeech(ByVal strCulture As String)
        ' The previous engine is detached and disposed first. Otherwise repeated loads would
        ' attach the handlers again and raise each event more than once.
        If SpeechRecognitionEngine IsNot Nothing Then
            RemoveHandler SpeechRecognitionEngine.SpeechDetected, AddressOf SpeechDetectedHandler
            RemoveHandler SpeechRecognitionEngine.SpeechHypothesized, AddressOf SpeechHypothesizedHandler
            RemoveHandler SpeechRecognitionEngine.SpeechRecognitionRejected, AddressOf SpeechRecognitionRejectedHandler
            RemoveHandler SpeechRecognitionEngine.SpeechRecognized, AddressOf SpeechRecognizedHandler
            RemoveHandler SpeechRecognitionEngine.RecognizeCompleted, AddressOf RecognizeCompletedHandler
            SpeechRecognitionEngine.Dispose()
            SpeechRecognitionEngine = Nothing
        End If
        Try
            ' This fails when no recognizer for the culture is installed. The exception is
            ' rethrown so that LoadSpeechRecognitionEngine returns 1.
            SpeechRecognitionEngine = New Microsoft.Speech.Recognition.SpeechRecognitionEngine(New CultureInfo(strCulture))
        Catch ex As Exception

            Console.WriteLine("Error nella new: " + ex.Message + ex.StackTrace)
            Throw  ' no Istalled Language Pack ?
        End Try

        Dim objChoices As New Microsoft.Speech.Recognition.Choices
        Dim gb As Microsoft.Speech.Recognition.GrammarBuilder
        Dim grammarDictonary As Microsoft.Speech.Recognition.Grammar

        If _dictionary.ContainsKey(strCulture) Then

            Dim _words() As String = _dictionary(strCulture)
            For Each word As String In _words
                If word IsNot Nothing Then
                    ' Each phrase is one choice, so the grammar accepts exactly one whole phrase
                    ' from the list per utterance.
                    objChoices.Add(New String() {word})
                End If
            Next

            gb = New Microsoft.Speech.Recognition.GrammarBuilder()
            ' The grammar culture is set to match the engine's culture.
            gb.Culture = New CultureInfo(strCulture)
            gb.Append(objChoices)
            grammarDictonary = New Microsoft.Speech.Recognition.Grammar(gb)

            SpeechRecognitionEngine.LoadGrammar(grammarDictonary)

            AddHandler SpeechRecognitionEngine.SpeechDetected, AddressOf SpeechDetectedHandler
            AddHandler SpeechRecognitionEngine.SpeechHypothesized, AddressOf SpeechHypothesizedHandler
            AddHandler SpeechRecognitionEngine.SpeechRecognitionRejected, AddressOf SpeechRecognitionRejectedHandler
            AddHandler SpeechRecognitionEngine.SpeechRecognized, AddressOf SpeechRecognizedHandler
            AddHandler SpeechRecognitionEngine.RecognizeCompleted, AddressOf RecognizeCompletedHandler
        End If

    End Sub

    ''' <summary>
    ''' The shared command is cleared first, so a caller polling
    ''' Common.gsComandoRiconoscimentoVocale does not act on an old result. Single mode ends after
    ''' one recognition. The text arrives asynchronously through SpeechRecognizedHandler.
    ''' </summary>
    Sub StartRecognitionOneSentence()
        Common.gsComandoRiconoscimentoVocale = ""
        Try
            ' Input is bound again on every start, because StopRecognition sets it to null.
            SpeechRecognitionEngine.SetInputToDefaultAudioDevice()
            SpeechRecognitionEngine.RecognizeAsync(Microsoft.Speech.Recognition.RecognizeMode.Single)
        Catch ex As Exception
            Console.WriteLine("Start Error: " + ex.Message + "\n" + ex.StackTrace)
        End Try
    End Sub

    Sub StopRecognition()
        Common.gsComandoRiconoscimentoVocale = ""

        Try
            ' Removing the input ends listening. Errors are ignored, so this also runs when no
            ' engine was created.
            SpeechRecognitionEngine.SetInputToNull()
        Catch ex As Exception
        End Try

    End Sub


    Private Sub sre_SpeechRecognized(sender As Object, e As Microsoft.Speech.Recognition.SpeechRecognizedEventArgs)
        Dim IgnoreCase As Boolean = True

        If _dictionary.ContainsKey(_strCulture) Then
            Dim _words() As String = _dictionary(_strCulture)

            For i As Integer = 0 To _words.GetUpperBound(0)
                If String.Compare(_words(i), e.Result.Text, IgnoreCase) = 0 Then
                End If
            Next
        End If

    End Sub

    Private Sub SpeechDetectedHandler(sender As Object, e As Microsoft.Speech.Recognition.SpeechDetectedEventArgs)
    End Sub

    Private Sub SpeechHypothesizedHandler(sender As Object, e As Microsoft.Speech.Recognition.SpeechHypothesizedEventArgs)
        If e.Result IsNot Nothing Then
            Dim GrammarName As String = ""
            If e.Result.Grammar IsNot Nothing Then
                GrammarName = e.Result.Grammar.Name
            End If

            Dim RecognizedText As String = e.Result.Text
        End If

    End Sub

    Private Sub SpeechRecognitionRejectedHandler(sender As Object, e As Microsoft.Speech.Recognition.SpeechRecognitionRejectedEventArgs)
        If e.Result IsNot Nothing Then
            Dim GrammarName As String = ""
            If e.Result.Grammar IsNot Nothing Then
                GrammarName = e.Result.Grammar.Name
            End If

            Dim RecognizedText As String = e.Result.Text
        End If

    End Sub


    ''' <summary>
    ''' This is the only handler that publishes a command. A result with a grammar and a confidence
    ''' of at least 0.5 stops recognition and stores its text in the shared Common field. A lower
    ''' confidence is announced aloud and the field is cleared. A result with no grammar just stops
    ''' recognition.
    ''' </summary>
    Private Sub SpeechRecognizedHandler(sender As Object, e As Microsoft.Speech.Recognition.SpeechRecognizedEventArgs)
        If e.Result IsNot Nothing Then
            If Not (e.Result.Grammar Is Nothing) Then
                If e.Result.Confidence >= minimalConfidenceRequired Then
                    ' Recognition is stopped before the text is published, so no second result can
                    ' overwrite the command.
                    SpeechRecognitionEngine.RecognizeAsyncStop()
                    Common.gsComandoRiconoscimentoVocale = e.Result.Text.ToString()
                    Dim GrammarName As String = e.Result.Grammar.Name
                Else
                    Speech.SayString("Non riconosciuto", 1)
                    StopRecognition()
                End If
            Else
                StopRecognition()
            End If

            Dim RecognizedText As String = e.Result.Text
        End If

    End Sub

    Private Sub RecognizeCompletedHandler(sender As Object, e As Microsoft.Speech.Recognition.RecognizeCompletedEventArgs)
        ' Only a clean completion counts. A timeout from silence or from unintelligible speech
        ' leaves completed unchanged.
        If e.Error Is Nothing AndAlso Not e.InitialSilenceTimeout AndAlso Not e.BabbleTimeout Then
            completed = True

        End If
    End Sub

End Class
