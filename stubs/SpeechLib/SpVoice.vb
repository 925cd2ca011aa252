' Stand-in for the SAPI 5 COM interop "SpeechLib": SpVoice, the text-to-speech voice. Each
' spoken text is handed to Debian's espeak-ng (aloud, or as WAV into AudioOutputStream). Texts
' are spoken in order by one background thread per voice; Word events are estimated from the
' rate while espeak-ng speaks, and EndStream follows each text. Events are raised on the
' synchronization context of the thread that called Speak (the UI thread in the program).
Imports System.Diagnostics
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace SpeechLib

    Public Interface ISpeechVoiceStatus
        ReadOnly Property RunningState As SpeechRunState
    End Interface

    Public Class SpVoice

        Public Event Word(ByVal StreamNumber As Integer, ByVal StreamPosition As Object, ByVal CharacterPosition As Integer, ByVal Length As Integer)
        Public Event EndStream(ByVal StreamNumber As Integer, ByVal StreamPosition As Object)

        ''' <summary>Bytes of 22050 Hz 16 bit audio per millisecond, for the stream positions.</summary>
        Private Const BYTE_PER_MS As Double = 44.1

        ''' <summary>One text waiting to be spoken, with the settings of the moment of Speak.</summary>
        Private Class Richiesta
            Public Testo As String
            Public Numero As Integer
            Public Lingua As String
            Public ParoleAlMinuto As Integer
            Public Ampiezza As Integer
            Public Flusso As SpFileStream
            Public Contesto As SynchronizationContext
        End Class

        Private Class Stato
            Implements ISpeechVoiceStatus
            Private ReadOnly _stato As SpeechRunState
            Public Sub New(ByVal stato As SpeechRunState)
                _stato = stato
            End Sub
            Public ReadOnly Property RunningState As SpeechRunState Implements ISpeechVoiceStatus.RunningState
                Get
                    Return _stato
                End Get
            End Property
        End Class

        Private ReadOnly _lock As New Object
        Private ReadOnly _coda As New Queue(Of Richiesta)
        Private ReadOnly _finito As New ManualResetEvent(True)
        Private _lavoratoreAttivo As Boolean
        Private _processo As Process
        ''' <summary>Raised by every purge, so that the text being spoken stops raising Word events.</summary>
        Private _generazione As Integer
        Private _ultimoNumero As Integer
        Private _volume As Integer = 100
        Private _rate As Integer = 0

        ''' <summary>The voice in use; Nothing means the one of the current UI culture, if any.</summary>
        Public Property Voice As SpObjectToken

        ''' <summary>When set to an opened SpFileStream, Speak writes WAV there instead of speaking.</summary>
        Public Property AudioOutputStream As SpFileStream

        ''' <summary>0..100, handed to espeak-ng as its amplitude.</summary>
        Public Property Volume As Integer
            Get
                Return _volume
            End Get
            Set(ByVal value As Integer)
                _volume = Math.Max(0, Math.Min(100, value))
            End Set
        End Property

        ''' <summary>-10..10, handed to espeak-ng as words per minute (0 = 175).</summary>
        Public Property Rate As Integer
            Get
                Return _rate
            End Get
            Set(ByVal value As Integer)
                _rate = Math.Max(-10, Math.Min(10, value))
            End Set
        End Property

        ''' <summary>Every voice; the attribute filters are not applied (the program passes none).</summary>
        Public Function GetVoices(Optional ByVal RequiredAttributes As String = "", Optional ByVal OptionalAttributes As String = "") As ISpeechObjectTokens
            Return New SpObjectTokens(EspeakNg.Voci())
        End Function

        Public ReadOnly Property Status As ISpeechVoiceStatus
            Get
                Return New Stato(If(_finito.WaitOne(0), SpeechRunState.SRSEDone, SpeechRunState.SRSEIsSpeaking))
            End Get
        End Property

        ''' <summary>
        ''' Queues the text and returns its stream number. SVSFPurgeBeforeSpeak first drops the
        ''' queue and kills the espeak-ng speaking now; without SVSFlagsAsync it waits until the
        ''' queue is done. An empty text only purges.
        ''' </summary>
        Public Function Speak(ByVal Text As String, Optional ByVal Flags As SpeechVoiceSpeakFlags = SpeechVoiceSpeakFlags.SVSFDefault) As Integer
            If (Flags And SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak) <> 0 Then
                Purge()
            End If
            If String.IsNullOrEmpty(Text) Then
                Return 0
            End If

            Dim r As New Richiesta
            r.Testo = Text
            r.Lingua = LinguaInUso()
            r.ParoleAlMinuto = EspeakNg.ParoleAlMinuto(_rate)
            r.Ampiezza = _volume
            r.Flusso = AudioOutputStream
            r.Contesto = SynchronizationContext.Current
            If r.Flusso Is Nothing Then
                EspeakNg.Registra(Text)
            End If

            SyncLock _lock
                _ultimoNumero += 1
                r.Numero = _ultimoNumero
                _coda.Enqueue(r)
                _finito.Reset()
                If Not _lavoratoreAttivo Then
                    _lavoratoreAttivo = True
                    Dim t As New Thread(AddressOf Lavora)
                    t.IsBackground = True
                    t.Start()
                End If
            End SyncLock

            If (Flags And SpeechVoiceSpeakFlags.SVSFlagsAsync) = 0 Then
                WaitUntilDone(-1)
            End If
            Return r.Numero
        End Function

        ''' <summary>True when everything queued has been spoken; -1 waits without limit.</summary>
        Public Function WaitUntilDone(ByVal msTimeout As Integer) As Boolean
            Return _finito.WaitOne(If(msTimeout < 0, Timeout.Infinite, msTimeout))
        End Function

        Private Sub Purge()
            SyncLock _lock
                _coda.Clear()
                _generazione += 1
                If _processo IsNot Nothing Then
                    Try
                        _processo.Kill()
                    Catch ex As Exception
                    End Try
                End If
            End SyncLock
        End Sub

        Private Function LinguaInUso() As String
            If Voice IsNot Nothing Then
                Return Voice.Lingua
            End If
            Dim lcid As String = Convert.ToString(CultureInfo.CurrentUICulture.LCID, 16)
            For Each v As SpObjectToken In EspeakNg.Voci()
                If String.Equals(v.GetAttribute("Language"), lcid, StringComparison.OrdinalIgnoreCase) Then
                    Return v.Lingua
                End If
            Next
            Return ""
        End Function

        Private Sub Lavora()
            Do
                Dim r As Richiesta
                Dim generazione As Integer
                SyncLock _lock
                    If _coda.Count = 0 Then
                        _lavoratoreAttivo = False
                        _finito.Set()
                        Return
                    End If
                    r = _coda.Dequeue()
                    generazione = _generazione
                End SyncLock
                Dim posizione As Long = 0
                Try
                    posizione = Pronuncia(r, generazione)
                Catch ex As Exception
                End Try
                Dim fine As Long = posizione
                Solleva(r.Contesto, Sub() RaiseEvent EndStream(r.Numero, CObj(fine)))
            Loop
        End Sub

        ''' <summary>Speaks (or writes) one text; returns the estimated end position in bytes.</summary>
        Private Function Pronuncia(ByVal r As Richiesta, ByVal generazione As Integer) As Long
            Dim parole As MatchCollection = Regex.Matches(r.Testo, "\S+")
            Dim suWave As Boolean = r.Flusso IsNot Nothing
            Dim p As Process = Nothing
            If suWave OrElse Not EspeakNg.Silenzioso Then
                SyncLock _lock
                    If generazione <> _generazione Then Return 0
                    p = EspeakNg.Avvia(r.Lingua, r.ParoleAlMinuto, r.Ampiezza, suWave)
                    _processo = p
                End SyncLock
            End If

            If p Is Nothing Then
                ' Silent (or no espeak-ng): every word at once.
                For Each m As Match In parole
                    SollevaParola(r, 0, m)
                Next
                Return 0
            End If

            Dim orologio As Stopwatch = Stopwatch.StartNew()
            Try
                ' stdin is written by its own thread: a long text must not block the reading of
                ' the WAV output, nor the word timing.
                Dim testo As Byte() = New UTF8Encoding(False).GetBytes(r.Testo & vbLf)
                Dim scrittore As New Thread(Sub()
                                                Try
                                                    p.StandardInput.BaseStream.Write(testo, 0, testo.Length)
                                                    p.StandardInput.Close()
                                                Catch ex As Exception
                                                End Try
                                            End Sub)
                scrittore.IsBackground = True
                scrittore.Start()

                If suWave Then
                    For Each m As Match In parole
                        SollevaParola(r, 0, m)
                    Next
                    r.Flusso.Accoda(p.StandardOutput.BaseStream)
                Else
                    ' Word k is due k * 60000 / wpm ms after the start. Once espeak-ng has ended
                    ' (ALSA's null device ends it at once) the rest follow at once; a purge ends them.
                    Dim msPerParola As Double = 60000.0 / r.ParoleAlMinuto
                    For k As Integer = 0 To parole.Count - 1
                        Dim attesa As Integer = CInt(Math.Max(0, k * msPerParola - orologio.ElapsedMilliseconds))
                        p.WaitForExit(attesa)
                        If generazione <> _generazione Then
                            Exit For
                        End If
                        SollevaParola(r, CLng(orologio.ElapsedMilliseconds * BYTE_PER_MS), parole(k))
                    Next
                End If
                p.WaitForExit()
            Finally
                Try
                    If Not p.HasExited Then p.Kill()
                Catch ex As Exception
                End Try
                SyncLock _lock
                    If _processo Is p Then _processo = Nothing
                End SyncLock
                EspeakNg.Terminato(p)
                p.Dispose()
            End Try
            Return CLng(orologio.ElapsedMilliseconds * BYTE_PER_MS)
        End Function

        Private Sub SollevaParola(ByVal r As Richiesta, ByVal posizione As Long, ByVal m As Match)
            Dim inizio As Integer = m.Index
            Dim lunghezza As Integer = m.Length
            Solleva(r.Contesto, Sub() RaiseEvent Word(r.Numero, CObj(posizione), inizio, lunghezza))
        End Sub

        ''' <summary>
        ''' Raises on the caller's context when there is one, else on this thread. An exception
        ''' from a handler is dropped, so that it cannot end the program's message loop.
        ''' </summary>
        Private Shared Sub Solleva(ByVal contesto As SynchronizationContext, ByVal azione As Action)
            Dim sicura As SendOrPostCallback = Sub(o)
                                                   Try
                                                       azione()
                                                   Catch ex As Exception
                                                   End Try
                                               End Sub
            Try
                If contesto IsNot Nothing Then
                    contesto.Post(sicura, Nothing)
                Else
                    sicura(Nothing)
                End If
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Namespace
