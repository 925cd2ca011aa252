<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditorCorpoMessaggio
    Inherits Winlucy.GUI.WinlucyForm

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
        ZoomBox1.Hide()
        Me.TextEditor = New Winlucy.GUI.WinlucyRichedit
        Me.SuspendLayout()
        '
        'TextEditor
        '
        Me.TextEditor.AccessibleRole = System.Windows.Forms.AccessibleRole.Text
        Me.TextEditor.BackColor = System.Drawing.Color.Black
        Me.TextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextEditor.Font = New System.Drawing.Font("Lucida Console", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextEditor.ForeColor = System.Drawing.Color.White
        Me.TextEditor.Location = New System.Drawing.Point(0, 0)
        Me.TextEditor.Name = "TextEditor"
        Me.TextEditor.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.TextEditor.Size = New System.Drawing.Size(792, 573)
        Me.TextEditor.TabIndex = 0
        Me.TextEditor.Text = " "
        '
        'EditorCorpoMessaggio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.ControlBox = False
        Me.Controls.Add(Me.TextEditor)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "EditorCorpoMessaggio"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - EditorCorpoMessaggio"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TextEditor As Winlucy.GUI.WinlucyRichedit
End Class
