<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ObveZaDownload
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

	'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
  'Può essere modificata in Progettazione Windows Form.  
  'Non modificarla mediante l'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()> _
	Protected Overrides Sub InitializeComponent()

    MyBase.InitializeComponent()

    ZoomBox1.Hide()

    Me.MessaggioTesto = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit()
    Me.SuspendLayout()
    '
    'MessaggioTesto
    '
    Me.MessaggioTesto.BackColor = System.Drawing.Color.Black
    Me.MessaggioTesto.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.MessaggioTesto.Cursor = System.Windows.Forms.Cursors.No
    Me.MessaggioTesto.Dock = System.Windows.Forms.DockStyle.Fill
    Me.MessaggioTesto.Font = New System.Drawing.Font("Lucida Console", 44.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.MessaggioTesto.ForeColor = System.Drawing.Color.White
    Me.MessaggioTesto.Location = New System.Drawing.Point(0, 0)
    Me.MessaggioTesto.Name = "MessaggioTesto"
    Me.MessaggioTesto.ReadOnly = True
    Me.MessaggioTesto.Size = New System.Drawing.Size(792, 573)
    Me.MessaggioTesto.TabIndex = 0
    Me.MessaggioTesto.Text = ""
    '
    'ObveZaDownload1
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.Black
    Me.ClientSize = New System.Drawing.Size(792, 573)
    Me.ControlBox = False
    Me.Controls.Add(Me.MessaggioTesto)
    Me.ForeColor = System.Drawing.Color.White
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Name = "ObveZaDownload1"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "WinLucy - ObveZa Download"
    Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents MessaggioTesto As Winlucy.GUI.WinlucyRichedit
End Class
