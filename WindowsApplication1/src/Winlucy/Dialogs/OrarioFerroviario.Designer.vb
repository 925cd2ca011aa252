Namespace Winlucy.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OrarioFerroviario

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

    ''' <summary>
    ''' inizializza le componenti della schermata
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub InitializeComponent()

        Me.SuspendLayout()
        Me.ListBox1 = New Winlucy.GUI.WinlucyListbox()
        Me.browser = New WebBrowser()
        Me.Controls.Add(ListBox1)
        Me.Controls.Add(browser)
        Me.browser.Visible = False

        Me.WindowState = FormWindowState.Maximized
        Dim iW As Integer
        Dim iH As Integer

        Dim rec As Rectangle

        rec = Screen.GetWorkingArea(Me)
        iW = rec.Width
        iH = Screen.GetWorkingArea(Me).Height

        Me.ControlBox = False
        Me.MaximizeBox = False

        Me.KeyPreview = True
        Me.StartPosition = FormStartPosition.CenterParent

        Me.Text = "📚 ORARIO FERROVIARIO"

        MyBase.InitializeComponent()

        Me.ListBox1.Location = New System.Drawing.Point(10, 10)
        Me.ListBox1.Size = New System.Drawing.Size(iW - 20, Me.ZoomBox1.Top - 20)

        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 20
        Me.ListBox1.TabIndex = 0

        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ListBox1 As Winlucy.GUI.WinlucyListbox
    Friend WithEvents browser As System.Windows.Forms.WebBrowser
End Class
End Namespace
