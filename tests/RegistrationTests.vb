''' <summary>
''' Types a key into the registration form and presses validate, then checks the program stays
''' unregistered in Demo mode and says so; afterwards the form is closed and MaxNbrfiles reset.
''' </summary>
Public Class RegistrationTests
    <Theory>
    <InlineData("CR-123456-A1234-1Z05")>
    <InlineData("")>
    Public Sub AKeyNotMadeForThisLockIsRefused(Key As String)
        AMod1_Startup()
        Dim Registration As New RegNbr
        Using Boxes As New Dialogs
            Registration.Show()
            Registration.TxtKeyBox.Text = Key
            Registration.cmdValidate.PerformClick()
        End Using
        Assert.Equal(0S, RegOkay)
        Assert.Equal("Demo", RunMode)
        Assert.Equal("The key is not valid", Registration.LblValid.Text)
        Registration.Close()
        MaxNbrfiles = 0
    End Sub
End Class
