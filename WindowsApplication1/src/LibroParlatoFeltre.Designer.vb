Imports WindowsApplication1.Winlucy.GUI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LibroParlatoFeltre
    Inherits WinlucyForm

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
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeComponent()
        MyBase.InitializeComponent()
        Me.ZoomBox1.Hide()
        Me.MessaggioTesto = New WinlucyRichedit
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.SuspendLayout()
        '
        'MessaggioTesto
        '
        Me.MessaggioTesto.BackColor = System.Drawing.Color.Black
        Me.MessaggioTesto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessaggioTesto.ForeColor = System.Drawing.Color.White
        Me.MessaggioTesto.Location = New System.Drawing.Point(0, 0)
        Me.MessaggioTesto.Name = "MessaggioTesto"
        Me.MessaggioTesto.ReadOnly = True
        Me.MessaggioTesto.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.MessaggioTesto.Size = New System.Drawing.Size(792, 573)
        Me.MessaggioTesto.TabIndex = 0
        Me.MessaggioTesto.Text = ""
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(375, 126)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScriptErrorsSuppressed = True
        Me.WebBrowser1.Size = New System.Drawing.Size(250, 250)
        Me.WebBrowser1.TabIndex = 1
        Me.WebBrowser1.Visible = False
        '
        'LibroParlatoFeltre
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.ControlBox = False
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.MessaggioTesto)
        Me.ForeColor = System.Drawing.Color.White
        Me.Name = "LibroParlatoFeltre"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - LibroParlatoFeltre"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MessaggioTesto As WinlucyRichedit
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
End Class
