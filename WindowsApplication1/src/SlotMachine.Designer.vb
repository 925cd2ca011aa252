<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SlotMachine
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
        MyBase.InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ImmagineSimbolo1 = New System.Windows.Forms.PictureBox()
        Me.ImmagineSimbolo2 = New System.Windows.Forms.PictureBox()
        Me.ImmagineSimbolo3 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.ImmagineSimbolo1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImmagineSimbolo2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImmagineSimbolo3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ImmagineSimbolo1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ImmagineSimbolo2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ImmagineSimbolo3, 2, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(792, 573)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'ImmagineSimbolo1
        '
        Me.ImmagineSimbolo1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImmagineSimbolo1.InitialImage = Nothing
        Me.ImmagineSimbolo1.Location = New System.Drawing.Point(3, 3)
        Me.ImmagineSimbolo1.Name = "ImmagineSimbolo1"
        Me.ImmagineSimbolo1.Size = New System.Drawing.Size(255, 567)
        Me.ImmagineSimbolo1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.ImmagineSimbolo1.TabIndex = 0
        Me.ImmagineSimbolo1.TabStop = False
        '
        'ImmagineSimbolo2
        '
        Me.ImmagineSimbolo2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImmagineSimbolo2.InitialImage = Nothing
        Me.ImmagineSimbolo2.Location = New System.Drawing.Point(264, 3)
        Me.ImmagineSimbolo2.Name = "ImmagineSimbolo2"
        Me.ImmagineSimbolo2.Size = New System.Drawing.Size(263, 567)
        Me.ImmagineSimbolo2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.ImmagineSimbolo2.TabIndex = 1
        Me.ImmagineSimbolo2.TabStop = False
        '
        'ImmagineSimbolo3
        '
        Me.ImmagineSimbolo3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImmagineSimbolo3.InitialImage = Nothing
        Me.ImmagineSimbolo3.Location = New System.Drawing.Point(533, 3)
        Me.ImmagineSimbolo3.Name = "ImmagineSimbolo3"
        Me.ImmagineSimbolo3.Size = New System.Drawing.Size(256, 567)
        Me.ImmagineSimbolo3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.ImmagineSimbolo3.TabIndex = 2
        Me.ImmagineSimbolo3.TabStop = False
        '
        'SlotMachine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.ForeColor = System.Drawing.Color.White
        Me.Name = "SlotMachine"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Winlucy - Slot Machine"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.ImmagineSimbolo1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImmagineSimbolo2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImmagineSimbolo3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ImmagineSimbolo1 As PictureBox
    Friend WithEvents ImmagineSimbolo2 As PictureBox
    Friend WithEvents ImmagineSimbolo3 As PictureBox
End Class
