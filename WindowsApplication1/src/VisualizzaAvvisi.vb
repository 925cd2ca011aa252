' Shows a read-only document in the Testo rich text box and drives speech and braille output as
' the user moves through it. Load fills Testo from one of three public inputs set before the form
' opens: a file path, a resource key chosen per interface language, or literal text. Shown then
' either starts automatic reading or announces the first row. The key handlers keep
' iCurrentVideoLine and iCurrentVideoLineOld in step, so a row is spoken only when the caret
' reaches a new displayed line. While autoReadMode is set, the public UpdatePositionDuringAutoRead
' moves the caret along with the speech, and StopAutoRead runs before nearly every navigation or
' reading key.
Imports System.Windows.Forms
Imports System.IO


Public Class VisualizzaAvvisi
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm
    ''' <summary>
    ''' Used only in Shown, to maximise the form when bFullScreen is set.
    ''' </summary>
    Dim statoForm As FormState = New FormState
    ''' <summary>
    ''' Set by whoever opens the form before showing it. When True, Shown reads from the caret to
    ''' the end; the caret is at 0 after Load. When False, Shown only announces the first row.
    ''' </summary>
    Public bLetturaAutomatica As Boolean = False
    ''' <summary>
    ''' This class only ever assigns False to it, in StopAutoRead. It is handed, together with the
    ''' two positions below, to Common's reading routines. UpdatePositionDuringAutoRead does nothing
    ''' while it is False, so clearing it stops the caret from following the voice.
    ''' </summary>
    Private autoReadMode As Boolean = False
    ''' <summary>
    ''' The start position is the character index that speech offsets are added to in
    ''' UpdatePositionDuringAutoRead. The end position is compared with offset plus length to detect
    ''' the end of the read span. Apart from their initial 0, this class only passes them to
    ''' Common's reading routines.
    ''' </summary>
    Private autoReadStartPosition As Integer = 0
    Private autoReadEndPosition As Integer = 0

    ''' <summary>
    ''' Three alternative inputs, checked in this order by Load. A non-empty file name wins over a
    ''' resource key, which wins over literal text, and the others are then ignored. If all three
    ''' are empty, Testo stays blank.
    ''' </summary>
    Public sNomeFileDaVisualizzare As String = ""
    Public sRisorsaDaVisualizzare As String = ""
    Public sTestoDaVisualizzare As String = ""

    ''' <summary>
    ''' iCurrentVideoLine is the displayed line holding the caret, recomputed on each key release,
    ''' routing call and automatic-reading step. iCurrentVideoLineOld is the last line the user has
    ''' been told about. Testo_KeyUp speaks a row only when the two differ. Paths that already
    ''' announce something copy the current line into the old one, so the same row is not read again
    ''' on the next key.
    ''' </summary>
    Private iCurrentVideoLine As Integer = 0
    Private iCurrentVideoLineOld As Integer = 0
    ''' <summary>
    ''' The selection is announced only when Testo.SelectedText differs from sSelectedTextOld.
    ''' Repeating a key that leaves the selection unchanged therefore says nothing about it.
    ''' </summary>
    Private sSelectedText As String = ""
    Private sSelectedTextOld As String = ""
    Private inizioSelezione As Integer = 0
    Private fineSelezione As Integer = 0

    ''' <summary>
    ''' One search string is shared by F2, F3 and the matching menu entries; the same field is
    ''' handed to both Common.Trova and Common.TrovaSuccessivo.
    ''' </summary>
    Private stringaRicerca As String = ""
    ''' <summary>
    ''' Set True only when Escape is typed inside Testo, in Testo_KeyPress. Enter and the form-level
    ''' key handler close the form without touching it, so it tells an Escape in the text box apart
    ''' from the other ways of closing.
    ''' </summary>
    Public escape As Boolean = False


    ''' <summary>
    ''' Runs before Shown, so the file name, resource key or text must be assigned before the form
    ''' is displayed. Whatever the source, the closing block formats the whole text the same way and
    ''' puts the caret at 0.
    ''' </summary>
    Private Sub VisualizzaAvvisi_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form takes the global text and background colours here; Testo receives the same
        ' colours again once its text is in place.
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        Testo.Clear()
        If sNomeFileDaVisualizzare <> "" Then
            Dim sFileExt As String = ""
            ' The extension is lower-cased before comparison, so upper- and lower-case spellings
            ' of the same extension take the same branch.
            sFileExt = File.GetFileExtension(sNomeFileDaVisualizzare).ToLower
            ' An .rtf file is loaded as rich text, while .txt and .bra files are read as plain
            ' text through LeggiTestoSemplice. Any other extension closes the form. An exception
            ' while loading also closes the form, and the exception itself is not reported.
            If sFileExt = ".rtf" Then
                Try
                    Testo.Clear()
                    Testo.LoadFile(sNomeFileDaVisualizzare, RichTextBoxStreamType.RichText)
                Catch ex As Exception
                    Me.Close()
                End Try
            ElseIf sFileExt = ".txt" Or sFileExt = ".bra" Then
                Try
                    Testo.Clear()
                    Testo.Text = LeggiTestoSemplice(sNomeFileDaVisualizzare.ToString)
                Catch ex As Exception
                    Me.Close()
                End Try
            Else
                Me.Close()
            End If
            ' The caption is the localised prefix followed by the path exactly as it was passed
            ' in.
            Me.Text = gsMsg_LetturaSpazio & sNomeFileDaVisualizzare.ToString
        ElseIf sRisorsaDaVisualizzare <> "" Then

            ' The outer Select picks a language block by gsLanguageName. Only IT, EN, HR, ES and
            ' FR are handled, so any other code leaves Testo empty. Inside each block,
            ' sRisorsaDaVisualizzare is matched against the localised caption globals or fixed
            ' literal keys. Select Case tests its cases from top to bottom, so if two captions
            ' held the same text the earlier case would win. An unmatched key also leaves Testo
            ' empty.
            Select Case gsLanguageName

                Case "IT"

                    Select Case sRisorsaDaVisualizzare
                        ' Most cases assign an embedded resource to Testo.Rtf, so its RTF
                        ' formatting is parsed and displayed. The closing block of Load then
                        ' reapplies colours and font over the whole text.
                        Case gsMenu_ManualeLicenza
                            Testo.Rtf = My.Resources._1040_IT_00_Licenza
                        Case gsMenu_ManualeRequisiti
                            Testo.Rtf = My.Resources._1040_IT_01_Requisiti
                        Case gsMenu_ManualeIntro
                            Testo.Rtf = My.Resources._1040_IT_02_Introduzione
                        Case gsMenu_Editor
                            Testo.Rtf = My.Resources._1040_IT_03_Editor
                        ' Here "Organizer" and "Media" are matched as literal keys. The other
                        ' language blocks instead match gsMenu_Rubrica, gsMenu_Agenda and
                        ' gsMenu_MediaPlayer.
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

                        ' A combined topic. Each RTF resource is loaded into a throwaway
                        ' RichTextBox only to read back its plain Text. The pieces are joined as
                        ' part1 CR LF part2 CR LF part3 and assigned to Testo.Text, so the result
                        ' carries no RTF formatting. Each helper box is disposed once its text has
                        ' been taken.
                        Case gsMenu_AudioLibri
                            Dim rctbAudiolibriIniziale As RichTextBox = New System.Windows.Forms.RichTextBox
                            rctbAudiolibriIniziale.Rtf = My.Resources._1040_IT_20_Lettore_Audiolibri
                            Dim sAudiolibri As String = rctbAudiolibriIniziale.Text
                            Dim rctbAudiolibriCilp As New RichTextBox
                            rctbAudiolibriCilp.Rtf = My.Resources._1040_IT_23_CILP_Feltre
                            sAudiolibri = sAudiolibri & vbCr & vbLf & rctbAudiolibriCilp.Text
                            Dim rctbAudiolibriUIC As New RichTextBox
                            rctbAudiolibriUIC.Rtf = My.Resources._1040_IT_24_Libro_Parlato_UIC
                            sAudiolibri = sAudiolibri & vbCr & vbLf & rctbAudiolibriUIC.Text
                            rctbAudiolibriIniziale.Dispose() : rctbAudiolibriCilp.Dispose() : rctbAudiolibriUIC.Dispose()
                            Testo.Text = sAudiolibri

                        ' Uses the same technique with two parts: the introductory text first,
                        ' then the second resource after a CR LF.
                        Case gsMenu_LibriDiTesto
                            Dim rctbLibriDiTestoIniziale As RichTextBox = New System.Windows.Forms.RichTextBox
                            rctbLibriDiTestoIniziale.Rtf = My.Resources._1040_IT_27_Libri_in_formato_elettronico
                            Dim sLibriDiTesto As String = rctbLibriDiTestoIniziale.Text
                            Dim rctbLibriDiTestoCAV As New RichTextBox
                            rctbLibriDiTestoCAV.Rtf = My.Resources._1040_IT_25_Telebook_Cavazza
                            sLibriDiTesto = sLibriDiTesto & vbCr & vbLf & rctbLibriDiTestoCAV.Text
                            rctbLibriDiTestoIniziale.Dispose() : rctbLibriDiTestoCAV.Dispose()
                            Testo.Text = sLibriDiTesto

                        Case gsMenu_AudioLibriLettoreAudiolibri
                            Testo.Rtf = My.Resources._1040_IT_20_Lettore_Audiolibri
                        Case gsMenu_IscrivitiAlGruppoSuWinLucy
                            Testo.Rtf = My.Resources._1040_IT_21_Lista_discussione_su_WinLucy
                        Case gsMenu_GamesBriscola
                            ' This one goes through Text rather than Rtf, so the resource is shown
                            ' exactly as stored, without RTF parsing.
                            Testo.Text = My.Resources._1040_IT_22_Briscola
                        Case "CILP Feltre"
                            Testo.Rtf = My.Resources._1040_IT_23_CILP_Feltre
                        Case "Libro Parlato UIC"
                            Testo.Rtf = My.Resources._1040_IT_24_Libro_Parlato_UIC
                        Case gsMenu_IscrivitiAllaNewsLetterSuWinLucy
                            Testo.Rtf = My.Resources._1040_IT_26_NewsLetter_WinLucy
                        Case gsMenuTelebook
                            Testo.Rtf = My.Resources._1040_IT_25_Telebook_Cavazza
                        ' The last four literal keys map to the same resources in every language
                        ' block, so these entries look identical whatever the interface language.
                        Case "Legenda Treccani"
                            Testo.Rtf = My.Resources.LegendaTreccani
                        Case "Vocabolario Treccani"
                            Testo.Rtf = My.Resources._1040_IT_29_Vocabolario_Treccani
                        Case "Procedura abbonamento Adige"
                            Testo.Rtf = My.Resources.Procedura_Abbonamento_Adige
                        Case "Informativa servizi Winlucy"
                            Testo.Rtf = My.Resources.Informativa_accesso_Servizi_Winlucy
                    End Select

                ' The EN block has the same key-to-resource layout as IT, plus several caption
                ' cases that the IT block does not test. Each case stands alone, so a new topic
                ' has to be added to every language block that should offer it.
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
                            Dim rctbAudiolibriIniziale As RichTextBox = New System.Windows.Forms.RichTextBox
                            rctbAudiolibriIniziale.Rtf = My.Resources._1033_EN_20_Daisybook_reader
                            Dim sAudiolibri As String = rctbAudiolibriIniziale.Text
                            Dim rctbAudiolibriCilp As New RichTextBox
                            rctbAudiolibriCilp.Rtf = My.Resources._1033_EN_23_CILP_Feltre
                            sAudiolibri = sAudiolibri & vbCr & vbLf & rctbAudiolibriCilp.Text
                            Dim rctbAudiolibriUIC As New RichTextBox
                            rctbAudiolibriUIC.Rtf = My.Resources._1033_EN_24_Libro_Parlato_UIC
                            sAudiolibri = sAudiolibri & vbCr & vbLf & rctbAudiolibriUIC.Text
                            rctbAudiolibriIniziale.Dispose() : rctbAudiolibriCilp.Dispose() : rctbAudiolibriUIC.Dispose()
                            Testo.Text = sAudiolibri
                        Case gsMenu_LibriDiTesto
                            Dim rctbLibriDiTestoIniziale As RichTextBox = New System.Windows.Forms.RichTextBox
                            rctbLibriDiTestoIniziale.Rtf = My.Resources._1033_EN_27_Text_books
                            Dim sLibriDiTesto As String = rctbLibriDiTestoIniziale.Text
                            Dim rctbLibriDiTestoCAV As New RichTextBox
                            rctbLibriDiTestoCAV.Rtf = My.Resources._1033_EN_25_Telebook_Cavazza
                            sLibriDiTesto = sLibriDiTesto & vbCr & vbLf & rctbLibriDiTestoCAV.Text
                            rctbLibriDiTestoIniziale.Dispose() : rctbLibriDiTestoCAV.Dispose()
                            Testo.Text = sLibriDiTesto

                        Case gsMenu_AudioLibriLettoreAudiolibri
                            Testo.Rtf = My.Resources._1033_EN_20_Daisybook_reader
                        Case gsMenu_IscrivitiAlGruppoSuWinLucy
                            Testo.Rtf = My.Resources._1033_EN_21_WinLucy_s_discussion_list
                        Case gsMenu_GamesBriscola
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
                            Testo.Rtf = My.Resources._1040_IT_29_Vocabolario_Treccani
                        Case "Procedura abbonamento Adige"
                            Testo.Rtf = My.Resources.Procedura_Abbonamento_Adige
                        Case "Informativa servizi Winlucy"
                            Testo.Rtf = My.Resources.Informativa_accesso_Servizi_Winlucy
                    End Select

                ' The HR block follows the EN layout. A key that is missing from a block leaves
                ' Testo empty rather than falling back to another language.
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
                            Testo.Rtf = My.Resources._1040_IT_19_PrivacyFeltre
                        Case gsMenu_AudioLibri
                            Dim rctbAudiolibriIniziale As RichTextBox = New System.Windows.Forms.RichTextBox
                            rctbAudiolibriIniziale.Rtf = My.Resources._1050_HR_20_Reproduktor_DAISY_knjiga
                            Dim sAudiolibri As String = rctbAudiolibriIniziale.Text
                            Dim rctbAudiolibriCilp As New RichTextBox
                            rctbAudiolibriCilp.Rtf = My.Resources._1050_HR_23_CILP_Feltre
                            sAudiolibri = sAudiolibri & vbCr & vbLf & rctbAudiolibriCilp.Text
                            Dim rctbAudiolibriUIC As New RichTextBox
                            rctbAudiolibriUIC.Rtf = My.Resources._1050_HR_24_Libro_Parlato_UIC
                            sAudiolibri = sAudiolibri & vbCr & vbLf & rctbAudiolibriUIC.Text
                            rctbAudiolibriIniziale.Dispose() : rctbAudiolibriCilp.Dispose() : rctbAudiolibriUIC.Dispose()
                            Testo.Text = sAudiolibri
                        Case gsMenu_LibriDiTesto
                            Dim rctbLibriDiTestoIniziale As RichTextBox = New System.Windows.Forms.RichTextBox
                            rctbLibriDiTestoIniziale.Rtf = My.Resources._1050_HR_27_Text_books
                            Dim sLibriDiTesto As String = rctbLibriDiTestoIniziale.Text
                            Dim rctbLibriDiTestoCAV As New RichTextBox
                            rctbLibriDiTestoCAV.Rtf = My.Resources._1050_HR_25_Telebook_Cavazza
                            sLibriDiTesto = sLibriDiTesto & vbCr & vbLf & rctbLibriDiTestoCAV.Text
                            rctbLibriDiTestoIniziale.Dispose() : rctbLibriDiTestoCAV.Dispose()
                            Testo.Text = sLibriDiTesto

                        Case gsMenu_AudioLibriLettoreAudiolibri
                            Testo.Rtf = My.Resources._1050_HR_20_Reproduktor_DAISY_knjiga
                        Case gsMenu_IscrivitiAlGruppoSuWinLucy
                            Testo.Rtf = My.Resources._1040_IT_21_Lista_discussione_su_WinLucy
                        Case gsMenu_GamesBriscola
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

                ' The ES block follows the same layout; its card-game entry, like the others, is
                ' assigned through Text as plain text.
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
                            Dim rctbAudiolibriIniziale As RichTextBox = New System.Windows.Forms.RichTextBox
                            rctbAudiolibriIniziale.Rtf = My.Resources._1034_ES_20_Lector_de_AudioLibros
                            Dim sAudiolibri As String = rctbAudiolibriIniziale.Text
                            Dim rctbAudiolibriCilp As New RichTextBox
                            rctbAudiolibriCilp.Rtf = My.Resources._1034_ES_23_CILP_Feltre
                            sAudiolibri = sAudiolibri & vbCr & vbLf & rctbAudiolibriCilp.Text
                            Dim rctbAudiolibriUIC As New RichTextBox
                            rctbAudiolibriUIC.Rtf = My.Resources._1034_ES_24_Libro_Parlato_UIC
                            sAudiolibri = sAudiolibri & vbCr & vbLf & rctbAudiolibriUIC.Text
                            rctbAudiolibriIniziale.Dispose() : rctbAudiolibriCilp.Dispose() : rctbAudiolibriUIC.Dispose()
                            Testo.Text = sAudiolibri

                        Case gsMenu_LibriDiTesto
                            Dim rctbLibriDiTestoIniziale As RichTextBox = New System.Windows.Forms.RichTextBox
                            rctbLibriDiTestoIniziale.Rtf = My.Resources._1034_ES_27_Text_books
                            Dim sLibriDiTesto As String = rctbLibriDiTestoIniziale.Text
                            Dim rctbLibriDiTestoCAV As New RichTextBox
                            rctbLibriDiTestoCAV.Rtf = My.Resources._1034_ES_25_Telebook_Cavazza
                            sLibriDiTesto = sLibriDiTesto & vbCr & vbLf & rctbLibriDiTestoCAV.Text
                            rctbLibriDiTestoIniziale.Dispose() : rctbLibriDiTestoCAV.Dispose()
                            Testo.Text = sLibriDiTesto

                        Case gsMenu_AudioLibriLettoreAudiolibri
                            Testo.Rtf = My.Resources._1034_ES_20_Lector_de_AudioLibros
                        Case gsMenu_IscrivitiAlGruppoSuWinLucy
                            Testo.Rtf = My.Resources._1034_ES_21_Lista_discussione_su_WinLucy
                        Case gsMenu_GamesBriscola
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

                ' The FR block completes the set of handled language codes; any other value of
                ' gsLanguageName matches none of the outer cases.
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
                            Dim rctbAudiolibriIniziale As RichTextBox = New System.Windows.Forms.RichTextBox
                            rctbAudiolibriIniziale.Rtf = My.Resources._1036_FR_20_Lecture_livres_audio
                            Dim sAudiolibri As String = rctbAudiolibriIniziale.Text
                            Dim rctbAudiolibriCilp As New RichTextBox
                            rctbAudiolibriCilp.Rtf = My.Resources._1036_FR_23_CILP_Feltre
                            sAudiolibri = sAudiolibri & vbCr & vbLf & rctbAudiolibriCilp.Text
                            Dim rctbAudiolibriUIC As New RichTextBox
                            rctbAudiolibriUIC.Rtf = My.Resources._1036_FR_24_Libro_Parlato_UIC
                            sAudiolibri = sAudiolibri & vbCr & vbLf & rctbAudiolibriUIC.Text
                            rctbAudiolibriIniziale.Dispose() : rctbAudiolibriCilp.Dispose() : rctbAudiolibriUIC.Dispose()
                            Testo.Text = sAudiolibri
                        Case gsMenu_LibriDiTesto
                            Dim rctbLibriDiTestoIniziale As RichTextBox = New System.Windows.Forms.RichTextBox
                            rctbLibriDiTestoIniziale.Rtf = My.Resources._1036_FR_27_Text_books
                            Dim sLibriDiTesto As String = rctbLibriDiTestoIniziale.Text
                            Dim rctbLibriDiTestoCAV As New RichTextBox
                            rctbLibriDiTestoCAV.Rtf = My.Resources._1036_FR_25_Telebook_Cavazza
                            sLibriDiTesto = sLibriDiTesto & vbCr & vbLf & rctbLibriDiTestoCAV.Text
                            rctbLibriDiTestoIniziale.Dispose() : rctbLibriDiTestoCAV.Dispose()
                            Testo.Text = sLibriDiTesto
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
        ElseIf sTestoDaVisualizzare <> "" Then
            ' Literal text is used only when both the file name and the resource key are empty,
            ' and it is always shown as plain text.
            Testo.Text = sTestoDaVisualizzare
        End If
        ' This block runs for every source, including an empty Testo. The whole text is selected
        ' while the colours, a fixed-width font of size giCharSize and the right margin are set.
        ' The selection is then dropped and the caret placed at 0, where Shown starts reading or
        ' announcing.
        Testo.SelectAll()
        Testo.ForeColor = giColoreTesto
        Testo.BackColor = giColoreSfondo
        Testo.Font = New System.Drawing.Font("Lucida console", giCharSize, System.Drawing.FontStyle.Regular)
        ' With word wrap on, GetLineFromCharIndex counts lines as laid out. This class uses it
        ' throughout to find the current video line, so this margin decides which characters form
        ' one row for braille and speech.
        Testo.RightMargin = giAvailableWndWidth
        Testo.DeselectAll()
        Testo.SelectionStart = 0
        Testo.Focus()
    End Sub

    ''' <summary>
    ''' Moves the caret to a column of the current displayed row and echoes it. numCR is 1-based.
    ''' For example, if the row starts at character 200 and is 40 characters long, iColEnd is 239.
    ''' numCR 5 then puts the caret at 204 with the braille cursor on column 4. numCR 41 would give
    ''' 240, which is past the row, so nothing happens.
    ''' </summary>
    Public Sub OnCRMoveCursorRtbReadOnly(ByVal numCR As Integer)
        Dim iColStart As Integer = Testo.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = Testo.GetLineFromCharIndex(iColStart)
        Dim iCurrentPosition As Integer = iColStart + numCR - 1
        Dim sTesto1Row As String = ""
        Dim iColumn As Integer = 0
        Dim iStartSel As Integer = -1
        Dim iEndSel As Integer = -1
        ' Fills sTesto1Row with the text of the displayed row. Only the row text is used here,
        ' both to bound the valid columns and to rewrite the braille line.
        Common.getCurrentTesto1RowAtScreen(Testo, iColStart, iCurrentVideoLine, sTesto1Row, iColumn, iStartSel, iEndSel)
        'Verifica che il CR sia nella riga corrente
        Dim iColEnd As Integer = iColStart + sTesto1Row.Length - 1
        If iCurrentPosition >= iColStart And iCurrentPosition <= iColEnd Then
            Testo.SelectionStart = iColStart + numCR - 1
            Testo.DeselectAll()
            ' The braille line is rewritten with the cursor on the chosen column and no selection
            ' marks (-1, -1). Speech receives the text from the new caret position onward.
            Braille.BrailleOutString(sTesto1Row, Len(sTesto1Row), True, numCR - 1, -1, -1)
            Speech.SayCar(Testo.Text.Substring(Testo.SelectionStart))
        End If
    End Sub

    ''' <summary>
    ''' Selects and announces the word at a column of the current row. The column check is the same
    ''' as in OnCRMoveCursorRtbReadOnly. After the caret is placed, Common.GetParolaAlCursoreFromRTB
    ''' returns the word bounds, and iEnd is inclusive.
    ''' </summary>
    Public Sub OnCRDoubleClickRtbReadOnly(ByVal numCR As Integer)
        Dim iColStart As Integer = Testo.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = Testo.GetLineFromCharIndex(iColStart)
        Dim iCurrentPosition As Integer = iColStart + numCR - 1
        Dim sTesto1Row As String = ""
        Dim iColumn As Integer = 0
        Dim iStartSel As Integer = -1
        Dim iEndSel As Integer = -1
        Common.getCurrentTesto1RowAtScreen(Testo, iColStart, iCurrentVideoLine, sTesto1Row, iColumn, iStartSel, iEndSel)
        Dim iColEnd As Integer = iColStart + sTesto1Row.Length - 1
        If iCurrentPosition >= iColStart And iCurrentPosition <= iColEnd Then
            Testo.SelectionStart = iColStart + numCR - 1
            Dim sWord As String = ""
            Dim iStart As Integer, iEnd As Integer
            Common.GetParolaAlCursoreFromRTB(Testo, sWord, iStart, iEnd)
            ' If iEnd is below iStart, no word was found and nothing changes. For example, a word
            ' at characters 204 to 208 on a row that starts at 200 gives Select(204, 5). The
            ' braille marks then run from column 4 to 8, with the cursor on 8.
            If iEnd >= iStart Then
                Testo.DeselectAll()
                Testo.Select(iStart, iEnd - iStart + 1)
                Braille.BrailleOutString(sTesto1Row, Len(sTesto1Row), True, iEnd - iColStart, iStart - iColStart, iEnd - iColStart)
                sSelectedText = Testo.SelectedText.ToString
                ' Speech happens only when the selection differs from the last one announced, so
                ' acting again on the same word stays silent.
                If sSelectedText <> sSelectedTextOld Then
                    sSelectedTextOld = sSelectedText
                    If sSelectedText <> "" Then
                        Speech.SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
                    Else
                        Speech.SayString(gsMsg_NienteSelezionato, 1)
                    End If
                    ' Syncing the old line here stops Testo_KeyUp from reading this row again on
                    ' the next key.
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Public access to the line tracker. A value set here lasts only until the next key release,
    ''' routing call or automatic-reading step recomputes the line from the caret.
    ''' </summary>
    Public Sub SetCurrentVideoLine(ByVal l As Integer)
        iCurrentVideoLine = l
    End Sub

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
    ''' Any key combination that includes Alt is reported as handled, so the base form never
    ''' processes it. The Alt menu itself is built in Testo_PreviewKeyDown under Keys.Menu.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' Open the menu when ALT is pressed, otherwise perform normal processing
        If (keyData And Keys.Alt) <> 0 Then
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function

    ''' <summary>
    ''' Handles the viewer's function keys and its Alt menu. Navigation and reading keys first call
    ''' StopAutoRead, so an ongoing automatic read stops moving the caret. The volume and speed keys
    ''' F9 to F12 skip that call, so reading continues while they are adjusted. Each of them
    ''' announces the new value taken from Common.volumeSintesi or Common.velocitaSintesi.
    ''' </summary>
    Private Sub Testo_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Testo.PreviewKeyDown
        Dim i As Integer = 0
        Select Case e.KeyCode

            ' F2 and F3 search with the shared stringaRicerca, and F6 and F7 move by sentence.
            ' Each one exits at once, so the menu code further down never runs for these keys.
            Case Keys.F2  ' Trova
                StopAutoRead()
                Common.Trova(Testo, stringaRicerca)
                Exit Sub
            Case Keys.F3 'trova successivo
                StopAutoRead()
                Common.TrovaSuccessivo(Testo, stringaRicerca)
                Exit Sub
            ' F5 reads from the caret to the end. After stopping, the message queue is pumped
            ' twice so that pending messages are processed before the new read starts. The
            ' autoRead fields are passed along for the reading routine to use.
            Case Keys.F5
                StopAutoRead()
                Application.DoEvents()
                Application.DoEvents()
                Common.LeggiDalCursoreAllaFine(Me, Testo, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                Application.DoEvents()
                Exit Sub
            Case Keys.F6
                StopAutoRead()
                Common.VaiAllaFrasePrecedente(Testo)
                Exit Sub
            Case Keys.F7
                StopAutoRead()
                Common.VaiAllaFraseSuccessiva(Testo)
                Exit Sub
            Case Keys.F9
                Speech.AbbassaVolumeSintesi()
                Speech.SayString(gsMsg_Volume & " " & Common.volumeSintesi, 0)
                Exit Sub
            Case Keys.F10
                Speech.AlzaVolumeSintesi()
                Speech.SayString(gsMsg_Volume & " " & Common.volumeSintesi, 0)
                Exit Sub
            Case Keys.F11
                Speech.AbbassaVelocitaSintesi()
                Speech.SayString(gsMsg_Velocita & " " & Common.velocitaSintesi, 0)
                Exit Sub
            Case Keys.F12
                Speech.AlzaVelocitaSintesi()
                Speech.SayString(gsMsg_Velocita & " " & Common.velocitaSintesi, 0)
                Exit Sub
            ' Pressing Ctrl on its own only stops automatic reading.
            Case Keys.ControlKey
                StopAutoRead()
                Exit Sub
            ' Alt opens a list-based menu, with each dialog built fresh from a list in Common.
            ' Escape on the main list ends with no action. Escape or gsMenu_Indietro in a submenu
            ' jumps back to inizio and rebuilds the main list. StopAutoRead sits above the label,
            ' so going back does not call it again.
            Case Keys.Menu
                StopAutoRead()
inizio:
                Dim selezionaStringaInLista As New SelezionaStringaInLista
                selezionaStringaInLista.sLabel = gsMsg_SelezionaSpazio
                i = 0
                For Each s As String In Common.Elenco_Menu_VisualizzaTesto
                    ' The list is copied by position and the array grows one slot per entry, so
                    ' three entries end as stringhe(0) to stringhe(2). The loop variable itself is
                    ' not used.
                    ReDim Preserve selezionaStringaInLista.stringhe(i)
                    selezionaStringaInLista.stringhe(i) = Common.Elenco_Menu_VisualizzaTesto(i)
                    i = i + 1
                Next
                selezionaStringaInLista.ShowDialog()
                If selezionaStringaInLista.escape Then GoTo fine
                ' sResult holds the chosen caption text, which is compared with the caption
                ' globals below. The lists in Common and these cases must therefore contain the
                ' same strings.
                Dim risultato As String = selezionaStringaInLista.sResult
                Dim selezionaStringaInListaVai As New SelezionaStringaInLista
                Select Case risultato
                    Case gsMenu_Visualizza_TornaAlTesto
                        Testo.Focus()
                    Case gsMenu_Vai
                        selezionaStringaInListaVai.sLabel = gsMsg_SelezionaSpazio
                        i = 0
                        For Each s As String In Common.Elenco_Menu_VisualizzaTesto_Vai
                            ReDim Preserve selezionaStringaInListaVai.stringhe(i)
                            selezionaStringaInListaVai.stringhe(i) = Common.Elenco_Menu_VisualizzaTesto_Vai(i)
                            i = i + 1
                        Next
                        selezionaStringaInListaVai.ShowDialog()
                        If selezionaStringaInListaVai.escape Then GoTo inizio
                        Dim risultatoVai As String = selezionaStringaInListaVai.sResult
                        Select Case risultatoVai
                            Case gsMenu_Trova
                                Common.Trova(Testo, stringaRicerca)
                            Case gsMenu_TrovaSuccessivo
                                Common.TrovaSuccessivo(Testo, stringaRicerca)
                            Case gsMenu_FrasePrec
                                Common.VaiAllaFrasePrecedente(Testo)
                            Case gsMenu_FraseSucc
                                Common.VaiAllaFraseSuccessiva(Testo)
                            ' Unlike the sentence moves, the paragraph and page moves receive no
                            ' reference to Testo. The global link to this box that the class
                            ' provides is CurrentControlRTB_ReadOnly, set in Testo_Enter and
                            ' Testo_GotFocus.
                            Case gsMenu_ParagrafoPrec
                                Common.VaiAlParagrafoPrecedente()
                            Case gsMenu_ParagrafoSucc
                                Common.VaiAlParagrafoSuccessivo()
                            Case gsMenu_PaginaPrec
                                Common.VaiAllaPaginaPrecedente()
                            Case gsMenu_PaginaSucc
                                Common.VaiAllaPaginaSuccessiva()
                            Case gsMenu_Indietro
                                GoTo inizio
                            Case Else
                                GoTo fine
                        End Select
                    Case gsMenu_Leggi
                        selezionaStringaInListaVai.sLabel = gsMsg_SelezionaSpazio
                        i = 0
                        For Each s As String In Common.Elenco_Menu_VisualizzaTesto_Leggi
                            ReDim Preserve selezionaStringaInListaVai.stringhe(i)
                            selezionaStringaInListaVai.stringhe(i) = Common.Elenco_Menu_VisualizzaTesto_Leggi(i)
                            i = i + 1
                        Next
                        selezionaStringaInListaVai.ShowDialog()
                        If selezionaStringaInListaVai.escape Then GoTo inizio
                        Dim risultatoLeggi As String = selezionaStringaInListaVai.sResult
                        Select Case risultatoLeggi
                            Case gsMenu_LeggiTestoSel
                                ' Reads the current selection without touching the
                                ' automatic-reading state, unlike the two entries below.
                                Common.LeggiIlTestoSelezionato(Testo)
                            ' Both reading entries take the same arguments as F5. The first reads
                            ' from the start up to the caret, the second from the caret to the end.
                            Case gsMenu_LeggiDaInizioAlCursore
                                StopAutoRead()
                                Application.DoEvents()
                                Application.DoEvents()
                                Common.LeggiDallInizioAlCursore(Me, Testo, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                Application.DoEvents()
                                Exit Sub
                            Case gsMenu_LeggiDaCursoreAllaFine
                                StopAutoRead()
                                Application.DoEvents()
                                Application.DoEvents()
                                Common.LeggiDalCursoreAllaFine(Me, Testo, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
                                Application.DoEvents()
                                Exit Sub
                            ' Reads the sentence at the caret; like the selection reading, it
                            ' leaves automatic reading as it is.
                            Case gsMenu_LeggiFraseCorrente
                                Common.LeggiFraseCorrente(Testo)
                            Case gsMenu_Indietro
                                GoTo inizio
                            Case Else
                                GoTo fine
                        End Select
                    ' Printing first asks for a font size, where -1 cancels, and then for a
                    ' printer, where an empty name cancels. Only when both are given are they
                    ' stored in Common and saved to the settings file. The whole plain text of
                    ' Testo is then sent, not just the selection.
                    Case gsMenu_StampaInNero
                        Dim fontSize As Integer = StampaInNero.SelezionaDimensioneFontPerStampaInNero()
                        If fontSize <> -1 Then
                            Common.giFontSizeStampaInNero = fontSize
                            Dim printerName As String = StampaInNero.SelezionaStampanteInNero()
                            If printerName <> "" Then
                                Common.gsNomeStampanteInNero = printerName
                                Common.SaveBlackPrintSettings(Common.NOMEFILE_BLACK_PRINT_SETTINGS)
                                Dim messaggio As New Messaggio()
                                ' The message dialog reports whether StampaTestoInNero returned
                                ' True; either way the user dismisses it before the handler ends.
                                If StampaInNero.StampaTestoInNero(printerName, Testo.Text, -1) Then
                                    messaggio.sLabel = gsMsg_StampaInNeroTestoInviatoAllaStampante & gsMsg_SpazioPremiInvio
                                Else
                                    messaggio.sLabel = gsMsg_StampaInNeroErroreInvioTestoAllaStampante & gsMsg_SpazioPremiInvio
                                End If
                                messaggio.ShowDialog()
                            End If
                        End If
                        Exit Sub
                    ' Closing from the menu leaves escape False; any unknown result jumps to fine
                    ' and ends the handler.
                    Case gsMenu_Esci
                        Me.Close()
                        Exit Sub
                    Case Else
                        GoTo fine
                End Select
        End Select
fine:
    End Sub

    ''' <summary>
    ''' Echoes every key release. The current displayed row is always sent to braille, with the
    ''' selection bounds turned into row-relative columns. Speech then follows one rule. A changed
    ''' selection is announced. Otherwise the key decides what is said, and other keys speak the row
    ''' only when the caret has reached a different line.
    ''' </summary>
    Private Sub Testo_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Testo.KeyUp
        'Numero di riga attuale
        Dim iColStart As Integer = Testo.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = Testo.GetLineFromCharIndex(iColStart)

        Dim sTesto1Row As String = ""
        Dim iColumn As Integer = 0
        Dim iStartSel As Integer = -1
        Dim iEndSel As Integer = -1
        Common.getCurrentTesto1RowAtScreen(Testo, iColStart, iCurrentVideoLine, sTesto1Row, iColumn, iStartSel, iEndSel)
        ' For example, a row starting at 200 with a selection from 205 to 210 shows braille marks
        ' on columns 5 to 10.
        Braille.BrailleOutString(sTesto1Row, Len(sTesto1Row), True, iColumn, iStartSel - iColStart, iEndSel - iColStart)
        sSelectedText = Testo.SelectedText.ToString
        If sSelectedText <> sSelectedTextOld Then
            sSelectedTextOld = sSelectedText
            ' A selection that shrinks to nothing is recorded in sSelectedTextOld but not spoken.
            If sSelectedText <> "" Then
                Speech.SayString(sSelectedText & gsMsg_SpazioSelezionato, 1)
            End If
            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                iCurrentVideoLineOld = iCurrentVideoLine
            End If
        Else
            Select Case e.KeyCode
                ' For Home and End without Shift, Ctrl announces the start or end of the document,
                ' and the plain key announces the start or end of the line. With Shift, the
                ' handler goes to the row check instead.
                Case Keys.Home
                    'controllo se premuto il tasto control
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            GoTo controllaRiga
                        Else
                            Speech.SayString(gsMsg_InizioDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            GoTo controllaRiga
                        Else
                            Speech.SayString(gsMsg_InizioRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If
                Case Keys.End
                    'controllo se premuto il tasto control
                    If (Control.ModifierKeys And Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            GoTo controllaRiga
                        Else
                            Speech.SayString(gsMsg_FineDocumento, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    Else
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            GoTo controllaRiga
                        Else
                            Speech.SayString(gsMsg_FineRiga, 1)
                            If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                iCurrentVideoLineOld = iCurrentVideoLine
                            End If
                        End If
                    End If
                ' Ctrl+Left or Ctrl+Right speaks the word returned by Common.GetParolaCorrente, or
                ' does the row check if that word is empty. Plain Left or Right speaks the
                ' character at the caret. At the end of the text, where SelectionStart equals
                ' TextLength and there is no character to read, it does the row check instead.
                Case Keys.Left, Keys.Right
                    'controllo se premuto il tasto control
                    If (Control.ModifierKeys And System.Windows.Forms.Keys.Control) <> 0 Then
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            GoTo controllaRiga
                        Else
                            Dim sParolaCorrente As String = Common.GetParolaCorrente(Testo)
                            Select Case sParolaCorrente
                                Case ""
                                    GoTo controllaRiga
                                Case Else
                                    Speech.SayString(sParolaCorrente, 1)
                                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                        iCurrentVideoLineOld = iCurrentVideoLine
                                    End If
                            End Select
                        End If
                    Else
                        'controllo se premuto il tasto shift
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            GoTo controllaRiga
                        Else
                            If Testo.SelectionStart < Testo.TextLength Then
                                Speech.SayCar(Testo.Text(Testo.SelectionStart))
                                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                                    iCurrentVideoLineOld = iCurrentVideoLine
                                End If
                            Else
                                GoTo controllaRiga
                            End If
                        End If
                    End If
                Case Else
controllaRiga:
                    If iCurrentVideoLine <> iCurrentVideoLineOld Then
                        iCurrentVideoLineOld = iCurrentVideoLine
                        ' Empty rows, a lone CR or LF, and rows made only of spaces are announced
                        ' as empty. Trim strips spaces only, so a row of tabs is spoken as text.
                        If sTesto1Row = "" Or sTesto1Row = vbCr Or Trim(sTesto1Row) = "" Or sTesto1Row = vbLf Then
                            Speech.SayString(gsMsg_RigaVuota, 1)
                        Else
                            Speech.SayString(sTesto1Row, 1)
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Echoes the current row to braille and speech unconditionally. Shown uses it when no
    ''' automatic reading is requested. Unlike Testo_KeyUp, it ignores iCurrentVideoLineOld and does
    ''' not update it.
    ''' </summary>
    Private Sub UpdateFirstRowOnBS()
        'Numero di riga attuale
        Dim iColStart As Integer = Testo.GetFirstCharIndexOfCurrentLine
        iCurrentVideoLine = Testo.GetLineFromCharIndex(iColStart)

        Dim sTesto1Row As String = ""
        Dim iColumn As Integer = 0
        Dim iStartSel As Integer = -1
        Dim iEndSel As Integer = -1
        Common.getCurrentTesto1RowAtScreen(Testo, iColStart, iCurrentVideoLine, sTesto1Row, iColumn, iStartSel, iEndSel)
        Braille.BrailleOutString(sTesto1Row, Len(sTesto1Row), True, iColumn, iStartSel - iColStart, iEndSel - iColStart)
        Speech.SayString(sTesto1Row, 1)
    End Sub

    ''' <summary>
    ''' Any character key stops automatic reading first. KeyChar is then compared with the
    ''' characters whose codes equal Keys.Enter (13) and Keys.Escape (27). Both keys close the form,
    ''' and Escape also sets escape first.
    ''' </summary>
    Private Sub Testo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Testo.KeyPress
        StopAutoRead()
        If e.KeyChar = ChrW(Keys.Enter) Then
            Me.Close()
        ElseIf e.KeyChar = ChrW(Keys.Escape) Then
            escape = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' This form-level variant also closes on Enter or Escape, but it neither sets escape nor calls
    ''' StopAutoRead.
    ''' </summary>
    Private Sub VisualizzaAvvisi_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            Me.Close()
        ElseIf e.KeyChar = ChrW(Keys.Escape) Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Enter and GotFocus both publish this box and this form through CurrentControlRTB_ReadOnly
    ''' and CurrentMe, so shared code can reach the viewer that has focus.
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
    ''' LostFocus and Leave both reset the two shared references to Nothing when focus moves away
    ''' from Testo.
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
    ''' While autoReadMode is set, keeps the caret on the word being spoken. iPos is an offset from
    ''' autoReadStartPosition, so a start of 100 and an iPos of 5 put the caret at 105. With
    ''' gbAutoReadModeKaraoke, the text up to the next whitespace is selected. For example, if
    ''' characters 105 to 109 are a word and 110 is a space, that gives Select(105, 5). An offset at
    ''' or past the end of the text leaves the caret where it is.
    ''' </summary>
    Public Sub UpdatePositionDuringAutoRead(ByVal iPos As Long, ByVal iLenght As Long)
        If autoReadMode Then
            Dim iTestoConsiderato As Integer = autoReadStartPosition + CInt(iPos)
            If iTestoConsiderato < Testo.Text.Length Then
                Testo.SelectionStart = iTestoConsiderato
                If gbAutoReadModeKaraoke Then
                    Try
                        ' Scanning starts one character past the caret, so at least one character
                        ' is selected even when the offset falls on whitespace. Any exception in
                        ' the scan is swallowed, leaving only the caret move.
                        Dim i As Integer = iTestoConsiderato + 1
                        Do While i < Testo.Text.Length
                            If Char.IsWhiteSpace(Testo.Text.Substring(i, 1)) Then
                                Exit Do
                            End If
                            i = i + 1
                        Loop
                        Testo.Select(iTestoConsiderato, i - iTestoConsiderato)
                    Catch ex As Exception
                    End Try
                End If
                'Numero di riga attuale
                iCurrentVideoLine = Testo.GetLineFromCharIndex(iTestoConsiderato)
                ' Braille is rewritten only when the spoken position moves to a new displayed
                ' line, and only with useBraille on. GetFirstCharIndexOfCurrentLine follows the
                ' caret, so this has to run after the SelectionStart assignment above.
                If iCurrentVideoLine <> iCurrentVideoLineOld Then
                    iCurrentVideoLineOld = iCurrentVideoLine
                    If useBraille Then
                        Dim iColStart As Integer = Testo.GetFirstCharIndexOfCurrentLine
                        Dim sTesto1Row As String = ""
                        Dim iColumn As Integer = 0
                        Dim iStartSel As Integer = -1
                        Dim iEndSel As Integer = -1
                        Common.getCurrentTesto1RowAtScreen(Testo, iColStart, iCurrentVideoLine, sTesto1Row, iColumn, iStartSel, iEndSel)
                        Application.DoEvents()
                        Braille.BrailleOutString(sTesto1Row, Len(sTesto1Row), True, iColumn, iStartSel - iColStart, iEndSel - iColStart)
                    End If
                End If
            End If
            ' When offset plus length reaches autoReadEndPosition (for example iPos 40, length 5,
            ' end 45), messages are pumped while sintesi.WaitUntilDone(1) is polled. Once it
            ' returns True, StopAutoRead runs. This check runs even when the offset was past the
            ' end of the text. CInt throws OverflowException for values outside the Integer range.
            If CInt(iPos) + CInt(iLenght) >= autoReadEndPosition Then
                Do
                    Application.DoEvents()
                Loop While Not sintesi.WaitUntilDone(1)
                StopAutoRead()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing the flag makes UpdatePositionDuringAutoRead ignore later calls. Speech is stopped
    ''' only when useSpeech is set. When nothing is being read, the call only stops speech.
    ''' </summary>
    Public Sub StopAutoRead()
        If autoReadMode Then
            autoReadMode = False
        End If
        If useSpeech Then
            Speech.StopSpeech()
        End If
    End Sub

    ''' <summary>
    ''' Shown runs after Load has filled Testo and put the caret at 0. Full-screen mode maximises
    ''' the form through statoForm. With bLetturaAutomatica, the same stop, pump and read sequence
    ''' as F5 runs from the caret. Otherwise the first row is sent to braille and spoken.
    ''' </summary>
    Private Sub VisualizzaAvvisi_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If bFullScreen Then
            statoForm.Maximize(Me)
        End If
        If bLetturaAutomatica Then
            StopAutoRead()
            Application.DoEvents()
            Application.DoEvents()
            Common.LeggiDalCursoreAllaFine(Me, Testo, 1, autoReadMode, autoReadStartPosition, autoReadEndPosition)
            Application.DoEvents()
        Else
            UpdateFirstRowOnBS()
        End If
    End Sub
End Class
