<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CountDown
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
  'Non modificarla nell'editor del codice.
  <System.Diagnostics.DebuggerStepThrough()> _
  Protected Overrides Sub InitializeComponent()
    MyBase.InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Me.RichTextBox1 = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit()
    Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
    Me.SuspendLayout()
    '
    'RichTextBox1
    '
    Me.RichTextBox1.BackColor = System.Drawing.Color.Black
    Me.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.RichTextBox1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.RichTextBox1.Font = New System.Drawing.Font("Lucida Console", 72.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.RichTextBox1.ForeColor = System.Drawing.Color.White
    Me.RichTextBox1.Location = New System.Drawing.Point(0, 0)
    Me.RichTextBox1.Name = "RichTextBox1"
    Me.RichTextBox1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
    Me.RichTextBox1.Size = New System.Drawing.Size(792, 573)
    Me.RichTextBox1.TabIndex = 0
    Me.RichTextBox1.TabStop = False
    Me.RichTextBox1.Text = ""
    '
    'Timer1
    '
    '
    'CountDown
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.Black
    Me.ClientSize = New System.Drawing.Size(792, 573)
    Me.Controls.Add(Me.RichTextBox1)
    Me.ForeColor = System.Drawing.Color.White
    Me.Name = "CountDown"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "WinLucy - CountDown"
    Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents RichTextBox1 As WindowsApplication1.Winlucy.GUI.WinlucyRichedit
  Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
