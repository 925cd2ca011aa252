' Lets the user read a daily newspaper that is published as zip archives on an FTP server. When
' the form is shown, GestisciLAdige checks the last ten days for an archive named after each date
' and lists the ones it finds. It downloads and unpacks the chosen archive into a local folder,
' then steps through nested pick-lists of sections and articles and opens the chosen article in a
' reader window. Each status message is written into WebText and sent to braille and speech by
' UpdateFirstRowOnBS. The whole session runs synchronously, and the form closes when it returns.
Imports System.IO
Imports TalteVan.Newspapers

Public Class WebLAdige
  Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

  Private statoForm As New FormState
  Private autoReadMode As Boolean = False
  Private autoReadStartPosition As Integer = 0
  Private autoReadEndPosition As Integer = 0
  Private iCurrentVideoLine As Integer = 0
  Private iCurrentVideoLineOld As Integer = 0
  Private sSelectedText As String = ""
  Private sSelectedTextOld As String = ""
  Private sNomeFileCorrente As String = ""
  Private bFileModificato As Boolean = False
  Private inizioSelezione As Integer = 0
  Private fineSelezione As Integer = 0
  Private stringaRicerca As String = ""
  Private caricamentoCompletato As Boolean = False

  Private NOME_TESTATA_L_ADIGE = "L'Adige"
  Private SITO_FTP_L_ADIGE As String = "ftp://ftp.ladige.it"
  Private SITO_FTP_L_ADIGE_USR_ID As String = "FTP_USER_PLACEHOLDER"
  Private SITO_FTP_L_ADIGE_PWD As String = "FTP_PASSWORD_PLACEHOLDER"
  ''' <summary>
  ''' Both lists are rebuilt for each chosen newspaper and section; the index returned by a
  ''' pick-list is used directly on articoli, so its order must match the order in which the labels
  ''' were added to the dialog.
  ''' </summary>
  Private sezioni As ArrayList
  Private articoli As ArrayList

  ''' <summary>
  ''' Applies the global text and background colours, font size and usable width, so the status text
  ''' is laid out the same way as in the rest of the program.
  ''' </summary>
  Private Sub WebLAdige_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Me.ForeColor = giColoreTesto
    Me.BackColor = giColoreSfondo
    WebText.ForeColor = giColoreTesto
    WebText.BackColor = giColoreSfondo
    WebText.Font = New System.Drawing.Font("Lucida console", giCharSize, Drawing.FontStyle.Regular)
    WebText.RightMargin = giAvailableWndWidth
  End Sub

  ''' <summary>
  ''' Runs the whole session only once the form is on screen, then closes the form however the
  ''' session ended, including paths that already called Close.
  ''' </summary>
  Private Sub WebLAdige_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    If bFullScreen = True Then statoForm.Maximize(Me)
    GestisciLAdige()
    Me.Close()
  End Sub

  ''' <summary>
  ''' Reads the row that holds the caret and sends it to braille and speech. Cursor offsets are made
  ''' relative to the row by subtracting the row's first character index: a row starting at 120 with
  ''' a selection from 125 to 130 gives braille cursor 5 to 10.
  ''' </summary>
  Private Sub UpdateFirstRowOnBS()
    Dim nOffsetTesto As Integer = WebText.GetFirstCharIndexOfCurrentLine()
    iCurrentVideoLine = WebText.GetLineFromCharIndex(nOffsetTesto)
    Dim sTestoDaLeggere As String = ""
    Dim iPosizioneTestoInVideo As Integer = 0
    Dim nInizioCursore As Integer = -1
    Dim nFineCursore As Integer = -1
    getCurrentTesto1RowAtScreen(WebText, nOffsetTesto, iCurrentVideoLine, sTestoDaLeggere, iPosizioneTestoInVideo, nInizioCursore, nFineCursore)
    BrailleOutString(sTestoDaLeggere, Len(sTestoDaLeggere), True, iPosizioneTestoInVideo, nInizioCursore - nOffsetTesto, nFineCursore - nOffsetTesto)
    SayString(sTestoDaLeggere, 1)
  End Sub

  ''' <summary>
  ''' Reads two length-prefixed strings, email first and then password, in the layout written by
  ''' SaveAccountSettingsGAZZETTINO, and decrypts each one. Returns False if the file is missing or
  ''' if any read or decrypt throws; the ByRef outputs are set only on success.
  ''' </summary>
  Private Function LoadAccountSettingsGAZZETTINO(ByRef sEmail As String, ByRef sPassword As String, ByVal nomefile As String) As Boolean

    Dim br As BinaryReader = Nothing
    Try
      If Not File.Exists(nomefile) Then
        Return False
      Else
        Dim fs As New FileStream(nomefile, FileMode.Open, FileAccess.Read)
        br = New BinaryReader(fs)
        sEmail = DecryptString(br.ReadString())
        sPassword = DecryptString(br.ReadString())
        br.Close()
        Return True
      End If
    Catch ex As Exception
      If br Is Nothing Then
      Else
        br.Close()
      End If
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Any existing file is deleted first because FileMode.CreateNew throws when the file already
  ''' exists. Returns False on any failure, and the writer is closed if it was created.
  ''' </summary>
  Private Function SaveAccountSettingsGAZZETTINO(ByVal sEmail As String, ByVal sPassword As String, ByVal nomefile As String) As Boolean
    Dim bw As BinaryWriter = Nothing

    Try
      If File.Exists(nomefile) Then
        File.Delete(nomefile)
      End If
      Dim fs As New FileStream(nomefile, FileMode.CreateNew, FileAccess.ReadWrite)
      bw = New BinaryWriter(fs)
      bw.Write(EncryptString(sEmail))
      bw.Write(EncryptString(sPassword))
      bw.Close()
      Return True
    Catch ex As Exception
      If bw Is Nothing Then
      Else
        bw.Close()
      End If
      Return False
    End Try
  End Function
  ''' <summary>
  ''' Appends s only if no existing element matches it ignoring case. A Nothing array becomes a
  ''' one-element array. For example, {"a"} with "A" stays unchanged, while {"a"} with "b" becomes
  ''' {"a","b"}, because ReDim Preserve raises the upper bound by one.
  ''' </summary>
  Private Sub AddStringToArrayIfNotPresent(ByVal s As String, ByRef stringArray As String())
    Dim Dimensione As Integer = 0

    If stringArray IsNot Nothing Then
      For idx As Integer = 0 To stringArray.Count - 1
        If String.Compare(stringArray(idx), s, True) = 0 Then 'il testo è già presente per cui non lo aggiungo
          Exit Sub
        End If
      Next
      Dimensione = stringArray.Count
    Else
      Dimensione = 0
    End If

    ReDim Preserve stringArray(Dimensione)
    stringArray(Dimensione) = s
  End Sub

  ''' <summary>
  ''' Runs the newspaper, section and article menus as nested loops. Escape at the article list
  ''' returns to sections, and escape at sections returns to the newspaper list. Escape at the
  ''' newspaper list, a failed download, a failed extraction or any exception ends the session.
  ''' </summary>
  Private Sub GestisciLAdige()
    Dim mMessaggio As New Messaggio
    Dim sSiNo As New SiNo

    mMessaggio = New Messaggio
    Try
      WebText.Text = gsVerificaGiornaliDisponibiliAttendere
      UpdateFirstRowOnBS()
      Application.DoEvents()

      Dim listaGiornali() As String = Nothing
      Dim listaGiornaliVisibile() As String = Nothing
      Dim bIsValid As Boolean = True

      Dim data As Date = DateTime.Now
      Dim datafinale As Date = data
      Dim sNomeGiornale As String = ""
      Dim data_giornale As String = ""
      Dim data_giornale_visibile As String = ""

      Dim i As Integer = 0
      ' Runs ten times: today and the nine days before it.
      While (bIsValid = True)
        'Noliamo una data, controlliamo se esiste il giornae corrispondente, se esiste lo estraiamo
        'altrimenti proseguiamo con la data precedente
        Dim sDay As String = data.Day

        ' Day and month are zero-padded so the archive name is always year plus two-digit month
        ' plus two-digit day; day 5 of month 3 gives "03" and "05".
        If sDay.Length = 1 Then
          sDay = "0" + sDay
        End If

        Dim sMonth As String = data.Month
        If sMonth.Length = 1 Then
          sMonth = "0" & sMonth
        End If

        sNomeGiornale = data.Year & sMonth & sDay
        data_giornale = sNomeGiornale
        ' Only the first pass matches datafinale, so only today's label gets the gsOggiSpazio
        ' prefix.
        If data = datafinale Then 'Testata di oggi
          data_giornale_visibile = gsOggiSpazio & data.Day & " " & GetNomeMese(data.Month) & " " & data.Year
        Else
          data_giornale_visibile = data.Day & " " & GetNomeMese(data.Month) & " " & data.Year
        End If

        Dim sTempSiteUrl As String = SITO_FTP_L_ADIGE + "/" & data_giornale & ".zip"
        Dim datayesterday As DateTime = DateTime.Today.AddDays(-1)
        Dim sFileName As String = data_giornale & ".zip"
        ' Each date yields a different code and a different label, so the two arrays grow together
        ' and the same index refers to the same day in both. Each day without an archive shows an
        ' error dialog and is left out.
        If Ftp.CheckIfFtpFileExists_List("ftp://ftp.ladige.it/", sFileName, SITO_FTP_L_ADIGE_USR_ID, SITO_FTP_L_ADIGE_PWD) Then
          AddStringToArrayIfNotPresent(data_giornale, listaGiornali)
          AddStringToArrayIfNotPresent(data_giornale_visibile, listaGiornaliVisibile)
        Else
          'Giornale non disponibile non lo aggiungo. 
          Dim mErrore As New Messaggio With {.sLabel = "Errore nella ricerca dei giornali"}
          mErrore.ShowDialog()
        End If

        data = data.AddDays(-1)
        i += 1
        If i = 10 Then
          bIsValid = False
        End If
      End While

      ' If no day had an archive the method returns, and the Shown handler then closes the form.
      If listaGiornali Is Nothing Then
        mMessaggio.sLabel = gsNessunGiornaleDisponibile
        mMessaggio.ShowDialog()
        Exit Sub
      End If

      Dim SI As New SelezionaStringaInLista
      SI.sLabel = gsSelezionaGiornale
      Dim idx As Integer = 0

      Dim s As String = ""
      ' Labels are copied in the same order as listaGiornali, so SI.iResult can index the archive
      ' codes directly.
      For Each s In listaGiornaliVisibile
        ReDim Preserve SI.stringhe(idx)
        SI.stringhe(idx) = listaGiornaliVisibile(idx)
        idx = idx + 1
      Next

      'Lista sezioni
      Dim iGiornaleScelto As Integer = -1

      Dim zip As ZipStorer = Nothing
      ' Repeats the newspaper choice until escape, preselecting the last choice on each return.
      Do

        If iGiornaleScelto <> -1 Then
          SI.iElemToSelect = iGiornaleScelto
        End If

        Application.DoEvents()
        SI.ShowDialog()
        If SI.escape = True Then
          'Indietro
          Me.Close()
          Exit Sub
        End If
        Dim rStringa = SI.sResult
        iGiornaleScelto = SI.iResult

        sNomeGiornale = listaGiornali(iGiornaleScelto)

        'Spazio c'è già, gestiamo la directory da dove prendere i giornali
        Dim nomefilecompleto = CARTELLA_ADIGE & "\" & listaGiornali(iGiornaleScelto) & ".zip"

        ' An archive already in CARTELLA_ADIGE is reused without downloading it again.
        If (File.Exists(nomefilecompleto)) Then
        Else
          WebText.Text = gsScaricamentoGiornaleAttendere
          UpdateFirstRowOnBS()
          Application.DoEvents()
          ' After a failed download any partial file is deleted, so a later run does not mistake
          ' it for a cached archive.
          If Ftp.DownloadFileFtpByIpAndCredentials(nomefilecompleto, SITO_FTP_L_ADIGE + "/" & listaGiornali(iGiornaleScelto) & ".zip", SITO_FTP_L_ADIGE, SITO_FTP_L_ADIGE_USR_ID, SITO_FTP_L_ADIGE_PWD) = False Then
            mMessaggio.sLabel = gsMsg_ErroreRich
            mMessaggio.ShowDialog()

            Try
              If (File.Exists(nomefilecompleto)) Then
                File.Delete(nomefilecompleto)
              End If
            Catch ex As Exception

            End Try
            ' zip can still hold an archive opened on an earlier pass of the loop.
            If Not zip Is Nothing Then
              zip.Close()
            End If

            Me.Close()
            Exit Sub
          End If
        End If

        Application.DoEvents()

        zip = ZipStorer.Open(nomefilecompleto, FileAccess.Read)
        Dim dir As List(Of ZipStorer.ZipFileEntry) = zip.ReadCentralDir()
        ' Extracts into a folder named after the archive without its extension, which is the date
        ' code that loadNewsPaper is given below.
        Dim rc As Boolean = ExtractAllFiles(zip, dir, Path.GetFileNameWithoutExtension(nomefilecompleto))

        ' The archive is deleted after a failed extraction, so the next run downloads it again.
        If rc = False Then
          mMessaggio.sLabel = gsErroreEstrazione
          mMessaggio.ShowDialog()

          Try
            If (File.Exists(nomefilecompleto)) Then
              File.Delete(nomefilecompleto)
            End If
          Catch ex As Exception

          End Try
          If Not zip Is Nothing Then
            zip.Close()
          End If

          Me.Close()
          Exit Sub
        End If

        mMessaggio = New Messaggio


        'Raccolgo le notizie
        Dim np As TalteVan.Newspapers.Model.Newspaper = TalteVan.Newspapers.LAdigeProcessor.loadNewsPaper(IO.Path.Combine(CARTELLA_ADIGE, sNomeGiornale))

        ' Section names come from the dictionary keys; the chosen one is looked up again by name,
        ' not by index.
        sezioni = New ArrayList(np.Sections.Keys)
        Dim rStringaSez As String = ""
        Dim SISez As New SelezionaStringaInLista
        SISez.sLabel = gsSelezionaSezione
        idx = 0

        s = ""
        For Each s In sezioni
          ReDim Preserve SISez.stringhe(idx)
          SISez.stringhe(idx) = s
          idx = idx + 1
        Next

        Dim iSezioneTrovata As Integer = -1

        While True
          If iSezioneTrovata <> -1 Then
            SISez.iElemToSelect = iSezioneTrovata
          End If

          Application.DoEvents()
          SISez.ShowDialog()
          If SISez.escape = True Then
            Exit While
          End If

          rStringaSez = SISez.sResult
          iSezioneTrovata = SISez.iResult


          articoli = New ArrayList(np.Sections(rStringaSez).Articles)

          Dim SIArt As New SelezionaStringaInLista
          SIArt.sLabel = gsSelezionaArticolo
          idx = 0

          ' Label fallback: the title if present, otherwise the first 30 characters of the
          ' content. A 45-character body is cut to 30, and a 20-character body is shown whole.
          For Each notizia As TalteVan.Newspapers.Model.Article In articoli
            ReDim Preserve SIArt.stringhe(idx)
            If notizia.Title <> "" Then
              SIArt.stringhe(idx) = notizia.Title
            ElseIf notizia.Content.Length > 30 Then
              SIArt.stringhe(idx) = notizia.Content.Substring(0, 30)
            Else
              SIArt.stringhe(idx) = notizia.Content
            End If

            idx = idx + 1
          Next

          Dim iArtTrovato As Integer = -1

          While True
            If iArtTrovato <> -1 Then
              SIArt.iElemToSelect = iArtTrovato
            End If

            Application.DoEvents()
            SIArt.ShowDialog()
            If SIArt.escape = True Then
              Exit While
            End If

            iArtTrovato = SIArt.iResult
            ' The index from the dialog matches articoli because the labels were added in the same
            ' order.
            Dim noticia As TalteVan.Newspapers.Model.Article = articoli(iArtTrovato)
            Dim sTestoDaVisualizzare As String = ""
            ' The reader shows the title, one blank line, then the body.
            sTestoDaVisualizzare = noticia.Title & vbCrLf & vbCrLf & noticia.Content
            Dim vt As New VisualizzaTesto
            vt.sTestoDaVisualizzare = sTestoDaVisualizzare
            vt.bLetturaAutomatica = gbAutoReadMode
            Application.DoEvents()
            vt.ShowDialog()
          End While
        End While
      Loop

    Catch ex As Exception
      ' Any exception inside the session ends it with this message and the exception text.
      mMessaggio.sLabel = gsMsg_ErroreSpazio & ex.Message
      mMessaggio.ShowDialog()
    End Try
  End Sub

  ''' <summary>
  ''' Extracts every entry into CARTELLA_ADIGE\sFolderName. Entries whose resolved path falls
  ''' outside that folder are skipped, and files that already exist are not overwritten. Returns
  ''' False on the first exception and leaves files already extracted in place.
  ''' </summary>
  Private Function ExtractAllFiles(ByRef zip As ZipStorer, ByRef dir As List(Of ZipStorer.ZipFileEntry), sFolderName As String) As Boolean
    Try
      Dim outputfile As String = ""
      Dim stPath As String = Path.Combine(CARTELLA_ADIGE, sFolderName)
      Dim stBasePath As String = Path.GetFullPath(stPath)
      ' The trailing separator makes the prefix test compare whole folder names: without it, a
      ' path in a sibling folder named like the base plus "x" would still pass StartsWith.
      If Not stBasePath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
        stBasePath &= Path.DirectorySeparatorChar
      End If
      For Each entry As ZipStorer.ZipFileEntry In dir
        ' Keeps the window responsive while a large archive is extracted.
        Application.DoEvents()
        outputfile = Path.GetFullPath(Path.Combine(stPath, entry.FilenameInZip.ToString()))
        If Not outputfile.StartsWith(stBasePath, StringComparison.OrdinalIgnoreCase) Then
          Continue For
        End If

        If (File.Exists(outputfile)) Then
        Else
          zip.ExtractFile(entry, outputfile)
        End If
      Next

      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

End Class
