<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileManager
    Inherits Winlucy.GUI.WinlucyForm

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

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere eseguita in Progettazione Windows Form.  
    'Non eseguirla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeComponent()
        MyBase.InitializeComponent()

        Me.ListBox1 = New WindowsApplication1.Winlucy.GUI.WinlucyListbox
        Me.Label1 = New WindowsApplication1.Winlucy.GUI.WinlucyLabel
        Me.MessaggioCopiaInCorso = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Dim ww As Double = Me.ClientSize.Width / 2
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 16
        Me.ListBox1.Location = New System.Drawing.Point(10, 40)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox1.Size = New System.Drawing.Size(ww - 15, Me.ClientSize.Height - Me.ZoomBox1.Height)
        Me.ListBox1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Label1"
        '
        'MessaggioCopiaInCorso
        '
        Me.MessaggioCopiaInCorso.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessaggioCopiaInCorso.Location = New System.Drawing.Point(0, 0)
        Me.MessaggioCopiaInCorso.Name = "MessaggioCopiaInCorso"
        Me.MessaggioCopiaInCorso.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.MessaggioCopiaInCorso.Size = New System.Drawing.Size(792, 247)
        Me.MessaggioCopiaInCorso.TabIndex = 5
        Me.MessaggioCopiaInCorso.TabStop = False
        Me.MessaggioCopiaInCorso.Text = ""
        Me.MessaggioCopiaInCorso.Visible = False
        '
        'FileManager
        '
        Me.BackColor = Common.giColoreSfondo
        Me.ControlBox = False
        Me.Controls.Add(Me.MessaggioCopiaInCorso)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListBox1)
        Me.ForeColor = Common.giColoreTesto
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "FileManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - FileManager"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListBox1 As Winlucy.GUI.WinlucyListbox
    Friend WithEvents Label1 As Winlucy.GUI.WinlucyLabel
    Friend WithEvents MessaggioCopiaInCorso As Winlucy.GUI.WinlucyRichedit
End Class
