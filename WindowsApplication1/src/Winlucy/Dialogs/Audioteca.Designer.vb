Imports WindowsApplication1.Winlucy.GUI

Namespace Winlucy.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Audioteca
    Inherits WinlucyForm

    Friend WithEvents ListBox1 As Winlucy.GUI.WinlucyListbox
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub InitializeComponent()
        Me.SuspendLayout()
        Me.ListBox1 = New Winlucy.GUI.WinlucyListbox
        Me.Controls.Add(Me.ListBox1)
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Dim w As Integer = System.Windows.Forms.Screen.GetWorkingArea(Me).Width
        Dim h As Integer = System.Windows.Forms.Screen.GetWorkingArea(Me).Height
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.KeyPreview = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "📚 AUDIOTECA"

        MyBase.InitializeComponent()

        Me.ListBox1.Location = New System.Drawing.Point(10, 10)
        Me.ListBox1.Size = New System.Drawing.Size(w - 20, Me.ZoomBox1.Top - 20)
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 20
        Me.ListBox1.TabIndex = 0
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
