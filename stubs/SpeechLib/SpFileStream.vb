' Stand-in for the SAPI 5 COM interop "SpeechLib": SpFileStream, a WAV file that an SpVoice
' writes into when it is its AudioOutputStream. espeak-ng's WAV output (22050 Hz, 16 bit, mono)
' is appended to it, and Close writes the final sizes into the header.
Imports System.IO

Namespace SpeechLib

    Public Class SpFileStream

        Private Const LUNGHEZZA_INTESTAZIONE As Integer = 44
        Private _file As FileStream

        ''' <summary>The create modes create or empty the file; the others open it for reading.</summary>
        Public Sub Open(ByVal FileName As String, Optional ByVal FileMode As SpeechStreamFileMode = SpeechStreamFileMode.SSFMOpenForRead, Optional ByVal DoEvents As Boolean = False)
            Close()
            If FileMode = SpeechStreamFileMode.SSFMCreate OrElse FileMode = SpeechStreamFileMode.SSFMCreateForWrite Then
                _file = New FileStream(FileName, IO.FileMode.Create, FileAccess.ReadWrite)
            Else
                _file = New FileStream(FileName, IO.FileMode.Open, FileAccess.Read)
            End If
        End Sub

        Public Sub Close()
            SyncLock Me
                If _file Is Nothing Then Return
                Try
                    If _file.CanWrite AndAlso _file.Length >= LUNGHEZZA_INTESTAZIONE Then
                        Dim w As New BinaryWriter(_file)
                        _file.Seek(4, SeekOrigin.Begin)
                        w.Write(CInt(_file.Length - 8))
                        _file.Seek(40, SeekOrigin.Begin)
                        w.Write(CInt(_file.Length - LUNGHEZZA_INTESTAZIONE))
                        w.Flush()
                    End If
                Finally
                    _file.Dispose()
                    _file = Nothing
                End Try
            End SyncLock
        End Sub

        ''' <summary>
        ''' Appends one espeak-ng WAV stream: its header only when the file is still empty, then
        ''' the samples.
        ''' </summary>
        Friend Sub Accoda(ByVal sorgente As Stream)
            Dim intestazione(LUNGHEZZA_INTESTAZIONE - 1) As Byte
            Dim letti As Integer = 0
            Do While letti < LUNGHEZZA_INTESTAZIONE
                Dim n As Integer = sorgente.Read(intestazione, letti, LUNGHEZZA_INTESTAZIONE - letti)
                If n <= 0 Then Return
                letti += n
            Loop
            SyncLock Me
                If _file Is Nothing Then
                    ' Not open: the output is read and dropped, so that espeak-ng can end.
                    sorgente.CopyTo(Stream.Null)
                    Return
                End If
                _file.Seek(0, SeekOrigin.End)
                If _file.Length = 0 Then _file.Write(intestazione, 0, LUNGHEZZA_INTESTAZIONE)
                sorgente.CopyTo(_file)
                _file.Flush()
            End SyncLock
        End Sub

    End Class

End Namespace
