Public Class AboutForm
    ''' <summary>
    ''' Help > About: the product and its version from the assembly, and the registration state as
    ''' RegNbr leaves it in RunMode and UserName.
    ''' </summary>
    Private Sub AboutForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "About " & My.Application.Info.Title
        LblProduct.Text = My.Application.Info.ProductName
        LblVersion.Text = "Version " & My.Application.Info.Version.ToString
        LblCopyright.Text = My.Application.Info.Copyright
        LblDescription.Text = My.Application.Info.Description

        If RunMode = "Reg" Or RunMode = "PreReg" Then
            LblRegistration.Text = "Registered to " & UserName
        Else
            LblRegistration.Text = "Not registered: running in Demo mode"
        End If
        ' The lock is shown once RegNbr has made it, so the user can quote it.
        If UserLockNbr <> "" Then
            LblRegistration.Text = LblRegistration.Text & vbCrLf & "Lock Number " & UserLockNbr
        End If
    End Sub

    Private Sub CmdOkay_Click(sender As Object, e As EventArgs) Handles CmdOkay.Click
        Me.Close()
    End Sub
End Class
