Public Class ConnectionTests
    <Fact>
    Public Sub ConnectingReadsTheCompanyItsYearAndLinkedAccounts()
        Using Boxes As New Dialogs
            Assert.True(Connect("Kowhai Community Trust", "kowhai"))
        End Using
        Assert.Equal("Kowhai Community Trust", ReportCompany)
        Assert.Equal("DMY", WinDateFormat)
        Assert.Equal(2026S, CurrentYear)
        Assert.Equal(4S, FirstMonth)
        Assert.NotEqual("", Address(1))
        Assert.NotEqual("", Forms.CompanyInfo.LinkedCurrentEarningsAcCode)
    End Sub

    <Fact>
    Public Sub AWrongPasswordIsRefusedWithTheProgramsMessage()
        Using Boxes As New Dialogs
            Assert.False(Connect("Harbourside Animal Rescue", "wrong"))
            Assert.True(Boxes.Said("Invalid Username or Password"))
        End Using
        Assert.Equal("Select a data file ...", ReportCompany)
    End Sub

    <Fact>
    Public Sub OpeningAnotherFileDropsTheAccountsOfTheFirst()
        Using Boxes As New Dialogs
            Connect("Kowhai Community Trust", "kowhai")
            AccountsLoadedByID = True
            Connect("Harbourside Animal Rescue", "rescue")
        End Using
        Assert.Equal("Harbourside Animal Rescue Inc", ReportCompany)
        Assert.False(AccountsLoadedByID)
    End Sub
End Class
