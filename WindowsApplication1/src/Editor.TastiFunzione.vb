' Key handlers for the editor form: F12 adjusts the speech rate and announces it, and Control
' stops automatic reading.
Imports System.Xml.Serialization
Imports WindowsApplication1.Winlucy.LetteraturaAudio
Imports WindowsApplication1.Winlucy.Mappe

Partial Public Class Editor
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

    Private Sub PressF12()
        Speech.AlzaVelocitaSintesi()
        ' velocitaSintesi is read after AlzaVelocitaSintesi, so any change that call made is what
        ' gets announced.
        Speech.SayString(gsMsg_Velocita & " " & CStr(velocitaSintesi), 0)
    End Sub

    Private Sub PressControl()
        StopAutoRead()
    End Sub

End Class
