''' <summary>
''' Modeless progress window. The caller sets PBar's range and the caption (what is being read or
''' written), shows it, moves PBar.Value with Application.DoEvents, and closes it at the end.
''' </summary>
Public Class Progress

    ''' <summary>
    ''' Escape asks the running loop to stop; the loops test EscapeKeyPressed after DoEvents.
    ''' </summary>
    Private Sub Progress_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            EscapeKeyPressed = True
        End If
    End Sub
End Class
