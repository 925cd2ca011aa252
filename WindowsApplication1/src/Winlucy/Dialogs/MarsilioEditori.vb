Imports System.Net
Imports Newtonsoft.Json.Linq

Namespace Winlucy.Dialogs
''' <summary>
''' I libri di Marsilio Editori: elenco dei titoli, poi il testo del libro scelto in
''' VisualizzaTesto; chiuso il testo si torna all'elenco, Esc sull'elenco chiude la finestra.
''' Il server risponde come quello dei periodici: GET ?q=availableTitles dà
''' {"values":{"id":"titolo",…}}, GET ?q=download&amp;id=… dà il libro, in RTF (se comincia con
''' "{\rtf") o come testo UTF-8.
''' </summary>
Public Class MarsilioEditori

    Private Const ENDPOINT_URL As String = "http://www.addon-server.example/marsilio/get.php"

    Private statoForm As New FormState
    Private iCurrentVideoLine As Integer = 0

    ''' <summary>
    ''' Applies the program's global text and background colours, the Lucida Console font at the
    ''' global character size and the available window width to WebText, which is the box whose
    ''' caret line UpdateFirstRowOnBS reads.
    ''' </summary>
    Private Sub MarsilioEditori_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.ForeColor = giColoreTesto
        Me.BackColor = giColoreSfondo
        WebText.ForeColor = giColoreTesto
        WebText.BackColor = giColoreSfondo
        WebText.Font = New System.Drawing.Font("Lucida console", giCharSize, Drawing.FontStyle.Regular)
        WebText.RightMargin = giAvailableWndWidth
    End Sub

    ''' <summary>
    ''' The whole session runs synchronously inside Shown, so the form closes as soon as
    ''' GestisciMarsilio returns, whether through Esc on the list, an empty catalogue or an error.
    ''' </summary>
    Private Sub MarsilioEditori_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If bFullScreen = True Then statoForm.Maximize(Me)
        GestisciMarsilio()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Takes the WebText line holding the caret and sends it to the braille display and to speech,
    ''' with the cursor start and end made relative to that line by subtracting nOffsetTesto; it is
    ''' called after each change of the status text so the user hears it.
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

    Private Sub GestisciMarsilio()
        Dim msg As New Messaggio
        Try
            WebText.Text = "Verifica titoli disponibili, prego attendere..."
            UpdateFirstRowOnBS()
            ' Lets the form repaint the waiting message before the blocking download starts.
            Application.DoEvents()

            ' One WebClient serves both the title list and every book download; its UTF-8 encoding
            ' only affects DownloadString, which is why the book bytes are decoded separately
            ' below.
            Dim client As New WebClient
            client.Encoding = System.Text.Encoding.UTF8
            ' The "values" object becomes an id-to-title map; if the key is missing, calling
            ' ToObject on the missing token throws and ends in the Catch below.
            Dim titoli As Dictionary(Of String, String) = JObject.Parse(client.DownloadString(ENDPOINT_URL & "?q=availableTitles"))("values").ToObject(Of Dictionary(Of String, String))()
            If titoli.Count = 0 Then
                msg.sLabel = "Nessun libro disponibile."
                msg.ShowDialog()
                Exit Sub
            End If
            ' Dictionary keys and values enumerate in matching order, so position i in the title
            ' list shown to the user is the id at idArray(i).
            Dim idArray As New List(Of String)(titoli.Keys)

            Dim frmSelSt As New SelezionaStringaInLista
            frmSelSt.sLabel = "Seleziona il titolo:"
            frmSelSt.stringhe = New List(Of String)(titoli.Values).ToArray()

            Do
                Application.DoEvents()
                frmSelSt.ShowDialog()
                If frmSelSt.escape Then Exit Sub
                ' Reopening the list after a book is closed puts the selection back on the last
                ' book chosen.
                frmSelSt.iElemToSelect = frmSelSt.iResult

                WebText.Text = gsElaborazioneDati & gsMsg_VirgolaSpazioAttendere
                UpdateFirstRowOnBS()
                Application.DoEvents()

                ' The book is fetched as raw bytes and always decoded as UTF-8; only a text
                ' beginning with "{\rtf", such as "{\rtf1…", is treated as RTF.
                Dim libro As Byte() = client.DownloadData(ENDPOINT_URL & "?q=download&id=" & Uri.EscapeDataString(idArray(frmSelSt.iResult)))
                Dim strText As String = System.Text.Encoding.UTF8.GetString(libro)
                If strText.StartsWith("{\rtf") Then
                    ' Il RichTextBox serve solo a portare l'RTF a testo semplice.
                    Dim rtbHelper As New RichTextBox
                    rtbHelper.Rtf = strText
                    strText = rtbHelper.Text
                End If

                Dim visualizza As New VisualizzaTesto
                visualizza.sTestoDaVisualizzare = strText
                visualizza.bLetturaAutomatica = gbAutoReadMode
                Application.DoEvents()
                ' When the viewer closes, the loop shows the title list again.
                visualizza.ShowDialog()
            Loop

        Catch ex As Exception
            ' Any failure in the listing or a download ends the whole session: it is logged, a
            ' message is shown, and Shown then closes the form.
            Log("MarsilioEditori: " & ex.Message)
            msg.sLabel = gsMsg_ErroreRich
            msg.ShowDialog()
        End Try
    End Sub

End Class
End Namespace
