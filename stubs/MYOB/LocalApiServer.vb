' Stand-in for the MYOB AccountRight API server, run in-process: it keeps each company file as a
' JSON file (one a file) in a folder, CompanyFiles beside the exe or the folder named by the
' environment variable CHARITYREPORTS_COMPANYFILES; it checks the company file's user name and
' password (and, online, the sign-in token) on every read, and computes what the server computes
' from the opening balances and journal transactions: account balances, the profit and loss and
' balance sheet summaries and the category register.
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Type
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Contracts.Version2.Report
Imports MYOB.AccountRight.SDK.Exceptions

Namespace MYOB.AccountRight.SDK.Communication

    Public NotInheritable Class LocalApiServer
        Public Const FolderVariable As String = "CHARITYREPORTS_COMPANYFILES"
        ''' <summary>The newest company file version this API opens; a newer file is answered 501.</summary>
        Public Const ServerVersion As String = "2026.1"

        Private Shared ReadOnly Cache As New Dictionary(Of String, CompanyFileBook)(StringComparer.Ordinal)
        Private Shared ReadOnly IssuedTokens As New HashSet(Of String)

        Private Sub New()
        End Sub

        Public Shared Function DataFolder() As String
            Dim Folder = Environment.GetEnvironmentVariable(FolderVariable)
            If String.IsNullOrEmpty(Folder) Then Folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CompanyFiles")
            Return Folder
        End Function

        ''' <summary>Every company file of the folder, in file name order.</summary>
        Public Shared Function Books() As List(Of CompanyFileBook)
            Dim List As New List(Of CompanyFileBook)
            Dim Folder = DataFolder()
            If Not Directory.Exists(Folder) Then Return List
            For Each FilePath In Directory.GetFiles(Folder, "*.json").OrderBy(Function(F) F, StringComparer.Ordinal)
                List.Add(Load(FilePath))
            Next
            Return List
        End Function

        Private Shared Function Load(filePath As String) As CompanyFileBook
            SyncLock Cache
                Dim Stamp = File.GetLastWriteTimeUtc(filePath)
                Dim Book As CompanyFileBook = Nothing
                If Cache.TryGetValue(filePath, Book) AndAlso Book.Stamp = Stamp Then Return Book
                Try
                    Book = New CompanyFileBook(File.ReadAllText(filePath), Stamp)
                Catch ex As Exception When TypeOf ex Is InvalidDataException Or TypeOf ex Is JsonException Or TypeOf ex Is FormatException Or TypeOf ex Is InvalidCastException
                    Throw Fail(HttpStatusCode.InternalServerError, Nothing, "CompanyFileDataError", "The company file " & Path.GetFileName(filePath) & " cannot be read: " & ex.Message)
                End Try
                Cache(filePath) = Book
                Return Book
            End SyncLock
        End Function

        Private Shared Function BaseUrl(configuration As ApiConfiguration) As String
            Dim Url As String = If(configuration Is Nothing OrElse String.IsNullOrEmpty(configuration.ApiBaseUrl), "http://localhost:8080/accountright", configuration.ApiBaseUrl)
            Return Url.TrimEnd("/"c)
        End Function

        ''' <summary>The address of a resource of a company file, e.g. .../{id}/GeneralLedger/Account.</summary>
        Public Shared Function RouteUri(companyFile As CompanyFile, route As String) As Uri
            If companyFile Is Nothing OrElse companyFile.Uri Is Nothing Then Return Nothing
            Return New Uri(companyFile.Uri.AbsoluteUri.TrimEnd("/"c) & "/" & route)
        End Function

        Public Shared Function ListCompanyFiles(configuration As ApiConfiguration, keyService As IOAuthKeyService, withSubscription As Boolean) As List(Of CompanyFile)
            Dim Address As New Uri(BaseUrl(configuration))
            CheckSignIn(configuration, keyService, Address)
            Return Books().Select(Function(B) B.Describe(Address.AbsoluteUri.TrimEnd("/"c), withSubscription)).ToList
        End Function

        ''' <summary>
        ''' The company file a call is about, found by the id that ends its Uri (whatever the host),
        ''' once the sign-in (online), the file's version and the user name and password pass.
        ''' </summary>
        Public Shared Function Open(configuration As ApiConfiguration, keyService As IOAuthKeyService, companyFile As CompanyFile,
                                    credentials As CompanyFileCredentials, route As String) As CompanyFileBook
            If companyFile Is Nothing Then Throw New ArgumentNullException("companyFile")
            Dim Address = RouteUri(companyFile, route)
            CheckSignIn(configuration, keyService, Address)
            Dim Id As Guid = companyFile.Id
            If companyFile.Uri IsNot Nothing Then
                If Not Guid.TryParse(companyFile.Uri.Segments.Last.Trim("/"c), Id) Then
                    Throw Fail(HttpStatusCode.NotFound, Address, "CompanyFileNotFound", "No company file is at " & companyFile.Uri.AbsoluteUri & ".")
                End If
            End If
            Dim Book = Books().FirstOrDefault(Function(B) B.Id = Id)
            If Book Is Nothing Then Throw Fail(HttpStatusCode.NotFound, Address, "CompanyFileNotFound", "No company file has the id " & Id.ToString & ".")
            If IsNewer(Book.ProductVersion, ServerVersion) Then
                Throw Fail(HttpStatusCode.NotImplemented, Address, "CompanyFileVersionNotSupported",
                           "The company file is version " & Book.ProductVersion & "; this API opens files up to version " & ServerVersion & ".")
            End If
            If credentials Is Nothing OrElse Not Book.Accepts(credentials.Username, credentials.Password) Then
                Throw Fail(HttpStatusCode.Unauthorized, Address, "InvalidCredentials", "The company file user name or password is not correct.")
            End If
            Return Book
        End Function

        Private Shared Function IsNewer(fileVersion As String, than As String) As Boolean
            Dim A As Version = Nothing, B As Version = Nothing
            If Not Version.TryParse(fileVersion, A) Or Not Version.TryParse(than, B) Then Return False
            Return A > B
        End Function

        Private Shared Sub CheckSignIn(configuration As ApiConfiguration, keyService As IOAuthKeyService, address As Uri)
            If configuration Is Nothing OrElse Not configuration.IsOnline Then Exit Sub
            Dim Token As String = If(keyService Is Nothing, Nothing, keyService.AccessToken)
            SyncLock IssuedTokens
                If Token IsNot Nothing AndAlso IssuedTokens.Contains(Token) Then Exit Sub
            End SyncLock
            Throw Fail(HttpStatusCode.Unauthorized, address, "OAuthTokenIsInvalid", "The online API needs a valid sign-in (access token).")
        End Sub

        ''' <summary>The sign-in: gives tokens the online API accepts for the rest of the run.</summary>
        Friend Shared Function IssueTokens() As OAuthTokens
            ' The ExpiresIn of 1200 seconds is only reported, because CheckSignIn never looks at
            ' how old a token is, so an issued access token is accepted for as long as the process
            ' runs. Access tokens from the MYOB sign-in service stop being accepted once that many
            ' seconds have passed.
            Dim Tokens As New OAuthTokens With {.AccessToken = Guid.NewGuid.ToString("N"), .RefreshToken = Guid.NewGuid.ToString("N"), .ExpiresIn = 1200}
            SyncLock IssuedTokens
                IssuedTokens.Add(Tokens.AccessToken)
            End SyncLock
            Return Tokens
        End Function

        Friend Shared Function Fail(status As HttpStatusCode, address As Uri, name As String, message As String) As ApiCommunicationException
            Return New ApiCommunicationException(status, address,
                New List(Of ApiErrorMessage) From {New ApiErrorMessage With {.Name = name, .Message = message}})
        End Function
    End Class

    ''' <summary>One company file: its data as read from JSON, and what the server computes from it.</summary>
    Public Class CompanyFileBook

        Friend Enum AccountClass
            Asset
            Liability
            Equity
            Income
            CostOfSales
            Expense
            OtherIncome
            OtherExpense
        End Enum

        Friend Class AcctData
            Public Uid As Guid
            Public Code, Name, Description As String
            Public Type As AccountType
            Public Cls As AccountClass
            Public IsHeader As Boolean
            Public Level As Integer
            Public Parent As AcctData
            Public Tax As TaxData
            Public Children As New List(Of AcctData)
            Public ReadOnly Property DebitNormal As Boolean
                Get
                    Return Cls = AccountClass.Asset Or Cls = AccountClass.CostOfSales Or Cls = AccountClass.Expense Or Cls = AccountClass.OtherExpense
                End Get
            End Property
            Public ReadOnly Property IsProfitAndLoss As Boolean
                Get
                    Return Cls >= AccountClass.Income
                End Get
            End Property
            Public Function Link() As AccountLink
                Return New AccountLink With {.UID = Uid, .DisplayID = Code, .Name = Name}
            End Function
        End Class

        Friend Class TaxData
            Public Uid As Guid
            Public Code, Description As String
            Public Type As TaxCodeType
            Public Rate As Double
            Public Collected, Paid As AcctData
        End Class

        Friend Class JobData
            Public Uid As Guid
            Public Number, Name, Description, Manager As String
            Public IsHeader, IsActive As Boolean
            Public Parent As JobData
            Public StartDate, FinishDate As DateTime?
            Public Function Link() As JobLink
                Return New JobLink With {.UID = Uid, .Number = Number, .Name = Name}
            End Function
        End Class

        Friend Class CatData
            Public Uid As Guid
            Public Code, Name, Description As String
            Public IsActive As Boolean
        End Class

        Friend Class LineData
            Public Account As AcctData
            Public Amount As Decimal
            Public IsCredit As Boolean
            Public Job As JobData
            Public Category As CatData
            Public Tax As TaxData
        End Class

        Friend Class TxnData
            Public Uid As Guid
            Public Id, Memo, Source As String
            Public Layout As Contracts.Sale.InvoiceLayoutType
            Public [Date] As DateTime
            Public Type As JournalType
            Public YearEnd As Boolean
            Public PaidOn As DateTime?
            Public Lines As New List(Of LineData)
        End Class

        ''' <summary>One amount on one account: Debit is + for a debit and - for a credit.</summary>
        Friend Class Posting
            Public [Date] As DateTime
            Public Account As AcctData
            Public Debit As Decimal
            Public Category As CatData
            Public Txn As TxnData           ' Nothing for an opening balance
            Public ReadOnly Property Natural As Decimal
                Get
                    Return If(Account.DebitNormal, Debit, -Debit)
                End Get
            End Property
        End Class

        Public ReadOnly Property Id As Guid
        Public ReadOnly Property Name As String
        Public ReadOnly Property ProductVersion As String
        Friend ReadOnly Stamp As DateTime

        Private ReadOnly LevelName As String
        Private ReadOnly AccessFlags As Integer
        Private ReadOnly Product As Product
        Private ReadOnly Users As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Details As Company
        Private ReadOnly CurrentYear, LastMonth As Integer
        Private ReadOnly Accounts As New List(Of AcctData)
        Private ReadOnly AccountsByCode As New Dictionary(Of String, AcctData)(StringComparer.Ordinal)
        Private ReadOnly TaxCodes As New List(Of TaxData)
        Private ReadOnly Linked As New List(Of KeyValuePair(Of String, AcctData))
        Private ReadOnly CurrentEarnings, RetainedEarnings As AcctData
        Private ReadOnly Jobs As New List(Of JobData)
        Private ReadOnly Categories As New List(Of CatData)
        Private ReadOnly Txns As New List(Of TxnData)
        Private ReadOnly Postings As New List(Of Posting)

        Friend Sub New(json As String, stamp As DateTime)
            Me.Stamp = stamp
            Dim Reader As New JsonTextReader(New StringReader(json)) With {
                .DateParseHandling = DateParseHandling.None, .FloatParseHandling = FloatParseHandling.Decimal}
            Dim Root = JObject.Load(Reader)

            Id = Guid.Parse(Need(Root, "Id"))
            Name = Need(Root, "Name")
            ProductVersion = Text(Root, "ProductVersion")
            LevelName = Text(Root, "ProductLevel")
            AccessFlags = Whole(Root, "UIAccessFlags", 1)
            Dim SubscriptionJson = Root("Subscription")
            If SubscriptionJson IsNot Nothing AndAlso SubscriptionJson.Type = JTokenType.Object Then
                Product = New Product With {.Id = Whole(SubscriptionJson, "Id", 0), .Name = Text(SubscriptionJson, "Name"), .DisplayName = Text(SubscriptionJson, "DisplayName"), .ProductLine = Text(SubscriptionJson, "ProductLine")}
            End If
            For Each U In Items(Root, "Users")
                Users(Need(U, "UserId")) = If(Text(U, "Password"), "")
            Next
            Dim Co = Root("Company")
            If Co Is Nothing Then Throw New InvalidDataException("Company is missing.")
            Details = New Company With {.CompanyName = Text(Co, "CompanyName"), .PhoneNumber = Text(Co, "PhoneNumber"), .FaxNumber = Text(Co, "FaxNumber"),
                                        .EmailAddress = Text(Co, "EmailAddress"), .SerialNumber = Text(Co, "SerialNumber"),
                                        .Address = String.Join(vbCrLf, Items(Co, "Address").Select(Function(L) L.Value(Of String)()))}
            CurrentYear = Whole(Root, "CurrentFinancialYear", 0)
            LastMonth = Whole(Root, "LastMonthFinancialYear", 12)
            If CurrentYear < 1900 Or LastMonth < 1 Or LastMonth > 12 Then Throw New InvalidDataException("CurrentFinancialYear or LastMonthFinancialYear is not valid.")

            ' Tax codes first (accounts name them), their accounts are filled after the chart.
            Dim TaxJson = Items(Root, "TaxCodes").ToList
            For Each T In TaxJson
                TaxCodes.Add(New TaxData With {.Code = Need(T, "Code"), .Description = Text(T, "Description"), .Rate = Amount(T, "Rate"),
                                               .Type = ParseEnum(Of TaxCodeType)(If(Text(T, "Type"), "GoodsAndServicesTax")),
                                               .Uid = MakeUid("TaxCode", Need(T, "Code"))})
            Next

            ' The chart: a header of level n is the parent of the accounts of level n + 1 after it.
            Dim Headers(9) As AcctData
            For Each A In Items(Root, "Accounts")
                Dim Ac As New AcctData With {.Code = Need(A, "ID"), .Name = Need(A, "Name"), .Description = If(Text(A, "Description"), ""),
                                             .IsHeader = Flag(A, "Header"), .Level = Whole(A, "Level", 0)}
                If AccountsByCode.ContainsKey(Ac.Code) Then Throw New InvalidDataException("Account " & Ac.Code & " is listed twice.")
                If Ac.Level < 1 Or Ac.Level > 4 Then Throw New InvalidDataException("Account " & Ac.Code & " has no level from 1 to 4.")
                Ac.Uid = MakeUid("Account", Ac.Code)
                Ac.Type = If(Text(A, "Type") Is Nothing, DefaultType(Ac.Code, Ac.IsHeader), ParseEnum(Of AccountType)(Text(A, "Type")))
                Ac.Cls = ClassOf(Ac.Type)
                If Text(A, "Tax") IsNot Nothing Then Ac.Tax = FindTax(Text(A, "Tax"))
                If Ac.Level > 1 Then
                    Ac.Parent = Headers(Ac.Level - 1)
                    If Ac.Parent Is Nothing Then Throw New InvalidDataException("Account " & Ac.Code & " has no header account of level " & (Ac.Level - 1) & " before it.")
                    Ac.Parent.Children.Add(Ac)
                End If
                Headers(Ac.Level) = If(Ac.IsHeader, Ac, Nothing)
                For L As Integer = Ac.Level + 1 To 9
                    Headers(L) = Nothing
                Next
                Accounts.Add(Ac)
                AccountsByCode(Ac.Code) = Ac
            Next
            ' The API hands the chart (and the report breakdowns) over in code order.
            Accounts.Sort(Function(A, B) String.CompareOrdinal(A.Code, B.Code))
            For I As Integer = 0 To TaxJson.Count - 1
                If Text(TaxJson(I), "CollectedAccount") IsNot Nothing Then TaxCodes(I).Collected = FindAccount(Text(TaxJson(I), "CollectedAccount"), True)
                If Text(TaxJson(I), "PaidAccount") IsNot Nothing Then TaxCodes(I).Paid = FindAccount(Text(TaxJson(I), "PaidAccount"), True)
            Next

            Dim LinkedJson = TryCast(Root("LinkedAccounts"), JObject)
            If LinkedJson IsNot Nothing Then
                For Each P In LinkedJson.Properties
                    Linked.Add(New KeyValuePair(Of String, AcctData)(P.Name, FindAccount(P.Value.Value(Of String)(), True)))
                Next
            End If
            CurrentEarnings = Linked.Where(Function(P) P.Key = "CurrentEarnings").Select(Function(P) P.Value).FirstOrDefault
            RetainedEarnings = Linked.Where(Function(P) P.Key = "RetainedEarnings").Select(Function(P) P.Value).FirstOrDefault
            If CurrentEarnings Is Nothing Or RetainedEarnings Is Nothing Then Throw New InvalidDataException("LinkedAccounts needs CurrentEarnings and RetainedEarnings.")
            If CurrentEarnings.Cls <> AccountClass.Equity Or RetainedEarnings.Cls <> AccountClass.Equity Then Throw New InvalidDataException("The earnings accounts must be equity accounts.")

            Dim JobHeaders As New Dictionary(Of String, JobData)
            For Each J In Items(Root, "Jobs")
                Dim Jb As New JobData With {.Number = Need(J, "Number"), .Name = Need(J, "Name"), .Description = If(Text(J, "Description"), ""),
                                            .Manager = If(Text(J, "Manager"), ""), .IsHeader = Flag(J, "Header"), .IsActive = Not Flag(J, "Inactive"),
                                            .StartDate = DateOf(J, "Start"), .FinishDate = DateOf(J, "Finish")}
                If Jobs.Any(Function(X) X.Number = Jb.Number) Then Throw New InvalidDataException("Job " & Jb.Number & " is listed twice.")
                Jb.Uid = MakeUid("Job", Jb.Number)
                If Text(J, "Parent") IsNot Nothing Then
                    Jb.Parent = Jobs.FirstOrDefault(Function(X) X.Number = Text(J, "Parent") And X.IsHeader)
                    If Jb.Parent Is Nothing Then Throw New InvalidDataException("Job " & Jb.Number & ": its parent must be a header job listed before it.")
                End If
                Jobs.Add(Jb)
            Next
            For Each C In Items(Root, "Categories")
                Dim Ct As New CatData With {.Code = Need(C, "ID"), .Name = Need(C, "Name"), .Description = If(Text(C, "Description"), ""), .IsActive = Not Flag(C, "Inactive")}
                If Categories.Any(Function(X) X.Code = Ct.Code) Then Throw New InvalidDataException("Category " & Ct.Code & " is listed twice.")
                Ct.Uid = MakeUid("Category", Ct.Code)
                Categories.Add(Ct)
            Next

            ' Opening balances, in each account's own sign, stand at the end of OpeningBalanceDate.
            Dim OpeningDate As DateTime = If(DateOf(Root, "OpeningBalanceDate"), DateTime.MinValue)
            Dim OpeningCheck As Decimal = 0
            For Each A In Items(Root, "Accounts")
                Dim Opening = Amount(A, "Opening")
                If Opening = 0 Then Continue For
                Dim Ac = AccountsByCode(Need(A, "ID"))
                If Ac.IsHeader Then Throw New InvalidDataException("Header account " & Ac.Code & " cannot have an opening balance.")
                Dim P As New Posting With {.Date = OpeningDate, .Account = Ac, .Debit = If(Ac.DebitNormal, Opening, -Opening)}
                Postings.Add(P)
                OpeningCheck += P.Debit
            Next
            If OpeningCheck <> 0 Then Throw New InvalidDataException("The opening balances are out of balance by " & OpeningCheck.ToString(CultureInfo.InvariantCulture) & ".")

            For Each T In Items(Root, "Transactions")
                Dim Tx As New TxnData With {.Id = Need(T, "ID"), .Date = If(DateOf(T, "Date"), DateTime.MinValue), .Memo = If(Text(T, "Memo"), ""),
                                            .Type = ParseEnum(Of JournalType)(Need(T, "Type")), .YearEnd = Flag(T, "YearEnd"),
                                            .PaidOn = DateOf(T, "PaidOn"),
                                            .Layout = ParseEnum(Of Contracts.Sale.InvoiceLayoutType)(If(Text(T, "Layout"), "Service"))}
                If Tx.Date = DateTime.MinValue Then Throw New InvalidDataException("Transaction " & Tx.Id & " has no date.")
                Tx.Source = If(Text(T, "Source"), DefaultSource(Tx.Type))
                Tx.Uid = MakeUid("Transaction", Tx.Type.ToString & "/" & Tx.Id & "/" & Tx.Date.ToString("yyyy-MM-dd"))
                Dim TxnCategory As CatData = If(Text(T, "Cat") Is Nothing, Nothing, FindCategory(Text(T, "Cat")))
                Dim Check As Decimal = 0
                For Each L In Items(T, "Lines")
                    Dim Ln As New LineData With {.Account = FindAccount(Need(L, "Ac"), False)}
                    Dim Dr = Amount(L, "Dr"), Cr = Amount(L, "Cr")
                    If (Dr = 0) = (Cr = 0) Or Dr < 0 Or Cr < 0 Then Throw New InvalidDataException("Transaction " & Tx.Id & ": each line needs one positive Dr or Cr.")
                    Ln.IsCredit = Cr <> 0
                    Ln.Amount = If(Ln.IsCredit, Cr, Dr)
                    If Text(L, "Job") IsNot Nothing Then
                        Ln.Job = Jobs.FirstOrDefault(Function(X) X.Number = Text(L, "Job") And Not X.IsHeader)
                        If Ln.Job Is Nothing Then Throw New InvalidDataException("Transaction " & Tx.Id & ": job " & Text(L, "Job") & " is not a detail job.")
                    End If
                    Ln.Category = If(Text(L, "Cat") Is Nothing, TxnCategory, FindCategory(Text(L, "Cat")))
                    If Text(L, "Tax") IsNot Nothing Then Ln.Tax = FindTax(Text(L, "Tax"))
                    Tx.Lines.Add(Ln)
                    Check += If(Ln.IsCredit, -Ln.Amount, Ln.Amount)
                Next
                If Tx.Lines.Count < 2 Or Check <> 0 Then Throw New InvalidDataException("Transaction " & Tx.Id & " is out of balance by " & Check.ToString(CultureInfo.InvariantCulture) & ".")
                Txns.Add(Tx)
            Next
            ' In date order; a stable sort keeps the file's order within a day.
            Dim Ordered = Txns.OrderBy(Function(X) X.Date).ToList
            Txns.Clear() : Txns.AddRange(Ordered)
            For Each Tx In Txns
                For Each Ln In Tx.Lines
                    Postings.Add(New Posting With {.Date = Tx.Date, .Account = Ln.Account, .Debit = If(Ln.IsCredit, -Ln.Amount, Ln.Amount), .Category = Ln.Category, .Txn = Tx})
                Next
            Next
        End Sub

        ' ---- reading the JSON ----

        Private Shared Function Text(o As JToken, name As String) As String
            Dim T = o(name)
            If T Is Nothing OrElse T.Type = JTokenType.Null Then Return Nothing
            Return T.Value(Of String)()
        End Function

        Private Shared Function Need(o As JToken, name As String) As String
            Dim S = Text(o, name)
            If String.IsNullOrEmpty(S) Then Throw New InvalidDataException("A record has no " & name & ": " & o.ToString(Formatting.None))
            Return S
        End Function

        Private Shared Function Amount(o As JToken, name As String) As Decimal
            Dim T = o(name)
            If T Is Nothing OrElse T.Type = JTokenType.Null Then Return 0
            Return T.Value(Of Decimal)()
        End Function

        Private Shared Function Whole(o As JToken, name As String, defaultValue As Integer) As Integer
            Dim T = o(name)
            If T Is Nothing OrElse T.Type = JTokenType.Null Then Return defaultValue
            Return T.Value(Of Integer)()
        End Function

        Private Shared Function Flag(o As JToken, name As String) As Boolean
            Dim T = o(name)
            If T Is Nothing OrElse T.Type = JTokenType.Null Then Return False
            Return T.Value(Of Boolean)()
        End Function

        Private Shared Function DateOf(o As JToken, name As String) As DateTime?
            Dim S = Text(o, name)
            If S Is Nothing Then Return Nothing
            Return DateTime.ParseExact(S, "yyyy-MM-dd", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Items(o As JToken, name As String) As IEnumerable(Of JToken)
            Dim T = TryCast(o(name), JArray)
            If T Is Nothing Then Return New JToken() {}
            Return T
        End Function

        Private Shared Function ParseEnum(Of T As Structure)(value As String) As T
            Dim Result As T = Nothing
            If Not [Enum].TryParse(value, False, Result) OrElse IsNumeric(value) Then Throw New InvalidDataException("'" & value & "' is not a " & GetType(T).Name & ".")
            Return Result
        End Function

        Private Function MakeUid(kind As String, key As String) As Guid
            Using Md5Hash = MD5.Create
                Return New Guid(Md5Hash.ComputeHash(Text2Bytes(Id.ToString & "/" & kind & "/" & key)))
            End Using
        End Function

        Private Shared Function Text2Bytes(value As String) As Byte()
            Return System.Text.Encoding.UTF8.GetBytes(value)
        End Function

        Private Shared Function DefaultType(code As String, isHeader As Boolean) As AccountType
            Select Case Left(code, 1)
                Case "1" : Return If(isHeader, AccountType.Asset, AccountType.OtherCurrentAsset)
                Case "2" : Return If(isHeader, AccountType.Liability, AccountType.OtherCurrentLiability)
                Case "3" : Return AccountType.Equity
                Case "4" : Return AccountType.Income
                Case "5" : Return AccountType.CostOfSales
                Case "6" : Return AccountType.Expense
                Case "8" : Return AccountType.OtherIncome
                Case "9" : Return AccountType.OtherExpense
            End Select
            Throw New InvalidDataException("Account " & code & " needs a Type.")
        End Function

        Private Shared Function ClassOf(type As AccountType) As AccountClass
            Select Case type
                Case AccountType.Asset, AccountType.Bank, AccountType.AccountReceivable, AccountType.OtherCurrentAsset, AccountType.FixedAsset, AccountType.OtherAsset
                    Return AccountClass.Asset
                Case AccountType.Liability, AccountType.CreditCard, AccountType.AccountsPayable, AccountType.OtherCurrentLiability, AccountType.LongTermLiability, AccountType.OtherLiability
                    Return AccountClass.Liability
                Case AccountType.Equity : Return AccountClass.Equity
                Case AccountType.Income : Return AccountClass.Income
                Case AccountType.CostOfSales : Return AccountClass.CostOfSales
                Case AccountType.Expense : Return AccountClass.Expense
                Case AccountType.OtherIncome : Return AccountClass.OtherIncome
                Case Else : Return AccountClass.OtherExpense
            End Select
        End Function

        Private Shared Function DefaultSource(type As JournalType) As String
            Select Case type
                Case JournalType.General : Return "GeneralJournal"
                Case JournalType.Sale : Return "Invoice"
                Case JournalType.Purchase : Return "Bill"
                Case JournalType.CashPayment : Return "SpendMoney"
                Case JournalType.CashReceipt : Return "ReceiveMoney"
                Case Else : Return "InventoryAdjustment"
            End Select
        End Function

        Private Function FindAccount(code As String, headerAllowed As Boolean) As AcctData
            Dim Ac As AcctData = Nothing
            If Not AccountsByCode.TryGetValue(code, Ac) Then Throw New InvalidDataException("There is no account " & code & ".")
            If Ac.IsHeader And Not headerAllowed Then Throw New InvalidDataException("Header account " & code & " cannot take amounts.")
            Return Ac
        End Function

        Private Function FindTax(code As String) As TaxData
            Dim T = TaxCodes.FirstOrDefault(Function(X) X.Code = code)
            If T Is Nothing Then Throw New InvalidDataException("There is no tax code " & code & ".")
            Return T
        End Function

        Private Function FindCategory(code As String) As CatData
            Dim C = Categories.FirstOrDefault(Function(X) X.Code = code)
            If C Is Nothing Then Throw New InvalidDataException("There is no category " & code & ".")
            Return C
        End Function

        Friend Function Accepts(userName As String, password As String) As Boolean
            Dim Known As String = Nothing
            If userName Is Nothing OrElse Not Users.TryGetValue(userName, Known) Then Return False
            Return String.Equals(Known, If(password, ""), StringComparison.Ordinal)
        End Function

        ' ---- financial years and totals ----

        ''' <summary>The financial year a date falls in, named by the calendar year it ends in.</summary>
        Private Function FinancialYearOf(d As DateTime) As Integer
            If LastMonth < 12 AndAlso d.Month > LastMonth Then Return d.Year + 1
            Return d.Year
        End Function

        Private Function YearStart(financialYear As Integer) As DateTime
            If LastMonth = 12 Then Return New DateTime(financialYear, 1, 1)
            Return New DateTime(financialYear - 1, LastMonth + 1, 1)
        End Function

        Private Shared Function Counts(p As Posting, yearEndAdjust As Boolean, cashOnly As Boolean) As Boolean
            If p.Txn Is Nothing Then Return True
            If p.Txn.YearEnd And Not yearEndAdjust Then Return False
            If cashOnly Then Return p.Txn.Type = JournalType.CashPayment Or p.Txn.Type = JournalType.CashReceipt Or p.Txn.Type = JournalType.General
            Return True
        End Function

        ''' <summary>Income less expenses of the dates (a profit is positive).</summary>
        Private Function Profit(fromDate As DateTime, toDate As DateTime, yearEndAdjust As Boolean) As Decimal
            Return -Postings.Where(Function(P) P.Account.IsProfitAndLoss AndAlso P.Date.Date >= fromDate.Date AndAlso P.Date.Date <= toDate.Date AndAlso Counts(P, yearEndAdjust, False)).Sum(Function(P) P.Debit)
        End Function

        Private Function Activity(ac As AcctData, fromDate As DateTime, toDate As DateTime, yearEndAdjust As Boolean, cashOnly As Boolean) As Decimal
            Return Postings.Where(Function(P) P.Account Is ac AndAlso P.Date.Date >= fromDate.Date AndAlso P.Date.Date <= toDate.Date AndAlso Counts(P, yearEndAdjust, cashOnly)).Sum(Function(P) P.Natural)
        End Function

        ''' <summary>
        ''' The balance of a balance sheet account at the end of a day. The earnings accounts hold
        ''' what the profit and loss accounts made: current earnings the profit of the financial
        ''' year so far, retained earnings that of the years before.
        ''' </summary>
        Private Function BalanceAt(ac As AcctData, asOf As DateTime, yearEndAdjust As Boolean) As Decimal
            Dim Total = Activity(ac, DateTime.MinValue, asOf, yearEndAdjust, False)
            Dim Start = YearStart(FinancialYearOf(asOf))
            If ac Is RetainedEarnings Then Total += Profit(DateTime.MinValue, Start.AddDays(-1), yearEndAdjust)
            If ac Is CurrentEarnings Then Total += Profit(Start, asOf, yearEndAdjust)
            Return Total
        End Function

        ' ---- what the API hands back ----

        Friend Function Describe(baseUrl As String, withSubscription As Boolean) As CompanyFile
            Return New CompanyFile With {.Id = Id, .Name = Name, .ProductVersion = ProductVersion, .Uri = New Uri(baseUrl & "/" & Id.ToString),
                                         .ProductLevel = New ProductLevel With {.Name = LevelName}, .UIAccessFlags = AccessFlags,
                                         .Subscription = If(withSubscription And Product IsNot Nothing, New Subscription With {.Product = Product}, Nothing)}
        End Function

        Friend Function CompanyDetails() As Company
            Return New Company With {.CompanyName = Details.CompanyName, .Address = Details.Address, .PhoneNumber = Details.PhoneNumber,
                                     .FaxNumber = Details.FaxNumber, .EmailAddress = Details.EmailAddress, .SerialNumber = Details.SerialNumber}
        End Function

        Friend Function AccountingPropertiesList() As List(Of AccountingProperties)
            Return New List(Of AccountingProperties) From {New AccountingProperties With {.CurrentFinancialYear = CurrentYear, .LastMonthFinancialYear = LastMonth}}
        End Function

        ''' <summary>
        ''' The chart with current balances: balance sheet accounts with every transaction, profit and
        ''' loss accounts with those of the current financial year; a header sums its accounts.
        ''' </summary>
        Friend Function AccountList() As List(Of Account)
            Dim Start = YearStart(CurrentYear)
            Dim Balances As New Dictionary(Of AcctData, Decimal)
            For Each Ac In Accounts.Where(Function(A) Not A.IsHeader)
                If Ac.IsProfitAndLoss Then
                    Balances(Ac) = Activity(Ac, Start, DateTime.MaxValue, True, False)
                Else
                    Balances(Ac) = Activity(Ac, DateTime.MinValue, DateTime.MaxValue, True, False)
                    If Ac Is RetainedEarnings Then Balances(Ac) += Profit(DateTime.MinValue, Start.AddDays(-1), True)
                    If Ac Is CurrentEarnings Then Balances(Ac) += Profit(Start, DateTime.MaxValue, True)
                End If
            Next
            Return Accounts.Select(Function(Ac) New Account With {
                .UID = Ac.Uid, .DisplayID = Ac.Code, .Name = Ac.Name, .Description = Ac.Description, .Type = Ac.Type, .IsHeader = Ac.IsHeader,
                .Level = Ac.Level, .ParentAccount = If(Ac.Parent Is Nothing, Nothing, Ac.Parent.Link),
                .TaxCode = If(Ac.Tax Is Nothing, Nothing, New TaxCodeLink With {.UID = Ac.Tax.Uid, .Code = Ac.Tax.Code}),
                .CurrentBalance = SumBalance(Ac, Balances)}).ToList
        End Function

        Private Shared Function SumBalance(ac As AcctData, balances As Dictionary(Of AcctData, Decimal)) As Decimal
            If Not ac.IsHeader Then Return balances(ac)
            Return ac.Children.Sum(Function(C) SumBalance(C, balances))
        End Function

        Friend Function TaxCodeList() As List(Of TaxCode)
            Return TaxCodes.Select(Function(T) New TaxCode With {.UID = T.Uid, .Code = T.Code, .Description = T.Description, .Type = T.Type, .Rate = T.Rate,
                .TaxCollectedAccount = If(T.Collected Is Nothing, Nothing, T.Collected.Link), .TaxPaidAccount = If(T.Paid Is Nothing, Nothing, T.Paid.Link)}).ToList
        End Function

        Friend Function LinkedAccountList() As List(Of LinkedAccount)
            Return Linked.Select(Function(P) New LinkedAccount With {.Description = P.Key, .Account = P.Value.Link}).ToList
        End Function

        Friend Function JobList() As List(Of Job)
            Return Jobs.Select(Function(J) New Job With {.UID = J.Uid, .Number = J.Number, .Name = J.Name, .Description = J.Description,
                .IsHeader = J.IsHeader, .ParentJob = If(J.Parent Is Nothing, Nothing, J.Parent.Link), .StartDate = J.StartDate,
                .FinishDate = J.FinishDate, .Manager = J.Manager, .IsActive = J.IsActive}).ToList
        End Function

        Friend Function CategoryList() As List(Of Category)
            Return Categories.Select(Function(C) New Category With {.UID = C.Uid, .DisplayID = C.Code, .Name = C.Name, .Description = C.Description, .IsActive = C.IsActive}).ToList
        End Function

        Friend Function JournalTransactionList() As List(Of JournalTransaction)
            Return Txns.Select(Function(T) New JournalTransaction With {
                .UID = T.Uid, .DisplayID = T.Id, .DateOccurred = T.Date, .JournalType = T.Type, .Description = T.Memo,
                .SourceTransaction = New SourceTransaction With {.UID = T.Uid, .TransactionType = T.Source},
                .Lines = T.Lines.Select(Function(L) New JournalTransactionLine With {.Account = L.Account.Link, .Amount = L.Amount, .IsCredit = L.IsCredit,
                                                                                    .Job = If(L.Job Is Nothing, Nothing, L.Job.Link)}).ToList}).ToList
        End Function

        ''' <summary>The activity, in each account's own sign, of every category, account and month.</summary>
        Friend Function CategoryRegisterList() As List(Of CategoryRegister)
            Return Postings.Where(Function(P) P.Category IsNot Nothing).
                GroupBy(Function(P) New With {Key P.Category, Key P.Account, Key P.Date.Year, Key P.Date.Month}).
                OrderBy(Function(G) G.Key.Category.Code, StringComparer.Ordinal).ThenBy(Function(G) G.Key.Account.Code, StringComparer.Ordinal).
                ThenBy(Function(G) G.Key.Year).ThenBy(Function(G) G.Key.Month).
                Select(Function(G) New CategoryRegister With {
                    .Category = New CategoryLink With {.UID = G.Key.Category.Uid, .DisplayID = G.Key.Category.Code, .Name = G.Key.Category.Name},
                    .Account = G.Key.Account.Link, .Year = G.Key.Year, .Month = G.Key.Month, .Activity = G.Sum(Function(P) P.Natural)}).ToList
        End Function

        ''' <summary>
        ''' Each profit and loss account's total over the dates. A cash basis counts only the cash
        ''' payments, cash receipts and general journals.
        ''' </summary>
        Friend Function ProfitAndLoss(startDate As DateTime, endDate As DateTime, basis As String, yearEndAdjust As Boolean) As ProfitAndLossSummary.ProfitAndLossSummary
            Dim CashOnly As Boolean = String.Equals(basis, "Cash", StringComparison.OrdinalIgnoreCase)
            Return New ProfitAndLossSummary.ProfitAndLossSummary With {
                .StartDate = startDate, .EndDate = endDate, .ReportingBasis = If(CashOnly, "Cash", "Accrual"), .YearEndAdjust = yearEndAdjust,
                .AccountsBreakdown = Accounts.Where(Function(A) Not A.IsHeader And A.IsProfitAndLoss).
                    Select(Function(A) New AccountBreakdown With {.Account = A.Link, .AccountTotal = Activity(A, startDate, endDate, yearEndAdjust, CashOnly)}).ToList}
        End Function

        ''' <summary>Each balance sheet account's balance at the end of the day, earnings folded in.</summary>
        Friend Function BalanceSheet(asOf As DateTime, yearEndAdjust As Boolean) As BalanceSheetSummary.BalanceSheetSummary
            Return New BalanceSheetSummary.BalanceSheetSummary With {
                .AsOfDate = asOf.Date, .YearEndAdjust = yearEndAdjust,
                .AccountsBreakdown = Accounts.Where(Function(A) Not A.IsHeader And Not A.IsProfitAndLoss).
                    Select(Function(A) New AccountBreakdown With {.Account = A.Link, .AccountTotal = BalanceAt(A, asOf, yearEndAdjust)}).ToList}
        End Function

        ' ---- the banking, sale and purchase views of the journal ----

        Private Function IsMoneyAccount(ac As AcctData) As Boolean
            Return ac.Type = AccountType.Bank Or ac.Type = AccountType.CreditCard
        End Function

        Private Function IsTaxAccount(ac As AcctData) As Boolean
            Return TaxCodes.Any(Function(T) T.Collected Is ac Or T.Paid Is ac)
        End Function

        Private Function BankingLines(t As TxnData, spending As Boolean) As List(Of Contracts.Version2.Banking.BankingTxnLine)
            Return t.Lines.Where(Function(L) Not IsMoneyAccount(L.Account) And Not IsTaxAccount(L.Account)).
                Select(Function(L) New Contracts.Version2.Banking.BankingTxnLine With {
                    .Account = L.Account.Link, .TaxCode = If(L.Tax Is Nothing, Nothing, New TaxCodeLink With {.UID = L.Tax.Uid, .Code = L.Tax.Code}),
                    .Amount = If(L.IsCredit = spending, -L.Amount, L.Amount)}).ToList
        End Function

        Friend Function SpendMoneyList() As List(Of Contracts.Version2.Banking.SpendMoneyTxn)
            Return Txns.Where(Function(T) T.Type = JournalType.CashPayment And T.Source = "SpendMoney").
                Select(Function(T) New Contracts.Version2.Banking.SpendMoneyTxn With {.UID = T.Uid, .PaymentNumber = T.Id, .Date = T.Date, .Memo = T.Memo,
                                                                                    .IsTaxInclusive = False, .Lines = BankingLines(T, True)}).ToList
        End Function

        Friend Function ReceiveMoneyList() As List(Of Contracts.Version2.Banking.ReceiveMoneyTxn)
            Return Txns.Where(Function(T) T.Type = JournalType.CashReceipt And T.Source = "ReceiveMoney").
                Select(Function(T) New Contracts.Version2.Banking.ReceiveMoneyTxn With {.UID = T.Uid, .ReceiptNumber = T.Id, .Date = T.Date, .Memo = T.Memo,
                                                                                      .IsTaxInclusive = False, .Lines = BankingLines(T, False)}).ToList
        End Function

        Friend Function InvoiceList() As List(Of Contracts.Version2.Sale.Invoice)
            Return Txns.Where(Function(T) T.Type = JournalType.Sale).
                Select(Function(T) New Contracts.Version2.Sale.Invoice With {.UID = T.Uid, .Number = T.Id, .Date = T.Date,
                    .InvoiceType = T.Layout,
                    .Status = If(T.PaidOn.HasValue, Contracts.Sale.InvoiceStatus.Closed, Contracts.Sale.InvoiceStatus.Open),
                    .BalanceDueAmount = If(T.PaidOn.HasValue, 0D, T.Lines.Where(Function(L) L.Account.Type = AccountType.AccountReceivable).Sum(Function(L) If(L.IsCredit, -L.Amount, L.Amount))),
                    .LastPaymentDate = T.PaidOn}).ToList
        End Function

        Friend Function CustomerPaymentList() As List(Of Contracts.Version2.Sale.CustomerPayment)
            Return Txns.Where(Function(T) T.Type = JournalType.CashReceipt And T.Source = "CustomerPayment").
                Select(Function(T)
                           Dim Bank = T.Lines.First(Function(L) IsMoneyAccount(L.Account) And Not L.IsCredit)
                           Return New Contracts.Version2.Sale.CustomerPayment With {.UID = T.Uid, .ReceiptNumber = T.Id, .Date = T.Date, .Memo = T.Memo,
                                                                                  .Account = Bank.Account.Link, .AmountReceived = Bank.Amount}
                       End Function).ToList
        End Function

        Friend Function SupplierPaymentList() As List(Of Contracts.Version2.Purchase.SupplierPayment)
            Return Txns.Where(Function(T) T.Type = JournalType.CashPayment And T.Source = "SupplierPayment").
                Select(Function(T)
                           Dim Bank = T.Lines.First(Function(L) IsMoneyAccount(L.Account) And L.IsCredit)
                           Return New Contracts.Version2.Purchase.SupplierPayment With {.UID = T.Uid, .PaymentNumber = T.Id, .Date = T.Date, .Memo = T.Memo,
                               .Account = Bank.Account.Link, .AmountPaid = Bank.Amount,
                               .Lines = T.Lines.Where(Function(L) L.Account.Type = AccountType.AccountsPayable And Not L.IsCredit).
                                   Select(Function(L) New Contracts.Version2.Purchase.SupplierPaymentLine With {.AmountApplied = L.Amount}).ToList}
                       End Function).ToList
        End Function

    End Class

End Namespace
