<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileUnzip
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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeComponent()
        MyBase.InitializeComponent()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.MessaggioTesto = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit()
        Me.SuspendLayout()
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'MessaggioTesto
        '
        Me.MessaggioTesto.BackColor = System.Drawing.Color.Black
        Me.MessaggioTesto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessaggioTesto.Font = New System.Drawing.Font("Lucida Console", 44.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MessaggioTesto.ForeColor = System.Drawing.Color.White
        Me.MessaggioTesto.Location = New System.Drawing.Point(0, 0)
        Me.MessaggioTesto.Name = "MessaggioTesto"
        Me.MessaggioTesto.ReadOnly = True
        Me.MessaggioTesto.Size = New System.Drawing.Size(792, 573)
        Me.MessaggioTesto.TabIndex = 0
        Me.MessaggioTesto.Text = ""
        '
        'FileUnzip
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.ControlBox = False
        Me.Controls.Add(Me.MessaggioTesto)
        Me.ForeColor = System.Drawing.Color.White
        Me.Name = "FileUnzip"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - FileUnzip"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents MessaggioTesto As WindowsApplication1.Winlucy.GUI.WinlucyRichedit
End Class
