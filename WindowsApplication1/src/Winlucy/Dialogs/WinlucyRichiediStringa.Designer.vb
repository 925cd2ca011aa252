Namespace Winlucy.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WinlucyRichiediStringa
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
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1 = New WindowsApplication1.Winlucy.GUI.WinlucyLabel
        '
        'TextBox1
        '
        Me.TextBox1 = New System.Windows.Forms.TextBox
        '
        'Me
        '
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.KeyPreview = True
        Me.Name = "WinlucyRichiediStringa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - Inserisci"
        MyBase.InitializeComponent()
        '
        'Label1
        '
        Me.Label1.AutoSize = False
        Me.Label1.Location = New System.Drawing.Point(10, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(Me.ClientSize.Width - 20, (Me.Label1.Font.Height + 4) * 2)
        Me.Label1.TabIndex = 0
        Me.Label1.TabStop = False
        Me.Label1.Text = "Label1"
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.TextBox1.Location = New System.Drawing.Point(10, Me.Label1.Bottom + 5)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(Me.Label1.Width, Me.TextBox1.Font.Height + 4)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.TabStop = True
        Me.TextBox1.BackColor = Common.giColoreSfondo
        Me.TextBox1.ForeColor = Common.giColoreTesto
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As WindowsApplication1.Winlucy.GUI.WinlucyLabel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
End Class
End Namespace
