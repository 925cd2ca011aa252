<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelezionaSintesiInLista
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
        Me.ListBox1 = New WindowsApplication1.Winlucy.GUI.WinlucyListbox
        Me.Label1 = New WindowsApplication1.Winlucy.GUI.WinlucyLabel
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Label1)
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.KeyPreview = True
        Me.Name = "SelezionaStringaInLista"
        Me.Text = "WinLucy - Seleziona"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        MyBase.InitializeComponent()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(ClientSize.Width - 20, Label1.Font.Height + 4)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Label1"
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 20
        Me.ListBox1.Location = New System.Drawing.Point(10, Label1.Bottom + 10)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(ClientSize.Width - 20, Me.ZoomBox1.Top - 20 - Label1.Height)
        Me.ListBox1.TabIndex = 0
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListBox1 As WindowsApplication1.Winlucy.GUI.WinlucyListbox
    Friend WithEvents Label1 As WindowsApplication1.Winlucy.GUI.WinlucyLabel
End Class
