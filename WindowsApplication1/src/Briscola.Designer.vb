Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Briscola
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.PictureBoxCarta3PC = New System.Windows.Forms.PictureBox()
        Me.PictureBoxCarta2PC = New System.Windows.Forms.PictureBox()
        Me.PictureBoxCarta1PC = New System.Windows.Forms.PictureBox()
        Me.PictureBoxCartaGiocata = New System.Windows.Forms.PictureBox()
        Me.PictureBoxCartaScoperta = New System.Windows.Forms.PictureBox()
        Me.PictureBoxCarta3Giocatore = New System.Windows.Forms.PictureBox()
        Me.PictureBoxCarta2Giocatore = New System.Windows.Forms.PictureBox()
        Me.PictureBoxCarta1Giocatore = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PictureBoxCarta3PC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxCarta2PC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxCarta1PC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxCartaGiocata, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxCartaScoperta, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxCarta3Giocatore, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxCarta2Giocatore, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxCarta1Giocatore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 52.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBoxCarta3PC, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBoxCarta2PC, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBoxCarta1PC, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBoxCartaGiocata, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBoxCartaScoperta, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBoxCarta3Giocatore, 3, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBoxCarta2Giocatore, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBoxCarta1Giocatore, 1, 4)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(794, 575)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'PictureBoxCarta3PC
        '
        Me.PictureBoxCarta3PC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxCarta3PC.Location = New System.Drawing.Point(669, 3)
        Me.PictureBoxCarta3PC.Name = "PictureBoxCarta3PC"
        Me.PictureBoxCarta3PC.Size = New System.Drawing.Size(122, 166)
        Me.PictureBoxCarta3PC.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxCarta3PC.TabIndex = 2
        Me.PictureBoxCarta3PC.TabStop = False
        '
        'PictureBoxCarta2PC
        '
        Me.PictureBoxCarta2PC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxCarta2PC.Location = New System.Drawing.Point(542, 3)
        Me.PictureBoxCarta2PC.Name = "PictureBoxCarta2PC"
        Me.PictureBoxCarta2PC.Size = New System.Drawing.Size(121, 166)
        Me.PictureBoxCarta2PC.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxCarta2PC.TabIndex = 1
        Me.PictureBoxCarta2PC.TabStop = False
        '
        'PictureBoxCarta1PC
        '
        Me.PictureBoxCarta1PC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxCarta1PC.Location = New System.Drawing.Point(415, 3)
        Me.PictureBoxCarta1PC.Name = "PictureBoxCarta1PC"
        Me.PictureBoxCarta1PC.Size = New System.Drawing.Size(121, 166)
        Me.PictureBoxCarta1PC.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxCarta1PC.TabIndex = 0
        Me.PictureBoxCarta1PC.TabStop = False
        '
        'PictureBoxCartaGiocata
        '
        Me.PictureBoxCartaGiocata.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxCartaGiocata.Location = New System.Drawing.Point(542, 203)
        Me.PictureBoxCartaGiocata.Name = "PictureBoxCartaGiocata"
        Me.PictureBoxCartaGiocata.Size = New System.Drawing.Size(121, 166)
        Me.PictureBoxCartaGiocata.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxCartaGiocata.TabIndex = 3
        Me.PictureBoxCartaGiocata.TabStop = False
        '
        'PictureBoxCartaScoperta
        '
        Me.PictureBoxCartaScoperta.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxCartaScoperta.Location = New System.Drawing.Point(415, 203)
        Me.PictureBoxCartaScoperta.Name = "PictureBoxCartaScoperta"
        Me.PictureBoxCartaScoperta.Size = New System.Drawing.Size(121, 166)
        Me.PictureBoxCartaScoperta.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxCartaScoperta.TabIndex = 4
        Me.PictureBoxCartaScoperta.TabStop = False
        '
        'PictureBoxCarta3Giocatore
        '
        Me.PictureBoxCarta3Giocatore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxCarta3Giocatore.Location = New System.Drawing.Point(669, 403)
        Me.PictureBoxCarta3Giocatore.Name = "PictureBoxCarta3Giocatore"
        Me.PictureBoxCarta3Giocatore.Size = New System.Drawing.Size(122, 169)
        Me.PictureBoxCarta3Giocatore.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxCarta3Giocatore.TabIndex = 9
        Me.PictureBoxCarta3Giocatore.TabStop = False
        '
        'PictureBoxCarta2Giocatore
        '
        Me.PictureBoxCarta2Giocatore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxCarta2Giocatore.Location = New System.Drawing.Point(542, 403)
        Me.PictureBoxCarta2Giocatore.Name = "PictureBoxCarta2Giocatore"
        Me.PictureBoxCarta2Giocatore.Size = New System.Drawing.Size(121, 169)
        Me.PictureBoxCarta2Giocatore.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxCarta2Giocatore.TabIndex = 8
        Me.PictureBoxCarta2Giocatore.TabStop = False
        '
        'PictureBoxCarta1Giocatore
        '
        Me.PictureBoxCarta1Giocatore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxCarta1Giocatore.Location = New System.Drawing.Point(415, 403)
        Me.PictureBoxCarta1Giocatore.Name = "PictureBoxCarta1Giocatore"
        Me.PictureBoxCarta1Giocatore.Size = New System.Drawing.Size(121, 169)
        Me.PictureBoxCarta1Giocatore.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxCarta1Giocatore.TabIndex = 7
        Me.PictureBoxCarta1Giocatore.TabStop = False
        '
        'Briscola
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(794, 575)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Name = "Briscola"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WinLucy - Briscola"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.PictureBoxCarta3PC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxCarta2PC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxCarta1PC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxCartaGiocata, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxCartaScoperta, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxCarta3Giocatore, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxCarta2Giocatore, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxCarta1Giocatore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PictureBoxCarta1PC As PictureBox
    Friend WithEvents PictureBoxCarta2PC As PictureBox
    Friend WithEvents PictureBoxCarta3PC As PictureBox
    Friend WithEvents PictureBoxCartaGiocata As PictureBox
    Friend WithEvents PictureBoxCartaScoperta As PictureBox
    Friend WithEvents PictureBoxCarta1Giocatore As PictureBox
    Friend WithEvents PictureBoxCarta2Giocatore As PictureBox
    Friend WithEvents PictureBoxCarta3Giocatore As PictureBox
End Class
