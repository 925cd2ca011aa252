' Runs the web radio feature as a loop of modal dialogs. The user picks either a fixed station or
' one of five SHOUTCAST directory searches. A search result is downloaded as XML into the music
' folder, parsed into station records and shown as a list. The chosen station's PLS playlist is
' then downloaded, rewritten as a WPL file and opened in a player dialog. Module fields carry
' state between steps: risultatiRadio holds the last search results, elencoGeneri caches the genre
' list, and sArray passes stream addresses from LoadPlaylist to ConvertPls2Wpl, so LoadPlaylist
' must run first. The integer-returning helpers return 0 on success and 1 on failure.
Imports System.Speech.Synthesis
Imports System.Reflection
Imports System.Xml
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Security.Cryptography
Imports WindowsApplication1.LogHandler
Imports System.Collections.Generic
Imports WindowsApplication1.Winlucy.Utility
Imports WindowsApplication1.Winlucy.Dialogs
Imports WinLucy

Module WebRadio

    ''' <summary>
    ''' Stream addresses read from the last PLS file; LoadPlaylist replaces the whole list and
    ''' ConvertPls2Wpl writes one WPL entry per item.
    ''' </summary>
    Dim sArray As List(Of String)
    ''' <summary>
    ''' The last player dialog shown; it is kept between stations so the next one can dispose it
    ''' before a new player is created.
    ''' </summary>
    Dim dlgRp As RadioPlayer = Nothing

#Region "Enumerations"

#End Region

#Region "Constants"
    ''' <summary>
    ''' Developer key sent as the k= parameter of every directory request, including the genre list
    ''' download.
    ''' </summary>
    Private Const sDevID As String = "YOUR_SHOUTCAST_DEV_ID"
#End Region

