Imports WindowsApplication1.Winlucy.GUI

Namespace Winlucy.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public MustInherit Class WinlucyAudiobooks
    Inherits WinlucyForm

    Friend WithEvents ListBox1 As WinlucyListbox
    Friend WithEvents ListBox2 As WinlucyListbox

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub InitializeComponent()
        SuspendLayout()
        ListBox1 = New WinlucyListbox
        ListBox2 = New WinlucyListbox
        Controls.Add(ListBox1)
        Controls.Add(ListBox2)

        WindowState = FormWindowState.Maximized
        Dim w As Integer = Screen.GetWorkingArea(Me).Width
        Dim h As Integer = Screen.GetWorkingArea(Me).Height

        ControlBox = False
        MaximizeBox = False
        KeyPreview = True
        StartPosition = FormStartPosition.CenterParent

        MyBase.InitializeComponent()
        Dim h_width As Double = w / 2

        ListBox1.Location = New Point(10, 10)
        ListBox1.Size = New Size(h_width - 15, ZoomBox1.Top - 20)
        ListBox1.FormattingEnabled = True
        ListBox1.ItemHeight = 20
        ListBox1.TabIndex = 0
        ListBox2.Location = New Point(h_width + 5, 10)
        ListBox2.Size = New Size(h_width - 15, ZoomBox1.Top - 20)
        ListBox2.FormattingEnabled = True
        ListBox2.ItemHeight = 20
        ListBox2.TabIndex = 1
        ResumeLayout(False)
    End Sub

End Class

End Namespace
