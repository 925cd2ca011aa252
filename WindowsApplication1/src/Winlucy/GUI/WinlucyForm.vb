' Provides a base form and a set of WinForms controls that share one look, taking their background
' and text colours from Common, and that report their content through speech, a Braille display
' and the form's ZoomBox1. WinlucyListbox does most of the work. Selection changes, focus and the
' Right key send the current item to those outputs. PreviewKeyDown and KeyUp together make Up and
' Down wrap around the ends of the list. Its voice command helpers move the selection or raise
' ExitCommand, and BeginUpdateEx with EndUpdateEx keeps the list silent while it is rebuilt.
Imports System.Runtime.InteropServices

Namespace Winlucy.GUI
Public Class WinlucyForm

#Region "METODI WIN32"

    <DllImport("user32.dll", EntryPoint:="GetWindowLong", SetLastError:=True)>
    Private Shared Function GetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer) As UInteger
    End Function

    <DllImport("user32.dll", EntryPoint:="SetWindowLong")>
    Private Shared Function SetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As UInteger) As Integer
    End Function

#End Region

#Region "ATTRIBUTI"

    Private controlType As String = "finestra"

#End Region

    ''' <summary>
    ''' A form that asks for Maximized takes the working area itself: Mono gives a form with a
    ''' fixed border a fixed size, which the window manager keeps instead of maximising it.
    ''' </summary>
    Private Sub WinlucyForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Me.WindowState = FormWindowState.Maximized Then Me.Bounds = Screen.GetWorkingArea(Me)
    End Sub

End Class


Public Class WinlucyCombo
    Inherits System.Windows.Forms.ComboBox

#Region "Attributi"

    Private controlType As String = "Casella combinata"

#End Region


End Class

Public Class WinlucyButton
    Inherits System.Windows.Forms.Button

#Region "Attributi"

    Private controlType As String = "pulsante"

#End Region


    Private Sub wButton_Enter(sender As Object, e As EventArgs) Handles Me.Enter

    End Sub
End Class

Public Class WinlucyLabel
    Inherits System.Windows.Forms.Label

    Public Sub New()

        MyBase.New()
        ' The label uses Arial 20 points and the shared colours, matching WinlucyListbox.
        Me.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.BackColor = Common.giColoreSfondo
        Me.ForeColor = Common.giColoreTesto

    End Sub

End Class

Public Class WinlucyListbox
    Inherits System.Windows.Forms.ListBox

#Region "Attributi"

    ''' <summary>
    ''' Appended to the spoken position so the user hears the kind of control, as in "3di5
    ''' (elenco)".
    ''' </summary>
    Private controlType As String = " (elenco)"
    ''' <summary>
    ''' True between BeginUpdateEx and EndUpdateEx; OutputInfos stays silent while it is set.
    ''' </summary>
    Dim updating As Boolean = False


    ''' <summary>
    ''' Set by PreviewKeyDown when Down is pressed on the last item and consumed by KeyUp to jump to
    ''' the first item.
    ''' </summary>
    Private ultimoElementoList1 As Boolean = False
    ''' <summary>
    ''' Set by PreviewKeyDown when Up is pressed on the first item and consumed by KeyUp to jump to
    ''' the last item.
    ''' </summary>
    Private primoElementoList1 As Boolean = False
#End Region

    Public Sub New()

        MyBase.New()

        Me.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.BackColor = Common.giColoreSfondo
        Me.ForeColor = Common.giColoreTesto


    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor, so the shared colours apply; aZoom is not stored.
    ''' </summary>
    Public Sub New(aZoom As WinlucyRichedit)
        Me.New()
        Me.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
    End Sub