#Region "Variabili"
    ''' <summary>
    ''' Station records from the most recent search; the station list dialog indexes into it by
    ''' position, so its order must match the names shown.
    ''' </summary>
    Dim risultatiRadio As ArrayList = Nothing
    ''' <summary>
    ''' Genre names, filled once per run on the first genre search and reused afterwards.
    ''' </summary>
    Dim elencoGeneri As ArrayList = Nothing
    ''' <summary>
    ''' Fallback genres copied into elencoGeneri, in this order, when the genre list cannot be
    ''' downloaded or read.
    ''' </summary>
    Dim elencoGeneriDefault() As String = {"Alternative", "00s", "30s", "40s", "50s", "60s", "70s", "80s", "90s", "Acid House", "Acid Jazz", "Acoustic Blues", "Adult", "Adult Album Alternative", "Adult Alternative", "Adult Contemporary", "African", "Afrikaans", "Alt Country", "Alternative", "Alternative Folk", "Alternative Rap", "Ambient", "Americana", "Anime", "Anniversary", "Arabic", "Asian", "Avant Garde", "Bachata", "Banda", "Barbershop", "Baroque", "Best Of", "Big Band", "Big Beat", "Birthday", "Black Metal", "BlogTalk", "Bluegrass", "Blues", "Bollywood", "Bop", "Bossa Nova", "Brazilian", "Breakbeat", "British Invasion", "Britpop", "Bubblegum Pop", "Cajun and Zydeco", "Caribbean", "Celtic", "Chamber", "Chicago Blues", "Chill", "Chinese", "Choral", "Christian", "Christian Metal", "Christian Rap", "Christian Rock", "Christmas", "Classic Alternative", "Classic Christian", "Classic Country", "Classic Jazz", "Classic Metal", "Classic R&B", "Classic Rock", "Classical", "Classical Period", "College", "Comedy", "Community", "Contemporary Bluegrass", "Contemporary Blues", "Contemporary Country", "Contemporary Folk", "Contemporary Gospel", "Contemporary R&B", "Contemporary Reggae", "Cool Jazz", "Country", "Country Blues", "Cumbia", "Dance", "Dance Pop", "Dancehall", "Dancepunk", "Decades", "Delta Blues", "Demo", "Dirty South", "Disco", "Doo Wop", "Downtempo", "Dream Pop", "Drum and Bass", "Dub", "Early Classical", "East Coast Rap", "Easy Listening", "Eclectic", "Educational", "Electric Blues", "Electro", "Electronic", "Emo", "Environmental", "Ethnic Fusion", "European", "Exotica", "Experimental", "Extreme Metal", "Female", "Filipino", "Folk", "Folk Rock", "Freestyle", "French", "Funk", "Fusion", "Gangsta Rap", "Garage", "Garage Rock", "German", "Glam", "Gospel", "Goth", "Government", "Greek", "Grindcore", "Grunge", "Hair Metal", "Halloween", "Hanukkah", "Hard Bop", "Hard House", "Hard Rock", "Hardcore", "Hawaiian and Pacific", "Healing", "Heartache", "Heavy Metal", "Hebrew", "Hindi", "Hip Hop", "Honeymoon", "Honky Tonk", "Hot Country Hits", "House", "IDM", "Idols", "Impressionist", "Indian", "Indie Pop", "Indie Rock", "Industrial", "Inspirational", "Instrumental", "International", "Islamic", "Jam Bands", "Japanese", "Jazz", "JPOP", "JROCK", "Jungle", "Kids", "Klezmer", "Korean", "KPOP", "Kwanzaa", "Latin", "Latin Dance", "Latin Jazz", "Latin Pop", "Latin Rap and Hip Hop", "Latin Rock", "LGBT", "Light Rock", "LoFi", "Lounge", "Love and Romance", "Mariachi", "Meditation", "Mediterranean", "Merengue", "Metal", "Metalcore", "Middle Eastern", "Misc", "Mixtapes", "Modern", "Modern Rock", "Motown", "Neo Soul", "New Acoustic", "New Age", "New Wave", "News", "Noise Pop", "North American", "Old School", "Old Time", "Old Time Radio", "Oldies", "Opera", "Orchestral Pop", "Original Score", "Other Talk", "Party Mix", "Patriotic", "Piano", "Piano Rock", "Political", "Polka", "Pop", "Pop Reggae", "Post Punk", "Power Metal", "Power Pop", "Praise and Worship", "Prog Rock", "Progressive", "Progressive Metal", "Psychedelic", "Public Radio", "Punk", "Quiet Storm", "R&B and Urban", "Ragga", "Rainy Day Mix", "Ranchera", "Rap", "Rap Metal", "Reality", "Reggae", "Reggae Roots", "Reggaeton", "Regional Mexican", "Rock", "Rock & Roll", "Rock Steady", "Rockabilly", "Romantic", "Russian", "Salsa", "Scanner", "Seasonal and Holiday", "Sermons and Services", "Sexy", "Showtunes", "Shuffle", "Singer and Songwriter", "Ska", "Smooth Jazz", "Soca", "Soft Rock", "Soul", "Soundtracks", "South American", "Southern Gospel", "Space Age Pop", "Spiritual", "Spoken Word", "Sports", "Sports", "Surf", "Swing", "Symphony", "Talk", "Tamil", "Tango", "Techno", "Technology", "Teen Pop", "Tejano", "Themes", "Top 40", "Traditional Folk", "Traditional Gospel", "Trance", "Travel Mix", "Tribal", "Tribute", "Trip Hop", "Trippy", "Tropicalia", "Turkish", "Turntablism", "Underground Hip Hop", "Urban Contemporary", "Valentine", "Video Game Music", "Vocal Jazz", "Wedding", "West Coast Rap", "Western", "Winter", "Work Mix", "World Folk", "World Fusion", "World Pop", "Worldbeat", "Xtreme", "Zouk"}
#End Region

#Region "Web Radio"

    ''' <summary>
    ''' Shows the main menu until the user escapes or a search result file fails to parse. Labels
    ''' and GoTo jumps move between the main menu, the genre and text prompts, the station list and
    ''' the player. Each dialog remembers its last selected index so that reopening it highlights
    ''' the previous choice.
    ''' </summary>
    Sub GestisciWebRadio()

        Dim sUrl As String = ""
        Dim bEssendoRadio24 As Boolean = False

        ' The first entry is a literal that the Case at the top of the selection must match
        ' exactly; the others are shared localized menu strings compared the same way.
        Dim elencoMenuWebRadio() As String = {"Radio24", gsMenu_RicercaPerGenere, gsMenu_RicercaPerCanzoneInOnda, gsMenu_RicercaGenerica, gsMenu_RicercaTop500Radio, gsMenu_RicercaUnaRadioACaso}

        Dim dlgMsg As New Messaggio
        Dim i As Integer = 0
        Dim iElemToSelect As Integer = -1

        Dim dalgo As New SelezionaStringaInLista
        dalgo.sLabel = gsMsg_SelezionaSpazio
        dalgo.Text = gsMsg_SelezionaSpazio
        i = 0
        'ciclo per costruzione menu di scelta tipo di attività
        For Each sElem As String In elencoMenuWebRadio
            ' Grows the dialog's array by one slot per item, so index i always equals the menu
            ' position.
            ReDim Preserve dalgo.stringhe(i)
            dalgo.stringhe(i) = elencoMenuWebRadio(i)
            i = i + 1
        Next



' Target of every jump back to the main menu; the jump re-enters the While loop from the top.
RectRadio:
        While True
            If iElemToSelect <> -1 Then dalgo.iElemToSelect = iElemToSelect
            dalgo.ShowDialog()

            ' Escape on the main menu leaves the sub entirely.
            If dalgo.escape Then Exit While
            Dim sScelta As String = dalgo.sResult
            iElemToSelect = dalgo.iResult


            ' Every search downloads into this same file and overwrites the previous result.
            Dim sFileNameScaricato As String = IO.Path.Combine(gsCartellaMusica, "RadioList.xml")
            Dim sDownloadUrl As String = ""
            ' Stays Nothing on the fixed-station path; the player setup branches on
            ' bEssendoRadio24 and does not read it there.
            Dim sInfoRadioSel As DATIRADIO = Nothing

            'esamina il punto scelto in questo momento nel menu
            Select Case sScelta
                Case "Radio24"
                    ' Marks the fixed station so the player gets hard-coded details and FineRadio
                    ' returns to the main menu instead of a station list.
                    bEssendoRadio24 = True
                    sUrl = "http://shoutcast2.radio24.it:8000/listen.pls"
                    ' Skips the download and the station list, going straight to fetching the
                    ' playlist.
                    GoTo AvviaRadio
                Case gsMenu_RicercaPerGenere
                    If elencoGeneri Is Nothing Then
                        elencoGeneri = New ArrayList
                        ' A nonzero result appends the defaults. If the download works but
                        ' contains no genre rows, the result is 0 and the list stays empty.
                        If GetElencoGeneri() <> 0 Then 'estrae e salva l'elenco dei generi
                            For Each sGenere As String In elencoGeneriDefault
                                elencoGeneri.Add(sGenere)
                            Next
                        End If
                    End If
                    Dim sGenereSelezionato As String = ""
                    Dim dalgo2 As New SelezionaStringaInLista
                    ' Chooses the singular or plural label text; a count of 0 uses the plural.
                    If elencoGeneri.Count = 1 Then
                        dalgo2.sLabel = elencoGeneri.Count & gsMsg_spazioTrovato
                    Else
                        dalgo2.sLabel = elencoGeneri.Count & gsMsg_spazioTrovati
                    End If
                    Dim ix As Integer = 0
                    Dim sGenereTrovato As String = ""
                    For Each sGenereTrovato In elencoGeneri 'ciclo per costruzione elenco trovato file xml
                        ReDim Preserve dalgo2.stringhe(ix)
                        dalgo2.stringhe(ix) = sGenereTrovato
                        ix = ix + 1
                    Next
                    Dim iElem2Sel As Integer = -1
RectGenere2:
                    If iElem2Sel <> -1 Then dalgo2.iElemToSelect = iElem2Sel
                    ' Lets pending window messages be processed before the next modal dialog
                    ' opens.
                    Application.DoEvents()
                    dalgo2.ShowDialog()
                    ' Escape here returns to the main menu rather than the genre list.
                    If dalgo2.escape Then GoTo RectRadio
                    iElem2Sel = dalgo2.iResult
                    sGenereSelezionato = dalgo2.sResult

                    ' The genre is escaped so its characters cannot break the query. For example,
                    ' "Rock & Roll" becomes "Rock%20%26%20Roll", so the ampersand is not read as a
                    ' new parameter.
                    sDownloadUrl = "http://api.shoutcast.com/legacy/genresearch?k=" & sDevID & "&genre=" & Uri.EscapeDataString(sGenereSelezionato) & "&f=xml"
                Case gsMenu_RicercaPerCanzoneInOnda

                    Dim sFiltroCanzone As String = ""
                    Dim frmRichiediStringa2 As New WinlucyRichiediStringa(gsMsg_InserisciCanzone, "")
                    frmRichiediStringa2.Text = gsMsg_InserisciCanzone
                    frmRichiediStringa2.ShowDialog()

                    ' Cancel returns to the main menu. Text that is entered, even blank, is sent
                    ' as it is.
                    If frmRichiediStringa2.DialogResult = DialogResult.Cancel Then GoTo RectRadio
                    sFiltroCanzone = frmRichiediStringa2.Value
                    sDownloadUrl = "http://api.shoutcast.com/station/nowplaying?k=" & sDevID & "&ct=" & Uri.EscapeDataString(sFiltroCanzone) & "&f=xml"

                Case gsMenu_RicercaGenerica

                    Dim sFiltroDescrizione As String = ""
                    Dim frmRichiediStringa3 As New WinlucyRichiediStringa(gsMsg_CosaCerchi, "")
                    frmRichiediStringa3.Text = gsMsg_CosaCerchi
' Re-entry point that shows the same prompt again after blank input is rejected.
NewQuery1:
                    frmRichiediStringa3.ShowDialog()

                    If frmRichiediStringa3.DialogResult = DialogResult.Cancel Then GoTo RectRadio
                    sFiltroDescrizione = frmRichiediStringa3.Value

                    ' Whitespace-only input is refused with a message, and the prompt reopens
                    ' instead of sending an empty search.
                    If sFiltroDescrizione.Trim = "" Then
                        Dim msgDlg1 As New Messaggio
                        msgDlg1.sLabel = gsMsg_StringaVuotaNonValida
                        msgDlg1.ShowDialog()
                        GoTo NewQuery1
                    End If

                    sDownloadUrl = "http://api.shoutcast.com/legacy/stationsearch?k=" & sDevID & "&search=" & Uri.EscapeDataString(sFiltroDescrizione) & "&f=xml"
                Case gsMenu_RicercaTop500Radio

                    sDownloadUrl = "http://api.shoutcast.com/legacy/Top500?k=" & sDevID & "&f=xml"
                Case gsMenu_RicercaUnaRadioACaso
                    ' Asks for at most 30 random stations.
                    sDownloadUrl = "http://api.shoutcast.com/station/randomstations?k=" & sDevID & "&f=xml&limit=30"
            End Select

            ' The download runs inside the dialog's ShowDialog call. The code only checks
            ' afterwards whether the local file exists.
            Dim o As New FileDownloadViaHttp
            o.sNomeFileCompletodiPathHttp = sDownloadUrl
            o.bOverwriteExistingFile = True
            o.bSilentDownload = False
            o.bFinalMessageYN = False
            o.bInitialMessageYN = False
            o.sDownloadMessage = gsMsg_RicercaRadioInCorso
            o.sNomeFileCompletodiPathLocale = sFileNameScaricato
            o.ShowDialog()

            ' No file means nothing to parse, so control goes back to the main menu.
            If Not File.Exists(sFileNameScaricato) Then GoTo RectRadio 'se non c'è un file torna al menu
            'c'è un file, allora ricerca le radio da esso
            Dim r3 As Boolean = EstraiRisultatiRicercaRadioDaFileXML(sFileNameScaricato)
            ' The parser returns an Integer that is converted to Boolean here: 0 becomes False and
            ' continues, while 1 (a parse failure) becomes True and ends the whole loop.
            If r3 = True Then Exit While
            ' A readable file with no station rows leaves the list empty; the user is told and
            ' returned to the main menu.
            If risultatiRadio.Count = 0 Then 'se non ci sono radio uscita
                Dim dlgTxt As New Messaggio
                dlgTxt.sLabel = gsMsg_NessunaRadioTrovataPremiInvio
                dlgTxt.ShowDialog()
                GoTo RectRadio
            End If
            Dim dalgoRadio As New SelezionaStringaInLista
            If risultatiRadio.Count = 1 Then
                dalgoRadio.sLabel = risultatiRadio.Count & gsMsg_spazioTrovata
            Else
                dalgoRadio.sLabel = risultatiRadio.Count & gsMsg_spazioTrovate
            End If
            Dim iEle As Integer = 0
            'ciclo per costruzione elenco radio trovate
            Dim sRadioTrovata As DATIRADIO
            ' Names are added in risultatiRadio order, so the dialog's iResult can be used
            ' directly as an index into risultatiRadio.
            For Each sRadioTrovata In risultatiRadio
                ReDim Preserve dalgoRadio.stringhe(iEle)
                dalgoRadio.stringhe(iEle) = sRadioTrovata.sNomeRadio
                iEle = iEle + 1
            Next

            Dim iSceltaRadio As Integer = -1
' Return point after the player closes, so the same station list reopens with the last station
' highlighted.
RectArgomentiGuidata:
            If iSceltaRadio <> -1 Then dalgoRadio.iElemToSelect = iSceltaRadio
            Application.DoEvents()
            dalgoRadio.ShowDialog()

            ' Escape from the station list goes back to the main menu.
            If dalgoRadio.escape Then GoTo RectRadio
            iSceltaRadio = dalgoRadio.iResult
            sInfoRadioSel = New DATIRADIO()
            sInfoRadioSel = risultatiRadio.Item(iSceltaRadio)
            ' Builds the station's tune-in playlist address from the directory ID in the chosen
            ' record.
            sUrl = "http://yp.shoutcast.com/sbin/tunein-station.pls?id=" & sInfoRadioSel.sID

' Reached from the fixed-station jump or after choosing a station; both paths set sUrl before
' arriving here.
AvviaRadio:
            Dim sPathPlayListWPL As String = IO.Path.Combine(gsCartellaMusica, "Playlist.wpl")
            'questa funzione scarica il file pls unico o principale della radio e lo converte nel formato wpl che può essere riprodotto con Windows Media Player
            Dim rconvpls2wpl As Integer = GetRadioPlaylistPLSAndConvert2WPL(sUrl, sPathPlayListWPL)
            ' Without the station's playlist the player is not opened (a failed download has said
            ' so), and the station's list comes back as after the player closes.
            If rconvpls2wpl <> 0 Then GoTo FineRadio
            ' Releases the previous player before replacing it, because dlgRp outlives each
            ' session.
            If dlgRp IsNot Nothing Then dlgRp.Dispose()
            dlgRp = New RadioPlayer
            dlgRp.sFileToOpen = sPathPlayListWPL
            dlgRp.StartPosition = FormStartPosition.CenterParent
            MediaPlayerNascosto = False 'esce la posizione del mediaplayer dalla barra messaggi per andare a centro schermo
            ' The fixed station has no directory record, so its name, genre and bit rate are set
            ' directly.
            If bEssendoRadio24 Then
                dlgRp.sNomeRadio = "Radio24"
                dlgRp.sGenereRadio = "Talk"
                dlgRp.sBitRate = "128"
            Else
                dlgRp.sNomeRadio = sInfoRadioSel.sNomeRadio
                dlgRp.sGenereRadio = sInfoRadioSel.sGenere
                dlgRp.sBitRate = sInfoRadioSel.sBitRate
            End If
            dlgRp.ShowDialog()
' Reached after the player closes or after the playlist could not be prepared.
FineRadio:
            ' The fixed station has no station list to return to, so the flag is cleared and
            ' control goes to the main menu.
            If bEssendoRadio24 Then
                bEssendoRadio24 = False
                GoTo RectRadio
            End If
            GoTo RectArgomentiGuidata
        End While



    End Sub
    ''' <summary>
    ''' Rebuilds risultatiRadio from a directory XML file. Each station element becomes one
    ''' DATIRADIO record, with empty strings for missing attributes. Returns 0 even when the file
    ''' holds no stations, and 1 on any exception.
    ''' </summary>
    Private Function EstraiRisultatiRicercaRadioDaFileXML(sNomeFileXML As String) As Integer
        Try

            'verifica  e legge il file  XML
            'restituisce una arraylist da usare come risultati della ricerca

            If risultatiRadio Is Nothing Then
                risultatiRadio = New ArrayList
            Else
                risultatiRadio.Clear()
            End If
            If File.Exists(sNomeFileXML) Then
                'carica in un dataset
                Dim dsRadio As New DataSet
                dsRadio.DataSetName = "stationlist"
                Dim fs As New IO.FileStream(sNomeFileXML, IO.FileMode.Open)
                Dim xr As New System.Xml.XmlTextReader(fs)
                ' With no resolver, external resources named in the document are not fetched while
                ' reading.
                xr.XmlResolver = Nothing
                ' ReadXml infers the schema. Station elements become a "station" table, and only
                ' the attributes actually present become columns.
                dsRadio.ReadXml(xr)
                xr.Close()
                fs.Close()
                'legge i tag che gli interessano
                If dsRadio.Tables.Contains("station") Then
                    If dsRadio.Tables("station").Rows.Count > 0 Then
                        For i = 0 To dsRadio.Tables("station").Rows.Count - 1
                            If dsRadio.Tables("station").Columns.Count > 0 Then
                                Dim sNomeRadio As String = ""
                                Dim sMEDIATYPE As String = ""
                                Dim sID As String = ""
                                Dim sBR As String = ""
                                Dim sTipoDiGenere As String = ""
                                Dim sCT As String = ""
                                Dim sLC As String = ""
                                ' Each column is checked first because the inferred schema lacks
                                ' any attribute that no station carried.
                                If dsRadio.Tables("station").Columns.Contains("name") Then
                                    ' DBNull marks a station without this attribute; the value
                                    ' then stays an empty string instead of throwing on
                                    ' conversion.
                                    If dsRadio.Tables("station").Rows(i).Item("name") IsNot DBNull.Value Then sNomeRadio = dsRadio.Tables("station").Rows(i).Item("name")
                                End If
                                If dsRadio.Tables("station").Columns.Contains("mt") Then
                                    If dsRadio.Tables("station").Rows(i).Item("mt") IsNot DBNull.Value Then sMEDIATYPE = dsRadio.Tables("station").Rows(i).Item("mt")
                                End If
                                If dsRadio.Tables("station").Columns.Contains("id") Then
                                    If dsRadio.Tables("station").Rows(i).Item("id") IsNot DBNull.Value Then sID = dsRadio.Tables("station").Rows(i).Item("id")
                                End If
                                If dsRadio.Tables("station").Columns.Contains("br") Then
                                    If dsRadio.Tables("station").Rows(i).Item("br") IsNot DBNull.Value Then sBR = dsRadio.Tables("station").Rows(i).Item("br")
                                End If
                                If dsRadio.Tables("station").Columns.Contains("genre") Then
                                    If dsRadio.Tables("station").Rows(i).Item("genre") IsNot DBNull.Value Then sTipoDiGenere = dsRadio.Tables("station").Rows(i).Item("genre")
                                End If
                                If dsRadio.Tables("station").Columns.Contains("ct") Then
                                    If dsRadio.Tables("station").Rows(i).Item("ct") IsNot DBNull.Value Then sCT = dsRadio.Tables("station").Rows(i).Item("ct")
                                End If
                                If dsRadio.Tables("station").Columns.Contains("lc") Then
                                    If dsRadio.Tables("station").Rows(i).Item("lc") IsNot DBNull.Value Then sLC = dsRadio.Tables("station").Rows(i).Item("lc")
                                End If


                                Dim sRecRadio As New DATIRADIO
                                sRecRadio.sNomeRadio = sNomeRadio
                                sRecRadio.sMediaType = sMEDIATYPE
                                sRecRadio.sID = sID
                                sRecRadio.sBitRate = sBR
                                sRecRadio.sGenere = sTipoDiGenere
                                sRecRadio.sCT = sCT
                                sRecRadio.sLC = sLC
                                ' Records are added in document order, which is the order the
                                ' station list shows.
                                risultatiRadio.Add(sRecRadio)
                            End If
                        Next
                    End If
                End If
            End If

            ' Also reached when the file is missing, which returns success with an empty list.
            Return 0
        Catch ex As Exception
            ' Malformed XML or an unreadable file lands here and returns 1, which the caller
            ' treats as a reason to leave the menu loop.
            Return 1
        End Try
    End Function
    ''' <summary>
    ''' Downloads the genre list to Genres.xml in the music folder and appends its names to
    ''' elencoGeneri. Returns 1 if the file is absent or cannot be parsed.
    ''' </summary>
    Private Function GetElencoGeneri() As Integer
        'scarica l'elenco dei generi musicali da shoutcast
        Dim sPathCompleta As String = IO.Path.Combine(gsCartellaMusica, "Genres.xml")
        Dim sDownloadUrl As String = "http://api.shoutcast.com/legacy/genrelist?k=" & sDevID & "&f=xml"

        Dim o As New FileDownloadViaHttp
        o.sNomeFileCompletodiPathHttp = sDownloadUrl
        o.bOverwriteExistingFile = True
        o.bSilentDownload = False
        o.bFinalMessageYN = False
        o.bInitialMessageYN = False
        o.sDownloadMessage = gsMsg_RicercaGeneriInCorso
        o.sNomeFileCompletodiPathLocale = sPathCompleta
        o.ShowDialog()

        If Not File.Exists(sPathCompleta) Then Return 1
        ' Parsing may already have added some names before a failure, and the caller then appends
        ' the defaults after them.
        Dim r As Integer = EstraiGeneriDaFileXML(sPathCompleta)
        If r <> 0 Then Return 1

        Return 0

    End Function
    ''' <summary>
    ''' Appends one name per genre element to elencoGeneri, which the caller must have created
    ''' first. A genre without a name adds an empty string.
    ''' </summary>
    Private Function EstraiGeneriDaFileXML(sNomeFileXML As String) As Integer
        Try

            ' legge il file xml contenente l'elenco dei generi radiofonici e restituisce una arraylist da usare come risultati della ricerca

            If File.Exists(sNomeFileXML) Then
                'carica in un dataset
                Dim dsRadio As New DataSet
                ' ReadXml turns genre elements into a "genre" table with one column per attribute
                ' present.
                dsRadio.DataSetName = "genrelist"
                Dim fs As New IO.FileStream(sNomeFileXML, IO.FileMode.Open)
                Dim xr As New System.Xml.XmlTextReader(fs)
                xr.XmlResolver = Nothing
                dsRadio.ReadXml(xr)
                xr.Close()
                fs.Close()
                'legge i tag che gli interessano
                If dsRadio.Tables.Contains("genre") Then
                    If dsRadio.Tables("genre").Rows.Count > 0 Then
                        For i = 0 To dsRadio.Tables("genre").Rows.Count - 1
                            If dsRadio.Tables("genre").Columns.Count > 0 Then
                                Dim sNomeGenere As String = ""
                                If dsRadio.Tables("genre").Columns.Contains("name") Then
                                    If dsRadio.Tables("genre").Rows(i).Item("name") IsNot DBNull.Value Then sNomeGenere = dsRadio.Tables("genre").Rows(i).Item("name")
                                End If
                                elencoGeneri.Add(sNomeGenere)
                            End If
                        Next
                    End If
                End If
            End If

            ' Returned even when no genre table exists, so an empty download counts as success.
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function
    ''' <summary>
    ''' Downloads the station playlist to Playlist.pls in the music folder, then converts it into
    ''' the WPL path given. Returns 1 if the download leaves no file or the conversion fails.
    ''' </summary>
    Private Function GetRadioPlaylistPLSAndConvert2WPL(sUrl As String, sNomeFileWPL As String) As Integer
        'scarica il file pls unico o principale della radio e lo converte nel formato wpl che può essere riprodotto con Windows Media Player
        Dim sPathCompl2 As String = IO.Path.Combine(gsCartellaMusica, "Playlist.pls")

        Dim o2 As New FileDownloadViaHttp
        o2.sNomeFileCompletodiPathHttp = sUrl
        o2.bOverwriteExistingFile = True
        o2.bSilentDownload = False
        o2.bFinalMessageYN = False
        o2.bInitialMessageYN = False
        o2.sDownloadMessage = gsMsg_ScaricamentoPlaylistInCorso
        o2.sNomeFileCompletodiPathLocale = sPathCompl2
        o2.ShowDialog()

        If Not File.Exists(sPathCompl2) Then Return 1

        ' Conversion reads the file just downloaded, so a stale Playlist.pls is used only if the
        ' download left the old copy in place.
        Dim rconv As Integer = ConvertPls2Wpl(sPathCompl2, sNomeFileWPL)
        If rconv <> 0 Then Return 1

        Return 0
    End Function
    ''' <summary>
    ''' Loads the PLS addresses into sArray first, then writes a WPL document with one media element
    ''' per address. Any I/O error returns 1.
    ''' </summary>
    Private Function ConvertPls2Wpl(sFilenamePLS As String, ByVal sFilenameWPL As String) As Integer
        Try
            Dim rLoad As Integer = LoadPlaylist(sFilenamePLS)
            If rLoad <> 0 Then Return 1
            ' Deleting first, together with the non-append writer, ensures no earlier playlist
            ' content survives.
            If IO.File.Exists(sFilenameWPL) Then IO.File.Delete(sFilenameWPL)
            Dim sw As New StreamWriter(sFilenameWPL, False)
            ' Each doubled quote inside a string literal writes one quote character, so this line
            ' produces <?wpl version="1.0"?>.
            sw.WriteLine("<?wpl version=" + """" + "1.0" + """" + "?>")
            sw.WriteLine("<smil>")
            sw.WriteLine(vbTab + "<head>")
            sw.WriteLine(vbTab + vbTab + "<meta name=" + """" + "Generator" + """" + " content=" + """" + "Generated by google :: http://google.com" + """" + "/>")
            sw.WriteLine(vbTab + vbTab + "<title>My Playlist  format windows media player </title>")
            sw.WriteLine(vbTab + "</head>")
            sw.WriteLine(vbTab + "<body>")
            sw.WriteLine(vbTab + vbTab + "<seq>")
            ' Addresses are written in PLS order, so the player tries them as a sequence.
            For Each sLine As String In sArray
                sw.WriteLine(vbTab + vbTab + vbTab + "<media src=" + """" & sLine & """" + "/>")
            Next
            sw.WriteLine(vbTab + vbTab + "</seq>")
            sw.WriteLine(vbTab + "</body>")
            sw.WriteLine("</smil>")
            ' Closing flushes the writer; the player opens the file only after this returns.
            sw.Close()
            Return 0
        Catch ex As Exception
            Return 1
        End Try

    End Function
    ''' <summary>
    ''' Reads the PLS file line by line and keeps the value of every entry whose key begins with
    ''' "File". Other keys are skipped. Returns 1 on any read error.
    ''' </summary>
    Private Function LoadPlaylist(laPlaylist As String) As Integer
        'questa funzione carica gli indirizzi della playlist in sArray
        Dim c As StreamReader
        Try
            Dim sAlpha As Text.Encoding
            ' If detection fails it returns Nothing, which falls through to the ASCII branch
            ' below.
            sAlpha = getFileEncoding(laPlaylist)
            Try
                If Not c Is Nothing Then c.Close()
            Catch ex As Exception
            End Try

            ' Compares by reference with the same shared encoding instances that getFileEncoding
            ' returns. The True argument lets the reader switch to whatever encoding a byte order
            ' mark names.
            If sAlpha Is System.Text.Encoding.Unicode Then
                c = New StreamReader(laPlaylist, System.Text.Encoding.Unicode, True)
            ElseIf sAlpha Is System.Text.Encoding.Default Then
                c = New StreamReader(laPlaylist, System.Text.Encoding.Default, True)
            Else
                c = New StreamReader(laPlaylist, System.Text.Encoding.ASCII, True)
            End If

            System.IO.TextReader.Synchronized(c)

            Dim LineValues As String = c.ReadLine()
            sArray = New List(Of String)
            Do Until LineValues Is Nothing
                ' The match is case-sensitive; keys such as Title1, Length1 and NumberOfEntries
                ' are ignored.
                If LineValues.StartsWith("File") Then
                    Dim start As Integer = LineValues.IndexOf("=")
                    ' Mid is 1-based, so start + 2 is the first character after "=". For
                    ' "File1=abc", start is 5 and Mid("File1=abc", 7, 6) returns "abc"; the length
                    ' only needs to reach the end of the line.
                    sArray.Add(Mid(LineValues, start + 2, LineValues.Length - start + 2))
                End If
                LineValues = c.ReadLine()
            Loop
            c.Close()

            LineValues = Nothing : sAlpha = Nothing

            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function
    ''' <summary>
    ''' Guesses a file's encoding from its first four bytes. A seekable stream returns Unicode when
    ''' a byte order mark is found and the system default otherwise. A non-seekable stream returns
    ''' ASCII, and a read failure returns Nothing.
    ''' </summary>
    Private Function getFileEncoding(ByVal fichier As String) As System.Text.Encoding

        Dim Encodage As System.Text.Encoding = Nothing
        Dim open_file As New System.IO.FileStream(fichier, IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
        Try
            If open_file.CanSeek Then
                'BOM is max 3/4 byte
                Dim bom As Byte() = New Byte(4) {}
                ' Bytes past the end of a short file stay zero, so an empty file matches no mark
                ' and gets the default encoding.
                open_file.Read(bom, 0, 4)
                'determine encoding
                If (bom(0) = &HEF And bom(1) = &HBB And bom(2) = &HBF) Or (bom(0) = &HFF And bom(1) = &HFE) Or (bom(0) = &HFE And bom(1) = &HFF) Or (bom(0) = &H0 And bom(1) = &H0 And bom(2) = &HFE And bom(3) = &HFF) Then
                    Encodage = System.Text.Encoding.Unicode
                Else
                    Encodage = System.Text.Encoding.Default
                End If
                'go back to the start
                open_file.Seek(0, System.IO.SeekOrigin.Begin)
            Else
                ' Without seeking, the bytes could not be reread, so no detection is tried.
                Encodage = System.Text.Encoding.ASCII
            End If
        Catch ex As Exception
        Finally
            ' The stream is closed in Finally so that LoadPlaylist can reopen the file even if
            ' detection threw.
            open_file.Close()
            open_file.Dispose()
            open_file = Nothing
        End Try
        Return Encodage
    End Function
#End Region


End Module
