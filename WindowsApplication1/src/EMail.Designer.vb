<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EMail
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
        Me.MailMessages = New WindowsApplication1.Winlucy.GUI.WinlucyListbox()
        Me.ContenutoMessaggio = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'MailMessages
        '
        Me.MailMessages.AccessibleRole = System.Windows.Forms.AccessibleRole.List
        Me.MailMessages.BackColor = System.Drawing.Color.Black
        Me.MailMessages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MailMessages.Font = New System.Drawing.Font("Lucida Console", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MailMessages.ForeColor = System.Drawing.Color.White
        Me.MailMessages.FormattingEnabled = True
        Me.MailMessages.ItemHeight = 29
        Me.MailMessages.Location = New System.Drawing.Point(0, 0)
        Me.MailMessages.Name = "MailMessages"
        Me.MailMessages.Size = New System.Drawing.Size(792, 573)
        Me.MailMessages.TabIndex = 1
        '
        'ContenutoMessaggio
        '
        Me.ContenutoMessaggio.AccessibleRole = System.Windows.Forms.AccessibleRole.Text
        Me.ContenutoMessaggio.BackColor = System.Drawing.Color.Black
        Me.ContenutoMessaggio.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContenutoMessaggio.Font = New System.Drawing.Font("Lucida Console", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContenutoMessaggio.ForeColor = System.Drawing.Color.White
        Me.ContenutoMessaggio.Location = New System.Drawing.Point(0, 0)
        Me.ContenutoMessaggio.Name = "ContenutoMessaggio"
        Me.ContenutoMessaggio.ReadOnly = True
        Me.ContenutoMessaggio.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.ContenutoMessaggio.Size = New System.Drawing.Size(792, 573)
        Me.ContenutoMessaggio.TabIndex = 2
        Me.ContenutoMessaggio.Text = ""
        Me.ContenutoMessaggio.Visible = False
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(273, 535)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(242, 23)
        Me.ProgressBar.TabIndex = 0
        Me.ProgressBar.Visible = False
        '
        'EMail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.ControlBox = False
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.ContenutoMessaggio)
        Me.Controls.Add(Me.MailMessages)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "EMail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - EMail"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MailMessages As Winlucy.GUI.WinlucyListbox
    Friend WithEvents ContenutoMessaggio As Winlucy.GUI.WinlucyRichedit
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
End Class
