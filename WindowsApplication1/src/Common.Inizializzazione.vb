Imports System.Security.Principal
Imports System.IO
Imports System.Media
Imports System.Media.SystemSounds
Imports System.Runtime.InteropServices
Imports AxWMPLib
Imports System.Xml
Imports System.Linq.Enumerable
Imports OpenPop.Pop3
Imports Microsoft.Win32

Partial Module Common

    ''' <summary>
    ''' scrive nel log i processi attivi
    ''' </summary>
    Public Sub LogActiveProcesses()
        Try
            For Each oProcess As Process In process.GetProcesses
                ' Each line is "Id Name Title". The title is empty for processes without a main
                ' window. Any exception ends the loop for the remaining processes.
                Log(oProcess.Id.ToString & " " & oProcess.ProcessName & " " & oProcess.MainWindowTitle)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Carica la lista dei destinatari dal file di testo.
    ''' </summary>
    Public Sub LoadRecipientsFromFile()
        Try
            ' A new list replaces the old one on every call, so a missing file leaves an empty
            ' list rather than the previous entries.
            ListaEmailDestinatari = New ArrayList()
            ListaEmailDestinatari.Clear()
            If System.IO.File.Exists(NOME_FILE_ELENCO_DESTINATARI) Then
                Dim sTemp As String = ""
                Using sr As New StreamReader(NOME_FILE_ELENCO_DESTINATARI)
                    sTemp = sr.ReadLine
                    Do While sTemp IsNot Nothing
                        ' Every line becomes one entry as read. Blank lines and duplicates are
                        ' kept.
                        ListaEmailDestinatari.Add(sTemp)
                        sTemp = sr.ReadLine
                    Loop
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Salva su file la lista dei destinatari delle email inviate.
    ''' </summary>
    Public Sub SaveRecipientsToFile()
        Try
            ' False means the file is overwritten, not appended to, so it always mirrors the
            ' current list.
            Using sw As New StreamWriter(NOME_FILE_ELENCO_DESTINATARI, False)
                For i As Integer = 0 To ListaEmailDestinatari.Count - 1
                    sw.WriteLine(ListaEmailDestinatari.Item(i))
                Next i
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Aggiunge alla lista dei destinatari delle email alcuni destinatari in base ai parametri passati.
    ''' I nuovi destinatari vengono inseriti a partire dall'ultimo della lista.
    ''' </summary>
    ''' <param name="sTo">I destinatari principali.</param>
    ''' <param name="sCc">I destinatari in copia.</param>
    ''' <param name="sBcc">I destinatari in copia nascosta.</param>
    Public Sub AggiungiDestinatariAllaLista(ByVal sTo() As String, ByVal sCc() As String, ByVal sBcc() As String)
        Try
            If ListaEmailDestinatari Is Nothing Then LoadRecipientsFromFile()
            'Salviamo prima tutti i destinatari immessi negli indirizzi To
            If sTo IsNot Nothing Then
                ' Addresses are added in To, Cc, Bcc order. An address already present, from the
                ' list or an earlier array, is skipped.
                For Each item As String In sTo
                    If item IsNot Nothing Then
                        If (ListaEmailDestinatari IsNot Nothing) Then
                            ' Contains uses string equality, so addresses differing only in case
                            ' are both kept.
                            If (Not ListaEmailDestinatari.Contains(item)) Then
                                ListaEmailDestinatari.Add(item)
                            End If
                        Else
                            ListaEmailDestinatari.Add(item)
                        End If
                    End If
                Next
            End If
            'Salviamo adesso tutti i destinatari immessi negli indirizzi Cc
            If (sCc IsNot Nothing) Then
                For Each item As String In sCc
                    If (item IsNot Nothing) Then
                        If (ListaEmailDestinatari IsNot Nothing) Then
                            If (Not ListaEmailDestinatari.Contains(item)) Then
                                ListaEmailDestinatari.Add(item)
                            End If
                        Else
                            ListaEmailDestinatari.Add(item)
                        End If
                    End If
                Next
            End If
            'Salviamo adesso tutti gli indirizz BCC
            If (sBcc IsNot Nothing) Then
                For Each item As String In sBcc
                    If (item IsNot Nothing) Then
                        If (ListaEmailDestinatari IsNot Nothing) Then
                            If (Not ListaEmailDestinatari.Contains(item)) Then
                                ListaEmailDestinatari.Add(item)
                            End If
                        Else
                            ListaEmailDestinatari.Add(item)
                        End If
                    End If
                Next
            End If
            'Ordiniamo alfabeticamente la lista
            ListaEmailDestinatari.Sort()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Elimina dalla lista dei destinatari quello dell'indice specificato.
    ''' </summary>
    ''' <param name="indexToDelete">L'indice da eliminare dalla lista.</param>
    Public Sub DeleteRecipientsFromList(ByVal indexToDelete As Integer)
        Try
            ' An index outside the list is ignored without error.
            If (indexToDelete >= 0 And indexToDelete < ListaEmailDestinatari.Count) Then
                ListaEmailDestinatari.RemoveAt(indexToDelete)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    '''Carica il generico account email memorizzato in un file.
    ''' </summary>
    ''' <param name="sEmail"> Per ottenere l'indirizzo dell'utente</param>
    ''' <param name="sPassword"> Per ottenere la password.</param>
    ''' <returns>Esito dell'operazione</returns>
    Public Function LoadGenericAccountSetting(ByRef sEmail As String, ByRef sPassword As String, ByVal nomefile As String) As Boolean
        Dim br As BinaryReader = Nothing
        Try
            If System.IO.File.Exists(nomefile) = False Then Return False
            Dim stream As New FileStream(nomefile, FileMode.Open, FileAccess.Read)
            ' The file holds two length-prefixed encrypted strings, e-mail first and then
            ' password.
            br = New BinaryReader(stream)
            sEmail = DecryptString(br.ReadString())
            ' If this read fails, sEmail has already been overwritten even though the function
            ' returns False.
            sPassword = DecryptString(br.ReadString())
            br.Close()
            Return True
        Catch ex As Exception
            If br IsNot Nothing Then br.Close()
            Return False
        End Try
    End Function

    Public Sub RiportaFocusSuWinLucyConClick()
        Try
            'Clicco sulla barra titolo di Selvavio
            SimulateClick(New Point(CInt(Screen.PrimaryScreen.Bounds.Width / 2), 1)) 'Equivalente al click su barra titolo selvavio
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Carica dal file delle utenze l'elenco degli utenti
    ''' </summary>
    Public Function loadUsersFromFile(ByVal nomeFile As String, ByRef users() As String, ByRef usersEmails() As String, _
                                 ByRef usersPasswords() As String, ByRef usersPay() As String) As Boolean
        Dim bw As BinaryReader = Nothing
        Dim nUsers As Integer = 0
        Try
            If (System.IO.File.Exists(nomeFile) = False) Then Return False
            Dim stream As New FileStream(nomeFile, FileMode.Open, FileAccess.Read)
            ' The file layout is one Int32 user count, then four length-prefixed encrypted strings
            ' per user: name, e-mail, password, pay. For example, 2 users means 1 Int32 followed
            ' by 8 strings.
            bw = New BinaryReader(stream)
            nUsers = bw.ReadInt32
            ' A count of zero or less returns False and leaves the caller's arrays untouched.
            If (nUsers > 0) Then
                ' ReDim Preserve resizes the caller's arrays to exactly nUsers entries. If a later
                ' read fails, the arrays are already resized and only partly filled, even though
                ' the function returns False.
                ReDim Preserve users(nUsers - 1)
                ReDim Preserve usersEmails(nUsers - 1)
                ReDim Preserve usersPasswords(nUsers - 1)
                ReDim Preserve usersPay(nUsers - 1)
            Else
                Return False
            End If
            For i As Integer = 0 To nUsers - 1
                users(i) = DecryptString(bw.ReadString)
                usersEmails(i) = DecryptString(bw.ReadString)
                usersPasswords(i) = DecryptString(bw.ReadString)
                usersPay(i) = DecryptString(bw.ReadString)
            Next i
            bw.Close()
            Return True
        Catch ex As Exception
            If bw IsNot Nothing Then bw.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Carica dal file delle utenze l'elenco degli utenti
    ''' </summary>
    Public Function loadUsersFromFileOLD(ByVal nomeFile As String, ByRef users() As String, ByRef usersEmails() As String, _
                                 ByRef usersPasswords() As String) As Boolean
        Dim bw As BinaryReader = Nothing
        Dim nUsers As Integer = 0
        Try
            If (System.IO.File.Exists(nomeFile) = False) Then Return False
            Dim stream As New FileStream(nomeFile, FileMode.Open, FileAccess.Read)
            ' This reads the same layout as loadUsersFromFile but with three strings per user and
            ' no pay field. A file of one layout read with the other misaligns every record after
            ' the first.
            bw = New BinaryReader(stream)
            nUsers = bw.ReadInt32
            If (nUsers > 0) Then
                ReDim Preserve users(nUsers - 1)
                ReDim Preserve usersEmails(nUsers - 1)
                ReDim Preserve usersPasswords(nUsers - 1)
            Else
                Return False
            End If
            For i As Integer = 0 To nUsers - 1
                users(i) = DecryptString(bw.ReadString)
                usersEmails(i) = DecryptString(bw.ReadString)
                usersPasswords(i) = DecryptString(bw.ReadString)
            Next i
            bw.Close()
            Return True
        Catch ex As Exception
            If bw IsNot Nothing Then bw.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Restituisce l'indice dell'utente all'interno dell'array di utenti
    ''' </summary>
    ''' <returns>
    ''' 1- -1 se non trovato
    ''' 2- -2 se trovata la mail ma non la password
    ''' 3- indice dell'utene trovato se trovta sia l'email sia la password
    ''' </returns>
    Private Function GetUserIndex(ByVal sEmail As String, ByVal sPasswrod As String, ByVal usersEmails() As String, _
                                  ByVal usersPasswords() As String) As Integer
        ' The first e-mail match decides the result. A later entry with the same e-mail is never
        ' checked, so a wrong password there still gives -2.
        For i As Integer = 0 To usersEmails.Count - 1
            ' Both the e-mail and the password are compared ignoring case.
            If (usersEmails(i).ToLower = sEmail.ToLower) Then
                If (usersPasswords(i).ToLower = sPasswrod.ToLower) Then
                    Return i
                Else
                    Return -2
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Salva le impostazioni generali usate da SelvaVio su file XML.
    ''' </summary>
    ''' <param name="nomefileXML">Path del file XML su cui vanno salvate le impostazioni.</param>
    ''' <returns>Se ci sono stati errori led Function returna false, altrimenti ritorna true.</returns>
    Public Function SaveWinlucySettings(ByVal nomefileXML As String) As Boolean
        Dim xDoc As XmlWriter = Nothing
        Try
            Dim xSetting As XmlWriterSettings = New XmlWriterSettings()
            xSetting.Indent = True
            ' With Indent set, the file gets one element per line. On failure the partly written
            ' file stays on disk and the function returns False.
            xDoc = XmlWriter.Create(nomefileXML, xSetting)
            xDoc.WriteStartDocument()
            xDoc.WriteStartElement("Impostazioni")
            ' Element names here must stay identical to the ones read back in
            ' LoadWinlucySettings, including the "gs" prefix on the first two. Each Boolean is
            ' written through its string form, "True" or "False", which CBool turns back into the
            ' same value.
            xDoc.WriteElementString("gsAutoReadMode", gbAutoReadMode)
            xDoc.WriteElementString("gsAutoReadModeKaraoke", gbAutoReadModeKaraoke)
            xDoc.WriteElementString("gbwrite8DotsMusicBraille", gbwrite8DotsMusicBraille)
            xDoc.WriteElementString("gbAutoStartSelvavioAtWindowsStartup", gbAutoStartWinlucyAtWindowsStartup)
            xDoc.WriteEndElement()
            xDoc.WriteEndDocument()
            xDoc.Close()
            Return True
        Catch ex As Exception
            If xDoc IsNot Nothing Then xDoc.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Carica le impostazioni generali usate da SelvaVio salvate su file XML.
    ''' </summary>
    ''' <param name="nomefileXML">Path del file XML da cui caricare le impostazioni.</param>
    ''' <returns>Se non si riesce a caricare il file XML con le impostazioni la Function ritorna false, altrimenti ritorna true.</returns>
    Public Function LoadWinlucySettings(ByVal nomefileXML As String) As Boolean
        Try
            Dim ds As New DataSet
            ds.DataSetName = "Datiutente"
            If System.IO.File.Exists(nomefileXML) Then
                ds.ReadXml(nomefileXML)
                ' If the file holds more than one Impostazioni row, each row overwrites the
                ' globals, so the last row wins. A missing table or column throws and drops into
                ' the Catch, which applies the defaults.
                For i As Integer = 0 To ds.Tables("Impostazioni").Rows.Count - 1
                    ' Carica impostazioni
                    If (Not ds.Tables("Impostazioni").Rows.Item(i).Item("gsAutoReadMode") Is DBNull.Value) Then
                        gbAutoReadMode = CBool(ds.Tables("Impostazioni").Rows.Item(i).Item("gsAutoReadMode"))
                    Else
                        gbAutoReadMode = True
                    End If

                    If Not (ds.Tables("Impostazioni").Rows.Item(i).Item("gsAutoReadModeKaraoke")) Is DBNull.Value Then
                        gbAutoReadModeKaraoke = CBool(ds.Tables("Impostazioni").Rows.Item(i).Item("gsAutoReadModeKaraoke"))
                    Else
                        gbAutoReadModeKaraoke = False
                    End If
                    If (Not ds.Tables("Impostazioni").Rows.Item(i).Item("gbwrite8DotsMusicBraille") Is DBNull.Value) Then
                        gbwrite8DotsMusicBraille = CBool(ds.Tables("Impostazioni").Rows.Item(i).Item("gbwrite8DotsMusicBraille"))
                    Else
                        gbwrite8DotsMusicBraille = False
                    End If
                    If (Not ds.Tables("Impostazioni").Rows.Item(i).Item("gbAutoStartSelvavioAtWindowsStartup") Is DBNull.Value) Then
                        gbAutoStartWinlucyAtWindowsStartup = CBool(ds.Tables("Impostazioni").Rows.Item(i).Item("gbAutoStartSelvavioAtWindowsStartup"))
                    Else
                        gbAutoStartWinlucyAtWindowsStartup = False
                    End If
                Next i
                Return True
            Else
                ' These defaults match the Else branches used when a value is DBNull.
                gbAutoReadMode = True
                gbAutoReadModeKaraoke = False
                gbwrite8DotsMusicBraille = False
                Return False
            End If
        Catch ex As Exception
            gbAutoReadMode = True
            gbAutoReadModeKaraoke = False
            gbwrite8DotsMusicBraille = False
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Inizializza i valori predefiniti e le variabili di percorso dei files e cartelle usate da
    ''' WinLucy. Form1.InitFolder la chiama per prima, prima di LoadSettings: i LoadDefault*
    ''' leggono i valori *_DEFAULT assegnati qui.
    ''' </summary>
    Public Sub winlucyInitialization()
        '***************************************************************
        '*                      Valori predefiniti                     *
        '***************************************************************

        ' Tipo di dispositivo: nessuna delle versioni con hardware dedicato (pulsanti su porta
        ' seriale, riconoscimento vocale, suoni di accensione).
        MAESTRO_PLUS = False
        MAESTRO3 = False
        PC_PRESENTAZIONE = False
        PC_PRESENTAZIONE_MUSEO = False
        gbPresentazioneInCorso = False

        ' Nome del computer, scritto nel log all'avvio.
        Try
            sComputerName = Environment.MachineName
        Catch ex As Exception
            sComputerName = ""
        End Try

        ' Cartella dei file temporanei (allegati della posta, immagini dello scanner).
        tempFolder = Path.GetTempPath()
        tempFileWave = Path.Combine(tempFolder, "winlucy_tmp.wav")

        ' Lingue: il nome e l'ID (LCID decimale) formano il nome della tabella dei testi in
        ' WinLucyStrings, ad esempio "IT-1040"; l'ID in esadecimale e' la lingua delle voci SAPI.
        IT_LANGUAGE_NAME = "IT" : IT_LANGUAGE_ID = 1040 : IT_LANGUAGE_CULTURE = "it-IT"
        EN_LANGUAGE_NAME = "EN" : EN_LANGUAGE_ID = 1033 : EN_LANGUAGE_CULTURE = "en-US"
        HR_LANGUAGE_NAME = "HR" : HR_LANGUAGE_ID = 1050 : HR_LANGUAGE_CULTURE = "hr-HR"
        ES_LANGUAGE_NAME = "ES" : ES_LANGUAGE_ID = 1034 : ES_LANGUAGE_CULTURE = "es-ES"
        FR_LANGUAGE_NAME = "FR" : FR_LANGUAGE_ID = 1036 : FR_LANGUAGE_CULTURE = "fr-FR"
        AL_LANGUAGE_NAME = "AL" : AL_LANGUAGE_ID = 1052 : AL_LANGUAGE_CULTURE = "sq-AL"
        DE_LANGUAGE_NAME = "DE" : DE_LANGUAGE_ID = 1031 : DE_LANGUAGE_CULTURE = "de-DE"
        LANGUAGE_NAME_DEFAULT = IT_LANGUAGE_NAME
        LANGUAGE_ID_DEFAULT = IT_LANGUAGE_ID
        LANGUAGE_CULTURE_DEFAULT = IT_LANGUAGE_CULTURE

        ' Attributo "Language" (LCID esadecimale, maiuscolo) delle voci SAPI di ciascuna lingua.
        gsLanguagesIT = {"410"}
        gsLanguagesEN = {"409", "809"}
        gsLanguagesHR = {"41A"}
        gsLanguagesES = {"C0A", "40A"}
        gsLanguagesFR = {"40C"}
        gsLanguagesAL = {"41C"}
        gsLanguagesDE = {"407"}

        ' Sintesi vocale: attiva; nessuna voce indicata, quindi initFirstAvailableSpeech sceglie
        ' la prima della lingua. Volume SAPI 0..100, velocita' SAPI -10..10 (0 = media).
        USE_SPEECH_DEFAULT = True
        TIPO_SINTESI_DEFAULT = ""
        ECHO_CARATTERE_DEFAULT = True
        ECHO_PAROLA_DEFAULT = False
        VOLUME_SINTESI_DEFAULT = 100
        VELOCITA_SINTESI_DEFAULT = 0
        USEDOTNETSPEECH = False
        SHOW_ALL_LNG_SPEECH_VOICES = False
        ' Riconoscimento vocale: attesa del comando in tick da un secondo del timer dell'Editor.
        TEMPO_DI_ATTESA_COMANDO_VOCALE = 5

        ' Riga braille: nessuna in uso su un computer nuovo; la ricerca all'avvio resta attiva.
        ' Il tipo predefinito e' TouchMe, cosi' LoadDefaultBrailleSettings da' a brailleType un
        ' valore valido (6 o 8 punti) anche per la riga trovata poi dalla ricerca.
        PORT_TYPE_DEFAULT_COM = 0
        PORT_TYPE_DEFAULT_USB = 1
        USE_BRAILLE_DEFAULT = False
        TIPORIGABRAILLE_DEFAULT = NOME_TOUCHME
        LENRIGA_DEFAULT = 40
        PORT_TYPE_DEFAULT = PORT_TYPE_DEFAULT_COM
        COMMPORT_DEFAULT = 1
        CURSORBRAILLEBLINKING_DEFAULT = True
        BRAILLE_TYPE_DEFAULT_HIMS_LUCE = 8
        BRAILLE_TYPE_DEFAULT_TOUCHME = 8
        DISABLE_BRAILLE_SEARCH_AT_STARTUP_DEFAULT = False
        WRITE_MUSIC_BRAILLE_DEFAULT = GB_WRITE_8DOTS_MUSIC_BRAILLE_DEFAULT
        RigheBrailleCompatibili = {NOME_TOUCHME, NOME_HIMS, NOME_LUCE}

        ' Colori: combinazione 0 di GetColorsFromCombination, bianco su nero.
        COMBINAZIONE_DEFAULT = 0
        COLORE_TESTO_DEFAULT = Color.White
        COLORE_SFONDO_DEFAULT = Color.Black

        ' Carattere: 42 e' la dimensione di LoadDefaultCharSettings. L'elenco e' in ordine
        ' crescente (OpenCarattere ne conta la posizione) e arriva oltre 143, il massimo di
        ' GetRightFontSize.
        DEFAULT_CHAR_SIZE = 42
        ElencoDimensioniCarattere = {"12", "14", "16", "18", "20", "22", "24", "26", "28", "32", "36", "40", "42", "44", "48", "54", "60", "66", "72", "80", "90", "100", "110", "120", "130", "144"}
        gdZoomFactor = DEFAULTZOOMFACTOR

        ' Altre impostazioni.
        FULL_SCREEN_DEFAULT = True
        BLOCK_WINDOWS_DEFAULT = False
        BLOCKWINDOWSKEYS_DEFAULT = False
        MODALITAPOSTAELETTRONICASEMPLIFICATA_DEFAULT = False
        DEFAULT_LISTEN_TIME = -1                    ' -1 = ascolto senza limite di tempo
        DEFAULT_START_AUTO_READ_AFTER_SCAN = GBAUTOREADMODE_DEFAULT

        ' Stampa in braille: i tipi confrontati da StampaTestoInBraille e dall'Editor.
        TipiStampantiBrailleGestite = {"ViewPlus", "Enabling technologies", "Nippon Lanvono Gemini Super", "Harpo Mountbatten", "Braillo", "Index", "Generic"}
        ' Nessuna stampante scelta: SaveBraillePrintSettings scrive "" (non Nothing).
        gsTipoStampanteBraille = ""
        gsNomeStampanteBraille = ""
        bGeminiSuperInkDoubleSize = False
        ' Finche' l'utente non sceglie le impostazioni di stampa in braille (stampaBraille.wlc), i
        ' valori che LoadBraillePrintSettings da' ai campi che mancano: con 0 caratteri per riga
        ' l'impaginazione non finirebbe mai.
        ginCarPerRigaStampaBraille = 32
        ginRighePerPaginaStampaBraille = 22
        giLarghezzaFoglioStampaBrailleInPollici = 9
        giLunghezzaFoglioStampaBrailleInPollici = 12
        gbPageNumber = True

        ' Editor: formati di "Salva con nome" (SalvaFileConNomeDaRTBox) e numero di segnalibri.
        FormatiFileSalvataggioEditor = {".txt", ".rtf", ".bra"}
        NUMERO_SEGNALIBRI = 10

        ' Meteo: le due ricerche di WebIlMeteo.RichiestaPaeseELocalita.
        PaesiPerMeteo = {"Dettaglio prossime ore", "Meteo della settimana"}

        ' ObveZa: i file della cartella CARTELLA_OBVEZA (vedi NOME_FILE_DB_OBVEZA e NOME_FILE_DAT_*
        ' sotto) e i rispettivi .gz da scaricare, che ObveZaUnzip decomprime.
        ElencoObveZaFile = {"Obveza.mdb", "Salu.dat", "Rice.dat", "Dizio1.dat", "Eco.dat"}
        ElencoObveZaFileTarGz = {"Obveza.mdb.gz", "Salu.dat.gz", "Rice.dat.gz", "Dizio1.dat.gz", "Eco.dat.gz"}

        ' Agenda: gli appuntamenti li carica InitOrganizer da NOMEFILE_APPUNTAMENTI.
        AgendaAppuntamenti = New Agenda

        ' Utente: vuoti finche' non vengono letti, dopo i percorsi, in fondo a questa routine.
        gsNomeUtente = ""
        gsCognomeUtente = ""

        ' FineReader: FRE_DLL_FOLDER, FRE_RUNTIME_LICENSE_FOLDER/NUMBER, OPEN_LICENSE_FILE_NAME,
        ' SDK(_11)_LICENSE_FILE_NAME, FRE(_11)_DEVELOP_LICENSE_NUMBER e COMMON_APP_DATA_FOLDER
        ' restano Nothing: senza cartelle e licenze l'OCR non viene caricato.

        '***************************************************************
        '*                      Percorsi                               *
        '***************************************************************
        Dim SelvaVioFolder As String = Path.Combine(Application.StartupPath, "Selvavio")
        ' A Selvavio folder next to the executable takes precedence. Otherwise the folder under My
        ' Documents is used and created. Only this root folder is created here, not the subfolders
        ' below.
        If (Directory.Exists(SelvaVioFolder)) Then
            CARTELLA_DOCUMENTI_PERSONALI = SelvaVioFolder
        Else
            CARTELLA_DOCUMENTI_PERSONALI = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Selvavio")
            CreateFolder(CARTELLA_DOCUMENTI_PERSONALI)
        End If
        ' The folders the file manager opens are joined with Path.Combine, so that they compare
        ' and read as the paths the system gives back.
        ' Every path below is built from CARTELLA_DOCUMENTI_PERSONALI, so it must be assigned
        ' first. CARTELLA_POSTA and CARTELLA_IMPOSTAZIONI must likewise be set before the names
        ' built from them.
        CARTELLA_DOCUMENTI_DEFAULT = Path.Combine(CARTELLA_DOCUMENTI_PERSONALI, "Documenti")
        CARTELLA_MUSICA_DEFAULT = Path.Combine(CARTELLA_DOCUMENTI_PERSONALI, "Musica")
        CARTELLA_IMMAGINI_DEFAULT = Path.Combine(CARTELLA_DOCUMENTI_PERSONALI, "Immagini")
        CARTELLA_PRESENTAZIONI_DEFAULT = Path.Combine(CARTELLA_DOCUMENTI_PERSONALI, "Presentazioni")
        CARTELLA_AUDIOLIBRI_DEFAULT = Path.Combine(CARTELLA_DOCUMENTI_PERSONALI, "Audiolibri")

        CARTELLA_IMPOSTAZIONI = CARTELLA_DOCUMENTI_PERSONALI & "\Impostazioni"

        CARTELLA_SUONI = CARTELLA_DOCUMENTI_PERSONALI & "\Suoni"


        CARTELLA_OBVEZA = CARTELLA_DOCUMENTI_PERSONALI & "\Obveza"
        CARTELLA_ESPEAK = CARTELLA_DOCUMENTI_PERSONALI & "\Espeak"
        CARTELLA_MP3 = Path.Combine(CARTELLA_DOCUMENTI_PERSONALI, "Mp3")
        CARTELLA_WLUPDATE = CARTELLA_DOCUMENTI_PERSONALI & "\WlUpdate"
        CARTELLA_GIORNALI = CARTELLA_DOCUMENTI_PERSONALI & "\Giornali"

        CARTELLA_POSTA = CARTELLA_DOCUMENTI_PERSONALI & "\Posta"
        CARTELLA_POSTA_RICEVUTE = CARTELLA_POSTA & "\Ricevute"
        CARTELLA_POSTA_INVIATE = CARTELLA_POSTA & "\Inviate"
        CARTELLA_POSTA_INUSCITA = CARTELLA_POSTA & "\InUscita"
        CARTELLA_POSTA_BOZZE = CARTELLA_POSTA & "\Bozze"
        CARTELLA_POSTA_ELIMINATA = CARTELLA_POSTA & "\Eliminata"
        CARTELLA_ARCHIVIO_POSTA_RICEVUTE = Path.Combine(CARTELLA_POSTA, "Archivio Ricevute")
        CARTELLA_ARCHIVIO_POSTA_INVIATE = Path.Combine(CARTELLA_POSTA, "Archivio Inviate")

        NOMEFILE_ACCOUNT1 = CARTELLA_IMPOSTAZIONI & "\em1.wlc"
        NOMEFILE_ACCOUNT2 = CARTELLA_IMPOSTAZIONI & "\em2.wlc"
        NOMEFILE_ACCOUNTWL = CARTELLA_IMPOSTAZIONI & "\emwlc.wlc"
        NOMEFILE_ACCOUNTWL_TMP = CARTELLA_IMPOSTAZIONI & "\emwlc_tmp.wlc"
        NOMEFILE_EMAILS_TMP = CARTELLA_IMPOSTAZIONI & "\emails.bin"
        NOMEFILE_EMAIL_SETTINGS = CARTELLA_IMPOSTAZIONI & "\email.wlc"

        CARTELLA_RUBRICA = CARTELLA_DOCUMENTI_PERSONALI & "\Rubrica"
        NOMEFILE_RUBRICA = CARTELLA_RUBRICA & "\Rubrica.xml"
        NOMEFILE_SEGNALIBRI = CARTELLA_DOCUMENTI_DEFAULT & "\Segnalibri.xml"
        NOMEFILE_APPUNTAMENTI = CARTELLA_DOCUMENTI_DEFAULT & "\Appuntamenti.dat"
        NOMEFILE_RECORDS_TESSERE_BRAILLE = CARTELLA_DOCUMENTI_DEFAULT & "\RecordsTB.dat"

        NOMEFILE_SPEECH_SETTINGS = CARTELLA_IMPOSTAZIONI & "\spc.wlc"
        NOMEFILE_BRAILLE_SETTINGS = CARTELLA_IMPOSTAZIONI & "\brl.wlc"
        NOMEFILE_KEYBOARD_SETTINGS = CARTELLA_IMPOSTAZIONI & "\kbd.wlc"
        NOMEFILE_NOME_UTENTE = CARTELLA_IMPOSTAZIONI & "\nomeutente.wlc"
        NOMEFILE_FOLDER_SETTINGS = CARTELLA_IMPOSTAZIONI & "\folders.wlc"

        ' These working folders are reset to the defaults each time this runs.
        gsCartellaDocumenti = CARTELLA_DOCUMENTI_DEFAULT
        gsCartellaMusica = CARTELLA_MUSICA_DEFAULT
        gsCartellaImmagini = CARTELLA_IMMAGINI_DEFAULT
        gsCartellaAudioLibri = CARTELLA_AUDIOLIBRI_DEFAULT

        NOMEFILE_MEDIA_PLAYER_SETTINGS = CARTELLA_IMPOSTAZIONI & "\mp.wlc"
        NOMEFILE_SCANNER_SETTINGS = CARTELLA_IMPOSTAZIONI & "\scan.wlc"
        NOMEFILE_BLACK_PRINT_SETTINGS = CARTELLA_IMPOSTAZIONI & "\stampaNero.wlc"
        NOMEFILE_BRAILLE_PRINT_SETTINGS = CARTELLA_IMPOSTAZIONI & "\stampaBraille.wlc"

        NOMEFILE_ACCOUNT_FELTRE = CARTELLA_IMPOSTAZIONI & "\accFeltre.wlc"
        NOMEFILE_ACCOUNT_UIC = CARTELLA_IMPOSTAZIONI & "\accUic.wlc"
        NOMEFILE_ACCOUNT_TELEBOOK = CARTELLA_IMPOSTAZIONI & "\accTelebook.wlc"
        NOMEFILE_ACCOUNT_SALOTTOPERTUTTI = CARTELLA_IMPOSTAZIONI & "\accSalotto.wlc"
        NOMEFILE_BIBLIOTECA = CARTELLA_IMPOSTAZIONI & "\biblio.wlc"

        CARTELLA_GAZZETTINO = CARTELLA_GIORNALI & "\IlGazzettino"
        NOMEFILE_PRIMO_ACCESSO_GAZZETTINO = CARTELLA_IMPOSTAZIONI & "\z1ig.wlc"

        CARTELLA_MESSAGGERO = CARTELLA_GIORNALI & "\IlMessaggero"
        NOMEFILE_PRIMO_ACCESSO_MESSAGGERO = CARTELLA_IMPOSTAZIONI & "\z1imes.wlc"

        CARTELLA_MATTINO = CARTELLA_GIORNALI & "\IlMattino"
        NOMEFILE_PRIMO_ACCESSO_MATTINO = CARTELLA_IMPOSTAZIONI & "\z1imat.wlc"

        CARTELLA_CORRIERE_ADRIATICO = CARTELLA_GIORNALI & "\IlCorriereAdriatico"
        NOMEFILE_PRIMO_ACCESSO_CORRIERE_ADRIATICO = CARTELLA_IMPOSTAZIONI & "\z1ica.wlc"

        CARTELLA_NUOVO_QUOTIDIANO_DI_PUGLIA = CARTELLA_GIORNALI & "\IlNuovoQuotidianoDiPuglia"
        NOMEFILE_PRIMO_ACCESSO_NUOVO_QUOTIDIANO_DI_PUGLIA = CARTELLA_IMPOSTAZIONI & "\z1inqp.wlc"

        CARTELLA_LASTAMPA = CARTELLA_GIORNALI & "\LaStampa"
        CARTELLA_RIVISTE_TORVEVO = CARTELLA_GIORNALI & "\RivisteTORVEVO"
        NOMEFILE_PRIMO_ACCESSO_LASTAMPA = CARTELLA_IMPOSTAZIONI & "\z1ls.wlc"

        CARTELLA_ADIGE = CARTELLA_GIORNALI & "\LAdige"
        NOMEFILE_PRIMO_ACCESSO_LADIGE = CARTELLA_IMPOSTAZIONI & "\z1la.wlc"

        NOMEFILE_PRIMO_ACCESSO_TRECCANI = CARTELLA_IMPOSTAZIONI & "\z1vt.wlc"
        NOMEFILE_PRIMO_ACCESSO_CALCOLOPERCORSO = CARTELLA_IMPOSTAZIONI & "\z1calcp.wlc"

        NOMEFILE_WL_USERS_LOCALE = CARTELLA_DOCUMENTI_PERSONALI & "\wl_usrs.bin"
        NOMEFILE_WL_USERS_BIN_FTP = "ftp://ftp.userlist.example/files/wl_usrs.bin"

        NOMEFILE_PRIMO_ACCESSO_LABIBBIA = CARTELLA_IMPOSTAZIONI & "\z1lbib.wlc"
        NOMEFILE_PRIMO_ACCESSO_INTERNET = CARTELLA_IMPOSTAZIONI & "\z1vint.wlc"
        NOMEFILE_PRIMO_ACCESSO_BRISCOLA = CARTELLA_IMPOSTAZIONI & "\z1vbris.wlc"
        NOMEFILE_PRIMO_ACCESSO_LABIRINTO = CARTELLA_IMPOSTAZIONI & "\z1vlab.wlc"
        NOMEFILE_PRIMO_ACCESSO_YOUTUBE = CARTELLA_IMPOSTAZIONI & "\z1vyt.wlc"
        NOMEFILE_PRIMO_ACCESSO_ACCOUNT_WL = CARTELLA_IMPOSTAZIONI & "\z1vawl.wlc"
        NOMEFILE_ALMANAC_SETTINGS = CARTELLA_IMPOSTAZIONI & "\almanac.wlc"

        NOMEFILE_OTHER_SETTINGS = Path.Combine(CARTELLA_IMPOSTAZIONI, "oSettings.wlc")
        NOMEFILE_WINLUCY_SETTINGS_XML = Path.Combine(CARTELLA_IMPOSTAZIONI, "WLSettings.xml")
        NOMEFILE_NOME_LICENZA = CARTELLA_IMPOSTAZIONI & "\lic.wlc"

        NOMEFILE_DATI_PERSONA_RICHIEDENTE_UN_SERVIZIO = CARTELLA_IMPOSTAZIONI & "\datiUtente.wlc"
        NOMEFILE_DATI_PERSONA_RICHIEDENTE_UN_SERVIZIO_XML = CARTELLA_IMPOSTAZIONI & "\datiUtente.xml"
        NOMEFILE_DATI_PERSONA_RICHIEDENTE_UN_SERVIZIO_XML_TMP = CARTELLA_IMPOSTAZIONI & "\datiUtente_tmp.xml"

        NOME_FILE_DB_OBVEZA = CARTELLA_OBVEZA & "\Obveza.mdb"
        NOME_FILE_DAT_SALUTE = CARTELLA_OBVEZA & "\Salu.dat"
        NOME_FILE_DAT_RICETTE = CARTELLA_OBVEZA & "\Rice.dat"
        NOME_FILE_DAT_DIZIONARIO = CARTELLA_OBVEZA & "\Dizio1.dat"
        NOME_FILE_DAT_ECONOMIA_DOMESTICA = CARTELLA_OBVEZA & "\Eco.dat"

        NOMEFILE_NOME_WL_LOG = CARTELLA_IMPOSTAZIONI & "\WLLog.txt"

        NOMEFILE_PAGINAWEB_YOUTUBE = CARTELLA_IMPOSTAZIONI & "\youtube.html"

        NOMEFILE_PREFERITI_YOUTUBE = CARTELLA_IMPOSTAZIONI & "\youtube.txt"
        NOMEFILE_PREFERITI_TELEVIDEO = CARTELLA_IMPOSTAZIONI & "\televideo.txt"
        NOMEFILE_PREFERITI_BROWSER_LIBERO = CARTELLA_IMPOSTAZIONI & "\browserlibero.txt"
        NOMEFILE_PREFERITI_DESTINATARI_EMAIL = CARTELLA_IMPOSTAZIONI & "\destEmail.txt"
        ' LoadRecipientsFromFile and SaveRecipientsToFile use this path, so they depend on this
        ' routine having run.
        NOME_FILE_ELENCO_DESTINATARI = Path.Combine(CARTELLA_POSTA, "Recipients.txt")

        NOMEFILE_COLORS_SETTINGS = CARTELLA_IMPOSTAZIONI & "\colors.wlc"
        NOMEFILE_CHAR_SETTINGS = CARTELLA_IMPOSTAZIONI & "\char.wlc"

        NOMEFILE_NVDA_SETTINGS = CARTELLA_IMPOSTAZIONI & "\nvda.wlc"
        NOMEFILE_LANGUAGE_SETTINGS = CARTELLA_IMPOSTAZIONI & "\language.wlc"

        ' Nome e cognome dell'utente (e l'email salvata): dal file scritto da SaveNomeCognome,
        ' altrimenti dai dati della registrazione. Senza nessuno dei due restano vuoti.
        Try
            If Not LoadNomeCognomeEmail(gsNomeUtente, gsCognomeUtente, gsEmail, NOMEFILE_NOME_UTENTE) OrElse gsNomeUtente = "" Then
                Dim datiRegistrazione As New WinlucyRegistrazione.UserData
                If datiRegistrazione.LoadFromFile(NOMEFILE_DATI_PERSONA_RICHIEDENTE_UN_SERVIZIO_XML) Then
                    gsNomeUtente = datiRegistrazione.sNome
                    gsCognomeUtente = datiRegistrazione.sCognome
                End If
            End If
        Catch ex As Exception
        End Try
        If gsNomeUtente Is Nothing Then gsNomeUtente = ""
        If gsCognomeUtente Is Nothing Then gsCognomeUtente = ""
    End Sub

    ''' <summary>
    ''' These values are the Win32 InternetGetConnectedState flag bits and can be combined. For
    ''' example, lan Or configured = 66.
    ''' </summary>
    Public Enum InetConnState As Integer
        modem = 1
        lan = 2
        proxy = 4
        ras = 16
        offline = 32
        configured = 64
    End Enum

    ''' <summary>
    ''' These values are the Win32 mouse_event flag bits. A click combines down and up, for example
    ''' LEFTDOWN Or LEFTUP = 6. ABSOLUTE makes coordinates absolute rather than relative.
    ''' </summary>
    Public Enum meFlags As Integer
        MOUSEEVENTF_MOVE = 1
        MOUSEEVENTF_LEFTDOWN = 2
        MOUSEEVENTF_LEFTUP = 4
        MOUSEEVENTF_RIGHTDOWN = 8
        MOUSEEVENTF_RIGHTUP = 16
        MOUSEEVENTF_MIDDLEDOWN = 32
        MOUSEEVENTF_MIDDLEUP = 64
        MOUSEEVENTF_XDOWN = 128
        MOUSEEVENTF_XUP = 256
        MOUSEEVENTF_WHEEL = 2048
        MOUSEEVENTF_VIRTUALDESK = 16384
        MOUSEEVENTF_ABSOLUTE = 32768
    End Enum

End Module
