''' <summary>
''' Porta una finestra a tutto schermo. I chiamanti la usano nello Shown, di solito solo quando
''' bFullScreen è attivo: allora la finestra perde il bordo e copre tutto lo schermo (barra delle
''' applicazioni compresa), in primo piano se bLockWindowsTopMost è attivo. Senza bFullScreen la
''' finestra è solo massimizzata, con il suo bordo.
''' </summary>
Public Class FormState

    ''' <summary>
    ''' Applica lo stato a tutto schermo a targetForm. Chiamarla più volte non cambia il risultato.
    ''' </summary>
    Public Sub Maximize(ByVal targetForm As Form)
        If targetForm Is Nothing Then Exit Sub
        Try
            If Common.bFullScreen Then
                ' La finestra torna Normal prima di togliere il bordo, altrimenti alcuni window
                ' manager lasciano lo spazio della barra delle applicazioni.
                targetForm.WindowState = FormWindowState.Normal
                targetForm.FormBorderStyle = FormBorderStyle.None
                targetForm.TopMost = Common.bLockWindowsTopMost
                ' Sotto Mono il window manager terrebbe la dimensione fissa del bordo di prima: ora è quella dello schermo.
                targetForm.MaximumSize = Screen.FromControl(targetForm).Bounds.Size
                targetForm.MinimumSize = targetForm.MaximumSize
                targetForm.Bounds = Screen.FromControl(targetForm).Bounds
                targetForm.WindowState = FormWindowState.Maximized
            Else
                targetForm.WindowState = FormWindowState.Maximized
            End If
        Catch ex As Exception
            Common.Log("FormState.Maximize: " + ex.Message)
        End Try
    End Sub

End Class
