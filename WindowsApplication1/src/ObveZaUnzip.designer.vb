<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ObveZaUnzip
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeComponent()
        MyBase.InitializeComponent()
        Me.messaggioTesto = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        '
        'messaggioTesto
        '
        Me.messaggioTesto.BackColor = System.Drawing.Color.Black
        Me.messaggioTesto.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.messaggioTesto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.messaggioTesto.Font = New System.Drawing.Font("Lucida Console", 44.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.messaggioTesto.ForeColor = System.Drawing.Color.White
        Me.messaggioTesto.Location = New System.Drawing.Point(0, 0)
        Me.messaggioTesto.Name = "messaggioTesto"
        Me.messaggioTesto.ReadOnly = True
        Me.messaggioTesto.Size = New System.Drawing.Size(792, 573)
        Me.messaggioTesto.TabIndex = 0
        Me.messaggioTesto.Text = ""
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'ObveZaUnzip
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.ControlBox = False
        Me.Controls.Add(Me.messaggioTesto)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "ObveZaUnzip"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - ObveZaUnzip"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents messaggioTesto As WindowsApplication1.Winlucy.GUI.WinlucyRichedit
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
End Class
