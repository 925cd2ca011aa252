Imports System.IO
''' <summary>
''' Il controllo principale della gestione file/dir. Permette di muoversi tra le varie
''' directory, eliminare file, effettuare copia/passa ecc. ecc.
''' </summary>
''' <remarks></remarks>
Public Class FileManager
    Inherits Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' Permette che la form venga ripristinata allo statao precedente.
    ''' Se la form era a tutto schermo viene ripristinata a tutto schermo.
    ''' </summary>
    ''' <remarks></remarks>
    Dim statoForm As New FormState
    Dim justLoaded As Boolean = True    ' mi indica se la form è appena stata caricata: serve a saltare la lettura dell'elemento alla prima attivazione

    Dim livelloAnnidamento As Integer = 0           ' il livello in cui siamo rispetto a partire da dove siamo partiti
    Private DICITURA_LIVELLO_SUPERIORE As String = Common.gsMsg_VaAlLivelloSuperiore
    Public sLabel As String = ""                    ' questa la label per la form
    Public stringhe() As String                     ' array che conterrà le meta-stringhe
    Public sDefaultFolder As String = ""            ' la cartella dove partire
    Public sCurrentFolder As String = ""            ' la cartella corrente, che può essere usata dal chiamante
    Public sResultFolder As String = ""             ' la cartella nella quale eventualmente viene aperto il file che il generico utente può avere selezionato
    Public sResult As String = ""                   ' il valore del risultato

    Public escape As Boolean = False        ' questo a True significa che è stato dato ESC

    Private FoldersAndFilesCompletePath() As String             ' conterrà tutte le cartelle e i file, con path completi
    Private FoldersAndFilesWithoutPath() As String              ' invece questo solo con il nome del file/cartella
    Private CartelleSolaLettura() As String                     ' conterrà l'elenco delle cartelle in sola lettura
    Private FileSelezionati() As String                         ' conterrà la lista dei file selezionati fra tutti quelli elencati
    Private somethingSelected As Boolean = False                ' indica se qualche elemento è stato selezionato, e pronto per essere eliminato o copiato, spostato ecc.
    Private somethingCopied As Boolean = False                  ' indica se qualcosa è stato copiato, e quindi pronto per essere incollato. NB questo e' solo lo stato, ovvero non indica il risultato di una copia effettuata, ma solo che si è pronti per incollare qualcosa precedentemente copiato.
    Private taglia As Boolean = False                           ' indica se sarà una taglia & incolla o una copia & incolla
    Private indiciAiLivelli() As Integer = Nothing              ' array che conterrà gli indici della listbox a ciascun livello di annidamento. Così uscendo dal sottolivello riprendiamo dalla posizione giusta. Il primo livello è zero. Insieme a 'livelloAnnidamento' questo determina qual'è l'indice a quel livello.

    ''' <summary>
    ''' Partiamo creando l'elenco dei dischi presenti
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FileManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The title holds "level - folder"; "0 - " stands for the drive list.
        Me.Text = "0 - "

        ' Any path that contains one of these folders as a substring is treated as read-only.
        ' There the Alt menu offers fewer commands and delete refuses. The checks skip empty
        ' entries, since Contains would match an empty string in every path.
        CartelleSolaLettura = New String() _
            {
                System.Environment.GetFolderPath(Environment.SpecialFolder.Programs), _
                 System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), _
                 System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86), _
                 System.Environment.GetFolderPath(Environment.SpecialFolder.Windows)
            }

        '   impostiamo questi a "Nothing" perché non è detto ch e vengano impostati in seguito
        '   poi dipende dal tipo di selezione fatta (cartella, documento video, musica ecc.)
        Common.CurrentControlRTB_ReadOnly = Nothing
        Common.CurrentControlRTB = Nothing
        Common.CurrentControlTB = Nothing
        Common.CurrentMe = Nothing

        Me.Label1.Text = Me.sLabel
        Me.Label1.Visible = True

        ' RightMargin makes the progress text wrap at the available window width.
        Me.MessaggioCopiaInCorso.RightMargin = Common.giAvailableWndWidth
        Me.MessaggioCopiaInCorso.Visible = False

        ' An empty sDefaultFolder starts at the drive list. Otherwise the level is the part count
        ' of the path, and indiciAiLivelli stays Nothing, so the first item is selected.
        sCurrentFolder = sDefaultFolder
        If sDefaultFolder = "" Then
            livelloAnnidamento = 0
            LoadAllDrivesIntoTheList()
            Me.Text = "0 - "
        Else
            livelloAnnidamento = GetLivelloAnnidamento(sDefaultFolder)
            LoadAllFilesAndFolderIntoTheList(sDefaultFolder)
            Me.Text = livelloAnnidamento & " - " & sDefaultFolder
        End If

        If ListBox1.Items.Count > 0 Then
            ListBox1.SetSelected(0, True)
            ' Load announces the label and first item itself. Activated skips its first call so
            ' this is not said twice.
            Dim s As String = Label1.Text & " " & ListBox1.SelectedItem.ToString
            Braille.BrailleOutString(s, Len(s), False, 0, -1, -1)
            Speech.SayString(s, 1)
        End If
    End Sub

    ''' <summary>
    ''' Creiamo l'elenco dei dischi presenti
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadAllDrivesIntoTheList()
        ' Only drives that report IsReady are listed, so a drive with no media is left out. The
        ' list items are DirectoryInfo objects and show their root path as text.
        Me.ListBox1.Items.Clear()
        Dim myDrives() As DriveInfo = DriveInfo.GetDrives()
        Dim myDrive As DriveInfo
        Dim ii As Integer = 0

        For Each myDrive In myDrives
            If myDrive.IsReady Then
                Me.ListBox1.Items.Add(myDrive.RootDirectory).ToString()
                ReDim Preserve FoldersAndFilesCompletePath(0 To ii)
                ReDim Preserve FoldersAndFilesWithoutPath(0 To ii)
                FoldersAndFilesCompletePath(ii) = myDrive.RootDirectory.ToString()
                FoldersAndFilesWithoutPath(ii) = myDrive.RootDirectory.ToString()
                ii += 1
            End If
        Next

        ' Aggiungiamo le successive funzioni
        ReDim Preserve FoldersAndFilesCompletePath(0 To ii + 3)
        ' The arrays get four more slots for the shortcut entries. With no ready drive at all they
        ' hold just these four, at indices 0 to 3.
        ReDim Preserve FoldersAndFilesWithoutPath(0 To ii + 3)

        FoldersAndFilesCompletePath(ii) = Common.gsMsg_VaAiDocumentiWL
        FoldersAndFilesWithoutPath(ii) = Common.gsMsg_VaAiDocumentiWL
        Me.ListBox1.Items.Add(Common.gsMsg_VaAiDocumentiWL)
        FoldersAndFilesCompletePath(ii + 1) = Common.gsMsg_VaAllaMusicaWL
        FoldersAndFilesWithoutPath(ii + 1) = Common.gsMsg_VaAllaMusicaWL
        Me.ListBox1.Items.Add(Common.gsMsg_VaAllaMusicaWL)
        FoldersAndFilesCompletePath(ii + 2) = Common.gsMsg_VaAgliMp3WL
        FoldersAndFilesWithoutPath(ii + 2) = Common.gsMsg_VaAgliMp3WL
        Me.ListBox1.Items.Add(Common.gsMsg_VaAgliMp3WL)
        FoldersAndFilesCompletePath(ii + 3) = "Va agli audiolibri WinLucy"
        FoldersAndFilesWithoutPath(ii + 3) = "Va agli audiolibri WinLucy"
        Me.ListBox1.Items.Add("Va agli audiolibri WinLucy")

        If ListBox1.Items.Count > 0 Then
            ' The remembered index for this level is used only when one exists and still fits the
            ' new list. Otherwise the first item is selected.
            If indiciAiLivelli IsNot Nothing AndAlso livelloAnnidamento < indiciAiLivelli.Count AndAlso indiciAiLivelli(livelloAnnidamento) < ListBox1.Items.Count Then
                ListBox1.SetSelected(indiciAiLivelli(livelloAnnidamento), True)
                ListBox1.Focus()
            Else
                ListBox1.SetSelected(0, True)
                ListBox1.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creiamo l'elenco di tutte le directory e file contenute all'interno
    ''' della cartella selezionata
    ''' </summary>
    ''' <param name="sFolder">Il path da analizzare</param>
    ''' <remarks></remarks>
    Private Sub LoadAllFilesAndFolderIntoTheList(ByVal sFolder As String)
        ' The list and both path arrays are rebuilt together and must stay aligned index by index,
        ' because Enter and every menu command read FoldersAndFilesCompletePath at the list index.
        ' Folders come first, then files, then the up entry. That entry is always present, so the
        ' list is never empty after a load.
        Me.ListBox1.Items.Clear()
        Dim directories As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of String)

        directories = Microsoft.VisualBasic.FileIO.FileSystem.GetDirectories(sFolder, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.*")
        files = Microsoft.VisualBasic.FileIO.FileSystem.GetFiles(sFolder, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.*")

        Dim ii As Integer = 0
        For Each d As String In directories
            ' Paths that disappeared between the listing and this loop are left out, so no entry
            ' is added for something already gone.
            If System.IO.Directory.Exists(d) Or System.IO.File.Exists(d) Then
                ReDim Preserve FoldersAndFilesCompletePath(0 To ii)
                ReDim Preserve FoldersAndFilesWithoutPath(0 To ii)
                FoldersAndFilesCompletePath(ii) = d
                FoldersAndFilesWithoutPath(ii) = System.IO.Path.GetFileName(d)
                Me.ListBox1.Items.Add(FoldersAndFilesWithoutPath(ii)).ToString()
                ii += 1
            End If
        Next

        For Each f As String In files
            If System.IO.Directory.Exists(f) Or System.IO.File.Exists(f) Then
                ReDim Preserve FoldersAndFilesCompletePath(0 To ii)
                ReDim Preserve FoldersAndFilesWithoutPath(0 To ii)
                FoldersAndFilesCompletePath(ii) = f
                FoldersAndFilesWithoutPath(ii) = System.IO.Path.GetFileName(f)
                Me.ListBox1.Items.Add(FoldersAndFilesWithoutPath(ii)).ToString()
                ii += 1
            End If
        Next

        ReDim Preserve FoldersAndFilesCompletePath(0 To ii)
        ReDim Preserve FoldersAndFilesWithoutPath(0 To ii)

        FoldersAndFilesCompletePath(ii) = DICITURA_LIVELLO_SUPERIORE
        FoldersAndFilesWithoutPath(ii) = DICITURA_LIVELLO_SUPERIORE
        ' The menu commands stop their loops one short of Items.Count to skip this entry. It has
        ' to stay last.
        Me.ListBox1.Items.Add(DICITURA_LIVELLO_SUPERIORE)


        If ListBox1.Items.Count > 0 Then
            If indiciAiLivelli IsNot Nothing AndAlso livelloAnnidamento < indiciAiLivelli.Count AndAlso indiciAiLivelli(livelloAnnidamento) < ListBox1.Items.Count Then
                ListBox1.SetSelected(indiciAiLivelli(livelloAnnidamento), True)
                ListBox1.Focus()
            Else
                ListBox1.SetSelected(0, True)
                ListBox1.Focus()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Se selezioniamo un elemento lo segnaliamo sia con la stampa che LUCY.
    ''' In più i tastini diventano effettivi e quindi, selezionando un elemento
    ''' Braille/Sint rengono il nome dell'elemento.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

        ' The label becomes the accessible name on every change. Speech gets only the item text,
        ' while Braille and the zoom box get the label followed by the item.
        ListBox1.AccessibleName = sLabel
        ' Mono clears a multi-selection list before selecting the next item and raises this
        ' event in between, with nothing selected.
        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        Dim s0 As String = ListBox1.SelectedItem.ToString

        Dim s As String = Label1.Text & " " & s0

        WriteStringToZoom(s)

        Speech.SayString(s0, 1)
        Braille.BrailleOutString(s, Len(s), False, 0, -1, -1)

        ' controllare che siano già selezionati degli elementi nella listbox,
        ' per la gestione dei successivi comandi Copia, taglia, elimina ecc.
        ' Nota: l'ultimo elemento non conta, essendo quello riservato al Liv. Superiore
        Dim i As Integer = 0
        ' The last item is not counted. In a folder it is the up entry, and in the drive list it
        ' is the audiobook shortcut, so selecting either one alone does not make copy, cut, delete
        ' or rename act.
        For ii = 0 To ListBox1.Items.Count - 2
            If ListBox1.GetSelected(ii) Then
                i += 1
            End If
        Next
        If i > 0 Then
            somethingSelected = True
        Else
            somethingSelected = False
        End If
    End Sub

    ''' <summary>
    ''' Serve a scrivere la meta-stringa
    ''' </summary>
    ''' <param name="s"></param>
    ''' <remarks></remarks>
    Private Sub WriteStringToZoom(ByVal s As String)
        Me.ZoomBox1.Text = s
    End Sub

    ''' <summary>
    ''' Aprire una cartella, aprire un file (o meglio farlo
    ''' aprire dagli applicativi di competenza come Editor
    ''' o MediaPlayer), usare l'ESC per tornare indietro.
    ''' Inoltre permettere la selezione multipla e quindi le
    ''' successive azioni di copie, incolla, cancella, muovi
    ''' ecc ecc
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ListBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox1.KeyPress
        If e.KeyChar = ControlChars.Cr Then

            ' comportarsi in modi diversi a seconda che si tratti di file o cartella
            ' oppure se sia selezionato il livello sovraordinato
            If Not Me.ListBox1.SelectedItem Is Nothing Then
                Dim iItemIndex As Integer = ListBox1.SelectedIndex
                ' The list index maps straight into FoldersAndFilesCompletePath.
                sResult = FoldersAndFilesCompletePath(iItemIndex)

                ' controlliamo se siamo al primo livello di annidamento
                ' e se ci sono le diciture di appoggio
                If livelloAnnidamento = 0 Then
                    ' The four shortcut entries are recognised both by their text and by their
                    ' fixed place at the end of the drive list, from count minus 4 to count minus
                    ' 1. LoadAllDrivesIntoTheList must keep adding them last and in this order, or
                    ' these tests stop matching.
                    If (iItemIndex = ListBox1.Items.Count - 4) And sResult = Common.gsMsg_VaAiDocumentiWL Then
                        sCurrentFolder = gsCartellaDocumenti
                        livelloAnnidamento = GetLivelloAnnidamento(sCurrentFolder)
                        LoadAllFilesAndFolderIntoTheList(sCurrentFolder)
                        ' A shortcut sets the level from the part count of the path, not by adding
                        ' one. It also resets the remembered index of every level up to the new
                        ' one to the first item, since the levels above were never walked through.
                        ReDim Preserve indiciAiLivelli(0 To livelloAnnidamento)
                        For iiL = 0 To livelloAnnidamento
                            indiciAiLivelli(iiL) = 0
                        Next
                        Me.Text = livelloAnnidamento & " - " & sCurrentFolder
                        Exit Sub
                    ElseIf (iItemIndex = ListBox1.Items.Count - 3) And sResult = Common.gsMsg_VaAllaMusicaWL Then
                        sCurrentFolder = gsCartellaMusica
                        livelloAnnidamento = GetLivelloAnnidamento(sCurrentFolder)
                        LoadAllFilesAndFolderIntoTheList(sCurrentFolder)
                        ReDim Preserve indiciAiLivelli(0 To livelloAnnidamento)
                        For iiL = 0 To livelloAnnidamento
                            indiciAiLivelli(iiL) = 0
                        Next
                        Me.Text = livelloAnnidamento & " - " & sCurrentFolder
                        Exit Sub
                    ElseIf (iItemIndex = ListBox1.Items.Count - 2) And sResult = Common.gsMsg_VaAgliMp3WL Then
                        sCurrentFolder = CARTELLA_MP3
                        livelloAnnidamento = GetLivelloAnnidamento(sCurrentFolder)
                        LoadAllFilesAndFolderIntoTheList(sCurrentFolder)
                        ReDim Preserve indiciAiLivelli(0 To livelloAnnidamento)
                        For iiL = 0 To livelloAnnidamento
                            indiciAiLivelli(iiL) = 0
                        Next
                        Me.Text = livelloAnnidamento & " - " & sCurrentFolder
                        Exit Sub
                    ElseIf (iItemIndex = ListBox1.Items.Count - 1) And sResult = "Va agli audiolibri WinLucy" Then
                        sCurrentFolder = gsCartellaAudioLibri
                        livelloAnnidamento = GetLivelloAnnidamento(sCurrentFolder)
                        LoadAllFilesAndFolderIntoTheList(sCurrentFolder)
                        ReDim Preserve indiciAiLivelli(0 To livelloAnnidamento)
                        For iiL = 0 To livelloAnnidamento
                            indiciAiLivelli(iiL) = 0
                        Next
                        Me.Text = livelloAnnidamento & " - " & sCurrentFolder
                        Exit Sub
                    End If
                End If

                Dim loaded As Boolean = False

                ' controlliamoo se è stato selezionato il livello superiore o altro
                If iItemIndex = ListBox1.Items.Count - 1 And sResult = DICITURA_LIVELLO_SUPERIORE Then
                    Try
                        ' bugfix in caso che il path inserito sia una root quindi tipo E:/
                        If System.IO.Path.GetPathRoot(sCurrentFolder) = sCurrentFolder Then
                            livelloAnnidamento = 0
                            LoadAllDrivesIntoTheList()
                            Me.Text = "0 - "
                            Exit Sub
                        End If
                        sCurrentFolder = Microsoft.VisualBasic.FileIO.FileSystem.GetParentPath(sCurrentFolder)
                        livelloAnnidamento -= 1
                        ' ReDim Preserve keeps the saved index of the level we return to and drops
                        ' the deeper ones. Example: at level 2 the folder at index 5 is opened, so
                        ' entry 2 holds 5 and the level becomes 3. Going up sets the level back to
                        ' 2, and the reload selects index 5 again.
                        ReDim Preserve indiciAiLivelli(0 To livelloAnnidamento)
                        LoadAllFilesAndFolderIntoTheList(sCurrentFolder)
                        Me.Text = livelloAnnidamento & " - " & sCurrentFolder
                        loaded = True
                    Catch ex As Exception
                    End Try
                    ' Any failure while going up falls back to the drive list, at level 0.
                    If Not loaded Then
                        livelloAnnidamento = 0
                        LoadAllDrivesIntoTheList()
                        Me.Text = "0 - "
                        Exit Sub
                    End If
                Else
                    ' Drive roots count as folders too, so entering one from the drive list moves
                    ' from level 0 to level 1.
                    If Directory.Exists(sResult) Then
                        Try
                            sCurrentFolder = sResult
                            ' The index is saved under the current level before the level grows.
                            ' That is what lets going up reselect the folder just left.
                            ReDim Preserve indiciAiLivelli(0 To livelloAnnidamento)
                            indiciAiLivelli(livelloAnnidamento) = iItemIndex

                            livelloAnnidamento += 1
                            LoadAllFilesAndFolderIntoTheList(sResult)
                            Me.Text = livelloAnnidamento & " - " & sCurrentFolder
                            loaded = True
                        Catch ex As Exception
                            ' A folder that cannot be listed says why and, as a failed move up
                            ' does, falls back to the drive list at level 0.
                            Dim msg = New Messaggio
                            msg.sLabel = Common.gsMsg_ErroreSpazio & ex.Message & Common.gsMsg_PuntoSpazioPremiInvio
                            msg.ShowDialog()
                            livelloAnnidamento = 0
                            LoadAllDrivesIntoTheList()
                            Me.Text = "0 - "
                            Exit Sub
                        End Try
                    ElseIf System.IO.File.Exists(sResult) Then

                        ' individuare le estensioni dei file editabili
                        ' per vari formati fra cui .TXT .DOC ecc.ecc.ecc.
                        '
                        Dim estensione As String = System.IO.Path.GetExtension(sResult)
                        ' The extension is compared in lower case, so letter case does not matter.
                        ' PDF files also open in the editor. Any other type shows a message and
                        ' leaves before sResultFolder is set.
                        If estensione.ToLower = ".txt" Or estensione.ToLower = ".rtf" Or estensione.ToLower = ".bra" _
                            Or estensione.ToLower = ".doc" Or estensione.ToLower = ".docx" Then
                            ' apri Editor e passagli il file
                            Dim ed As New Editor
                            ed.sFileToOpen = sResult
                            ed.ShowDialog()

                        ElseIf estensione.ToLower = ".mp3" Or estensione.ToLower = ".wma" Or estensione.ToLower = ".wav" Then

                            ' questi 3 li uso per impostare la locazione del mediaplayer
                            ' riservandomi la possibilità di eventualmente modificare la selezione del file multimediale e di ricalcolare la location
                            Common.mpx = Me.Location.X
                            Common.mpy = Me.Location.Y
                            ' Only one player form is held in dlgMP, and the previous one is
                            ' disposed before a new one is made. ShowDialog blocks until the
                            ' player closes.
                            If dlgMP IsNot Nothing Then
                                dlgMP.Dispose()
                            End If
                            dlgMP = New MediaPlayer
                            dlgMP.sFileToOpen = sResult
                            dlgMP.StartPosition = FormStartPosition.CenterParent
                            Common.MediaPlayerNascosto = False
                            dlgMP.ShowDialog()
                        ElseIf estensione.ToLower = ".pdf" Then
                            ' apri Editor e passagli il file
                            Dim ed As New Editor
                            ed.sFileToOpen = sResult
                            ed.ShowDialog()

                        Else
                            Dim msg = New Messaggio
                            msg.sLabel = Common.gsMsg_FileFormatoNonGest
                            msg.ShowDialog()
                            Exit Sub
                        End If

                    End If

                    ' This is reached after entering a folder or opening a handled file. For a
                    ' folder, sCurrentFolder already holds the new folder.
                    sResultFolder = sCurrentFolder
                End If

            End If
        ElseIf e.KeyChar = ChrW(Keys.Escape) Then
            ' comportarsi in modi diversi a seconda al'annidamento corrente
            If livelloAnnidamento = 0 Then
                ' escape set to True tells the caller the form was left with Esc from the drive
                ' list, without choosing anything.
                escape = True
                Me.Text = "0 - "
                ' Usciamo dalla form
                Me.Close()
            Else
                ' andiamo al livello annidato superiore
                ' se siamo già nella superiore ritorniamo al livello 
                ' di avviamente
                Dim loaded As Boolean = False
                ' Esc above level 0 goes up the same way as the up entry, and a failure also
                ' resets the level to 0.
                Try
                    ' bugfix in caso che il path inserito sia una root quindi tipo E:/
                    If System.IO.Path.GetPathRoot(sCurrentFolder) = sCurrentFolder Then
                        livelloAnnidamento = 0
                        LoadAllDrivesIntoTheList()
                        Me.Text = "0 - "
                        Exit Sub
                    End If

                    sCurrentFolder = Microsoft.VisualBasic.FileIO.FileSystem.GetParentPath(sCurrentFolder)
                    livelloAnnidamento -= 1
                    ReDim Preserve indiciAiLivelli(0 To livelloAnnidamento)
                    LoadAllFilesAndFolderIntoTheList(sCurrentFolder)
                    Me.Text = livelloAnnidamento & " - " & sCurrentFolder
                    loaded = True
                Catch ex As Exception

                End Try
                If Not loaded Then
                    livelloAnnidamento = 0
                    LoadAllDrivesIntoTheList()
                    Me.Text = "0 - "

                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Questa funzione serve a contare il livello di annidamento all'interno di una cartella e/o file.
    ''' Se siamo all'interno della cartella "C:\temp" e quindi abbiamo impostato come sCurrentFolder = "C:\temp"
    ''' allora questa funzione ci dà come risposta 2, ovvero il numero delle parti del path
    ''' </summary>
    ''' <param name="sPath">il path da scomporre in livelli</param>
    ''' <returns>ritorna il numero delle parti del path separate dal separatore delle cartelle</returns>
    ''' <remarks></remarks>
    Public Function GetLivelloAnnidamento(ByVal sPath As String) As Integer
        ' The path is split on the directory separator only, and every part is counted, empty ones
        ' included. Examples: "C:\temp" gives 2 and "C:\temp\sub" gives 3. "C:\" also gives 2,
        ' because the trailing separator leaves an empty last part.
        Dim s As String = Path.DirectorySeparatorChar
        Dim i As String() = Split(sPath, s)

        Return i.Count

    End Function

    Private Sub ListBox1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles ListBox1.PreviewKeyDown
        Select Case e.KeyCode
            Case Keys.ControlKey
                If useSpeech Then
                    Speech.StopSpeech()
                End If
            ' Keys.Menu is the Alt key itself, so the file menu opens on a bare Alt press. No
            ' letter is needed.
            Case Keys.Menu 'Alt
                ' controlliamo che ci sia qualcosa da copiare, tagliare, incollare ecc.
                Dim sst As New SelezionaStringaInLista

                sst.sLabel = gsMsg_SelezionaSpazio

                Dim i As Integer = 0
                ' mettiamo SOLO le stringhe che sono esattamente quelle che il nostro livello può rispettare
                For Each s In Elenco_Menu_GestioneFile
                    ' Above level 0, inside a read-only folder only gsMenu_Proprieta,
                    ' gsMenu_Indietro and gsMenu_DoveMiTrovoCartellaCorrente are offered.
                    ' Elsewhere every entry of Elenco_Menu_GestioneFile is offered, in its own
                    ' order.
                    If livelloAnnidamento > 0 Then
                        Dim bTrovato As Boolean = False
                        For Each p In CartelleSolaLettura
                            If p <> "" And sCurrentFolder.Contains(p) Then
                                bTrovato = True
                            End If
                        Next
                        If Not bTrovato Then
                            ' controlliano se è presente un file e quindi questo ci sta
                            ReDim Preserve sst.stringhe(0 To i)
                            sst.stringhe(i) = s
                            i += 1
                        Else
                            ' controlliamo se è presente una stringa speciale
                            If s = (gsMenu_Proprieta) Or s = (gsMenu_Indietro) Or s = (gsMenu_DoveMiTrovoCartellaCorrente) Then
                                ReDim Preserve sst.stringhe(0 To i)
                                sst.stringhe(i) = s
                                i += 1
                            End If
                        End If
                    ElseIf livelloAnnidamento = 0 Then
                        ' solo un file fittizio, ovvero solo il godoIndietro è presente ma nessun file
                        If s = (gsMenu_Proprieta) Or s = (gsMenu_Indietro) Then
                            ReDim Preserve sst.stringhe(0 To i)
                            sst.stringhe(i) = s
                            i += 1
                        End If
                    End If
                Next

                sst.ShowDialog()

                ' Esc in the menu does nothing.
                If Not sst.escape Then
                    ' controlliamo che questa ci sia su un file o una cartella...
                    Dim s As String = sst.sResult
                    ' qui implementiamo le varie funzioni: Seleziona Tutto, Copia, Taglia, Incolla, Rinomina, Elimina, Proprieta, Indietro   
                    Dim ms As New Messaggio
                    Select Case s
                        Case gsMenu_DoveMiTrovoCartellaCorrente
                            ms.sLabel = gsMenu_SeiInCartella & sCurrentFolder
                            ms.ShowDialog()
                        Case gsMenu_SelezionaTutto
                            ' Seleziona tutto
                            If livelloAnnidamento <> 0 Then

                                ' j is the number of real items without the up entry, and 0 means
                                ' an empty folder. Select all leaves the up entry unselected.
                                Dim j As Integer = Me.ListBox1.Items.Count - 1
                                If j = 0 Then
                                    ms.sLabel = gsMsg_NessunFileNellaCartella
                                    ms.ShowDialog()
                                    Exit Sub
                                End If
                                For ii As Integer = 0 To j - 1
                                    ListBox1.SetSelected(ii, True)
                                Next
                                If j = 1 Then
                                    ms.sLabel = j.ToString & " " & gsMsg_Elemento & gsMsg_SpazioSelezionato & gsMsg_SpazioPremiInvio
                                    somethingSelected = True
                                Else
                                    ms.sLabel = j.ToString & " " & gsMsg_Elementi & gsMsg_SpazioSelezionati & gsMsg_SpazioPremiInvio
                                    somethingSelected = True
                                End If
                                ms.ShowDialog()
                                Exit Sub
                            End If
                        Case gsMenu_Copia
                            ' Copia
                            If somethingSelected And livelloAnnidamento <> 0 Then
                                ' controlliamo qual'è l'ultimo elemento per non prendere in considerazione
                                ' l'opzione dello scorrimento in alto...
                                somethingSelected = False
                                ' A copy ends an earlier cut, so the paste keeps the originals.
                                taglia = False
                                ' FileSelezionati keeps full paths, so the items can be pasted
                                ' into any folder later. Delete rebuilds the same array from its
                                ' own selection, so it replaces what a later paste will use;
                                ' rename and properties keep their selection apart.
                                ' somethingSelected is cleared so the next copy needs a new
                                ' selection.
                                Dim j As Integer = (Me.ListBox1.Items.Count - 1)
                                Dim ii As Integer = 0
                                For jj As Integer = 0 To j - 1
                                    If Me.ListBox1.GetSelected(jj) Then
                                        ReDim Preserve FileSelezionati(0 To ii)
                                        FileSelezionati(ii) = Me.FoldersAndFilesCompletePath(jj)
                                        ii += 1
                                    End If
                                Next
                                If ii = 0 Then
                                    somethingCopied = False
                                    Exit Sub
                                ElseIf ii = 1 Then
                                    ms.sLabel = ii.ToString & " " & gsMsg_Elemento & gsMsg_SpazioCopiato & gsMsg_SpazioPremiInvio
                                    somethingCopied = True
                                Else
                                    ms.sLabel = ii.ToString & " " & gsMsg_Elementi & gsMsg_SpazioCopiati & gsMsg_SpazioPremiInvio
                                    somethingCopied = True
                                End If
                                ms.ShowDialog()
                                Exit Sub
                            End If
                        Case gsMenu_Taglia
                            ' Taglia
                            If somethingSelected And livelloAnnidamento <> 0 Then
                                ' controlliamo qual'è l'ultimo elemento per non prendere in considerazione
                                ' l'opzione dello scorrimento in alto...
                                somethingSelected = False
                                Dim j As Integer = (Me.ListBox1.Items.Count - 1)
                                Dim ii As Integer = 0
                                For jj As Integer = 0 To j - 1
                                    If Me.ListBox1.GetSelected(jj) Then
                                        ReDim Preserve FileSelezionati(0 To ii)
                                        FileSelezionati(ii) = Me.FoldersAndFilesCompletePath(jj)
                                        ii += 1
                                    End If
                                Next
                                If ii = 0 Then
                                    somethingCopied = False
                                    Exit Sub
                                ElseIf ii = 1 Then
                                    ms.sLabel = ii.ToString & " " & gsMsg_Elemento & gsMsg_SpazioTagliato & gsMsg_SpazioPremiInvio
                                    somethingCopied = True
                                    taglia = True
                                Else
                                    ms.sLabel = ii.ToString & " " & gsMsg_Elementi & gsMsg_SpazioTagliati & gsMsg_SpazioPremiInvio
                                    somethingCopied = True
                                    taglia = True
                                End If
                                ms.ShowDialog()
                                Exit Sub
                            End If
                        Case gsMenu_Incolla
                            ' Incolla
                            ' in caso abbiano già copiato un certo numero di file precedentemente
                            ' possiamo incollarli in qualsiasi cartella avrà tutto lo spazio disponibile: tutti i file, 
                            ' quindi la somma dei vari file, se prevede che non ci entrino nello spazio libero sul disco
                            ' rimanente, non sarà possibile incollare...

                            ' Un contro è che se ad esempio copiamo tre file, e ne manca spazio solo per uno, questo viene 
                            ' comunque segnalato e non viene incollato nulla.... Se invece già avessimo iniziato a copiare
                            ' i file e in mezzo rimanesse il disco pieno allora l'incollaggio si fermerebbe incompleto...
                            ' la soluzione sarebbe quella di fare un 'THREAD', ma questo non è facile nel 'click'...

                            '   PERCORSO SPECIALE     '
                            ' ci calcoliamo lo spazio da occupare e ci controlliamo che ci sia
                            ' prima di iniziare a copiare...

                            If somethingCopied And livelloAnnidamento <> 0 Then
                                ' The total size is worked out before anything is copied, so a
                                ' paste that would not fit copies nothing at all. Example: items
                                ' of 400, 300 and 200 MB need 900 MB. With 800 MB free on the
                                ' drive of the current folder the paste stops here.
                                Try
                                    Dim fileS As Long = 0
                                    For INCOL As Integer = 0 To FileSelezionati.Count - 1
                                        Dim sFile As String = FileSelezionati(INCOL)
                                        If Directory.Exists(sFile) Then
                                            fileS += File.GetFolderSize(sFile, True)
                                        ElseIf System.IO.File.Exists(sFile) Then
                                            Dim fsinfo As New FileInfo(sFile)
                                            fileS += fsinfo.Length
                                        End If
                                    Next

                                    ' fare un controllo sullo spazio disponibile
                                    Dim root As String = System.IO.Path.GetPathRoot(sCurrentFolder)
                                    Dim d As New System.IO.DriveInfo(root)

                                    ' d.AvailableFreeSpace ===== Gets the amount of available free space, in bytes, on the drive taking into account disk quotes etc.
                                    ' d.TotalFreeSpace ======= Total free space on drive
                                    If d.TotalFreeSpace < fileS Then
                                        ms.sLabel = gsMsg_SpazioInsufficientePerLaCopiaSuDisco & root & gsMsg_SpazioPremiInvio
                                        ms.ShowDialog()
                                        Exit Sub ' mettiamo un messaggio e rimandiamo fuori
                                    End If

                                    '   FINE PERCORSO SPECIALE '

                                    somethingCopied = False
                                    Dim ii As Integer = 0
                                    For INCOL As Integer = 0 To FileSelezionati.Count - 1
                                        Dim sFile As String = FileSelezionati(INCOL)
                                        Dim s2 As String = Path.Combine(sCurrentFolder, Path.GetFileName(sFile))
                                        ' iiPrima keeps the count from before this item, so the
                                        ' cut step below can tell whether this very item was
                                        ' copied.
                                        Dim iiPrima As Integer = ii
                                        ' All selected items come from one listing, so the first
                                        ' item already shows whether source and target are the
                                        ' same folder. In that case the paste stops before
                                        ' anything is copied. The paths are compared as exact
                                        ' strings.
                                        If Path.GetDirectoryName(sFile) = sCurrentFolder Then
                                            ms.sLabel = gsMsg_CambiareCartellaDestinazione
                                            ms.ShowDialog()
                                            Exit Sub
                                        End If
                                        If Directory.Exists(sFile) Then
                                            If Directory.Exists(s2) Then
                                                ' chiediamo se sovraescrivere il file
                                                Dim si As New SiNo
                                                si.sLabel = gsMsg_CartellaSpazio & Path.GetFileName(s2) & gsMsg_SpazioGiaEsistenteSovrascrTuttiFile
                                                si.defaultOption = True
                                                si.ShowDialog()
                                                ' Esc on an overwrite question stops the whole
                                                ' paste, and items already pasted stay. Answering No
                                                ' skips only this item.
                                                If si.escape Then
                                                    Exit Sub
                                                End If
                                                If si.sResult = gsMsg_Si Then
                                                    MessaggioCopiaInCorso.Visible = True
                                                    MessaggioCopiaInCorso.Text = gsMsg_CopiaCartellaSpazio & Path.GetFileName(s2) & gsMsg_SpazioInCorsoAttendere
                                                    Common.MessaggioBS(gsMsg_CopiaCartellaSpazio & Path.GetFileName(s2) & gsMsg_SpazioInCorsoAttendere, False)
                                                    ' DoEvents lets the progress text paint before the
                                                    ' copy blocks the window.
                                                    System.Windows.Forms.Application.DoEvents()
                                                    My.Computer.FileSystem.CopyDirectory(sFile, s2, True)
                                                    ii += 1
                                                End If
                                            Else  ' non esiste la cartella
                                                MessaggioCopiaInCorso.Visible = True
                                                MessaggioCopiaInCorso.Text = gsMsg_CopiaCartellaSpazio & Path.GetFileName(s2) & gsMsg_SpazioInCorsoAttendere
                                                Common.MessaggioBS(gsMsg_CopiaCartellaSpazio & Path.GetFileName(s2) & gsMsg_SpazioInCorsoAttendere, False)
                                                System.Windows.Forms.Application.DoEvents()
                                                My.Computer.FileSystem.CopyDirectory(sFile, s2, True)
                                                ii += 1
                                            End If
                                        ElseIf System.IO.File.Exists(sFile) Then
                                            If System.IO.File.Exists(s2) Then
                                                ' chiediamo se sovraescrivere il file
                                                Dim si As New SiNo
                                                si.sLabel = gsMsg_FileSpazio & Path.GetFileName(s2) & gsMsg_SpazioGiaEsistenteSovrascrivere
                                                si.defaultOption = True
                                                si.ShowDialog()
                                                If si.escape Then
                                                    Exit Sub
                                                End If
                                                If si.sResult = gsMsg_Si Then
                                                    MessaggioCopiaInCorso.Visible = True
                                                    MessaggioCopiaInCorso.Text = gsMsg_CopiaFileSpazio & Path.GetFileName(s2) & gsMsg_SpazioInCorsoAttendere
                                                    Common.MessaggioBS(gsMsg_CopiaFileSpazio & Path.GetFileName(s2) & gsMsg_SpazioInCorsoAttendere, False)
                                                    System.Windows.Forms.Application.DoEvents()
                                                    My.Computer.FileSystem.CopyFile(FileSelezionati(INCOL), s2, True)
                                                    ii += 1
                                                End If
                                            Else  ' non esiste il file
                                                MessaggioCopiaInCorso.Visible = True
                                                MessaggioCopiaInCorso.Text = gsMsg_CopiaFileSpazio & Path.GetFileName(s2) & gsMsg_SpazioInCorsoAttendere
                                                Common.MessaggioBS(gsMsg_CopiaFileSpazio & Path.GetFileName(s2) & gsMsg_SpazioInCorsoAttendere, False)
                                                System.Windows.Forms.Application.DoEvents()
                                                My.Computer.FileSystem.CopyFile(FileSelezionati(INCOL), s2, True)
                                                ii += 1
                                            End If
                                        End If
                                        ' l'originale si elimina solo se è stato effettivamente copiato
                                        If taglia AndAlso ii > iiPrima Then
                                            If Directory.Exists(sFile) Then
                                                My.Computer.FileSystem.DeleteDirectory(sFile, FileIO.DeleteDirectoryOption.DeleteAllContents)
                                            Else
                                                System.IO.File.Delete(FileSelezionati(INCOL))
                                            End If
                                        End If
                                    Next

                                    MessaggioCopiaInCorso.Visible = False

                                    ' When nothing was pasted there is no message and no refresh,
                                    ' and taglia is still cleared.
                                    If ii <> 0 Then
                                        If ii = 1 Then
                                            ms.sLabel = ii.ToString & " " & gsMsg_Elemento & gsMsg_SpazioIncollato & gsMsg_SpazioPremiInvio
                                        Else
                                            ms.sLabel = ii.ToString & " " & gsMsg_Elementi & gsMsg_SpazioIncollati & gsMsg_SpazioPremiInvio
                                        End If
                                    Else
                                        taglia = False
                                        Exit Sub
                                    End If

                                    taglia = False

                                    ms.ShowDialog()

                                    'refresh della stringa
                                    LoadAllFilesAndFolderIntoTheList(sCurrentFolder)

                                Catch ex As Exception
                                    ' On any failure, items pasted so far stay where they are.
                                    ' taglia is cleared, so the sources of a cut that were not yet
                                    ' handled are kept.
                                    MessaggioCopiaInCorso.Visible = False
                                    taglia = False
                                    ms.sLabel = gsMsg_ErroreScritt
                                    ms.ShowDialog()
                                End Try
                            End If
                        Case gsMenu_Elimina
                            ' Elimina
                            If somethingSelected And livelloAnnidamento <> 0 Then


                                ' controlliamo se non stiamo cercando di eliminare qualcosa 
                                ' che appartiene alla solo lettura come programmi ecc.
                                Dim lunghezza As Integer = (Me.ListBox1.Items.Count - 1)
                                Dim ii As Integer = 0
                                ' Delete checks the whole selection first and refuses the entire
                                ' command if any single item lies in a read-only folder. Nothing
                                ' is collected or deleted in that case.
                                For jj As Integer = 0 To lunghezza - 1
                                    If Me.ListBox1.GetSelected(jj) Then
                                        For Each p In CartelleSolaLettura
                                            If p <> "" Then
                                                If Me.FoldersAndFilesCompletePath(jj).Contains(p) Then
                                                    ms.sLabel = Path.GetFileName(Me.FoldersAndFilesCompletePath(jj)) & ": " & gsMsg_NonPuoiEliminareQuestoElemento
                                                    ms.ShowDialog()
                                                    Exit Sub
                                                End If
                                            End If
                                        Next
                                    End If
                                Next

                                ' controllare quali file ha effettivamente selezionato
                                For jj As Integer = 0 To lunghezza - 1
                                    If Me.ListBox1.GetSelected(jj) Then

                                        ReDim Preserve FileSelezionati(0 To ii)
                                        FileSelezionati(ii) = Me.FoldersAndFilesCompletePath(jj)
                                        ii += 1
                                    End If
                                Next

                                ' chiediamo conferma per eliminare..
                                Dim si As New SiNo

                                ' The default answer here is No, while the overwrite questions in
                                ' paste default to Yes. Any answer other than gsMsg_No goes ahead
                                ' with the delete.
                                si.defaultOption = False
                                If ii = 1 Then
                                    si.sLabel = gsMsg_FileCancellare & " " & ii.ToString & " " & gsMsg_Elemento & gsmsg_spazioSelezionatoDomanda

                                Else
                                    si.sLabel = gsMsg_FileCancellare & " " & ii.ToString & " " & gsMsg_Elementi & gsmsg_spazioSelezionatiDomanda
                                End If
                                si.ShowDialog()
                                If Not si.escape Then
                                    If si.sResult <> gsMsg_No Then
                                        ' selezionati l'eliminazione
                                        Try
                                            Dim jj As Integer = 0
                                            For jjj As Integer = 0 To FileSelezionati.Count - 1
                                                Dim sFile As String = FileSelezionati(jjj)
                                                If Directory.Exists(sFile) Then
                                                    ' These overloads delete permanently and do not use
                                                    ' the recycle bin.
                                                    My.Computer.FileSystem.DeleteDirectory(sFile, FileIO.DeleteDirectoryOption.DeleteAllContents)
                                                ElseIf System.IO.File.Exists(sFile) Then
                                                    My.Computer.FileSystem.DeleteFile(sFile)
                                                End If
                                                ' jj counts every selected entry, including ones
                                                ' already missing from disk, so the message reports
                                                ' attempts rather than deletions.
                                                jj += 1
                                            Next

                                            If jj = 0 Then
                                                taglia = False
                                                Exit Sub
                                            ElseIf jj = 1 Then
                                                ms.sLabel = jj.ToString & " " & gsMsg_Elemento & gsMsg_spazioEliminato & gsMsg_SpazioPremiInvio
                                            Else
                                                ms.sLabel = jj.ToString & " " & gsMsg_Elementi & gsMsg_spazioEliminati & gsMsg_SpazioPremiInvio
                                            End If

                                            ' FACCIAMO UN REFRESH DEI FILE DOPO AVER ELIMINATO CIÒ CHE DOVEVA
                                            LoadAllFilesAndFolderIntoTheList(sCurrentFolder)

                                            taglia = False
                                            ms.ShowDialog()
                                        Catch ex As Exception
                                            ms.sLabel = gsMsg_ErroreScritt
                                            ms.ShowDialog()
                                        End Try
                                    End If
                                End If

                            End If
                        Case gsMenu_Rinomina
                            ' Rinomina
                            If somethingSelected And livelloAnnidamento <> 0 Then
                                ' controllare quali file ha effettivamente selezionato:
                                ' se ne è selezionato più di uno, non si può rinominare
                                ' (in an array of its own: the items copied or cut stay for a paste)
                                Dim FileSelezionati() As String = Nothing
                                Dim lunghezza As Integer = (Me.ListBox1.Items.Count - 1)
                                Dim ii As Integer = 0
                                For jj As Integer = 0 To lunghezza - 1
                                    If Me.ListBox1.GetSelected(jj) Then
                                        ReDim Preserve FileSelezionati(0 To ii)
                                        FileSelezionati(ii) = Me.FoldersAndFilesCompletePath(jj)
                                        ii += 1
                                    End If
                                Next
                                If ii = 0 Then
                                    ms.sLabel = gsMsg_SelezionareUnElDaRinom
                                    ms.ShowDialog()
                                    Exit Sub
                                ElseIf ii > 1 Then
                                    ms.sLabel = gsMsg_SelezionareUnSoloElDaRinom
                                    ms.ShowDialog()
                                    Exit Sub
                                End If

                                Try
                                    Dim nomeVecchio As String = FileSelezionati(0)
                                    Dim pathDiLavoro As String = Path.GetDirectoryName(nomeVecchio)

                                    ' Creiamo un ciclo che ci chieda finchè non gli si dà un nome valido
                                    Dim NomeRinominato As String
                                    Dim PathRinominato As String
                                    Do
                                        Dim dlgbox As New Winlucy.Dialogs.WinlucyRichiediStringa(Path.GetFileName(nomeVecchio), "")
                                        dlgbox.ShowDialog()
                                        If dlgbox.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                                            Exit Sub
                                        End If
                                        ' molto bene, il valore:
                                        NomeRinominato = dlgbox.Value

                                        ' A name that fails the check ends the rename instead of
                                        ' asking again. Only a name already taken in the folder
                                        ' brings the question back.
                                        If Not File.isValidFileName(System.IO.Path.GetFileName(NomeRinominato)) Then
                                            ms.sLabel = gsMsg_FileNomeNonValido
                                            ms.ShowDialog()
                                            Exit Sub
                                        End If

                                        ' The clash check uses the current folder. That is the
                                        ' folder of the selected item, since the selection comes
                                        ' from the current listing.
                                        PathRinominato = Path.Combine(sCurrentFolder, NomeRinominato)
                                        If Directory.Exists(PathRinominato) Then
                                            ms.sLabel = gsMsg_CartellaSpazio & NomeRinominato & gsMsg_SpazioGiaEsistente
                                            ms.ShowDialog()
                                        ElseIf System.IO.File.Exists(PathRinominato) Then
                                            ms.sLabel = gsMsg_FileSpazio & NomeRinominato & gsMsg_SpazioGiaEsistente
                                            ms.ShowDialog()
                                        Else
                                            Exit Do
                                        End If
                                    Loop
                                    ' die ernstfall
                                    If Directory.Exists(nomeVecchio) Then
                                        ' RenameDirectory and RenameFile take only the new name,
                                        ' not a path, so the item stays in its folder.
                                        My.Computer.FileSystem.RenameDirectory(nomeVecchio, NomeRinominato)
                                    ElseIf System.IO.File.Exists(nomeVecchio) Then
                                        My.Computer.FileSystem.RenameFile(nomeVecchio, NomeRinominato)
                                    End If

                                    ms.sLabel = Path.GetFileName(nomeVecchio) & gsMsg_SpazioRinominatoComeSpazio & NomeRinominato & gsMsg_SpazioPremiInvio

                                    LoadAllFilesAndFolderIntoTheList(sCurrentFolder)

                                    ms.ShowDialog()
                                Catch ex As Exception
                                    ms.sLabel = gsMsg_ErroreScritt
                                    ms.ShowDialog()
                                End Try

                            End If
                        Case gsMenu_Proprieta
                            ' Proprietà
                            ' controlliamo che ci sia qualcosa 
                            ' selezionato, che sia un file o una cartella
                            ' controllare quali file ha effettivamente selezionato
                            If somethingSelected Then
                                ' Properties is the only file command also offered on the drive
                                ' list. It rebuilds the selection itself, in an array of its own,
                                ' and leaves when nothing but the last item is selected.
                                somethingSelected = False
                                Dim FileSelezionati() As String = Nothing
                                Dim lunghezza As Integer = (Me.ListBox1.Items.Count - 1)
                                Dim ii As Integer = 0
                                For jj As Integer = 0 To lunghezza - 1
                                    If Me.ListBox1.GetSelected(jj) Then
                                        ReDim Preserve FileSelezionati(0 To ii)
                                        FileSelezionati(ii) = Me.FoldersAndFilesCompletePath(jj)
                                        ii += 1
                                    End If
                                Next
                                If ii > 0 Then
                                    somethingSelected = True
                                Else
                                    somethingSelected = False
                                    Exit Sub
                                End If

                                ' The wait text is shown and painted before the sizes are summed,
                                ' because the window cannot repaint until the summing ends.
                                MessaggioCopiaInCorso.Visible = True
                                MessaggioCopiaInCorso.Text = gsMsg_ElaborazioneInCorsoAttendere
                                Common.MessaggioBS(gsMsg_ElaborazioneInCorsoAttendere, False)
                                System.Windows.Forms.Application.DoEvents()

                                ' a questo punto un po' di statistiche?
                                Try
                                    ' This is a byte total over all selected items. Each folder
                                    ' adds the size GetFolderSize returns for it.
                                    Dim fileNumber As Long = 0
                                    For jj As Integer = 0 To FileSelezionati.Count - 1
                                        Dim sFile As String = FileSelezionati(jj)
                                        If Directory.Exists(sFile) Then
                                            fileNumber += File.GetFolderSize(sFile, True)
                                        ElseIf System.IO.File.Exists(sFile) Then
                                            Dim fsinfo As New FileInfo(sFile)
                                            fileNumber += fsinfo.Length
                                        End If
                                    Next
                                    Dim fileSize As Double
                                    Dim fileSizes As String
                                    Dim pos As Integer
                                    ' 1048576 is 1024 × 1024. CLng rounds, so totals from half a
                                    ' megabyte up are shown in megabytes. Example: 600,000 bytes
                                    ' is about 0.57 MB; CLng gives 1, and the text reads "0,57"
                                    ' MB. 300,000 bytes stays below that and reads "292,96" KB.
                                    If CLng(fileNumber / 1048576) > 0 Then
                                        ' cerchiamo di limare la posizione del Decimale
                                        fileSize = fileNumber / 1048576 ' (1024 * 1024)
                                        fileSizes = fileSize.ToString
                                        ' The decimal part is cut, not rounded, to at most two
                                        ' digits. Only a comma is searched for, and ToString
                                        ' follows the current culture, so with a point as
                                        ' separator all digits remain.
                                        pos = fileSizes.IndexOf(",")
                                        If pos >= 0 Then
                                            If pos + 2 <= fileSizes.Length - 1 Then
                                                fileSizes = fileSizes.Substring(0, pos + 3)
                                            ElseIf pos + 1 <= fileSizes.Length - 1 Then
                                                fileSizes = fileSizes.Substring(0, pos + 2)
                                            End If
                                        End If
                                        ms.sLabel = gsMsg_DimensioneSpazio & fileSizes & gsMsg_SpazioMegaBytes
                                    Else
                                        ' cerchiamo di limare la posizione del Decimale
                                        fileSize = fileNumber / 1024
                                        fileSizes = fileSize.ToString
                                        pos = fileSizes.IndexOf(",")
                                        If pos >= 0 Then
                                            If pos + 2 <= fileSizes.Length - 1 Then
                                                fileSizes = fileSizes.Substring(0, pos + 3)
                                            ElseIf pos + 1 <= fileSizes.Length - 1 Then
                                                fileSizes = fileSizes.Substring(0, pos + 2)
                                            End If
                                        End If
                                        ms.sLabel = fileSizes & gsMsg_SpazioKiloBytes
                                    End If
                                    If ii = 1 Then
                                        ms.sLabel = ii.ToString & " " & gsMsg_Elemento & " " & ms.sLabel
                                    Else
                                        ms.sLabel = ii.ToString & " " & gsMsg_Elementi & " " & ms.sLabel
                                    End If
                                    MessaggioCopiaInCorso.Visible = False
                                    ms.ShowDialog()

                                Catch ex As Exception
                                    MessaggioCopiaInCorso.Visible = False
                                    ms.sLabel = gsMsg_ErroreDuranteElaborazione
                                    ms.ShowDialog()
                                End Try

                            End If

                        Case gsMenu_NuovaCartella
                            ' crea nuova cartella

                            ' creiamo una finestra di richiesta che ci chieda finché non gli diamo il nome 
                            ' di una cartella valida
                            ' optiamo per un valore di default vuoto
                            Dim nomeNeoFolder As String = ""
                            ' The question repeats until a non-empty name passes the check, and
                            ' the last rejected name is offered again. Cancel leaves without
                            ' creating anything.
                            Do
                                Dim dlgbox As New Winlucy.Dialogs.WinlucyRichiediStringa(Common.gsMsg_Nome, nomeNeoFolder)
                                dlgbox.ShowDialog()
                                If dlgbox.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                                    Exit Sub
                                End If
                                ' molto bene, il valore:
                                nomeNeoFolder = dlgbox.Value

                                If nomeNeoFolder <> "" Then
                                    ' controlliamo se il nome scelto sia un "path valido", ovvero se potrebbe essere
                                    ' il nome di una cartella:
                                    ' i caratteri che non sono consentiti sono:  \ / : * " < > | ? 
                                    If File.isValidFileName(nomeNeoFolder) Then
                                        Exit Do
                                    Else
                                        ms.sLabel = Common.gsMsg_NomeCartellaNonValido
                                        ms.ShowDialog()
                                    End If
                                Else
                                    ms.sLabel = Common.gsMsg_StringaVuotaNonValida
                                    ms.ShowDialog()
                                End If
                            Loop

                            Try
                                ' CreateDirectory raises no error when the folder already exists,
                                ' so an existing name still gets the "created" message.
                                System.IO.Directory.CreateDirectory(Path.Combine(sCurrentFolder, nomeNeoFolder))
                                LoadAllFilesAndFolderIntoTheList(sCurrentFolder)

                                ' nota: a questo punto mi aspetto che nella nuova lista ci sarà il mio path creato
                                ms.sLabel = Common.gsMsg_NuovaCartellaCreata
                                ms.ShowDialog()
                            Catch ex As Exception
                                ms.sLabel = Common.gsMsg_ErroreCreazioneCartella
                                ms.ShowDialog()
                            End Try

                        Case gsMenu_Indietro
                            ListBox1.Focus()
                    End Select
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Every key combination that includes Alt, Alt pressed alone among them, is reported as
    ''' handled here and never reaches the base form. The Alt menu still opens because the list's
    ''' PreviewKeyDown runs before this method.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' This is a bit test on keyData. Any non-zero result counts as True.
        If keyData And Keys.Alt Then
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function

    ''' <summary>
    ''' Nel momento in cui si passa da un altro dialog a questo deve 
    ''' leggerci il nome della cartella/file attraverso la Sint/Brl
    ''' JustLoades serve a evitare che questo avvenga la prima volta
    ''' che si entra in questo modulo 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FileManager_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If justLoaded Then
            justLoaded = False
            Exit Sub
        End If

        Dim s As String = ""
        If Not ListBox1 Is Nothing Then
            ' Activations that come back from the editor, the player or a message dialog read the
            ' selected item again, but only while the list has focus.
            If ListBox1.Focused Then
                If Not ListBox1.SelectedItem Is Nothing Then
                    s = ListBox1.SelectedItem.ToString
                    If s <> "" Then

                        Speech.SayString(s, 1)
                        Braille.BrailleOutString(s, Len(s), False, 0, -1, -1)

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Full screen is applied on Shown, after the form is first displayed, and only when
    ''' bFullScreen is set.
    ''' </summary>
    Private Sub FileManager_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' mantenere lo stato a tutto schermo
        If bFullScreen Then
            Me.statoForm.Maximize(Me)
        End If
    End Sub

End Class