#Region "METODI ZOOM"

    ''' <summary>
    ''' Sends the selected item to speech, Braille and ZoomBox1, but only when the list has focus
    ''' and no bulk update is running. With withPosition the spoken text adds the position and
    ''' controlType, so item "Roma" at index 2 of 5 is spoken as "Roma 3di5 (elenco)". Braille
    ''' always receives "Roma 3di5", with the length argument set to the 4 letters of the item.
    ''' </summary>
    Private Sub OutputInfos(withPosition As Boolean)
        ' Any failure, such as no selected item or a parent that is not a WinlucyForm, is
        ' swallowed, and output stops at the step that failed.
        Try

            If Not Me.Focused Then Return
            If updating Then Return
            Dim sVoce As String = Me.SelectedItem.ToString()
            Dim sSay As String = String.Format(" {0}di{1}{2}", Me.SelectedIndex + 1, Me.Items.Count, Me.controlType)
            Dim sSayPlus As String = String.Format(" {0}di{1}", Me.SelectedIndex + 1, Me.Items.Count)
            If withPosition Then
                Speech.SayString(sVoce + sSay, 1)
            Else
                Speech.SayString(sVoce, 1)
            End If
            Braille.BrailleOutString(sVoce + sSayPlus, Len(sVoce), False, 0, -1, -1)
            TryCast(Me.Parent, WinlucyForm).ZoomBox1.Text = sVoce

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Runs after a bulk update and gives Braille and ZoomBox1 only the item text, with no position
    ''' and no speech.
    ''' </summary>
    Private Sub OutputInfosEx()
        Try
            If Not Me.Focused Then Return
            If updating Then Return
            Dim sVoce As String = Me.SelectedItem.ToString()
            Braille.BrailleOutString(sVoce, Len(sVoce), False, 0, -1, -1)
            TryCast(Me.Parent, WinlucyForm).ZoomBox1.Text = sVoce
        Catch
        End Try
    End Sub

    Public Sub BeginUpdateEx()
        updating = True
        MyBase.BeginUpdate()
    End Sub

    ''' <summary>
    ''' updating is cleared before OutputInfosEx runs, because OutputInfosEx returns without output
    ''' while the flag is set.
    ''' </summary>
    Public Sub EndUpdateEx()
        MyBase.EndUpdate()
        updating = False
        OutputInfosEx()
    End Sub

#End Region

#Region "EVENTI CONTROLLO"

#Region "FOCUS"

    ''' <summary>
    ''' listbox con focus
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub WinLucyListBox_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        Me.Focus()
        Try

            ' On focus the item is announced with its position, so the user learns where the list
            ' stands.
            OutputInfos(True)

        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    Private Sub WinlucyListBox_Leave(sender As Object, e As EventArgs) Handles Me.Leave


    End Sub

#End Region

#Region "EVENTI MENU"

    ''' <summary>
    ''' 1) scorrimento selezione in menu
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub WinlucyListBox_SelectedIndex(sender As Object, e As EventArgs) Handles Me.SelectedIndexChanged

        Try
            ' While scrolling only the item text is spoken; the position is given on focus or with
            ' the Right key.
            OutputInfos(False)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

    End Sub


#End Region

#End Region

#Region "EVENTI TASTIERA TESTO"

    ''' <summary>
    ''' gestisce la tastiera di una listbox che non riceve i tasti destra e sinistra
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub wTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Left is swallowed and does nothing; Right repeats the full announcement with the
        ' position instead of moving.
        Select Case e.KeyCode
            Case Keys.Left
                e.Handled = True
                e.SuppressKeyPress = True

            Case Keys.Right

                OutputInfos(True)
                e.Handled = True
                e.SuppressKeyPress = True

        End Select

    End Sub

#End Region

#Region "EVENTI TASTIERA LISTE"

    ''' <summary>
    ''' spostamenti in lista
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub wListBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        If Me Is Nothing Then Return

        If Me.Items.Count = 0 Then Return

        Select Case e.KeyCode

            ' By KeyUp the ListBox has already handled the key, and Up on the first item does not
            ' move it, so the flag set in PreviewKeyDown triggers the jump. With 5 items, Up at
            ' index 0 selects index 4, and Down at index 4 selects index 0.
            Case Keys.Up
                If primoElementoList1 Then
                    primoElementoList1 = False
                    Me.SetSelected(Me.Items.Count - 1, True)
                End If
            Case Keys.Down
                If ultimoElementoList1 Then
                    ultimoElementoList1 = False
                    Me.SetSelected(0, True)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' spostamenti in lista
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub wListBox_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown

        If Me Is Nothing Then Return
        If Me.Items.Count = 0 Then Return

        Select Case e.KeyCode
            Case Keys.Up
                ' Recorded before the ListBox processes the key, while SelectedIndex still shows
                ' the starting position.
                If Me.SelectedIndex = 0 Then
                    primoElementoList1 = True
                End If
            Case Keys.Down
                If Me.SelectedIndex = Me.Items.Count - 1 Then
                    ultimoElementoList1 = True
                End If

        End Select
    End Sub

#End Region

