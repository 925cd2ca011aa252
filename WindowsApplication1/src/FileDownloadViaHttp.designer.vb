<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileDownloadViaHttp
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
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
 Protected Overrides Sub InitializeComponent()
        MyBase.InitializeComponent()
        Me.ZoomBox1.Hide()
        Me.MessaggioTesto = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        '
        'MessaggioTesto
        '
        Me.MessaggioTesto.BackColor = System.Drawing.Color.Black
        Me.MessaggioTesto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessaggioTesto.ForeColor = System.Drawing.Color.White
        Me.MessaggioTesto.Location = New System.Drawing.Point(0, 0)
        Me.MessaggioTesto.Margin = New System.Windows.Forms.Padding(18, 14, 18, 14)
        Me.MessaggioTesto.Name = "MessaggioTesto"
        Me.MessaggioTesto.ReadOnly = True
        Me.MessaggioTesto.Size = New System.Drawing.Size(1362, 741)
        Me.MessaggioTesto.TabIndex = 0
        Me.MessaggioTesto.Text = ""
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'FileDownloadViaHttp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(36.0!, 59.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(1362, 741)
        Me.ControlBox = False
        Me.Controls.Add(Me.MessaggioTesto)
        Me.Font = New System.Drawing.Font("Lucida Console", 44.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Margin = New System.Windows.Forms.Padding(18, 14, 18, 14)
        Me.Name = "FileDownloadViaHttp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - FileDownloadViaHttp"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MessaggioTesto As Winlucy.GUI.WinlucyRichedit
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
End Class
