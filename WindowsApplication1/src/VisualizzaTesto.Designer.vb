<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VisualizzaTesto
#Region "Codice generato da Progettazione Windows Form"

    'Il metodo InitializeComponent è richiesto per il funzionamento del designer.
    'Non modificarlo nell'editor del codice.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Me.Testo = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit()
        Me.SuspendLayout()
        '
        'Testo
        '
        Me.Testo.BackColor = System.Drawing.Color.Black
        Me.Testo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Testo.ForeColor = System.Drawing.Color.White
        Me.Testo.Location = New System.Drawing.Point(0, 0)
        Me.Testo.Name = "Testo"
        Me.Testo.ReadOnly = True
        Me.Testo.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.Testo.Size = New System.Drawing.Size(792, 573)
        Me.Testo.TabIndex = 0
        Me.Testo.Text = ""
        '
        'VisualizzaTesto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.ControlBox = False
        Me.Controls.Add(Me.Testo)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "VisualizzaTesto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - Visualizza Testo"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Testo As WindowsApplication1.Winlucy.GUI.WinlucyRichedit
#End Region

End Class
