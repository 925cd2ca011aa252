' Stand-in for the SAPI 5 COM interop "SpeechLib": the voice tokens (ISpeechObjectTokens,
' ISpeechObjectToken / SpObjectToken). Each token is one espeak-ng language.

Namespace SpeechLib

    Public Interface ISpeechObjectToken
        Function GetDescription(Optional ByVal Locale As Integer = 0) As String
        Function GetAttribute(ByVal AttributeName As String) As String
    End Interface

    Public Interface ISpeechObjectTokens
        ReadOnly Property Count As Integer
        Function Item(ByVal Index As Integer) As SpObjectToken
    End Interface

    Public Class SpObjectToken
        Implements ISpeechObjectToken

        ''' <summary>espeak-ng language code, passed to -v.</summary>
        Friend ReadOnly Lingua As String
        Private ReadOnly _lcid As String
        Private ReadOnly _descrizione As String

        Friend Sub New(ByVal lingua As String, ByVal lcid As String, ByVal descrizione As String)
            Me.Lingua = lingua
            _lcid = lcid
            _descrizione = descrizione
        End Sub

        ''' <summary>
        ''' The Locale argument is ignored, so every locale gets the same description, whereas SAPI
        ''' returns the description localized for the requested locale.
        ''' </summary>
        Public Function GetDescription(Optional ByVal Locale As Integer = 0) As String Implements ISpeechObjectToken.GetDescription
            Return _descrizione
        End Function

        ''' <summary>"Language" gives the hex LCID ("410"), "Name" the description, "Vendor" eSpeak NG.</summary>
        Public Function GetAttribute(ByVal AttributeName As String) As String Implements ISpeechObjectToken.GetAttribute
            Select Case If(AttributeName, "").ToLowerInvariant()
                Case "language"
                    Return _lcid
                Case "name"
                    Return _descrizione
                Case "vendor"
                    Return "eSpeak NG"
                Case Else
                    Return ""
            End Select
        End Function

    End Class

    Friend Class SpObjectTokens
        Implements ISpeechObjectTokens

        Private ReadOnly _elenco As List(Of SpObjectToken)

        Friend Sub New(ByVal elenco As List(Of SpObjectToken))
            _elenco = elenco
        End Sub

        Public ReadOnly Property Count As Integer Implements ISpeechObjectTokens.Count
            Get
                Return _elenco.Count
            End Get
        End Property

        Public Function Item(ByVal Index As Integer) As SpObjectToken Implements ISpeechObjectTokens.Item
            Return _elenco(Index)
        End Function

    End Class

End Namespace