#Region "METODI VOICE COMMAND"

    ''' <summary>
    ''' estrapola dalla stringa un valore di determinate parole
    ''' </summary>
    ''' <param name="values">valore da settare</param>
    ''' <param name="index">indice della parola di partenza</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetValueFrom(values As String(), index As Integer, Optional index2 As Integer = -1) As String

        ' Joins values(index) through values(index2) with single spaces, and an index2 of -1 means
        ' the last word. For {"vai","a","roma","centrale"} with index 2 the result is "roma
        ' centrale". An index past the end stops the loop through the swallowed exception, keeping
        ' the words joined so far.
        Dim ris As String = ""
        If index2 = -1 Then index2 = values.Length - 1
        Try

            For i As Integer = index To index2
                ris = ris + " " + values(i)
            Next

        Catch
        End Try

        Return ris.Trim()
    End Function

#Region "COMANDI VOCALI SPECIALI"

    ''' <summary>
    ''' comando di lettura
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Private Sub VoiceCommandRead(value As String)
        OutputInfos(True)
    End Sub


    ''' <summary>
    ''' comando di uscita
    ''' </summary>
    ''' <param name="value">stringa in entrata</param>
    ''' <remarks></remarks>
    Private Sub VoiceCommandExit(value As String)

        ' The words are lowercased and split on spaces, but VoiceExecExit does not read them.
        Dim values As String() = Split(value.ToLower, " ")
        VoiceExecExit(values)

    End Sub


#End Region

#Region "COMANDI VOCALI"

    ''' <summary>
    ''' comando vocale di attivazione
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function VoiceExecOn(value As String) As Boolean
        ' Selects the first item whose lowercased text starts with value. Value itself is not
        ' lowercased, so it matches only when given in lowercase. Returns False when no item
        ' matches, leaving the selection unchanged.
        For i As Integer = 0 To Me.Items.Count - 1

            If Me.Items(i).ToString.ToLower.StartsWith(value) Then
                Me.SetSelected(i, True)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' comando vocale di scorrimento successivo
    ''' </summary>
    ''' <param name="values"></param>
    ''' <remarks></remarks>
    Private Sub VoiceExecDown(values As String())
        ' At the last item, or with an empty list, it beeps instead of moving.
        If Me.SelectedIndex < Me.Items.Count - 1 Then
            Me.SetSelected(Me.SelectedIndex + 1, True)
        Else
            Beep()
        End If
    End Sub

    ''' <summary>
    ''' comando vocale di inizio elenco
    ''' </summary>
    ''' <param name="values"></param>
    ''' <remarks></remarks>
    Private Sub VoiceExecBegin(values As String())
        ' Beeps when the selection is already at the first item, or when nothing is selected,
        ' since SelectedIndex is then -1.
        If Me.SelectedIndex > 0 Then
            Me.SetSelected(0, True)
        Else
            Beep()
        End If
    End Sub

    ''' <summary>
    ''' comando vocale di fine elenco
    ''' </summary>
    ''' <param name="values"></param>
    ''' <remarks></remarks>
    Private Sub VoiceExecEnd(values As String())
        If Me.SelectedIndex < Me.Items.Count - 1 Then
            Me.SetSelected(Me.Items.Count - 1, True)
        Else
            Beep()
        End If
    End Sub

    ''' <summary>
    ''' comando vocale di uscita
    ''' </summary>
    ''' <param name="values"></param>
    ''' <remarks></remarks>
    Private Sub VoiceExecExit(values As String())
        Try

            ' Exceptions from ExitCommand handlers are written to the console and do not reach the
            ' caller of the voice command.
            RaiseEvent ExitCommand(Me)

        Catch ex As Exception
            Console.WriteLine("VoiceExecExit Error: " + ex.Message)
        End Try
    End Sub

#End Region

#End Region

#Region "EVENTI"

    Public Event ExitCommand(list As WinlucyListbox)
    Public Event EnterCommand(list As WinlucyListbox, value As String)
    Public Event CustomCommand(list As WinlucyListbox, value As String)

#End Region

End Class

Public Class WinlucyRichedit
    Inherits System.Windows.Forms.RichTextBox

#Region "Attributi"

    Private controlType As String = "editazione"

#End Region


#Region "EVENTI"

#Region "FOCUS"

    Private Sub wRichtext_Enter(sender As Object, e As EventArgs) Handles Me.Enter


    End Sub

    Private Sub wRichetext_ReadOnlyChanged(sender As Object, e As EventArgs) Handles Me.ReadOnlyChanged

        ' Both branches set the same colour, so the shared background stays in place whether or
        ' not the box is read-only.
        If Me.ReadOnly Then
            Me.BackColor = Common.giColoreSfondo
        Else
            Me.BackColor = Common.giColoreSfondo
        End If

    End Sub


#End Region

#End Region

#Region "COMANDI VOCALI ZOOM"

    Public Sub New()
        MyBase.New()
        ' The font size comes from Common.giCharSize, unlike the fixed 20 points of the list and
        ' the label.
        Me.Font = New System.Drawing.Font("Tahoma", Common.giCharSize, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.BackColor = Common.giColoreSfondo
        Me.ForeColor = Common.giColoreTesto
    End Sub


#End Region

End Class

End Namespace
