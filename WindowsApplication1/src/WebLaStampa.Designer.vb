<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebLaStampa
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

    'Form overrides dispose to clean up the component list.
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
    'Può essere modificata in Progettazione Windows Form.
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeComponent()
        MyBase.InitializeComponent()
        MyBase.ZoomBox1.Hide()

        Me.WebText = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit()
        Me.SuspendLayout()
        '
        'WebText
        '
        Me.WebText.BackColor = System.Drawing.Color.Black
        Me.WebText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebText.ForeColor = System.Drawing.Color.White
        Me.WebText.Location = New System.Drawing.Point(0, 0)
        Me.WebText.Name = "WebText"
        Me.WebText.Size = New System.Drawing.Size(792, 573)
        Me.WebText.TabIndex = 0
        Me.WebText.Text = ""
        '
        'WebLaStampa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.ControlBox = False
        Me.Controls.Add(Me.WebText)
        Me.ForeColor = System.Drawing.Color.White
        Me.Name = "WebLaStampa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WebLaStampa"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents WebText As WindowsApplication1.Winlucy.GUI.WinlucyRichedit


End Class
