' Stand-in for the MYOB AccountRight API SDK: the services the program reads through. Each is
' built as New XService(configuration, Nothing, keyService); a list is read with
' GetRange(companyFile, query, credentials) and one record with Get. The work is done by the
' stand-in API server (LocalApiServer.vb) over the company file's data.
Imports MYOB.AccountRight.SDK.Communication
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services.Filtering

Namespace MYOB.AccountRight.SDK.Services

    ''' <summary>
    ''' Imitates the read side of the AccountRight SDK services, answering inside this process
    ''' instead of over HTTP. Each read first calls Open, which hands the configuration, key
    ''' service, company file, credentials and the subclass's Route to LocalApiServer and gets back
    ''' a CompanyFileBook. List services then parse the query string with QueryOptions and apply it
    ''' to the book's list for that route. Report services instead build one record from the parsed
    ''' parameters. The optional cancellation argument is accepted by every read method here but
    ''' never read, so a read cannot be cancelled.
    ''' </summary>
    Public MustInherit Class ServiceBase
        Protected ReadOnly Configuration As ApiConfiguration
        Protected ReadOnly KeyService As IOAuthKeyService

        ''' <summary>webRequestFactory is not used: the stand-in server runs in this process.</summary>
        Protected Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            Me.Configuration = configuration
            Me.KeyService = keyService
        End Sub

        ''' <summary>The resource's address under the company file, e.g. "GeneralLedger/Account".</summary>
        Protected MustOverride ReadOnly Property Route As String

        Protected Function Open(companyFile As CompanyFile, credentials As CompanyFileCredentials) As CompanyFileBook
            Return LocalApiServer.Open(Configuration, KeyService, companyFile, credentials, Route)
        End Function
    End Class

    ''' <summary>A service that reads a list, a page at a time.</summary>
    Public MustInherit Class ReadableRangeService(Of T)
        Inherits ServiceBase

        Protected Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub

        Protected MustOverride Function Records(book As CompanyFileBook) As IEnumerable(Of T)

        Public Function GetRange(companyFile As CompanyFile, queryString As String, credentials As CompanyFileCredentials,
                                 Optional cancellation As Object = Nothing) As PagedCollection(Of T)
            Dim Book = Open(companyFile, credentials)
            Dim Options = QueryOptions.Parse(queryString)
            Return Options.Apply(Records(Book), LocalApiServer.RouteUri(companyFile, Route))
        End Function
    End Class

    ''' <summary>A service that reads one record (a report), its parameters in the query.</summary>
    Public MustInherit Class ReadableService(Of T)
        Inherits ServiceBase

        Protected Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub

        Protected MustOverride Function Record(book As CompanyFileBook, options As QueryOptions) As T

        Public Function [Get](companyFile As CompanyFile, queryString As String, credentials As CompanyFileCredentials,
                              Optional cancellation As Object = Nothing) As T
            Dim Book = Open(companyFile, credentials)
            Return Record(Book, QueryOptions.Parse(queryString))
        End Function
    End Class

    ''' <summary>The company files the API can open. Needs no company file user.</summary>
    Public Class CompanyFileService
        Private ReadOnly Configuration As ApiConfiguration
        Private ReadOnly KeyService As IOAuthKeyService

        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            Me.Configuration = configuration
            Me.KeyService = keyService
        End Sub

        Public Function GetRange() As CompanyFile()
            Return GetRange("")
        End Function

        ''' <summary>"?$expand=Subscription" adds each file's subscription.</summary>
        Public Function GetRange(queryString As String) As CompanyFile()
            Dim Options = QueryOptions.Parse(queryString)
            Dim Files = LocalApiServer.ListCompanyFiles(Configuration, KeyService, Options.Expands("Subscription"))
            Return Options.Apply(Files, Nothing).Items.ToArray
        End Function
    End Class

    Public Class CompanyService
        Inherits ServiceBase

        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub

        Protected Overrides ReadOnly Property Route As String = "Company"

        Public Function [Get](companyFile As CompanyFile, credentials As CompanyFileCredentials, Optional cancellation As Object = Nothing) As Company
            Return Open(companyFile, credentials).CompanyDetails
        End Function
    End Class

    ''' <summary>The sign-in of the online API (a plain stand-in: it signs in at once).</summary>
    Public Class OAuthService
        ''' <summary>
        ''' The configuration is discarded, so this service keeps no state.
        ''' </summary>
        Public Sub New(configuration As ApiConfiguration)
        End Sub

        ''' <summary>
        ''' All three arguments are ignored and no request leaves the process: the tokens come from
        ''' LocalApiServer.IssueTokens, whereas the SDK's OAuthService obtains them from the online
        ''' sign-in service.
        ''' </summary>
        Public Function SignIn(clientId As String, clientSecret As String, scope As String) As OAuthTokens
            Return LocalApiServer.IssueTokens
        End Function
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.GeneralLedger

    Public Class AccountingPropertiesService
        Inherits ReadableRangeService(Of Contracts.Version2.GeneralLedger.AccountingProperties)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "GeneralLedger/AccountingProperties"
        Protected Overrides Function Records(book As CompanyFileBook) As IEnumerable(Of Contracts.Version2.GeneralLedger.AccountingProperties)
            Return book.AccountingPropertiesList
        End Function
    End Class

    Public Class AccountService
        Inherits ReadableRangeService(Of Contracts.Version2.GeneralLedger.Account)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "GeneralLedger/Account"
        Protected Overrides Function Records(book As CompanyFileBook) As IEnumerable(Of Contracts.Version2.GeneralLedger.Account)
            Return book.AccountList
        End Function
    End Class

    Public Class TaxCodeService
        Inherits ReadableRangeService(Of Contracts.Version2.GeneralLedger.TaxCode)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "GeneralLedger/TaxCode"
        Protected Overrides Function Records(book As CompanyFileBook) As IEnumerable(Of Contracts.Version2.GeneralLedger.TaxCode)
            Return book.TaxCodeList
        End Function
    End Class

    Public Class LinkedAccountService
        Inherits ReadableRangeService(Of Contracts.Version2.GeneralLedger.LinkedAccount)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "GeneralLedger/LinkedAccount"
        Protected Overrides Function Records(book As CompanyFileBook) As IEnumerable(Of Contracts.Version2.GeneralLedger.LinkedAccount)
            Return book.LinkedAccountList
        End Function
    End Class

    Public Class JournalTransactionService
        Inherits ReadableRangeService(Of Contracts.Version2.GeneralLedger.JournalTransaction)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "GeneralLedger/JournalTransaction"
        Protected Overrides Function Records(book As CompanyFileBook) As IEnumerable(Of Contracts.Version2.GeneralLedger.JournalTransaction)
            Return book.JournalTransactionList
        End Function
    End Class

    Public Class JobService
        Inherits ReadableRangeService(Of Contracts.Version2.GeneralLedger.Job)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "GeneralLedger/Job"
        Protected Overrides Function Records(book As CompanyFileBook) As IEnumerable(Of Contracts.Version2.GeneralLedger.Job)
            Return book.JobList
        End Function
    End Class

    Public Class CategoryService
        Inherits ReadableRangeService(Of Contracts.Version2.GeneralLedger.Category)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "GeneralLedger/Category"
        Protected Overrides Function Records(book As CompanyFileBook) As IEnumerable(Of Contracts.Version2.GeneralLedger.Category)
            Return book.CategoryList
        End Function
    End Class

    Public Class CategoryRegisterService
        Inherits ReadableRangeService(Of Contracts.Version2.GeneralLedger.CategoryRegister)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "GeneralLedger/CategoryRegister"
        Protected Overrides Function Records(book As CompanyFileBook) As IEnumerable(Of Contracts.Version2.GeneralLedger.CategoryRegister)
            Return book.CategoryRegisterList
        End Function
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.Report

    ''' <summary>?StartDate=yyyy-MM-dd&amp;EndDate=yyyy-MM-dd&amp;ReportingBasis=Accrual|Cash&amp;YearEndAdjust=true|false</summary>
    Public Class ProfitAndLossSummaryService
        Inherits ReadableService(Of Contracts.Version2.Report.ProfitAndLossSummary.ProfitAndLossSummary)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "Report/ProfitAndLossSummary"
        Protected Overrides Function Record(book As CompanyFileBook, options As QueryOptions) As Contracts.Version2.Report.ProfitAndLossSummary.ProfitAndLossSummary
            Dim StartDate = options.DateParameter("StartDate")
            Dim EndDate = options.DateParameter("EndDate")
            If EndDate < StartDate Then Throw QueryOptions.BadRequest("EndDate is before StartDate.")
            Dim Basis = If(options.Parameter("ReportingBasis"), "Accrual")
            If Not String.Equals(Basis, "Accrual", StringComparison.OrdinalIgnoreCase) And Not String.Equals(Basis, "Cash", StringComparison.OrdinalIgnoreCase) Then
                Throw QueryOptions.BadRequest("ReportingBasis must be Accrual or Cash, not '" & Basis & "'.")
            End If
            Return book.ProfitAndLoss(StartDate, EndDate, Basis, options.BooleanParameter("YearEndAdjust", False))
        End Function
    End Class

    ''' <summary>?AsOfDate=yyyy-MM-dd&amp;YearEndAdjust=true|false</summary>
    Public Class BalanceSheetSummaryService
        Inherits ReadableService(Of Contracts.Version2.Report.BalanceSheetSummary.BalanceSheetSummary)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "Report/BalanceSheetSummary"
        Protected Overrides Function Record(book As CompanyFileBook, options As QueryOptions) As Contracts.Version2.Report.BalanceSheetSummary.BalanceSheetSummary
            Return book.BalanceSheet(options.DateParameter("AsOfDate"), options.BooleanParameter("YearEndAdjust", False))
        End Function
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.Sale

    Public Class InvoiceService
        Inherits ReadableRangeService(Of Contracts.Version2.Sale.Invoice)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "Sale/Invoice"
        Protected Overrides Function Records(book As CompanyFileBook) As IEnumerable(Of Contracts.Version2.Sale.Invoice)
            Return book.InvoiceList
        End Function
    End Class

    Public Class CustomerPaymentService
        Inherits ReadableRangeService(Of Contracts.Version2.Sale.CustomerPayment)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "Sale/CustomerPayment"
        Protected Overrides Function Records(book As CompanyFileBook) As IEnumerable(Of Contracts.Version2.Sale.CustomerPayment)
            Return book.CustomerPaymentList
        End Function
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.Purchase

    Public Class SupplierPaymentService
        Inherits ReadableRangeService(Of Contracts.Version2.Purchase.SupplierPayment)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "Purchase/SupplierPayment"
        Protected Overrides Function Records(book As CompanyFileBook) As IEnumerable(Of Contracts.Version2.Purchase.SupplierPayment)
            Return book.SupplierPaymentList
        End Function
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.Banking

    Public Class SpendMoneyTxnService
        Inherits ReadableRangeService(Of Contracts.Version2.Banking.SpendMoneyTxn)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "Banking/SpendMoneyTxn"
        Protected Overrides Function Records(book As CompanyFileBook) As IEnumerable(Of Contracts.Version2.Banking.SpendMoneyTxn)
            Return book.SpendMoneyList
        End Function
    End Class

    Public Class ReceiveMoneyTxnService
        Inherits ReadableRangeService(Of Contracts.Version2.Banking.ReceiveMoneyTxn)
        Public Sub New(configuration As ApiConfiguration, webRequestFactory As Object, keyService As IOAuthKeyService)
            MyBase.New(configuration, webRequestFactory, keyService)
        End Sub
        Protected Overrides ReadOnly Property Route As String = "Banking/ReceiveMoneyTxn"
        Protected Overrides Function Records(book As CompanyFileBook) As IEnumerable(Of Contracts.Version2.Banking.ReceiveMoneyTxn)
            Return book.ReceiveMoneyList
        End Function
    End Class

End Namespace
