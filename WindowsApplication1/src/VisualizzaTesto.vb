''' <summary>
''' Shows one document read-only in the Testo rich text box and voices it through speech and a
''' braille line. Before the form loads, the caller sets one source, checked in this order: a file
''' name, a named built-in resource picked by gsLanguageName, or plain text. The caller can also set
''' a caret position and the automatic-reading flag. On each key release, Testo_KeyUp sends the
''' caret's screen line to braille and speaks the selection, the character, the word or the line; it
''' compares iCurrentVideoLine with iCurrentVideoLineOld and sSelectedText with sSelectedTextOld so
''' nothing is repeated. Automatic reading runs through autoReadMode and two range fields handed to
''' the reading helpers, is followed by UpdatePositionDuringAutoRead and ends in StopAutoRead, which
''' most navigation keys call first. The Alt key opens a list-based menu loop for moving, reading,
''' printing and closing.
''' </summary>
Public Class VisualizzaTesto
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' Used only in VisualizzaTesto_Shown, to maximize the form when bFullScreen is set.
    ''' </summary>
    Private statoForm As FormState = New FormState()
    ''' <summary>
    ''' When True, VisualizzaTesto_Shown starts reading aloud from the caret to the end as soon as
    ''' the form appears; otherwise it only voices the caret's line. It must be set before the form
    ''' is shown.
    ''' </summary>
    Public bLetturaAutomatica As Boolean = False

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'NUOVA MODALITA LETTURA
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private autoReadMode As Boolean = False
    ''' <summary>
    ''' autoReadMode, this field and autoReadEndPosition are handed together to
    ''' LeggiDalCursoreAllaFine and LeggiDallInizioAlCursore. Within this class autoReadMode is only
    ''' ever cleared, so UpdatePositionDuringAutoRead, which does nothing while it is False, relies
    ''' on those helpers to turn it on. This field is the character index that the speech offsets in
    ''' UpdatePositionDuringAutoRead are added to.
    ''' </summary>
    Private autoReadStartPosition As Integer = 0
    ''' <summary>
    ''' Compared in UpdatePositionDuringAutoRead with iPos + iLenght, which is on the same scale as
    ''' the speech offset rather than an index into Testo; reaching it waits for speech to finish
    ''' and then stops automatic reading.
    ''' </summary>
    Private autoReadEndPosition As Integer = 0

    ''' <summary>
    ''' Checked first in VisualizzaTesto_Load: a non-empty name wins over sRisorsaDaVisualizzare and
    ''' sTestoDaVisualizzare. Only the .rtf, .txt and .bra extensions, compared case-insensitively,
    ''' are loaded; any other extension or a load failure closes the form.
    ''' </summary>
    Public sNomeFileDaVisualizzare As String = ""
    ''' <summary>
    ''' Used only when no file name is set. It is matched against literal titles and gs* menu
    ''' strings inside the block for gsLanguageName; a name with no matching case, or a language
    ''' other than IT, EN, HR, ES or FR, leaves Testo empty.
    ''' </summary>
    Public sRisorsaDaVisualizzare As String = ""
    ''' <summary>
    ''' Last-resort source, shown as unformatted text only when both sources above are empty.
    ''' </summary>
    Public sTestoDaVisualizzare As String = ""
    ' Where the caret starts, e.g. the position where reading of a library book stopped.
    Public iPosizioneCursore As Integer = 0

    ''' <summary>
    ''' Index of the displayed, wrapped line that holds the caret, taken from
    ''' Testo.GetLineFromCharIndex; each handler recomputes it before use.
    ''' </summary>
    Private iCurrentVideoLine As Integer = 0
    ''' <summary>
    ''' The line last announced or passed over. RigaCorrente in Testo_KeyUp speaks a line only when
    ''' iCurrentVideoLine differs from this value, so moving within a line, or pressing Down on the
    ''' last line, stays silent.
    ''' </summary>
    Private iCurrentVideoLineOld As Integer = 0

    ''' <summary>
    ''' sSelectedText holds the selection read after the latest key or double click, and
    ''' sSelectedTextOld holds the one last seen. A selection is announced only when the two differ,
    ''' so a key that leaves the selection unchanged does not repeat it.
    ''' </summary>
    Private sSelectedText As String = ""
    Private sSelectedTextOld As String = ""
    Private inizioSelezione As Integer = 0
    Private fineSelezione As Integer = 0

    ''' <summary>
    ''' The same variable goes to Trova and TrovaSuccessivo from F2, F3 and the menu, so every find
    ''' path works on one search string.
    ''' </summary>
    Private stringaRicerca As String = ""

    Public escape As Boolean = False

    ''' <summary>
    ''' Fills Testo from the chosen source, then applies colours, font and wrap width and places the
    ''' caret. It runs before the form is shown, so the source fields and iPosizioneCursore must be
    ''' set beforehand.
    ''' </summary>
    Private Sub VisualizzaTesto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The form takes the shared text and background colours; Testo gets the same pair further
        ' down.
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo

        ' Starting empty means any path that loads nothing, such as an unknown resource name,
        ' shows a blank box rather than leftover text.
        Testo.Clear()
        If sNomeFileDaVisualizzare <> "" Then
            Dim sExt As String = ""
            ' Lower-casing makes ".RTF" and ".rtf" take the same branch.
            sExt = File.GetFileExtension(sNomeFileDaVisualizzare).ToLower
            If sExt = ".rtf" Then
                Try
                    Testo.Clear()
                    ' The RichText stream type parses the file as RTF and keeps its formatting.
                    Testo.LoadFile(sNomeFileDaVisualizzare, RichTextBoxStreamType.RichText)
                Catch ex As Exception
                    ' A file that cannot be loaded closes the form.
                    Me.Close()
                End Try
            ElseIf sExt = ".txt" Or sExt = ".bra" Then
                Try
                    Testo.Clear()
                    ' .txt and .bra files go through LeggiTestoSemplice and are assigned to Text,
                    ' so they show without formatting.
                    Testo.Text = LeggiTestoSemplice(sNomeFileDaVisualizzare.ToString)
                Catch ex As Exception
                    Me.Close()
                End Try
            Else
                ' Any other extension closes the form without loading anything.
                Me.Close()
            End If
            ' The title is the gsMsg_LetturaSpazio text followed by the file name exactly as
            ' given.
            Me.Text = gsMsg_LetturaSpazio & sNomeFileDaVisualizzare.ToString
        Else
            If sRisorsaDaVisualizzare <> "" Then
                ' Picks the resource table by interface language. Each inner Select takes the
                ' first Case whose value equals sRisorsaDaVisualizzare, so if a gs* menu string
                ' ever equals a literal title listed earlier, the earlier Case wins.
                Select Case gsLanguageName
                    Case "IT"
                        Select Case sRisorsaDaVisualizzare
                            ' Literal titles such as this one are compared exactly, including case
                            ' and spaces.
                            Case "Libro Parlato UICI"
                                Testo.Rtf = My.Resources.manuale_libroparlatouici
                            Case "Registrazione"
                                Testo.Rtf = My.Resources.manuale_registrazione
                            Case "Benvenuto_Registrazione"
                                Testo.Rtf = My.Resources.Benvenuto_Registrazione

                            ' The gs* cases compare against the current values of those shared
                            ' strings, so they match only when the caller passes the same menu
                            ' text.
                            Case gsMenu_ManualeLicenza
                                Testo.Rtf = My.Resources._1040_IT_00_Licenza

                            Case gsMenu_ManualeRequisiti
                                Testo.Rtf = My.Resources._1040_IT_01_Requisiti

                            Case gsMenu_ManualeIntro
                                Testo.Rtf = My.Resources._1040_IT_02_Introduzione

                            Case gsMenu_Editor
                                Testo.Rtf = My.Resources._1040_IT_03_Editor

                            Case "Organizer"
                                Testo.Rtf = My.Resources._1040_IT_04_Organizer

                            Case "Media"
                                Testo.Rtf = My.Resources._1040_IT_05_Media

                            Case gsMenu_PostaElettronica
                                Testo.Rtf = My.Resources._1040_IT_06_Posta_elettronica

                            Case gsMenu_Internet
                                Testo.Rtf = My.Resources._1040_IT_07_Internet

                            Case "Cultura"
                                Testo.Rtf = My.Resources._1040_IT_08_Cultura

                            Case gsMenu_GestioneFile
                                Testo.Rtf = My.Resources._1040_IT_09_Gestione_file

                            Case gsMenu_Giochi
                                Testo.Rtf = My.Resources._1040_IT_10_Giochi

                            Case gsMenu_FunzioniDiServizio
                                Testo.Rtf = My.Resources._1040_IT_12_Funzioni_di_servizio

                            Case gsMenu_Impostazioni
                                Testo.Rtf = My.Resources._1040_IT_13_Impostazioni

                            Case gsMenu_ManualeContatti
                                Testo.Rtf = My.Resources._1040_IT_15_Contatti

                            Case gsMenu_EsciDaWinLucy
                                Testo.Rtf = My.Resources._1040_IT_14_Esci_da_WinLucy

                            Case gsMenu_ManualeCronologiaAgg
                                Testo.Rtf = My.Resources._1040_IT_16_Cronologia_aggiornamenti
                            Case gsMsg_Privacy
                                Testo.Rtf = My.Resources._1040_IT_16_Privacy_Email
                            Case gsMsg_Privacy2
                                Testo.Rtf = My.Resources._1040_IT_16_Privacy_Generica_Servizio
                            Case "Privacy Feltre"
                                Testo.Rtf = My.Resources._1040_IT_19_PrivacyFeltre

                            Case gsMenu_AudioLibri
                                ' Combined page: each RTF resource is loaded into a throwaway
                                ' RichTextBox only to extract its plain Text. The parts are joined
                                ' with vbNewLine and the result goes into Testo.Text, so
                                ' formatting is dropped. For parts "A", "B" and "C", Testo shows
                                ' A, CR LF, B, CR LF, C. Each temporary box is disposed as soon as
                                ' its text is taken.
                                Dim oRtbx0 As New RichTextBox() With {.Rtf = My.Resources._1040_IT_20_Lettore_Audiolibri}
                                Dim sTesto As String = oRtbx0.Text
                                oRtbx0.Dispose()
                                Dim oRtbx As New RichTextBox() With {
                                    .Rtf = My.Resources._1040_IT_23_CILP_Feltre
                                }
                                sTesto = sTesto & vbNewLine & oRtbx.Text
                                oRtbx.Dispose()
                                Dim oRtbx1 As New RichTextBox() With {
                                    .Rtf = My.Resources._1040_IT_24_Libro_Parlato_UIC
                                }
                                sTesto = sTesto & vbNewLine & oRtbx1.Text
                                oRtbx1.Dispose()
                                Testo.Text = sTesto

                            ' The same join with two parts, so there is one separator between
                            ' them.
                            Case gsMenu_LibriDiTesto
                                Dim oRtbx0 As New RichTextBox() With {.Rtf = My.Resources._1040_IT_27_Libri_in_formato_elettronico}
                                Dim sTesto As String = oRtbx0.Text
                                oRtbx0.Dispose()
                                Dim oRtbx As New RichTextBox() With {
                                    .Rtf = My.Resources._1040_IT_25_Telebook_Cavazza
                                }
                                sTesto = sTesto & vbNewLine & oRtbx.Text
                                oRtbx.Dispose()
                                Testo.Text = sTesto

                            Case gsMenu_AudioLibriLettoreAudiolibri
                                Testo.Rtf = My.Resources._1040_IT_20_Lettore_Audiolibri

                            Case gsMenu_IscrivitiAlGruppoSuWinLucy
                                ' Inline text rather than a resource. The multi-line literal keeps
                                ' its line breaks and the leading spaces of each continuation
                                ' line, so those spaces appear in the text shown.
                                Testo.Text = "WinLucy Comunity.
                                         Esiste una lista di discussione di WinLucy. 
                                         Iscrivendosi, si ha l'accesso a una comunity nella quale verranno inserite informazioni riguardanti le novità di WinLucy.
                                         E possibile, inoltre, segnalare eventuali malfunzionamenti e proporre nuove idee.
                                         Per l'iscrizione è sufficiente dare conferma alla successiva richiesta di iscrizione al gruppo e rispondere alla mail di google con un messaggio vuoto.
                                         Una volta iscritti, per mandare un messaggio alla lista, basta scrivere all'indirizzo seguente:
                                         listautenti@gruppi.example
                                         Se si desidera annullare eventualmente l'iscrizione, basta inviare un messaggio vuoto all'indirizzo
                                         listautenti+unsubscribe@gruppi.example
                                         Notare che tra le parole listautenti e unsubscribe occorre mettere il segno più.
                                         Vi ringraziamo per il vostro supporto."


                            Case gsMenu_GamesBriscola
                                ' Assigned through Text rather than Rtf, so the resource is shown
                                ' as plain characters with no RTF parsing.
                                Testo.Text = My.Resources._1040_IT_22_Briscola

                            Case "CILP Feltre"
                                Testo.Rtf = My.Resources._1040_IT_23_CILP_Feltre

                            Case "Libro Parlato UIC"
                                Testo.Rtf = My.Resources._1040_IT_24_Libro_Parlato_UIC

                            Case gsMenu_IscrivitiAllaNewsLetterSuWinLucy
                                Testo.Rtf = My.Resources._1040_IT_26_NewsLetter_WinLucy

                            Case gsMenuTelebook
                                Testo.Rtf = My.Resources._1040_IT_25_Telebook_Cavazza

                            Case "Legenda Treccani"
                                ' A shared resource with no language prefix; the same entry
                                ' appears in every language block.
                                Testo.Rtf = My.Resources.LegendaTreccani

                            Case "Vocabolario Treccani"
                                ' Uses the _1040_IT_ resource, as every language block does for
                                ' this title.
                                Testo.Rtf = My.Resources._1040_IT_29_Vocabolario_Treccani

                            Case "Procedura abbonamento Adige"
                                Testo.Rtf = My.Resources.Procedura_Abbonamento_Adige

                            Case "Informativa servizi Winlucy"
                                Testo.Rtf = My.Resources.Informativa_accesso_Servizi_Winlucy

                        End Select


                    ' Same scheme as the IT block, with its own resources; the gs* cases match
                    ' their values in the current language.
                    Case "EN"
                        Select Case sRisorsaDaVisualizzare
                            Case gsMenu_ManualeLicenza
                                Testo.Rtf = My.Resources._1033_EN_00_License

                            Case gsMenu_ManualeRequisiti
                                Testo.Rtf = My.Resources._1033_EN_01_requirements

                            Case gsMenu_ManualeIntro
                                Testo.Rtf = My.Resources._1033_EN_02_Getting_started

                            Case gsMenu_Editor
                                Testo.Rtf = My.Resources._1033_EN_03_Editor

                            Case gsMenu_Rubrica
                                Testo.Rtf = My.Resources._1033_EN_04_Contacts

                            Case gsMenu_Agenda
                                Testo.Rtf = My.Resources._1033_EN_05_Agenda

                            Case gsMenu_MediaPlayer
                                Testo.Rtf = My.Resources._1033_EN_06_Media_Player

                            Case gsMenu_PostaElettronica
                                Testo.Rtf = My.Resources._1033_EN_07_Email

                            Case gsMenu_Internet
                                Testo.Rtf = My.Resources._1033_EN_08_Internet

                            Case gsMenu_Giochi
                                Testo.Rtf = My.Resources._1033_EN_09_Games

                            Case gsMenu_Obveza
                                Testo.Rtf = My.Resources._1033_EN_10_Obveza

                            Case gsMenu_FunzioniDiServizio
                                Testo.Rtf = My.Resources._1033_EN_11_Utilities

                            Case gsMenu_Impostazioni
                                Testo.Rtf = My.Resources._1033_EN_12_Settings

                            Case gsMenu_ManualeContatti
                                Testo.Rtf = My.Resources._1033_EN_13_Contacts

                            Case gsMenu_EsciDaWinLucy
                                Testo.Rtf = My.Resources._1033_EN_14_Exit

                            Case gsMenu_ManualeCronologiaAgg
                                Testo.Rtf = My.Resources._1033_EN_15_History

                            Case gsMsg_Privacy
                                Testo.Rtf = My.Resources._1033_EN_16_Privacy_email

                            Case gsMsg_Privacy2
                                Testo.Rtf = My.Resources._1033_EN_16_Privacy_generic_service


                            Case gsMenu_GestioneFile
                                Testo.Rtf = My.Resources._1033_EN_17_File_manager

                            Case gsMenu_Skype
                                Testo.Rtf = My.Resources._1033_EN_18_Skype

                            Case "Privacy Feltre"
                                Testo.Rtf = My.Resources._1033_EN_19_PrivacyFeltre

                            Case gsMenu_AudioLibri
                                ' The same three-part plain-text join as in the IT block.
                                Dim oRtbx0 As New RichTextBox() With {.Rtf = My.Resources._1033_EN_20_Daisybook_reader}
                                Dim sTesto As String = oRtbx0.Text
                                oRtbx0.Dispose()
                                Dim oRtbx As New RichTextBox() With {
                                    .Rtf = My.Resources._1033_EN_23_CILP_Feltre
                                }
                                sTesto = sTesto & vbNewLine & oRtbx.Text
                                oRtbx.Dispose()
                                Dim oRtbx1 As New RichTextBox() With {
                                    .Rtf = My.Resources._1033_EN_24_Libro_Parlato_UIC
                                }
                                sTesto = sTesto & vbNewLine & oRtbx1.Text
                                oRtbx1.Dispose()
                                Testo.Text = sTesto

                            Case gsMenu_LibriDiTesto
                                ' The same two-part join as in the IT block.
                                Dim oRtbx0 As New RichTextBox() With {.Rtf = My.Resources._1033_EN_27_Text_books}
                                Dim sTesto As String = oRtbx0.Text
                                oRtbx0.Dispose()
                                Dim oRtbx As New RichTextBox() With {
                                    .Rtf = My.Resources._1033_EN_25_Telebook_Cavazza
                                }
                                sTesto = sTesto & vbNewLine & oRtbx.Text
                                oRtbx.Dispose()
                                Testo.Text = sTesto

                            Case gsMenu_AudioLibriLettoreAudiolibri
                                Testo.Rtf = My.Resources._1033_EN_20_Daisybook_reader

                            Case gsMenu_IscrivitiAlGruppoSuWinLucy
                                Testo.Rtf = My.Resources._1033_EN_21_WinLucy_s_discussion_list

                            Case gsMenu_GamesBriscola
                                ' Plain Text assignment, as in the IT block, so no RTF parsing
                                ' takes place.
                                Testo.Text = My.Resources._1033_EN_22_Briscola

                            Case "CILP Feltre"
                                Testo.Rtf = My.Resources._1033_EN_23_CILP_Feltre

                            Case "Libro Parlato UIC"
                                Testo.Rtf = My.Resources._1033_EN_24_Libro_Parlato_UIC

                            Case gsMenu_IscrivitiAllaNewsLetterSuWinLucy
                                Testo.Rtf = My.Resources._1033_EN_26_NewsLetter_WinLucy

                            Case gsMenuTelebook
                                Testo.Rtf = My.Resources._1033_EN_25_Telebook_Cavazza

                            Case "Legenda Treccani"
                                Testo.Rtf = My.Resources.LegendaTreccani

                            Case "Vocabolario Treccani"
                                ' Same _1040_IT_ resource as in the IT block.
                                Testo.Rtf = My.Resources._1040_IT_29_Vocabolario_Treccani

                            Case "Procedura abbonamento Adige"
                                Testo.Rtf = My.Resources.Procedura_Abbonamento_Adige

                            Case "Informativa servizi Winlucy"
                                Testo.Rtf = My.Resources.Informativa_accesso_Servizi_Winlucy

                        End Select

                    ' HR block; a few cases below reuse resources with the _1040_IT_ prefix.
                    Case "HR"
                        Select Case sRisorsaDaVisualizzare
                            Case gsMenu_ManualeLicenza
                                Testo.Rtf = My.Resources._1050_HR_00_Licenca

                            Case gsMenu_ManualeRequisiti
                                Testo.Rtf = My.Resources._1050_HR_01_Zahtjevi

                            Case gsMenu_ManualeIntro
                                Testo.Rtf = My.Resources._1050_HR_02_Prvi_koraci

                            Case gsMenu_Editor
                                Testo.Rtf = My.Resources._1050_HR_03_Obrada_teksta

                            Case gsMenu_Rubrica
                                Testo.Rtf = My.Resources._1050_HR_04_Kontakti

                            Case gsMenu_Agenda
                                Testo.Rtf = My.Resources._1050_HR_05_Rokovnik

                            Case gsMenu_MediaPlayer
                                Testo.Rtf = My.Resources._1050_HR_06_Glazbeni_svirac

                            Case gsMenu_PostaElettronica
                                Testo.Rtf = My.Resources._1050_HR_07_E_posta

                            Case gsMenu_Internet
                                Testo.Rtf = My.Resources._1050_HR_08_Internet

                            Case gsMenu_Giochi
                                Testo.Rtf = My.Resources._1050_HR_09_Igre

                            Case gsMenu_Obveza
                                Testo.Rtf = My.Resources._1050_HR_10_Obveza

                            Case gsMenu_FunzioniDiServizio
                                Testo.Rtf = My.Resources._1050_HR_11_Usluzni_programi

                            Case gsMenu_Impostazioni
                                Testo.Rtf = My.Resources._1050_HR_12_Postavke

                            Case gsMenu_ManualeContatti
                                Testo.Rtf = My.Resources._1050_HR_13_Kontaktirajte_nas

                            Case gsMenu_EsciDaWinLucy
                                Testo.Rtf = My.Resources._1050_HR_14_Napusti_WinLucy

                            Case gsMenu_ManualeCronologiaAgg
                                Testo.Rtf = My.Resources._1050_HR_15_Povijest_azuriranja

                            Case gsMsg_Privacy
                                Testo.Rtf = My.Resources._1050_HR_16_Privatnost

                            Case gsMsg_Privacy2
                                Testo.Rtf = My.Resources._1050_HR_16_Privatnost2

                            Case gsMenu_GestioneFile
                                Testo.Rtf = My.Resources._1050_HR_17_Upravitelj_datoteka

                            Case gsMenu_Skype
                                Testo.Rtf = My.Resources._1050_HR_18_Skype

                            Case "Privacy Feltre"
                                ' Reuses the _1040_IT_ resource for this title.
                                Testo.Rtf = My.Resources._1040_IT_19_PrivacyFeltre

                            Case gsMenu_AudioLibri
                                Dim oRtbx0 As New RichTextBox() With {.Rtf = My.Resources._1050_HR_20_Reproduktor_DAISY_knjiga}
                                Dim sTesto As String = oRtbx0.Text
                                oRtbx0.Dispose()
                                Dim oRtbx As New RichTextBox() With {
                                    .Rtf = My.Resources._1050_HR_23_CILP_Feltre
                                }
                                sTesto = sTesto & vbNewLine & oRtbx.Text
                                oRtbx.Dispose()
                                Dim oRtbx1 As New RichTextBox() With {
                                    .Rtf = My.Resources._1050_HR_24_Libro_Parlato_UIC
                                }
                                sTesto = sTesto & vbNewLine & oRtbx1.Text
                                oRtbx1.Dispose()
                                Testo.Text = sTesto

                            Case gsMenu_LibriDiTesto
                                Dim oRtbx0 As New RichTextBox() With {.Rtf = My.Resources._1050_HR_27_Text_books}
                                Dim sTesto As String = oRtbx0.Text
                                oRtbx0.Dispose()
                                Dim oRtbx As New RichTextBox() With {
                                    .Rtf = My.Resources._1050_HR_25_Telebook_Cavazza
                                }
                                sTesto = sTesto & vbNewLine & oRtbx.Text
                                oRtbx.Dispose()
                                Testo.Text = sTesto

                            Case gsMenu_AudioLibriLettoreAudiolibri
                                Testo.Rtf = My.Resources._1050_HR_20_Reproduktor_DAISY_knjiga

                            Case gsMenu_IscrivitiAlGruppoSuWinLucy
                                ' Reuses the _1040_IT_ resource rather than one with the HR
                                ' prefix.
                                Testo.Rtf = My.Resources._1040_IT_21_Lista_discussione_su_WinLucy

                            Case gsMenu_GamesBriscola
                                ' Plain Text assignment, as in the other blocks.
                                Testo.Text = My.Resources._1050_HR_22_Briscola

                            Case "CILP Feltre"
                                Testo.Rtf = My.Resources._1050_HR_23_CILP_Feltre

                            Case "Libro Parlato UIC"
                                Testo.Rtf = My.Resources._1050_HR_24_Libro_Parlato_UIC

                            Case gsMenu_IscrivitiAllaNewsLetterSuWinLucy
                                Testo.Rtf = My.Resources._1050_HR_26_NewsLetter_WinLucy

                            Case gsMenuTelebook
                                Testo.Rtf = My.Resources._1050_HR_25_Telebook_Cavazza

                            Case "Legenda Treccani"
                                Testo.Rtf = My.Resources.LegendaTreccani

                            Case "Vocabolario Treccani"
                                Testo.Rtf = My.Resources._1040_IT_29_Vocabolario_Treccani

                            Case "Procedura abbonamento Adige"
                                Testo.Rtf = My.Resources.Procedura_Abbonamento_Adige

                            Case "Informativa servizi Winlucy"
                                Testo.Rtf = My.Resources.Informativa_accesso_Servizi_Winlucy
                        End Select

                    ' ES block, following the same case order and join pattern as the EN block.
                    Case "ES"
                        Select Case sRisorsaDaVisualizzare
                            Case gsMenu_ManualeLicenza
                                Testo.Rtf = My.Resources._1034_ES_00_Licencia

                            Case gsMenu_ManualeRequisiti
                                Testo.Rtf = My.Resources._1034_ES_01_Requisitos

                            Case gsMenu_ManualeIntro
                                Testo.Rtf = My.Resources._1034_ES_02_Introduccion

                            Case gsMenu_Editor
                                Testo.Rtf = My.Resources._1034_ES_03_Editor

                            Case gsMenu_Rubrica
                                Testo.Rtf = My.Resources._1034_ES_04_Libreta

                            Case gsMenu_Agenda
                                Testo.Rtf = My.Resources._1034_ES_05_Agenda

                            Case gsMenu_MediaPlayer
                                Testo.Rtf = My.Resources._1034_ES_06_Media_Player

                            Case gsMenu_PostaElettronica
                                Testo.Rtf = My.Resources._1034_ES_07_Correo_electronico

                            Case gsMenu_Internet
                                Testo.Rtf = My.Resources._1034_ES_08_Internet

                            Case gsMenu_Giochi
                                Testo.Rtf = My.Resources._1034_ES_09_Juegos

                            Case gsMenu_Obveza
                                Testo.Rtf = My.Resources._1034_ES_10_Obveza

                            Case gsMenu_FunzioniDiServizio
                                Testo.Rtf = My.Resources._1034_ES_11_Funciones_de_servicio

                            Case gsMenu_Impostazioni
                                Testo.Rtf = My.Resources._1034_ES_12_Configuraciones

                            Case gsMenu_ManualeContatti
                                Testo.Rtf = My.Resources._1034_ES_13_Contactos

                            Case gsMenu_EsciDaWinLucy
                                Testo.Rtf = My.Resources._1034_ES_14_Salir_de_WinLucy

                            Case gsMenu_ManualeCronologiaAgg
                                Testo.Rtf = My.Resources._1034_ES_15_Cronologia_actualizaciones

                            Case gsMsg_Privacy
                                Testo.Rtf = My.Resources._1034_ES_16_Privacidad

                            Case gsMsg_Privacy2
                                Testo.Rtf = My.Resources._1034_ES_16_Privacidad2

                            Case gsMenu_GestioneFile
                                Testo.Rtf = My.Resources._1034_ES_17_Gestion_de_ficheros

                            Case gsMenu_Skype
                                Testo.Rtf = My.Resources._1034_ES_18_Skype

                            Case "Privacy Feltre"
                                Testo.Rtf = My.Resources._1034_ES_19_PrivacyFeltre

                            Case gsMenu_AudioLibri
                                ' Three-part plain-text join; formatting of the three resources is
                                ' dropped.
                                Dim oRtbx0 As New RichTextBox() With {.Rtf = My.Resources._1034_ES_20_Lector_de_AudioLibros}
                                Dim sTesto As String = oRtbx0.Text
                                oRtbx0.Dispose()
                                Dim oRtbx As New RichTextBox() With {
                                    .Rtf = My.Resources._1034_ES_23_CILP_Feltre
                                }
                                sTesto = sTesto & vbNewLine & oRtbx.Text
                                oRtbx.Dispose()
                                Dim oRtbx1 As New RichTextBox() With {
                                    .Rtf = My.Resources._1034_ES_24_Libro_Parlato_UIC
                                }
                                sTesto = sTesto & vbNewLine & oRtbx1.Text
                                oRtbx1.Dispose()
                                Testo.Text = sTesto

                            Case gsMenu_LibriDiTesto
                                Dim oRtbx0 As New RichTextBox() With {.Rtf = My.Resources._1034_ES_27_Text_books}
                                Dim sTesto As String = oRtbx0.Text
                                oRtbx0.Dispose()
                                Dim oRtbx As New RichTextBox() With {
                                    .Rtf = My.Resources._1034_ES_25_Telebook_Cavazza
                                }
                                sTesto = sTesto & vbNewLine & oRtbx.Text
                                oRtbx.Dispose()
                                Testo.Text = sTesto

                            Case gsMenu_AudioLibriLettoreAudiolibri
                                Testo.Rtf = My.Resources._1034_ES_20_Lector_de_AudioLibros

                            Case gsMenu_IscrivitiAlGruppoSuWinLucy
                                Testo.Rtf = My.Resources._1034_ES_21_Lista_discussione_su_WinLucy

                            Case gsMenu_GamesBriscola
                                ' Plain Text assignment, as in the other blocks.
                                Testo.Text = My.Resources._1034_ES_22_Brisca

                            Case "CILP Feltre"
                                Testo.Rtf = My.Resources._1034_ES_23_CILP_Feltre

                            Case "Libro Parlato UIC"
                                Testo.Rtf = My.Resources._1034_ES_24_Libro_Parlato_UIC

                            Case gsMenu_IscrivitiAllaNewsLetterSuWinLucy
                                Testo.Rtf = My.Resources._1034_ES_26_NewsLetter_WinLucy

                            Case gsMenuTelebook
                                Testo.Rtf = My.Resources._1034_ES_25_Telebook_Cavazza

                            Case "Legenda Treccani"
                                Testo.Rtf = My.Resources.LegendaTreccani

                            Case "Vocabolario Treccani"
                                Testo.Rtf = My.Resources._1040_IT_29_Vocabolario_Treccani

                            Case "Procedura abbonamento Adige"
                                Testo.Rtf = My.Resources.Procedura_Abbonamento_Adige

                            Case "Informativa servizi Winlucy"
                                Testo.Rtf = My.Resources.Informativa_accesso_Servizi_Winlucy

                        End Select

                    ' FR block, with the same structure as the EN block.
                    Case "FR"
                        Select Case sRisorsaDaVisualizzare
                            Case gsMenu_ManualeLicenza
                                Testo.Rtf = My.Resources._1036_FR_00_Licence
                            Case gsMenu_ManualeRequisiti
                                Testo.Rtf = My.Resources._1036_FR_01_Conditions_dutilisation

                            Case gsMenu_ManualeIntro
                                Testo.Rtf = My.Resources._1036_FR_02_Introduction

                            Case gsMenu_Editor
                                Testo.Rtf = My.Resources._1036_FR_03_Editeur

                            Case gsMenu_Rubrica
                                Testo.Rtf = My.Resources._1036_FR_04_Rubrique

                            Case gsMenu_Agenda
                                Testo.Rtf = My.Resources._1036_FR_05_Agenda

                            Case gsMenu_MediaPlayer
                                Testo.Rtf = My.Resources._1036_FR_06_Media_Player

                            Case gsMenu_PostaElettronica
                                Testo.Rtf = My.Resources._1036_FR_07_Adresse_Electronique

                            Case gsMenu_Internet
                                Testo.Rtf = My.Resources._1036_FR_08_Internet

                            Case gsMenu_Giochi
                                Testo.Rtf = My.Resources._1036_FR_09_Jeux

                            Case gsMenu_Obveza
                                Testo.Rtf = My.Resources._1036_FR_10_Obveza

                            Case gsMenu_FunzioniDiServizio
                                Testo.Rtf = My.Resources._1036_FR_11_Fonctions_de_service

                            Case gsMenu_Impostazioni
                                Testo.Rtf = My.Resources._1036_FR_12_Paramètres

                            Case gsMenu_ManualeContatti
                                Testo.Rtf = My.Resources._1036_FR_13_Contacts

                            Case gsMenu_EsciDaWinLucy
                                Testo.Rtf = My.Resources._1036_FR_14_Quitter_WinLucy

                            Case gsMenu_ManualeCronologiaAgg
                                Testo.Rtf = My.Resources._1036_FR_15_Cronologia_aggiornamenti

                            Case gsMsg_Privacy
                                Testo.Rtf = My.Resources._1036_FR_16_Vie_privée

                            Case gsMsg_Privacy2
                                Testo.Rtf = My.Resources._1036_FR_16_Vie_privée2

                            Case gsMenu_GestioneFile
                                Testo.Rtf = My.Resources._1036_FR_17_Gestion_des_fichiers

                            Case gsMenu_Skype
                                Testo.Rtf = My.Resources._1036_FR_18_Skype

                            Case "Privacy Feltre"
                                Testo.Rtf = My.Resources._1036_FR_19_Vie_privée_Feltre

                            Case gsMenu_AudioLibri
                                ' Three-part plain-text join; formatting of the three resources is
                                ' dropped.
                                Dim oRtbx0 As New RichTextBox() With {.Rtf = My.Resources._1036_FR_20_Lecture_livres_audio}
                                Dim sTesto As String = oRtbx0.Text
                                oRtbx0.Dispose()
                                Dim oRtbx As New RichTextBox() With {
                                    .Rtf = My.Resources._1036_FR_23_CILP_Feltre
                                }
                                sTesto = sTesto & vbNewLine & oRtbx.Text
                                oRtbx.Dispose()
                                Dim oRtbx1 As New RichTextBox() With {
                                    .Rtf = My.Resources._1036_FR_24_Libro_Parlato_UIC
                                }
                                sTesto = sTesto & vbNewLine & oRtbx1.Text
                                oRtbx1.Dispose()
                                Testo.Text = sTesto

                            Case gsMenu_LibriDiTesto
                                Dim oRtbx0 As New RichTextBox() With {.Rtf = My.Resources._1036_FR_27_Text_books}
                                Dim sTesto As String = oRtbx0.Text
                                oRtbx0.Dispose()
                                Dim oRtbx As New RichTextBox() With {
                                    .Rtf = My.Resources._1036_FR_25_Telebook_Cavazza
                                }
                                sTesto = sTesto & vbNewLine & oRtbx.Text
                                oRtbx.Dispose()
                                Testo.Text = sTesto

                            Case gsMenu_AudioLibriLettoreAudiolibri
                                Testo.Rtf = My.Resources._1036_FR_20_Lecture_livres_audio

                            Case gsMenu_IscrivitiAlGruppoSuWinLucy
                                Testo.Rtf = My.Resources._1036_FR_21_Liste_des_discussions_sur_WinLucy

                            Case gsMenu_GamesBriscola
                                Testo.Text = My.Resources._1036_FR_22_Briscola

                            Case "CILP Feltre"
                                Testo.Rtf = My.Resources._1036_FR_23_CILP_Feltre

                            Case "Libro Parlato UIC"
                                Testo.Rtf = My.Resources._1036_FR_24_Libro_Parlato_UIC

                            Case gsMenu_IscrivitiAllaNewsLetterSuWinLucy
                                Testo.Rtf = My.Resources._1036_FR_26_NewsLetter_WinLucy

                            Case gsMenuTelebook
                                Testo.Rtf = My.Resources._1036_FR_25_Telebook_Cavazza

                            Case "Legenda Treccani"
                                Testo.Rtf = My.Resources.LegendaTreccani

                            Case "Vocabolario Treccani"
                                Testo.Rtf = My.Resources._1040_IT_29_Vocabolario_Treccani

                            Case "Procedura abbonamento Adige"
                                Testo.Rtf = My.Resources.Procedura_Abbonamento_Adige

                            Case "Informativa servizi Winlucy"
                                Testo.Rtf = My.Resources.Informativa_accesso_Servizi_Winlucy

                        End Select

                End Select


            Else
                ' Plain text passed in by the caller; an empty string leaves Testo blank.
                If sTestoDaVisualizzare <> "" Then
                    Testo.Text = sTestoDaVisualizzare
                End If
            End If
        End If

        ' Colours and font are applied with the whole text selected. The text is then deselected
        ' and the caret put at iPosizioneCursore (the start unless the caller gave a position),
        ' where reading and the braille line begin.
        Testo.SelectAll()
        Testo.ForeColor = giColoreTesto
        Testo.BackColor = giColoreSfondo

        ' The font and RightMargin decide where lines wrap. The wrapped lines are what
        ' GetLineFromCharIndex and getCurrentTesto1RowAtScreen treat as lines, so changing either
        ' one changes what braille and speech present as a single line.
        Testo.Font = New System.Drawing.Font("Lucida console", giCharSize, System.Drawing.FontStyle.Regular)
        ' RightMargin is measured in pixels; text wraps at giAvailableWndWidth whatever the box's
        ' own width.
        Testo.RightMargin = giAvailableWndWidth

        Testo.DeselectAll()
        ' A value past the end puts the caret after the last character; a negative value makes the
        ' setter throw.
        Testo.SelectionStart = iPosizioneCursore

        Testo.Focus()
    End Sub

    ''' <summary>
    ''' Moves the caret to the character under braille cell numCR, counted from 1, on the current
    ''' screen line; it then refreshes braille with the cursor there and speaks from the caret. The
    ''' target index + numCR - 1 is accepted only within index..index + sLine.Length - 1. With a
    ''' line starting at 120 and 40 characters long, numCR 5 moves to 124, while numCR 41 (160) does
    ''' nothing. An empty line accepts no cell.
    ''' </summary>
    Public Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)
        Dim index As Integer
        Dim sLine As String = ""
        Dim i As Integer = 0
        Dim iStartLine As Integer = -1
        Dim iEndLine As Integer = -1

        Dim cursorPosition As Integer

        ' Start of the caret's screen line; GetLineFromCharIndex then turns it into the line
        ' number that getCurrentTesto1RowAtScreen takes.
        index = Testo.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = Testo.GetLineFromCharIndex(index)

        ' Fills sLine with the text of that screen line, which bounds the range check below.
        getCurrentTesto1RowAtScreen(Testo, index, iCurrentVideoLine, sLine, i, iStartLine, iEndLine)

        'inizio linea in indice  =   index
        'fine linea              =   index+len(sLine)-1
        cursorPosition = index + numCR - 1

        Dim iLast As Integer = 0
        iLast = index + sLine.Length - 1
        If ((cursorPosition >= index) And (cursorPosition <= iLast)) Then
            Testo.SelectionStart = index + numCR - 1
            ' Clears any selection, so only a caret remains at the new position.
            Testo.DeselectAll()
            ' The braille cursor is shown at column numCR - 1, the cell just pressed.
            Braille.BrailleOutString(sLine, Len(sLine), True, numCR - 1, -1, -1)
            ' Speech receives the whole text from the caret onward.
            Speech.SayCar(Testo.Text.Substring(Testo.SelectionStart))
        End If
    End Sub

    ''' <summary>
    ''' Selects the word under braille cell numCR on the current screen line and announces it. It
    ''' uses the same range check as OnCRMoveCursorRtbReadOnly, then GetParolaAlCursoreFromRTB for
    ''' the word's bounds. With a line starting at 200 and a word at 205..209, Testo.Select(205, 5)
    ''' is made and braille shows the cursor at column 9, with marks from 5 to 9.
    ''' </summary>
    Public Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)

        Dim index As Integer
        Dim sLine As String = ""
        Dim i As Integer = 0
        Dim iStartLine As Integer = -1
        Dim iEndLine As Integer = -1

        Dim cursorPosition As Integer
        Dim iEndCursorPosition As Integer
        Dim iStartCursorPosition As Integer
        Dim parola As String

        index = Testo.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = Testo.GetLineFromCharIndex(index)

        getCurrentTesto1RowAtScreen(Testo, index, iCurrentVideoLine, sLine, i, iStartLine, iEndLine)

        'inizio linea in indice  =   index
        'fine linea              =   index+len(sLine)-1
        cursorPosition = index + numCR - 1


        Dim iLast As Integer = 0
        iLast = index + sLine.Length - 1
        If ((cursorPosition >= index) And (cursorPosition <= iLast)) Then

            Testo.SelectionStart = index + numCR - 1
            parola = ""
            ' The word's bounds come back as inclusive indexes into Testo; the block below runs
            ' only when the end is not below the start.
            GetParolaAlCursoreFromRTB(Testo, parola, iStartCursorPosition, iEndCursorPosition)

            If iEndCursorPosition >= iStartCursorPosition Then
                Testo.DeselectAll()
                ' The length is end - start + 1 because both bounds are inclusive.
                Testo.Select(iStartCursorPosition, iEndCursorPosition - iStartCursorPosition + 1)
                'Notearita avviene scrittura in modalit testo anche se non conviene
                Braille.BrailleOutString(sLine, Len(sLine), True, iEndCursorPosition - index, iStartCursorPosition - index, iEndCursorPosition - index)
                sSelectedText = Testo.SelectedText.ToString()
                ' Same rule as Testo_KeyUp: a double click that yields the selection already
                ' announced stays silent.
                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText
                    If sSelectedText <> "" Then
                        ' The selected text is followed by the gsMsg_SpazioSelezionato message; an
                        ' empty selection gives gsMsg_NienteSelezionato instead.
                        SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
                    Else
                        SayString(gsMsg_NienteSelezionato, 1)
                    End If

                    'scroll orizzontale
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Overrides the stored line index. Testo_KeyUp, the braille-cell handlers and
    ''' UpdatePositionDuringAutoRead recompute it, so a value set here lasts only until one of those
    ''' runs.
    ''' </summary>
    Public Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub
    ''' <summary>
    ''' Returns the line index as last computed or set.
    ''' </summary>
    Public Function GetCurrentVideoLine() As Integer
        Return iCurrentVideoLine
    End Function

    Public Sub SetStartSel(ByVal n As Integer)
        inizioSelezione = n
    End Sub

    Public Sub SetEndSel(ByVal n As Integer)
        fineSelezione = n
    End Sub

    ''' <summary>
    ''' Swallows every key combination that includes Alt: returning True marks it as handled, so it
    ''' goes no further than this method. The Alt key itself is handled in Testo_PreviewKeyDown as
    ''' Keys.Menu, where it opens the menu.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        If (keyData And Keys.Alt) = Keys.Alt Then
            ' Do nothing on Alt+anything
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If

    End Function

    ''' <summary>
    ''' Function keys and Alt act here, before the text box handles the key. Navigation and reading
    ''' keys call StopAutoRead first, so automatic reading does not keep moving the caret. F9 to F12
    ''' change the speech volume and rate without stopping reading and speak the new value.
    ''' </summary>
    Private Sub Testo_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Testo.PreviewKeyDown

        Dim i As Integer = 0
        Select Case e.KeyCode
            Case Keys.F2
                StopAutoRead()
                ' F2 and F3 share stringaRicerca with the menu's find entries.
                Trova(Testo, stringaRicerca)
                Exit Sub
            Case Keys.F3
                StopAutoRead()
                TrovaSuccessivo(Testo, stringaRicerca)
                Exit Sub
            Case Keys.F5
                ' Two DoEvents calls let pending messages run after stopping and before the new
                ' reading starts; one more follows once it has begun.
                StopAutoRead()
                Application.DoEvents()
                Application.DoEvents()
                ' Starts automatic reading from the caret, passing autoReadMode and the range
                ' fields that UpdatePositionDuringAutoRead later reads.
                LeggiDalCursoreAllaFine(Me, Testo, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                Application.DoEvents()
                Exit Sub
            Case Keys.F6
                StopAutoRead()
                ' F6 and F7 move by sentence through the same helpers that the Vai submenu uses.
                VaiAllaFrasePrecedente(Testo)
                Exit Sub

            Case Keys.F7
                StopAutoRead()
                VaiAllaFraseSuccessiva(Testo)
                Exit Sub

            Case Keys.F9
                AbbassaVolumeSintesi()
                ' The value is read back from the shared volumeSintesi after the change, so the
                ' number spoken is the new level.
                SayString(gsMsg_Volume & " " & volumeSintesi, 0)
                Exit Sub
            Case Keys.F10
                AlzaVolumeSintesi()
                SayString(gsMsg_Volume & " " & volumeSintesi, 0)
                Exit Sub
            Case Keys.F11
                AbbassaVelocitaSintesi()
                SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)
                Exit Sub
            Case Keys.F12
                AlzaVelocitaSintesi()
                SayString(gsMsg_Velocita & " " & velocitaSintesi, 0)
                Exit Sub

            ' Pressing Ctrl alone stops automatic reading and does nothing else.
            Case Keys.ControlKey
                StopAutoRead()
                Exit Sub

            ' Keys.Menu is the Alt key. The Do loop is the menu: the main list is shown, and
            ' Escape or the Indietro entry in a submenu goes back to the main list through
            ' Continue Do. Every other choice ends with Exit Sub, Exit Do or Me.Close.
            Case Keys.Menu
                StopAutoRead()
                Do
                    Dim oVisSelString As New SelezionaStringaInLista
                    oVisSelString.sLabel = gsMsg_SelezionaSpazio
                    i = 0
                    ' Copies the list one element at a time, growing stringhe with ReDim Preserve.
                    ' The index i, not str, picks each element; both walk the list in the same
                    ' order.
                    For Each str As String In Elenco_Menu_VisualizzaTesto
                        ReDim Preserve oVisSelString.stringhe(i)
                        oVisSelString.stringhe(i) = Elenco_Menu_VisualizzaTesto(i)
                        i = i + 1
                    Next
                    oVisSelString.ShowDialog()
                    ' Escape on the main list leaves the menu without doing anything.
                    If oVisSelString.escape Then
                        Exit Sub
                    End If

                    Dim sScelta As String = oVisSelString.sResult

                    ' Created on every pass and used by whichever of the Vai and Leggi submenus is
                    ' chosen, so each pass starts from a fresh list.
                    Dim oVisVaiSelString As New SelezionaStringaInLista
                    Select Case sScelta
                        Case gsMenu_Visualizza_TornaAlTesto
                            Testo.Focus()
                            Exit Sub
                        ' Navigation submenu; each of its actions works on Testo and then leaves
                        ' the menu.
                        Case gsMenu_Vai
                            oVisVaiSelString.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each str As String In Elenco_Menu_VisualizzaTesto_Vai
                                ReDim Preserve oVisVaiSelString.stringhe(i)
                                oVisVaiSelString.stringhe(i) = Elenco_Menu_VisualizzaTesto_Vai(i)
                                i = i + 1
                            Next
                            oVisVaiSelString.ShowDialog()
                            If oVisVaiSelString.escape Then
                                Continue Do
                            End If

                            Dim sSceltaVai As String = oVisVaiSelString.sResult
                            ' Choices are matched against the gs* menu strings, so the list items
                            ' and these cases must hold the same text.
                            Select Case sSceltaVai
                                Case gsMenu_Trova
                                    Trova(Testo, stringaRicerca)
                                    Exit Sub
                                Case gsMenu_TrovaSuccessivo
                                    TrovaSuccessivo(Testo, stringaRicerca)
                                    Exit Sub
                                Case gsMenu_FrasePrec
                                    VaiAllaFrasePrecedente(Testo)
                                    Exit Sub
                                Case gsMenu_FraseSucc
                                    VaiAllaFraseSuccessiva(Testo)
                                    Exit Sub
                                Case gsMenu_ParagrafoPrec
                                    VaiAlParagrafoPrecedente()
                                    Exit Sub
                                Case gsMenu_ParagrafoSucc
                                    VaiAlParagrafoSuccessivo()
                                    Exit Sub
                                Case gsMenu_PaginaPrec
                                    VaiAllaPaginaPrecedente()
                                    Exit Sub
                                Case gsMenu_PaginaSucc
                                    VaiAllaPaginaSuccessiva()
                                    Exit Sub
                                Case gsMenu_Indietro
                                    ' Indietro returns to the main list instead of closing the
                                    ' menu.
                                    Continue Do
                                Case Else
                                    Exit Sub
                            End Select
                        ' Reading submenu. The two range-reading choices stop any current reading
                        ' and start the new one with the same DoEvents pattern as F5.
                        Case gsMenu_Leggi
                            oVisVaiSelString.sLabel = gsMsg_SelezionaSpazio
                            i = 0
                            For Each str As String In Elenco_Menu_VisualizzaTesto_Leggi
                                ReDim Preserve oVisVaiSelString.stringhe(i)
                                oVisVaiSelString.stringhe(i) = Elenco_Menu_VisualizzaTesto_Leggi(i)
                                i = i + 1
                            Next
                            oVisVaiSelString.ShowDialog()
                            If oVisVaiSelString.escape Then
                                Continue Do
                            End If

                            Dim sSceltaVai As String = oVisVaiSelString.sResult
                            Select Case sSceltaVai
                                Case gsMenu_LeggiTestoSel
                                    LeggiIlTestoSelezionato(Testo)
                                    Exit Sub
                                Case gsMenu_LeggiDaInizioAlCursore
                                    StopAutoRead()
                                    Application.DoEvents()
                                    Application.DoEvents()
                                    LeggiDallInizioAlCursore(Me, Testo, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                    Application.DoEvents()
                                    Exit Sub
                                Case gsMenu_LeggiDaCursoreAllaFine
                                    StopAutoRead()
                                    Application.DoEvents()
                                    Application.DoEvents()
                                    LeggiDalCursoreAllaFine(Me, Testo, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                    Application.DoEvents()
                                    Exit Sub
                                Case gsMenu_LeggiFraseCorrente
                                    LeggiFraseCorrente(Testo)
                                    Exit Sub
                                Case gsMenu_Indietro
                                    Continue Do
                                Case Else
                                    Exit Sub
                            End Select
                        ' Printing first asks for a font size, where -1 cancels, and then for a
                        ' printer, where an empty name cancels; a cancel at either step leaves the
                        ' menu. Both choices are kept in the shared settings and saved, then the
                        ' whole text of Testo, not just a selection, is printed.
                        Case gsMenu_StampaInNero
                            Dim iDimensioneStampa As Integer = StampaInNero.SelezionaDimensioneFontPerStampaInNero()
                            If iDimensioneStampa <> -1 Then
                                giFontSizeStampaInNero = iDimensioneStampa
                                Dim sStampante As String = StampaInNero.SelezionaStampanteInNero()
                                If sStampante <> "" Then
                                    gsNomeStampanteInNero = sStampante
                                    ' Saved before printing, so the chosen size and printer
                                    ' persist even if printing fails.
                                    Call SaveBlackPrintSettings(NOMEFILE_BLACK_PRINT_SETTINGS)
                                    Dim oMsg As Messaggio = New Messaggio
                                    ' The result only decides which message is shown; Exit Do then
                                    ' ends the handler.
                                    If StampaInNero.StampaTestoInNero(sStampante, Testo.Text, -1) Then
                                        oMsg.sLabel = gsMsg_StampaInNeroTestoInviatoAllaStampante & gsMsg_SpazioPremiInvio
                                    Else
                                        oMsg.sLabel = gsMsg_StampaInNeroErroreInvioTestoAllaStampante & gsMsg_SpazioPremiInvio
                                    End If
                                    oMsg.ShowDialog()
                                    Exit Do
                                Else

                                    ' No printer chosen: the menu ends without saving or printing.
                                    Exit Sub
                                End If
                            Else
                                Exit Sub
                            End If

                        ' Closes the form directly.
                        Case gsMenu_Esci
                            Me.Close()
                            Exit Sub
                        Case Else
                            Exit Sub
                    End Select
                Loop
            ' Every other key is left to the text box.
            Case Else
                Exit Sub

        End Select
    End Sub


    ''' <summary>
    ''' Runs after every key in Testo to voice the new position. Braille always gets the caret's
    ''' screen line first. A changed selection is spoken and ends the handler. Otherwise Home, End
    ''' and Left/Right, with their modifiers, choose what to say, and every other key falls to
    ''' RigaCorrente, which speaks the line only when the caret's line index has changed.
    ''' </summary>
    Private Sub Testo_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Testo.KeyUp

        Dim index As Integer
        Dim sLine As String = ""
        Dim i As Integer = 0
        Dim iStartLine As Integer = -1
        Dim iEndLine As Integer = -1

        Dim parola As String


        index = Testo.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = Testo.GetLineFromCharIndex(index)

        getCurrentTesto1RowAtScreen(Testo, index, iCurrentVideoLine, sLine, i, iStartLine, iEndLine)

        ' The offsets are made relative to the line start so braille can mark the selection within
        ' the displayed line; i is the cursor column.
        Braille.BrailleOutString(sLine, Len(sLine), True, i, iStartLine - index, iEndLine - index)

        sSelectedText = Testo.SelectedText.ToString()
        ' A new selection takes precedence over the key-specific messages below. When the
        ' selection is cleared, the change is recorded silently and the handler still stops here.
        If sSelectedText <> sSelectedTextOld Then
            sSelectedTextOld = sSelectedText
            If sSelectedText <> "" Then
                'Notearita avviene lettura anche senza sintesi
                SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
            End If
            ' Keeps the line index in step, so a following key on the same line does not read the
            ' whole line.
            If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                iCurrentVideoLineOld = iCurrentVideoLine
            End If
            Exit Sub
        End If

        Select Case e.KeyCode
            Case Keys.Home

                ' Shift+Home reaches this point only when the selection did not change, for
                ' example when the caret is already at the line start; it then falls to the line
                ' rule.
                If (Control.ModifierKeys And (Keys.Shift)) = Keys.Shift Then
                    GoTo RigaCorrente
                ElseIf (Control.ModifierKeys And (Keys.Control)) = Keys.Control Then

                    ' Ctrl+Home announces the start of the document. Updating iCurrentVideoLineOld
                    ' keeps the next key from also reading the new line.
                    SayString(gsMsg_InizioDocumento, 1)
                    If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                Else
                    ' Plain Home stays on the same line, so only the position message is spoken.
                    SayString(gsMsg_InizioRiga, 1)
                    If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                End If
            Case Keys.End

                ' Same pattern as Home: Shift goes to the line rule, Ctrl speaks the
                ' end-of-document message and a plain End speaks the end-of-line message.
                If (Control.ModifierKeys And (Keys.Shift)) = Keys.Shift Then
                    GoTo RigaCorrente
                ElseIf (Control.ModifierKeys And (Keys.Control)) = Keys.Control Then

                    SayString(gsMsg_FineDocumento, 1)
                    If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If

                Else
                    SayString(gsMsg_FineRiga, 1)
                    If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                End If

            Case Keys.Left, Keys.Right
                If (Control.ModifierKeys And (Keys.Shift)) = Keys.Shift Then
                    GoTo RigaCorrente
                ElseIf (Control.ModifierKeys And (Keys.Control)) = Keys.Control Then

                    ' Ctrl+Left/Right speaks the word that GetParolaCorrente returns at the caret;
                    ' an empty result falls back to the line rule.
                    parola = GetParolaCorrente(Testo)
                    Select Case parola
                        Case ""
                            GoTo RigaCorrente
                        Case Else
                            SayString(parola, 1)
                            If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                    End Select
                Else
                    ' A plain arrow speaks the character now at the caret. At the end of the text
                    ' there is no character, so the line rule is used: with 50 characters, a caret
                    ' at 50 goes to RigaCorrente.
                    If Testo.SelectionStart < Testo.TextLength Then
                        SayCar(Testo.Text(Testo.SelectionStart))
                        If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                            iCurrentVideoLineOld = iCurrentVideoLine
                        End If
                    Else
                        GoTo RigaCorrente
                    End If
                End If
            Case Else
                ' Up, Down, Page Up, Page Down and every other key use the line rule.
                GoTo RigaCorrente
        End Select
        Exit Sub

RigaCorrente:
        If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
            iCurrentVideoLineOld = iCurrentVideoLine
            If ((sLine = "") Or (sLine = vbCr) Or (Trim(sLine) = "") Or (sLine = vbLf)) Then
                SayString(gsMsg_RigaVuota, 1)
                Exit Sub
            End If
            SayString(sLine, 1)
        End If
    End Sub

    ''' <summary>
    ''' Sends the caret's screen line to braille and speaks it unconditionally, without the
    ''' iCurrentVideoLineOld check; VisualizzaTesto_Shown uses it when no automatic reading starts.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()

        Dim index As Integer
        Dim sLine As String = ""
        Dim i As Integer = 0
        Dim iStartLine As Integer = -1
        Dim iEndLine As Integer = -1


        index = Testo.GetFirstCharIndexOfCurrentLine()
        iCurrentVideoLine = Testo.GetLineFromCharIndex(index)

        getCurrentTesto1RowAtScreen(Testo, index, iCurrentVideoLine, sLine, i, iStartLine, iEndLine)

        Braille.BrailleOutString(sLine, Len(sLine), True, i, iStartLine - index, iEndLine - index)

        SayString(sLine, 1)

    End Sub
    ''' <summary>
    ''' Every character key typed in Testo stops automatic reading. Enter (13) and Escape (27) set
    ''' DialogResult, which ends the form when it was opened with ShowDialog.
    ''' </summary>
    Private Sub Testo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Testo.KeyPress

        StopAutoRead()
        If e.KeyChar = ChrW(Keys.Enter) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Exit Sub
        ElseIf e.KeyChar = ChrW(Keys.Escape) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If

    End Sub

    ''' <summary>
    ''' Form-level handler that closes the form on Enter or Escape when the key press is raised on
    ''' the form itself.
    ''' </summary>
    Private Sub VisualizzaTesto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            Me.Close()
        ElseIf e.KeyChar = ChrW(Keys.Escape) Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Testo_Enter and Testo_GotFocus both publish Testo and this form in the shared
    ''' CurrentControlRTB_ReadOnly and CurrentMe. Testo_LostFocus and Testo_Leave clear them, so the
    ''' two point at this form only while Testo holds focus.
    ''' </summary>
    Private Sub Testo_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Testo.Enter
        CurrentControlRTB_ReadOnly = Testo
        CurrentMe = Me
    End Sub


    Private Sub Testo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Testo.GotFocus
        CurrentControlRTB_ReadOnly = Testo
        CurrentMe = Me
    End Sub

    ''' <summary>
    ''' Either of the two leaving events clears both values, whichever arrives first.
    ''' </summary>
    Private Sub Testo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Testo.LostFocus
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub

    Private Sub Testo_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Testo.Leave
        CurrentControlRTB_ReadOnly = Nothing
        CurrentMe = Nothing
    End Sub

    ''' <summary>
    ''' Follows speech during automatic reading: iPos is an offset from autoReadStartPosition, and
    ''' iLenght is the length of the part just reached. The caret moves to start + iPos, a word is
    ''' highlighted when gbAutoReadModeKaraoke is set, and braille is refreshed only when the line
    ''' changes. Once iPos + iLenght reaches autoReadEndPosition, the method waits for speech to
    ''' finish and stops reading. Calls that arrive after StopAutoRead do nothing.
    ''' </summary>
    Public Sub UpdatePositionDuringAutoRead(ByVal iPos As Long, ByVal iLenght As Long)
        Dim index As Integer
        If autoReadMode = True Then
            ' A start of 300 with iPos 12 puts the caret at 312.
            index = autoReadStartPosition + CInt(iPos)
            ' Positions at or past the end of the text skip the caret and braille update but still
            ' go through the end check below.
            If index < Testo.Text.Length Then
                Testo.SelectionStart = index
                Dim x As Integer
                If gbAutoReadModeKaraoke Then
                    ' Highlights from index up to, but not including, the next whitespace
                    ' character or the end of the text. In "hello world" with start 0, iPos 6
                    ' gives index 6; x runs from 7 to 11, and Select(6, 5) covers "world". With
                    ' iPos 0, x stops at the space (5) and five characters are selected. The scan
                    ' begins at index + 1, so the first character is always included.
                    Try
                        x = index + 1
                        Do While x < Testo.Text.Length
                            If Char.IsWhiteSpace(Testo.Text.Substring(x, 1)) Then
                                Exit Do
                            End If
                            x = x + 1
                        Loop
                        Testo.Select(index, x - index)
                    Catch ex As Exception
                    End Try
                End If

                ' Braille is rebuilt only when the spoken position enters a new screen line, not
                ' for every word.
                iCurrentVideoLine = Testo.GetLineFromCharIndex(index)
                If (iCurrentVideoLine <> iCurrentVideoLineOld) Then
                    iCurrentVideoLineOld = iCurrentVideoLine

                    If useBraille Then
                        Dim sRigaBraille As String
                        Dim iColonnaCursore As Integer
                        Dim iStartRowAtScreen As Integer = -1
                        Dim iEndRowAtScreen As Integer = -1

                        ' The caret already sits at the new index, so the caret's line start is
                        ' the start of the line being read.
                        index = Testo.GetFirstCharIndexOfCurrentLine()

                        sRigaBraille = ""
                        iColonnaCursore = 0
                        iStartRowAtScreen = -1
                        iEndRowAtScreen = -1

                        getCurrentTesto1RowAtScreen(Testo, index, iCurrentVideoLine, sRigaBraille, iColonnaCursore, iStartRowAtScreen, iEndRowAtScreen)

                        Application.DoEvents()
                        Braille.BrailleOutString(sRigaBraille, Len(sRigaBraille), True, iColonnaCursore, iStartRowAtScreen - index, iEndRowAtScreen - index)
                    End If
                End If
            End If
            ' iPos 90 with iLenght 10, against an end value of 100, ends reading. The loop pumps
            ' messages, so the form stays responsive, until Common.sintesi.WaitUntilDone(1)
            ' returns True; StopAutoRead then clears the mode.
            If CInt(iPos) + CInt(iLenght) >= autoReadEndPosition Then
                Do
                    Application.DoEvents()
                Loop Until Common.sintesi.WaitUntilDone(1)
                StopAutoRead()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears autoReadMode, so later UpdatePositionDuringAutoRead calls are ignored, and stops
    ''' speech when speech output is on. Calling it when nothing is being read only stops speech.
    ''' </summary>
    Public Sub StopAutoRead()
        If autoReadMode = True Then
            autoReadMode = False
        End If
        If useSpeech = True Then
            StopSpeech()
        End If
    End Sub

    ''' <summary>
    ''' Runs once the form is visible. It either starts automatic reading from the caret that
    ''' VisualizzaTesto_Load placed or, without it, voices the caret's line once; it then activates
    ''' the form.
    ''' </summary>
    Private Sub VisualizzaTesto_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If bFullScreen = True Then
            ' Maximizes through statoForm when the shared bFullScreen setting is on.
            statoForm.Maximize(Me)
        End If
        If bLetturaAutomatica = True Then
            StopAutoRead()
            Application.DoEvents()
            Application.DoEvents()
            ' Load left the caret at iPosizioneCursore, so automatic reading at opening starts
            ' there: from the top unless the caller gave a position.
            LeggiDalCursoreAllaFine(Me, Testo, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
            Application.DoEvents()
        Else
            ' Without automatic reading, the starting line is shown on braille and spoken once.
            UpdateFirstRowOnBS()
        End If
        Me.Activate()
    End Sub

End Class
