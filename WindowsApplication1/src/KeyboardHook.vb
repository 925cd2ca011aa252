''' <summary>
''' Segnala il rilascio dei tasti premuti in WinLucy, qualunque controllo abbia il fuoco. Su Mono
''' non esiste un hook globale della tastiera: questo è un filtro dei messaggi del programma
''' (Application.AddMessageFilter) che vede i WM_KEYUP e WM_SYSKEYUP della sua coda. I tasti
''' non vengono consumati. Come l'hook di Windows, Alt arriva come LMenu. unHook toglie il filtro.
''' </summary>
Public Class KeyboardHook
    Implements IMessageFilter

    Private Const WM_KEYUP As Integer = &H101
    Private Const WM_SYSKEYUP As Integer = &H105

    Private bAgganciato As Boolean = False

    Public Event KeyUp(ByVal Key As Keys)

    Public Sub New()
        Application.AddMessageFilter(Me)
        bAgganciato = True
    End Sub

    Public Sub unHook()
        If Not bAgganciato Then Exit Sub
        Application.RemoveMessageFilter(Me)
        bAgganciato = False
    End Sub

    Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        If bAgganciato AndAlso (m.Msg = WM_KEYUP Or m.Msg = WM_SYSKEYUP) Then
            Try
                Dim tasto As Keys = CType(m.WParam.ToInt32() And &HFFFF, Keys)
                If tasto = Keys.Menu Then tasto = Keys.LMenu
                RaiseEvent KeyUp(tasto)
            Catch ex As Exception
                Common.Log("KeyboardHook: " + ex.Message)
            End Try
        End If
        Return False
    End Function

End Class
