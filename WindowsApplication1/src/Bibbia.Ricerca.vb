' Imports the SpeechLib enumerations and TalteVan for this part of the Bibbia form.
Imports SpeechLib.SpRunState
Imports SpeechLib.SpeechRunState
Imports SpeechLib.SpeechStreamSeekPositionType
Imports SpeechLib.SpeechStreamFileMode
Imports SpeechLib.SpeechAudioFormatType
Imports SpeechLib.SpeechDisplayAttributes
Imports SpeechLib.SpeechVisemeType
Imports SpeechLib.SpeechVisemeFeature
Imports SpeechLib.SpeechBookmarkOptions
Imports SpeechLib.SpeechVoiceSpeakFlags
Imports SpeechLib.SpeechVoiceEvents
Imports SpeechLib.SpeechFormatType
Imports TalteVan

Partial Public Class Bibbia
    Inherits WindowsApplication1.Winlucy.GUI.WinlucyForm

    ''' <summary>
    ''' Returns Nothing for every argument, so a caller gets no ArrayList and must handle Nothing.
    ''' </summary>
    Private Function SearchWord(ByVal sParolaDaCercare As String) As ArrayList

        Return Nothing
    End Function


End Class
