Imports System.IO.Compression

''' <summary>
''' Reads tar archives directly from their 512-byte blocks, without any outside library, and
''' decompresses .gz files with GZipStream. Each tar entry starts with a 512-byte header whose first
''' 100 bytes hold the entry name and whose size field holds octal ASCII digits. The entry data
''' follows the header, padded to a whole number of blocks. The extract functions write entries
''' below the folder that holds the .tar file and keep their relative paths.
''' </summary>
Module Tar


    ''' <summary>
    ''' Decompress a file compressed in .gz format.
    ''' </summary>
    ''' <param name="fi">The file info of the .gz file.</param>
    ''' <returns>Boolean true = OK.</returns>
    Public Function DecompressFileGZ(ByVal fi As IO.FileInfo) As Boolean

        Try

            ' The extension check ignores case, so ".GZ" is accepted too. Any other extension
            ' returns False before any file is opened.
            If fi.Extension.ToString.ToLower <> ".gz" Then Return False

            Using fistream As IO.FileStream = fi.OpenRead()
                Dim CurrentName As String = fi.FullName
                ' The output name is the input path without its last extension, so "C:\d\a.tar.gz"
                ' becomes "C:\d\a.tar".
                Dim NewName As String = CurrentName.Remove(CurrentName.Length - fi.Extension.Length)

                ' File.Create replaces any existing file with that name, so an earlier output is
                ' overwritten.
                Using fstream As IO.FileStream = IO.File.Create(NewName)
                    ' CopyTo pulls decompressed bytes from the GZip stream until the compressed
                    ' input ends, and writes them all to the new file.
                    Dim decompressStream As New GZipStream(fistream, CompressionMode.Decompress)
                    decompressStream.CopyTo(fstream)
                    fistream.Close()
                    fstream.Close()
                End Using
            End Using
            Return True

        Catch ex As Exception
            ' Every failure, whether opening, creating or a corrupt GZip stream, gives the same
            ' False. The caller cannot tell which one happened.
            Return False
        End Try

    End Function

    'funzione che estrae dal file TAR senza l'uso della DLL 
    'un file nella memoria senza salvarlo in una cartella
    Public Function ExtractFileFromTarFileAsString(ByVal sTarFileNameCompleto As String, ByVal sFileName As String) As String
        Dim tarFile As System.IO.FileStream = Nothing
        Try

            Dim ris As String = ""

            Dim str As String
            Dim nByteLetti As Integer
            Dim dimensione As Integer
            Dim finetof As Boolean

            Dim cCifraDimensione As Char, sFN As String, safn(), sNFL As String
            Dim lpos As Integer
            Dim sdimensione As String
            Dim netto As Integer

            ris = ""
            tarFile = Nothing
            sdimensione = ""

            dimensione = 512
            ' FileMode.Open needs the archive to exist already. A missing file throws, and the
            ' handler below returns "".
            tarFile = New System.IO.FileStream(sTarFileNameCompleto, IO.FileMode.Open)

            '-----------------------------------------------------------
            Dim byteArray(dimensione) As Byte

            finetof = False
            Do
                ' Each pass reads one header block. When Read returns 0 at the end of the file,
                ' the loop ends.
                nByteLetti = tarFile.Read(byteArray, 0, dimensione)

                str = System.Text.Encoding.ASCII.GetString(byteArray)

                ' Only the 100-byte name field of the header is copied. The extra element of mf
                ' stays 0, so the decoded name always ends in at least one NUL, and TrimEnd
                ' removes it before the exact, case-insensitive comparison below.
                Dim mf(100) As Byte
                Dim cpos As Integer
                For cpos = 0 To 99
                    mf(cpos) = byteArray(cpos)
                Next
                sFN = System.Text.Encoding.ASCII.GetString(mf)

                'se è il file cercato
                If String.Compare(sFN.TrimEnd(Chr(0)), sFileName, True) = 0 Then

                    'segnalo che ho trovato il file e esco dal ciclo
                    finetof = True

                    Dim size As String = ""
                    ' The tar header keeps the entry size as octal ASCII digits starting at offset
                    ' 124. Bytes in this range that are not digits, such as NUL or space padding,
                    ' are skipped, so only the digits form the string.
                    For lpos = 123 To 134
                        cCifraDimensione = Chr(byteArray(lpos))
                        If cCifraDimensione >= "0" And cCifraDimensione <= "9" Then
                            size = size + Chr(byteArray(lpos))
                        End If
                    Next

                    If IsNumeric(size) Then
                        ' The digit string is first read as a decimal integer, and its text is
                        ' then read again in base 8. For example, "00000001750" gives 1750, which
                        ' as octal is 1000 bytes.
                        netto = CInt(size)
                        netto = Convert.ToInt32(netto, 8)
                    End If

                    Dim Mb(netto) As Byte

                    ' The entry data starts right after its header block, so exactly netto bytes
                    ' are read from the current stream position.
                    tarFile.Read(Mb, 0, netto)

                    Dim ss As String
                    Dim myascii As New System.Text.ASCIIEncoding()
                    ss = myascii.GetString(Mb)
                    ' Code page 28591 is ISO-8859-1, which maps every byte to the character with
                    ' the same value. Bytes above 127 therefore keep their accented letters, which
                    ' ASCII decoding would turn into "?".
                    str = System.Text.Encoding.GetEncoding(28591).GetString(Mb, 0, netto)

                    '------------------------
                    ris = str
                    '------------------------

                End If

            Loop Until (nByteLetti <= 0 Or finetof = True)
            '-----------------------------------------------------------

            'CHIUDO IL PTO DI LETTURA
            If Not IsNothing(tarFile) Then
                tarFile.Close()
                tarFile.Dispose()
            End If

            ' When no header name matches, ris stays "" and that is returned. A caller cannot tell
            ' this apart from an empty entry.
            Return ris

        Catch ex As Exception
            Try
                'CHIUDO IL PTO DI LETTURA
                If Not IsNothing(tarFile) Then
                    tarFile.Close()
                    tarFile.Dispose()
                End If
            Catch ex1 As Exception
            End Try
            ' On any error the stream is closed if it was opened, and "" is returned.
            Return ""
        End Try

    End Function

    'funzione che estrae dal file TAR senza l'uso della DLL 
    'senza fare altre prove sulle dimensioni rispetto al file del C#
    Public Function ExtractFileFromTarFile(ByVal sTarFileNameCompleto As String, ByVal sFileName As String) As Boolean
        Dim tarFile As System.IO.FileStream = Nothing
        Try

            Dim str As String
            Dim nByteLetti As Integer
            Dim dimensione As Integer
            Dim finetof As Boolean

            Dim cCifraDimensione As Char
            Dim lpos As Integer
            Dim netto As Integer

            dimensione = 512
            tarFile = New System.IO.FileStream(sTarFileNameCompleto, IO.FileMode.Open)

            Dim byteArray(dimensione) As Byte

            finetof = False
            Do
                nByteLetti = tarFile.Read(byteArray, 0, dimensione)
                str = System.Text.Encoding.ASCII.GetString(byteArray)

                Dim mf(100) As Byte
                Dim cpos As Integer
                For cpos = 0 To 99
                    mf(cpos) = byteArray(cpos)
                Next
                Dim sFN As String
                ' The name is decoded as UTF-8, so accented letters in entry names survive and can
                ' pass the character filter below.
                sFN = System.Text.Encoding.UTF8.GetString(mf)

                'se è il file cercato
                Dim sNomeVoce As String = sFN.TrimEnd(Chr(0)).ToLower
                ' An entry matches when its name, ignoring case, equals sFileName or ends with "/"
                ' plus sFileName. For example, "Website/pagine.xml" matches "pagine.xml". The raw
                ' name must also have no ".." segment.
                If (sNomeVoce = sFileName.ToLower Or sNomeVoce.EndsWith("/" + sFileName.ToLower)) And IsPercorsoSicuro(sFN) Then

                    'segnalo che ho trovato il file e esco dal ciclo
                    finetof = True

                    Dim size As String = ""
                    For lpos = 123 To 134
                        cCifraDimensione = Chr(byteArray(lpos))
                        If cCifraDimensione >= "0" And cCifraDimensione <= "7" Then
                            size = size + Chr(byteArray(lpos))
                        End If
                    Next

                    If IsNumeric(size) Then
                        netto = CInt(size)
                        ' This is the same two-step octal conversion as above. For example, "1750"
                        ' becomes 1000.
                        netto = Convert.ToInt32(netto, 8)
                    End If

                    'salvo la vera dimensione
                    Dim veraDimensione As Integer = netto

                    'se la dimensione non è multipla di 512 calcolo la dimensione da leggere
                    Dim mod512 As Integer = netto Mod 512
                    ' Tar data fills whole 512-byte blocks. For a 1000-byte entry, mod512 is 488,
                    ' so 1024 bytes are read while veraDimensione stays 1000.
                    If (mod512 > 0) Then netto = netto + (512 - mod512)

                    'se ho un file lo estraggo...
                    Dim Mb(netto) As Byte

                    ' Reading the padded length leaves the stream on the next header block. Only
                    ' the first veraDimensione bytes are written later.
                    tarFile.Read(Mb, 0, netto)

                    Dim ss As String
                    Dim myascii As New System.Text.ASCIIEncoding()
                    ss = myascii.GetString(Mb)

                    '------------------------
                    'scrivo il file in
                    Dim fsin As System.IO.FileStream = Nothing

                    'salvo dove faccio la write
                    Dim sPathSave As String
                    ' Extracted entries go under the folder that contains the .tar file.
                    sPathSave = System.IO.Path.GetDirectoryName(sTarFileNameCompleto)
                    If (sFN.StartsWith(".")) Then
                        ' A leading dot is removed, so "./Website/pagine.xml" becomes
                        ' "/Website/pagine.xml". The leading slash is trimmed later when the path
                        ' is joined.
                        sFN = sFN.Remove(0, 1)
                    End If

                    'per problema che mi scansona anche i caratteri fuori sequenza metto questo accorgimento
                    Dim sFileNameRelativoFile = ""
                    For i = 0 To sFN.Length - 1
                        Dim chh As Char = (sFN.Substring(i, 1))
                        ' Characters are copied until the first one outside this set of letters,
                        ' digits, some accented vowels and . : \ / _ -. The NUL padding after the
                        ' name ends the copy, and so does a space, so a name with a space is cut
                        ' at that space.
                        If (chh >= "0" And chh <= "9") Or (chh >= "a" And chh <= "z") Or (chh >= "A" And chh <= "Z") Or chh = "à" Or chh = "è" Or chh = "ì" Or chh = "ò" Or chh = "ù" Or chh = "é" Or chh = "." Or chh = ":" Or chh = "\" Or chh = "/" Or chh = "_" Or chh = "-" Then
                            sFileNameRelativoFile = sFileNameRelativoFile + chh
                        Else
                            Exit For
                        End If
                    Next

                    'ora ho il file esatto
                    sFileNameRelativoFile = sFileNameRelativoFile.Trim

                    If sFileNameRelativoFile <> "" Then

                        'trovo la dir
                        'se non ho il file, devo creare le dir
                        sFileNameRelativoFile = sFileNameRelativoFile.Replace("/", "\")

                        ' The relative name, now using backslashes, is appended to the archive
                        ' folder. For example, "C:\n" with "Website\pagine.xml" gives
                        ' "C:\n\Website\pagine.xml".
                        Dim sFileNameRelativo = Trim(sPathSave + "\" + sFileNameRelativoFile.TrimStart("\"c))
                        Dim lenfile As Integer = sFileNameRelativo.Length

                        ' GetDirectoryName runs before the trailing backslash is removed. For a
                        ' directory entry "C:\n\Website\" it returns "C:\n\Website", which then
                        ' equals the trimmed name, and the branch below treats the entry as a
                        ' folder.
                        Dim sDir As String = IO.Path.GetDirectoryName(sFileNameRelativo)
                        If (sFileNameRelativo.EndsWith("\")) Then
                            sFileNameRelativo = sFileNameRelativo.Remove(sFileNameRelativo.Length - 1, 1)
                        End If

                        ' When the name and its folder are equal, the entry is a directory and
                        ' only the folder is created. Otherwise the parent folder is created and
                        ' the file is written.
                        If sDir = sFileNameRelativo Then
                            If IO.Directory.Exists(sFileNameRelativo) = False Then
                                System.IO.Directory.CreateDirectory(sFileNameRelativo)
                            End If
                        Else
                            If System.IO.Directory.Exists(sDir) = False Then
                                System.IO.Directory.CreateDirectory(sDir)
                            End If
                            ' A file that already exists is left as it is and never overwritten
                            ' with the archive's copy.
                            If IO.File.Exists(sFileNameRelativo) = False Then

                                fsin = New System.IO.FileStream(sFileNameRelativo, IO.FileMode.Create)
                                Try
                                    ' Only the real size is written, so the block padding read
                                    ' into Mb never reaches the file.
                                    fsin.Write(Mb, 0, veraDimensione)
                                Finally
                                    'CHIUDO IL PTO DI SCRITTURA
                                    If Not IsNothing(fsin) Then
                                        fsin.Close()
                                        fsin.Dispose()
                                    End If
                                End Try

                            End If
                        End If
                    End If

                    '------------------------

                End If

            Loop Until (nByteLetti <= 0 Or finetof = True)

            'CHIUDO IL PTO DI LETTURA
            If Not IsNothing(tarFile) Then
                tarFile.Close()
                tarFile.Dispose()
            End If

            ' True means only that no exception occurred. It is also returned when no entry
            ' matched and nothing was written.
            Return True

        Catch ex As Exception

            Try
                'CHIUDO IL PTO DI LETTURA
                If Not IsNothing(tarFile) Then
                    tarFile.Close()
                    tarFile.Dispose()
                End If
            Catch ex1 As Exception
            End Try

            Return False

        End Try


    End Function

    'in questa funzione aggiungo l'estrazione dei files, restituisce il solito true or false
    Public Function ExtractALLFilesFromTarFile(ByVal sTarFileNameCompleto As String) As Boolean
        Dim tarFile As System.IO.FileStream = Nothing
        Try

            Dim str As String
            Dim nByteLetti As Integer
            Dim dimensione As Integer

            Dim cCifraDimensione As Char, sFN As String, safn(), sNFL As String
            Dim lpos As Integer
            Dim sdimensione As String
            Dim netto As Integer

            tarFile = Nothing
            sdimensione = ""

            dimensione = 512
            tarFile = New System.IO.FileStream(sTarFileNameCompleto, IO.FileMode.Open)

            '-----------------------------------------------------------
            Dim byteArray(dimensione) As Byte

            Do
                ' Every block that is read is treated as a header, and a data read follows it, so
                ' each entry in the archive is visited in turn until Read returns 0.
                nByteLetti = tarFile.Read(byteArray, 0, dimensione)

                str = System.Text.Encoding.ASCII.GetString(byteArray)

                Dim mf(100) As Byte
                Dim cpos As Integer
                For cpos = 0 To 99
                    mf(cpos) = byteArray(cpos)
                Next
                ' ASCII decoding turns any byte above 127 into "?", which the character filter
                ' rejects. A name with an accented letter is therefore cut at that letter.
                sFN = System.Text.Encoding.ASCII.GetString(mf)

                Dim size As String = ""
                For lpos = 123 To 134
                    cCifraDimensione = Chr(byteArray(lpos))
                    If cCifraDimensione >= "0" And cCifraDimensione <= "7" Then
                        size = size + Chr(byteArray(lpos))
                    End If
                Next

                If IsNumeric(size) Then
                    netto = CInt(size)
                    netto = Convert.ToInt32(netto, 8)
                End If

                'salvo la vera dimensione
                Dim veraDimensione As Integer = netto

                'se la dimensione non è multipla di 512 calcolo la dimensione da leggere
                Dim mod512 As Integer = netto Mod 512
                ' Same rounding as in ExtractFileFromTarFile. A size of 1000 reads 1024 bytes,
                ' which moves the stream to the next header.
                If (mod512 > 0) Then netto = netto + (512 - mod512)

                'se ho un file lo estraggo...
                Dim Mb(netto) As Byte

                ' This read consumes the data blocks of every entry, including entries that are
                ' not written, so the next pass starts on a header.
                tarFile.Read(Mb, 0, netto)

                Dim ss As String
                Dim myascii As New System.Text.ASCIIEncoding()
                ss = myascii.GetString(Mb)


                '------------------------
                'scrivo il file in
                Dim fsin As System.IO.FileStream = Nothing

                'salvo dove faccio la write
                Dim sPathSave As String
                sPathSave = System.IO.Path.GetDirectoryName(sTarFileNameCompleto)
                If (sFN.StartsWith(".")) Then
                    sFN = sFN.Remove(0, 1)
                End If

                'per problema che mi scansona anche i caratteri fuori sequenza metto questo accorgimento
                Dim sFileNameRelativoFile = ""
                For i = 0 To sFN.Length - 1
                    Dim chh As Char = (sFN.Substring(i, 1))
                    If (chh >= "0" And chh <= "9") Or (chh >= "a" And chh <= "z") Or (chh >= "A" And chh <= "Z") Or chh = "à" Or chh = "è" Or chh = "ì" Or chh = "ò" Or chh = "ù" Or chh = "é" Or chh = "." Or chh = ":" Or chh = "\" Or chh = "/" Or chh = "_" Or chh = "-" Then
                        sFileNameRelativoFile = sFileNameRelativoFile + chh
                    Else
                        Exit For
                    End If
                Next

                'ora ho il file esatto
                sFileNameRelativoFile = sFileNameRelativoFile.Trim

                ' Here the ".." check runs on the filtered name rather than on the raw header
                ' name. Empty names are skipped.
                If sFileNameRelativoFile <> "" And IsPercorsoSicuro(sFileNameRelativoFile) Then

                    'trovo la dir
                    sFileNameRelativoFile = sFileNameRelativoFile.Replace("/", "\")

                    Dim sFileNameRelativo = Trim(sPathSave + "\" + sFileNameRelativoFile.TrimStart("\"c))
                    Dim lenfile As Integer = sFileNameRelativo.Length

                    Dim sDir As String = IO.Path.GetDirectoryName(sFileNameRelativo)
                    If (sFileNameRelativo.EndsWith("\")) Then
                        sFileNameRelativo = sFileNameRelativo.Remove(sFileNameRelativo.Length - 1, 1)
                    End If

                    If sDir = sFileNameRelativo Then
                        If IO.Directory.Exists(sFileNameRelativo) = False Then
                            System.IO.Directory.CreateDirectory(sFileNameRelativo)
                        End If
                    Else
                        If System.IO.Directory.Exists(sDir) = False Then
                            System.IO.Directory.CreateDirectory(sDir)
                        End If

                        If IO.File.Exists(sFileNameRelativo) = False Then

                            ' FileMode.Create makes the file. The size check above has already
                            ' ruled out an existing file, so nothing is overwritten.
                            fsin = New System.IO.FileStream(sFileNameRelativo, IO.FileMode.Create)
                            fsin.Write(Mb, 0, veraDimensione)

                            'CHIUDO IL PTO DI SCRITTURA
                            If Not IsNothing(fsin) Then
                                fsin.Close()
                                fsin.Dispose()
                            End If

                        End If
                    End If
                End If

                '------------------------

            Loop Until nByteLetti <= 0

            'CHIUDO IL PTO DI LETTURA
            If Not IsNothing(tarFile) Then
                tarFile.Close()
                tarFile.Dispose()
            End If

            Return True

        Catch ex As Exception
            ' Unlike the other extract functions, an error here is shown to the user in a
            ' Messaggio dialog before False is returned.
            Dim msg As New Messaggio
            msg.sLabel = gsMsg_ErroreSpazio & ex.Message
            msg.ShowDialog()

            Try
                'CHIUDO IL PTO DI LETTURA
                If Not IsNothing(tarFile) Then
                    tarFile.Close()
                    tarFile.Dispose()
                End If
            Catch ex1 As Exception
            End Try

            Return False
        End Try

    End Function

    'in questa funzione aggiungo l'estrazione dei files in una cartella se c'è
    Public Function ExtractAllFilesFromFolder(ByVal sTarFileNameCompleto As String, ByVal sCartella As String) As Boolean

        Dim tarFile As System.IO.FileStream = Nothing

        Try

            Dim str As String
            Dim nByteLetti As Integer
            Dim dimensione As Integer

            Dim cCifraDimensione As Char, sFN As String, safn(), sNFL As String
            Dim lpos As Integer
            Dim sdimensione As String
            Dim netto As Integer

            sdimensione = ""

            dimensione = 512
            Try
                ' If opening fails, the error is only logged and tarFile stays Nothing. The first
                ' Read below then throws, and the outer handler shows the message and returns
                ' False.
                tarFile = New System.IO.FileStream(sTarFileNameCompleto, IO.FileMode.Open)
            Catch ex As Exception
                Common.Log(ex.Message + " " + ex.StackTrace.ToString)
            End Try

            '-----------------------------------------------------------
            Dim byteArray(dimensione) As Byte

            Do
                nByteLetti = tarFile.Read(byteArray, 0, dimensione)

                str = System.Text.Encoding.ASCII.GetString(byteArray)

                Dim mf(100) As Byte
                Dim cpos As Integer
                For cpos = 0 To 99
                    mf(cpos) = byteArray(cpos)
                Next
                ' Only entries whose name contains "/" plus sCartella plus "/" and also ".xml" are
                ' extracted, ignoring case. For example, with sCartella "01_NAZIONALE",
                ' "x/01_NAZIONALE/p1/titles.xml" qualifies.
                sFN = System.Text.Encoding.UTF8.GetString(mf)

                'se ho raggiunto la cartella e ho un XML
                If sFN.ToLower.Contains("/" + sCartella.ToLower + "/") And sFN.ToLower.Contains(".xml") And IsPercorsoSicuro(sFN) Then

                    Dim size As String = ""
                    For lpos = 123 To 134
                        cCifraDimensione = Chr(byteArray(lpos))
                        If cCifraDimensione >= "0" And cCifraDimensione <= "7" Then
                            size = size + Chr(byteArray(lpos))
                        End If
                    Next

                    If IsNumeric(size) Then
                        netto = CInt(size)
                        netto = Convert.ToInt32(netto, 8)
                    End If

                    'salvo la vera dimensione
                    Dim veraDimensione As Integer = netto

                    'se la dimensione non è multipla di 512 calcolo la dimensione da leggere
                    Dim mod512 As Integer = netto Mod 512
                    ' The padded length is computed only for matching entries, because only their
                    ' data is read in this loop.
                    If (mod512 > 0) Then netto = netto + (512 - mod512)

                    'se ho un file lo estraggo...
                    Dim Mb(netto) As Byte

                    ' The data read here includes the padding, so for a matched entry the next
                    ' pass starts on the following header.
                    tarFile.Read(Mb, 0, netto)

                    Dim ss As String
                    Dim myascii As New System.Text.ASCIIEncoding()
                    ss = myascii.GetString(Mb)


                    '------------------------
                    'scrivo il file in
                    Dim fsin As System.IO.FileStream = Nothing

                    'salvo dove faccio la write
                    Dim sPathSave As String
                    sPathSave = System.IO.Path.GetDirectoryName(sTarFileNameCompleto)
                    If (sFN.StartsWith(".")) Then
                        sFN = sFN.Remove(0, 1)
                    End If

                    'per problema che mi scansona anche i caratteri fuori sequenza metto questo accorgimento
                    Dim sFileNameRelativoFile = ""
                    For i = 0 To sFN.Length - 1
                        Dim chh As Char = (sFN.Substring(i, 1))
                        If (chh >= "0" And chh <= "9") Or (chh >= "a" And chh <= "z") Or (chh >= "A" And chh <= "Z") Or chh = "à" Or chh = "è" Or chh = "ì" Or chh = "ò" Or chh = "ù" Or chh = "é" Or chh = "." Or chh = ":" Or chh = "\" Or chh = "/" Or chh = "_" Or chh = "-" Then
                            sFileNameRelativoFile = sFileNameRelativoFile + chh
                        Else
                            Exit For
                        End If
                    Next

                    'ora ho il file esatto
                    sFileNameRelativoFile = sFileNameRelativoFile.Trim

                    If sFileNameRelativoFile <> "" Then

                        'trovo la dir
                        'se non ho il file, devo creare le dir
                        sFileNameRelativoFile = sFileNameRelativoFile.Replace("/", "\")

                        Dim sFileNameRelativo = Trim(sPathSave + "\" + sFileNameRelativoFile.TrimStart("\"c))
                        Dim lenfile As Integer = sFileNameRelativo.Length

                        Dim sDir As String = IO.Path.GetDirectoryName(sFileNameRelativo)
                        If (sFileNameRelativo.EndsWith("\")) Then
                            sFileNameRelativo = sFileNameRelativo.Remove(sFileNameRelativo.Length - 1, 1)
                        End If

                        If sDir = sFileNameRelativo Then
                            If IO.Directory.Exists(sFileNameRelativo) = False Then
                                System.IO.Directory.CreateDirectory(sFileNameRelativo)
                            End If
                        Else
                            If System.IO.Directory.Exists(sDir) = False Then
                                System.IO.Directory.CreateDirectory(sDir)
                            End If

                            ' Existing files are kept, so if the same edition is chosen again its
                            ' already extracted XML files are not rewritten.
                            If IO.File.Exists(sFileNameRelativo) = False Then

                                fsin = New System.IO.FileStream(sFileNameRelativo, IO.FileMode.Create)
                                Try
                                    fsin.Write(Mb, 0, veraDimensione)
                                Finally
                                    'CHIUDO IL PTO DI SCRITTURA
                                    If Not IsNothing(fsin) Then
                                        fsin.Close()
                                        fsin.Dispose()
                                    End If
                                End Try

                            End If
                        End If
                    End If

                End If

            Loop Until nByteLetti <= 0

            'CHIUDO IL PTO DI LETTURA
            If Not IsNothing(tarFile) Then
                tarFile.Close()
                tarFile.Dispose()
            End If

            Return True

        Catch ex As Exception
            ' The stack trace is added to the message shown, as well as the exception text.
            Dim msg As New Messaggio
            msg.sLabel = gsMsg_ErroreSpazio & ex.Message & " " & ex.StackTrace.ToString
            msg.ShowDialog()

            Try
                'CHIUDO IL PTO DI LETTURA
                If Not IsNothing(tarFile) Then
                    tarFile.Close()
                    tarFile.Dispose()
                End If
            Catch ex1 As Exception

            End Try

            Return False
        End Try

    End Function

    'verifica che il percorso non contenga segmenti verso la cartella superiore
    Private Function IsPercorsoSicuro(ByVal sPercorso As String) As Boolean
        ' The path is split on both slash kinds after trailing NULs are removed. Any segment equal
        ' to "..", even with spaces around it, gives False. For example, "a/../b.xml" is rejected,
        ' while "a/..b/c.xml" is accepted.
        For Each sParte As String In sPercorso.TrimEnd(Chr(0)).Split("/"c, "\"c)
            If sParte.Trim = ".." Then Return False
        Next
        Return True
    End Function


End Module
