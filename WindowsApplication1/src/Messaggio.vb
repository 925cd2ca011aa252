' A message form shows the caller's text in a label once it appears, then speaks it and sends it
' to Braille output. The caller sets sLabel, bTrasparente and bMostraBordo before showing it. Load
' applies those options and clears shared current-control references. Key presses are ignored
' until Shown; after that, Enter or Escape closes the form, and escape tells the caller which key
' was used.
Imports System.Runtime.InteropServices

Public Class Messaggio
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

    ' tolgo il bordo del message box
    <DllImport("user32.dll", EntryPoint:="GetWindowLong", SetLastError:=True)> _
    Private Shared Function GetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer) As UInteger
    End Function

    <DllImport("user32.dll", EntryPoint:="SetWindowLong")> _
    Private Shared Function SetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As UInteger) As Integer
    End Function

    ''' <summary>
    ''' Stays True until Shown runs, so both KeyPress handlers ignore keys that arrive before the
    ''' form is visible.
    ''' </summary>
    Private justLoaded As Boolean = True
    Public bTrasparente As Boolean = False
    Dim statoForm As New FormState

    ''' <summary>
    ''' The form's own KeyPress handler sets this to True after Escape and False after Enter, so the
    ''' caller can read it once the form closes.
    ''' </summary>
    Public escape As Boolean = False
    Public sLabel As String = ""
    Public bMostraBordo As Boolean = True


    Private Sub Messaggio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not bTrasparente Then
            Me.AllowTransparency = False
            Me.Opacity = 1.0
        Else
            Me.AllowTransparency = True
            ' Half opacity applies only when bTrasparente was set before Load runs.
            Me.Opacity = 0.5
        End If

        If Not bMostraBordo Then
            ZoomBox1.BorderStyle = BorderStyle.None
        Else
            ZoomBox1.BorderStyle = BorderStyle.Fixed3D
        End If

        ' reset delle ultime variabili impostate prima dell'apertura della fof messaggio
        CurrentControlRTB_ReadOnly = Nothing
        ' These shared values are cleared here so they do not carry over past the opening of this
        ' form.
        CurrentControlRTB = Nothing
        CurrentControlTB = Nothing
        CurrentMe = Nothing
    End Sub


    ''' <summary>
    ''' evito che il form messaggio possa essere chiuso con alt-f4 
    ''' per correttezza nei confronti dell'utente
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <param name="keyData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' The bit test matches Alt combined with any key, so every Alt shortcut is reported as
        ' handled, not just F4.
        If (keyData And Keys.Alt) <> 0 Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub Messaggio_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        If Not justLoaded Then
            ' ChrW(Keys.Enter) and ChrW(Keys.Escape) give characters 13 and 27, which match
            ' KeyChar for those keys.
            If e.KeyChar = ChrW(Keys.Enter) Then
                escape = False
                Me.Close()
                e.Handled = True
            ElseIf e.KeyChar = ChrW(Keys.Escape) Then
                escape = True
                Me.Close()
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub WriteStringToZoom(ByVal s As String)
    End Sub


    Private Sub ZoomBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomBox1.Enter

    End Sub


    Private Sub ZoomBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ZoomBox1.KeyPress

        If Not justLoaded Then
            If e.KeyChar = ChrW(Keys.Enter) Then
                Me.Close()
            ElseIf e.KeyChar = ChrW(Keys.Escape) Then
                Me.Close()
            End If
        End If
    End Sub


    Private Sub Messaggio_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        If justLoaded Then
            justLoaded = False
        End If

        If bFullScreen Then
            statoForm.Maximize(Me)
        End If

        Label1.Text = sLabel


        WriteStringToZoom(sLabel)
        ' Line breaks become spaces only for speech and Braille, after Label1 has received the
        ' multi-line text.
        sLabel = sLabel.Replace(ControlChars.CrLf, " ")
        Speech.SayString(sLabel, 1)
        ' The length passed is that of the flattened string: "Ciao" + CrLf + "a tutti" has 13
        ' characters and becomes 12.
        Braille.BrailleOutString(sLabel, Len(sLabel), False, 0, -1, -1)

    End Sub
End Class
