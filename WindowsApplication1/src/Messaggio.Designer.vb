<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Messaggio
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
    Me.Label1 = New WindowsApplication1.Winlucy.GUI.WinlucyLabel
    Me.Controls.Add(Me.Label1)
    Me.BackColor = Common.giColoreSfondo
    Me.ControlBox = False
    Me.ForeColor = Common.giColoreTesto
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Name = "Messaggio"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "WinLucy - Messaggio"
    Me.TransparencyKey = System.Drawing.Color.Black
    Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

    MyBase.InitializeComponent()

    ' questa zoombox non la vogliamo da winlucyform, serve solo la label
    ZoomBox1.Hide()

    '
    ' Label1
    '
    Me.Label1.AutoSize = False
    Me.Label1.Location = New System.Drawing.Point(10, 10)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(Screen.GetWorkingArea(Me).Width, CInt(giCharSize * 1.5 * 2))
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "Label1"
    Me.Label1.Font = New System.Drawing.Font("Arial", giCharSize, FontStyle.Regular, GraphicsUnit.Point)

        ' tolgo il bordo del message box
        Dim iTmp As UInteger = GetWindowLong(ZoomBox1.Handle, -16) Or &H2000
        ' Set the long value in the window information.
        SetWindowLong(ZoomBox1.Handle, -16, iTmp)


        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As WindowsApplication1.Winlucy.GUI.WinlucyLabel

End Class
