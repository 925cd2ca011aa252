''' <summary>
''' Runs a stopwatch on a 100 ms timer, counting elapsed hours, minutes and seconds. It shows
''' hh:mm:ss in the text box and on the Braille output, and speaks each completed minute. The first
''' key pressed, in either the form or the focused text box, stops the timer and speaks and brailles
''' the elapsed time once. From then on only Enter or Escape closes the form. The
''' primoTastoGiaPremuto flag carries this two-step state between the two handlers.
''' </summary>
Public Class Cronometro
  Private statoForm As New FormState()
  ''' <summary>
  ''' Milliseconds are added up from ticks, so time advances only as fast as ticks are delivered,
  ''' and the part below one second is never reported.
  ''' </summary>
  Private tempoMS As Integer = 0
  Private tempoSecondi As Integer = 0
  Private tempoMinuti As Integer = 0
  Private tempoOre As Integer = 0
  ''' <summary>
  ''' Whichever KeyPress handler runs first sets this flag, and both handlers read it, so the
  ''' stop-and-announce step happens only once.
  ''' </summary>
  Private primoTastoGiaPremuto As Boolean = False
  Private Sub Cronometro_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    With Timer1
      .Interval = 100
      .Start()
      .Enabled = True
    End With
    Me.ForeColor = giColoreTesto
    Me.BackColor = giColoreSfondo
    RichTextBox1.ForeColor = giColoreTesto
    RichTextBox1.BackColor = giColoreSfondo
    RichTextBox1.Focus()
  End Sub
  Private Sub Cronometro_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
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
  Private Sub Cronometro_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
    If primoTastoGiaPremuto = False Then
      Timer1.Stop()
      Timer1.Enabled = False
      Dim sLetto As String = ""
      ' Only nonzero parts are named, using singular messages for exactly one. For example, 1 h 0
      ' m 5 s gives gsMsg_UnOra, then "5" plus gsMsg_Secondi, then the suffix; under one second,
      ' only the suffix remains.
      If tempoOre <> 0 Then
        If tempoOre = 1 Then
          sLetto = sLetto & gsMsg_UnOra
        Else
          sLetto = sLetto & tempoOre.ToString & gsMsg_Ore
        End If
      End If
      If tempoMinuti <> 0 Then
        If tempoMinuti = 1 Then
          sLetto = sLetto & gsMsg_UnMinuto
        Else
          sLetto = sLetto & tempoMinuti.ToString & gsMsg_Minuti
        End If
      End If
      If tempoSecondi <> 0 Then
        If tempoSecondi = 1 Then
          sLetto = sLetto & gsMsg_UnSecondo
        Else
          sLetto = sLetto & tempoSecondi.ToString & gsMsg_Secondi
        End If
      End If
      sLetto = sLetto & gsMsg_SpazioPremiInvio
      SayString(sLetto, 1)
      Braille.BrailleOutString(sLetto, Len(sLetto), False, 0, -1, -1)
      primoTastoGiaPremuto = True
    Else
      If e.KeyChar = ControlChars.Cr Then
        Me.Close()
      ElseIf e.KeyChar = ChrW(Keys.Escape) Then
        Me.Close()
      End If
    End If
  End Sub
  ''' <summary>
  ''' This has the same logic as the form handler and is needed because focus sits in the text box.
  ''' </summary>
  Private Sub RichTextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RichTextBox1.KeyPress
    If primoTastoGiaPremuto = False Then
      Timer1.Stop()
      Timer1.Enabled = False
      Dim sLetto As String = ""
      If tempoOre <> 0 Then
        If tempoOre = 1 Then
          sLetto = sLetto & gsMsg_UnOra
        Else
          sLetto = sLetto & tempoOre.ToString & gsMsg_Ore
        End If
      End If
      If tempoMinuti <> 0 Then
        If tempoMinuti = 1 Then
          sLetto = sLetto & gsMsg_UnMinuto
        Else
          sLetto = sLetto & tempoMinuti.ToString & gsMsg_Minuti
        End If
      End If
      If tempoSecondi <> 0 Then
        If tempoSecondi = 1 Then
          sLetto = sLetto & gsMsg_UnSecondo
        Else
          sLetto = sLetto & tempoSecondi.ToString & gsMsg_Secondi
        End If
      End If
      sLetto = sLetto & gsMsg_SpazioPremiInvio
      SayString(sLetto, 1)
      Braille.BrailleOutString(sLetto, Len(sLetto), False, 0, -1, -1)
      primoTastoGiaPremuto = True
    Else
      If e.KeyChar = ControlChars.Cr Then
        Me.Close()
      ElseIf e.KeyChar = ChrW(Keys.Escape) Then
        Me.Close()
      End If
    End If
  End Sub
  Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
    ' Every tenth tick completes a second; 100 ms steps land exactly on 1000, so the equality test
    ' is reached.
    tempoMS = tempoMS + 100
    If tempoMS = 1000 Then
      tempoMS = 0
      tempoSecondi = tempoSecondi + 1
    End If
    If tempoSecondi = 60 Then
      tempoSecondi = 0
      tempoMinuti = tempoMinuti + 1
      ' Minutes 1 to 59 are announced as they complete, while the 60th rolls over into an hour
      ' without any speech.
      If tempoMinuti = 1 Then
        SayString(gsMsg_UnMinuto, 1)
      ElseIf tempoMinuti < 60 Then
        SayString(tempoMinuti.ToString & gsMsg_Minuti, 1)
      End If
    End If
    If tempoMinuti = 60 Then
      tempoMinuti = 0
      tempoOre = tempoOre + 1
    End If
    ' Hours wrap to 0 after 23:59:59, so a run of 24 hours or more reads as a shorter time.
    If tempoOre = 24 Then
      tempoOre = 0
    End If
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
    ' The Braille line also carries the closing prompt, while the text box shows only the time.
    sTmp = sTmp & gsMsg_SpazioPremiInvioPerTerminare
    Braille.BrailleOutString(sTmp, Len(sTmp), False, 0, -1, -1)
  End Sub
  Private Sub Cronometro_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
    If bFullScreen = True Then statoForm.Maximize(Me)
  End Sub
End Class
