' Reads and writes the program's settings files and provides a few small input and lookup helpers.
' Each loader opens a binary file, reads its fields in a fixed order with a BinaryReader into
' module-level variables, and returns False when the file is missing or a required read fails. The
' save functions delete the file and write the same fields in the same order, so a loader and its
' saver must change together, field for field and type for type. Account settings are the
' exception: they go through an EMAIL_ACCOUNT value, with string fields passed through
' EncryptString and DecryptString. The other helpers ask the user for a time or a municipality
' through SelezionaStringaInLista dialogs, look up a municipality's code in a local database, turn
' day and month numbers into localized names, and check e-mail text with a regular expression.
Option Explicit On
Imports System.ServiceModel
Imports System.Speech.Synthesis
Imports System.Data.OleDb
Imports System.IO
Imports System.Management
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Net.Security
Imports System.Web
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Data.SqlClient
Partial Module Common
    ''' <summary>
    ''' Asks for an hour and then a minute that are not earlier than the current time. It returns
    ''' False only when the hour list is escaped; escaping the minute list goes back to the hour
    ''' list. For example, at 14:37 the hours offered are 14 to 23. Choosing 14 offers minutes 37 to
    ''' 59, and choosing 15 offers 0 to 59. hh is written as soon as an hour is chosen, even if the
    ''' minute step is later abandoned.
    ''' </summary>
    Function RichiediOraDelGiornoDaAdesso(ByRef hh As Integer, ByRef mm As Integer) As Boolean
        Dim cnt, ir As Integer
        Dim s, stmp As String
        Dim sta As SelezionaStringaInLista
        cnt = 0
        s = ""
        stmp = ""
        While (True)
            ' The current hour is read again on each pass, so the list is rebuilt from the clock
            ' whenever the user comes back from the minute step.
            Dim hh_att As Integer = Now.Hour
            sta = New SelezionaStringaInLista()
            sta.sLabel = gsMsg_SelOraSpazio
            ' The list is sized for indices 0 to 24, and only the slots from the current hour to
            ' 23 are filled, so each slot's index equals the hour it shows.
            ReDim Preserve sta.stringhe(24)
            For i = hh_att To 23
                sta.stringhe(i) = i
            Next
            ' After an escape from the minute list, cnt holds the index of the previous hour
            ' choice, so that hour is preselected. On the first pass the selection is 0.
            If cnt <> 0 Then
                sta.iElemToSelect = cnt
            Else
                sta.iElemToSelect = 0
            End If
            sta.ShowDialog()
            If sta.escape Then
                RichiediOraDelGiornoDaAdesso = False
                Exit Function
            End If
            cnt = sta.iResult
            s = sta.sResult
            ' The hour comes from the chosen text, not from the index, so it stays correct however
            ' the slots are laid out.
            hh = CInt(s)

            'Ora i minuti
            Dim mm_att As Integer
            ' Minutes start at the current minute only when the chosen hour is the current hour.
            ' Any later hour allows the whole range.
            If hh = hh_att Then
                mm_att = Now.Minute
            Else
                mm_att = 0
            End If
            Dim sta1 As New SelezionaStringaInLista()
            sta1.sLabel = gsMsg_SelMinutiSpazio
            ReDim Preserve sta1.stringhe(59)
            For i = mm_att To 59
                sta1.stringhe(i) = i
            Next
            sta1.ShowDialog()

            If sta1.escape Then
                ' An escape here restarts the loop and asks for the hour again, instead of leaving
                ' the function.
                Continue While
            End If
            ir = sta1.iResult
            stmp = sta1.sResult
            mm = CInt(stmp)
            Exit While
        End While
        RichiediOraDelGiornoDaAdesso = True
    End Function
    ''' <summary>
    ''' Lists every row of the Comuni table in a selection dialog and returns the chosen name.
    ''' Column index 1, the second column, gives the text shown for each row.
    ''' </summary>
    Function RichiediComune() As String
        Dim dbComuni As String = ""
        dbComuni = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=comuni.mdb"

        Dim connectionComuni As New OleDbConnection(dbComuni)
        Dim queryComuni As String = "SELECT * FROM Comuni"

        'Creo un command per effettuare la query sul db
        Dim commandComuni As New OleDbCommand(queryComuni, connectionComuni)


        'Creo una Stringa lista per visualizzare i Comuni
        Dim sta As New SelezionaStringaInLista()
        sta.sLabel = "Seleziona Comune: "

        ' The connection is opened only to fill the list and is closed before the dialog appears,
        ' so the database is not held open while the user chooses.
        connectionComuni.Open()
        Dim readerComuni As OleDbDataReader = commandComuni.ExecuteReader()
        Dim cnt As Integer = 0
        While (readerComuni.Read())
            ' The array grows by one slot per row read, keeping it exactly as long as the number
            ' of rows.
            ReDim Preserve sta.stringhe(cnt)
            sta.stringhe(cnt) = readerComuni.Item(1).ToString
            cnt = cnt + 1
        End While
        readerComuni.Close()
        connectionComuni.Close()

        sta.ShowDialog()
        ' Escape is the only case where the chosen name is not returned: an empty name comes back.
        If (sta.escape) Then Return ""
        RichiediComune = sta.sResult

    End Function
    ''' <summary>
    ''' Returns the CF column of the first row whose Comune equals the given name. It returns an
    ''' empty string when no row matches or when anything fails, such as opening the database or
    ''' reading a value that is not a string.
    ''' </summary>
    Function RichiediCodiceComunePerCF(ByVal nomeComune As String) As String

        Try
            Dim dbComuni As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=comuni.mdb"

            Dim queryComune = "SELECT CF FROM Comuni WHERE Comune = ?"
            Dim connectionComuni As New OleDbConnection(dbComuni)
            Dim commandComuni As New OleDbCommand(queryComune, connectionComuni)
            ' OleDb binds parameters by their position among the ? markers, not by name. A Nothing
            ' name is sent as an empty string.
            commandComuni.Parameters.AddWithValue("@Comune", If(nomeComune, ""))

            connectionComuni.Open()
            Dim readerComuni As OleDbDataReader = commandComuni.ExecuteReader()
            If (readerComuni.Read()) Then
                dbComuni = readerComuni.GetString(0)
            Else
                dbComuni = ""
            End If
            readerComuni.Close()
            connectionComuni.Close()
            Return dbComuni
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Maps 1 to Sunday through 7 to Saturday, the numbering of Visual Basic's Weekday function
    ''' with its default first day. Any other number gives an empty string.
    ''' </summary>
    Function GetNomeGiorno(ByVal numeroGiorno As Integer) As String
        Select Case numeroGiorno
            Case 1 : Return gsMsg_Domenica
            Case 2 : Return gsMsg_Lunedi
            Case 3 : Return gsMsg_Martedi
            Case 4 : Return gsMsg_Mercoledi
            Case 5 : Return gsMsg_Giovedi
            Case 6 : Return gsMsg_Venerdi
            Case 7 : Return gsMsg_Sabato
            Case Else : Return ""
        End Select
    End Function
    ''' <summary>
    ''' Maps 1 to January through 12 to December. Any other number, including 0, gives an empty
    ''' string.
    ''' </summary>
    Function GetNomeMese(ByVal numeroMese As Integer) As String
        Select Case numeroMese
            Case 1 : Return gsMsg_Gennaio
            Case 2 : Return gsMsg_Febbraio
            Case 3 : Return gsMsg_Marzo
            Case 4 : Return gsMsg_Aprile
            Case 5 : Return gsMsg_Maggio
            Case 6 : Return gsMsg_Giugno
            Case 7 : Return gsMsg_Luglio
            Case 8 : Return gsMsg_Agosto
            Case 9 : Return gsMsg_Settembre
            Case 10 : Return gsMsg_Ottobre
            Case 11 : Return gsMsg_Novembre
            Case 12 : Return gsMsg_Dicembre
            Case Else : Return ""
        End Select
    End Function
    ''' <summary>
    ''' Writes nine account fields in the order that LoadAccountSettings reads them. The five
    ''' strings are encrypted. The ports and SSL flags are written raw, and the reader expects them
    ''' as 32-bit integers and one-byte booleans.
    ''' </summary>
    Function SaveAccountSettings(ByVal email As EMAIL_ACCOUNT, ByVal nomefile As String) As Boolean
        Dim f_binary As BinaryWriter = Nothing
        Try
            If IO.File.Exists(nomefile) Then
                ' CreateNew fails if the file already exists, so the delete is what lets the file
                ' be overwritten. If a later write fails, the old file is already gone.
                IO.File.Delete(nomefile)
            End If
            Dim f As New IO.FileStream(nomefile, IO.FileMode.CreateNew, IO.FileAccess.ReadWrite)
            f_binary = New BinaryWriter(f)
            f_binary.Write(EncryptString(email.UserName))
            f_binary.Write(EncryptString(email.Password))
            f_binary.Write(EncryptString(email.sServerSmtp))
            f_binary.Write(email.iPortaSmtp)
            f_binary.Write(email.bEnableSSLSmtp)
            f_binary.Write(EncryptString(email.sServerPop3))
            f_binary.Write(email.iPortaPop3)
            f_binary.Write(email.bEnableSSLPop3)
            f_binary.Write(EncryptString(email.NomeCompleto))

            ' Closing the writer also flushes and closes the FileStream beneath it.
            f_binary.Close()
            Return True
        Catch ex As Exception
            If f_binary IsNot Nothing Then f_binary.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills a temporary EMAIL_ACCOUNT and assigns it to the caller's variable only after all nine
    ''' fields have been read and decrypted. On any failure, email keeps its previous value and the
    ''' result is False.
    ''' </summary>
    Function LoadAccountSettings(ByRef email As EMAIL_ACCOUNT, ByVal nomefile As String) As Boolean
        Dim f_binary As BinaryReader = Nothing
        Try
            If (IO.File.Exists(nomefile) = False) Then
                Return False
            End If
            Dim f As New IO.FileStream(nomefile, IO.FileMode.Open, IO.FileAccess.Read)
            f_binary = New BinaryReader(f)
            Dim email_tmp As New EMAIL_ACCOUNT
            email_tmp.UserName = DecryptString(f_binary.ReadString)
            email_tmp.Password = DecryptString(f_binary.ReadString)
            email_tmp.sServerSmtp = DecryptString(f_binary.ReadString)

            email_tmp.iPortaSmtp = f_binary.ReadInt32
            email_tmp.bEnableSSLSmtp = f_binary.ReadBoolean

            email_tmp.sServerPop3 = DecryptString(f_binary.ReadString)

            email_tmp.iPortaPop3 = f_binary.ReadInt32
            email_tmp.bEnableSSLPop3 = f_binary.ReadBoolean

            email_tmp.NomeCompleto = DecryptString(f_binary.ReadString)
            f_binary.Close()
            email = email_tmp
            Return True
        Catch ex As Exception
            If f_binary IsNot Nothing Then f_binary.Close()
            Return False
        End Try
    End Function

    Function EmailValidation(ByVal email As String) As Boolean
        Dim emailMatch As Regex = New Regex("([a-zA-Z_0-9.-]+\@[a-zA-Z_0-9.-]+\.\w+)", RegexOptions.IgnoreCase)
        If emailMatch.IsMatch(email) Then Return True 'Fa il check se nella stringa email ci sono tutti i campi necessari (@ . )
        Return False
    End Function
    Function WinLucyEmailValidation(ByVal email As String) As Boolean
        ' An empty address, or one with any space, is rejected before the pattern is tried.
        If email = "" Or email.Contains(" ") = True Then Return False '' Deve contenere almeno un elemento
        Dim emailMatch As Regex = New Regex("([a-zA-Z_0-9.-]+\@[a-zA-Z_0-9.-]+\.\w+)", RegexOptions.IgnoreCase)
        If emailMatch.IsMatch(email) Then
            ' InStr counts from 1 and returns 0 when the text is absent. Requiring a value of at
            ' least 2 means the fixed domain text must appear with at least one character before
            ' it.
            If (InStr(1, email, "@mailbox.example", vbTextCompare) >= 2) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reads the language name and then its numeric ID into the globals, in that order.
    ''' </summary>
    Function LoadLanguageSettings(ByVal nomefile As String) As Boolean
        Dim ff_binary As BinaryReader = Nothing
        Try
            If (IO.File.Exists(nomefile) = False) Then
                Return False
            End If
            Dim ff As New IO.FileStream(nomefile, IO.FileMode.Open, IO.FileAccess.Read)
            ff_binary = New BinaryReader(ff)
            gsLanguageName = ff_binary.ReadString
            giLanguageID = ff_binary.ReadInt32
            ff_binary.Close()
            Return True
        Catch ex As Exception
            If ff_binary IsNot Nothing Then ff_binary.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The file holds a single boolean, which sets whether Windows keys are blocked.
    ''' </summary>
    Function LoadKeyboardSettings(ByVal nomefile As String) As Boolean
        Dim ff_binary As BinaryReader = Nothing
        Try
            If (IO.File.Exists(nomefile) = False) Then
                Return False
            End If
            Dim ff As New IO.FileStream(nomefile, IO.FileMode.Open, IO.FileAccess.Read)
            ff_binary = New BinaryReader(ff)
            blockWindowsKeys = ff_binary.ReadBoolean
            ff_binary.Close()
            Return True
        Catch ex As Exception
            If ff_binary IsNot Nothing Then ff_binary.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads six speech fields in this order: enabled flag, voice name, character echo, word echo,
    ''' volume, and rate.
    ''' </summary>
    Function LoadSpeechSettings(ByVal nomefile As String) As Boolean
        Dim ff_binary As BinaryReader = Nothing
        Try
            If Not File.Exists(nomefile) Then
                Return False
            End If
            Dim ff As New FileStream(nomefile, FileMode.Open, FileAccess.Read)
            ff_binary = New BinaryReader(ff)

            useSpeech = ff_binary.ReadBoolean()
            nomeSintesi = ff_binary.ReadString()
            echoCarattere = ff_binary.ReadBoolean
            echoParola = ff_binary.ReadBoolean
            volumeSintesi = ff_binary.ReadInt32
            velocitaSintesi = ff_binary.ReadInt32

            ff_binary.Close()
            Return True
        Catch ex As Exception
            If Not ff_binary Is Nothing Then ff_binary.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The first six fields are required. The last two may be absent, and the function still
    ''' returns True without them.
    ''' </summary>
    Function LoadBrailleSettings(ByVal nomefile As String) As Boolean
        Dim brailleBinary As BinaryReader = Nothing
        Try
            If Not File.Exists(nomefile) Then
                Return False
            End If
            Dim brailleFileStream As New FileStream(nomefile, FileMode.Open, FileAccess.Read)
            brailleBinary = New BinaryReader(brailleFileStream)

            useBraille = brailleBinary.ReadBoolean()
            tipoRigaBraille = brailleBinary.ReadString()
            lenRigaBraille = brailleBinary.ReadInt32()
            commPort = brailleBinary.ReadInt32()
            portType = brailleBinary.ReadInt32()
            cursorBrailleBlinking = brailleBinary.ReadBoolean()
            ' If the file ends before this field, a default is chosen from the device name. For
            ' names other than the three checked here, brailleType keeps the value it already had.
            Try
                brailleType = brailleBinary.ReadInt32()
            Catch ex As Exception
                If tipoRigaBraille = NOME_HIMS Or tipoRigaBraille = NOME_LUCE Then
                    brailleType = BRAILLE_TYPE_DEFAULT_HIMS_LUCE
                ElseIf tipoRigaBraille = NOME_TOUCHME Then
                    brailleType = BRAILLE_TYPE_DEFAULT_TOUCHME
                End If
            End Try
            ' If this flag is missing, it falls back to its default. Once the previous read has
            ' hit the end of the file, this read fails too.
            Try
                DisableSearchBrailleAtStartup = brailleBinary.ReadBoolean
            Catch ex As Exception
                DisableSearchBrailleAtStartup = DISABLE_BRAILLE_SEARCH_AT_STARTUP_DEFAULT
            End Try
            brailleBinary.Close()
            Return True
        Catch ex As Exception
            If Not brailleBinary Is Nothing Then brailleBinary.Close()
            Return False
        End Try
    End Function
    Function LoadFoldersSettings(ByVal nomefile As String) As Boolean
        Dim ff_binary As BinaryReader = Nothing
        Try
            If (IO.File.Exists(nomefile) = False) Then
                Return False
            End If
            Dim ff As New IO.FileStream(nomefile, IO.FileMode.Open, IO.FileAccess.Read)
            ff_binary = New BinaryReader(ff)
            ' If the pictures folder is absent, gsCartellaImmagini keeps the value it had before
            ' the call.
            gsCartellaDocumenti = ff_binary.ReadString
            gsCartellaMusica = ff_binary.ReadString
            ' Files saved before the pictures folder was written hold only the first two.
            If ff.Position < ff.Length Then gsCartellaImmagini = ff_binary.ReadString

            ff_binary.Close()
            Return True
        Catch ex As Exception
            If ff_binary IsNot Nothing Then ff_binary.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only the combination index is stored in the file. The text, background, and edit colours are
    ''' derived from it by GetColorsFromCombination.
    ''' </summary>
    Function LoadColorsSettings(ByVal nomefile As String) As Boolean
        Dim ff_binary As BinaryReader = Nothing
        Try
            If (IO.File.Exists(nomefile) = False) Then
                Return False
            End If
            Dim ff As New IO.FileStream(nomefile, IO.FileMode.Open, IO.FileAccess.Read)
            ff_binary = New BinaryReader(ff)
            giCurrentColorCombination = ff_binary.ReadInt32()
            GetColorsFromCombination(giCurrentColorCombination, giColoreTesto, giColoreSfondo, giColoreEdit)
            ff_binary.Close()
            Return True
        Catch ex As Exception
            If ff_binary IsNot Nothing Then ff_binary.Close()
            Return False
        End Try
    End Function

    Function LoadCharSettings(ByVal nomefile As String) As Boolean
        Dim ff_binary As BinaryReader = Nothing
        Try
            If (IO.File.Exists(nomefile) = False) Then
                Return False
            End If
            Dim ff As New IO.FileStream(nomefile, IO.FileMode.Open, IO.FileAccess.Read)
            ff_binary = New BinaryReader(ff)
            ' The file stores the size as a length-prefixed string, not as a number.
            giCharSize = ff_binary.ReadString()

            ff_binary.Close()
            Return True
        Catch ex As Exception
            If ff_binary IsNot Nothing Then ff_binary.Close()
            Return False
        End Try
    End Function
    Function LoadNVDASettings(ByVal nomefile As String) As Boolean
        Dim ff_binary As BinaryReader = Nothing
        Try
            If (IO.File.Exists(nomefile) = False) Then
                Return False
            End If
            Dim ff As New IO.FileStream(nomefile, IO.FileMode.Open, IO.FileAccess.Read)
            ff_binary = New BinaryReader(ff)
            ' This value is also stored and read as a string.
            disableNVDA = ff_binary.ReadString()
            ff_binary.Close()
            Return True
        Catch ex As Exception
            If ff_binary IsNot Nothing Then ff_binary.Close()
            Return False
        End Try
    End Function
    Function LoadEmailSettings(ByVal nomefile As String) As Boolean
        Dim ff_binary As BinaryReader = Nothing
        Try
            If (IO.File.Exists(nomefile) = False) Then
                Return False
            End If
            Dim ff As New IO.FileStream(nomefile, IO.FileMode.Open, IO.FileAccess.Read)
            ff_binary = New BinaryReader(ff)
            ' The file holds a single boolean, which sets the simplified e-mail mode.
            gModalitaPostaElettronicaSemplificata = ff_binary.ReadBoolean()
            ff_binary.Close()
            Return True
        Catch ex As Exception
            If ff_binary IsNot Nothing Then ff_binary.Close()
            Return False
        End Try
    End Function
    Function LoadMediaPlayerSettings(ByVal nomefile As String) As Boolean
        Dim ff_binary As BinaryReader = Nothing
        Try
            If (IO.File.Exists(nomefile) = False) Then
                Return False
            End If
            Dim ff As New IO.FileStream(nomefile, IO.FileMode.Open, IO.FileAccess.Read)
            ff_binary = New BinaryReader(ff)
            ' The file holds a single 32-bit integer.
            gi_ListenTime = ff_binary.ReadInt32()
            ff_binary.Close()
            Return True
        Catch ex As Exception
            If ff_binary IsNot Nothing Then ff_binary.Close()
            Return False
        End Try
    End Function
    Function LoadScannerSettings(ByVal nomefile As String) As Boolean
        Dim ff_binary As BinaryReader = Nothing
        Try
            If (IO.File.Exists(nomefile) = False) Then
                Return False
            End If
            Dim ff As New IO.FileStream(nomefile, IO.FileMode.Open, IO.FileAccess.Read)
            ff_binary = New BinaryReader(ff)
            gsNomeScanner = ff_binary.ReadString()
            ' If the auto-read flag is missing, it is set to True, but the function returns False.
            ' The scanner name read just before is kept.
            Try
                gbStartAutoReadAfterScan = ff_binary.ReadBoolean()
            Catch ex As Exception
                gbStartAutoReadAfterScan = True
                If ff_binary IsNot Nothing Then ff_binary.Close()
                Return False
            End Try
            ff_binary.Close()
            Return True
        Catch ex As Exception
            If ff_binary IsNot Nothing Then ff_binary.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The two fields are read in order. The first one that is missing gets its default (size 10,
    ''' or an empty printer name), the file is closed, and the result is False. The outer handler
    ''' then only sees failures that happen while opening the file.
    ''' </summary>
    Function LoadBlackPrintSettings(ByVal nomefile As String) As Boolean
        Dim ff_binary As BinaryReader = Nothing
        Try
            If (IO.File.Exists(nomefile) = False) Then
                Return False
            End If
            Dim ff As New IO.FileStream(nomefile, IO.FileMode.Open, IO.FileAccess.Read)
            ff_binary = New BinaryReader(ff)
            Try
                giFontSizeStampaInNero = ff_binary.ReadInt32()
            Catch ex As Exception
                giFontSizeStampaInNero = 10
                If ff_binary IsNot Nothing Then ff_binary.Close()
                Return False
            End Try
            Try
                gsNomeStampanteInNero = ff_binary.ReadString()
            Catch ex As Exception
                gsNomeStampanteInNero = ""
                If ff_binary IsNot Nothing Then ff_binary.Close()
                Return False
            End Try
            ff_binary.Close()
            Return True
        Catch ex As Exception
            If ff_binary IsNot Nothing Then ff_binary.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' If the flag is missing, it takes its default and the result is False.
    ''' </summary>
    Function LoadAlmanacSettings(ByVal nomefile As String) As Boolean
        Dim ff_binary As BinaryReader = Nothing
        Try
            If (IO.File.Exists(nomefile) = False) Then
                Return False
            End If
            Dim ff As New IO.FileStream(nomefile, IO.FileMode.Open, IO.FileAccess.Read)
            ff_binary = New BinaryReader(ff)
            Try
                gbAvvioAutomaticoAlmanacco = ff_binary.ReadBoolean()
            Catch ex As Exception
                gbAvvioAutomaticoAlmanacco = AVVIOAUTOMATICOALMANACCO_DEFAULT
                If ff_binary IsNot Nothing Then ff_binary.Close()
                Return False
            End Try

            ff_binary.Close()
            Return True
        Catch ex As Exception
            If ff_binary IsNot Nothing Then ff_binary.Close()
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Reads three flags in order: full screen, topmost lock, and reduced school menus. The first
    ''' read that fails resets only that flag to its default and returns False. Flags read before it
    ''' stay loaded, and flags after it keep their previous values.
    ''' </summary>
    Function LoadOtherSettings(nomefile As String) As Boolean
        Dim ff_binary As BinaryReader = Nothing
        Try
            If (IO.File.Exists(nomefile) = False) Then
                Return False
            End If
            Dim ff As New IO.FileStream(nomefile, IO.FileMode.Open, IO.FileAccess.Read)
            ff_binary = New BinaryReader(ff)
            Try
                bFullScreen = ff_binary.ReadBoolean()
            Catch ex As Exception
                bFullScreen = FULL_SCREEN_DEFAULT
                If ff_binary IsNot Nothing Then ff_binary.Close()
                Return False
            End Try
            Try
                bLockWindowsTopMost = ff_binary.ReadBoolean()
            Catch ex As Exception
                bLockWindowsTopMost = BLOCK_WINDOWS_DEFAULT
                If ff_binary IsNot Nothing Then ff_binary.Close()
                Return False
            End Try
            Try
                bMenuRidottiPerLaScuola = ff_binary.ReadBoolean()
            Catch ex As Exception
                bMenuRidottiPerLaScuola = False
                If ff_binary IsNot Nothing Then ff_binary.Close()
                Return False
            End Try
            ff_binary.Close()
            Return True
        Catch ex As Exception
            If ff_binary IsNot Nothing Then ff_binary.Close()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes the name and then the ID, the order that LoadLanguageSettings expects. The file is
    ''' deleted first because CreateNew refuses an existing file.
    ''' </summary>
    Function SaveLanguageSettings(ByVal nomefile As String) As Boolean
        Dim f_binary As BinaryWriter = Nothing
        Try
            If (IO.File.Exists(nomefile)) Then
                IO.File.Delete(nomefile)
            End If
            Dim f As New IO.FileStream(nomefile, IO.FileMode.CreateNew, IO.FileAccess.ReadWrite)
            f_binary = New BinaryWriter(f)
            f_binary.Write(gsLanguageName)
            f_binary.Write(giLanguageID)
            f_binary.Close()
            Return True
        Catch ex As Exception
            If f_binary IsNot Nothing Then f_binary.Close()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes the single 32-bit integer that LoadMediaPlayerSettings reads back.
    ''' </summary>
    Function SaveMediaPlayerSettings(ByVal nomefile As String) As Boolean
        Dim f_binary As BinaryWriter = Nothing
        Try
            If (IO.File.Exists(nomefile)) Then
                IO.File.Delete(nomefile)
            End If
            Dim f As New IO.FileStream(nomefile, IO.FileMode.CreateNew, IO.FileAccess.ReadWrite)
            f_binary = New BinaryWriter(f)
            f_binary.Write(gi_ListenTime)
            f_binary.Close()
            Return True
        Catch ex As Exception
            If f_binary IsNot Nothing Then f_binary.Close()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes the scanner name and then the auto-read flag, the order that LoadScannerSettings
    ''' reads.
    ''' </summary>
    Function SaveScannerSettings(ByVal nomefile As String) As Boolean
        Dim f_binary As BinaryWriter = Nothing
        Try
            If (IO.File.Exists(nomefile)) Then
                IO.File.Delete(nomefile)
            End If
            Dim f As New IO.FileStream(nomefile, IO.FileMode.CreateNew, IO.FileAccess.ReadWrite)
            f_binary = New BinaryWriter(f)
            f_binary.Write(gsNomeScanner)
            f_binary.Write(gbStartAutoReadAfterScan)
            f_binary.Close()
            Return True
        Catch ex As Exception
            If f_binary IsNot Nothing Then f_binary.Close()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes the font size and then the printer name, the order that LoadBlackPrintSettings reads.
    ''' The size must stay a 32-bit integer for ReadInt32 to match.
    ''' </summary>
    Function SaveBlackPrintSettings(ByVal nomefile As String) As Boolean
        Dim f_binary As BinaryWriter = Nothing
        Try
            If (IO.File.Exists(nomefile)) Then
                IO.File.Delete(nomefile)
            End If
            Dim f As New IO.FileStream(nomefile, IO.FileMode.CreateNew, IO.FileAccess.ReadWrite)
            f_binary = New BinaryWriter(f)
            f_binary.Write(giFontSizeStampaInNero)
            f_binary.Write(gsNomeStampanteInNero)
            f_binary.Close()
            Return True
        Catch ex As Exception
            If f_binary IsNot Nothing Then f_binary.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the single boolean that LoadAlmanacSettings reads back.
    ''' </summary>
    Function SaveAlmanacSettings(ByVal nomefile As String) As Boolean
        Dim f_binary As BinaryWriter = Nothing
        Try
            If (IO.File.Exists(nomefile)) Then
                IO.File.Delete(nomefile)
            End If
            Dim f As New IO.FileStream(nomefile, IO.FileMode.CreateNew, IO.FileAccess.ReadWrite)
            f_binary = New BinaryWriter(f)
            f_binary.Write(gbAvvioAutomaticoAlmanacco)
            f_binary.Close()
            Return True
        Catch ex As Exception
            If f_binary IsNot Nothing Then f_binary.Close()
            Return False
        End Try
    End Function

End Module
