''' <summary>
''' Counts a preset span down to zero once per second, showing it as hh:mm:ss in the text box and on
''' the Braille output. Load copies the public Start fields into the working counters, so callers
''' must set them before the form loads. After that, only the tick handler changes the counters. In
''' the last ten seconds each remaining second is spoken, and at zero a modal message is shown
''' before the form closes itself.
''' </summary>
Public Class CountDown
  Private statoForm As New FormState()
  Public StartSecondi As Integer = 10
  Public StartMinuti As Integer = 0
  Public StartOre As Integer = 0
  ''' <summary>
  ''' These are the working counters, lowered only by Timer1_Tick. Within a tick, seconds can
  ''' briefly hold -1 to signal a borrow from the minutes.
  ''' </summary>
  Private tempoSecondi As Integer = 0
  Private tempoMinuti As Integer = 0
  Private tempoOre As Integer = 0
  Private Sub CountDown_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    tempoOre = StartOre
    tempoMinuti = StartMinuti
    tempoSecondi = StartSecondi
    ShowTime()
    With Timer1
      .Interval = 1000
      .Start()
      .Enabled = True
    End With
    Me.ForeColor = giColoreTesto
    Me.BackColor = giColoreSfondo
    RichTextBox1.ForeColor = giColoreTesto
    RichTextBox1.BackColor = giColoreSfondo
    RichTextBox1.Focus()
  End Sub
  Private Sub CountDown_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    With Timer1
      .Stop()
      .Enabled = False
    End With
  End Sub
  Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
    'questa funzione serve ad eliminare il suono predefinito di Windows
    'quando si preme ALT+lettera
    If (keyData And Keys.Alt) <> 0 Then
      Return True
    Else
      Return MyBase.ProcessCmdKey(msg, keyData)
    End If
  End Function
  Private Sub CountDown_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
    If e.KeyChar = ControlChars.Cr Then
      Me.Close()
    ElseIf e.KeyChar = ChrW(Keys.Escape) Then
      Me.Close()
    End If
  End Sub
  ''' <summary>
  ''' This repeats the form handler because the text box has focus and so receives the key presses.
  ''' </summary>
  Private Sub RichTextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RichTextBox1.KeyPress
    If e.KeyChar = ControlChars.Cr Then
      Me.Close()
    ElseIf e.KeyChar = ChrW(Keys.Escape) Then
      Me.Close()
    End If
  End Sub
  Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
    ' Trace from 00:00:10: each tick lowers seconds through 9 to 1, and those values reach the
    ' last branch and are spoken. The tick that reaches 0 with no minutes or hours left stops the
    ' timer before the modal dialog, so no ticks run while it is open.
    If tempoSecondi >= 0 Then
      tempoSecondi = tempoSecondi - 1
      If tempoSecondi = 0 Then
        If (tempoMinuti = 0 And tempoOre = 0) Then
          With Timer1
            .Stop()
            .Enabled = False
          End With
          Dim msg As Messaggio = New Messaggio
          msg.sLabel = gsMsg_FineTempo
          msg.ShowDialog()
          msg.Dispose()
          Me.Close()
        End If
      ElseIf tempoSecondi = -1 Then
        ' Seconds reach -1 on the tick after :00 is shown with time still left, and then borrow.
        ' For example, 01:00:00 becomes 00:59:59, because minutes borrow from hours in the same
        ' way.
        tempoSecondi = 59
        If tempoMinuti > 0 Or tempoOre > 0 Then
          tempoMinuti = tempoMinuti - 1
          If tempoMinuti = -1 Then
            tempoMinuti = 59
            If tempoOre > 0 Then tempoOre = tempoOre - 1
          End If
        End If
      ElseIf (tempoOre = 0 And tempoMinuti = 0 And tempoSecondi <= 10 And tempoSecondi > 0) Then
        SayString(CStr(tempoSecondi), 1)
      End If
    End If
    ShowTime()
  End Sub
  ''' <summary>
  ''' Each field is padded to two digits, so 1:5:9 becomes 01:05:09; hours of 100 or more simply
  ''' print wider.
  ''' </summary>
  Sub ShowTime()
    Dim sTmp As String = ""
    If tempoOre < 10 Then
      sTmp = sTmp & "0" & tempoOre.ToString
    Else
      sTmp = sTmp & tempoOre.ToString
    End If
    sTmp = sTmp & ":"
    If tempoMinuti < 10 Then
      sTmp = sTmp & "0" & tempoMinuti.ToString
    Else
      sTmp = sTmp & tempoMinuti.ToString
    End If
    sTmp = sTmp & ":"
    If tempoSecondi < 10 Then
      sTmp = sTmp & "0" & tempoSecondi.ToString
    Else
      sTmp = sTmp & tempoSecondi.ToString
    End If
    RichTextBox1.Text = sTmp
    Braille.BrailleOutString(sTmp, Len(sTmp), False, 0, -1, -1)
  End Sub
  Private Sub CountDown_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
    If bFullScreen = True Then statoForm.Maximize(Me)
  End Sub
End Class
