' Looks up the departures from a station on the Viaggiatreno mobile site and lists them in
' ListBox1. On load the user types a station name. The form then drives the embedded browser
' through the site's two forms, and after each navigation it waits in a DoEvents loop that
' DocumentCompleted ends through a shared flag. The HTML of the final page is reduced to plain
' text, cut into one block per entry and stored in TripsList, which PopulateList copies into the
' list. RetrieveUri is a separate HttpWebRequest download path that returns the response body as
' UTF-8 text, or Nothing when the request fails.
Imports System.Speech.Synthesis
Imports System.IO
Imports System.Web
Imports System.Net
Imports System.Text
Imports System.Web.Script.Serialization
Imports System.Text.RegularExpressions
Imports WindowsApplication1.Winlucy.GUI

Namespace Winlucy.Dialogs
Public Class OrarioFerroviario
    Inherits WinlucyForm

    Protected Delegate Sub WinlucyRout()

#Region "ATTRIBUTI"

    ''' <summary>
    ''' Text blocks produced by RestituisciContenutoPaginaStazione; PopulateList reads them from
    ''' index 1 onward.
    ''' </summary>
    Private TripsList As New List(Of String)
    ''' <summary>
    ''' DocumentCompleted sets this flag and WaitForPageLoad clears it before each wait, so a True
    ''' value always refers to a load that finished after the wait began.
    ''' </summary>
    Private caricamentoCompletato As Boolean = False
    ''' <summary>
    ''' Station name typed by the user, later written into the site's search field.
    ''' </summary>
    Private partenza As String
    Private destinazione As String
    Private url_stazione As String = "http://www.viaggiatreno.it/vt_pax_internet/mobile/stazione?lang=IT"

#End Region

#Region "FORM"

    Private Sub OrarioFerroviario_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Closing here ends the form before any request is sent, when the user cancels or leaves
        ' the name empty.
        If Me.RichiediStazione = False Then
            Me.Close()
            Return
        End If

        Me.CercaTreniStazione()
    End Sub

#End Region

#Region "LETTURA ORARIO"

#Region "ACQUISIZIONE STAZIONE"

    ''' <summary>
    ''' acquisice il nome della stazione di partenza per la quale eseguire la richiesta
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RichiediStazione() As Boolean

        Dim ris As Boolean
        Dim dialog As New WinlucyRichiediStringa("Stazione: ", "")

        dialog.ShowDialog()
        If dialog.DialogResult = Windows.Forms.DialogResult.Cancel Then
            ris = False
        Else

            ' partenza is assigned even when the name is empty, but the function then returns
            ' False and Load closes the form, so an empty name is never searched.
            partenza = dialog.Value
            If String.IsNullOrEmpty(dialog.Value) Then
                ris = False
            Else
                ris = True
            End If

        End If

        Return ris
    End Function

#End Region

#Region "RICERCA STAZIONE"

    ''' <summary>
    ''' ricerca informazioni stazione
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CercaTreniStazione()

        ' Any exception from navigation or from an element missing on the pages is shown to the
        ' user in a Messaggio dialog, and the form stays open.
        Try

            browser.Navigate(url_stazione)
            ' Each WaitForPageLoad follows the action that starts a load, because reading
            ' browser.Document before the load finishes would return the previous page.
            WaitForPageLoad()

            ' Set the station name in the search field
            browser.Document.GetElementById("stazione").SetAttribute("value", partenza)

            ' Click on first submit
            browser.Document.GetElementById("submit").InvokeMember("click")
            WaitForPageLoad()

            ' Select the first option in dropdown list
            Dim element = browser.Document.GetElementById("codiceStazione")
            ' The second page lists the matching stations in the codiceStazione dropdown, and the
            ' first option is picked, so an ambiguous name resolves to the site's first match.
            If element IsNot Nothing Then
                Dim option_ = element.GetElementsByTagName("option")(0)
                If option_ IsNot Nothing Then
                    option_.SetAttribute("selected", "true")
                End If
            End If

            ' Click on second submit
            element = browser.Document.GetElementById("submit")
            ' If the page has no second submit, the current page is parsed as it is.
            If element IsNot Nothing Then
                element.InvokeMember("click")
                WaitForPageLoad()
            End If

            Dim page As String = browser.DocumentText
            Dim check As Boolean = RestituisciContenutoPaginaStazione(page)
            If check Then
                PopulateList(True)
            Else
                PopulateList(False)
            End If

        Catch ex As Exception
            Dim dialog As New Messaggio()
            dialog.sLabel = ex.Message
            dialog.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Runs the message loop so the browser can keep loading and raise DocumentCompleted on this
    ''' same thread; the method returns only after the flag turns True.
    ''' </summary>
    Private Sub WaitForPageLoad()
        caricamentoCompletato = False
        While caricamentoCompletato = False
            Application.DoEvents()
        End While
    End Sub

    Private Sub PopulateList(check As Boolean)

        ListBox1.Items.Clear()

        ' On failure a single placeholder item is shown and selected, so the list still has a
        ' selection to read out.
        If check = False Then
            ListBox1.Items.Add("Nessun viaggio trovato.")
            ListBox1.SetSelected(0, True)
            Return
        Else

            ListBox1.BeginUpdate()
            ListBox1.Items.Clear()

            ListBox1.Items.Add("Partenze: ")
            ' The loop starts at 1, so TripsList(0) is not copied; the "Partenze: " header takes
            ' position 0 instead.
            For i As Integer = 1 To TripsList.Count - 1

                ListBox1.Items.Add(TripsList(i))

            Next
            ListBox1.EndUpdate()


            Me.ListBox1.SetSelected(0, True)

        End If

    End Sub

#End Region

#Region "EVENTI LISTA"

    Private Sub Listbox1KeyPress(sender As Object, e As KeyPressEventArgs) Handles ListBox1.KeyPress
        Select Case e.KeyChar
            ' Pressing Escape in the list closes the dialog.
            Case Chr(Keys.Escape)
                Me.Close()

        End Select
    End Sub

#End Region

#Region "PARSING SITO"
    ''' <summary>
    ''' Returns True and appends the blocks to TripsList when the page text holds departures, and
    ''' False for empty input or for any of the site's no-result messages.
    ''' </summary>
    Public Function RestituisciContenutoPaginaStazione(page As String) As Boolean
        If String.IsNullOrWhiteSpace(page) Then Return False

        Dim testo As String = page

        ' Removes every HTML tag and keeps only the text and whitespace, so "<b>IC 123</b>"
        ' becomes "IC 123".
        testo = Regex.Replace(testo, "<[^>]*>", "")

        Dim startIndex As Integer = testo.IndexOf("Partenze:", StringComparison.OrdinalIgnoreCase)
        If startIndex >= 0 Then
            ' When the "Partenze:" heading is absent, the whole text is kept.
            testo = testo.Substring(startIndex)
        End If

        ' Each "» Vedi scheda" link closes one entry; turning it into a blank line creates the
        ' separator that the Split below uses.
        testo = testo.Replace("» Vedi scheda", vbCrLf & vbCrLf)

        Dim noSolutionMarkers As String() = {
            "localita' non trovata",
            "località non trovata",
            "localita&#039; non trovata"
        }

        ' The three spellings cover a plain apostrophe, an accented letter and the HTML entity for
        ' the apostrophe. On a match the search reports that no departure was found.
        For Each marker In noSolutionMarkers
            If testo.IndexOf(marker, StringComparison.OrdinalIgnoreCase) >= 0 Then
                Return False
            End If
        Next

        Dim newRicercaIdx As Integer = testo.IndexOf("» Nuova ricerca", StringComparison.OrdinalIgnoreCase)
        If newRicercaIdx >= 0 Then
            ' Drops the navigation text that follows the last entry.
            testo = testo.Substring(0, newRicercaIdx)
        End If

        testo = testo.Trim()

        Dim blocks As String() = testo.Split(New String() {vbCrLf & vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim spacesRegex As New Regex("\s+")

        For i As Integer = 0 To blocks.Length - 1
            blocks(i) = blocks(i).TrimStart()
            blocks(i) = blocks(i).TrimStart()
            ' Collapses each run of whitespace, line breaks included, into one space, so "  IC
            ' 123\r\n  ROMA    10:05" becomes "IC 123 ROMA 10:05".
            blocks(i) = spacesRegex.Replace(blocks(i), " ")
            blocks(i) = blocks(i).Replace("Arrivi", "Arrivi: ")
            blocks(i) = blocks(i).TrimEnd()

            ' Se anche un solo blocco contiene il messaggio che indica nessuna soluzione, esci subito
            If blocks(i).Contains("Non e' stata trovata nessuna soluzione") Then
                Return False
            End If
        Next

        ' Blocks are appended only after every block has passed the check, so a page with no
        ' result leaves TripsList unchanged.
        TripsList.AddRange(blocks)
        Return True
    End Function

#End Region

#Region "RECUPERO DATI SITO"

    Private Function RestituisciDatiRichiesta(sResource As String) As [String]
        Dim sDati As [String]
        Try
            ' Creo le credenziali come null, così si connette senza autenticazione
            Dim myCreds As NetworkCredential = Nothing

            ' Nothing as credentials makes the request anonymous, and any exception from the
            ' download becomes a Nothing result.
            sDati = RetrieveUri(sResource, myCreds)
        Catch ex As Exception
            sDati = Nothing
        End Try

        Return sDati
    End Function

    ''' <summary>
    '''     Retrieve a URI using the specified network credentials.
    ''' </summary>
    ''' <param name="uriName">The fully qualified name of the URI to retrieve.</param>
    ''' <param name="creds">The <see cref="NetworkCredential" /> to use to retrieve the URI.</param>
    ''' <returns>A string containing the contents downloaded from the URI name passed in.</returns>
    Public Shared Function RetrieveUri(ByVal uriName As String, ByVal creds As NetworkCredential) As String
        Dim response As HttpWebResponse = Nothing

        Try
            ' Create the Web request.
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(uriName), HttpWebRequest)
            request.AuthenticationLevel = System.Net.Security.AuthenticationLevel.None
            request.Credentials = creds
            ' GetResponse throws WebException for HTTP error statuses and for network failures;
            ' the handler below deals with it.
            response = DirectCast(request.GetResponse(), HttpWebResponse)
            Using reader As New StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        Catch ex As WebException
            If ex.Response IsNot Nothing Then
                ' Keeping the error response lets Finally close it and release the connection
                ' before Nothing is returned.
                response = DirectCast(ex.Response, HttpWebResponse)
            End If

            Return Nothing
        Finally
            If response IsNot Nothing Then
                response.Close()
            End If
        End Try
    End Function

#Region "webbrowser"

    Private Sub browser_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles browser.DocumentCompleted
        ' DocumentCompleted fires once per frame, and only the event whose URL equals the top
        ' document's URL marks the whole page as loaded.
        If DirectCast(sender, WebBrowser).Document.Url.Equals(e.Url) Then
            caricamentoCompletato = True
        End If
    End Sub

#End Region


#End Region

#End Region

End Class
End Namespace
