Imports System.IO
Imports System.Management
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Attivazione della licenza FineReader su questo computer (Form1.InitFineReader). Il codice di
''' sistema viene dagli ID di processore e scheda madre; il codice di attivazione dal codice di
''' sistema e dal numero di licenza runtime (Common.FRE_RUNTIME_LICENSE_NUMBER). Il file di
''' licenza, in CARTELLA_IMPOSTAZIONI, tiene il numero di licenza e il codice di attivazione di
''' questo computer: vale solo se entrambi corrispondono. Senza numero di licenza nessun codice
''' è valido.
''' </summary>
Module LicenzaFRE

    Private Const NOME_FILE_LICENZA_FRE As String = "licenzaFRE.wlc"
    Private Const CIFRE_CODICE As Integer = 12

    Private Function NomeFileLicenzaFRE() As String
        Return CARTELLA_IMPOSTAZIONI & "\" & NOME_FILE_LICENZA_FRE
    End Function

    Private Function NumeroLicenzaRuntime() As String
        If FRE_RUNTIME_LICENSE_NUMBER Is Nothing Then Return ""
        Return CStr(FRE_RUNTIME_LICENSE_NUMBER).Trim()
    End Function

    ''' <summary>
    ''' Legge il file di licenza: numero di licenza e codice di attivazione. False se manca o non
    ''' si legge.
    ''' </summary>
    Private Function LeggiLicenzaFRE(ByRef sChiave As String, ByRef sCodiceAttivazione As String) As Boolean
        Dim ff_binary As BinaryReader = Nothing
        Try
            If String.IsNullOrEmpty(CARTELLA_IMPOSTAZIONI) Then Return False
            If Not IO.File.Exists(NomeFileLicenzaFRE()) Then Return False
            ff_binary = New BinaryReader(New FileStream(NomeFileLicenzaFRE(), FileMode.Open, FileAccess.Read))
            sChiave = ff_binary.ReadString()
            sCodiceAttivazione = ff_binary.ReadString()
            ff_binary.Close()
            Return True
        Catch ex As Exception
            If ff_binary IsNot Nothing Then ff_binary.Close()
            Return False
        End Try
    End Function

    Public Function CheckIfFRELicenseExist() As Boolean
        Dim sChiave As String = ""
        Dim sCodice As String = ""
        If Not LeggiLicenzaFRE(sChiave, sCodice) Then Return False
        Return sChiave <> "" And sCodice <> ""
    End Function

    ''' <summary>
    ''' Vero solo se il file porta il numero di licenza del programma e il codice di attivazione
    ''' calcolato per questo computer con quel numero.
    ''' </summary>
    Public Function CheckActivationLicenseCodeFRE() As Boolean
        Dim sChiave As String = ""
        Dim sCodice As String = ""
        If Not LeggiLicenzaFRE(sChiave, sCodice) Then Return False
        Dim sNumeroLicenza As String = NumeroLicenzaRuntime()
        If sNumeroLicenza = "" Or sChiave <> sNumeroLicenza Then Return False
        Dim sAttesa As String = GenerateActivationCode(GenerateSystemCode(GetProcessorID(), GetMainBoardID()), sNumeroLicenza)
        If sAttesa = "" Then Return False
        Return String.Equals(sCodice, sAttesa, StringComparison.Ordinal)
    End Function

    Private Function LeggiWmi(ByVal sClasse As String, ByVal sProprieta As String) As String
        Try
            Using searcher As New ManagementObjectSearcher("SELECT " & sProprieta & " FROM " & sClasse)
                For Each mo As ManagementObject In searcher.Get()
                    Dim v As Object = mo(sProprieta)
                    If v IsNot Nothing AndAlso CStr(v).Trim() <> "" Then
                        Return CStr(v).Trim()
                    End If
                Next
            End Using
        Catch ex As Exception
            Log("LicenzaFRE WMI " & sClasse & ": " & ex.Message)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' ID del processore da WMI; "" se WMI non risponde (come su Mono).
    ''' </summary>
    Public Function GetProcessorID() As String
        Return LeggiWmi("Win32_Processor", "ProcessorId")
    End Function

    ''' <summary>
    ''' Numero di serie della scheda madre da WMI; "" se WMI non risponde.
    ''' </summary>
    Public Function GetMainBoardID() As String
        Return LeggiWmi("Win32_BaseBoard", "SerialNumber")
    End Function

    ''' <summary>
    ''' Hash SHA-256 del testo ridotto a CIFRE_CODICE cifre decimali, facili da leggere e scrivere.
    ''' </summary>
    Private Function CodiceNumerico(ByVal s As String) As String
        Dim hash() As Byte
        Using sha As SHA256 = SHA256.Create()
            hash = sha.ComputeHash(Encoding.UTF8.GetBytes(s))
        End Using
        Dim n As ULong = BitConverter.ToUInt64(hash, 0) Mod CULng(10 ^ CIFRE_CODICE)
        Return n.ToString().PadLeft(CIFRE_CODICE, "0"c)
    End Function

    Public Function GenerateSystemCode(ByVal sProcessorID As String, ByVal sMainBoardID As String) As String
        Return CodiceNumerico("SYS|" & If(sProcessorID, "").Trim().ToUpperInvariant() & "|" & If(sMainBoardID, "").Trim().ToUpperInvariant())
    End Function

    ''' <summary>
    ''' Il codice di attivazione per un codice di sistema e un numero di licenza; "" (che nessun
    ''' inserimento eguaglia) se uno dei due manca.
    ''' </summary>
    Public Function GenerateActivationCode(ByVal sSystemCode As String, ByVal sLicenseKey As String) As String
        If String.IsNullOrEmpty(sSystemCode) OrElse String.IsNullOrEmpty(sLicenseKey) Then Return ""
        Return CodiceNumerico("ACT|" & sSystemCode & "|" & sLicenseKey)
    End Function

    ''' <summary>
    ''' Salva il numero di licenza con il codice di attivazione di questo computer.
    ''' </summary>
    Public Function SaveLicenseFRE(ByVal sLicenseKey As String) As Boolean
        Dim f_binary As BinaryWriter = Nothing
        Try
            If String.IsNullOrEmpty(sLicenseKey) Then Return False
            If String.IsNullOrEmpty(CARTELLA_IMPOSTAZIONI) Then Return False
            Dim sCodice As String = GenerateActivationCode(GenerateSystemCode(GetProcessorID(), GetMainBoardID()), sLicenseKey)
            If sCodice = "" Then Return False
            If Not IO.Directory.Exists(CARTELLA_IMPOSTAZIONI) Then IO.Directory.CreateDirectory(CARTELLA_IMPOSTAZIONI)
            If IO.File.Exists(NomeFileLicenzaFRE()) Then IO.File.Delete(NomeFileLicenzaFRE())
            f_binary = New BinaryWriter(New FileStream(NomeFileLicenzaFRE(), FileMode.CreateNew, FileAccess.ReadWrite))
            f_binary.Write(sLicenseKey)
            f_binary.Write(sCodice)
            f_binary.Close()
            Return True
        Catch ex As Exception
            If f_binary IsNot Nothing Then f_binary.Close()
            Log("SaveLicenseFRE: " & ex.Message)
            Return False
        End Try
    End Function

End Module
