<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebYouTube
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeComponent()
        MyBase.InitializeComponent()
        Me.ZoomBox1.Hide()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WebYouTube))
        Me.panBrowser = New System.Windows.Forms.Panel()
        Me.wmPlayer = New AxWMPLib.AxWindowsMediaPlayer()
        Me.panBrowser.SuspendLayout()
        CType(Me.wmPlayer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panBrowser
        '
        Me.panBrowser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.panBrowser.Controls.Add(Me.wmPlayer)
        Me.panBrowser.Location = New System.Drawing.Point(0, 0)
        Me.panBrowser.Margin = New System.Windows.Forms.Padding(6)
        Me.panBrowser.Name = "panBrowser"
        Me.panBrowser.Size = New System.Drawing.Size(1452, 1058)
        Me.panBrowser.TabIndex = 1
        '
        'wmPlayer
        '
        Me.wmPlayer.Enabled = True
        Me.wmPlayer.Location = New System.Drawing.Point(502, 302)
        Me.wmPlayer.Name = "wmPlayer"
        Me.wmPlayer.OcxState = CType(resources.GetObject("wmPlayer.OcxState"), System.Windows.Forms.AxHost.State)
        Me.wmPlayer.Size = New System.Drawing.Size(75, 23)
        Me.wmPlayer.TabIndex = 0
        '
        'WebYouTube
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(1452, 1044)
        Me.ControlBox = False
        Me.Controls.Add(Me.panBrowser)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.Name = "WebYouTube"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - YouTube"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.panBrowser.ResumeLayout(False)
        CType(Me.wmPlayer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panBrowser As System.Windows.Forms.Panel
    Friend WithEvents wmPlayer As AxWMPLib.AxWindowsMediaPlayer
End Class
