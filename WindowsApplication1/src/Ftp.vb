Imports System.IO
Imports System.Net

''' <summary>
''' Accesso FTP dei giornali (Gazzettino, Messaggero, Mattino, Corriere Adriatico, L'Adige) con
''' FtpWebRequest, in modo passivo e binario. Gli URL con l'host del server FTP dei giornali, come
''' le schermate lo scrivono (il valore predefinito di My.Settings.ServerFtpGiornali, e per
''' L'Adige di ServerFtpLAdige), vanno all'indirizzo che quell'impostazione contiene. Ogni errore
''' è scritto nel log e dà False.
''' </summary>
Public Module Ftp

    ''' <summary>
    ''' Attesa massima (ms) della risposta del server a ogni richiesta: la ricerca dei giornali
    ''' prova dieci giorni di fila.
    ''' </summary>
    Private Const ATTESA_RISPOSTA_FTP As Integer = 20000

    ''' <summary>
    ''' True se il file dell'URL esiste sul server (MDTM ne dà la data: SIZE no, perché Mono lo
    ''' manda senza passare al modo binario). Un 550 vuol dire file assente; se il server non conosce
    ''' MDTM, si cerca il nome nell'elenco della cartella.
    ''' </summary>
    Public Function CheckIfFtpFileExists(ByVal sUrl As String, ByVal sUtente As String, ByVal sPassword As String) As Boolean
        Dim risposta As FtpWebResponse = Nothing
        Try
            Dim richiesta As FtpWebRequest = CreaRichiestaFtp(sUrl, sUtente, sPassword, WebRequestMethods.Ftp.GetDateTimestamp)
            risposta = CType(richiesta.GetResponse(), FtpWebResponse)
            Return True
        Catch ex As WebException
            Dim rispostaErrore As FtpWebResponse = TryCast(ex.Response, FtpWebResponse)
            If rispostaErrore IsNot Nothing Then
                Dim stato As FtpStatusCode = rispostaErrore.StatusCode
                rispostaErrore.Close()
                If stato = FtpStatusCode.CommandNotImplemented Or stato = FtpStatusCode.CommandSyntaxError Or stato = FtpStatusCode.ArgumentSyntaxError Then
                    Dim uriFile As New Uri(sUrl)
                    Dim sCartella As String = uriFile.GetLeftPart(UriPartial.Authority) & uriFile.AbsolutePath.Substring(0, uriFile.AbsolutePath.LastIndexOf("/") + 1)
                    Return CheckIfFtpFileExists_List(sCartella, Path.GetFileName(uriFile.AbsolutePath), sUtente, sPassword)
                End If
            End If
            Common.Log("CheckIfFtpFileExists " & sUrl & ": " & ex.Message)
            Return False
        Catch ex As Exception
            Common.Log("CheckIfFtpFileExists " & sUrl & ": " & ex.Message)
            Return False
        Finally
            If risposta IsNot Nothing Then risposta.Close()
        End Try
    End Function

    ''' <summary>
    ''' True se sNomeFile compare (senza distinguere maiuscole) nell'elenco dei nomi della cartella
    ''' sUrlCartella.
    ''' </summary>
    Public Function CheckIfFtpFileExists_List(ByVal sUrlCartella As String, ByVal sNomeFile As String, ByVal sUtente As String, ByVal sPassword As String) As Boolean
        Dim risposta As FtpWebResponse = Nothing
        Try
            If Not sUrlCartella.EndsWith("/") Then sUrlCartella &= "/"
            Dim richiesta As FtpWebRequest = CreaRichiestaFtp(sUrlCartella, sUtente, sPassword, WebRequestMethods.Ftp.ListDirectory)
            risposta = CType(richiesta.GetResponse(), FtpWebResponse)
            Using lettore As New StreamReader(risposta.GetResponseStream())
                Dim sRiga As String = lettore.ReadLine()
                While sRiga IsNot Nothing
                    ' Alcuni server danno il percorso intero: conta solo l'ultima parte.
                    sRiga = sRiga.Trim()
                    If String.Compare(sRiga.Substring(sRiga.LastIndexOf("/") + 1), sNomeFile, True) = 0 Then
                        Return True
                    End If
                    sRiga = lettore.ReadLine()
                End While
            End Using
            Return False
        Catch ex As Exception
            Common.Log("CheckIfFtpFileExists_List " & sUrlCartella & sNomeFile & ": " & ex.Message)
            Return False
        Finally
            If risposta IsNot Nothing Then risposta.Close()
        End Try
    End Function

    ''' <summary>
    ''' Scarica sUrlRemoto (o, se non è un URL completo, sServer + sUrlRemoto) nel file
    ''' sFileLocale, creandone la cartella. False se lo scaricamento non riesce: il file parziale
    ''' resta, e lo cancella il chiamante. Le "\" del percorso locale valgono come separatori anche
    ''' fuori da Windows.
    ''' </summary>
    Public Function DownloadFileFtpByIpAndCredentials(ByVal sFileLocale As String, ByVal sUrlRemoto As String, ByVal sServer As String, ByVal sUtente As String, ByVal sPassword As String) As Boolean
        Dim risposta As FtpWebResponse = Nothing
        Try
            If Not sUrlRemoto.ToLower.StartsWith("ftp://") Then
                sUrlRemoto = sServer.TrimEnd("/"c) & "/" & sUrlRemoto.TrimStart("/"c)
            End If
            Dim richiesta As FtpWebRequest = CreaRichiestaFtp(sUrlRemoto, sUtente, sPassword, WebRequestMethods.Ftp.DownloadFile)
            risposta = CType(richiesta.GetResponse(), FtpWebResponse)

            Dim sPercorso As String = sFileLocale.Replace("\"c, Path.DirectorySeparatorChar)
            Dim sCartella As String = Path.GetDirectoryName(sPercorso)
            If sCartella <> "" AndAlso Not Directory.Exists(sCartella) Then Directory.CreateDirectory(sCartella)
            Using flussoRemoto As Stream = risposta.GetResponseStream()
                Using flussoLocale As New FileStream(sPercorso, FileMode.Create, FileAccess.Write)
                    flussoRemoto.CopyTo(flussoLocale)
                End Using
            End Using
            Return True
        Catch ex As Exception
            Common.Log("DownloadFileFtpByIpAndCredentials " & sUrlRemoto & ": " & ex.Message)
            Return False
        Finally
            If risposta IsNot Nothing Then risposta.Close()
        End Try
    End Function

    Private Function CreaRichiestaFtp(ByVal sUrl As String, ByVal sUtente As String, ByVal sPassword As String, ByVal sMetodo As String) As FtpWebRequest
        Dim richiesta As FtpWebRequest = CType(WebRequest.Create(IndirizzoFtpGiornali(sUrl)), FtpWebRequest)
        richiesta.Method = sMetodo
        richiesta.Credentials = New NetworkCredential(sUtente, sPassword)
        richiesta.UseBinary = True
        richiesta.UsePassive = True
        richiesta.KeepAlive = False
        richiesta.Timeout = ATTESA_RISPOSTA_FTP
        Return richiesta
    End Function

    ''' <summary>
    ''' L'URL con l'host fisso di un server dei giornali (il valore predefinito di
    ''' My.Settings.ServerFtpGiornali o di ServerFtpLAdige) portato all'host e porta che
    ''' quell'impostazione contiene; ogni altro URL resta com'è.
    ''' </summary>
    Private Function IndirizzoFtpGiornali(ByVal sUrl As String) As Uri
        Dim uriOriginale As New Uri(sUrl)
        Dim sServerImpostato As String = ""
        For Each sImpostazione As String In New String() {"ServerFtpGiornali", "ServerFtpLAdige"}
            If String.Compare(uriOriginale.Host, CStr(My.Settings.Properties(sImpostazione).DefaultValue), True) = 0 Then
                sServerImpostato = CStr(My.Settings(sImpostazione))
            End If
        Next
        If String.IsNullOrEmpty(sServerImpostato) Then
            Return uriOriginale
        End If

        ' L'impostazione è "host" o "host:porta".
        Dim uriServer As New Uri("ftp://" & sServerImpostato.Trim().TrimEnd("/"c) & "/")
        Dim nuovo As New UriBuilder(uriOriginale)
        nuovo.Host = uriServer.Host
        nuovo.Port = uriServer.Port
        Return nuovo.Uri
    End Function

End Module
