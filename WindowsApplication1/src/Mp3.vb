''' <summary>
''' Conversione dei file audio creati dall'editor (Crea Mp3) da WAV a MP3 con il programma lame.
''' </summary>
Module Mp3

    Private Function PercorsoLocale(ByVal s As String) As String
        If IO.Path.DirectorySeparatorChar = "/"c Then Return s.Replace("\", "/")
        Return s
    End Function

    ''' <summary>
    ''' Converte sFileWav in MP3. Senza sFileMp3 il file MP3 ha lo stesso nome con estensione
    ''' .mp3. Il WAV resta: lo cancella il chiamante. True se lame termina bene e l'MP3 esiste.
    ''' </summary>
    Public Function ConvertWav2Mp3(ByVal sFileWav As String, Optional ByVal sFileMp3 As String = "") As Boolean
        Try
            Dim sWav As String = PercorsoLocale(sFileWav)
            If Not IO.File.Exists(sWav) Then Return False
            Dim sMp3 As String
            If String.IsNullOrEmpty(sFileMp3) Then
                sMp3 = IO.Path.ChangeExtension(sWav, ".mp3")
            Else
                sMp3 = PercorsoLocale(sFileMp3)
            End If

            Dim psi As New ProcessStartInfo("lame", "--quiet -h """ & sWav & """ """ & sMp3 & """")
            psi.UseShellExecute = False
            psi.CreateNoWindow = True
            psi.RedirectStandardError = True
            Using p As Process = Process.Start(psi)
                Dim sErrore As String = p.StandardError.ReadToEnd()
                p.WaitForExit()
                If p.ExitCode <> 0 Then
                    Log("ConvertWav2Mp3: " & sErrore)
                    Return False
                End If
            End Using
            Return IO.File.Exists(sMp3)
        Catch ex As Exception
            Log("ConvertWav2Mp3: " & ex.Message)
            Return False
        End Try
    End Function

End Module
