Partial Class BorsaFinanza
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Private RichTextBox1 As WindowsApplication1.Winlucy.GUI.WinlucyRichedit
    Friend WithEvents ListBox1 As WindowsApplication1.Winlucy.GUI.WinlucyListbox
    Friend WithEvents ListBox2 As WindowsApplication1.Winlucy.GUI.WinlucyListbox
    Private Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TextBox1 As WindowsApplication1.Winlucy.GUI.WinlucyTextbox
    Private Label1 As WindowsApplication1.Winlucy.GUI.WinlucyLabel
    Friend WithEvents WebBrowser2 As System.Windows.Forms.WebBrowser
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    ' NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    ' Può essere modificata in Progettazione Windows Form.
    ' Non modificarla nell'editor del codice.
    Protected Overrides Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.RichTextBox1 = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit()
        Me.ListBox1 = New WindowsApplication1.Winlucy.GUI.WinlucyListbox()
        Me.ListBox2 = New WindowsApplication1.Winlucy.GUI.WinlucyListbox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TextBox1 = New WindowsApplication1.Winlucy.GUI.WinlucyTextbox()
        Me.Label1 = New WindowsApplication1.Winlucy.GUI.WinlucyLabel()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.WebBrowser2 = New System.Windows.Forms.WebBrowser()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.ZoomBox1 = New WindowsApplication1.Winlucy.GUI.WinlucyLabel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BorsaFinanza
        '
        Me.BackColor = System.Drawing.SystemColors.WindowText
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ListBox2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.WebBrowser2)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.ZoomBox1)
        Me.ForeColor = System.Drawing.SystemColors.Window
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.Name = "BorsaFinanza"
        Me.Text = "BorsaFinanza"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent

        Dim ZoomBox1_Location As Rectangle = Me.RectangleToScreen(Me.ClientRectangle)
        Dim _Top As Integer = ZoomBox1_Location.Top - Me.Top
        Dim WorkingAreaWidth As Integer = Screen.GetWorkingArea(Me).Width
        Dim WorkingAreaHieght As Integer = Screen.GetWorkingArea(Me).Height
        Dim lngLabelHeight As Double = Common.giCharSize * 1.5 * 2

        ZoomBox1.AutoSize = False
        ZoomBox1.Font = New System.Drawing.Font("Arial", Common.giCharSize, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        ZoomBox1.Location = New System.Drawing.Point(0, CInt(WorkingAreaHieght - _Top - (lngLabelHeight + 10)))
        ZoomBox1.Size = New System.Drawing.Size(WorkingAreaWidth, CInt(lngLabelHeight))
        ZoomBox1.BorderStyle = BorderStyle.FixedSingle
        ZoomBox1.TabIndex = 99
        ZoomBox1.TabStop = False
        ZoomBox1.Text = ""
        ZoomBox1.ForeColor = Common.giColoreTesto
        ZoomBox1.BackColor = Common.giColoreSfondo
        Dim initialStyle As UInteger = GetWindowLong(ZoomBox1.Handle, -16)
        SetWindowLong(ZoomBox1.Handle, -16, CUInt(initialStyle Or &H2000UL))
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.ZoomBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(100, 1044)
        Me.Panel1.TabIndex = 3
        MyBase.InitializeComponent()
        '
        'ListBox1
        '
        Dim TotalWidth As Integer = Me.ClientSize.Width
        Dim VoceWidth As Double = TotalWidth / 2

        ListBox1.Location = New System.Drawing.Point(10, 10)
        ListBox1.Size = New System.Drawing.Size(CInt(VoceWidth - 15), Me.ClientSize.Height - ZoomBox1.Height)
        ListBox1.FormattingEnabled = True
        ListBox1.ItemHeight = 20
        ListBox1.TabIndex = 0
        '
        'ListBox2
        '
        ListBox2.Location = New System.Drawing.Point(CInt(VoceWidth + 5), 10)
        ListBox2.Size = New System.Drawing.Size(ListBox1.Width, ListBox1.Height)

        ListBox2.FormattingEnabled = True
        ListBox2.ItemHeight = 20
        ListBox2.TabIndex = 1
        ListBox2.TabStop = False

        '
        'Label1
        '
        Label1.Location = New System.Drawing.Point(10, 10)
        Label1.Size = New System.Drawing.Size(Me.ClientSize.Width - 20, Label1.Font.Height + 4)
        Label1.TabIndex = 0
        Label1.TabStop = False
        Label1.Text = "Cosa cerchi: "
        '
        'TextBox1
        '
        TextBox1.Location = New System.Drawing.Point(10, Label1.Bottom + 5)
        TextBox1.Size = New System.Drawing.Size(Label1.Width, TextBox1.Font.Height + 4)
        TextBox1.TabIndex = 1
        TextBox1.TabStop = True

        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(1901, 24)
        Me.WebBrowser1.Margin = New System.Windows.Forms.Padding(6)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(37, 37)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScriptErrorsSuppressed = True
        Me.WebBrowser1.Size = New System.Drawing.Size(458, 462)
        Me.WebBrowser1.TabIndex = 2
        Me.WebBrowser1.Visible = False
        '
        'WebBrowser2
        '
        Me.WebBrowser2.Location = New System.Drawing.Point(1901, 497)
        Me.WebBrowser2.Margin = New System.Windows.Forms.Padding(6)
        Me.WebBrowser2.MinimumSize = New System.Drawing.Size(37, 37)
        Me.WebBrowser2.Name = "WebBrowser2"
        Me.WebBrowser2.ScriptErrorsSuppressed = True
        Me.WebBrowser2.Size = New System.Drawing.Size(458, 462)
        Me.WebBrowser2.TabIndex = 3
        Me.WebBrowser2.Visible = False
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
