Namespace Winlucy.GUI
Partial Class WinlucyForm
    Inherits System.Windows.Forms.Form

    Public WithEvents ZoomBox1 As WinlucyLabel

    Protected Overridable Sub InitializeComponent()

        Me.ZoomBox1 = New WinlucyLabel()

        Me.Controls.Add(Me.ZoomBox1)
        Me.BackColor = Common.giColoreSfondo
        Me.ForeColor = Common.giColoreTesto

        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        Me.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.KeyPreview = True
        Me.StartPosition = FormStartPosition.CenterScreen

        ' Calcola l'offset tra lo schermo (che considera anche la barra del titolo) e lo schermo effettivo
        Dim screenRect As Rectangle = RectangleToScreen(ClientRectangle)
        Dim topOffset As Integer = screenRect.Top - Top

        Dim iW As Integer
        Dim iH As Integer
        Dim iZH As Double

        Dim rec As Rectangle

        rec = Screen.GetWorkingArea(Me)
        iW = rec.Width
        iH = Screen.GetWorkingArea(Me).Height

        iZH = Common.giCharSize * 1.5 * 2

        ZoomBox1.AutoSize = False
        ZoomBox1.Font = New System.Drawing.Font("Arial", Common.giCharSize, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        ZoomBox1.Location = New System.Drawing.Point(0, iH - topOffset - (iZH + 10))
        ZoomBox1.Size = New System.Drawing.Size(iW, iZH)
        ZoomBox1.BorderStyle = BorderStyle.FixedSingle

        ZoomBox1.TabIndex = 99
        ZoomBox1.TabStop = False
        ZoomBox1.Text = ""
        ZoomBox1.ForeColor = Common.giColoreTesto
        ZoomBox1.BackColor = Common.giColoreSfondo

        Dim el As UInteger = GetWindowLong(ZoomBox1.Handle, -16)

        Dim dwNewLong As UInteger
        dwNewLong = el Or 8192

        SetWindowLong(ZoomBox1.Handle, -16, dwNewLong)

        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
