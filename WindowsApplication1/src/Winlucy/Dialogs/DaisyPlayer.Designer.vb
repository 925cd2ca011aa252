Imports WindowsApplication1.Winlucy.GUI

Namespace Winlucy.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DaisyPlayer
    Inherits WinlucyForm

    Friend WithEvents ListBox1 As WinlucyListbox
    Friend WithEvents ListBox2 As WinlucyListbox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Private components As System.ComponentModel.IContainer

    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeComponent()
        Me.SuspendLayout()
        Me.ListBox1 = New WinlucyListbox
        Me.ListBox2 = New WinlucyListbox
        '
        'DaisyPlayer
        '
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.ListBox2)
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)

        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Dim iAreaW As Integer = Windows.Forms.Screen.GetWorkingArea(Me).Width
        Dim iAreaH As Integer = Windows.Forms.Screen.GetWorkingArea(Me).Height

        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.KeyPreview = True

        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent

        Me.Text = "📖 LETTORE AUDIOLIBRI"
        MyBase.InitializeComponent()

        '
        'ListBox1
        '
        Dim iHalfVoicesHeigh As Double = Me.ZoomBox1.Top / 2
        Me.ListBox1.Location = New System.Drawing.Point(20, 10)
        Me.ListBox1.Size = New System.Drawing.Size(iAreaW - 40, iHalfVoicesHeigh - 15)
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 20
        Me.ListBox1.TabIndex = 0
        Me.TabStop = True
        '
        'ListBox2
        '
        Me.ListBox2.Location = New System.Drawing.Point(10, iHalfVoicesHeigh + 5)
        Me.ListBox2.Size = New System.Drawing.Size(iAreaW - 20, Me.ListBox1.Height)
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.ItemHeight = 20
        Me.ListBox2.TabIndex = 1
        Me.TabStop = True
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
