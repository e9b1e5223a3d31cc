''' <summary>
''' Modeless "Requesting ..." window, shown while a request to the company file is waited on.
''' The caller sets Msg before Show and closes the window when the answer has come.
''' </summary>
Public Class ReadingDBase

    ''' <summary>
    ''' The request that follows Show holds up the message loop, so the window is let paint here,
    ''' once it is on the screen.
    ''' </summary>
    Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
        MyBase.SetVisibleCore(value)
        If value Then
            Application.DoEvents()
            Me.Refresh()
        End If
    End Sub
End Class
