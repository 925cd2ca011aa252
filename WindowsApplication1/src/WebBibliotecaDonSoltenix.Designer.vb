<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebBibliotecaDonSoltenix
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
        MyBase.ZoomBox1.Hide()
        Me.Testo = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit()
        Me.SuspendLayout()
        '
        'Testo
        '
        Me.Testo.BackColor = System.Drawing.Color.Black
        Me.Testo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Testo.Font = New System.Drawing.Font("Lucida Console", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Testo.ForeColor = System.Drawing.Color.White
        Me.Testo.Location = New System.Drawing.Point(0, 0)
        Me.Testo.Margin = New System.Windows.Forms.Padding(6)
        Me.Testo.Name = "Testo"
        Me.Testo.ReadOnly = True
        Me.Testo.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.Testo.Size = New System.Drawing.Size(1452, 1043)
        Me.Testo.TabIndex = 0
        Me.Testo.Text = ""
        '
        'WebBibliotecaDonSoltenix
        '
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(1452, 1043)
        Me.ControlBox = False
        Me.Controls.Add(Me.Testo)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.Name = "WebBibliotecaDonSoltenix"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - La Biblioteca di Don Soltenix"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

        Me.ForeColor = Common.giColoreTesto
        Me.BackColor = Common.giColoreSfondo

    End Sub
    Friend WithEvents Testo As Winlucy.GUI.WinlucyRichedit
End Class
