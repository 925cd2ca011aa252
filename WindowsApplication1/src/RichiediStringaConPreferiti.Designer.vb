<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RichiediStringaConPreferiti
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
        Me.SuspendLayout
        '
        'Label1
        '
        Me.Label1 = New WindowsApplication1.Winlucy.GUI.WinlucyLabel
        '
        'ComboBox1
        '
        Me.ComboBox1 = New WindowsApplication1.Winlucy.GUI.WinlucyCombo
        '
        'Me
        '
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox1)
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ControlBox = false
        Me.MaximizeBox = false
        Me.KeyPreview = true
        Me.ForeColor = System.Drawing.Color.White
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Ricerca Youtube"
        MyBase.InitializeComponent
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 10)
        Me.Label1.Size = New System.Drawing.Size(Me.ClientSize.Width - 20, Label1.Font.Height + 4)
        Me.Label1.TabIndex = 0
        Me.Label1.TabStop = false
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(10, Label1.Bottom+5)
        Me.ComboBox1.Size = New System.Drawing.Size(Label1.Width, Me.ComboBox1.Font.Height + 4)
        Me.ComboBox1.TabIndex = 1
        Me.ComboBox1.TabStop = true
        Me.ComboBox1.BackColor = Common.giColoreSfondo
        Me.ComboBox1.ForeColor = Common.giColoreTesto
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents Label1 As WindowsApplication1.Winlucy.GUI.WinlucyLabel
    Friend WithEvents ComboBox1 As WindowsApplication1.Winlucy.GUI.WinlucyCombo
End Class
