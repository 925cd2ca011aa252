' Stand-in for Microsoft.Speech.Recognition (Microsoft Speech Platform SDK, Microsoft.Speech.dll):
' the grammar-based recogniser. There is no microphone here: the default audio device never
' hears anything, and EmulateRecognize(text) (a member of the real API) matches the text against
' the phrases of the loaded grammars and raises the events a spoken phrase would raise.
Imports System.ComponentModel
Imports System.Globalization

Namespace Microsoft.Speech.Recognition

    Public Enum RecognizeMode
        [Single] = 0
        Multiple = 1
    End Enum

    ''' <summary>A set of alternative phrases.</summary>
    Public Class Choices
        Friend ReadOnly Frasi As New List(Of String)

        Public Sub Add(ByVal ParamArray phrases As String())
            Frasi.AddRange(phrases)
        End Sub
    End Class

    ''' <summary>A sequence of Choices; its phrases are every combination, joined by spaces.</summary>
    Public Class GrammarBuilder
        Friend Frasi As New List(Of String) From {""}

        Public Property Culture As CultureInfo = CultureInfo.CurrentUICulture

        Public Sub Append(ByVal alternateChoices As Choices)
            Dim nuove As New List(Of String)
            For Each inizio As String In Frasi
                For Each scelta As String In alternateChoices.Frasi
                    nuove.Add((inizio & " " & scelta).Trim())
                Next
            Next
            Frasi = nuove
        End Sub
    End Class

    Public Class Grammar
        Friend ReadOnly Frasi As List(Of String)

        Public Property Name As String = ""

        Public Sub New(ByVal builder As GrammarBuilder)
            Frasi = New List(Of String)(builder.Frasi)
        End Sub
    End Class

    Public Class RecognitionResult
        Private ReadOnly _text As String
        Private ReadOnly _confidence As Single
        Private ReadOnly _grammar As Grammar

        Friend Sub New(ByVal text As String, ByVal confidence As Single, ByVal grammar As Grammar)
            _text = text
            _confidence = confidence
            _grammar = grammar
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return _text
            End Get
        End Property

        Public ReadOnly Property Confidence As Single
            Get
                Return _confidence
            End Get
        End Property

        ''' <summary>The grammar that matched; Nothing for a rejected phrase.</summary>
        Public ReadOnly Property Grammar As Grammar
            Get
                Return _grammar
            End Get
        End Property
    End Class

    Public Class RecognitionEventArgs
        Inherits EventArgs
        Private ReadOnly _result As RecognitionResult

        Friend Sub New(ByVal result As RecognitionResult)
            _result = result
        End Sub

        Public ReadOnly Property Result As RecognitionResult
            Get
                Return _result
            End Get
        End Property
    End Class

    Public Class SpeechRecognizedEventArgs
        Inherits RecognitionEventArgs
        Friend Sub New(ByVal result As RecognitionResult)
            MyBase.New(result)
        End Sub
    End Class

    Public Class SpeechRecognitionRejectedEventArgs
        Inherits RecognitionEventArgs
        Friend Sub New(ByVal result As RecognitionResult)
            MyBase.New(result)
        End Sub
    End Class

    Public Class SpeechHypothesizedEventArgs
        Inherits RecognitionEventArgs
        Friend Sub New(ByVal result As RecognitionResult)
            MyBase.New(result)
        End Sub
    End Class

    Public Class SpeechDetectedEventArgs
        Inherits EventArgs
    End Class

    Public Class RecognizeCompletedEventArgs
        Inherits AsyncCompletedEventArgs
        Private ReadOnly _result As RecognitionResult
        Private ReadOnly _inputStreamEnded As Boolean

        Friend Sub New(ByVal result As RecognitionResult, ByVal inputStreamEnded As Boolean, ByVal cancelled As Boolean)
            MyBase.New(Nothing, cancelled, Nothing)
            _result = result
            _inputStreamEnded = inputStreamEnded
        End Sub

        Public ReadOnly Property Result As RecognitionResult
            Get
                Return _result
            End Get
        End Property

        Public ReadOnly Property InputStreamEnded As Boolean
            Get
                Return _inputStreamEnded
            End Get
        End Property

        ''' <summary>Never True: the stand-in has no audio to time out on.</summary>
        Public ReadOnly Property InitialSilenceTimeout As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property BabbleTimeout As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The recogniser. RecognizeAsync starts listening (on the silent default device, it hears
    ''' nothing by itself); EmulateRecognize hands it a phrase. A phrase equal to one of a loaded
    ''' grammar's phrases (ignoring case and extra spaces) is recognised with Confidence 1,
    ''' anything else is rejected with Confidence 0. Events are raised on the caller's thread.
    ''' </summary>
    Public Class SpeechRecognitionEngine
        Implements IDisposable

        Public Event SpeechDetected As EventHandler(Of SpeechDetectedEventArgs)
        Public Event SpeechHypothesized As EventHandler(Of SpeechHypothesizedEventArgs)
        Public Event SpeechRecognized As EventHandler(Of SpeechRecognizedEventArgs)
        Public Event SpeechRecognitionRejected As EventHandler(Of SpeechRecognitionRejectedEventArgs)
        Public Event RecognizeCompleted As EventHandler(Of RecognizeCompletedEventArgs)

        Private ReadOnly _culture As CultureInfo
        Private ReadOnly _grammatiche As New List(Of Grammar)
        Private _ingressoImpostato As Boolean
        Private _inAscolto As Boolean
        Private _modo As RecognizeMode
        ''' <summary>While EmulateRecognize raises its events, a stop asked by a handler waits for the result.</summary>
        Private _inEmulazione As Boolean
        Private _stopRinviato As Boolean
        Private _rinvioFlussoFinito As Boolean
        Private _rinvioAnnullato As Boolean

        Public Sub New(ByVal culture As CultureInfo)
            _culture = culture
        End Sub

        Public Sub LoadGrammar(ByVal grammar As Grammar)
            If grammar Is Nothing Then Throw New ArgumentNullException("grammar")
            _grammatiche.Add(grammar)
        End Sub

        Public Sub SetInputToDefaultAudioDevice()
            _ingressoImpostato = True
        End Sub

        ''' <summary>No input: a recognition in progress ends as if its stream had ended.</summary>
        Public Sub SetInputToNull()
            _ingressoImpostato = False
            Termina(Nothing, True, False)
        End Sub

        Public Sub RecognizeAsync(ByVal mode As RecognizeMode)
            If Not _ingressoImpostato Then Throw New InvalidOperationException("No audio input is set.")
            If _inAscolto Then Throw New InvalidOperationException("Recognition is already in progress.")
            _modo = mode
            _inAscolto = True
        End Sub

        Public Sub RecognizeAsyncStop()
            Termina(Nothing, False, False)
        End Sub

        Public Sub RecognizeAsyncCancel()
            Termina(Nothing, False, True)
        End Sub

        ''' <summary>
        ''' Treats inputText as heard: raises SpeechDetected, SpeechHypothesized, then
        ''' SpeechRecognized or SpeechRecognitionRejected, and ends a single-mode RecognizeAsync
        ''' with RecognizeCompleted. Returns the result, or Nothing when rejected.
        ''' </summary>
        Public Function EmulateRecognize(ByVal inputText As String) As RecognitionResult
            Dim udito As String = String.Join(" ", If(inputText, "").Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries))
            Dim risultato As RecognitionResult = Nothing
            For Each g As Grammar In _grammatiche
                For Each frase As String In g.Frasi
                    If String.Compare(frase, udito, True, _culture) = 0 Then
                        risultato = New RecognitionResult(frase, 1.0F, g)
                        Exit For
                    End If
                Next
                If risultato IsNot Nothing Then Exit For
            Next

            _inEmulazione = True
            _stopRinviato = False
            Try
                RaiseEvent SpeechDetected(Me, New SpeechDetectedEventArgs())
                If risultato IsNot Nothing Then
                    RaiseEvent SpeechHypothesized(Me, New SpeechHypothesizedEventArgs(risultato))
                    RaiseEvent SpeechRecognized(Me, New SpeechRecognizedEventArgs(risultato))
                Else
                    RaiseEvent SpeechRecognitionRejected(Me, New SpeechRecognitionRejectedEventArgs(New RecognitionResult(udito, 0.0F, Nothing)))
                End If
            Finally
                _inEmulazione = False
            End Try
            If _stopRinviato Then
                Termina(risultato, _rinvioFlussoFinito, _rinvioAnnullato)
            ElseIf _modo = RecognizeMode.Single Then
                Termina(risultato, False, False)
            End If
            Return risultato
        End Function

        ''' <summary>Ends the recognition in progress, if any, raising RecognizeCompleted.</summary>
        Private Sub Termina(ByVal risultato As RecognitionResult, ByVal flussoFinito As Boolean, ByVal annullato As Boolean)
            If Not _inAscolto Then Return
            If _inEmulazione Then
                _stopRinviato = True
                _rinvioFlussoFinito = flussoFinito
                _rinvioAnnullato = annullato
                Return
            End If
            _inAscolto = False
            RaiseEvent RecognizeCompleted(Me, New RecognizeCompletedEventArgs(risultato, flussoFinito, annullato))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _inAscolto = False
        End Sub

    End Class

End Namespace
