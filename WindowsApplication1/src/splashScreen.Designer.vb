Public Class splashScreen
    Inherits Winlucy.GUI.WinlucyForm
    Public Sub New()
        Me.SuspendLayout()

        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.KeyPreview = True
        Me.Text = "WINLUCY... AVVIO IN CORSO"
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Size = New Size(900, 556)

        InitializeComponent()

        Me.BackColor = Color.White
        'Visualizzo lo splash screen con il logo al centro
        ZoomBox1.visible = False

        Dim pbox As New PictureBox
        pbox.Size = New Drawing.Size(900, 556)
        pbox.Image = Bitmap.FromFile(System.AppDomain.CurrentDomain.BaseDirectory & "winlucylogo.ico")

        pbox.SizeMode = PictureBoxSizeMode.CenterImage
        Me.Controls.Add(pbox)
        Me.Font = New System.Drawing.Font("Segoe UI Emoji", 200.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
    End Sub
End Class
