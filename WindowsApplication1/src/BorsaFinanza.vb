''' <summary>
''' Looks up listed shares and reads their quote details aloud. Text typed in TextBox1 becomes a
''' search URL loaded in WebBrowser1. When that page completes, Timer1 scrapes the link texts from
''' the table rows into ListBox1. Pressing Enter on a result sends WebBrowser2 to the link with the
''' same text. When that page completes, Timer2 reads the quote fields by element id into ListBox2,
''' and each selected line is copied to ZoomBox1 and spoken. Each timer is started by a
''' DocumentCompleted event and stops itself after one tick, so each loaded page is read once.
''' </summary>
Public Class BorsaFinanza
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' Holds the length of TextBox1's text, refreshed on every change, and Enter uses it to reject
    ''' queries shorter than two characters.
    ''' </summary>
    Private a As Integer
    ''' <summary>
    ''' Holds how many items the last Timer1 tick put into ListBox1.
    ''' </summary>
    Private n As Integer

    ''' <summary>
    ''' Shadows hides any inherited member of the same name, and this label receives a text copy of
    ''' whatever is currently shown or spoken.
    ''' </summary>
    Private Shadows WithEvents ZoomBox1 As New WindowsApplication1.Winlucy.GUI.WinlucyLabel

    ''' <summary>
    ''' Win32 import that reads a window attribute by index, and SetLastError lets a failure code be
    ''' read after the call.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="GetWindowLong", SetLastError:=True)>
    Private Shared Function GetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer) As UInteger
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SetWindowLong")>
    Private Shared Function SetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As UInteger) As Integer
    End Function

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shown fires after the form is first displayed, so the focus request takes effect on a
    ''' visible control.
    ''' </summary>
    Private Sub BorsaFinanza_Show() Handles MyBase.Shown
        Me.TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' For example, with Label1 "Cosa cerchi: " and the typed text "ENI", ZoomBox1 gets the prompt,
    ''' a line break and "ENI", and a becomes 3.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ZoomBox1.Text = Label1.Text & vbCrLf & TextBox1.Text
        a = Len(TextBox1.Text)
    End Sub

    Private Sub TextBox1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles TextBox1.PreviewKeyDown

        Select Case e.KeyValue
            Case Keys.Escape
                Me.Close()
                Me.ListBox2.Select()

            Case Keys.Enter
                Me.Panel1.Visible = False
                ZoomBox1.Text = "Caricamento..."
                ' SVSFlagsAsync makes Speak return at once, so the checks below run while the
                ' loading message is still being spoken.
                Common.sintesi.Speak(ZoomBox1.Text, SpeechLib.SpeechVoiceSpeakFlags.SVSFlagsAsync)
                ' A one-character query such as "A" gives a = 1 and shows the error item, while
                ' "AB" gives a = 2 and runs the search.
                If a < 2 Then
                    Me.ListBox1.Items.Clear()
                    Me.ListBox1.Items.Add("Valore non valido.")
                    Me.Panel1.Visible = False
                    Me.ListBox1.Select()
                    Me.ListBox1.SelectedIndex = 0
                    ZoomBox1.Text = "Valore non valido."
                    ' Blocks the UI thread for one second before control returns.
                    System.Threading.Thread.Sleep(1000)
                    Exit Sub
                Else
                    Me.ListBox1.Items.Clear()
                    Me.Panel1.Visible = False
                    WebBrowser1.ScriptErrorsSuppressed = True
                    ' EscapeDataString percent-encodes the query, so a space becomes %20 and
                    ' cannot break the query string. The results arrive through
                    ' WebBrowser1_DocumentCompleted.
                    WebBrowser1.Navigate("https://finanza.lastampa.it/Ricerca/ricercaTitoli.aspx?s=" & Uri.EscapeDataString(Me.TextBox1.Text) & "&sty=AZITA")
                End If

        End Select
    End Sub

    Private Sub ListBox1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles ListBox1.PreviewKeyDown

        Select Case e.KeyValue
            Case Keys.Enter
                ' The error item is present only after a rejected query, and Enter on it reopens
                ' the empty search prompt.
                If (Me.ListBox1.SelectedItem = "Valore non valido.") Then
                    Me.Panel1.Visible = True
                    Label1.Text = "Cosa cerchi: "
                    Me.TextBox1.Clear()
                    Me.TextBox1.Focus()
                    Me.TextBox1.Select()
                    Me.RichTextBox1.Text = Label1.Text
                    Exit Sub
                Else
                    Dim sib As HtmlElement
                    ' Compares each link's InnerText on the results page with the selected item
                    ' and follows only the first exact match. If no link matches, nothing is
                    ' loaded. WebBrowser2's completion then starts Timer2.
                    For Each sib In WebBrowser1.Document.Links
                        If sib.InnerText = Me.ListBox1.SelectedItem.ToString Then
                            WebBrowser2.ScriptErrorsSuppressed = True
                            WebBrowser2.Navigate(sib.GetAttribute("href"))
                            Exit For
                        End If
                    Next
                End If

            Case Keys.Escape
                Me.Close()
                Me.ListBox2.Select()

            ' Keys.Menu is the Alt key, which reopens the search panel with a cleared box.
            Case Keys.Menu
                Me.Panel1.Visible = True
                Label1.Text = "Cosa cerchi: "
                Me.TextBox1.Clear()
                Me.TextBox1.Select()
                ZoomBox1.Text = Label1.Text


        End Select
    End Sub

    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' Scraping waits for Timer1's tick, and because the tick stops the timer, repeated
        ' completions before that tick still give a single pass.
        Me.Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' Cleared first so that a later pass does not add duplicates.
            Me.ListBox1.Items.Clear()
            Dim tab1 As HtmlElementCollection
            tab1 = WebBrowser1.Document.GetElementsByTagName("table")
            Dim tab2, tab4 As HtmlElement, tab3 As HtmlElement
            ' Walks each table, its tbody sections, their rows and each anchor in them, so a row
            ' holding two links adds two items.
            For Each tab2 In tab1
                For Each tab3 In tab2.GetElementsByTagName("tbody")
                    For Each tab4 In tab3.GetElementsByTagName("tr")
                        Dim sib As HtmlElement
                        For Each sib In tab4.GetElementsByTagName("a")
                            Me.ListBox1.Items.Add(sib.InnerText)
                        Next
                    Next
                Next
            Next

        Catch ex As Exception

        End Try
        ' Any exception during the walk is swallowed, so n counts only the items added before it
        ' happened.
        n = Me.ListBox1.Items.Count
        If (n = 0) Then
            Me.ListBox1.Items.Clear()
            Me.ListBox1.Items.Add("Nessuna voce trovata.")
            Me.ListBox1.SelectedIndex = 0
            Me.RichTextBox1.Text = Me.Label1.Text
            Me.ListBox1.Focus()
        Else
            ' For example, three links for "ENI" give "3 risultati per: ENI".
            Me.Label1.Text = n & " risultati per: " & Me.TextBox1.Text
            Me.ListBox1.Select()
            Me.ListBox1.SelectedIndex = 0
        End If
        ' In the zero case this replaces the text set above with the label plus the placeholder
        ' item.
        Me.RichTextBox1.Text = Label1.Text & vbCrLf & Me.ListBox1.SelectedItem
        Me.Timer1.Stop()
    End Sub

    ''' <summary>
    ''' Enter here does the same reset to an empty search prompt as the error item in ListBox1.
    ''' </summary>
    Private Sub ZoomBox1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        Select Case e.KeyValue
            Case Keys.Enter
                Me.Panel1.Visible = True
                Label1.Text = "Cosa cerchi: "
                Me.TextBox1.Clear()
                Me.TextBox1.Focus()
                Me.TextBox1.Select()
                ZoomBox1.Text = Label1.Text
        End Select
    End Sub

    Private Sub Label1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Common.sintesi.Speak(Me.Label1.Text, SpeechLib.SpeechVoiceSpeakFlags.SVSFlagsAsync)
    End Sub


    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' The detail list is rebuilt from scratch for each loaded quote page.
        Me.ListBox2.Items.Clear()
        Me.ListBox2.Visible = True
        Me.ListBox2.Items.Add("Nome: " & Me.ListBox1.SelectedItem.ToString)
        ' Lines are added in order until an element id is missing from the loaded quote page.
        Try
            Me.ListBox2.Items.Add("Codice titolo :" & WebBrowser2.Document.GetElementById("ctl00_ContentWideLeft_MTAdata_label1").InnerText).ToString
            Me.ListBox2.Items.Add("Data aggiornamento: " & WebBrowser2.Document.GetElementById("ctl00_ContentWideLeft_HeaderTitle_lblLastUpdate").InnerText).ToString
            Me.ListBox2.Items.Add("Apertura: " & WebBrowser2.Document.GetElementById("ctl00_ContentWideLeft_MTAdata_label2").InnerText).ToString
            Me.ListBox2.Items.Add("Prezzo: " & WebBrowser2.Document.GetElementById("ctl00_ContentWideLeft_HeaderTitle_lblPrice").InnerText).ToString
            Me.ListBox2.Items.Add("Indice: " & WebBrowser2.Document.GetElementById("ctl00_ContentWideLeft_HeaderTitle_lblPercentChange").InnerText).ToString
            Me.ListBox2.Items.Add("Max oggi: " & WebBrowser2.Document.GetElementById("ctl00_ContentWideLeft_MTAdata_label4").InnerText).ToString
            Me.ListBox2.Items.Add("Min oggi: " & WebBrowser2.Document.GetElementById("ctl00_ContentWideLeft_MTAdata_label3").InnerText).ToString
            Me.ListBox2.Items.Add("Prezzo precedente: " & WebBrowser2.Document.GetElementById("ctl00_ContentWideLeft_MTAdata_label5").InnerText).ToString
        Catch ex As NullReferenceException

        End Try
        ' Index 0 always exists because the "Nome" line is added before the Try, and selecting it
        ' raises SelectedIndexChanged, which speaks it.
        Me.ListBox2.SelectedIndex = 0
        Me.ListBox2.Select()
        Timer2.Stop()
    End Sub

    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged
        ' Clearing the list can leave no selection, and this guard stops the handler from reading
        ' Nothing.
        If Me.ListBox2.SelectedItem Is Nothing Then Exit Sub
        ZoomBox1.Text = Me.ListBox2.SelectedItem
        Speech.SayString(Me.ListBox2.SelectedItem.ToString, 1)
    End Sub

    Private Sub ListBox2_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles ListBox2.PreviewKeyDown
        Select Case e.KeyValue
            Case Keys.Escape
                ' Escape hides the details and returns to the results, repeating the selected
                ' result on ZoomBox1 and in speech.
                Me.ListBox2.Visible = False
                Me.ListBox1.Select()
                ZoomBox1.Text = Me.ListBox1.SelectedItem
                Speech.SayString(Me.ListBox1.SelectedItem.ToString, 1)
        End Select
    End Sub

    Private Sub WebBrowser2_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser2.DocumentCompleted
        ' Mirrors WebBrowser1's handler, so the quote fields are read on Timer2's next tick.
        Me.Timer2.Start()
    End Sub

End Class
