Imports MYOB.AccountRight.SDK.Communication
Imports Newtonsoft.Json.Linq

''' <summary>
''' Each test connects through Connect inside a Dialogs scope so that the message boxes it raises
''' are caught. Dispose clears the folder variable and restores APIDriver, so a test that redirects
''' to a changed copy or sets APIDriver leaves neither behind.
''' </summary>
Public Class ConnectionTests
    Implements IDisposable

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
            ' Boxes.Said checks the text of a box shown while the scope was open, so it is
            ' asserted before End Using.
            Assert.True(Boxes.Said("Invalid Username or Password"))
        End Using
        ' After a refused password, ReportCompany keeps the placeholder prompt rather than a
        ' company name.
        Assert.Equal("Select a data file ...", ReportCompany)
    End Sub

    <Fact>
    Public Sub OpeningAnotherFileDropsTheAccountsOfTheFirst()
        Using Boxes As New Dialogs
            Connect("Kowhai Community Trust", "kowhai")
            ' This marks the first file's accounts as loaded, so the second Connect must clear the
            ' flag.
            AccountsLoadedByID = True
            Connect("Harbourside Animal Rescue", "rescue")
        End Using
        Assert.Equal("Harbourside Animal Rescue Inc", ReportCompany)
        Assert.False(AccountsLoadedByID)
    End Sub

    <Fact>
    Public Sub AnAustralianFileGetsItsTaxNameAndEachDiscountAccount()
        UseChangedKowhai(Sub(Book)
                             Book("Company")("SerialNumber") = "618120334571"
                             ' The sales discounts entry comes after the purchase discounts entry.
                             Dim Linked = CType(Book("LinkedAccounts"), JObject)
                             Dim Sales = Linked.Property("SalesAccountDiscounts")
                             ' Remove then Add moves the property to the end of the object. That
                             ' puts sales discounts after purchase discounts, and both linked
                             ' codes must still be read.
                             Sales.Remove() : Linked.Add(Sales)
                         End Sub)
        ' Clearing these means GST has to come from the connection itself.
        UserCountry = "" : GSTName = "" : APIDriver = True     ' as the program's start sets it
        Using Boxes As New Dialogs
            Assert.True(Connect("Kowhai Community Trust", "kowhai"))
        End Using
        Assert.Equal("GST", GSTName)
        Assert.Equal("4-9000", Forms.CompanyInfo.LinkedReceivablesDiscountsAcCode)
        Assert.Equal("5-9000", Forms.CompanyInfo.LinkedPayablesDiscountsAcCode)
    End Sub

    <Fact>
    Public Sub ASupplierPaymentOfTwoBillsIsReadAtWhatItPaid()
        UseChangedKowhai(Sub(Book) CType(Book("Transactions"), JArray).Add(JObject.Parse(
            "{ID: 'SP000009', Date: '2025-08-12', Type: 'CashPayment', Source: 'SupplierPayment', Memo: 'Payment of two bills',
              Lines: [{Ac: '2-1200', Dr: 1000}, {Ac: '2-1200', Dr: 500}, {Ac: '1-1110', Cr: 1500}]}")))
        Using Boxes As New Dialogs
            Assert.True(Connect("Kowhai Community Trust", "kowhai"))
        End Using
        ' The bounds sit one day either side of the payment's date, 2025-08-12.
        sAPIFromDateLessOne = "2025-08-11" : sAPIToDatePlusOne = "2025-08-13"
        TotPaySub = 0 : MaxPaySub = 0
        ReadSupplierPayments()
        ' The entries 1 to TotPaySub must sum to the 1500 paid: the two debit lines (1000 + 500)
        ' match the single 1500 credit.
        Assert.Equal(1500D, Enumerable.Range(1, TotPaySub).Sum(Function(I) AryPayAmount(I)))
    End Sub

    ''' <summary>
    ''' Points the MYOB stand-in, for the rest of the test, at a folder holding only a copy of the
    ''' Kowhai sample that Change has altered.
    ''' </summary>
    Private Sub UseChangedKowhai(Change As Action(Of JObject))
        ' The "N" GUID format gives 32 hex digits without hyphens, so each call gets its own
        ' folder.
        Dim Folder = Path.Combine(Path.GetTempPath(), "CharityReportsTests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Dim Book = JObject.Parse(File.ReadAllText(Path.Combine(BesideTheProgram, "CompanyFiles", "KowhaiCommunityTrust.json")))
        Change(Book)
        File.WriteAllText(Path.Combine(Folder, "KowhaiCommunityTrust.json"), Book.ToString())
        ' This stays set until Dispose clears it.
        Environment.SetEnvironmentVariable(LocalApiServer.FolderVariable, Folder)
    End Sub

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this field captures APIDriver before the test
    ''' body can change it.
    ''' </summary>
    Private ReadOnly APIDriverBefore As Boolean = APIDriver

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable(LocalApiServer.FolderVariable, Nothing)
        APIDriver = APIDriverBefore
    End Sub
End Class
