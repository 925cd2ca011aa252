Imports WindowsApplication1.Form1
Partial Module Common


    ''' <summary>
    ''' Fills every language-dependent global from one table of the embedded resource, then rebuilds
    ''' the menu and list arrays from those globals. The Boolean is the only direct result. True
    ''' means every lookup and every array build ran. False means something threw, and the texts
    ''' themselves travel only through the globals and arrays assigned here. languageName and
    ''' languageId together choose the table, and neither is checked before use. The arrays are
    ''' rebuilt only at the very end, after the last lookup, so a load that stops partway never
    ''' reaches that part.
    ''' </summary>
    Public Function LoadLanguageStrings(ByVal languageName As String, ByVal languageId As Integer) As Boolean

        ' One handler covers the whole load. An unreadable resource, malformed XML, a missing
        ' table, row or column, or a DBNull value all end up at the same catch. There the error is
        ' logged and False is returned, and nothing is rethrown to the caller.
        Try

            ' A new DataSet is created on each call, so tables parsed by an earlier load are never
            ' reused. Loading the same language twice parses the whole resource twice. The object
            ' lives only in this local variable and is not kept anywhere once the function
            ' returns.
            Dim language_strings As New DataSet
            ' No lookup below uses this name. Every read goes through Tables(tName). Changing or
            ' removing this assignment therefore has no bearing on which table is chosen or which
            ' texts end up in the globals.
            language_strings.DataSetName = "WINLUCY_STRINGS"
            ' The pause is 2000 ms, that is two seconds, and it blocks whichever thread calls this
            ' function. It comes before the resource is parsed. It applies on every call while
            ' either flag is set, so it also applies when the language is changed later, not only
            ' at startup.
            If MAESTRO_PLUS Or MAESTRO3 Then
                'waiting to avoid speech synthesis collision (we are starting before Maestro_plus stop speaking
                System.Threading.Thread.Sleep(2000)
            End If
            ' The embedded resource holds the XML for every language. It is parsed in full on each
            ' call, even though only one language table is used afterwards.
            Dim reader As New IO.StringReader(My.Resources.WinLucyStrings)

            ' ReadXml is given no schema, so the DataSet infers tables and columns from the XML
            ' itself. Each language becomes a table, and each key read below must exist as a
            ' column in it. Inferred columns are strings, so a present value needs no conversion.
            ' A key that one language defines and another does not leaves a DBNull in the second,
            ' and reading it there fails.
            language_strings.ReadXml(reader)
            ' After ReadXml the data lives in the DataSet, so the reader is no longer needed. A
            ' failure while closing is kept inside this inner block. It cannot reach the outer
            ' handler and turn a successful parse into False.
            Try
                ' The reader only wraps a string already held in memory, and no file or external
                ' stream is involved. Ignoring an error while closing it loses nothing that
                ' ReadXml has already placed in the DataSet.
                reader.Close()

            Catch ex As Exception

            End Try

            ' Builds the table name from the upper-cased language name and the numeric id joined
            ' by a hyphen. For example, "italiano" with id 1 gives "ITALIANO-1". ToUpper follows
            ' the current culture, so the name must upper-case to exactly the table name under
            ' that culture. A Nothing languageName throws here, and the outer handler turns that
            ' into False.
            Dim tName As String = languageName.ToUpper() + "-" + languageId.ToString()
            ' Every lookup reads row 0 of the language table, so each language table is expected
            ' to hold its texts in a single row. Any further rows are never read. If the table
            ' name is not in the DataSet, Tables(tName) is Nothing and this first lookup throws.
            ' If the table has no rows, Rows(0) throws. If a key has no matching column, Item
            ' throws. Assigning a DBNull cell to a String also throws. Each of these ends the
            ' whole load with False.
            gsMenu_Editor = language_strings.Tables(tName).Rows(0).Item("MENU_EDITOR")
            ' The global's name and its key share no stem. A search of the XML for the global's
            ' name finds nothing, because the link between them exists only in this assignment.
            ' The same holds for many lines below. This text becomes position 0 of
            ' Elenco_Menu_Organizer, a list of just two entries.
            gsMenu_Rubrica = language_strings.Tables(tName).Rows(0).Item("MENU_CONTACTS")
            ' Position 1 of Elenco_Menu_Organizer. That list has no back entry of its own, unlike
            ' most submenus built at the end, so an index of 1 is its last entry.
            gsMenu_Agenda = language_strings.Tables(tName).Rows(0).Item("MENU_AGENDA")
            ' Position 0 of Elenco_Menu_Media, ahead of the web radio and video entries that are
            ' read much later. In the main and manual menus this group appears as the fixed
            ' literal "Media", not as any table text. That label therefore stays the same
            ' whichever language is loaded.
            gsMenu_MediaPlayer = language_strings.Tables(tName).Rows(0).Item("MENU_MEDIAPLAYER")
            ' This text appears twice below: position 3 of Elenco_Menu_principale and position 6
            ' of Elenco_Menu_Manuale. From the editor entry onward the manual list repeats the
            ' main menu order, shifted down by its three manual-only entries at the front. That is
            ' why this entry moves from 3 to 6.
            gsMenu_PostaElettronica = language_strings.Tables(tName).Rows(0).Item("MENU_EMAILS")
            ' Position 4 in the main menu and 7 in the manual menu, with the same shift of three
            ' as the email entry above. It also labels the group whose entries fill
            ' Elenco_Menu_Internet.
            gsMenu_Internet = language_strings.Tables(tName).Rows(0).Item("MENU_INTERNET")
            ' Position 7 in the main menu and 10 in the manual menu. It is the only game-related
            ' text in this first block. The individual games are read much later and fill
            ' Elenco_Menu_Giochi.
            gsMenu_Giochi = language_strings.Tables(tName).Rows(0).Item("MENU_GAMES")
            ' Unlike the rest of this block, this text is not part of the main menu array. It is
            ' position 5 of Elenco_Menu_Cultura, after the Wikipedia entry and before that list's
            ' last, literal entry.
            gsMenu_Obveza = language_strings.Tables(tName).Rows(0).Item("MENU_OBVEZA")
            ' Position 9 in the main menu and 11 in the manual menu. Main menu position 8 holds an
            ' entry with no counterpart in the manual list, so from here on the shift between the
            ' two lists drops from three to two.
            gsMenu_FunzioniDiServizio = language_strings.Tables(tName).Rows(0).Item("MENU_UTILITIES")


            ' Position 10 in the main menu and 12 in the manual menu, keeping the reduced shift of
            ' two that begins after main menu position 8.
            gsMenu_Impostazioni = language_strings.Tables(tName).Rows(0).Item("MENU_SETTINGS")

            ' Position 11 of the main menu. The manual list has no entry for the manual itself.
            ' Instead it ends with the update history, contacts and exit entries, so this text
            ' appears in only one array.
            gsMenu_Manuale = language_strings.Tables(tName).Rows(0).Item("MENU_MANUAL")
            ' Last entry of both lists: position 12 of 13 in the main menu and position 15 of 16
            ' in the manual menu. The index of this exit entry therefore differs between the two
            ' lists, even though both show the same text.
            gsMenu_EsciDaWinLucy = language_strings.Tables(tName).Rows(0).Item("MENU_EXIT_WINLUCY")

            ' This and the later "loaded" messages work as progress markers. If loading fails, the
            ' last marker in the log shows which block the failing key belongs to. The keys for
            ' the main menu come before this point.
            Log("Language strings main menu loaded")
            ' Always position 0 of Elenco_Menu_Editor, whichever branch of the useScanner test
            ' builds it. It is the only editor entry, along with the scanner-independent start,
            ' whose index never shifts.
            gsMenu_TornaAllEditor = language_strings.Tables(tName).Rows(0).Item("MENU_BACK_EDITOR")
            ' Last editor entry: position 11 with a scanner, 10 without. Unlike most submenus, the
            ' editor menu ends with this text instead of gsMenu_Indietro, so the generic back text
            ' never appears in it.
            gsMenu_EsciDallEditor = language_strings.Tables(tName).Rows(0).Item("MENU_EXIT_EDITOR")
            ' This text is used well beyond the editor. It is also an entry of
            ' Elenco_Menu_Internet_Wikipedia, _Televideo, _FS, _Browser_Libero, _Giornale,
            ' _IlMeteo, _PagineBianche and _IlGazzettino. One table value therefore labels the
            ' document entry in nine menus, at a different position in several of them.
            gsMenu_Documento = language_strings.Tables(tName).Rows(0).Item("MENU_DOCUMENT")
            ' This text is shared like gsMenu_Documento. It is also part of the received, sent and
            ' new-message email menus, so twelve arrays carry it. A new wording here shows up in
            ' all of them at once.
            gsMenu_Modifica = language_strings.Tables(tName).Rows(0).Item("MENU_EDIT")

            ' Same twelve arrays as gsMenu_Modifica, plus Elenco_Menu_VisualizzaTesto, where it
            ' sits at position 1. That makes thirteen in all. In the editor menu it is position 7
            ' with a scanner and 6 without.
            gsMenu_Vai = language_strings.Tables(tName).Rows(0).Item("MENU_GO")

            ' Same reach as gsMenu_Vai, thirteen arrays. It is position 2 in
            ' Elenco_Menu_VisualizzaTesto, and position 8 in the editor menu with a scanner or 7
            ' without.
            gsMenu_Leggi = language_strings.Tables(tName).Rows(0).Item("MENU_READ")
            ' Only the editor menu offers this entry: position 9 with a scanner, 8 without. None
            ' of the viewer or email menus built at the end includes a bookmark entry.
            gsMenu_Segnalibri = language_strings.Tables(tName).Rows(0).Item("MENU_BOOKMARKS")

            ' Keys are matched by column name, so each must be spelled exactly as in the table.
            ' Aligning a key's spelling in code without renaming the column too makes the lookup
            ' fail.
            gsMenu_InserisciSimbolo = language_strings.Tables(tName).Rows(0).Item("MENU_INSERT_SIMBOL")

            ' Position 0 of the seven-entry Elenco_Menu_Editor_Documento. The viewers' three-entry
            ' document submenus have no new, open, close or delete entry, so they start with the
            ' save entries instead.
            gsMenu_NuovoDocumento = language_strings.Tables(tName).Rows(0).Item("MENU_NEW_DOCUMENT")
            ' Position 1 of the editor document submenu. Like the new-document entry, it appears
            ' in no other array.
            gsMenu_ApriDocumento = language_strings.Tables(tName).Rows(0).Item("MENU_OPEN_DOCUMENT")
            ' Position 2 in the editor document submenu, but position 0 in every viewer document
            ' submenu. The index for save therefore depends on which list it was chosen from. For
            ' example, index 2 means save in the editor list but gsMenu_Indietro in a viewer list.
            gsMenu_SalvaDocumento = language_strings.Tables(tName).Rows(0).Item("MENU_SAVE_DOCUMENT")
            ' Position 3 in the editor document submenu and 1 in each of the eight viewer document
            ' submenus, where gsMenu_Indietro follows at 2.
            gsMenu_SalvaDocumentoConNome = language_strings.Tables(tName).Rows(0).Item("MENU_SAVEAS_DOCUMENT")
            ' Position 4 of the editor document submenu only. The viewers offer no close entry in
            ' their document lists.
            gsMenu_ChiudiDocumento = language_strings.Tables(tName).Rows(0).Item("MENU_CLOSE_DOCUMENT")
            ' Position 5, just before gsMenu_Indietro at 6. The file manager does not reuse this
            ' text. Its delete entry is gsMenu_Elimina, read under a different key, MENU_DELETE.
            gsMenu_EliminaDocumento = language_strings.Tables(tName).Rows(0).Item("MENU_DELETE_DOCUMENT")
            ' This single text closes most submenus built at the end. In
            ' Elenco_Menu_Internet_IlGazzettino it sits at position 1 rather than last.
            ' Elenco_Menu_Organizer, _Media, _Cultura, _Skype, _Audiolibri and _LibriDiTesto do
            ' not contain it at all. The back entry's index must therefore always be taken from
            ' the array in hand.
            gsMenu_Indietro = language_strings.Tables(tName).Rows(0).Item("MENU_BACK")

            ' Position 0 of every edit submenu built at the end: the editor's, the email message
            ' one and the eight viewer ones, ten in all. gsMenu_FineSelezione follows at position
            ' 1 in each.
            gsMenu_InizioSelezione = language_strings.Tables(tName).Rows(0).Item("MENU_START_SEL")
            ' Always directly after gsMenu_InizioSelezione at position 1, in all ten edit
            ' submenus. Neither text appears anywhere else.
            gsMenu_FineSelezione = language_strings.Tables(tName).Rows(0).Item("MENU_END_SEL")
            ' Position 2 in every edit submenu, and position 6 in Elenco_Menu_GestioneFile. The
            ' same table text is shared by the text edit menus and the file manager, so rewording
            ' it affects both.
            gsMenu_SelezionaTutto = language_strings.Tables(tName).Rows(0).Item("MENU_SELECT_ALL")
            ' Position 6 in the editor edit submenu, after the three entries that only the editor
            ' has. Position 3 in the five-entry edit submenus of the email message and the
            ' viewers. Position 1 in the file manager. One text, three different indexes.
            gsMenu_Copia = language_strings.Tables(tName).Rows(0).Item("MENU_COPY")
            ' Only the editor edit submenu (position 7) and the file manager (position 2) contain
            ' this entry. The five-entry edit submenus stop at copy and then go back.
            gsMenu_Taglia = language_strings.Tables(tName).Rows(0).Item("MENU_CUT")
            ' Position 8 in the editor edit submenu and 3 in the file manager, directly after the
            ' cut entry in both.
            gsMenu_Incolla = language_strings.Tables(tName).Rows(0).Item("MENU_PASTE")
            ' Position 9 of the editor edit submenu, followed by the time entry at 10 and then the
            ' four fixed literals before the back entry. The key keeps the spelling
            ' MENU_INSERT_DATA.
            gsMenu_InserisciData = language_strings.Tables(tName).Rows(0).Item("MENU_INSERT_DATA")
            gsMenu_InserisciOra = language_strings.Tables(tName).Rows(0).Item("MENU_INSERT_TIME")

            ' Position 0 in every go submenu, eleven in all. That includes the three-entry
            ' Elenco_Menu_Internet_FS_Vai, which keeps only the two find entries and back.
            gsMenu_Trova = language_strings.Tables(tName).Rows(0).Item("MENU_FIND")
            ' Position 1 in all eleven go submenus. In Elenco_Menu_Internet_FS_Vai it is followed
            ' directly by gsMenu_Indietro at 2.
            gsMenu_TrovaSuccessivo = language_strings.Tables(tName).Rows(0).Item("MENU_FIND_NEXT")
            ' Where present, this entry is position 2, so every later go entry sits one place
            ' lower in those two lists than in the others. For example, gsMenu_FrasePrec is
            ' position 3 in the editor's go submenu but 2 in Elenco_Menu_Internet_Wikipedia_Vai.
            gsMenu_Sostituisci = language_strings.Tables(tName).Rows(0).Item("MENU_REPLACE")
            ' This text and the five after it (phrase, paragraph and page, each backward and
            ' forward) appear together in every go submenu except Elenco_Menu_Internet_FS_Vai.
            ' They always keep this relative order.
            gsMenu_FrasePrec = language_strings.Tables(tName).Rows(0).Item("MENU_GO_PREV_PHRASE")
            gsMenu_FraseSucc = language_strings.Tables(tName).Rows(0).Item("MENU_GO_NEXT_PHRASE")
            ' The paragraph pair follows the phrase pair. In a nine-entry go submenu it takes
            ' positions 4 and 5, and in the two ten-entry lists with the replace entry it takes
            ' positions 5 and 6.
            gsMenu_ParagrafoPrec = language_strings.Tables(tName).Rows(0).Item("MENU_GO_PREV_PARAGR")
            gsMenu_ParagrafoSucc = language_strings.Tables(tName).Rows(0).Item("MENU_GO_NEXT_PARAGR")
            ' The page pair closes the navigation entries. In a nine-entry go submenu it is at 6
            ' and 7, just before gsMenu_Indietro at 8. In the two ten-entry lists each of these
            ' moves down by one.
            gsMenu_PaginaPrec = language_strings.Tables(tName).Rows(0).Item("MENU_GO_PREV_PAGE")
            gsMenu_PaginaSucc = language_strings.Tables(tName).Rows(0).Item("MENU_GO_NEXT_PAGE")

            ' Position 0 of every read submenu, eleven in all, including the shorter
            ' Elenco_Menu_Internet_FS_Leggi.
            gsMenu_LeggiTestoSel = language_strings.Tables(tName).Rows(0).Item("MENU_READ_SEL_TEXT")
            gsMenu_LeggiDaInizioAlCursore = language_strings.Tables(tName).Rows(0).Item("MENU_READ_FROM_START_TO_CURSOR")
            gsMenu_LeggiDaCursoreAllaFine = language_strings.Tables(tName).Rows(0).Item("MENU_READ_FROM_CURSOR_TO_END")
            ' Position 3 in every read submenu except Elenco_Menu_Internet_FS_Leggi. That list has
            ' four entries and places gsMenu_Indietro at 3, so an index of 3 means reading the
            ' current phrase everywhere else but going back there.
            gsMenu_LeggiFraseCorrente = language_strings.Tables(tName).Rows(0).Item("MENU_READ_CURRENT_PHRASE")

            gsMenu_ImpostaSegnalibro = language_strings.Tables(tName).Rows(0).Item("MENU_SET_BM")
            gsMenu_VaAlSegnalibro = language_strings.Tables(tName).Rows(0).Item("MENU_GOTO_BM")
            gsMenu_VaAlSegnalibroPrec = language_strings.Tables(tName).Rows(0).Item("MENU_GOTO_PREV_BM")
            gsMenu_VaAlSegnalibroSucc = language_strings.Tables(tName).Rows(0).Item("MENU_GOTO_NEXT_BM")
            gsMenu_EliminaSegnalibro = language_strings.Tables(tName).Rows(0).Item("MENU_DEL_BM")

            ' Position 0 of Elenco_Menu_Rubrica. The search entry, gsMenu_RicercaNominativo, is
            ' read much later but sits at position 2, between the list entry and the edit entry.
            ' The order of reads here does not follow the menu order.
            gsMenu_NuovoNominativo = language_strings.Tables(tName).Rows(0).Item("MENU_CONTACTS_NEW_NAME")
            gsMenu_ConsultaRubrica = language_strings.Tables(tName).Rows(0).Item("MENU_CONTACTS_LIST_NAMES")
            ' Position 3 of the contacts menu, not 2, because the search entry read later is
            ' placed before it in the array.
            gsMenu_ModificaNominativo = language_strings.Tables(tName).Rows(0).Item("MENU_CONTACTS_EDIT_NAME")

            ' Position 4 of the contacts menu, followed by gsMenu_Indietro at 5, which makes six
            ' entries.
            gsMenu_EliminaNominativo = language_strings.Tables(tName).Rows(0).Item("MENU_CONTACTS_DEL_NAME")
            ' Position 0 of Elenco_Menu_Agenda. Position 1 goes to
            ' gsMenu_TuttiGliAppuntamentiDaOggi, which is read much further down, near the end of
            ' the lookups.
            gsMenu_AppuntamentiOggi = language_strings.Tables(tName).Rows(0).Item("MENU_AGENDA_TODAY")
            ' Position 2 of the agenda menu, after the two listing entries.
            gsMenu_Calendario = language_strings.Tables(tName).Rows(0).Item("MENU_AGENDA_CALENDAR")
            ' Position 3 of the agenda menu. The text at 4, gsMenu_ConsultaAppuntam, comes next in
            ' both the reads and the array.
            gsMenu_NuovoAppuntam = language_strings.Tables(tName).Rows(0).Item("MENU_AGENDA_NEW_APP")
            gsMenu_ConsultaAppuntam = language_strings.Tables(tName).Rows(0).Item("MENU_AGENDA_APPS")

            ' Position 6 of the agenda menu. Position 5 before it is a fixed literal that reads
            ' the same in every language. gsMenu_Almanacco follows at 7 and gsMenu_Indietro at 8,
            ' nine entries in total.
            gsMenu_EliminaAppuntam = language_strings.Tables(tName).Rows(0).Item("MENU_AGENDA_DEL_APP")

            ' Position 0 of the ten-entry Elenco_Menu_Email. The folder entries read next fill 1
            ' to 5. The two archive entries, read near the end, take 6 and 7, then configuration 8
            ' and back 9.
            gsMenu_EmailNuovoMess = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_NEW_MESS")
            gsMenu_EmailRecevute = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_RECEIVED")
            gsMenu_EmailInviate = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_SENT")
            gsMenu_EmailInUscita = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_OUTGOING")
            gsMenu_EmailBozze = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_DRAFT")
            gsMenu_EmailEliminate = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_DELETED")
            ' Position 8 of Elenco_Menu_Email. The two archive entries placed before it in the
            ' array are read much later, so the array order and the read order differ here.
            gsMenu_EmailConfigurazione = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_EMAIL_CONFIG")

            ' First entry of all five message menus: received, sent, outgoing, drafts and deleted.
            ' Those menus end with gsMenu_EmailMsgChiudiMess instead of gsMenu_Indietro.
            gsMenu_EmailMsgTornaAlMess = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_MSG_BACK_MESSAGE")


            ' Only the received and sent message menus contain this entry. In both it is at
            ' position 4, after the shared edit, go and read entries at 1 to 3.
            gsMenu_EmailMsgSalvaAllegati = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_MSG_SAVE_ATTACH")
            ' Only the received message menu contains this entry, at position 5.
            gsMenu_EmailMsgAggiungiAiContatti = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_MSG_ADD_TO_CONTACTS")
            ' Position 6 of the received message menu. The reply-to-all text, read much later,
            ' takes position 7 right after it.
            gsMenu_EmailMsgRispondiAlMittente = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_MSG_REPLY_TO_MESSAGE")
            ' This entry appears in four message menus at different positions: 8 in received, 5 in
            ' sent, 1 in outgoing and 2 in deleted. The drafts menu has no forward entry.
            gsMenu_EmailMsgInoltraMess = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_MSG_FORWARD_MESSAGE")
            ' Position 9 in received, 6 in sent and 2 in outgoing. The deleted-messages menu does
            ' not use this text. It offers gsMenu_EmailMsgEliminaDelTuttoMess at position 1
            ' instead.
            gsMenu_EmailMsgEliminaMess = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_MSG_DEL_MESSAGE")
            ' Last entry in the received menu (10), the sent menu (7), and the outgoing, drafts
            ' and deleted menus (3 each).
            gsMenu_EmailMsgChiudiMess = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_MSG_CLOSE_MESSAGE")
            ' Only the drafts menu contains this entry, at position 1, before the send entry at 2.
            gsMenu_EmailMsgModificaMess = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_MSG_EDIT_MESSAGE")
            ' Position 2 of the drafts menu and position 1 of the new-message menu, so the same
            ' send text serves both.
            gsMenu_EmailMsgInviaMess = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_MSG_SEND_MESSAGE")
            ' Only the deleted-messages menu contains this entry, at position 1.
            gsMenu_EmailMsgEliminaDelTuttoMess = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_MSG_DEL_FOREVER_MESSAGE")
            ' Position 0 of Elenco_Menu_Email_Edit_Nuovo_Messaggio. That menu ends with
            ' gsMenu_EmailMsgEsciSenzaSalvareMess at 8 rather than with a close or back entry.
            gsMenu_EmailMsgContinuaEditareMess = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_MSG_CONTINUE_EDIT_MESSAGE")
            ' Position 2 of the new-message menu, after continue and send. The attachment entry
            ' read near the end of the lookups takes position 3.
            gsMenu_EmailMsgSalvaInBozzeMess = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_MSG_SAVE_DRAFT_MESSAGE")
            gsMenu_EmailMsgEsciSenzaSalvareMess = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_MSG_EXIT_WITHOUT_SAVE_MESSAGE")

            ' Position 0 of the settings menu in both layouts. Positions 0 to 8 are the same
            ' whether or not a scanner is used, because the two arrays first differ at position 9.
            gsMenu_ImpostazioniSintesi = language_strings.Tables(tName).Rows(0).Item("MENU_SETTINGS_SPEECH")
            gsMenu_ImpostazioniBraille = language_strings.Tables(tName).Rows(0).Item("MENU_SETTINGS_BRAILLE")
            gsMenu_ImpostazioniAvvioAuto = language_strings.Tables(tName).Rows(0).Item("MENU_SETTINGS_AUTO_STARTUP")
            gsMenu_ImpostazioniCartelle = language_strings.Tables(tName).Rows(0).Item("MENU_SETTINGS_FOLDERS")
            gsMenu_ImpostazioniColori = language_strings.Tables(tName).Rows(0).Item("MENU_SETTINGS_COLORS")
            ' Position 5 in both settings layouts. gsmenu_ImpostazioniCarattere, read much later
            ' and spelled with a lower-case m, takes position 6 right after it.
            gsMenu_ImpostazioniLingua = language_strings.Tables(tName).Rows(0).Item("MENU_SETTINGS_LANGUAGE")

            ' These texts fill the media player menu in this order: previous, play, pause, stop,
            ' next, volume up, volume down, play in background, then gsMenu_Esci. That makes 9
            ' entries.
            gsMenu_MPBranoPrec = language_strings.Tables(tName).Rows(0).Item("MENU_MP_PREVIOUS_TRACK")
            gsMenu_MPPlay = language_strings.Tables(tName).Rows(0).Item("MENU_MP_PLAY")
            ' The media player has separate play and pause entries at 1 and 2.
            ' Elenco_Menu_Internet_YouTube does not use them. It takes the single
            ' gsMenu_MPPlayPausa read later.
            gsMenu_MPPausa = language_strings.Tables(tName).Rows(0).Item("MENU_MP_PAUSE")
            ' Position 3 in the media player menu and position 1 in the YouTube menu, so one text
            ' labels stop in both players.
            gsMenu_MPStop = language_strings.Tables(tName).Rows(0).Item("MENU_MP_STOP")
            gsMenu_MPBranoSucc = language_strings.Tables(tName).Rows(0).Item("MENU_MP_NEXT_TRACK")
            ' Position 5 in the media player menu and 4 in the YouTube menu. The volume-down text
            ' follows it directly in each.
            gsMenu_MPAlzaVol = language_strings.Tables(tName).Rows(0).Item("MENU_MP_VOL_UP")
            gsMenu_MPAbbassaVol = language_strings.Tables(tName).Rows(0).Item("MENU_MP_VOL_DN")
            ' Position 7 in the media player menu and 8 in the YouTube menu, just before
            ' gsMenu_Esci in both.
            gsMenu_RiproduciInSottof = language_strings.Tables(tName).Rows(0).Item("MENU_MP_PLAY_IN_BG")
            ' Besides closing the media player menu, this text is the last entry of
            ' Elenco_Menu_Internet_Wikipedia, _Televideo, _FS, _Browser_Libero, _Giornale,
            ' _IlMeteo, _PagineBianche, _YouTube and _IlGazzettino, and of
            ' Elenco_Menu_VisualizzaTesto. That makes eleven arrays.
            gsMenu_Esci = language_strings.Tables(tName).Rows(0).Item("MENU_EXIT")

            ' Position 4 of Elenco_Menu_Cultura, a list that ends with a fixed literal and has no
            ' back entry.
            gsMenu_Wikipedia = language_strings.Tables(tName).Rows(0).Item("MENU_MENU_WIKIPEDIA")
            ' Position 4 of Elenco_Menu_Internet, after three newspaper entries. Two of those
            ' newspaper entries are not read in this function and appear only in that array.
            gsMenu_Televideo = language_strings.Tables(tName).Rows(0).Item("MENU_MENU_TELEVIDEO")
            ' Position 5 of Elenco_Menu_Internet. The train search texts read further down use
            ' their own MSG_FS_ keys, separate from this one.
            gsMenu_OrarioTreni = language_strings.Tables(tName).Rows(0).Item("MENU_MENU_ORARIO_TRENI")
            ' Position 0 in seven viewer menus, and position 1 in Elenco_Menu_Internet_Giornale,
            ' where gsMenu_LeggiArticolo comes first. An index of 0 therefore means return to page
            ' everywhere except the newspaper menu.
            gsMenu_TornaAllaPagina = language_strings.Tables(tName).Rows(0).Item("MENU_INTERNET_BACK_TO_PAGE")
            ' Position 1 in the Wikipedia and FS menus, and position 7 in the YouTube menu, just
            ' after the results-list entry.
            gsMenu_NuovaRicerca = language_strings.Tables(tName).Rows(0).Item("MENU_INTERNET_NEW_SEARCH")
            ' Only the teletext menu, Elenco_Menu_Internet_Televideo, contains this entry, at
            ' position 1. The Wikipedia menu has the new-search entry in that slot instead.
            gsMenu_NuovaPagina = language_strings.Tables(tName).Rows(0).Item("MENU_INTERNET_NEW_PAGE")
            ' Position 2 in both the Wikipedia and teletext menus. The two numbered heading texts
            ' read next are separate columns, so a language must define all three.
            gsMenu_Intestazioni = language_strings.Tables(tName).Rows(0).Item("MENU_INTERNET_HEADERS")
            gsMenu_Intestazioni1 = language_strings.Tables(tName).Rows(0).Item("MENU_INTERNET_HEADERS1")
            gsMenu_Intestazioni2 = language_strings.Tables(tName).Rows(0).Item("MENU_INTERNET_HEADERS2")
            ' Position 3 in the Wikipedia and teletext menus and position 5 in
            ' Elenco_Menu_Internet_Browser_Libero.
            gsMenu_Link = language_strings.Tables(tName).Rows(0).Item("MENU_INTERNET_LINK")
            ' Only the free-browsing menu contains this entry, at position 6, between the link
            ' entry and the document entry.
            gsMenu_CampiDiInput = language_strings.Tables(tName).Rows(0).Item("MENU_INTERNET_INPUT_FIELDS")
            ' Positions 1 and 2 of the free-browsing menu, together with the next line. These are
            ' separate texts from gsMenu_PaginaPrec and gsMenu_PaginaSucc, which fill the go
            ' submenus, so changing one pair leaves the other untouched.
            gsMenu_PaginaWebPrecedente = language_strings.Tables(tName).Rows(0).Item("MENU_INTERNET_PREVIOUS_PAGE")
            gsMenu_PaginaWebSuccessiva = language_strings.Tables(tName).Rows(0).Item("MENU_INTERNET_NEXT_PAGE")
            ' Position 3 of the free-browsing menu, with the favourites entry at 4, before the
            ' link and input entries.
            gsMenu_NuovoIndirizzoWeb = language_strings.Tables(tName).Rows(0).Item("MENU_INTERNET_NEW_WEB_ADDRESS")
            gsMenu_AggiungiAiPreferiti = language_strings.Tables(tName).Rows(0).Item("MENU_INTERNET_ADD_TO_FAVOURITES")

            ' Position 0 of Elenco_Menu_Giochi. Briscola and slot machine texts, read much later,
            ' fill 1 and 2. A fixed literal sits at 3 and gsMenu_Indietro at 4.
            gsMenu_GamesTessereBraille = language_strings.Tables(tName).Rows(0).Item("MENU_GAMES_TESSERE_BRAILLE")
            ' Position 2 of Elenco_Menu_FunzionidiServizio, after the two update and version
            ' entries read a few lines below.
            gsMenu_Calcolatrice = language_strings.Tables(tName).Rows(0).Item("MENU_UTILITIES_CALC")
            ' Positions 3, 4 and 5 of the service functions menu go to this text and the next two,
            ' in the order they are read.
            gsMenu_DataEOra = language_strings.Tables(tName).Rows(0).Item("MENU_UTILITIES_DATETIME")
            gsMenu_Cronometro = language_strings.Tables(tName).Rows(0).Item("MENU_UTILITIES_CRONO")
            gsMenu_ContoAllaRovescia = language_strings.Tables(tName).Rows(0).Item("MENU_UTILITIES_COUNTDOWN")
            ' Position 0 of the service functions menu, with the version text at 1. Both come
            ' before the calculator entry even though they are read after it.
            gsMenu_AggiornaWinLucy = language_strings.Tables(tName).Rows(0).Item("MENU_UTILITIES_WINLUCYUPDATE")
            gsMenu_VersioneWinLucy = language_strings.Tables(tName).Rows(0).Item("MENU_UTILITIES_WINLUCYVERSION")
            ' Position 0 of Elenco_Menu_Manuale, followed by the requirements text at 1 and the
            ' intro text at 2. Only after these three manual-only entries does the repeat of the
            ' main menu order begin.
            gsMenu_ManualeLicenza = language_strings.Tables(tName).Rows(0).Item("MENU_LICENSE")
            gsMenu_ManualeRequisiti = language_strings.Tables(tName).Rows(0).Item("MENU_REQUIREMENTS")
            gsMenu_ManualeIntro = language_strings.Tables(tName).Rows(0).Item("MENU_INTRO")
            ' Position 14 of the manual menu. The update history text on the next line is read
            ' after it but sits before it, at 13.
            gsMenu_ManualeContatti = language_strings.Tables(tName).Rows(0).Item("MENU_MANUAL_CONTACTS")
            gsMenu_ManualeCronologiaAgg = language_strings.Tables(tName).Rows(0).Item("MENU_MANUAL_HISTORY_UPDATE")
            ' Position 0 of Elenco_Menu_VisualizzaTesto, the five-entry menu that also holds go,
            ' read, print and exit.
            gsMenu_Visualizza_TornaAlTesto = language_strings.Tables(tName).Rows(0).Item("MENU_VIEW_BACK_TO_TEXT")
            ' Positions 0, 1 and 2 of Elenco_Menu_EsciDaWinLucy go to this text and the next two,
            ' followed by gsMenu_Indietro at 3.
            gsMenu_EsciSenzaSpegnere = language_strings.Tables(tName).Rows(0).Item("MENU_EXIT_EXIT_WITHOUT_SHUTDN")
            gsMenu_EsciESpegni = language_strings.Tables(tName).Rows(0).Item("MENU_EXIT_SHUTDN")
            gsMenu_EsciERiavvia = language_strings.Tables(tName).Rows(0).Item("MENU_EXIT_RESTART")
            ' These four texts fill the Obveza category list in this order, followed by
            ' gsMenu_Indietro, so that list has five entries.
            gsMenu_ObveZaSalute = language_strings.Tables(tName).Rows(0).Item("MENU_OBVEZA_SALUTE")
            gsMenu_ObveZaRicette = language_strings.Tables(tName).Rows(0).Item("MENU_OBVEZA_RICETTE")
            gsMenu_ObveZaGlossario = language_strings.Tables(tName).Rows(0).Item("MENU_OBVEZA_GLOSSARIO")
            gsMenu_ObveZaEconomiaDom = language_strings.Tables(tName).Rows(0).Item("MENU_OBVEZA_ECODOM")


            ' Menu keys for all sections end here; the message keys follow.
            Log("Language strings menu loaded")

            ' Most texts from here on are assigned only to their own global. A few are later
            ' copied into lists: Operatori, ElencoModalitaColore, animali, FasceOrarie and the two
            ' search-type lists. A missing key from this point fails the load after every menu
            ' global above already holds the new language.
            gsMsg_NonCiSonoApp = language_strings.Tables(tName).Rows(0).Item("MSG_NO_APPUNTAM")
            ' Three prompts, read in year, month and day order. Nothing at the end places them in
            ' a list, so their order here has no effect elsewhere in this function.
            gsMsg_SelAnno = language_strings.Tables(tName).Rows(0).Item("MSG_SEL_YEAR")
            gsMsg_SelMese = language_strings.Tables(tName).Rows(0).Item("MSG_SEL_MONTH")
            gsMsg_SelGiorno = language_strings.Tables(tName).Rows(0).Item("MSG_SEL_DAY")
            gsMsg_Appuntamenti = language_strings.Tables(tName).Rows(0).Item("MSG_APPUNTAMENTI")
            ' There are four separate no-appointment keys: MSG_NO_APPUNTAM,
            ' MSG_NO_APP_FOR_THE_DAY, MSG_NO_APP_IN_AGENDA and MSG_NO_APP_FOR_TODAY. Each is its
            ' own column, and a language table must provide all four for the load to pass.
            gsMsg_NessunAppPerIl = language_strings.Tables(tName).Rows(0).Item("MSG_NO_APP_FOR_THE_DAY")
            gsMsg_PuntoSpazioPremiInvio = language_strings.Tables(tName).Rows(0).Item("MSG_DOTSPACEENTER")
            gsMsg_AppuntamEliminato = language_strings.Tables(tName).Rows(0).Item("MSG_APP_DELETED")
            gsMsg_NessunAppInAgenda = language_strings.Tables(tName).Rows(0).Item("MSG_NO_APP_IN_AGENDA")
            gsMsg_Appuntamento = language_strings.Tables(tName).Rows(0).Item("MSG_APP")
            ' A separate column from MSG_EMPTY_STRING, which is read much later into
            ' gsMsg_StringaVuota. Both must exist, even if a language words them alike.
            gsMsg_StringaVuotaNonValida = language_strings.Tables(tName).Rows(0).Item("MSG_EMPTY_STRING_NOT_VALID")
            gsMsg_NuovoAppuntamSalvato = language_strings.Tables(tName).Rows(0).Item("MSG_NEW_APP_SAVED")
            gsMsg_NessunAppuntamPerOggi = language_strings.Tables(tName).Rows(0).Item("MSG_NO_APP_FOR_TODAY")
            ' The four operator texts fill Operatori in the order multiply, divide, minus, plus.
            ' So position 0 is multiply and position 3 is plus.
            gsMsg_OperatorePer = language_strings.Tables(tName).Rows(0).Item("MSG_OPERATOR_MULTIPLY")
            ' The second, third and fourth operator texts fill Operatori at positions 1, 2 and 3.
            ' Another four keys, MSG_MULT, MSG_DIV, MSG_MINUS and MSG_PLUS, are read later into
            ' other globals and never go into Operatori, so editing those does not change that
            ' list.
            gsMsg_OperatoreDiviso = language_strings.Tables(tName).Rows(0).Item("MSG_OPERATOR_DIV")
            gsMsg_OperatoreMeno = language_strings.Tables(tName).Rows(0).Item("MSG_OPERATOR_MINUS")
            gsMsg_OperatorePiu = language_strings.Tables(tName).Rows(0).Item("MSG_OPERATOR_PLUS")
            ' The ten colour texts fill ElencoModalitaColore in the order read here. Position 0 is
            ' white on black and position 9 is black on red, alternating each colour with its
            ' inverse.
            gsMsg_ColorBiancosuNero = language_strings.Tables(tName).Rows(0).Item("MSG_COLOR_WHITEONBLACK")
            gsMsg_ColorNerosuBianco = language_strings.Tables(tName).Rows(0).Item("MSG_COLOR_BLACKONWHITE")
            gsMsg_ColorGiallosuNero = language_strings.Tables(tName).Rows(0).Item("MSG_COLOR_YELLOWONBLACK")
            gsMsg_ColorNerosuGiallo = language_strings.Tables(tName).Rows(0).Item("MSG_COLOR_BLACKONYELLOW")
            gsMsg_ColorVerdesuNero = language_strings.Tables(tName).Rows(0).Item("MSG_COLOR_GREENONBLACK")
            gsMsg_ColorNerosuVerde = language_strings.Tables(tName).Rows(0).Item("MSG_COLOR_BLACKONGREEN")
            gsMsg_ColorBlusuNero = language_strings.Tables(tName).Rows(0).Item("MSG_COLOR_BLUONBLACK")
            gsMsg_ColorNerosuBlu = language_strings.Tables(tName).Rows(0).Item("MSG_COLOR_BLACKONBLU")
            gsMsg_ColorRossosuNero = language_strings.Tables(tName).Rows(0).Item("MSG_COLOR_REDONBLACK")
            gsMsg_ColorNerosuRosso = language_strings.Tables(tName).Rows(0).Item("MSG_COLOR_BLACKONRED")
            ' This key and the six after it cover the end of a timer and hour, minute and second
            ' texts. Each unit comes as a separate one-unit key and a plural key. A language must
            ' supply both forms even where they read the same.
            gsMsg_FineTempo = language_strings.Tables(tName).Rows(0).Item("MSG_END_OF_TIME")
            gsMsg_UnOra = language_strings.Tables(tName).Rows(0).Item("MSG_ONE_HOUR")
            gsMsg_Ore = language_strings.Tables(tName).Rows(0).Item("MSG_HOURS")
            gsMsg_UnMinuto = language_strings.Tables(tName).Rows(0).Item("MSG_ONE_MINUTE")
            gsMsg_Minuti = language_strings.Tables(tName).Rows(0).Item("MSG_MINUTES")
            gsMsg_UnSecondo = language_strings.Tables(tName).Rows(0).Item("MSG_ONE_SECOND")
            gsMsg_Secondi = language_strings.Tables(tName).Rows(0).Item("MSG_SECONDS")
            ' Several keys in this block carry SPACE or SPACEENTER in their names, for example
            ' MSG_DOTSPACEENTER above. They are separate columns from the similar keys without
            ' those parts, and each must be present.
            gsMsg_SpazioPremiInvio = language_strings.Tables(tName).Rows(0).Item("MSG_SPACEENTER")
            gsMsg_EditorNuovoDocumento = language_strings.Tables(tName).Rows(0).Item("MSG_EDITOR_NEW_DOC")
            gsMsg_SelezionaSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT")
            ' The key keeps the order EDITORSPACEMINUS even though the global's name puts the
            ' parts differently. The lookup matches only the column name as written here.
            gsMsg_EditorTrattinoSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_EDITORSPACEMINUS")
            gsMsg_SpazioSelezionato = language_strings.Tables(tName).Rows(0).Item("MSG_SELECTED")
            gsMsg_NienteSelezionato = language_strings.Tables(tName).Rows(0).Item("MSG_NOTHINGSELECTED")
            ' The replace prompts come as a group: text to change, new text, a text label, the
            ' changed-with text and a count word. All five are read in sequence here.
            gsMsg_TestoDaSostituire = language_strings.Tables(tName).Rows(0).Item("MSG_TEXT_TO_CHANGE")
            gsMsg_NuovoTesto = language_strings.Tables(tName).Rows(0).Item("MSG_NEW_TEXT")
            gsMsg_TestoSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_TEXT_SPACE")
            gsMsg_SostituitoCon = language_strings.Tables(tName).Rows(0).Item("MSG_CHANGED_WITH")
            gsMsg_Volte = language_strings.Tables(tName).Rows(0).Item("MSG_TIMES")
            ' Not-found texts appear three times under different keys: MSG_NOT_FOUND here,
            ' MSG_NOT_FOUND_SEARCH_FROM_BEGIN two lines on, and MSG_STRING_NOT_FOUND just after
            ' the yes and no texts.
            gsMsg_NonTrovato = language_strings.Tables(tName).Rows(0).Item("MSG_NOT_FOUND")
            gsMsg_Stringa = language_strings.Tables(tName).Rows(0).Item("MSG_STRINGA")
            gsMsg_NonTrovataRicDaInizio = language_strings.Tables(tName).Rows(0).Item("MSG_NOT_FOUND_SEARCH_FROM_BEGIN")
            ' The yes and no texts are read as a pair. MSG_YES_REQ, read much later, is a separate
            ' column, so a language with a required-yes wording still needs this plain one.
            gsMsg_Si = language_strings.Tables(tName).Rows(0).Item("MSG_YES")
            gsMsg_No = language_strings.Tables(tName).Rows(0).Item("MSG_NO")
            gsMsg_SpazioNonTrovataPremiInvio = language_strings.Tables(tName).Rows(0).Item("MSG_STRING_NOT_FOUND")
            ' Five position texts follow: start of document, start of row, end of document, end of
            ' row and empty row. Keys MSG_STARTDOC, MSG_STARTROW, MSG_ENDDOC, MSG_ENDROW and
            ' MSG_EMPTYROW must each exist as columns.
            gsMsg_InizioDocumento = language_strings.Tables(tName).Rows(0).Item("MSG_STARTDOC")
            gsMsg_InizioRiga = language_strings.Tables(tName).Rows(0).Item("MSG_STARTROW")
            gsMsg_FineDocumento = language_strings.Tables(tName).Rows(0).Item("MSG_ENDDOC")
            gsMsg_FineRiga = language_strings.Tables(tName).Rows(0).Item("MSG_ENDROW")
            gsMsg_RigaVuota = language_strings.Tables(tName).Rows(0).Item("MSG_EMPTYROW")
            ' Five bookmark messages follow the bookmark menu texts read earlier: set, number,
            ' position, none and deleted. Their keys use BOOKMARK, BOOKMARKN, BOOKMARKPOS,
            ' NO_BOOKMARK and BMDELETED, so no single prefix finds them all.
            gsMsg_SegnalibroImpostato = language_strings.Tables(tName).Rows(0).Item("MSG_BOOKMARKSET")
            gsMsg_SegnalibroN = language_strings.Tables(tName).Rows(0).Item("MSG_BOOKMARKN")
            gsMsg_SegnalibroPos = language_strings.Tables(tName).Rows(0).Item("MSG_BOOKMARKPOS")
            gsMsg_NoSegnalibri = language_strings.Tables(tName).Rows(0).Item("MSG_NO_BOOKMARK")
            gsMsg_EliminatoInvio = language_strings.Tables(tName).Rows(0).Item("MSG_BMDELETED")
            gsMsg_CorpoDelMessaggio = language_strings.Tables(tName).Rows(0).Item("MSG_MSGBODY")
            ' This key and MSG_INSERT_SIMBOLSPACE, read into gsMsg_InserisciSimboloSpazio, are two
            ' separate columns that differ only in spelling. Every language table needs both, or
            ' the load stops at whichever is absent.
            gsMsg_InserisciSimbolo = language_strings.Tables(tName).Rows(0).Item("MSG_INSERT_SYMBOLSPACE")
            gsMsg_DownloadInCorso = language_strings.Tables(tName).Rows(0).Item("MSG_DOWNLOAD_IN_PROGRESS_PLS_WAIT_DDD")
            ' The mail-count texts come in three-key groups, one per account. The suffix is 1, 2
            ' or WL on MSG_EMAIL_NMAILS, MSG_EMAIL_NMAILSS and MSG_EMAIL_NOMAILS. Adding an
            ' account means three more columns in every language table.
            gsMsg_ErroreRic = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_DOWNLOAD_ERROR_RECEIVE")
            gsMsg_NuovaMailAcc1 = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_NMAILS1")
            gsMsg_NuoveMailAcc1 = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_NMAILSS1")
            gsMsg_NoMailAcc1 = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_NOMAILS1")

            gsMsg_NuovaMailAcc2 = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_NMAILS2")
            gsMsg_NuoveMailAcc2 = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_NMAILSS2")
            gsMsg_NoMailAcc2 = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_NOMAILS2")
            gsMsg_NuovaMailAccWL = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_NMAILSWL")
            gsMsg_NuoveMailAccWL = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_NMAILSSWL")
            gsMsg_NoMailAccWL = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_NOMAILSWL")
            ' This key differs from MSG_EMAIL_NOMAILS1, 2 and WL only by its ending, NOMAILSS. It
            ' is a fourth, separate column.
            gsMsg_NoMess = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_NOMAILSS")
            gsMsg_DownloadEmail = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_DOWNLOAD")
            gsMsg_SpazioDiSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_OF_SPACE")
            gsMsg_InCorso = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_IN_PROGRESS")
            gsMsg_ErroreDownload = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_DOWNLOAD_ERROR")
            ' Five header labels in sequence: from, to, CC, BCC and date-time. Each key except the
            ' object label ends in SPACE. The object label on the next line but one uses
            ' MSG_EMAIL_OBJ.
            gsMsg_DaSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_FROMSPACE")
            gsMsg_ASPazio = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_TOSPACE")
            gsMsg_CCSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_CCSPACE")
            gsMsg_BCCSPazio = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_BCCSPACE")
            gsMsg_DataEOraSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_DATETIMESPACE")
            gsMsg_OggettoSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_OBJ")
            gsMsg_AllegatoN = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_ATTACHMENT_N")
            gsMsg_InvioInCorsoAtt = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_SENDING_IN_PROGRESS")
            gsMsg_EMailInviata = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_SENT")
            gsMsg_ErroreInvioEmail = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_ERROR_SENDING")
            ' The connection OK and KO texts are read as a pair, and both columns must exist for
            ' the load to continue.
            gsMsg_InternetOK = language_strings.Tables(tName).Rows(0).Item("MSG_INTERNET_CONN_OK")
            gsMsg_InternetKO = language_strings.Tables(tName).Rows(0).Item("MSG_INTERNET_CONN_KO")


            gsMsg_ErroreSalvataggio = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_SAVING")
            gsMsg_NoALlegati = language_strings.Tables(tName).Rows(0).Item("MSG_NO_ATTACHMENTS")
            gsMsg_NumeroSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_NUMBERSPACE")
            gsMsg_AllegatiSalvati = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_ATTACHMETS_SAVED")
            gsMsg_MessaggioOriginale = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_ORIGINAL_MESSAGE")
            gsMsg_InoltraSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_FORW")
            gsMsg_RispostaSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_REPLY")
            gsMsg_InizioMessaggio = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_START_MSG")
            gsMsg_FineMessaggio = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_END_MSG")
            gsMsg_NoAccountDef = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_NO_ACCOUNT_DEFINED")
            gsMsg_SelAccount = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_SEL_ACCOUNT")
            ' The account names use the same 1, 2 and WL suffixes as the mail-count keys above, so
            ' the three groups stay in step across the two blocks.
            gsMsg_Account1 = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_ACCOUNT1")
            gsMsg_Account2 = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_ACCOUNT2")
            gsMsg_AccountWL = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_ACCOUNTWL")
            ' Recipient prompts come in three groups: main, secondary and BCC. Each group has a
            ' destination text and an other-destination text. The secondary and BCC groups also
            ' have an insert prompt. That makes eight keys from here to the other-BCC line.
            gsMsg_DestPrinc = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_MAIN_DEST")
            gsMsg_SelDaRubrica = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_SEL_FROM_CONTACTS")
            gsMsg_AggiungiMan = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_ADD_MANUALLY")
            gsMsg_InserisciEmail = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_INSERT_EMAIL")
            gsMsg_EmailNonValida = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_NOT_VALID")
            gsMsg_AltroDestPrinc = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_OTHER_MAIN_DEST")
            gsMsg_InsDestSec = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_INSERT_SEC_DEST")
            gsMsg_DestSec = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_SEC_DEST")
            gsMsg_AltroDestSec = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_OTHER_SEC_DEST")
            gsMsg_InsDestNasc = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_INSERT_BCC_DEST")
            gsMsg_DestNasc = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_BCC_DEST")
            gsMsg_AltroDestNasc = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_OTHER_BCC_DEST")
            ' The object and attachment prompts close the new-message sequence. The
            ' new-message-cancelled text follows at the end of the email block.
            gsMsg_InsOgg = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_INSERT_OBJ")
            gsMsg_InsAll = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_INSERT_ATT")
            gsMsg_SelAll = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_SELECT_ATT")
            gsMsg_HaiAll = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_YOU_ATTACHED")
            gsMsg_FileAggALtro = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_ATT_FILE_OTHER")
            gsMsg_NuovoMessAnnullato = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_NEW_MSG_CANCELED")
            ' The keys for the email messages end here.
            Log("Language strings msg emails loaded")
            ' From here to the next progress marker the keys cover downloads, files, licence,
            ' personal data, calculator, settings and registration texts. A failure anywhere in
            ' that range is logged after "Language strings msg emails loaded".
            gsMsg_EspeakAvvioDownl = language_strings.Tables(tName).Rows(0).Item("MSG_ESPEAK_START_DOWNL")
            gsMsg_DownlAnnullato = language_strings.Tables(tName).Rows(0).Item("MSG_CANCELED_DOWNL")
            gsMsg_ErroreInst = language_strings.Tables(tName).Rows(0).Item("MSG_INST_ERROR")
            gsMsg_DownlFileN = language_strings.Tables(tName).Rows(0).Item("MSG_DOWNL_FILESPACE")
            gsMsg_PercentoAttendere = language_strings.Tables(tName).Rows(0).Item("MSG_PERCENTWAIT")
            gsMsg_ErroreDownl = language_strings.Tables(tName).Rows(0).Item("MSG_DOWNL_ERROR")
            gsMsg_ErroreScritt = language_strings.Tables(tName).Rows(0).Item("MSG_WRITE_ERROR")
            gsMsg_ErroreLett = language_strings.Tables(tName).Rows(0).Item("MSG_READ_ERROR")

            ' The cancel-download question uses MSG_CANCEL_DOWNL, while the cancelled notice
            ' earlier used MSG_CANCELED_DOWNL. These are two separate columns that differ by three
            ' letters.
            gsMsg_AnnullareDownload = language_strings.Tables(tName).Rows(0).Item("MSG_CANCEL_DOWNL")
            gsMsg_FileNonSalvatoSalvare = language_strings.Tables(tName).Rows(0).Item("MSG_FILE_NOT_SAVED_SAVE")
            gsMsg_FileSel = language_strings.Tables(tName).Rows(0).Item("MSG_FILE_SEL_SAVE")
            gsMsg_ErroreSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_SPACE")
            gsMsg_FileFormatoNonGest = language_strings.Tables(tName).Rows(0).Item("MSG_FILE_NOT_MAN")
            gsMsg_FileNoFileTxtRtf = language_strings.Tables(tName).Rows(0).Item("MSG_FILE_NO_TXT_RTF_FILES")
            gsMsg_FileSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_FILESPACE")
            gsMsg_FileSalvato = language_strings.Tables(tName).Rows(0).Item("MSG_FILESPACESAVED")
            ' File name, save-as and format prompts are read in the order a save dialogue would
            ' ask them, but nothing here enforces that order. Each global is simply set from its
            ' own column.
            gsMsg_FileNomeDoc = language_strings.Tables(tName).Rows(0).Item("MSG_FILENAME")
            gsMsg_FileSalvaCome = language_strings.Tables(tName).Rows(0).Item("MSG_FILESAVEAS")
            gsMsg_FileSelFormato = language_strings.Tables(tName).Rows(0).Item("MSG_FILESELECT_FILE_FORMAT")
            gsMsg_FileEsistenteSovr = language_strings.Tables(tName).Rows(0).Item("MSG_FILEALREADY_EXIST_OVERWR")
            gsMsg_FileNomeNonValido = language_strings.Tables(tName).Rows(0).Item("MSG_FILEERROR_NOTVALID")
            gsMsg_FileNonPuoiCancDocAp = language_strings.Tables(tName).Rows(0).Item("MSG_FILE_NOT_ALLOWED_DEL_FILE_OPEN")
            gsMsg_FileCancellare = language_strings.Tables(tName).Rows(0).Item("MSG_FILE_DELETESPACE")
            gsMsg_FileEliminato = language_strings.Tables(tName).Rows(0).Item("MSG_FILE_DOC_DELETED")
            gsMsg_FileImpossibileEliminare = language_strings.Tables(tName).Rows(0).Item("MSG_FILE_IMPOSSIBLE_DELSPACE")
            ' The licence prompt and the licence text itself are separate keys. Accepted and
            ' not-accepted contract texts follow on the next two lines, not-accepted first.
            gsMsg_LeggiLicenza = language_strings.Tables(tName).Rows(0).Item("MSG_READ_LICENSE")
            gsMsg_Licenza = language_strings.Tables(tName).Rows(0).Item("MSG_LICENSE")
            gsMsg_ContrattoNonAccettato = language_strings.Tables(tName).Rows(0).Item("MSG_CONTRACT_NOT_ACCEPTED")
            gsMsg_ContrattoAccettato = language_strings.Tables(tName).Rows(0).Item("MSG_CONTRACT_ACCEPTED")
            ' Position 0 of both TipoRicerchePagineBianche and TipoRicercaRubrica, so one text
            ' names the first search type in both lists. Rewording it changes both.
            gsMsg_Nome = language_strings.Tables(tName).Rows(0).Item("MSG_NAME")
            ' Position 1 of TipoRicercaRubrica, between the name text and gsMsg_Citta.
            gsMsg_Cognome = language_strings.Tables(tName).Rows(0).Item("MSG_SURNAME")
            gsMsg_ChiudereProgramma = language_strings.Tables(tName).Rows(0).Item("MSG_CLOSE_PROGRAM")
            gsMsg_DatoObbligat = language_strings.Tables(tName).Rows(0).Item("MSG_REQUIRED")
            gsMsg_ErroreFileWav = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_WAVEFILES")
            gsMsg_ErroreSintesi = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_SPEECHSPACE")
            gsMsg_ErroreInizBraille = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_INIT_BRAILLE")
            ' The key MSG_OBVEZADOT has no separator between the name and DOT, while
            ' MSG_OBVEZA_EXPL on the next line has one. Each must match its column exactly.
            gsMsg_ObvezaPunto = language_strings.Tables(tName).Rows(0).Item("MSG_OBVEZADOT")
            gsMsg_ObvezaCosae = language_strings.Tables(tName).Rows(0).Item("MSG_OBVEZA_EXPL")
            gsMsg_PremiInvioPerCont = language_strings.Tables(tName).Rows(0).Item("MSG_HIT_ENTER_TO_CONTINUE")
            gsMsg_SpazioPremiInvioPerTerminare = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_HIT_ENTER_TO_FINISH")
            gsMsg_SelCategoriaPP = language_strings.Tables(tName).Rows(0).Item("MSG_SEL_CATEGORY")
            ' This key, MSG_SEL_ACCOUNT, is a separate column from MSG_EMAIL_SEL_ACCOUNT read
            ' earlier into gsMsg_SelAccount. Both exist, and each global takes its own.
            gsMsg_SelAccountSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SEL_ACCOUNT")
            ' The account 1 and account 2 not-defined texts are read with the account-saved text
            ' between them, so the two similar keys are not adjacent here.
            gsMsg_Account1NonDef = language_strings.Tables(tName).Rows(0).Item("MSG_ACCOUNT1_NOTDEF_CREATE")
            gsMsg_AccountSalvato = language_strings.Tables(tName).Rows(0).Item("MSG_ACCOUNT_SAVED")
            gsMsg_Account2NonDef = language_strings.Tables(tName).Rows(0).Item("MSG_ACCOUNT2_NOTDEF_CREATE")
            gsMsg_EmailSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_EMAILSPACE")
            gsMsg_Creata = language_strings.Tables(tName).Rows(0).Item("MSG_SPACECREATED")
            gsMsg_DatiInseritiNonValidi = language_strings.Tables(tName).Rows(0).Item("MSG_DATA_NOT_VALID")
            gsMsg_EmailWLNonAncoraCreata = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_WL_NOTYET_CREATED")
            gsMsg_AccountWLNonDefPremiInvio = language_strings.Tables(tName).Rows(0).Item("MSG_ACCOUNTWL_NOTDEF_PRESS_ENTER")
            gsMsg_StringaVuota = language_strings.Tables(tName).Rows(0).Item("MSG_EMPTY_STRING")

            gsMsg_NumeroPagina = language_strings.Tables(tName).Rows(0).Item("MSG_PGNUMBER")
            gsMsg_ServeRigaBraille = language_strings.Tables(tName).Rows(0).Item("MSG_BRAILLE_NECESSARY_TO_PLAY")
            ' The calculator texts are result, first term, operator prompt and second term. The
            ' four operation words follow, then division by zero. The operation words here are
            ' separate from the four operator texts that fill Operatori.
            gsMsg_Risultato = language_strings.Tables(tName).Rows(0).Item("MSG_RESULT")
            gsMsg_PrimoTermine = language_strings.Tables(tName).Rows(0).Item("MSG_FIRST_TERM")
            gsMsg_SelOp = language_strings.Tables(tName).Rows(0).Item("MSG_SELOPERATORSPACE")
            gsMsg_SecondoTermine = language_strings.Tables(tName).Rows(0).Item("MSG_SECOND_TERM")
            ' These four operation texts use short keys (MSG_MULT, MSG_DIV, MSG_MINUS, MSG_PLUS).
            ' They are not copied into Operatori, which takes the MSG_OPERATOR_ keys read earlier.
            gsMsg_Moltiplicato = language_strings.Tables(tName).Rows(0).Item("MSG_MULT")
            gsMsg_Diviso = language_strings.Tables(tName).Rows(0).Item("MSG_DIV")
            gsMsg_Meno = language_strings.Tables(tName).Rows(0).Item("MSG_MINUS")
            gsMsg_Piu = language_strings.Tables(tName).Rows(0).Item("MSG_PLUS")
            gsMsg_DivPerZero = language_strings.Tables(tName).Rows(0).Item("MSG_DIVBYZERO")
            ' Two joining phrases used for time readouts, with SPACE on both sides in their keys.
            ' Each is a plain column like any other.
            gsMsg_SonoLe = language_strings.Tables(tName).Rows(0).Item("MSG_SPACEITISSPACE")
            gsMsg_SpazioESpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SPACEANDSPACE")
            gsMsg_InserisciMinuti = language_strings.Tables(tName).Rows(0).Item("MSG_INSERT_MINUTES")
            gsMsg_InserisciSecondi = language_strings.Tables(tName).Rows(0).Item("MSG_INSERT_SECONDS")
            gsMsg_WLVersione = language_strings.Tables(tName).Rows(0).Item("MSG_WL_VERSION")
            ' Speech and braille settings come in matching sets: use, closed, and a selection
            ' prompt. The speech set also has a no-speech-detected text and a download text
            ' between them.
            gsMsg_UsareSintesi = language_strings.Tables(tName).Rows(0).Item("MSG_USE_SPEECH")
            gsMsg_SintesiScaricata = language_strings.Tables(tName).Rows(0).Item("MSG_SPEECH_CLOSED")
            gsMsg_NoSintesi = language_strings.Tables(tName).Rows(0).Item("MSG_NO_SPEECH_DETECTED")
            gsMsg_ScaricareInstEspeak = language_strings.Tables(tName).Rows(0).Item("MSG_DOWNL_AND_INSTALL_ESPEAK")
            gsMsg_UsareBraille = language_strings.Tables(tName).Rows(0).Item("MSG_USE_BRAILLE")
            gsMsg_BrailleScaricato = language_strings.Tables(tName).Rows(0).Item("MSG_BRAILLE_CLOSED")
            gsMsg_SelBraille = language_strings.Tables(tName).Rows(0).Item("MSG_SEL_BRAILLE_DISPL")
            gsMsg_SpazioTrovataSuCom = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_FOUND_ON_COM")
            gsMsg_SpazioTrovataPuntoEscl = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_FOUND")
            gsMsg_CursoreLamp = language_strings.Tables(tName).Rows(0).Item("MSG_DYW_CURSOR_BLINKING")
            ' A question key and two result keys for automatic start: MSG_DYW_WL_AUTOSTART,
            ' MSG_WL_AUTOSTART and MSG_WL_NOT_AUTOSTART. All three must be present.
            gsMsg_AvviareWLAuto = language_strings.Tables(tName).Rows(0).Item("MSG_DYW_WL_AUTOSTART")
            gsMsg_AvvioWLAuto = language_strings.Tables(tName).Rows(0).Item("MSG_WL_AUTOSTART")
            gsMsg_AvvioWLNoAuto = language_strings.Tables(tName).Rows(0).Item("MSG_WL_NOT_AUTOSTART")
            ' The documents folder uses four own texts: folder, change question, as-folder and new
            ' folder. Two shared prompts, select file and set folder, follow. The music set on the
            ' next lines repeats the four-text pattern, and so does the pictures set read near the
            ' end.
            gsMsg_CartDoc = language_strings.Tables(tName).Rows(0).Item("MSG_DOC_FOLDER")
            gsMsg_CambiareCartDoc = language_strings.Tables(tName).Rows(0).Item("MSG_DYW_CHANGE_DOC_FOLD")
            gsMsg_SelFileInCart = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_FILE_DES_FOLD")
            gsMsg_ImpostareCart = language_strings.Tables(tName).Rows(0).Item("MSG_SET_FOLDSPACE")

            gsMsg_ComeCartDoc = language_strings.Tables(tName).Rows(0).Item("MSG_SPACEAS_DOC_FOLD")
            gsMsg_NuovaCartDoc = language_strings.Tables(tName).Rows(0).Item("MSG_NEWDOCFOLDERIS")
            gsMsg_CartMusica = language_strings.Tables(tName).Rows(0).Item("MSG_MUSIC_FOLDER")
            gsMsg_CambiareCartMusica = language_strings.Tables(tName).Rows(0).Item("MSG_DYW_CHANGE_MUSIC_FOLD")
            gsMsg_ComeCartMusica = language_strings.Tables(tName).Rows(0).Item("MSG_SPACEAS_MUSIC_FOLD")
            gsMsg_NuovaCartMusica = language_strings.Tables(tName).Rows(0).Item("MSG_NEWMUSICFOLDERIS")
            ' Speech settings continue with the Windows key question, speech selection and init
            ' error. Each is a separate column despite sitting between folder and volume texts.
            gsMsg_DisabTastoWin = language_strings.Tables(tName).Rows(0).Item("MSG_DISABLE_WIN_KEY")
            gsMsg_SelSintesi = language_strings.Tables(tName).Rows(0).Item("MSG_SEL_SPEECH")
            gsMsg_ErroreInitSintesi = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_INIT_SPEECH")
            ' Volume and speed prompts share the range word gsMsg_SpazioASpazio read next. Each
            ' has its own from-text and error text.
            gsMsg_VolumeDa = language_strings.Tables(tName).Rows(0).Item("MSG_VOL_FROMSPACE")
            gsMsg_SpazioASpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SPACETOSPACE")
            gsMsg_ErroreVolume = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_VOL_SPEECH")
            gsMsg_VelocitaDa = language_strings.Tables(tName).Rows(0).Item("MSG_SPEED_FROMSPACE")
            gsMsg_ErroreVelocita = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_SPEED_SPEECH")
            ' Two echo questions, for characters and for words, use the DYW prefix like the other
            ' yes-or-no questions in this block.
            gsMsg_DireCaratteri = language_strings.Tables(tName).Rows(0).Item("MSG_DYW_ECHO_CHAR")
            gsMsg_DireParole = language_strings.Tables(tName).Rows(0).Item("MSG_DYW_ECHO_WORD")
            gsMsg_InsPwd = language_strings.Tables(tName).Rows(0).Item("MSG_INSERT_PASSWORD")
            ' Each server setting has a prompt key here and a matching SPACE key read a little
            ' further on. For example, MSG_SMTP_SRV here and MSG_SMTP_SRV_SPACE later. Both
            ' columns are needed for each.
            gsMsg_SrvSmtp = language_strings.Tables(tName).Rows(0).Item("MSG_SMTP_SRV")
            gsMsg_SrvSmtpPorta = language_strings.Tables(tName).Rows(0).Item("MSG_SMTP_SRV_PORT")
            gsMsg_SrvSmtpSSL = language_strings.Tables(tName).Rows(0).Item("MSG_USE_SSL_SMTP_SRV")
            gsMsg_SrvPop3 = language_strings.Tables(tName).Rows(0).Item("MSG_POP3_SRV")
            gsMsg_SrvPop3Porta = language_strings.Tables(tName).Rows(0).Item("MSG_POP3_SRV_PORT")
            gsMsg_SrvPop3SSL = language_strings.Tables(tName).Rows(0).Item("MSG_USE_SSL_POP3_SRV")
            gsMsg_NomeCompleto = language_strings.Tables(tName).Rows(0).Item("MSG_COMPLETE_NAME")
            ' Validation texts for port, name, POP3 server, SMTP server and password follow, then
            ' the generic MSG_SPACENOT_VALID. The last is spelled without a separator between
            ' SPACE and NOT.
            gsMsg_PortaServerNonValida = language_strings.Tables(tName).Rows(0).Item("MSG_SRV_PORT_NOT_VALID")
            gsMsg_NomeNonValido = language_strings.Tables(tName).Rows(0).Item("MSG_NAME_NOT_VALID")
            gsMsg_SrvPop3NonValido = language_strings.Tables(tName).Rows(0).Item("MSG_SRV_POP3_NOT_VALID")
            gsMsg_SrvSmtpNonValido = language_strings.Tables(tName).Rows(0).Item("MSG_SRV_SMTP_NOT_VALID")
            gsMsg_PwdNonValida = language_strings.Tables(tName).Rows(0).Item("MSG_PWD_NOT_VALID")
            gsMsg_SpazioNonValida = language_strings.Tables(tName).Rows(0).Item("MSG_SPACENOT_VALID")
            gsMsg_AccountSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_ACCOUNTSPACE")
            gsMsg_UsernameSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_USERNAMESPACE")
            gsMsg_PasswordSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_PASSWORDSPACE")
            gsMsg_SrvSmtpSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SMTP_SRV_SPACE")
            gsMsg_SrvSmtpPortaSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SMTP_SRV_PORT_SPACE")
            ' SSL has two separate texts per server, one for true and one for false. SMTP and POP3
            ' therefore need four SSL columns together.
            gsMsg_SrvSmtpSSLTrueSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SSL_SMTP_TRUE")
            gsMsg_SrvSmtpSSLFalseSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SSL_SMTP_FALSE")
            gsMsg_SrvPop3Spazio = language_strings.Tables(tName).Rows(0).Item("MSG_POP3_SRV_SPACE")
            gsMsg_SrvPop3PortaSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_POP3_SRV_PORT_SPACE")
            gsMsg_SrvPop3SSLTrueSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SSL_POP3_TRUE")
            gsMsg_SrvPop3SSLFalseSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SSL_POP3_FALSE")
            gsMsg_NomeCompletoSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_COMPLETE_NAMESPACE")
            gsMsg_Annullare = language_strings.Tables(tName).Rows(0).Item("MSG_CANCELQUESTION")
            ' Registration fields start here. Birth date, birth city and province, address,
            ' residence city and province, and tax code are each read once as a prompt, and most
            ' of them again later as a SPACE label.
            gsMsg_DataNascitaObbl = language_strings.Tables(tName).Rows(0).Item("MSG_BIRTH_DATE_REQ")
            gsMsg_ComuneNascita = language_strings.Tables(tName).Rows(0).Item("MSG_CITY_BIRTH")
            gsMsg_ProvinciaNascita = language_strings.Tables(tName).Rows(0).Item("MSG_PROV_BIRTH")
            gsMsg_IndResidenza = language_strings.Tables(tName).Rows(0).Item("MSG_ADDRESS_RES")
            ' This key is read again into gsMsg_ComuneResidSpazio. The two globals always receive
            ' the same text, so editing this table entry changes both.
            gsMsg_ComuneResidenza = language_strings.Tables(tName).Rows(0).Item("MSG_CITY_RESSPACE")
            ' The same key is also read into gsMsg_ProvResidSpazio, so both globals always carry
            ' identical text.
            gsMsg_ProvinciaResidenza = language_strings.Tables(tName).Rows(0).Item("MSG_PROV_RESSPACE")
            ' The tax code prompt here pairs with MSG_FISC_CODESPACE read further down for the
            ' summary labels.
            gsMsg_CodFisc = language_strings.Tables(tName).Rows(0).Item("MSG_FISC_CODE")
            gsMsg_SintassiErrata = language_strings.Tables(tName).Rows(0).Item("MSG_SINTAX_ERROR")
            gsMsg_InserisciNomeUtente = language_strings.Tables(tName).Rows(0).Item("MSG_INSERT_USERNAME")
            gsMsg_EmailEsisteGia = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL_ALREADY_EXIST")
            ' Two privacy texts, a specific one and a generic one, are separate columns. The
            ' read-privacy prompt and the reread prompt read a few lines later are also distinct.
            gsMsg_LeggerePrivacy = language_strings.Tables(tName).Rows(0).Item("MSG_READ_PRIVACY")
            gsMsg_Privacy = language_strings.Tables(tName).Rows(0).Item("MSG_PRIVACY")
            gsMsg_Privacy2 = language_strings.Tables(tName).Rows(0).Item("MSG_PRIVACY_GENERIC")

            ' The two acceptance keys, MSG_ACCEPT_ABCD and MSG_ACCEPT_E, are separate columns. The
            ' yes-required text between them is read into its own global.
            gsMsg_AccettareABCD = language_strings.Tables(tName).Rows(0).Item("MSG_ACCEPT_ABCD")
            gsMsg_SiObbligatorio = language_strings.Tables(tName).Rows(0).Item("MSG_YES_REQ")
            gsMsg_RileggerePrivacy = language_strings.Tables(tName).Rows(0).Item("MSG_REREAD_PRIVACY")
            gsMsg_AccettareE = language_strings.Tables(tName).Rows(0).Item("MSG_ACCEPT_E")
            gsMsg_Riepilogo = language_strings.Tables(tName).Rows(0).Item("MSG_RIEPILOG")
            ' The summary labels start here. Each SPACE key mirrors a prompt read earlier. The
            ' residence city and province keys are read here a second time, with the effect the
            ' earlier comment describes.
            gsMsg_NomeSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_NAMESPACE")
            gsMsg_CognomeSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SURNAMESPACE")
            gsMsg_DataNascitaSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_BIRTHDATESPACE")
            gsMsg_ComuneNascitaSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_CITY_BIRTHSPACE")
            gsMsg_ProvNascitaSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_PROV_BIRTHSPACE")
            gsMsg_IndResidSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_ADDRESS_RESSPACE")
            gsMsg_ComuneResidSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_CITY_RESSPACE")
            gsMsg_ProvResidSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_PROV_RESSPACE")
            gsMsg_CodFiscSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_FISC_CODESPACE")
            ' Consent yes and no are separate texts. Confirm, sending, sent and error texts for
            ' the request follow in that order.
            gsMsg_ConsensoCommSi = language_strings.Tables(tName).Rows(0).Item("MSG_CONS_EMAIL_COMM_YES")
            gsMsg_ConsensoCommNo = language_strings.Tables(tName).Rows(0).Item("MSG_CONS_EMAIL_COMM_NO")
            gsMsg_ConfermareRich = language_strings.Tables(tName).Rows(0).Item("MSG_CONFIRM_REQ")
            gsMsg_InvioRichInCorso = language_strings.Tables(tName).Rows(0).Item("MSG_SENDING_REQ")
            gsMsg_RichOk = language_strings.Tables(tName).Rows(0).Item("MSG_REQ_SENT")
            gsMsg_ErroreRich = language_strings.Tables(tName).Rows(0).Item("MSG_REQ_ERR")
            gsMsg_NessunaEmailsDefinita = language_strings.Tables(tName).Rows(0).Item("MSG_NO_EMAILS_DEFINED")
            gsMsg_AccountDefiniti = language_strings.Tables(tName).Rows(0).Item("MSG_DEF_ACCOUNTS")
            ' The media player error and the no-music text close the player messages. The Obveza
            ' download and unzip texts follow, with start, end and cancel variants for each step.
            gsMsg_ErroreMediaPlayer = language_strings.Tables(tName).Rows(0).Item("MSG_MEDIAPL_ERROR")
            gsMsg_NessunBrano = language_strings.Tables(tName).Rows(0).Item("MSG_NO_MUSIC")
            gsMsg_FileObvezaMancanti = language_strings.Tables(tName).Rows(0).Item("MSG_OBVEZA_MISSINGFILES")
            gsMsg_AvvioDownlPinoP = language_strings.Tables(tName).Rows(0).Item("MSG_OBVEZA_STARTDOWNL")
            gsMsg_FineDownlPinoP = language_strings.Tables(tName).Rows(0).Item("MSG_OBVEZA_ENDDOWNL")
            gsMsg_AvvioDecomprPinoP = language_strings.Tables(tName).Rows(0).Item("MSG_OBVEZA_STARTUNZIPDOTS")
            gsMsg_DecomprPinoPAnnullata = language_strings.Tables(tName).Rows(0).Item("MSG_OBVEZA_CANCELED_UNZIP")
            gsMsg_FineDecomprPinoP = language_strings.Tables(tName).Rows(0).Item("MSG_OBVEZA_ENDUNZIP")
            gsMsg_DecomprFileSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_OBVEZA_UNZIPFILESPACE")
            gsMsg_VirgolaSpazioAttendere = language_strings.Tables(tName).Rows(0).Item("MSG_COMMA_SPACE_WAIT_DOTS")
            gsMsg_ErroreDecomprPinoP = language_strings.Tables(tName).Rows(0).Item("MSG_OBVEZA_UNZIP_ERROR")
            gsMsg_AnnullareDecomprPinoP = language_strings.Tables(tName).Rows(0).Item("MSG_OBVEZA_CANCEL_UNZIP")
            ' Number validation uses three pieces: a wrong-number text, a comma-space-max text and
            ' a must-insert-from text. The eight-character alphanumeric rule text follows.
            gsMsg_NumeroErrato = language_strings.Tables(tName).Rows(0).Item("MSG_WRONG_NUMBER_MIN")
            gsMsg_Max = language_strings.Tables(tName).Rows(0).Item("MSG_COMMASPACE_MAX")
            gsMsg_DeviInserireNumeroDa = language_strings.Tables(tName).Rows(0).Item("MSG_WRITE_NUMBER_FROM")
            gsMsg_DeviInserireAlmeno8CarAN = language_strings.Tables(tName).Rows(0).Item("MSG_INSERT_ATLEAST_8_CAR_ALPHANUM")
            gsMsg_InserisciSimboloSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_INSERT_SIMBOLSPACE")
            ' Position 2 of TipoRicerchePagineBianche, after the name and number texts.
            gsMsg_Indirizzo = language_strings.Tables(tName).Rows(0).Item("MSG_ADDRESS")
            gsMsg_Cap = language_strings.Tables(tName).Rows(0).Item("MSG_CAP")
            ' Position 2 of TipoRicercaRubrica, between the surname text and gsMsgTuttiICampi,
            ' which is read near the end of all the lookups.
            gsMsg_Citta = language_strings.Tables(tName).Rows(0).Item("MSG_CITY")
            gsMsg_Provincia = language_strings.Tables(tName).Rows(0).Item("MSG_PROV")
            gsMsg_Telefono = language_strings.Tables(tName).Rows(0).Item("MSG_TEL")
            gsMsg_Cellulare = language_strings.Tables(tName).Rows(0).Item("MSG_MOB")
            ' Two email field labels, suffixes 1 and 2, for contact records. They are separate
            ' from the account names that use the same digits.
            gsMsg_Email1 = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL1")
            gsMsg_Email2 = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL2")
            gsMsg_Note = language_strings.Tables(tName).Rows(0).Item("MSG_NOTE")
            gsMsg_CognomeNonPuoEssereVuoto = language_strings.Tables(tName).Rows(0).Item("MSG_SURNAME_REQ")

            ' Surname-required and name-required are read in that order. The insert error, success
            ' and cancelled texts follow for the add-contact flow.
            gsMsg_NomeNonPuoEssereVuoto = language_strings.Tables(tName).Rows(0).Item("MSG_NAME_REQ")
            gsMsg_ErroreInserimento = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_INSERTING")
            gsMsg_InseritoOk = language_strings.Tables(tName).Rows(0).Item("MSG_INSERT_OK")
            gsMsg_InserimentoAnnullato = language_strings.Tables(tName).Rows(0).Item("MSG_INSERT_CANCELED")
            ' The contact field labels with SPACE suffixes start here and mirror the plain labels
            ' read just above, one for one, from address to note.
            gsMsg_SelezionaNome = language_strings.Tables(tName).Rows(0).Item("MSG_SELNAMESPACE")
            gsMsg_IndirizzoSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_ADDRESSSPACE")
            gsMsg_CapSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_CAPSPACE")
            gsMsg_CittaSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_CITYSPACE")
            gsMsg_ProvinciaSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_PROVSPACE")
            gsMsg_TelefonoSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_TELSPACE")
            gsMsg_CellulareSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_MOBSPACE")
            gsMsg_Email1Spazio = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL1SPACE")
            gsMsg_Email2Spazio = language_strings.Tables(tName).Rows(0).Item("MSG_EMAIL2SPACE")
            gsMsg_NoteSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_NOTESPACE")
            ' Access, edit and delete each have an error text and a success text. The success keys
            ' carry SPACE in their names (MSG_SPACEUPDATE_OK, MSG_SPACEDELETED_OK) and the error
            ' keys do not.
            gsMsg_ErroreConsultazione = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_ACCESSING")
            gsMsg_DatiSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_DATASPACE")
            gsMsg_NessunaEmailPerQuestoNome = language_strings.Tables(tName).Rows(0).Item("MSG_NO_EMAIL_DEFINED_FOR_THIS")
            gsMsg_ErroreModifica = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_EDITING")
            gsMsg_ModificaOk = language_strings.Tables(tName).Rows(0).Item("MSG_SPACEUPDATE_OK")
            gsMsg_ModificaAnnullata = language_strings.Tables(tName).Rows(0).Item("MSG_EDITING_CANCELED")
            ' This key, MSG_NO_DELETE_AUTHOR, is separate from MSG_NO_DELETE_SYSTEM_FOLDER read
            ' much later for the file manager. Each global takes its own.
            gsMsg_NonPuoiEliminarmi = language_strings.Tables(tName).Rows(0).Item("MSG_NO_DELETE_AUTHOR")
            gsMsg_Eliminare = language_strings.Tables(tName).Rows(0).Item("MSG_DELETESPACE")
            gsMsg_ErroreEliminazione = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_DELETING")
            gsMsg_EliminazioneOk = language_strings.Tables(tName).Rows(0).Item("MSG_SPACEDELETED_OK")
            gsMsg_VaAlLivelloSuperiore = language_strings.Tables(tName).Rows(0).Item("MSG_SELECTFOLDER_UP")
            ' MSG_SPACECAPS and MSG_SPACE are two separate columns, even though one key is the
            ' other plus a suffix.
            gsMsg_SpazioMaiuscola = language_strings.Tables(tName).Rows(0).Item("MSG_SPACECAPS")
            gsMsg_Spazio = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE")
            gsMsg_ErroreCreazioneFileAudio = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_CREATING_AUDIO_FILE")
            gsMsg_CreazioneFileAudioOk = language_strings.Tables(tName).Rows(0).Item("MSG_AUDIO_FILE_CREATION_OK")

            ' The spoken punctuation and symbol names run from here to the chars progress marker.
            ' Nothing in this function ties them to actual characters. Elenco_Simboli_speciali at
            ' the end is a fixed list of seven literal characters built separately from these
            ' texts.
            gsMsg_Virgola = language_strings.Tables(tName).Rows(0).Item("MSG_COMMA")
            gsMsg_PuntoEVirgola = language_strings.Tables(tName).Rows(0).Item("MSG_DOTCOMMA")
            gsMsg_Punto = language_strings.Tables(tName).Rows(0).Item("MSG_DOT")
            gsMsg_DuePunti = language_strings.Tables(tName).Rows(0).Item("MSG_DOUBLEDOT")
            gsMsg_Virgolette = language_strings.Tables(tName).Rows(0).Item("MSG_VIRGOLETTE")

            ' Quotes come as a general text plus open and close texts. Brackets follow as open and
            ' close pairs for round, square and curly, six keys in all.
            gsMsg_Apostrofo = language_strings.Tables(tName).Rows(0).Item("MSG_APOSTROPHE")
            gsMsg_AperteVirgolette = language_strings.Tables(tName).Rows(0).Item("MSG_VIRGOLETTE_OPEN")
            gsMsg_ChiuseVirgolette = language_strings.Tables(tName).Rows(0).Item("MSG_VIRGOLETTE_CLOSE")
            gsMsg_PuntoEsclamativo = language_strings.Tables(tName).Rows(0).Item("MSG_EXCLAM_POINT")
            gsMsg_PuntoDiDomanda = language_strings.Tables(tName).Rows(0).Item("MSG_QUESTION_POINT")
            gsMsg_TondaAperta = language_strings.Tables(tName).Rows(0).Item("MSG_TONDA_OPEN")
            gsMsg_TondaChiusa = language_strings.Tables(tName).Rows(0).Item("MSG_TONDA_CLOSE")
            gsMsg_QuadraAperta = language_strings.Tables(tName).Rows(0).Item("MSG_QUADRA_OPEN")
            gsMsg_QuadraChiusa = language_strings.Tables(tName).Rows(0).Item("MSG_QUADRA_CLOSE")
            gsMsg_GraffaAperta = language_strings.Tables(tName).Rows(0).Item("MSG_GRAFFA_OPEN")
            gsMsg_GraffaChiusa = language_strings.Tables(tName).Rows(0).Item("MSG_GRAFFA_CLOSE")
            ' Accented letters are grouped by accent. Grave covers a, e, i, o and u, with one
            ' acute for e. Circumflex and dieresis each cover all five vowels. The c cedilla and n
            ' tilde close the group.
            gsMsg_AGrave = language_strings.Tables(tName).Rows(0).Item("MSG_A_GRAVE")
            gsMsg_EGrave = language_strings.Tables(tName).Rows(0).Item("MSG_E_GRAVE")
            gsMsg_EAcuta = language_strings.Tables(tName).Rows(0).Item("MSG_E_ACUTA")
            gsMsg_IGrave = language_strings.Tables(tName).Rows(0).Item("MSG_I_GRAVE")
            gsMsg_OGrave = language_strings.Tables(tName).Rows(0).Item("MSG_O_GRAVE")
            gsMsg_UGrave = language_strings.Tables(tName).Rows(0).Item("MSG_U_GRAVE")
            gsMsg_ACirconfl = language_strings.Tables(tName).Rows(0).Item("MSG_A_CIRCUM")
            gsMsg_ECirconfl = language_strings.Tables(tName).Rows(0).Item("MSG_E_CIRCUM")
            gsMsg_ICirconfl = language_strings.Tables(tName).Rows(0).Item("MSG_I_CIRCUM")
            gsMsg_OCirconfl = language_strings.Tables(tName).Rows(0).Item("MSG_O_CIRCUM")
            gsMsg_UCirconfl = language_strings.Tables(tName).Rows(0).Item("MSG_U_CIRCUM")
            gsMsg_ADieresi = language_strings.Tables(tName).Rows(0).Item("MSG_A_DIERESIS")
            gsMsg_EDieresi = language_strings.Tables(tName).Rows(0).Item("MSG_E_DIERESIS")
            gsMsg_IDieresi = language_strings.Tables(tName).Rows(0).Item("MSG_I_DIERESIS")
            gsMsg_ODieresi = language_strings.Tables(tName).Rows(0).Item("MSG_O_DIERESIS")
            gsMsg_UDieresi = language_strings.Tables(tName).Rows(0).Item("MSG_U_DIERESIS")
            gsMsg_CCediglia = language_strings.Tables(tName).Rows(0).Item("MSG_C_CED")
            gsMsg_NTilde = language_strings.Tables(tName).Rows(0).Item("MSG_N_TILDE")
            ' Currency and symbol names follow, with the euro last before the progress marker. The
            ' euro name is separate from the literal euro sign in Elenco_Simboli_speciali.
            gsMsg_Lira = language_strings.Tables(tName).Rows(0).Item("MSG_LIRA")
            gsMsg_Dollaro = language_strings.Tables(tName).Rows(0).Item("MSG_DOLLAR")
            gsMsg_Percento = language_strings.Tables(tName).Rows(0).Item("MSG_PERCENT")
            gsMsg_EComm = language_strings.Tables(tName).Rows(0).Item("MSG_E_COMM")
            gsMsg_Barra = language_strings.Tables(tName).Rows(0).Item("MSG_BAR")
            gsMsg_Grado = language_strings.Tables(tName).Rows(0).Item("MSG_GRAD")
            gsMsg_Paragrafo = language_strings.Tables(tName).Rows(0).Item("MSG_PARAGRAPH")
            gsMsg_Chiocciola = language_strings.Tables(tName).Rows(0).Item("MSG_CHIOCCIOLA")
            gsMsg_Cancelletto = language_strings.Tables(tName).Rows(0).Item("MSG_CANCELLETTO")
            gsMsg_Asterisco = language_strings.Tables(tName).Rows(0).Item("MSG_ASTERISC")
            gsMsg_Uguale = language_strings.Tables(tName).Rows(0).Item("MSG_EQUAL")
            gsMsg_Sottolineato = language_strings.Tables(tName).Rows(0).Item("MSG_UNDERSCORE")
            gsMsg_Circonflesso = language_strings.Tables(tName).Rows(0).Item("MSG_CIRCUMFLEX")
            gsMsg_ControBarra = language_strings.Tables(tName).Rows(0).Item("MSG_REVERSEBAR")
            gsMsg_BarraVert = language_strings.Tables(tName).Rows(0).Item("MSG_VERTICALBAR")
            gsMsg_Euro = language_strings.Tables(tName).Rows(0).Item("MSG_EURO")
            ' The keys for the spoken punctuation, letters and symbols end here.
            Log("Language strings msg chars loaded")
            ' Update texts start here: verify, not downloadable, cancelled, found, in progress,
            ' updated, downloading, done and error. All use the MSG_WL_ prefix.
            gsMsg_VerificaAgg = language_strings.Tables(tName).Rows(0).Item("MSG_WL_VERIFY_UPD")
            gsMsg_AggNonScaricabile = language_strings.Tables(tName).Rows(0).Item("MSG_WL_UPD_NOT_DOWNL")
            gsMsg_AggAnnullato = language_strings.Tables(tName).Rows(0).Item("MSG_WL_UPD_CANCELED")
            gsMsg_TrovatoAgg = language_strings.Tables(tName).Rows(0).Item("MSG_WL_FOUND")
            gsMsg_AggInCorso = language_strings.Tables(tName).Rows(0).Item("MSG_WL_UPD_IN_PROGR")
            gsMsg_WLAggiornato = language_strings.Tables(tName).Rows(0).Item("MSG_WL_UPDATED")
            gsMsg_ScaricamInCorso = language_strings.Tables(tName).Rows(0).Item("MSG_WL_DOWNL_IN_PROGR")
            gsMsg_AggOk = language_strings.Tables(tName).Rows(0).Item("MSG_WL_END_DOWNL")
            gsMsg_ErroreAgg = language_strings.Tables(tName).Rows(0).Item("MSG_WL_UPD_ERROR")
            gsMsg_LetturaSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_READSPACEMINUSSPACE")
            gsMsg_RicercaAnnullata = language_strings.Tables(tName).Rows(0).Item("MSG_SEARCH_CANCELED")
            gsMsg_CaricamentoInCorso = language_strings.Tables(tName).Rows(0).Item("MSG_LOADING_IN_PROGRESS")
            gsMsg_ErroreAccessoSito = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_WEBSITE")
            ' The two station prompts use MSG_FS_STATION1 and MSG_FS_STATION2. The interval keys a
            ' few lines on share the same MSG_FS_ prefix.
            gsMsg_StazionePartenza = language_strings.Tables(tName).Rows(0).Item("MSG_FS_STATION1")
            gsMsg_StazioneArrivo = language_strings.Tables(tName).Rows(0).Item("MSG_FS_STATION2")
            gsMsg_ScrivereCitta = language_strings.Tables(tName).Rows(0).Item("MSG_WRITE_CITY")
            gsMsg_SelOrario = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_INTERVAL")
            ' The key prefix does not decide where a text is used. This MENU_ key feeds a message
            ' global, and several MSG_ keys feed menu globals, for example the Skype chat history
            ' entry. Renaming keys to match the global's kind breaks the lookup unless the table
            ' is renamed as well.
            gsMsg_OrarioDeiTreniSpazio = language_strings.Tables(tName).Rows(0).Item("MENU_MENU_ORARIO_TRENISPACE")
            ' The five interval texts fill FasceOrarie at positions 0 to 4 in the order read.
            gsMsg_Intervallo1 = language_strings.Tables(tName).Rows(0).Item("MSG_FS_INTERVAL1")
            gsMsg_Intervallo2 = language_strings.Tables(tName).Rows(0).Item("MSG_FS_INTERVAL2")
            gsMsg_Intervallo3 = language_strings.Tables(tName).Rows(0).Item("MSG_FS_INTERVAL3")
            gsMsg_Intervallo4 = language_strings.Tables(tName).Rows(0).Item("MSG_FS_INTERVAL4")
            gsMsg_Intervallo5 = language_strings.Tables(tName).Rows(0).Item("MSG_FS_INTERVAL5")
            ' Link and heading selection prompts, then three bookmark error texts, one each for
            ' creating, saving and reading.
            gsMsg_SelLink = language_strings.Tables(tName).Rows(0).Item("MSG_SEL_LINK")
            gsMsg_SelIntestazione = language_strings.Tables(tName).Rows(0).Item("MSG_SEL_HEADER")
            gsMsg_ErroreCreazSegnalibri = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_CREATING_BOOKMARK")
            gsMsg_ErroreSalvataggSegnalibri = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_SAVING_BOOKMARK")
            gsMsg_ErroreLetturaSegnalibri = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_READING_BOOKMARK")
            ' Game record texts come as a group: records, level, record, hint, end of level, time,
            ' game over and new record.
            gsMsg_RecordsSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_RECORDSSPACE")
            gsMsg_LivelloSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_LEVELSPACE")
            gsMsg_SpazioRecord = language_strings.Tables(tName).Rows(0).Item("MSG_SPACERECORD")
            gsMsg_SuggTessereBraille = language_strings.Tables(tName).Rows(0).Item("MSG_HINT_TESSERE_BRAILLE")
            gsMsg_FineLivello = language_strings.Tables(tName).Rows(0).Item("MSG_END_LEVEL")
            gsMsg_SpazioTempo = language_strings.Tables(tName).Rows(0).Item("MSG_SPACETIME")
            gsMsg_GameOverTempo = language_strings.Tables(tName).Rows(0).Item("MSG_GAMEOVER")
            gsMsg_NuovoRecordLivello = language_strings.Tables(tName).Rows(0).Item("MSG_NEW_RECORD_LEVELSPACE")
            ' The fifteen animal texts are read in the same order in which they fill the animali
            ' array built at the end.
            gs_AnimaliCane = language_strings.Tables(tName).Rows(0).Item("MSG_DOG")
            gs_AnimaliGatto = language_strings.Tables(tName).Rows(0).Item("MSG_CAT")
            gs_AnimaliCavallo = language_strings.Tables(tName).Rows(0).Item("MSG_HORSE")
            gs_AnimaliGrillo = language_strings.Tables(tName).Rows(0).Item("MSG_GRILLO")
            gs_AnimaliMaiale = language_strings.Tables(tName).Rows(0).Item("MSG_PIG")
            gs_AnimaliMucca = language_strings.Tables(tName).Rows(0).Item("MSG_BOW")
            gs_AnimaliGallo = language_strings.Tables(tName).Rows(0).Item("MSG_CHICK")
            gs_AnimaliCorvo = language_strings.Tables(tName).Rows(0).Item("MSG_CORV")
            gs_AnimaliGabbiano = language_strings.Tables(tName).Rows(0).Item("MSG_GABB")
            gs_AnimaliGufo = language_strings.Tables(tName).Rows(0).Item("MSG_GUF")
            gs_AnimaliLupo = language_strings.Tables(tName).Rows(0).Item("MSG_WOLF")
            gs_AnimaliTigre = language_strings.Tables(tName).Rows(0).Item("MSG_TIGER")
            gs_AnimaliScimpanze = language_strings.Tables(tName).Rows(0).Item("MSG_SCIMP")
            gs_AnimaliAquila = language_strings.Tables(tName).Rows(0).Item("MSG_EAGLE")
            gs_AnimaliDino = language_strings.Tables(tName).Rows(0).Item("MSG_DINO")

            ' Newspaper and weather entries are read together. gsMenu_Corriere is position 3 and
            ' gsMenu_IlMeteo position 6 of Elenco_Menu_Internet. gsMenu_LeggiArticolo and
            ' gsMenu_TornaAllaPrimaPagina are positions 0 and 2 of Elenco_Menu_Internet_Giornale.
            gsMenu_Corriere = language_strings.Tables(tName).Rows(0).Item("MENU_CORRIERE")
            gsMenu_LeggiArticolo = language_strings.Tables(tName).Rows(0).Item("MENU_GIORNALE_LEGGI_ARTICOLO")
            gsMenu_TornaAllaPrimaPagina = language_strings.Tables(tName).Rows(0).Item("MENU_GIORNALE_FIRST_PAGE")
            gsMenu_SelezionaArticolo = language_strings.Tables(tName).Rows(0).Item("MENU_SEL_ARTICOLO")
            gsMenu_IlMeteo = language_strings.Tables(tName).Rows(0).Item("MENU_MENU_ILMETEO")
            gsMenu_IlMeteoCambiaLocalitaItalia = language_strings.Tables(tName).Rows(0).Item("MENU_MENU_ILMETEO_CHANGE_LOC_ITA")
            gsMenu_IlMeteoCambiaLocalitaEstero = language_strings.Tables(tName).Rows(0).Item("MENU_MENU_ILMETEO_CHANGE_LOC_EST")
            gsMsg_InserisciLocalita = language_strings.Tables(tName).Rows(0).Item("MSG_INSERT_PLACE")

            ' Two place choices, read with lower-case gsmenu names. The following time prompts for
            ' hour, minute and seconds are read in that order.
            gsmenu_Italia = language_strings.Tables(tName).Rows(0).Item("MENU_ITALIA")
            gsmenu_Estero = language_strings.Tables(tName).Rows(0).Item("MENU_ABROAD")
            gsMsg_SelOraSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_HOUR")
            gsMsg_SelMinutiSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_MINUTE")
            gsMsg_SelSecondiSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_SECONDS")
            ' Seven day names from MSG_SUN to MSG_SAT and twelve month names from MSG_JAN to
            ' MSG_DEC follow. Nothing here builds them into a list, so their order here affects
            ' nothing else in this function.
            gsMsg_Domenica = language_strings.Tables(tName).Rows(0).Item("MSG_SUN")
            gsMsg_Lunedi = language_strings.Tables(tName).Rows(0).Item("MSG_MON")
            gsMsg_Martedi = language_strings.Tables(tName).Rows(0).Item("MSG_TUE")
            gsMsg_Mercoledi = language_strings.Tables(tName).Rows(0).Item("MSG_WED")
            gsMsg_Giovedi = language_strings.Tables(tName).Rows(0).Item("MSG_THU")
            gsMsg_Venerdi = language_strings.Tables(tName).Rows(0).Item("MSG_FRI")
            gsMsg_Sabato = language_strings.Tables(tName).Rows(0).Item("MSG_SAT")
            gsMsg_Gennaio = language_strings.Tables(tName).Rows(0).Item("MSG_JAN")
            gsMsg_Febbraio = language_strings.Tables(tName).Rows(0).Item("MSG_FEB")
            gsMsg_Marzo = language_strings.Tables(tName).Rows(0).Item("MSG_MAR")
            gsMsg_Aprile = language_strings.Tables(tName).Rows(0).Item("MSG_APR")
            gsMsg_Maggio = language_strings.Tables(tName).Rows(0).Item("MSG_MAY")
            gsMsg_Giugno = language_strings.Tables(tName).Rows(0).Item("MSG_JUN")
            gsMsg_Luglio = language_strings.Tables(tName).Rows(0).Item("MSG_JUL")
            gsMsg_Agosto = language_strings.Tables(tName).Rows(0).Item("MSG_AUG")
            gsMsg_Settembre = language_strings.Tables(tName).Rows(0).Item("MSG_SEP")
            gsMsg_Ottobre = language_strings.Tables(tName).Rows(0).Item("MSG_OCT")
            gsMsg_Novembre = language_strings.Tables(tName).Rows(0).Item("MSG_NOV")
            gsMsg_Dicembre = language_strings.Tables(tName).Rows(0).Item("MSG_DEC")
            ' Weather units and labels: degrees, speed, wind, rainfall, pressure and zero-degree
            ' altitude. Each has its own column.
            gsMsg_Gradi = language_strings.Tables(tName).Rows(0).Item("MSG_DEGREES")
            gsMsg_KmOrari = language_strings.Tables(tName).Rows(0).Item("MSG_KMORARI")
            gsMsg_Vento = language_strings.Tables(tName).Rows(0).Item("MSG_WIND")
            gsMsg_Precipitazioni = language_strings.Tables(tName).Rows(0).Item("MSG_RAINFALL")
            gsMsg_Pressione = language_strings.Tables(tName).Rows(0).Item("MSG_PRESSURE")
            gsMsg_QuotaZeroGradi = language_strings.Tables(tName).Rows(0).Item("MSG_ALTITUDE_ZERO_DEGREES")
            ' Position 8 of Elenco_Menu_Internet. The white pages prompts for who, where and
            ' search type follow, with the results-list text between them.
            gsMenu_PagineBianche = language_strings.Tables(tName).Rows(0).Item("MENU_PAGINE_BIANCHE")
            gsMsg_ScrivereNomeCognomeORagioneSociale = language_strings.Tables(tName).Rows(0).Item("MSG_PB_WRITE_WHO")
            gsMsg_ChiSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_WHO_SPACE")
            gsMsg_DoveSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_WHERE_SPACE")

            ' Position 6 of Elenco_Menu_Internet_YouTube, just before the new-search entry. That
            ' places it in the video menu, not in the white pages menu built near it.
            gsMenu_ElencoRisultati = language_strings.Tables(tName).Rows(0).Item("MENU_RESULT_LIST")
            gsMsg_RicercaPerDuePunti = language_strings.Tables(tName).Rows(0).Item("MSG_SEARCH_FOR_2POINTS")
            ' gsMsg_Numero is the second of the three white-pages search types. The list runs
            ' name, number, then address, at positions 0 to 2.
            gsMsg_Numero = language_strings.Tables(tName).Rows(0).Item("MSG_NUMBER")
            ' The phone and address prompts go with the number and address search types in
            ' TipoRicerchePagineBianche.
            gsMsg_ScrivereNumTelOFax = language_strings.Tables(tName).Rows(0).Item("MSG_PB_WRITE_NUMTEL_FAX")
            gsMsg_ScrivereViaENumeroCivico = language_strings.Tables(tName).Rows(0).Item("MSG_PB_WRITE_ROAD_AND_STREET_NUMBER")
            ' Position 6 of the settings menu in both layouts. The font size prompt on the next
            ' line is its companion text.
            gsmenu_ImpostazioniCarattere = language_strings.Tables(tName).Rows(0).Item("MENU_CHAR")
            gsmsg_SelezionaDimensioneCarattere = language_strings.Tables(tName).Rows(0).Item("MSG_CHAR_SELECT_SIZE")
            ' Position 0 of Elenco_Menu_Editor_Scansione. gsMenu_Scansione on the next line is the
            ' editor menu entry for that submenu, present only when useScanner is set.
            gsMenu_ScansioneERiconoscimento = language_strings.Tables(tName).Rows(0).Item("MENU_SCAN_AND_RECOGNIZE")
            gsMenu_Scansione = language_strings.Tables(tName).Rows(0).Item("MENU_SCAN")
            ' Position 2 of Elenco_Menu_Media. gsMenu_NavigazioneLibera next is position 9 of
            ' Elenco_Menu_Internet.
            gsMenu_YouTube = language_strings.Tables(tName).Rows(0).Item("MENU_YOU_TUBE")
            gsMenu_NavigazioneLibera = language_strings.Tables(tName).Rows(0).Item("MENU_FREE_NAVIGATION")
            gsMenu_RiconoscimentoVocale = language_strings.Tables(tName).Rows(0).Item("MENU_SPEECH_RECOGNITION")
            ' Position 7 of the settings menu in both layouts. The simplified-mode question on the
            ' next line is read under an MSG_ key into a lower-case gsmsg global.
            gsMenu_ImpostazioniModalitaPosta = language_strings.Tables(tName).Rows(0).Item("MENU_MODALITA_POSTA")
            gsmsg_EmailSemplifiedQuestion = language_strings.Tables(tName).Rows(0).Item("MSG_USE_SIMPLIFIED_EMAIL_MODE")
            gsMsg_Maggiore = language_strings.Tables(tName).Rows(0).Item("MSG_MAGGIORE")
            gsMsg_Minore = language_strings.Tables(tName).Rows(0).Item("MSG_MINORE")
            gsMsg_CosaCerchi = language_strings.Tables(tName).Rows(0).Item("MSG_WHAT_DO_YOU_SEARCH")
            ' Skip forward, skip back and play-pause are used only in
            ' Elenco_Menu_Internet_YouTube, at positions 2, 3 and 0.
            gsMenu_MPSkipFW = language_strings.Tables(tName).Rows(0).Item("MENU_MP_FW")
            gsMenu_MPSkipBW = language_strings.Tables(tName).Rows(0).Item("MENU_MP_BW")
            gsMenu_MPPlayPausa = language_strings.Tables(tName).Rows(0).Item("MENU_MP_PLAY_PAUSE")

            gsMsg_FlashPlayerAvvioDownl = language_strings.Tables(tName).Rows(0).Item("MSG_FLASH_PLAYER_START_DOWNLOAD")
            gsMsg_CittaNonPuoEssereVuoto = language_strings.Tables(tName).Rows(0).Item("MSG_CITTA_CANNOT_BE_EMPTY")
            ' Read here, far from the other contacts texts, yet placed at position 2 of
            ' Elenco_Menu_Rubrica.
            gsMenu_RicercaNominativo = language_strings.Tables(tName).Rows(0).Item("MENU_CONTACTS_SEARCH_NAME")

            ' These three names, with the Spanish and French ones read later, fill the language
            ' list in the fixed order Italian, English, Croatian, Spanish, French. Each name is
            ' shown in the language just loaded, not in its own language.
            gsMenuItaliano = language_strings.Tables(tName).Rows(0).Item("MENU_LANGUAGE_ITA")
            gsMenuInglese = language_strings.Tables(tName).Rows(0).Item("MENU_LANGUAGE_ENG")
            gsMenuCroato = language_strings.Tables(tName).Rows(0).Item("MENU_LANGUAGE_HR")
            ' gsMenu_Elimina and gsMenu_Rinomina on the next lines are positions 4 and 5 of
            ' Elenco_Menu_GestioneFile.
            gsMenu_AggiungiFileAllaSelezione = language_strings.Tables(tName).Rows(0).Item("MENU_ADD_FILE_TO_SELECTION")
            gsMenu_Elimina = language_strings.Tables(tName).Rows(0).Item("MENU_DELETE")
            gsMenu_Rinomina = language_strings.Tables(tName).Rows(0).Item("MENU_RENAME")

            ' File operation results come in singular and plural key pairs, with S added for the
            ' plural: MSG_COPIED and MSG_COPIEDS, MSG_CUT and MSG_CUTS, and so on. Each form is a
            ' separate column.
            gsMsg_SpazioSelezionati = language_strings.Tables(tName).Rows(0).Item("MSG_SELECTEDS")
            gsMsg_SpazioCopiato = language_strings.Tables(tName).Rows(0).Item("MSG_COPIED")
            gsMsg_SpazioCopiati = language_strings.Tables(tName).Rows(0).Item("MSG_COPIEDS")
            gsMsg_SpazioTagliato = language_strings.Tables(tName).Rows(0).Item("MSG_CUT")
            gsMsg_SpazioTagliati = language_strings.Tables(tName).Rows(0).Item("MSG_CUTS")
            gsMsg_SpazioIncollato = language_strings.Tables(tName).Rows(0).Item("MSG_PASTED")
            gsMsg_SpazioIncollati = language_strings.Tables(tName).Rows(0).Item("MSG_PASTEDS")
            gsMsg_spazioEliminato = language_strings.Tables(tName).Rows(0).Item("MSG_DELETED")
            gsMsg_spazioEliminati = language_strings.Tables(tName).Rows(0).Item("MSG_DELETEDS")
            ' File, element and elements nouns follow, singular then plural, for building counts
            ' into the result texts above.
            gsMsg_File = language_strings.Tables(tName).Rows(0).Item("MSG_FILE")
            gsMsg_Elemento = language_strings.Tables(tName).Rows(0).Item("MSG_ELEMENT")
            gsMsg_Elementi = language_strings.Tables(tName).Rows(0).Item("MSG_ELEMENTS")
            gsMsg_NessunFileNellaCartella = language_strings.Tables(tName).Rows(0).Item("MSG_NO_FILE_IN_THE_FOLDER")
            gsMsg_SpazioInsufficientePerLaCopiaSuDisco = language_strings.Tables(tName).Rows(0).Item("MSG_NOT_ENOUGH_SPACE_ON_DISK")
            ' Position 8 of the file manager menu, just before gsMenu_Indietro at 9.
            gsMenu_Proprieta = language_strings.Tables(tName).Rows(0).Item("MENU_PROPERTIES")
            ' Position 6 of the main menu and 9 of the manual menu, with the same shift of three
            ' as the other repeated entries before main position 8.
            gsMenu_GestioneFile = language_strings.Tables(tName).Rows(0).Item("MENU_FILE_MANAGER")
            ' Copy messages: destination change, folder label, overwrite-all question, folder
            ' copy, in-progress, single overwrite and file copy. The two overwrite keys differ
            ' only by the _ALL_FILES ending.
            gsMsg_CambiareCartellaDestinazione = language_strings.Tables(tName).Rows(0).Item("MSG_CHANGE_DESTINATION_FOLDER")
            gsMsg_CartellaSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_FOLDER_SPACE")
            gsMsg_SpazioGiaEsistenteSovrascrTuttiFile = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_ALREADY_EXIST_OVERWRITE_ALL_FILES")
            gsMsg_CopiaCartellaSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_COPY_FOLDER_SPACE")
            gsMsg_SpazioInCorsoAttendere = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_IN_PROGRESS_WAIT")
            gsMsg_SpazioGiaEsistenteSovrascrivere = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_ALREADY_EXIST_OVERWRITE")
            gsMsg_CopiaFileSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_COPY_FILE_SPACE")

            ' The two rename selection texts differ only by ONLY in their keys. The already-exists
            ' and renamed-as texts follow.
            gsMsg_SelezionareUnElDaRinom = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_ONE_ELEMENT_TO_RENAME")
            gsMsg_SelezionareUnSoloElDaRinom = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_ONLY_ONE_ELEMENT_TO_RENAME")
            gsMsg_SpazioGiaEsistente = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_ALREADY_EXIST")
            gsMsg_SpazioRinominatoComeSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_RENAMED_AS_SPACE")
            ' Size is reported with a size label and two unit texts, MB and KB, read on separate
            ' lines.
            gsMsg_DimensioneSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SIZE_SPACE")
            gsMsg_SpazioMegaBytes = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_MB")

            gsMsg_SpazioKiloBytes = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_KB")
            ' Position 7 of the file manager menu. The folder name, creation error and creation
            ' success texts follow.
            gsMenu_NuovaCartella = language_strings.Tables(tName).Rows(0).Item("MENU_NEW_FOLDER")
            gsMsg_NomeCartellaNonValido = language_strings.Tables(tName).Rows(0).Item("MSG_NEW_FOLDER_NAME_NOT_VALID")
            gsMsg_ErroreCreazioneCartella = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_CREATING_NEW_FOLDER")
            gsMsg_NuovaCartellaCreata = language_strings.Tables(tName).Rows(0).Item("MSG_NEW_FOLDER_CREATION_OK")
            gsMsg_ElaborazioneInCorsoAttendere = language_strings.Tables(tName).Rows(0).Item("MSG_WORK_IN_PROGRESS_WAIT_PLEASE")
            gsMsg_ErroreDuranteElaborazione = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_DURING_WORK_IN_PROGRESS")
            ' The selected and selecteds question texts on the next two lines are a singular and
            ' plural pair, like the result pairs above.
            gsMsg_NonPuoiEliminareQuestoElemento = language_strings.Tables(tName).Rows(0).Item("MSG_NO_DELETE_SYSTEM_FOLDER")
            gsmsg_spazioSelezionatoDomanda = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_SELECTED_QUESTION")
            gsmsg_spazioSelezionatiDomanda = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_SELECTEDS_QUESTION")


            ' Five Croatian letter names follow. They are read in every language table, so each
            ' table needs all five columns.
            gsMsg_Croatian_C_Caron = language_strings.Tables(tName).Rows(0).Item("MSG_CROATIAN_C_CARON")
            gsMsg_Croatian_C_Acuta = language_strings.Tables(tName).Rows(0).Item("MSG_CROATIAN_C_ACUTE")
            gsMsg_Croatian_D_Strike = language_strings.Tables(tName).Rows(0).Item("MSG_CROATIAN_D_STRIKE")
            gsMsg_Croatian_S_Caron = language_strings.Tables(tName).Rows(0).Item("MSG_CROATIAN_S_CARON")
            gsMsg_Croatian_Z_Caron = language_strings.Tables(tName).Rows(0).Item("MSG_CROATIAN_Z_CARON")
            ' Position 0 of Elenco_Menu_GestioneFile. gsMenu_SeiInCartella on the next line is
            ' read from an MSG_ key despite its gsMenu_ name.
            gsMenu_DoveMiTrovoCartellaCorrente = language_strings.Tables(tName).Rows(0).Item("MENU_WHERE_I_AM_FOLDER")
            gsMenu_SeiInCartella = language_strings.Tables(tName).Rows(0).Item("MSG_YOU_ARE_IN_SPACE")
            ' Position 8 of the settings menu in both layouts. The next two texts come from MENU_
            ' keys but are assigned to message globals.
            gsMenu_ImpostazioniMediaPlayer = language_strings.Tables(tName).Rows(0).Item("MENU_SETTINGS_MP")
            gsmsg_MediaPlayerLimitedListenTime = language_strings.Tables(tName).Rows(0).Item("MENU_SETTINGS_MP_SET_LIMITED_LISTEN_TIME")
            gsMsg_TempoDiAscolto = language_strings.Tables(tName).Rows(0).Item("MENU_SETTINGS_MP_LISTEN_TIME")
            ' Position 1 of Elenco_Menu_Agenda, directly after the today entry.
            gsMenu_TuttiGliAppuntamentiDaOggi = language_strings.Tables(tName).Rows(0).Item("MENU_NEXT_APPOINTMENTS")
            gsMsg_OreSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_HOUR_SPACE")
            ' Welcome and help texts come in pairs. This pair ends in _MAESTRO_PLUS, and a second
            ' pair ending in _MAESTRO_3 is read near the end.
            gsMsg_Benvenuto_Maestro_Plus = language_strings.Tables(tName).Rows(0).Item("MSG_WELCOME_MAESTRO_PLUS")
            gsMsg_Aiuto_Maestro_Plus = language_strings.Tables(tName).Rows(0).Item("MSG_HELP_MAESTRO_PLUS")

            ' Scan and conversion wait texts, then the empty page text, read in sequence.
            gsMsg_AcquisizioneInCorsoAttendere = language_strings.Tables(tName).Rows(0).Item("MSG_SCAN_IN_PROCESS_PLS_WAIT")
            gsMsg_ConversioneInCorsoAttendere = language_strings.Tables(tName).Rows(0).Item("MSG_CONVERSION_IN_PROGRESS_PLS_WAIT")
            gsMsg_PaginaVuota = language_strings.Tables(tName).Rows(0).Item("MSG_EMPTY_PAGE")

            gsMsg_Benvenuto_Winlucy_Reader = language_strings.Tables(tName).Rows(0).Item("MSG_WELCOME_WINLUCY_READER")
            gsMsg_Velocita = language_strings.Tables(tName).Rows(0).Item("MSG_SPEED")
            gsMsg_Volume = language_strings.Tables(tName).Rows(0).Item("MSG_VOLUME")
            ' This global is set in every load, scanner or not. Only the settings array leaves it
            ' out when useScanner is false.
            gsMenu_ImpostazioniScanner = language_strings.Tables(tName).Rows(0).Item("MENU_SETTINGS_SCANNER")
            ' Position 3 of the editor menu with a scanner and 2 without. The mp3 texts that
            ' follow use MENU_ keys but fill message globals.
            gsMenu_CreaMp3 = language_strings.Tables(tName).Rows(0).Item("MENU_CREATE_MP3")
            gsMsg_NomeFileMp3 = language_strings.Tables(tName).Rows(0).Item("MENU_MP3_FILENAME")
            gsMsg_VerrannoCreatiSpazio = language_strings.Tables(tName).Rows(0).Item("MENU_IT_WILL_BE_CREATED_SPACE")
            gsMsg_SpazioFileMp3Continuare = language_strings.Tables(tName).Rows(0).Item("MENU_SPACE_MP3_FILE_CONTINUE")
            gsMsg_CreazioneMp3Spazio = language_strings.Tables(tName).Rows(0).Item("MENU_CREATION_MP3_SPACE")
            gsMsg_CopiareGliMp3SuDiscoRimovSpazio = language_strings.Tables(tName).Rows(0).Item("MENU_COPY_MP3_ON_REMOV_DISK_SPACE")
            gsMsg_ChiavettaNonTrovata = language_strings.Tables(tName).Rows(0).Item("MENU_REMOV_DISK_NOT_FOUND")
            gsMsg_CopiareGliMp3SuDiscoRimovPuntoDiDomanda = language_strings.Tables(tName).Rows(0).Item("MENU_COPY_MP3_ON_REMOV_DISK_QUESTION_POINT")
            gsMsg_VaAiDocumentiWL = language_strings.Tables(tName).Rows(0).Item("MENU_GOTO_WL_DOC")
            gsMsg_VaAllaMusicaWL = language_strings.Tables(tName).Rows(0).Item("MENU_GOTO_WL_MUSIC")
            gsMsg_VaAgliMp3WL = language_strings.Tables(tName).Rows(0).Item("MENU_GOTO_WL_MP3")
            ' Positions 3 and 4 of Elenco_Menu_Editor_Modifica go to this text and the next one,
            ' ahead of the fixed literal at 5.
            gsMenu_TuttoMaiuscolo = language_strings.Tables(tName).Rows(0).Item("MENU_EDIT_MODIFY_ALL_CAPS")
            gsMenu_EliminaSillabazione = language_strings.Tables(tName).Rows(0).Item("MENU_DELETE_HYPENATION")
            ' Position 1 of Elenco_Menu_Internet. The newspaper texts read a little further on use
            ' MSG_ keys and fill unprefixed gs globals.
            gsMenu_IlGazzettino = language_strings.Tables(tName).Rows(0).Item("MENU_IL_GAZZETTINO")
            ' Position 3 of Lingue. The French name, read much later, fills position 4.
            gsMenuSpagnolo = language_strings.Tables(tName).Rows(0).Item("MENU_LANGUAGE_SPANISH")
            ' These globals have no Menu or Msg part in their names, only the gs prefix, unlike
            ' most others. The lookup still uses the MSG_ keys as written.
            gsErroreScansione = language_strings.Tables(tName).Rows(0).Item("MSG_SCAN_ERROR")
            gsSpazioNonInstallato = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_NOT_INSTALLED")
            gsSpazioNonCollegato = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_NOT_CONNECTED")
            gsVerificaGiornaliDisponibiliAttendere = language_strings.Tables(tName).Rows(0).Item("MSG_VERIFY_NEWSPAPER_GAZZETTINO_AVAILABLES")
            gsScaricamentoGiornaleAttendere = language_strings.Tables(tName).Rows(0).Item("MSG_DOWNL_NEWSPAPER_GAZZETTINO_WAIT")
            gsNessunGiornaleDisponibile = language_strings.Tables(tName).Rows(0).Item("MSG_NO_AVAILABLE_NEWSPAPER_GAZZETTINO")
            gsSelezionaGiornale = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_NEWSPAPER")
            gsEstrazioneSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_EXTRACT_SPACE")
            gsErroreEstrazione = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_DATA_UNZIPPING")
            gsSelezionaArea = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_AREA")
            gsElaborazioneDati = language_strings.Tables(tName).Rows(0).Item("MSG_DATA_PROCESSING")
            gsErroreElaborazioneDati = language_strings.Tables(tName).Rows(0).Item("MSG_ERROR_DATA_PROCESSING")
            gsSelezionaSezione = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_SECTION")
            gsSelezionaArticolo = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_ARTICLE")
            gsOggiSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_TODAY_SPACE")
            ' The call menu texts that follow fill Elenco_Menu_Skype from position 0, contacts, to
            ' position 5, exit. That list has no back entry.
            gsMenu_Skype = language_strings.Tables(tName).Rows(0).Item("MENU_SKYPE")
            gsMenu_SkypeContatti = language_strings.Tables(tName).Rows(0).Item("MENU_SKYPE_CONTACTS")
            gsMenu_SkypeRicercaContatto = language_strings.Tables(tName).Rows(0).Item("MENU_SKYPE_SEARCH_CONTACT")
            gsMenu_SkypeStato = language_strings.Tables(tName).Rows(0).Item("MENU_SKYPE_STATUS")
            gsMenu_SkypeTerminaChiamataInCorso = language_strings.Tables(tName).Rows(0).Item("MENU_SKYPE_END_CALL")
            gsMenu_SkypeEsci = language_strings.Tables(tName).Rows(0).Item("MENU_SKYPE_EXIT")
            ' Five status texts follow: absent, do not disturb, not available, offline and online.
            ' Each has its own column.
            gsMsg_SkypeStatoAssente = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_ABSENT")
            gsMsg_SkypeStatoNonDisturbare = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_DONOTDISTURB")
            gsMsg_SkypeStatoNonDisponibile = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_NOTAVAILABLE")
            gsMsg_SkypeStatoNonInLinea = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_OFFLINE")
            gsMsg_SkypeStatoInLinea = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_ONLINE")
            ' Three contact command texts follow: call, send message and contact details. The
            ' delete command is read separately, further down.
            gsMsg_SkypeComandoUtenteChiama = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_CALL")
            gsMsg_SkypeComandoUtenteInviaMessaggio = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_SENDMESSAGE")
            gsMsg_SkypeComandoUtenteConsultaProfilo = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_CONTACT_DETAILS")
            gsMsg_SkypeVuoleAmiciziaConfermare = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_REQUIRE_FRIENDSHIP")
            gsMsg_SkypeHaiRifiutatoAmiciziaCon = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_REFUSE_FRIEND")
            gsMsg_SkypeHaiAccettatoAmiciziaCon = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_ACCEPT_FRIEND")
            ' Message and call flow texts follow: message from, reply, sent to, error, empty not
            ' allowed, call from, reply-to prompt and call ended.
            gsMsg_SkypeMessaggioDa = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_MESSAGE_FROM")
            gsMsg_SkypeScriviRisposta = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_WRITE_REPLY")
            gsMsg_SkypeMessaggioInviatoA = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_SENT_TO")
            gsMsg_SkypeErroreInvioMessaggioA = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_ERROR_SENDING_TO")
            gsMsg_SkypeMEssaggioNonPuoEssereVuoto = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_MSG_EMPY_NOT_ALLOWED")
            gsMsg_SkypeSpazioEACCSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_SPACE_IS_SPACE")
            gsMsg_SkypeChiamataDa = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_CALL_FROM")
            gsMsg_SkypePuntoSpazioRispondere = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_REPLY_TO")
            gsMsg_SkypeChiamataTerminataCon = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_END_CALL")
            gsMsg_SkypeSpazioRifiutata = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_SPACE_REFUSED")
            gsMsg_SkypeVuoiChiamare = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_DO_YOU_WANT_TO_CALL")
            gsMsg_SkypeInChiamata = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_CALLING")
            gsMsg_SkypeScriviMessaggio = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_WRITE_MSG")
            gsMsg_SkypeVuoiChiedereAmiciziaASpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_REQUIRE_FRIENDSHIP_TO")
            gsMsg_SkypeRichiestaAmiciziaASpazio = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_FRIENDSHIP_REQUIRED_TO")
            gsMsg_SkypeEGiaNeiTuoiContatti = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_ALREADY_IN_YOUR_CONTACTS")

            gsMsg_SkypeIlTuoStatoE = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_YOUR_STATUS_IS")
            gsMsg_SkypePuntoSpazioCambiare = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_POINT_SPACE_CHANGE")
            gsMsg_SkypeAvvioDiSkypeAttendere = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_STARTING_SKYPE_WAIT")
            gsMsg_SkypeErroreAvvioSkype = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_ERROR_STARTING_SKYPE")
            gsMsg_SkypeAvviato = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_STARTED")
            gsMsg_SkypeNessunContattoTrovato = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_NO_CONTACTS_FOUND")
            gsMsg_SkypeChiamataTerminata = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_CALL_ENDED")
            gsMsg_SkypeNessunaChiamataInCorso = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_NO_CURRENT_CALLS")
            ' Position 4 of Elenco_Menu_Skype, read from an MSG_ key spelled with HYSTORY. The
            ' column name must match that spelling.
            gsMenu_SkypeStoricoChat = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_CHAT_HYSTORY")
            ' Five buddy status texts and five message status texts follow, each read under its
            ' own key ending such as _PENDING_AUTH or _RECEIVED.
            gsMsg_Skype_Buddy_Status_DeletedFriend = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_BUDDY_DELETED_FRIEND")
            gsMsg_Skype_Buddy_Status_Friend = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_BUDDY_FRIEND")
            gsMsg_Skype_Buddy_Status_NeverBeenFriend = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_BUDDY_NEVER_BEEN_FRIEND")
            gsMsg_Skype_Buddy_Status_PendingAuthorization = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_BUDDY_PENDING_AUTH")
            gsMsg_Skype_Buddy_Status_Unknown = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_BUDDY_UNKNOWN")
            gsMsg_Skype_Message_Status_Unknown = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_MESSAGE_UNKNOWN")
            gsMsg_Skype_Message_Status_Sending = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_MESSAGE_SENDING")
            gsMsg_Skype_Message_Status_Sent = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_MESSAGE_SENT")
            gsMsg_Skype_Message_Status_Received = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_MESSAGE_RECEIVED")
            gsMsg_Skype_Message_Status_Read = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_MESSAGE_READ")
            gsMsg_SkypeComandoUtenteElimina = language_strings.Tables(tName).Rows(0).Item("MSG_SKYPE_DELETE_CONTACT")
            ' Twenty-two command names follow, all with the MSG_MAESTROCMD_ prefix, from copy text
            ' to not-recognized. A twenty-third, the turn-off command, is read much later.
            gsMsg_MaestroCmd_CopiaTesto = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_COPY_TEXT")
            gsMsg_MaestroCmd_CopiaTabella = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_COPY_TABLE")
            gsMsg_MaestroCmd_LeggiTesto = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_READ_TEXT")
            gsMsg_MaestroCmd_PiuAlto = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_VOL_UP")
            gsMsg_MaestroCmd_PiuBasso = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_VOL_DN")
            gsMsg_MaestroCmd_PiuLento = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_SPEED_DN")
            gsMsg_MaestroCmd_PiuVeloce = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_SPEED_UP")
            gsMsg_MaestroCmd_LeggiAvanti = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_READ_FWD")
            gsMsg_MaestroCmd_LeggiIndietro = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_READ_BWD")
            gsMsg_MaestroCmd_AvantiDiUnaPagina = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_PAG_DN")
            gsMsg_MaestroCmd_IndietroDiUnaPagina = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_PAG_UP")
            gsMsg_MaestroCmd_VelocitaMassima = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_SPEED_MAX")
            gsMsg_MaestroCmd_VelocitaMinima = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_SPEED_MIN")
            gsMsg_MaestroCmd_VelocitaNormale = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_SPEED_NORMAL")
            gsMsg_MaestroCmd_VolumeMinimo = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_VOL_MIN")
            gsMsg_MaestroCmd_VolumeMedio = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_VOL_NORMAL")
            gsMsg_MaestroCmd_VolumeMassimo = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_VOL_MAX")
            gsMsg_MaestroCmd_InizioDocumento = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_START_DOC")
            gsMsg_MaestroCmd_FineDocumento = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_END_DOC")
            gsMsg_MaestroCmd_ComandoAiuto = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_HELP")
            gsMsg_MaestroCmd_DireComando = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_SAYCOMMAND")
            gsMsg_MaestroCmd_NonRiconosciuto = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_NOT_RECOGNIZED")
            ' Account questions come first. The braille display, web address and server response
            ' texts follow, then favourites and the form-state words.
            gsMsg_HaiGiaUnAccountWinLucy = language_strings.Tables(tName).Rows(0).Item("MSG_DO_YOU_ALREADY_HAVE_A_WL_ACCOUNT")
            gsMsg_CreareNuovoAccountWinLucy = language_strings.Tables(tName).Rows(0).Item("MSG_CREATE_NEW_WL_ACCOUNT_QUESTION")
            gsmsg_NessunaRigaBrailleTrovataInvio = language_strings.Tables(tName).Rows(0).Item("MSG_NO_BRAILLE_DISPLAYS_FOUND_PRESS_ENTER")
            gsmsg_DisabilitareRicercaAutomaticaBrailleAllAvvio = language_strings.Tables(tName).Rows(0).Item("MSG_DISABLE_BRAILLE_SEARCH_AT_WL_STARTUP")
            gsmsg_SelezionaPuntiBraille = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_BRAILLE_DOTS")
            gsmsg_IndirizzoInternet = language_strings.Tables(tName).Rows(0).Item("MSG_WEB_ADDRESS")
            gsmsg_NessunaRispostaDalServerDopo = language_strings.Tables(tName).Rows(0).Item("MSG_NO_SERVER_RESPONSE_AFTER_SPACE")
            gsmsg_DownloadFileNonConsentito = language_strings.Tables(tName).Rows(0).Item("MSG_DOWNLOAD_FILE_NOT_ALLOWED")
            gsmsg_RispostaDelServer = language_strings.Tables(tName).Rows(0).Item("MSG_SERVER_RESPONSE")
            gsmsg_AggiuntoAiPreferiti = language_strings.Tables(tName).Rows(0).Item("MSG_ADDED_TO_FAVORITES")
            gsmsg_GiaNeiPreferiti = language_strings.Tables(tName).Rows(0).Item("MSG_ALREADY_IN_FAVORITES")
            gsmsg_SelezionaCampo = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_FORM")
            gsmsg_NessunLinkTrovato = language_strings.Tables(tName).Rows(0).Item("MSG_NO_LINK_FOUND")
            gsmsg_NessunCampoTrovato = language_strings.Tables(tName).Rows(0).Item("MSG_NO_FORM_FOUND")
            ' Four state words follow: active, not active, disabled and read only.
            gsmsg_Attivo = language_strings.Tables(tName).Rows(0).Item("MSG_ACTIVE")
            gsmsg_NonAttivo = language_strings.Tables(tName).Rows(0).Item("MSG_NOT_ACTIVE")
            gsmsg_Disabilitato = language_strings.Tables(tName).Rows(0).Item("MSG_DISABLED")
            gsmsg_SolaLettura = language_strings.Tables(tName).Rows(0).Item("MSG_READONLY")

            ' Position 1 of Elenco_Menu_Giochi, after the braille tiles entry.
            gsMenu_GamesBriscola = language_strings.Tables(tName).Rows(0).Item("MENU_GAMES_BRISCOLA")
            ' Card game texts follow, from the opening question to the retry text. Each has its
            ' own MSG_GAMES_ key.
            gsmsg_CosaGiochi = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_WHAT_DO_YOU_PLAY")
            gsmsg_Computergioca = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_COMPUTER_PLAY")
            gsmsg_VuoiUscireDallaBriscola = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_EXIT_FROM_BRISCOLA")
            gsmsg_ComputerVince = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_COMPUTER_WIN")
            gsmsg_Hai = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_YOU_HAVE")
            gsmsg_Punti = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_PUNTI")
            gsmsg_VinciCon = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_YOU_WIN_WITH")
            gsmsg_su = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_OVER")
            gsmsg_ePerdePunto = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_AND_LOSE")
            gsmsg_eVincePunto = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_AND_WIN")
            gsmsg_FinePartitaHaiVintoCon = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_END_GAME_YOU_WIN_WITH")
            gsmsg_FinePartitaPareggioBravo = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_END_GAME_SAME_POINTS")
            gsmsg_FinePartitaSpiacenteHaVintoIlPcCon = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_END_GAME_PC_WIN")
            gsmsg_VuoiGiocareAncora = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_DO_YOU_WANT_TO_PLAY_AGAIN")
            gsmsg_Bravissimo = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_VERY_GOOD")
            gsmsg_Riprova = language_strings.Tables(tName).Rows(0).Item("MSG_GAMES_RETRY")
            ' Picture folder texts follow the same pattern as the documents and music sets read
            ' earlier.
            gsMsg_NessunaImmagineInCartella = language_strings.Tables(tName).Rows(0).Item("MSG_NO_IMAGES")
            ' This message global is placed at position 6 of Elenco_Menu_FunzionidiServizio, so a
            ' menu entry depends on an MSG_ key here.
            gsMsg_Immagini = language_strings.Tables(tName).Rows(0).Item("MSG_IMAGES")
            gsMsg_CartImmagini = language_strings.Tables(tName).Rows(0).Item("MSG_PICTURES_FOLDER")
            gsMsg_CambiareCartImmagini = language_strings.Tables(tName).Rows(0).Item("MSG_DYW_CHANGE_PICTURES_FOLD")
            gsMsg_ComeCartImmagini = language_strings.Tables(tName).Rows(0).Item("MSG_SPACEAS_PICTURES_FOLD")
            gsMsg_NuovaCartImmagini = language_strings.Tables(tName).Rows(0).Item("MSG_NEWPICTURESFOLDERIS")
            ' Not read, attachment and attachments. The last two are a singular and plural pair.
            gsMsg_NonLetto = language_strings.Tables(tName).Rows(0).Item("MSG_NOT_READ")
            gsMsg_Allegato = language_strings.Tables(tName).Rows(0).Item("MSG_ATTACHMENT")
            gsMsg_Allegati = language_strings.Tables(tName).Rows(0).Item("MSG_ATTACHMENTS")
            ' Ten card rank texts follow, then four suit texts. The jack and horse keys lack the
            ' CARD_ part (MSG_JACK_OF, MSG_HORSE_OF) and must match their columns as written.
            gsMsg_CartaDueDi = language_strings.Tables(tName).Rows(0).Item("MSG_CARD_2_OF")
            gsMsg_CartaTreDi = language_strings.Tables(tName).Rows(0).Item("MSG_CARD_3_OF")
            gsMsg_CartaQuattroDi = language_strings.Tables(tName).Rows(0).Item("MSG_CARD_4_OF")
            gsMsg_CartaCinqueDi = language_strings.Tables(tName).Rows(0).Item("MSG_CARD_5_OF")
            gsMsg_CartaSeiDi = language_strings.Tables(tName).Rows(0).Item("MSG_CARD_6_OF")
            gsMsg_CartaSetteDi = language_strings.Tables(tName).Rows(0).Item("MSG_CARD_7_OF")
            gsMsg_CartaFanteDi = language_strings.Tables(tName).Rows(0).Item("MSG_JACK_OF")
            gsMsg_CartaCavalloDi = language_strings.Tables(tName).Rows(0).Item("MSG_HORSE_OF")
            gsMsg_CartaReDi = language_strings.Tables(tName).Rows(0).Item("MSG_CARD_KING_OF")
            gsMsg_CartaAssoDi = language_strings.Tables(tName).Rows(0).Item("MSG_CARD_ACE_OF")
            gsMsg_SemeBastoni = language_strings.Tables(tName).Rows(0).Item("MSG_CARD_SEED_WANDS")
            gsMsg_SemeCoppe = language_strings.Tables(tName).Rows(0).Item("MSG_CARD_SEED_CUPS")
            gsMsg_SemeDenari = language_strings.Tables(tName).Rows(0).Item("MSG_CARD_SEED_COINS")
            gsMsg_SemeSpade = language_strings.Tables(tName).Rows(0).Item("MSG_CARD_SEED_SWORDS")
            ' Position 1 of Elenco_Menu_Editor_Scansione, although it is read here, long after the
            ' entry at position 0.
            gsMenu_ScansioneERiconoscimentoTabella = language_strings.Tables(tName).Rows(0).Item("MENU_SCAN_AND_RECOGNIZE_TABLE")
            ' A menu global read from an MSG_ key, another case where the key prefix does not
            ' follow the global's kind.
            gsMenu_Ultime2CarteMazzo = language_strings.Tables(tName).Rows(0).Item("MSG_LAST_2_CARDS")
            gsMsg_AvviaLetturaAutomaticoDopoScansione = language_strings.Tables(tName).Rows(0).Item("MSG_START_AUTO_READ_AFTER_SCAN")
            gsMsg_SelezionaScanner = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_SCANNER")
            gsMsg_SelezionaEmail = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_EMAIL_TO")
            gsMsg_MaestroCmd_ComandoSpegniMaestro = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTROCMD_TURN_OFF")
            gsMsg_MaestroNessunTestoDaLeggere = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTRO_NO_TEXT_TO_READ")
            gsMsg_MaestroAttendere = language_strings.Tables(tName).Rows(0).Item("MSG_MAESTRO_WAIT")
            ' Position 4 of the editor menu with a scanner, 3 without, and position 3 of
            ' Elenco_Menu_VisualizzaTesto.
            gsMenu_StampaInNero = language_strings.Tables(tName).Rows(0).Item("MENU_BLACK_PRINT")
            gsMsg_StampaInNeroTestoInviatoAllaStampante = language_strings.Tables(tName).Rows(0).Item("MSG_BLACK_PRINT_TEXT_SENT")
            gsMsg_StampaInNeroErroreInvioTestoAllaStampante = language_strings.Tables(tName).Rows(0).Item("MSG_BLACK_PRINT_ERROR_SENDING_TEXT")
            gsMsg_StampaInNeroSelezionaStampante = language_strings.Tables(tName).Rows(0).Item("MSG_SELECT_PRINTER")
            ' Position 2 of Elenco_Menu_Cultura. The next three texts fill Elenco_Menu_Audiolibri
            ' at 0 to 2, a list with no back entry.
            gsMenu_AudioLibri = language_strings.Tables(tName).Rows(0).Item("MENU_DAISY_BOOK")
            gsMenu_AudioLibriLettoreAudiolibri = language_strings.Tables(tName).Rows(0).Item("MENU_DAISY_BOOK_READER")
            gsMenu_AudioLibriLibroParlatoFeltre = language_strings.Tables(tName).Rows(0).Item("MENU_DAISY_BOOK_FELTRE")
            gsMenu_AudioLibriLibroParlatoUic = language_strings.Tables(tName).Rows(0).Item("MENU_DAISY_BOOK_UIC")
            ' Audio book messages follow. Two of them, the SMIL error and end-of-book texts, are
            ' read from MENU_ keys into message globals.
            gsMsg_VuoiContinuareALeggere = language_strings.Tables(tName).Rows(0).Item("MSG_DAISY_BOOK_DYW_CONTINUE")

            gsMsg_SelezionaLibro = language_strings.Tables(tName).Rows(0).Item("MSG_DAISY_BOOK_SELECT_BOOK")
            gsMsg_SelezionaCapitolo = language_strings.Tables(tName).Rows(0).Item("MSG_DAISY_BOOK_SELECT_CHAPTER")

            gsMsg_ErroreFileSMIL = language_strings.Tables(tName).Rows(0).Item("MENU_DAISY_BOOK_ERROR_SMIL_FILES")
            gsMsg_FineDelLibro = language_strings.Tables(tName).Rows(0).Item("MENU_DAISY_BOOK_THIS_IS_THE_END_MY_ONLY_FRIEND")
            gsMsg_NessunAudiolibroNellaCartellaAudiolibri = language_strings.Tables(tName).Rows(0).Item("MSG_NO_DAISY_BOOKS")
            gsMsg_ErroreLetturaFileMp3Audiolibro = language_strings.Tables(tName).Rows(0).Item("MSG_DAISY_ERROR_READING_MP3_FILES")
            ' Position 7 of Elenco_Menu_Agenda, and position 10 of the settings menu with a
            ' scanner or 9 without.
            gsMenu_Almanacco = language_strings.Tables(tName).Rows(0).Item("MENU_ALMANAC")
            gsMsg_VuoiAlmanaccoAllAvviodiWinLucy = language_strings.Tables(tName).Rows(0).Item("MSG_DYW_ALMANAC_AT_WL_STARTUP")
            gsMsg_AvviaLetturaAutomaticaAlmanacco = language_strings.Tables(tName).Rows(0).Item("MSG_DYW_AUTO_READ_ALMANAC")
            ' Positions 8 and 9 of Elenco_Menu_FunzionidiServizio go to this text and the next,
            ' after the presentations entry at 7.
            gsMenu_IscrivitiAlGruppoSuWinLucy = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_SUBSCRIBE_WL_GROUP")
            gsMenu_DisiscrivitiDalGruppoSuWinLucy = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_UNSUBSCRIBE_WL_GROUP")
            ' Position 3 of the new-message menu, between save-to-drafts and edit.
            gsMenu_Inserisciallegato = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_INSERT_ATTACHMENT")
            ' Position 5 of the editor menu with a scanner, 4 without, and position 11 of the
            ' settings menu with a scanner, 10 without.
            gsMenu_StampaInBraille = language_strings.Tables(tName).Rows(0).Item("MENU_BRAILLE_PRINT")
            ' Braille print settings follow: characters per row, rows per page, sheet width, sheet
            ' length, and the type and name prompts.
            gsMsg_NumeroCaratteriPerRiga = language_strings.Tables(tName).Rows(0).Item("MSG_BRAILLE_PRINT_CHARS_PER_ROW")

            gsMsg_NumeroRighePerPagina = language_strings.Tables(tName).Rows(0).Item("MSG_BRAILLE_PRINT_ROWS_PER_PAGE")
            gsMsg_NumeroPolliciLarghezzaFoglio = language_strings.Tables(tName).Rows(0).Item("MSG_BRAILLE_PRINT_SHEET_WIDTH")
            gsMsg_NumeroPolliciLunghezzaFoglio = language_strings.Tables(tName).Rows(0).Item("MSG_BRAILLE_PRINT_SHEET_LENGTH")
            gsMsg_SelezionaTipoStampanteBraille = language_strings.Tables(tName).Rows(0).Item("MSG_BRAILLE_PRINT_SELECT_TYPE_BRAILLE_PNT")
            gsMsg_SelezionaNomeStampanteBraille = language_strings.Tables(tName).Rows(0).Item("MSG_BRAILLE_PRINT_SELECT_NAME_BRAILLE_PNT")
            gsMsg_VuoiIScrivertiAlGruppoWL = language_strings.Tables(tName).Rows(0).Item("MSG_DYW_SUBSCRIBE_WL_GROUP")
            gsMsg_RispMsgVuotoEmailIscrizioneGruppoWL = language_strings.Tables(tName).Rows(0).Item("MSG_REPLAY_WITH_AN_EMPTY_MSG_TO_THE_EMAIL")
            gsMenu_IscrivitiAllaNewsLetterSuWinLucy = language_strings.Tables(tName).Rows(0).Item("MENU_SUBSCRIBE_TO_WL_NEWSLETTER")
            gsMsg_VuoiIScrivertiAllaNewsLetterSuWL = language_strings.Tables(tName).Rows(0).Item("MSG_DYW_SUBSCRIBE_WL_NEWSLETTER")
            gsMsg_VuoiINumeridiPagina = language_strings.Tables(tName).Rows(0).Item("MSG_DYW_PAGE_NUMBER")
            ' Position 4 of Lingue, the last entry of that list.
            gsMenuFrancese = language_strings.Tables(tName).Rows(0).Item("MENU_LANGUAGE_FRENCH")
            ' Position 3 of Elenco_Menu_Cultura. The text read two lines on is the single entry of
            ' Elenco_Menu_LibriDiTesto.
            gsMenu_LibriDiTesto = language_strings.Tables(tName).Rows(0).Item("MENU_TEXT_BOOKS")

            gsMenuTelebook = language_strings.Tables(tName).Rows(0).Item("MENU_TELEBOOK")
            gsMsg_VerrannoStampateSpazio = language_strings.Tables(tName).Rows(0).Item("MSG_IT_WILL_BE_PRINTED_SPACE")
            gsMsg_SpazioPagineInBrailleContinuare = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_BRAILLE_PAGES_DYW_TO_CONTINUE")
            gsMenuAlbanese = language_strings.Tables(tName).Rows(0).Item("MENU_LANGUAGE_ALBANIAN")
            ' Position 7 of the received message menu, between reply-to-sender and forward.
            gsMenu_EmailMsgRispondiATutti = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_MSG_REPLY_TO_ALL")
            gsMsg_AnnullareIscrizioneAlGruppoWL = language_strings.Tables(tName).Rows(0).Item("MSG_DYW_UNSUBSCRIBE_WL_GROUP")
            ' This text is the fourth and last search type for contacts, after name, surname and
            ' city.
            gsMsgTuttiICampi = language_strings.Tables(tName).Rows(0).Item("MENU_ALL_FIELDS")
            ' This key and the one at DYW_WL_FULL_SCREEN_TOP_MOST have neither the MSG_ nor the
            ' MENU_ prefix. They must stay that way to match their columns.
            gsMsgSelezionaDestinatario = language_strings.Tables(tName).Rows(0).Item("RECIPIENTS")

            ' Position 12 of the settings menu with a scanner, 11 without, just before
            ' gsMenu_Indietro.
            gsMenu_AltreImpostazioni = language_strings.Tables(tName).Rows(0).Item("MENU_OTHER_SETTINGS")
            gsMsg_VuoiWinLucyTuttoSchermoPrimoPiano = language_strings.Tables(tName).Rows(0).Item("DYW_WL_FULL_SCREEN_TOP_MOST")
            ' Position 1 of Elenco_Menu_Media. The five search texts that follow come from MSG_
            ' keys but fill menu globals.
            gsMenu_WebRadio = language_strings.Tables(tName).Rows(0).Item("MENU_WEBRADIO")
            gsMenu_RicercaPerGenere = language_strings.Tables(tName).Rows(0).Item("MSG_SEARCH_BY_GENRE")
            gsMenu_RicercaPerCanzoneInOnda = language_strings.Tables(tName).Rows(0).Item("MSG_SEARCH_BY_NOW_PLAYING")
            gsMenu_RicercaGenerica = language_strings.Tables(tName).Rows(0).Item("MSG_GENERIC_SEARCH")
            gsMenu_RicercaTop500Radio = language_strings.Tables(tName).Rows(0).Item("MSG_TOP_500_RADIO")
            gsMenu_RicercaUnaRadioACaso = language_strings.Tables(tName).Rows(0).Item("MSG_RANDOM_RADIO")
            ' Four found texts differ only by their last letter: O, I, A and E. Each is its own
            ' column.
            gsMsg_spazioTrovato = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_FOUND_O")
            gsMsg_spazioTrovati = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_FOUND_I")
            gsMsg_spazioTrovata = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_FOUND_A")
            gsMsg_spazioTrovate = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_FOUND_E")

            gsMsg_spazioTrovate = language_strings.Tables(tName).Rows(0).Item("MSG_SPACE_FOUND_E")

            ' Radio search and download texts follow, ending with the no-radio-found text.
            gsMsg_InserisciCanzone = language_strings.Tables(tName).Rows(0).Item("MSG_INSERT_SONG_OR_ARTIST")
            gsMsg_DownloadFileInCorso = language_strings.Tables(tName).Rows(0).Item("MSG_DOWNLOAD_IN_PROGRESS")
            gsMsg_RicercaGeneriInCorso = language_strings.Tables(tName).Rows(0).Item("MSG_DOWNLOAD_GENRE_IN_PROGRESS")
            gsMsg_RicercaRadioInCorso = language_strings.Tables(tName).Rows(0).Item("MSG_SEARCH_RADIO_IN_PROGRESS")
            gsMsg_AvvioDownloadPregoAttendere = language_strings.Tables(tName).Rows(0).Item("MSG_STARTING_DOWNLOAD_PLEASE_WAIT")
            gsMsg_ScaricamentoPlaylistInCorso = language_strings.Tables(tName).Rows(0).Item("MSG_PLAYLIST_DOWNLOAD_IN_PROGRESS")
            gsMsg_NessunaRadioTrovataPremiInvio = language_strings.Tables(tName).Rows(0).Item("MSG_NO_RADIO_FOUND_PRESS_ENTER")
            gsMenu_OfferteProdottiGarrovel = language_strings.Tables(tName).Rows(0).Item("MENU_GARROVEL_OFFERS")
            gsMsg_EliminareDestinatariEmailDallElenco = language_strings.Tables(tName).Rows(0).Item("MSG_DELETE_EMAIL_RECIPIENTS_FROM_LIST")
            gsMsg_VuoiWinLucyConMenuRidottiPerLaScuola = language_strings.Tables(tName).Rows(0).Item("MSG_DYW_REDUCT_MENU_FOR_SCHOOL")
            gsMsg_PremiInvioPerRiavviareWinLucy = language_strings.Tables(tName).Rows(0).Item("MSG_HIT_ENTER_TO_RESTART_WL")


            ' Position 7 of Elenco_Menu_FunzionidiServizio.
            gsMenu_Presentazioni = language_strings.Tables(tName).Rows(0).Item("MENU_PRESENTATIONS")
            ' Positions 2, 3 and 4 of Elenco_Menu_Editor_Scansione go to this text and the next
            ' two.
            gsMenu_ScansioneESalvataggioImmagine = language_strings.Tables(tName).Rows(0).Item("MENU_SCAN_AND_SAVE_IMAGE")
            gsMenu_ScansioneESalvataggioPDF = language_strings.Tables(tName).Rows(0).Item("MENU_SCAN_AND_SAVE_PDF")
            gsMenu_RiconoscimentoTestoDaFilePDFoImmagine = language_strings.Tables(tName).Rows(0).Item("MENU_OCR_FROM_PDF_OR_IMAGE")
            ' Positions 6 and 7 of Elenco_Menu_Email go to this text and the next one. The
            ' archive-message text after them is position 0 of Elenco_Menu_Email_Lista_Messaggi.
            gsMenu_EmailArchivioRicevute = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_ARCHIVE_RECEIVED")
            gsMenu_EmailArchivioInviate = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_ARCHIVE_SENT")
            gsMenu_EmailArchiviaMessaggio = language_strings.Tables(tName).Rows(0).Item("MENU_EMAIL_ARCHIVE_MESSAGE")
            ' Position 2 of Elenco_Menu_Giochi, ahead of the fixed literal at 3.
            gsMenu_GamesSlotMachine = language_strings.Tables(tName).Rows(0).Item("MENU_GAMES_SLOT_MACHINE")
            ' The second welcome and help pair, ending in _MAESTRO_3, is the last pair read from
            ' the table before the fixed editor literal.
            gsMsg_Benvenuto_Maestro_3 = language_strings.Tables(tName).Rows(0).Item("MSG_WELCOME_MAESTRO_3")
            gsMsg_Aiuto_Maestro_3 = language_strings.Tables(tName).Rows(0).Item("MSG_HELP_MAESTRO_3")

            ' This text is a literal, not read from the language table, so it is the same in every
            ' language. It is placed before the arrays are built because the editor edit menu
            ' takes it by reference.
            gsMenu_EliminaTuttiGliAcapoSenzaPuntoFermo = "Elimina tutti gli a capo senza punto fermo"


            ' Everything below copies the string references read above into the menu arrays. An
            ' array keeps the value a variable had when the array was built. Assigning a new value
            ' to a gs variable later does not change any array. Switching language therefore means
            ' running this whole function again, not reassigning single globals. The language
            ' list, the main menu, the organizer, media, internet and culture menus, and the
            ' manual menu mix table texts with fixed literals such as "Organizer", "Media" and
            ' "Cultura". Those literals read the same whatever language is loaded.
            Log("Language strings loaded")
            'setting language permanent array
            Lingue = {gsMenuItaliano, gsMenuInglese, gsMenuCroato, gsMenuSpagnolo, gsMenuFrancese}

            'setting main menu array
            Elenco_Menu_principale = {gsMenu_Editor, "Organizer", "Media", gsMenu_PostaElettronica, gsMenu_Internet, "Cultura", gsMenu_GestioneFile, gsMenu_Giochi, gsMenu_OfferteProdottiGarrovel, gsMenu_FunzioniDiServizio, gsMenu_Impostazioni, gsMenu_Manuale, gsMenu_EsciDaWinLucy}

            'setting editor menu array(se non ci sono scansioni nel menù editor togliamo gsMenu_Scansione dall'array)
            If useScanner Then
                ' With a scanner the editor menu has 12 entries, and gsMenu_Scansione sits at
                ' position 1. Without one it has 11, and every later entry moves up by one. For
                ' example, gsMenu_Documento is at position 2 with a scanner and 1 without.
                ' useScanner is read only here, so changing it later has no effect on this menu
                ' until the strings are loaded again.
                Elenco_Menu_Editor = {gsMenu_TornaAllEditor, gsMenu_Scansione, gsMenu_Documento, gsMenu_CreaMp3, gsMenu_StampaInNero, gsMenu_StampaInBraille, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_Segnalibri, gsMenu_InserisciSimbolo, gsMenu_EsciDallEditor}
            Else
                ' Same list without gsMenu_Scansione. Keep the two branches in step when adding or
                ' moving an entry, or the two layouts will drift apart.
                Elenco_Menu_Editor = {gsMenu_TornaAllEditor, gsMenu_Documento, gsMenu_CreaMp3, gsMenu_StampaInNero, gsMenu_StampaInBraille, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_Segnalibri, gsMenu_InserisciSimbolo, gsMenu_EsciDallEditor}
            End If
            ' The document submenu has 7 entries and ends with gsMenu_Indietro. The same back text
            ' closes most submenus built below, so one table entry controls all of them.
            Elenco_Menu_Editor_Documento = {gsMenu_NuovoDocumento, gsMenu_ApriDocumento, gsMenu_SalvaDocumento, gsMenu_SalvaDocumentoConNome, gsMenu_ChiudiDocumento, gsMenu_EliminaDocumento, gsMenu_Indietro}
            ' This submenu is built whether or not a scanner is in use. Only its entry in the
            ' editor menu depends on useScanner.
            Elenco_Menu_Editor_Scansione = {gsMenu_ScansioneERiconoscimento, gsMenu_ScansioneERiconoscimentoTabella, gsMenu_ScansioneESalvataggioImmagine, gsMenu_ScansioneESalvataggioPDF, gsMenu_RiconoscimentoTestoDaFilePDFoImmagine}
            ' This menu has 16 entries. It mixes table texts with the literal above and four more
            ' literals inline, and those five entries do not change with the loaded language.
            ' gsMenu_Indietro stays last, as in the other submenus.
            Elenco_Menu_Editor_Modifica = {gsMenu_InizioSelezione, gsMenu_FineSelezione, gsMenu_SelezionaTutto, gsMenu_TuttoMaiuscolo, gsMenu_EliminaSillabazione, gsMenu_EliminaTuttiGliAcapoSenzaPuntoFermo, gsMenu_Copia, gsMenu_Taglia, gsMenu_Incolla, gsMenu_InserisciData, gsMenu_InserisciOra, "Ordina righe selezionate in modo ascendente", "Ordina righe selezionate in modo discendente", "Mostra gli a capo", "Nascondi gli a capo", gsMenu_Indietro}
            ' The editor's go submenu includes gsMenu_Sostituisci. The read-only viewers build
            ' their own go lists, and only the text viewer's list has that entry as well.
            Elenco_Menu_Editor_Vai = {gsMenu_Trova, gsMenu_TrovaSuccessivo, gsMenu_Sostituisci, gsMenu_FrasePrec, gsMenu_FraseSucc, gsMenu_ParagrafoPrec, gsMenu_ParagrafoSucc, gsMenu_PaginaPrec, gsMenu_PaginaSucc, gsMenu_Indietro}
            ' This read submenu has 5 entries. The email, Wikipedia, teletext, newspaper, weather
            ' and white-pages viewers build identical lists of their own, so a change here does
            ' not carry over to them.
            Elenco_Menu_Editor_Leggi = {gsMenu_LeggiTestoSel, gsMenu_LeggiDaInizioAlCursore, gsMenu_LeggiDaCursoreAllaFine, gsMenu_LeggiFraseCorrente, gsMenu_Indietro}
            ' The bookmark submenu has 6 entries: set, go to, previous, next, delete, then back.
            Elenco_Menu_Editor_Segnalibri = {gsMenu_ImpostaSegnalibro, gsMenu_VaAlSegnalibro, gsMenu_VaAlSegnalibroPrec, gsMenu_VaAlSegnalibroSucc, gsMenu_EliminaSegnalibro, gsMenu_Indietro}

            'setting organizer menu array
            Elenco_Menu_Organizer = {gsMenu_Rubrica, gsMenu_Agenda}

            'setting rubrica menu array
            Elenco_Menu_Rubrica = {gsMenu_NuovoNominativo, gsMenu_ConsultaRubrica, gsMenu_RicercaNominativo, gsMenu_ModificaNominativo, gsMenu_EliminaNominativo, gsMenu_Indietro}

            'setting agenda menu array
            Elenco_Menu_Agenda = {gsMenu_AppuntamentiOggi, gsMenu_TuttiGliAppuntamentiDaOggi, gsMenu_Calendario, gsMenu_NuovoAppuntam, gsMenu_ConsultaAppuntam, "Modifica appuntamento", gsMenu_EliminaAppuntam, gsMenu_Almanacco, gsMenu_Indietro}

            'setting emails menu array
            Elenco_Menu_Email = {gsMenu_EmailNuovoMess, gsMenu_EmailRecevute, gsMenu_EmailInviate, gsMenu_EmailInUscita, gsMenu_EmailBozze, gsMenu_EmailEliminate, gsMenu_EmailArchivioRicevute, gsMenu_EmailArchivioInviate, gsMenu_EmailConfigurazione, gsMenu_Indietro}

            'setting email show message submenu message edit arraY
            Elenco_Menu_Messaggio_Modifica = {gsMenu_InizioSelezione, gsMenu_FineSelezione, gsMenu_SelezionaTutto, gsMenu_Copia, gsMenu_Indietro}

            'setting email show message submenu message go arraY
            Elenco_Menu_Messaggio_Vai = {gsMenu_Trova, gsMenu_TrovaSuccessivo, gsMenu_FrasePrec, gsMenu_FraseSucc, gsMenu_ParagrafoPrec, gsMenu_ParagrafoSucc, gsMenu_PaginaPrec, gsMenu_PaginaSucc, gsMenu_Indietro}

            'setting email show message submenu message readS array
            Elenco_Menu_Messaggio_Leggi = {gsMenu_LeggiTestoSel, gsMenu_LeggiDaInizioAlCursore, gsMenu_LeggiDaCursoreAllaFine, gsMenu_LeggiFraseCorrente, gsMenu_Indietro}

            'setting email messages list menu array
            Elenco_Menu_Email_Lista_Messaggi = {gsMenu_EmailArchiviaMessaggio, gsMenu_Indietro}

            'setting email received messages menu array
            Elenco_Menu_Email_Ricevuta_Messaggio = {gsMenu_EmailMsgTornaAlMess, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_EmailMsgSalvaAllegati, gsMenu_EmailMsgAggiungiAiContatti, gsMenu_EmailMsgRispondiAlMittente, gsMenu_EmailMsgRispondiATutti, gsMenu_EmailMsgInoltraMess, gsMenu_EmailMsgEliminaMess, gsMenu_EmailMsgChiudiMess}

            'setting email sent menu array
            Elenco_Menu_Email_Inviata_Messaggio = {gsMenu_EmailMsgTornaAlMess, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_EmailMsgSalvaAllegati, gsMenu_EmailMsgInoltraMess, gsMenu_EmailMsgEliminaMess, gsMenu_EmailMsgChiudiMess}

            'setting email outgoing menu array
            Elenco_Menu_Email_InUscita_Messaggio = {gsMenu_EmailMsgTornaAlMess, gsMenu_EmailMsgInoltraMess, gsMenu_EmailMsgEliminaMess, gsMenu_EmailMsgChiudiMess}

            'setting email draft menu array
            Elenco_Menu_Email_Bozze_Messaggio = {gsMenu_EmailMsgTornaAlMess, gsMenu_EmailMsgModificaMess, gsMenu_EmailMsgInviaMess, gsMenu_EmailMsgChiudiMess}

            'setting email deleted menu array
            Elenco_Menu_Email_Eliminata_Messaggio = {gsMenu_EmailMsgTornaAlMess, gsMenu_EmailMsgEliminaDelTuttoMess, gsMenu_EmailMsgInoltraMess, gsMenu_EmailMsgChiudiMess}

            'setting email edit new message menu array
            Elenco_Menu_Email_Edit_Nuovo_Messaggio = {gsMenu_EmailMsgContinuaEditareMess, gsMenu_EmailMsgInviaMess, gsMenu_EmailMsgSalvaInBozzeMess, gsMenu_Inserisciallegato, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_InserisciSimbolo, gsMenu_EmailMsgEsciSenzaSalvareMess}

            'setting settings menu array
            If useScanner Then
                ' With a scanner the settings menu has 14 entries, and gsMenu_ImpostazioniScanner
                ' is at position 9. gsMenu_Almanacco follows at 10, and gsMenu_Indietro is last at
                ' 13.
                Elenco_Menu_Impostazioni = {gsMenu_ImpostazioniSintesi, gsMenu_ImpostazioniBraille, gsMenu_ImpostazioniAvvioAuto, gsMenu_ImpostazioniCartelle, gsMenu_ImpostazioniColori, gsMenu_ImpostazioniLingua, gsmenu_ImpostazioniCarattere, gsMenu_ImpostazioniModalitaPosta, gsMenu_ImpostazioniMediaPlayer, gsMenu_ImpostazioniScanner, gsMenu_Almanacco, gsMenu_StampaInBraille, gsMenu_AltreImpostazioni, gsMenu_Indietro}
            Else
                ' Without a scanner the settings menu has 13 entries. gsMenu_Almanacco moves to
                ' position 9 and gsMenu_Indietro to 12. Entries after the omitted one shift by
                ' one, just as in the editor menu.
                Elenco_Menu_Impostazioni = {gsMenu_ImpostazioniSintesi, gsMenu_ImpostazioniBraille, gsMenu_ImpostazioniAvvioAuto, gsMenu_ImpostazioniCartelle, gsMenu_ImpostazioniColori, gsMenu_ImpostazioniLingua, gsmenu_ImpostazioniCarattere, gsMenu_ImpostazioniModalitaPosta, gsMenu_ImpostazioniMediaPlayer, gsMenu_Almanacco, gsMenu_StampaInBraille, gsMenu_AltreImpostazioni, gsMenu_Indietro}
            End If
            'setting media menu array
            Elenco_Menu_Media = {gsMenu_MediaPlayer, gsMenu_WebRadio, gsMenu_YouTube}

            'setting playerMp menu array 
            Elenco_Menu_MediaPlayer = {gsMenu_MPBranoPrec, gsMenu_MPPlay, gsMenu_MPPausa, gsMenu_MPStop, gsMenu_MPBranoSucc, gsMenu_MPAlzaVol, gsMenu_MPAbbassaVol, gsMenu_RiproduciInSottof, gsMenu_Esci}

            'setting internet menu array
            Elenco_Menu_Internet = {gsMenu_LaStampa, gsMenu_IlGazzettino, gsMenu_LAdige, gsMenu_Corriere, gsMenu_Televideo, gsMenu_OrarioTreni, gsMenu_IlMeteo, gsMenu_Borsa, gsMenu_PagineBianche, gsMenu_NavigazioneLibera, gsMenu_Indietro}

            'setting culture menu array
            Elenco_Menu_Cultura = {"Vocabolario Treccani", gsMenu_Biblioteca, gsMenu_AudioLibri, gsMenu_LibriDiTesto, gsMenu_Wikipedia, gsMenu_Obveza, "La Sacra Bibbia Cei"}

            'setting Skype menu array
            Elenco_Menu_Skype = {gsMenu_SkypeContatti, gsMenu_SkypeRicercaContatto, gsMenu_SkypeStato, gsMenu_SkypeTerminaChiamataInCorso, gsMenu_SkypeStoricoChat, gsMenu_SkypeEsci}

            'setting Wikipedia browser menu array
            Elenco_Menu_Internet_Wikipedia = {gsMenu_TornaAllaPagina, gsMenu_NuovaRicerca, gsMenu_Intestazioni, gsMenu_Link, gsMenu_Documento, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_Esci}

            'setting Wikipedia browser document sub menu array
            Elenco_Menu_Internet_Wikipedia_Documento = {gsMenu_SalvaDocumento, gsMenu_SalvaDocumentoConNome, gsMenu_Indietro}

            'setting Wikipedia browser edit sub menu array
            Elenco_Menu_Internet_Wikipedia_Modifica = {gsMenu_InizioSelezione, gsMenu_FineSelezione, gsMenu_SelezionaTutto, gsMenu_Copia, gsMenu_Indietro}

            'setting Wikipedia browser vai sub menu array
            Elenco_Menu_Internet_Wikipedia_Vai = {gsMenu_Trova, gsMenu_TrovaSuccessivo, gsMenu_FrasePrec, gsMenu_FraseSucc, gsMenu_ParagrafoPrec, gsMenu_ParagrafoSucc, gsMenu_PaginaPrec, gsMenu_PaginaSucc, gsMenu_Indietro}

            'setting wikipedia browser read sub menu array
            Elenco_Menu_Internet_Wikipedia_Leggi = {gsMenu_LeggiTestoSel, gsMenu_LeggiDaInizioAlCursore, gsMenu_LeggiDaCursoreAllaFine, gsMenu_LeggiFraseCorrente, gsMenu_Indietro}

            'setting televideo browser menu array
            Elenco_Menu_Internet_Televideo = {gsMenu_TornaAllaPagina, gsMenu_NuovaPagina, gsMenu_Intestazioni, gsMenu_Link, gsMenu_Documento, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_Esci}

            'setting televideo browser document sub menu array
            Elenco_Menu_Internet_Televideo_Documento = {gsMenu_SalvaDocumento, gsMenu_SalvaDocumentoConNome, gsMenu_Indietro}

            'setting televideo browser edit sub menu array
            Elenco_Menu_Internet_Televideo_Modifica = {gsMenu_InizioSelezione, gsMenu_FineSelezione, gsMenu_SelezionaTutto, gsMenu_Copia, gsMenu_Indietro}

            'setting televideo browser vai sub menu array
            Elenco_Menu_Internet_Televideo_Vai = {gsMenu_Trova, gsMenu_TrovaSuccessivo, gsMenu_FrasePrec, gsMenu_FraseSucc, gsMenu_ParagrafoPrec, gsMenu_ParagrafoSucc, gsMenu_PaginaPrec, gsMenu_PaginaSucc, gsMenu_Indietro}

            'setting televideo browser read sub menu array
            Elenco_Menu_Internet_Televideo_Leggi = {gsMenu_LeggiTestoSel, gsMenu_LeggiDaInizioAlCursore, gsMenu_LeggiDaCursoreAllaFine, gsMenu_LeggiFraseCorrente, gsMenu_Indietro}

            'setting FS browser menu array
            Elenco_Menu_Internet_FS = {gsMenu_TornaAllaPagina, gsMenu_NuovaRicerca, gsMenu_Documento, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_Esci}

            'setting FS browser document sub menu array
            Elenco_Menu_Internet_FS_Documento = {gsMenu_SalvaDocumento, gsMenu_SalvaDocumentoConNome, gsMenu_Indietro}

            'setting FS browser edit sub menu array
            Elenco_Menu_Internet_FS_Modifica = {gsMenu_InizioSelezione, gsMenu_FineSelezione, gsMenu_SelezionaTutto, gsMenu_Copia, gsMenu_Indietro}

            'setting FS browser vai sub menu array
            Elenco_Menu_Internet_FS_Vai = {gsMenu_Trova, gsMenu_TrovaSuccessivo, gsMenu_Indietro}

            'setting FS browser read sub menu array
            Elenco_Menu_Internet_FS_Leggi = {gsMenu_LeggiTestoSel, gsMenu_LeggiDaInizioAlCursore, gsMenu_LeggiDaCursoreAllaFine, gsMenu_Indietro}

            'setting browser libero menu array
            Elenco_Menu_Internet_Browser_Libero = {gsMenu_TornaAllaPagina, gsMenu_PaginaWebPrecedente, gsMenu_PaginaWebSuccessiva, gsMenu_NuovoIndirizzoWeb, gsMenu_AggiungiAiPreferiti, gsMenu_Link, gsMenu_CampiDiInput, gsMenu_Documento, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_Esci}

            'setting browser libero document sub menu array
            Elenco_Menu_Internet_Browser_Libero_Documento = {gsMenu_SalvaDocumento, gsMenu_SalvaDocumentoConNome, gsMenu_Indietro}

            'setting browser libero edit sub menu array
            Elenco_Menu_Internet_Browser_Libero_Modifica = {gsMenu_InizioSelezione, gsMenu_FineSelezione, gsMenu_SelezionaTutto, gsMenu_Copia, gsMenu_Indietro}

            'setting browser libero vai sub menu array
            Elenco_Menu_Internet_Browser_Libero_Vai = {gsMenu_Trova, gsMenu_TrovaSuccessivo, gsMenu_FrasePrec, gsMenu_FraseSucc, gsMenu_ParagrafoPrec, gsMenu_ParagrafoSucc, gsMenu_PaginaPrec, gsMenu_PaginaSucc, gsMenu_Indietro}

            'setting browser libero read sub menu array
            Elenco_Menu_Internet_Browser_Libero_Leggi = {gsMenu_LeggiTestoSel, gsMenu_LeggiDaInizioAlCursore, gsMenu_LeggiDaCursoreAllaFine, gsMenu_LeggiFraseCorrente, gsMenu_Indietro}

            'setting newspaper menu array
            Elenco_Menu_Internet_Giornale = {gsMenu_LeggiArticolo, gsMenu_TornaAllaPagina, gsMenu_TornaAllaPrimaPagina, gsMenu_Documento, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_Esci}

            'setting newspaper document sub menu array
            Elenco_Menu_Internet_Giornale_Documento = {gsMenu_SalvaDocumento, gsMenu_SalvaDocumentoConNome, gsMenu_Indietro}

            'setting newspaper edit sub menu array
            Elenco_Menu_Internet_Giornale_Modifica = {gsMenu_InizioSelezione, gsMenu_FineSelezione, gsMenu_SelezionaTutto, gsMenu_Copia, gsMenu_Indietro}

            'setting newspaper vai sub menu array
            Elenco_Menu_Internet_Giornale_Vai = {gsMenu_Trova, gsMenu_TrovaSuccessivo, gsMenu_FrasePrec, gsMenu_FraseSucc, gsMenu_ParagrafoPrec, gsMenu_ParagrafoSucc, gsMenu_PaginaPrec, gsMenu_PaginaSucc, gsMenu_Indietro}

            'setting newspaper read sub menu array
            Elenco_Menu_Internet_Giornale_Leggi = {gsMenu_LeggiTestoSel, gsMenu_LeggiDaInizioAlCursore, gsMenu_LeggiDaCursoreAllaFine, gsMenu_LeggiFraseCorrente, gsMenu_Indietro}

            'setting il Meteo menu array
            Elenco_Menu_Internet_IlMeteo = {gsMenu_TornaAllaPagina, gsMenu_Documento, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_Esci}

            'setting il Meteo document sub menu array
            Elenco_Menu_Internet_IlMeteo_Documento = {gsMenu_SalvaDocumento, gsMenu_SalvaDocumentoConNome, gsMenu_Indietro}

            'setting il Meteo edit sub menu array
            Elenco_Menu_Internet_IlMeteo_Modifica = {gsMenu_InizioSelezione, gsMenu_FineSelezione, gsMenu_SelezionaTutto, gsMenu_Copia, gsMenu_Indietro}

            'setting il Meteo vai sub menu array
            Elenco_Menu_Internet_IlMeteo_Vai = {gsMenu_Trova, gsMenu_TrovaSuccessivo, gsMenu_FrasePrec, gsMenu_FraseSucc, gsMenu_ParagrafoPrec, gsMenu_ParagrafoSucc, gsMenu_PaginaPrec, gsMenu_PaginaSucc, gsMenu_Indietro}

            'setting il Meteo read sub menu array
            Elenco_Menu_Internet_IlMeteo_Leggi = {gsMenu_LeggiTestoSel, gsMenu_LeggiDaInizioAlCursore, gsMenu_LeggiDaCursoreAllaFine, gsMenu_LeggiFraseCorrente, gsMenu_Indietro}

            'setting PagineBianche menu array
            Elenco_Menu_Internet_PagineBianche = {gsMenu_TornaAllaPagina, gsMenu_Documento, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_Esci}

            'setting PagineBianche document sub menu array
            Elenco_Menu_Internet_PagineBianche_Documento = {gsMenu_SalvaDocumento, gsMenu_SalvaDocumentoConNome, gsMenu_Indietro}

            'setting PagineBianche edit sub menu array
            Elenco_Menu_Internet_PagineBianche_Modifica = {gsMenu_InizioSelezione, gsMenu_FineSelezione, gsMenu_SelezionaTutto, gsMenu_Copia, gsMenu_Indietro}

            'setting PagineBianche vai sub menu array
            Elenco_Menu_Internet_PagineBianche_Vai = {gsMenu_Trova, gsMenu_TrovaSuccessivo, gsMenu_FrasePrec, gsMenu_FraseSucc, gsMenu_ParagrafoPrec, gsMenu_ParagrafoSucc, gsMenu_PaginaPrec, gsMenu_PaginaSucc, gsMenu_Indietro}

            'setting PagineBianche read sub menu array
            Elenco_Menu_Internet_PagineBianche_Leggi = {gsMenu_LeggiTestoSel, gsMenu_LeggiDaInizioAlCursore, gsMenu_LeggiDaCursoreAllaFine, gsMenu_LeggiFraseCorrente, gsMenu_Indietro}

            'setting youtube menu array
            Elenco_Menu_Internet_YouTube = {gsMenu_MPPlayPausa, gsMenu_MPStop, gsMenu_MPSkipFW, gsMenu_MPSkipBW, gsMenu_MPAlzaVol, gsMenu_MPAbbassaVol, gsMenu_ElencoRisultati, gsMenu_NuovaRicerca, gsMenu_RiproduciInSottof, gsMenu_Esci}

            'setting Gazzettino menu array
            Elenco_Menu_Internet_IlGazzettino = {gsMenu_TornaAllaPagina, gsMenu_Indietro, gsMenu_Documento, gsMenu_Modifica, gsMenu_Vai, gsMenu_Leggi, gsMenu_Esci}

            'setting Gazzettino documento sub menu array
            Elenco_Menu_Internet_IlGazzettino_Documento = {gsMenu_SalvaDocumento, gsMenu_SalvaDocumentoConNome, gsMenu_Indietro}

            'setting Gazzettino edit sub menu array
            Elenco_Menu_Internet_IlGazzettino_Modifica = {gsMenu_InizioSelezione, gsMenu_FineSelezione, gsMenu_SelezionaTutto, gsMenu_Copia, gsMenu_Indietro}

            'setting Gazzettino vai sub menu array
            Elenco_Menu_Internet_IlGazzettino_Vai = {gsMenu_Trova, gsMenu_TrovaSuccessivo, gsMenu_FrasePrec, gsMenu_FraseSucc, gsMenu_ParagrafoPrec, gsMenu_ParagrafoSucc, gsMenu_PaginaPrec, gsMenu_PaginaSucc, gsMenu_Indietro}

            'setting Gazzettino read sub menu array
            Elenco_Menu_Internet_IlGazzettino_Leggi = {gsMenu_LeggiTestoSel, gsMenu_LeggiDaInizioAlCursore, gsMenu_LeggiDaCursoreAllaFine, gsMenu_LeggiFraseCorrente, gsMenu_Indietro}

            'setting games menu array
            Elenco_Menu_Giochi = {gsMenu_GamesTessereBraille, gsMenu_GamesBriscola, gsMenu_GamesSlotMachine, "Labirinto", gsMenu_Indietro}

            'setting function services menu array
            Elenco_Menu_FunzionidiServizio = {gsMenu_AggiornaWinLucy, gsMenu_VersioneWinLucy, gsMenu_Calcolatrice, gsMenu_DataEOra, gsMenu_Cronometro, gsMenu_ContoAllaRovescia, gsMsg_Immagini, gsMenu_Presentazioni, gsMenu_IscrivitiAlGruppoSuWinLucy, gsMenu_DisiscrivitiDalGruppoSuWinLucy, "Informazioni sugli account", gsMenu_AvviaSessioneRemota, "Pulizia computer", gsMenu_Indietro}

            'setting special simbols permanent array
            Elenco_Simboli_speciali = {"@", "#", "[", "]", "{", "}", "€"}

            'setting Manual menu array
            Elenco_Menu_Manuale = {gsMenu_ManualeLicenza, gsMenu_ManualeRequisiti, gsMenu_ManualeIntro, gsMenu_Editor, "Organizer", "Media", gsMenu_PostaElettronica, gsMenu_Internet, "Cultura", gsMenu_GestioneFile, gsMenu_Giochi, gsMenu_FunzioniDiServizio, gsMenu_Impostazioni, gsMenu_ManualeCronologiaAgg, gsMenu_ManualeContatti, gsMenu_EsciDaWinLucy}

            'setting view text menu array
            Elenco_Menu_VisualizzaTesto = {gsMenu_Visualizza_TornaAlTesto, gsMenu_Vai, gsMenu_Leggi, gsMenu_StampaInNero, gsMenu_Esci}

            'setting view text go sub menu array
            Elenco_Menu_VisualizzaTesto_Vai = {gsMenu_Trova, gsMenu_TrovaSuccessivo, gsMenu_Sostituisci, gsMenu_FrasePrec, gsMenu_FraseSucc, gsMenu_ParagrafoPrec, gsMenu_ParagrafoSucc, gsMenu_PaginaPrec, gsMenu_PaginaSucc, gsMenu_Indietro}

            'setting view text read sub menu array
            Elenco_Menu_VisualizzaTesto_Leggi = {gsMenu_LeggiTestoSel, gsMenu_LeggiDaInizioAlCursore, gsMenu_LeggiDaCursoreAllaFine, gsMenu_LeggiFraseCorrente, gsMenu_Indietro}

            'setting exit menu array
            Elenco_Menu_EsciDaWinLucy = {gsMenu_EsciSenzaSpegnere, gsMenu_EsciESpegni, gsMenu_EsciERiavvia, gsMenu_Indietro}

            'setting obveza categories menu array
            Elenco_Categorie_Obveza = {gsMenu_ObveZaSalute, gsMenu_ObveZaRicette, gsMenu_ObveZaGlossario, gsMenu_ObveZaEconomiaDom, gsMenu_Indietro}

            'setting File Manager menu(Gestione file) array
            Elenco_Menu_GestioneFile = {gsMenu_DoveMiTrovoCartellaCorrente, gsMenu_Copia, gsMenu_Taglia, gsMenu_Incolla, gsMenu_Elimina, gsMenu_Rinomina, gsMenu_SelezionaTutto, gsMenu_NuovaCartella, gsMenu_Proprieta, gsMenu_Indietro}

            'setting Audiolibri menu array
            Elenco_Menu_Audiolibri = {gsMenu_AudioLibriLettoreAudiolibri, gsMenu_AudioLibriLibroParlatoFeltre, gsMenu_AudioLibriLibroParlatoUic}

            'setting Libri di testo menu array
            Elenco_Menu_LibriDiTesto = {gsMenuTelebook}
            'setting operatori aritmetici array
            Operatori = {gsMsg_OperatorePer, gsMsg_OperatoreDiviso, gsMsg_OperatoreMeno, gsMsg_OperatorePiu}

            'Colori primo piano e sfondo Public Const per impostazione colori
            ElencoModalitaColore = {gsMsg_ColorBiancosuNero, gsMsg_ColorNerosuBianco, gsMsg_ColorGiallosuNero, gsMsg_ColorNerosuGiallo, gsMsg_ColorVerdesuNero, gsMsg_ColorNerosuVerde, gsMsg_ColorBlusuNero, gsMsg_ColorNerosuBlu, gsMsg_ColorRossosuNero, gsMsg_ColorNerosuRosso}

            ' The 15 entries keep the order of the keys read earlier. Position 0 is gs_AnimaliCane
            ' and position 14 is gs_AnimaliDino.
            animali = {gs_AnimaliCane, gs_AnimaliGatto, gs_AnimaliCavallo, gs_AnimaliGrillo, gs_AnimaliMaiale, gs_AnimaliMucca, gs_AnimaliGallo, gs_AnimaliCorvo, gs_AnimaliGabbiano, gs_AnimaliGufo, gs_AnimaliLupo, gs_AnimaliTigre, gs_AnimaliScimpanze, gs_AnimaliAquila, gs_AnimaliDino}
            'setting available time bars Public Const
            FasceOrarie = {gsMsg_Intervallo1, gsMsg_Intervallo2, gsMsg_Intervallo3, gsMsg_Intervallo4, gsMsg_Intervallo5}

            'setting options available in the white pages
            TipoRicerchePagineBianche = {gsMsg_Nome, gsMsg_Numero, gsMsg_Indirizzo}

            'setting options available in the contacts search
            TipoRicercaRubrica = {gsMsg_Nome, gsMsg_Cognome, gsMsg_Citta, gsMsgTuttiICampi}


            ' True is reached only after every lookup and every array assignment has completed
            ' without an exception.
            Return True
        Catch ex As Exception

            ' All lookups share this one handler, so the stack trace is what tells which step
            ' failed. The progress messages logged along the way narrow it down to a block of
            ' keys.
            Log("Error loading language strings " + ex.Message + " " + ex.StackTrace.ToString())
            ' A False result does not mean the previous language is still in place. Every global
            ' assigned before the failing lookup already holds the new language's text. The
            ' globals after it keep whatever they held before. The menu arrays were not rebuilt,
            ' so they still show the old texts, or Nothing if this is the first call.
            Return False
        End Try
    End Function

End Module
