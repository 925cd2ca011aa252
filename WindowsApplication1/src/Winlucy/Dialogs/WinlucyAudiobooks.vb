' An abstract two-pane form whose subclasses fill the lists, handle accounts and decide what each
' list does on confirm or exit. The base class only lays out the panes and sends input to the
' subclass hooks. For each list box, the Enter and Escape keys and the box's own EnterCommand and
' ExitCommand events all call the same DoEnter and DoExit hook for that box.
Imports WindowsApplication1.Winlucy.GUI
Namespace Winlucy.Dialogs
Partial Public MustInherit Class WinlucyAudiobooks
    Protected MustOverride Sub PopulateList()
    ''' <summary>
    ''' The subclass returns the credentials through the ByRef parameters.
    ''' </summary>
    Protected MustOverride Function LoadAccount(ByRef username, ByRef password) As Boolean
    Protected MustOverride Function SaveAccount(username, password) As Boolean
    Protected MustOverride Sub DoEnter1()
    Protected MustOverride Sub DoExit1()
    Protected MustOverride Sub DoEnter2()
    Protected MustOverride Sub DoExit2()

    ''' <summary>
    ''' Pairs a display name with two parameterless WinlucyRout callbacks.
    ''' </summary>
    Protected Structure WinlucyMenuItem
        Dim Name As String
        Dim Open, Enter As WinlucyRout

        Sub New(aName As String, aOpen As WinlucyRout, aEnter As WinlucyRout)
            Name = aName
            Open = aOpen
            Enter = aEnter
        End Sub
    End Structure
    Protected Delegate Sub WinlucyRout()

    Protected Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The client size is fixed first, so the split is always the same. For example, h_width is 900
    ''' / 2 = 450. ListBox1 then spans x 10 to 445 and ListBox2 starts at 455, also 435 wide. That
    ''' leaves a 10-pixel gap between them. Both heights stop 20 pixels short of ZoomBox1.Top.
    ''' </summary>
    Public Sub ResizeControl()
        ClientSize = New Size(900, 556)
        Try
            Dim h_width As Double = ClientRectangle.Width / 2
            ListBox1.Location = New Point(10, 10)
            ListBox1.Size = New Size(h_width - 15, ZoomBox1.Top - 20)
            ListBox2.Location = New Point(h_width + 5, 10)
            ListBox2.Size = New Size(ListBox1.Width, ListBox1.Height)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' PopulateList runs on Load, after the constructor's InitializeComponent has created the list
    ''' boxes.
    ''' </summary>
    Private Sub Audiobooks_Load(sender As Object, e As EventArgs) Handles Me.Load
        PopulateList()
    End Sub

    Private Sub Listbox1KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox1.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Enter)
                DoEnter1()
            Case ChrW(Keys.Escape)
                DoExit1()
        End Select
    End Sub

    Private Sub ListBox1Enter(ByVal l As WinlucyListbox, s As String) Handles ListBox1.EnterCommand
        DoEnter1()
    End Sub

    Private Sub ListBox1Exit(ByVal l As WinlucyListbox) Handles ListBox1.ExitCommand
        DoExit1()
    End Sub

    ''' <summary>
    ''' This mirrors ListBox1 but calls the second pair of hooks.
    ''' </summary>
    Private Sub Listbox2KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox2.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Enter)
                DoEnter2()
            Case ChrW(Keys.Escape)
                DoExit2()
        End Select
    End Sub

    Private Sub ListBox2Enter(ByVal l As WinlucyListbox, s As String) Handles ListBox2.EnterCommand
        DoEnter2()
    End Sub

    Private Sub Listbox2Exit(ByVal l As WinlucyListbox) Handles ListBox2.ExitCommand
        DoExit2()
    End Sub
End Class

End Namespace
