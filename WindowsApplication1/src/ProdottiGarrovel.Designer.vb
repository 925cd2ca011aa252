<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProdottiGarrovel
    Inherits Winlucy.GUI.WinlucyForm

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeComponent()

        MyBase.InitializeComponent()
        ZoomBox1.Hide()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.WebText = New WindowsApplication1.Winlucy.GUI.WinlucyRichedit
        Me.SuspendLayout()
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(437, 282)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScriptErrorsSuppressed = True
        Me.WebBrowser1.Size = New System.Drawing.Size(250, 250)
        Me.WebBrowser1.TabIndex = 0
        Me.WebBrowser1.TabStop = False
        Me.WebBrowser1.Visible = False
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
        Me.WebText.TabIndex = 1
        Me.WebText.Text = ""
        '
        'ProdottiGarrovel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.ControlBox = False
        Me.Controls.Add(Me.WebText)
        Me.Controls.Add(Me.WebBrowser1)
        Me.ForeColor = System.Drawing.Color.White
        Me.Name = "WebOfferteAusiliTiflo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - Offerte Garrovel"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents WebText As Winlucy.GUI.WinlucyRichedit

End Class
