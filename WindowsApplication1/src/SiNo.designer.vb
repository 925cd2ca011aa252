<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiNo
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

    'Richiesto da Progettazione Win Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Schede
    'Può essere modificata in Progettazione schede.
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Label1 = New WindowsApplication1.Winlucy.GUI.WinlucyLabel()
        Me.ListBox1 = New WindowsApplication1.Winlucy.GUI.WinlucyListbox()
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Label1)
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.KeyPreview = True
        Me.Name = "SiNo"
        Me.Text = "WinLucy - Si o no?"
        MyBase.InitializeComponent()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 10)
        Me.Label1.Size = New System.Drawing.Size(Me.ClientSize.Width - 20, Me.Label1.Font.Height + 4)
        Me.Label1.TabIndex = 0
        Me.Label1.TabStop = False
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(10, Me.Label1.Bottom + 5)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(120, (Me.Label1.Font.Height + 4) * 2)
        Me.ListBox1.TabIndex = 1
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As WindowsApplication1.Winlucy.GUI.WinlucyLabel
    Friend WithEvents ListBox1 As WindowsApplication1.Winlucy.GUI.WinlucyListbox
End Class
