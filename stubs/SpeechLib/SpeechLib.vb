' Stand-in for the SAPI 5 COM interop "SpeechLib" (Interop.SpeechLib over sapi.dll): the enums
' the program names, and EspeakNg, the bridge to Debian's espeak-ng command that SpVoice and
' SpObjectToken use for speaking, writing WAV files and listing the voices.
' Environment: WINLUCY_SPEECH_LOG names a file that gets one line per string spoken aloud;
' WINLUCY_SPEECH_SILENT (set to anything) keeps espeak-ng from speaking aloud (WAV files are
' still written).
Imports System.Diagnostics
Imports System.IO
Imports System.Text

Namespace SpeechLib

    Public Enum SpeechVoiceSpeakFlags
        SVSFDefault = 0
        SVSFlagsAsync = 1
        SVSFPurgeBeforeSpeak = 2
    End Enum

    Public Enum SpeechRunState
        SRSEDone = 1
        SRSEIsSpeaking = 2
    End Enum

    Public Enum SpRunState
        SPRS_DONE = 1
        SPRS_IS_SPEAKING = 2
    End Enum

    Public Enum SpeechStreamFileMode
        SSFMOpenForRead = 0
        SSFMOpenReadWrite = 1
        SSFMCreate = 2
        SSFMCreateForWrite = 3
    End Enum

    ' The enums below are only imported by the program (Bibbia.Ricerca.vb); none of their values is used.
    Public Enum SpeechVoiceEvents
        SVEStartInputStream = 2
        SVEEndInputStream = 4
        SVEWordBoundary = 32
    End Enum

    Public Enum SpeechVisemeType
        SVP_0 = 0
    End Enum

    Public Enum SpeechVisemeFeature
        SVF_None = 0
    End Enum

    Public Enum SpeechStreamSeekPositionType
        SSSPTRelativeToStart = 0
    End Enum

    Public Enum SpeechFormatType
        SFTInput = 0
    End Enum

    Public Enum SpeechDisplayAttributes
        SDA_No_Trailing_Space = 0
    End Enum

    Public Enum SpeechBookmarkOptions
        SBONone = 0
    End Enum

    Public Enum SpeechAudioFormatType
        SAFTDefault = -1
        SAFT22kHz16BitMono = 22
    End Enum

    ''' <summary>
    ''' Everything that talks to the espeak-ng command: the voice list (read once), starting one
    ''' espeak-ng per spoken text, the speech log for tests, and killing leftovers at exit.
    ''' </summary>
    Friend Module EspeakNg

        Private Const COMANDO As String = "espeak-ng"
        ''' <summary>SAPI Language attribute (hex LCID) of the espeak-ng languages that have one.</summary>
        Private Const TABELLA_LCID As String =
            "af=436 ar=401 bg=402 bs=141A ca=403 cmn=804 cs=405 cy=452 da=406 de=407 el=408 en-gb=809 " &
            "en-us=409 es=C0A es-419=580A et=425 eu=42D fi=40B fr-be=80C fr-ch=100C fr-fr=40C he=40D " &
            "hi=439 hr=41A hu=40E is=40F it=410 ja=411 ko=412 lt=427 lv=426 mk=42F nb=414 nl=413 pl=415 " &
            "pt=816 pt-br=416 ro=418 ru=419 sk=41B sl=424 sq=41C sr=81A sv=41D th=41E tr=41F uk=422 vi=42A"

        Private _voci As List(Of SpObjectToken)
        Private ReadOnly _lockVoci As New Object
        Private ReadOnly _lockLog As New Object
        Private ReadOnly _attivi As New List(Of Process)
        Private _uscitaRegistrata As Boolean

        ''' <summary>True when WINLUCY_SPEECH_SILENT is set: nothing is spoken aloud.</summary>
        Public ReadOnly Property Silenzioso As Boolean
            Get
                Return Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("WINLUCY_SPEECH_SILENT"))
            End Get
        End Property

        ''' <summary>
        ''' One token per espeak-ng language with a known LCID, in `espeak-ng --voices` order.
        ''' Empty when espeak-ng is missing or fails.
        ''' </summary>
        Public Function Voci() As List(Of SpObjectToken)
            SyncLock _lockVoci
                If _voci Is Nothing Then
                    _voci = New List(Of SpObjectToken)
                    Try
                        Dim lcid As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        For Each coppia As String In TABELLA_LCID.Split(" "c)
                            Dim parti() As String = coppia.Split("="c)
                            lcid(parti(0)) = parti(1)
                        Next
                        Dim psi As New ProcessStartInfo(COMANDO, "--voices")
                        psi.UseShellExecute = False
                        psi.RedirectStandardOutput = True
                        psi.RedirectStandardError = True
                        psi.StandardOutputEncoding = Encoding.UTF8
                        Using p As Process = Process.Start(psi)
                            p.BeginErrorReadLine()
                            Dim testo As String = p.StandardOutput.ReadToEnd()
                            p.WaitForExit(10000)
                            Dim visti As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                            For Each riga As String In testo.Split(New Char() {ControlChars.Lf, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
                                ' Pty Language Age/Gender VoiceName File [Other Languages]
                                Dim campi() As String = riga.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                                If campi.Length < 4 OrElse campi(0) = "Pty" Then Continue For
                                Dim lingua As String = campi(1)
                                If Not lcid.ContainsKey(lingua) OrElse visti.Contains(lingua) Then Continue For
                                visti.Add(lingua)
                                Dim nome As String = campi(3).Replace("_", " ").Trim()
                                _voci.Add(New SpObjectToken(lingua, lcid(lingua), "eSpeak NG " & nome))
                            Next
                        End Using
                    Catch ex As Exception
                        ' espeak-ng missing: no voices.
                        _voci.Clear()
                    End Try
                End If
                Return _voci
            End SyncLock
        End Function

        ''' <summary>SAPI Rate (-10..10) to espeak-ng words per minute (175 at 0, x3 at 10).</summary>
        Public Function ParoleAlMinuto(ByVal rate As Integer) As Integer
            Dim wpm As Integer = CInt(175 * Math.Pow(3, rate / 10.0))
            Return Math.Max(80, Math.Min(450, wpm))
        End Function

        ''' <summary>
        ''' Starts espeak-ng reading the text from stdin, aloud or (suWave) as WAV on stdout.
        ''' Returns Nothing when espeak-ng cannot be started.
        ''' </summary>
        Public Function Avvia(ByVal lingua As String, ByVal wpm As Integer, ByVal ampiezza As Integer, ByVal suWave As Boolean) As Process
            Try
                Dim args As String = "-s " & wpm & " -a " & ampiezza
                If Not String.IsNullOrEmpty(lingua) Then args = "-v " & lingua & " " & args
                If suWave Then args &= " --stdout"
                Dim psi As New ProcessStartInfo(COMANDO, args)
                psi.UseShellExecute = False
                psi.RedirectStandardInput = True
                psi.RedirectStandardOutput = suWave
                psi.RedirectStandardError = True
                Dim p As Process = Process.Start(psi)
                p.BeginErrorReadLine()
                SyncLock _attivi
                    _attivi.Add(p)
                    If Not _uscitaRegistrata Then
                        _uscitaRegistrata = True
                        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf FermaTutti
                    End If
                End SyncLock
                Return p
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Sub Terminato(ByVal p As Process)
            SyncLock _attivi
                _attivi.Remove(p)
            End SyncLock
        End Sub

        Private Sub FermaTutti(ByVal sender As Object, ByVal e As EventArgs)
            SyncLock _attivi
                For Each p As Process In _attivi
                    Try
                        p.Kill()
                    Catch ex As Exception
                    End Try
                Next
                _attivi.Clear()
            End SyncLock
        End Sub

        ''' <summary>Appends the string as one line to the WINLUCY_SPEECH_LOG file, when set.</summary>
        Public Sub Registra(ByVal testo As String)
            Dim percorso As String = Environment.GetEnvironmentVariable("WINLUCY_SPEECH_LOG")
            If String.IsNullOrEmpty(percorso) Then Return
            Try
                Dim riga As String = testo.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ")
                SyncLock _lockLog
                    File.AppendAllText(percorso, riga & Environment.NewLine, New UTF8Encoding(False))
                End SyncLock
            Catch ex As Exception
            End Try
        End Sub

    End Module

End Namespace
