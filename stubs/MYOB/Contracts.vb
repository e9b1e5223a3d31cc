' Stand-in for the MYOB AccountRight API SDK: the contracts (records) the API hands back, with the
' members the program reads. Filled by the stand-in API server (LocalApiServer.vb).
Namespace MYOB.AccountRight.SDK.Contracts

    ''' <summary>A company file the API can open; Uri ends with the file's Id.</summary>
    Public Class CompanyFile
        Public Property Id As Guid
        Public Property Name As String
        Public Property Uri As Uri
        Public Property ProductVersion As String
        Public Property ProductLevel As ProductLevel
        ''' <summary>2 marks a file that only the Essentials screens open.</summary>
        Public Property UIAccessFlags As Integer
        ''' <summary>Only given when the query says $expand=Subscription.</summary>
        Public Property Subscription As Subscription
    End Class

    Public Class ProductLevel
        Public Property Code As Integer
        Public Property Name As String
    End Class

    Public Class Subscription
        Public Property Product As Product
    End Class

    Public Class Product
        Public Property Id As Integer
        Public Property Name As String
        Public Property DisplayName As String
        Public Property ProductLine As String
    End Class

    ''' <summary>The company's details; Address holds its lines separated by CR LF.</summary>
    Public Class Company
        Public Property CompanyName As String
        Public Property Address As String
        Public Property PhoneNumber As String
        Public Property FaxNumber As String
        Public Property EmailAddress As String
        Public Property SerialNumber As String
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Type

    Public Enum AccountType
        Asset
        Bank
        AccountReceivable
        OtherCurrentAsset
        FixedAsset
        OtherAsset
        Liability
        CreditCard
        AccountsPayable
        OtherCurrentLiability
        LongTermLiability
        OtherLiability
        Equity
        Income
        CostOfSales
        Expense
        OtherIncome
        OtherExpense
    End Enum

    Public Enum JournalType
        General
        Sale
        Purchase
        CashPayment
        CashReceipt
        Inventory
    End Enum

    Public Enum TaxCodeType
        GoodsAndServicesTax
        InputTaxed
        ImportDuty
        Consolidated
    End Enum

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Sale

    Public Enum InvoiceStatus
        Open
        Closed
        Credit
    End Enum

    Public Enum InvoiceLayoutType
        Service
        Item
        Professional
        Miscellaneous
    End Enum

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2

    ''' <summary>
    ''' One page of a list. Count is the number of records the query matched; NextPageLink is the
    ''' address of the next page (its Query is the next query), Nothing on the last page.
    ''' </summary>
    Public Class PagedCollection(Of T)
        Public Property Items As IEnumerable(Of T)
        Public Property Count As Long?
        Public Property NextPageLink As Uri
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger

    Public Class AccountLink
        Public Property UID As Guid
        Public Property Name As String
        Public Property DisplayID As String
    End Class

    Public Class TaxCodeLink
        Public Property UID As Guid
        Public Property Code As String
    End Class

    Public Class JobLink
        Public Property UID As Guid
        Public Property Number As String
        Public Property Name As String
    End Class

    Public Class CategoryLink
        Public Property UID As Guid
        Public Property DisplayID As String
        Public Property Name As String
    End Class

    ''' <summary>
    ''' An account of the chart. CurrentBalance is in the account's own sign (a debit balance of an
    ''' asset or expense and a credit balance of a liability, equity or income account are positive).
    ''' </summary>
    Public Class Account
        Public Property UID As Guid
        Public Property DisplayID As String
        Public Property Name As String
        Public Property Description As String
        Public Property Type As Type.AccountType
        Public Property IsHeader As Boolean
        Public Property Level As Integer
        Public Property ParentAccount As AccountLink
        Public Property TaxCode As TaxCodeLink
        Public Property CurrentBalance As Decimal
    End Class

    Public Class AccountingProperties
        Public Property CurrentFinancialYear As Integer
        Public Property LastMonthFinancialYear As Integer
    End Class

    Public Class TaxCode
        Public Property UID As Guid
        Public Property Code As String
        Public Property Description As String
        Public Property Type As Type.TaxCodeType
        Public Property Rate As Double
        Public Property TaxCollectedAccount As AccountLink
        Public Property TaxPaidAccount As AccountLink
    End Class

    ''' <summary>One linked account: Description names its role (e.g. "CurrentEarnings").</summary>
    Public Class LinkedAccount
        Public Property Description As String
        Public Property Account As AccountLink
    End Class

    Public Class SourceTransaction
        Public Property UID As Guid
        Public Property TransactionType As String
    End Class

    Public Class JournalTransaction
        Public Property UID As Guid
        Public Property DisplayID As String
        Public Property DateOccurred As DateTime
        Public Property JournalType As Type.JournalType
        Public Property SourceTransaction As SourceTransaction
        Public Property Description As String
        Public Property Lines As List(Of JournalTransactionLine)
    End Class

    ''' <summary>Amount is never negative; IsCredit tells the side.</summary>
    Public Class JournalTransactionLine
        Public Property Account As AccountLink
        Public Property Amount As Decimal
        Public Property IsCredit As Boolean
        Public Property Job As JobLink
    End Class

    Public Class Job
        Public Property UID As Guid
        Public Property Number As String
        Public Property Name As String
        Public Property Description As String
        Public Property IsHeader As Boolean
        Public Property ParentJob As JobLink
        Public Property StartDate As DateTime?
        Public Property FinishDate As DateTime?
        Public Property Manager As String
        Public Property IsActive As Boolean
    End Class

    Public Class Category
        Public Property UID As Guid
        Public Property DisplayID As String
        Public Property Name As String
        Public Property Description As String
        Public Property IsActive As Boolean
    End Class

    ''' <summary>The activity of one account in one category in one calendar month.</summary>
    Public Class CategoryRegister
        Public Property Category As CategoryLink
        Public Property Account As AccountLink
        Public Property Year As Integer
        Public Property Month As Integer
        Public Property Activity As Decimal
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Report

    ''' <summary>The total of one account in a summary report, in the account's own sign.</summary>
    Public Class AccountBreakdown
        Public Property Account As GeneralLedger.AccountLink
        Public Property AccountTotal As Decimal
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Report.ProfitAndLossSummary

    Public Class ProfitAndLossSummary
        Public Property StartDate As DateTime
        Public Property EndDate As DateTime
        Public Property ReportingBasis As String
        Public Property YearEndAdjust As Boolean
        Public Property AccountsBreakdown As List(Of AccountBreakdown)
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Report.BalanceSheetSummary

    Public Class BalanceSheetSummary
        Public Property AsOfDate As DateTime
        Public Property YearEndAdjust As Boolean
        Public Property AccountsBreakdown As List(Of AccountBreakdown)
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Sale

    Public Class Invoice
        Public Property UID As Guid
        Public Property Number As String
        Public Property [Date] As DateTime
        Public Property InvoiceType As Contracts.Sale.InvoiceLayoutType
        Public Property Status As Contracts.Sale.InvoiceStatus
        Public Property BalanceDueAmount As Decimal
        Public Property LastPaymentDate As DateTime?
    End Class

    Public Class CustomerPayment
        Public Property UID As Guid
        Public Property ReceiptNumber As String
        Public Property [Date] As DateTime
        Public Property Memo As String
        Public Property Account As GeneralLedger.AccountLink
        Public Property AmountReceived As Decimal
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Purchase

    Public Class SupplierPayment
        Public Property UID As Guid
        Public Property PaymentNumber As String
        Public Property [Date] As DateTime
        Public Property Memo As String
        Public Property Account As GeneralLedger.AccountLink
        Public Property AmountPaid As Decimal
        Public Property Lines As List(Of SupplierPaymentLine)
    End Class

    Public Class SupplierPaymentLine
        Public Property AmountApplied As Decimal
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Banking

    ''' <summary>Money paid out of a bank or card account; the lines are tax exclusive.</summary>
    Public Class SpendMoneyTxn
        Public Property UID As Guid
        Public Property PaymentNumber As String
        Public Property [Date] As DateTime
        Public Property Memo As String
        Public Property IsTaxInclusive As Boolean
        Public Property Lines As List(Of BankingTxnLine)
    End Class

    ''' <summary>Money received into a bank account; the lines are tax exclusive.</summary>
    Public Class ReceiveMoneyTxn
        Public Property UID As Guid
        Public Property ReceiptNumber As String
        Public Property [Date] As DateTime
        Public Property Memo As String
        Public Property IsTaxInclusive As Boolean
        Public Property Lines As List(Of BankingTxnLine)
    End Class

    Public Class BankingTxnLine
        Public Property Account As GeneralLedger.AccountLink
        Public Property TaxCode As GeneralLedger.TaxCodeLink
        Public Property Amount As Decimal
    End Class

End Namespace
