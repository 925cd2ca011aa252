''' <summary>
''' Sta al posto della stampa "raw" dello spooler di Windows (OpenPrinter/WritePrinter): i byte
''' del file vanno alla stampante così come sono. Se c'è il comando lp di CUPS il file va alla
''' coda della stampante con "lp -d stampante -o raw file"; altrimenti il lavoro è copiato nella
''' cartella &lt;temp&gt;/WinLucyPrinter/&lt;stampante&gt;/.
''' </summary>
Public Class RawPrinterHelper

    Private Shared Function PercorsoLocale(ByVal s As String) As String
        If IO.Path.DirectorySeparatorChar = "/"c Then Return s.Replace("\", "/")
        Return s
    End Function

    Private Shared Function TrovaLp() As String
        For Each sCartella As String In (If(Environment.GetEnvironmentVariable("PATH"), "")).Split(IO.Path.PathSeparator)
            If sCartella = "" Then Continue For
            Dim sLp As String = IO.Path.Combine(sCartella, "lp")
            If IO.File.Exists(sLp) Then Return sLp
        Next
        Return ""
    End Function

    ''' <summary>
    ''' True se il lavoro è stato consegnato alla coda (lp terminato con 0) o copiato nella
    ''' cartella di spool.
    ''' </summary>
    Public Shared Function SendFileToPrinter(ByVal szPrinterName As String, ByVal szFileName As String) As Boolean
        Try
            Dim sFile As String = PercorsoLocale(szFileName)
            If String.IsNullOrEmpty(szPrinterName) OrElse Not IO.File.Exists(sFile) Then Return False

            Dim sLp As String = TrovaLp()
            If sLp <> "" Then
                Dim psi As New ProcessStartInfo(sLp, "-d """ & szPrinterName.Replace("""", "") & """ -o raw """ & sFile & """")
                psi.UseShellExecute = False
                psi.CreateNoWindow = True
                psi.RedirectStandardError = True
                Using p As Process = Process.Start(psi)
                    Dim sErrore As String = p.StandardError.ReadToEnd()
                    p.WaitForExit()
                    If p.ExitCode = 0 Then Return True
                    Common.Log("RawPrinterHelper lp: " & sErrore)
                    Return False
                End Using
            End If

            Dim sNomeCartella As String = String.Join("_", szPrinterName.Split(IO.Path.GetInvalidFileNameChars()))
            Dim sCartella As String = IO.Path.Combine(IO.Path.Combine(IO.Path.GetTempPath(), "WinLucyPrinter"), sNomeCartella)
            IO.Directory.CreateDirectory(sCartella)
            Dim sLavoro As String = IO.Path.Combine(sCartella, DateTime.Now.ToString("yyyyMMdd_HHmmss_fff") & "_" & IO.Path.GetFileName(sFile))
            IO.File.Copy(sFile, sLavoro, True)
            Return True
        Catch ex As Exception
            Common.Log("RawPrinterHelper: " & ex.Message)
            Return False
        End Try
    End Function

End Class
