<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebIlCorriereAdriatico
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
        Call MyBase.InitializeComponent()
        MyBase.ZoomBox1.Hide()
        Me.WebText = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit()
        Me.SuspendLayout()
        '
        'WebText
        '
        Me.WebText.BackColor = System.Drawing.Color.Black
        Me.WebText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebText.ForeColor = System.Drawing.Color.White
        Me.WebText.Location = New System.Drawing.Point(0, 0)
        Me.WebText.Name = "WebText"
        Me.WebText.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.WebText.Size = New System.Drawing.Size(792, 573)
        Me.WebText.TabIndex = 0
        Me.WebText.Text = ""
        '
        'WebIlCorriereAdriatico
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.ControlBox = False
        Me.Controls.Add(Me.WebText)
        Me.ForeColor = System.Drawing.Color.White
        Me.Name = "WebIlCorriereAdriatico"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - Il Corriere Adriatico"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WebText As Winlucy.GUI.WinlucyRichedit
End Class
