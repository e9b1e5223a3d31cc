Public Class RegOpts
    ''' <summary>
    ''' Setup > Registration. Shows whether Charity Reports is registered and leads to RegNbr, where
    ''' the lock number is shown and a key is entered and validated.
    ''' </summary>
    Private Sub RegOpts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ShowRegistration()
    End Sub

    ''' <summary>
    ''' RunMode "Reg" (or "PreReg") is registered, as the main window reads it; anything else is
    ''' Demo mode, where report content is limited.
    ''' </summary>
    Private Sub ShowRegistration()
        If RunMode = "Reg" Or RunMode = "PreReg" Then
            LblStatus.Text = "Charity Reports is Registered"
            LblOwner.Text = "Registered to: " & UserName
        Else
            LblStatus.Text = "Charity Reports is not Registered"
            LblOwner.Text = "Running in Demo mode: report content is limited."
        End If
    End Sub

    Private Sub CmdRegister_Click(sender As Object, e As EventArgs) Handles CmdRegister.Click
        RegNbr.ShowDialog()
        ShowRegistration()
    End Sub

    Private Sub CmdClose_Click(sender As Object, e As EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' KeyPreview is set, so Esc and F1 reach the form whichever button has focus.
    ''' </summary>
    Private Sub RegOpts_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
        If e.KeyCode = Keys.F1 Then HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
    End Sub
End Class
