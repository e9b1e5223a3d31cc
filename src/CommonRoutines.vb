' Reads accounts, categories, report totals and dated transactions from an AccountRight company
' file through the SDK services. The results go into shared, 1-based parallel arrays that grow in
' fixed steps. Lists are fetched in one of two ways: $top/$skip requests of 100 until a page comes
' back empty, or by following NextPageLink from the first page. ReadAccountsByID has to run first,
' because the report readers look up codes in AcCode up to TotAcSub and ReadProfitAndLoss sizes
' its arrays from MaxAcSub. The shared Progress, ReadingDBase, EscapeKeyPressed, Okay and ExitOkay
' carry the UI and outcome between the routines. Two helpers find the data start row on the
' worksheet XLWS and write its period heading.
Imports MYOB.AccountRight.SDK.Services
Imports Microsoft.Win32
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services.Banking
Imports MYOB.AccountRight.SDK.Services.GeneralLedger
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Services.Contact
Imports MYOB.AccountRight.SDK.Services.Report
Imports MYOB.AccountRight.SDK.Services.Inventory
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services.Company
Imports MYOB.AccountRight.SDK.Contracts.Version2.Banking
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Contracts.Version2.Report

Module CommonRoutines

    Private CardRecordset As ADODB.Recordset
    Private FoundSale As Boolean
    Private Done1, Done2, Done3 As Short
    ''' <summary>
    ''' Hold the last-payment date and the paid date that ReadSaleType compares. As module fields
    ''' they keep their last values between calls.
    ''' </summary>
    Private sLastPaid, sDatePaid As String

    ''' <summary>
    ''' Buffers every account, then copies each one into Ac and passes it to Dt_UpdateAccounts along
    ''' with the TotAcSub and MaxAcSub counters. AccountsLoadedByID is set only when the run is not
    ''' cancelled.
    ''' </summary>
    Public Sub ReadAccountsByID(ByRef AcCode() As String, ByRef AcName() As String, ByRef AcType() As String, ByRef AcSubType() As String, ByRef AcLevel() As Short, ByRef TotAcSub As Short, ByRef MaxAcSub As Short)
        EscapeKeyPressed = False

        RecCount = 0
        TotAcSub = 0 : MaxAcSub = 0
        ' With MaxAcSub at 0, each array shrinks to the single slot 0, which discards anything
        ' left from an earlier read.
        ReDim AcUID(MaxAcSub), AcGUID(MaxAcSub), AcCode(MaxAcSub), AcName(MaxAcSub), AcDescr(MaxAcSub), AcType(MaxAcSub)
        ReDim AcLevel(MaxAcSub), AcClassType(MaxAcSub), AcParentCode(MaxAcSub), AcGSTCode(MaxAcSub)
        ReDim AcOpBal(MaxAcSub)

        Dim AcCollection As PagedCollection(Of Account) = Nothing
        Dim AcService As New AccountService(APIConfig, Nothing, APITokens)
        Dim xList As New Collection
        Dim xData As New Account

        ' The skip starts at -100 so the first request asks for skip 0. Later requests ask for
        ' 100, 200 and so on.
        PageTopV = 100 : PageSkipV = -100
        Do
            Try
                PageSkipV += 100
                sX = "?$orderby=DisplayID&$top=" & PageTopV & "&$skip=" & PageSkipV
                AcCollection = AcService.GetRange(APIDataFile, sX, APICredentials)
                ' An empty page ends the read. A file with exactly 200 accounts therefore takes a
                ' third request, which returns nothing.
                If AcCollection.Items.Count = 0 Then Exit Do
                For Each xData In AcCollection.Items
                    xList.Add(xData)
                Next

            Catch ex As Exception
                sX = "Error when reading Accounts - " & vbCrLf
                sX = sX & SelreliaExceptionInterpreter.InterpretMYOBException(ex)

                ' A non-zero TimeOutError lets the user choose to retry. Any other error, or
                ' answering No, closes the wait form and leaves with Okay False.
                If TimeOutError <> 0 Then
                    sX = sX & "  Do you wish to continue? "
                    iMsgR = MsgBox(sX, vbYesNo, "An Error has occured")
                    If iMsgR = vbNo Then EscapeKeyPressed = True
                Else
                    MessageBox.Show(sX, "An Error has occured ")
                    EscapeKeyPressed = True

                End If
                If EscapeKeyPressed Then
                    ReadingDBase.Close()
                    Okay = False
                    Exit Sub
                End If

                ' A retry restarts from skip 0 and clears the buffer, so no account is added
                ' twice.
                PageTopV = 100 : PageSkipV = -100
                TimeOutError = 0
                xList.Clear()
            End Try

        Loop

        For Each xData In xList
            ' The first buffered account closes the wait form and sizes the progress bar. A
            ' maximum of Count + 1 keeps Value inside the bar's range.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = xList.Count + 1
                Progress.Show() : Progress.Text = "Reading Accounts ..."
                ProgressShowing = True
                EventInterval = Int(AcCollection.Count / EventItems)
                ' EventInterval is kept at 1 or more.
                If EventInterval < 1 Then EventInterval = 1
            End If

            Ac.UID = xData.UID.ToString
            XCrtAcGuid = xData.UID
            Ac.Code = xData.DisplayID
            Ac.Name = xData.Name
            Ac.Descr = xData.Description
            Ac.ClassType = xData.Type.ToString

            ' "H" marks a header account and "D" marks a detail account.
            Ac.Type = "H"
            If Not xData.IsHeader Then Ac.Type = "D"
            Ac.Level = xData.Level
            Ac.ParentID = 0
            ' A top-level account has no ParentAccount. The exception from reading it becomes an
            ' empty parent code, and a missing TaxCode is handled the same way below.
            Try
                Ac.ParentCode = xData.ParentAccount.DisplayID
            Catch ex As Exception
                Ac.ParentCode = ""
            End Try
            Try
                Ac.GSTCode = xData.TaxCode.Code
            Catch ex As Exception
                Ac.GSTCode = ""
            End Try
            AcExchID = 0
            XBalance = xData.CurrentBalance
            Okay = True
            ' The first character of the code is compared as a string with the optional bounds
            ' LowestAcLD and sLastDigit. For example, "5-1200" gives "5", which is skipped when
            ' sLastDigit is "4".
            sX = Left(Ac.Code, 1)

            ' Filtered accounts skip the RecCount increment, so the progress bar does not advance
            ' for them.
            If LowestAcLD <> "" And sX < LowestAcLD Then Continue For
            If sLastDigit <> "" And sX > sLastDigit Then Continue For

            ' Okay was just set True, so only accounts with a Level above 0 are passed on.
            If Ac.Level > 0 And Okay Then
                Dt_UpdateAccounts(TotAcSub, MaxAcSub)
                ' BSAcsLoaded marks that a code starting "1" to "3" was loaded. That is the range
                ' ReadBalanceSheet reads.
                If sX < "4" Then BSAcsLoaded = True
            End If

            RecCount += 1
            Progress.PBar.Value = RecCount
            Application.DoEvents()
            ' DoEvents lets the form's key handler set EscapeKeyPressed, which stops the copy at
            ' the current account.
            If EscapeKeyPressed Then Exit For

        Next
        If ProgressShowing Then
            Progress.Hide() : Progress.Close()
            ProgressShowing = False
        End If

        If EscapeKeyPressed Then Exit Sub

        AccountsLoadedByID = True

    End Sub

    ''' <summary>
    ''' Reads every category ordered by DisplayID into the Catgy arrays from index 1. Any read error
    ''' drops the whole list and sets Okay False.
    ''' </summary>
    Public Sub ReadCategoriesByID(ByRef TotCatgySub As Short, ByRef MaxCatgySub As Short)
        TotCatgySub = 0
        MaxCatgySub = 0
        ReDim CatgyGUID(MaxCatgySub), CatgyUID(MaxCatgySub), CatgyCode(MaxCatgySub), CatgyName(MaxCatgySub), CatgyDescr(MaxCatgySub), CatgyIsInactive(MaxCatgySub)

        Dim CatgyCollection As PagedCollection(Of Category) = Nothing
        Dim CatgyService As New CategoryService(APIConfig, Nothing, APITokens)
        Dim xList As New Collection
        Dim xData As New Category

        Try
            sX = "?$orderby=DisplayID"
            CatgyCollection = CatgyService.GetRange(APIDataFile, sX, APICredentials)
            For Each xData In CatgyCollection.Items
                xList.Add(xData)
            Next
            ' A NextPageLink of Nothing marks the last page. The link's query is sent as the next
            ' request.
            Do Until CatgyCollection.NextPageLink Is Nothing
                CatgyCollection = CatgyService.GetRange(APIDataFile, CatgyCollection.NextPageLink.Query, APICredentials)
                For Each xData In CatgyCollection.Items
                    xList.Add(xData)
                Next
            Loop
        Catch ex As Exception
            sX = "No Jobs found"
            iMsgR = MsgBox(sX, vbOKOnly)
            Okay = False
            Exit Sub
        End Try

        ' Ascending order comes from the $orderby on DisplayID in the requests above.
        For Each xData In xList
            '*** Entries must be added in Ascending Code sequence ... ***

            TotCatgySub += 1
            ' The arrays grow 100 at a time. The 1st category lifts MaxCatgySub to 100 and the
            ' 101st lifts it to 200.
            If TotCatgySub > MaxCatgySub Then
                MaxCatgySub += 100
                ReDim Preserve CatgyGUID(MaxCatgySub)
                ReDim Preserve CatgyUID(MaxCatgySub), CatgyCode(MaxCatgySub), CatgyName(MaxCatgySub), CatgyDescr(MaxCatgySub), CatgyIsInactive(MaxCatgySub)
            End If
            CatgyGUID(TotCatgySub) = xData.UID
            CatgyUID(TotCatgySub) = xData.UID.ToString
            CatgyCode(TotCatgySub) = xData.DisplayID
            CatgyName(TotCatgySub) = xData.Name
            CatgyDescr(TotCatgySub) = xData.Description
            ' Only inactive categories get "Y". Active ones keep the array's default of Nothing.
            If Not xData.IsActive Then CatgyIsInactive(TotCatgySub) = "Y"

        Next

    End Sub
    ''' <summary>
    ''' For each of the three values a new item list entry is added only when no entry of type "I"
    ''' has the same list number and text, so the same text in two lists is stored once for each
    ''' list. Empty values are skipped.
    ''' </summary>
    Public Sub UpdateItemCustomlists(ByRef sX1 As String, ByVal sX2 As String, ByVal sX3 As String, ByVal sXA1 As String, ByVal sXA2 As String, ByVal sXA3 As String)

        sX = ""

        For I = 1 To 3
            If I = 1 Then sX = sX1
            If I = 2 Then sX = sX2
            If I = 3 Then sX = sX3
            If sX <> "" Then
                N = 0
                For J = 1 To TotListSub
                    If CustomListType(J) = "I" And CustomListNbr(J) = I And CustomListText(J) = sX Then N = J : Exit For
                Next

                If N = 0 Then
                    TotListSub += 1
                    CustList.ID = TotListSub : CustList.Text = sX : CustList.Nbr = I
                    ' Besides the entry's name, the matching ItemCustomListNName global is
                    ' overwritten each time an entry is added.
                    If I = 1 Then CustList.Name = sXA1 : ItemCustomList1Name = sXA1
                    If I = 2 Then CustList.Name = sXA2 : ItemCustomList2Name = sXA2
                    If I = 3 Then CustList.Name = sXA3 : ItemCustomList3Name = sXA3
                    CustList.Type = "Item"
                    ' The custom list arrays grow 50 slots at a time.
                    If TotListSub > MaxListSub Then
                        MaxListSub += 50
                        ReDim Preserve CustomListID(MaxListSub), CustomListText(MaxListSub), CustomListNbr(MaxListSub), CustomListName(MaxListSub), CustomListType(MaxListSub)
                    End If
                    CustomListID(TotListSub) = CustList.ID
                    CustomListText(TotListSub) = CustList.Text
                    CustomListNbr(TotListSub) = CustList.Nbr
                    CustomListName(TotListSub) = CustList.Name
                    CustomListType(TotListSub) = "I"
                    ' CustomListsItem counts the item entries added across calls.
                    CustomListsItem += 1
                End If
            End If
        Next

    End Sub
    Public Sub FindItemCustomListID(ByRef I As Short, ByRef sX As String, ByRef XLong As Integer)
        XLong = 0
        For N = 1 To MaxListSub
            If CustomListType(N) = "I" And CustomListNbr(N) = I Then
                If CustomListText(N) = sX Then
                    XLong = CustomListID(N)
                End If
            End If
        Next

    End Sub
    Public Sub FindArrayPosition(ByRef AcSub As Short, ByRef AryAcSub() As Integer, ByRef ArySub As Integer, ByRef TotArySub As Integer)
        ' ********************************************************************************************************
        ' * This Sub will find the Array position within the AryAcSub array.                                     *
        ' * If the requested AcSub position is not found in the array a new element is added at the end.        *
        ' ********************************************************************************************************
        ArySub = 0
        ' The search is linear over the slots 1 to TotArySub in use, and the first match wins.
        For I = 1 To TotArySub
            If AryAcSub(I) = AcSub Then ArySub = I : Exit For
        Next
        ' A new AcSub is appended without resizing, so AryAcSub must already have room for index
        ' TotArySub + 1. For example, with TotArySub at 3 and no match, the code goes into slot 4
        ' and TotArySub becomes 4.
        If ArySub = 0 Then
            TotArySub += 1
            ArySub = TotArySub
            AryAcSub(ArySub) = AcSub
        End If

    End Sub
    ''' <summary>
    ''' Returns in JobSub the index of the first JobCode equal to sCrtJobCode, or 0 when none
    ''' matches. ValidJob is cleared first and set True only on a match.
    ''' </summary>
    Public Sub GetJobSubFromCode(ByRef sCrtJobCode As String, ByRef JobSub As Integer)

        ValidJob = 0 : JobSub = 0
        For I = 1 To TotJobSub
            If JobCode(I) = sCrtJobCode Then
                JobSub = I
                ValidJob = True
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fetches the invoice whose UID is XSourceUID. It then keeps only invoices that are Closed,
    ''' have no balance due, and were last paid on or before sXDatePaid. Any read error sets Okay
    ''' False and nothing is examined.
    ''' </summary>
    Private Sub ReadSaleType(ByRef XSourceUID As String)

        Dim xCollection As PagedCollection(Of Contracts.Version2.Sale.Invoice) = Nothing
        Dim xService As New InvoiceService(APIConfig, Nothing, APITokens)
        Dim xList As New Collection
        Dim xData As New Contracts.Version2.Sale.Invoice


        Try
            sX = "?$filter=UID eq guid'" & XSourceUID & "'"
            xCollection = xService.GetRange(APIDataFile, sX, APICredentials)
            For Each xData In xCollection.Items
                xList.Add(xData)
            Next
            Do Until xCollection.NextPageLink Is Nothing
                xCollection = xService.GetRange(APIDataFile, xCollection.NextPageLink.Query, APICredentials)
                For Each xData In xCollection.Items
                    xList.Add(xData)
                Next
            Loop
        Catch ex As Exception
            sX = "No transactions found"
            Okay = False
            Exit Sub
        End Try

        For Each xData In xList
            If xData.Status.ToString <> "Closed" Then Continue For
            If xData.BalanceDueAmount <> 0 Then Continue For

            ' Both dates are cut to their first 10 characters where needed and passed through
            ' FlipDateNZ. The string comparison therefore runs on values of the same form.
            sLastPaid = Left(xData.LastPaymentDate, 10) : FlipDateNZ(sLastPaid)
            sDatePaid = sXDatePaid : FlipDateNZ(sDatePaid)
            If sDatePaid < sLastPaid Then Continue For

            If xData.InvoiceType.ToString = "Service" Then

            End If

            If xData.InvoiceType.ToString = "Item" Then

            End If

        Next

    End Sub
    ''' <summary>
    ''' Reads one Balance Sheet report as of sBalanceDate, with year-end adjustments.
    ''' ReadingLastYear decides which year column gets each AccountTotal. On a read error the
    ''' message is shown, ExitOkay is False and nothing is stored.
    ''' </summary>
    Public Sub ReadBalanceSheet()

        Dim SaveRecordsOK As Boolean = False
        Dim xCollection As PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Report.BalanceSheetSummary.BalanceSheetSummary) = Nothing
        Dim xService As New BalanceSheetSummaryService(APIConfig, Nothing, APITokens)
        Dim xData As New MYOB.AccountRight.SDK.Contracts.Version2.Report.BalanceSheetSummary.BalanceSheetSummary

        RecCount = 0
        ReadingDBase.Msg.Text = "Requesting Balance Sheet ..."
        ReadingDBase.Show()

        Try
            ' A single report is requested, not a paged list, so one Get returns every account
            ' line.
            sX = "?AsOfDate=" & sBalanceDate & "&YearEndAdjust=true"
            xData = xService.Get(APIDataFile, sX, APICredentials)
        Catch ex As Exception
            ReadingDBase.Close()
            sX = "Unable to read the Balance Sheet for: " & sBalanceDate & vbCrLf
            sX = sX & SelreliaExceptionInterpreter.InterpretMYOBException(ex) & vbCrLf
            N = MsgBox(sX, vbOKOnly, "Error reading Balance Sheet")
            ExitOkay = False
            Exit Sub
        End Try
        ' sXDate keeps the first 10 characters of the report's as-of date for later use.
        sXDate = Left(xData.AsOfDate, 10)

        For Each item In xData.AccountsBreakdown

            ' The first line closes the wait form and sets up the progress bar. The bar runs from
            ' 1 so the first increment lands on its minimum.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 1
                Progress.PBar.Maximum = xData.AccountsBreakdown.Count
                Progress.Text = "Reading Balance Sheet ..." : Progress.Show()
                ProgressShowing = True
            End If

            If item.Account.DisplayID IsNot Nothing Then
                sCrtAcCode = item.Account.DisplayID
                sCrtLD = Left(sCrtAcCode, 1)
                ' Reading stops at the first account whose code starts above "3". Every line after
                ' it is left unread.
                If sCrtLD > "3" Then Exit For

                ' BinarySearch looks up the code among the first TotAcSub entries of AcCode. A
                ' result of 0 means the account was not loaded, and its total is dropped. The
                ' BalSheet arrays are not resized here, so they must already span every AcSub it
                ' returns.
                AcSub = BinarySearch(AcCode, sCrtAcCode, TotAcSub)
                If AcSub > 0 Then
                    BalSheetAcCode(AcSub) = sCrtAcCode
                    If Not ReadingLastYear Then
                        BalSheetBalanceThisYear(AcSub) = item.AccountTotal
                    Else
                        BalSheetBalanceLastYear(AcSub) = item.AccountTotal
                    End If
                End If

            End If

            RecCount += 1
            Progress.PBar.Value = RecCount
            Application.DoEvents()
            If EscapeKeyPressed Then Exit For

        Next

        If ProgressShowing Then
            Progress.Hide() : Progress.Close()
            ProgressShowing = False
        End If
        If EscapeKeyPressed Then Exit Sub

    End Sub

    ''' <summary>
    ''' Fills this year's or last year's P&amp;L column from one summary report over sODBCFromDate
    ''' to sODBCToDate on sReportingBasis. Only accounts whose codes start above "3" are kept, and
    ''' no early exit is taken.
    ''' </summary>
    Public Sub ReadProfitAndLoss()

        ' The arrays are reset only on the this-year pass. Running this year first and last year
        ' second therefore keeps both columns. Running them the other way round wipes last year.
        If Not ReadingLastYear Then
            ReDim ProfitLossAcCode(MaxAcSub), ProfitLossThisYear(MaxAcSub), ProfitLossLastYear(MaxAcSub), ProfitLossCurrency(MaxAcSub)
        End If
        Dim SaveRecordsOK As Boolean = False
        Dim xCollection As PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Report.ProfitAndLossSummary.ProfitAndLossSummary) = Nothing
        Dim xService As New ProfitAndLossSummaryService(APIConfig, Nothing, APITokens)
        Dim xData As New MYOB.AccountRight.SDK.Contracts.Version2.Report.ProfitAndLossSummary.ProfitAndLossSummary

        RecCount = 0
        ReadingDBase.Msg.Text = "Requesting Profit & Loss ..."
        ReadingDBase.Show()

        Try
            sX = "?StartDate=" & sODBCFromDate & "&EndDate=" & sODBCToDate & "&ReportingBasis=" & sReportingBasis & "&YearEndAdjust=true"
            xData = xService.Get(APIDataFile, sX, APICredentials)
        Catch ex As Exception
            ReadingDBase.Close()
            sX = "Error while reading Profit & Loss : " & vbCrLf
            sX = sX & SelreliaExceptionInterpreter.InterpretMYOBException(ex) & vbCrLf
            N = MsgBox(sX, vbOKOnly, "Error reading Profit & Loss")
            ExitOkay = False
            Exit Sub
        End Try

        For Each item In xData.AccountsBreakdown

            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 1
                Progress.PBar.Maximum = xData.AccountsBreakdown.Count
                Progress.Text = "Reading Profit & Loss  ..." : Progress.Show()
                ProgressShowing = True
            End If

            If item.Account.DisplayID IsNot Nothing Then
                sCrtAcCode = item.Account.DisplayID
                sCrtLD = Left(sCrtAcCode, 1)
                ' Accounts starting "1" to "3" are passed over here but do not stop the loop,
                ' because their position in the breakdown is not relied on.
                If sCrtLD > "3" Then
                    AcSub = BinarySearch(AcCode, sCrtAcCode, TotAcSub)
                    If AcSub > 0 Then
                        ProfitLossAcCode(AcSub) = sCrtAcCode
                        If Not ReadingLastYear Then
                            ProfitLossThisYear(AcSub) = item.AccountTotal
                        Else
                            ProfitLossLastYear(AcSub) = item.AccountTotal
                        End If
                    End If
                End If
            End If

            RecCount += 1
            Progress.PBar.Value = RecCount
            Application.DoEvents()
            If EscapeKeyPressed Then Exit For

        Next

        If ProgressShowing Then
            Progress.Hide() : Progress.Close()
            ProgressShowing = False
        End If
        If EscapeKeyPressed Then Exit Sub

    End Sub
    ''' <summary>
    ''' Appends one AryPay entry per non-zero spend money line dated in the period, holding the
    ''' tax-exclusive amount. TotPaySub is not reset, so these entries add to any already there,
    ''' including those from ReadSupplierPayments.
    ''' </summary>
    Public Sub ReadSpendMoney()

        Dim xCollection As PagedCollection(Of SpendMoneyTxn) = Nothing
        Dim xService As New SpendMoneyTxnService(APIConfig, Nothing, APITokens)
        Dim xList As New Collection
        Dim xData As New SpendMoneyTxn

        Try
            ' Using "ge" on the start and "lt" on the day after the end keeps every time on the
            ' last day inside the range.
            sX = "?$filter=Date ge datetime'" & sODBCFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            xCollection = xService.GetRange(APIDataFile, sX, APICredentials)
            For Each xData In xCollection.Items
                xList.Add(xData)
            Next
            Do Until xCollection.NextPageLink Is Nothing
                xCollection = xService.GetRange(APIDataFile, xCollection.NextPageLink.Query, APICredentials)
                For Each xData In xCollection.Items
                    xList.Add(xData)
                Next
            Loop
            Progress.Text = "Reading Spend Money"
        Catch ex As Exception
            sX = "No Spend Money Entries found"
            Okay = False
            Exit Sub
        End Try
        For Each xData In xList

            sXSrce = "SM"
            sXRef = xData.PaymentNumber
            sXDate = Left(xData.Date, 10)
            sXDescr = xData.Memo
            XExchRate = 1
            XAmt = 0
            XGSTAmt = 0

            For LineNbr = 0 To xData.Lines.Count - 1
                If xData.Lines.ElementAtOrDefault(LineNbr).Amount = 0 Then Continue For

                ' A line with no account raises on DisplayID, and that line is skipped.
                Try
                    sCrtAcCode = xData.Lines.ElementAtOrDefault(LineNbr).Account.DisplayID
                Catch ex As Exception
                    Continue For
                End Try

                sCrtLD = Left(sCrtAcCode, 1)

                ' A line with no tax code falls back to a rate of 0, so its exclusive amount
                ' equals its inclusive amount.
                Try
                    sCrtTaxCode = xData.Lines.ElementAtOrDefault(LineNbr).TaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = "" : XTaxRate = 0
                End Try
                Try
                    sCrtTaxCode = xData.Lines.ElementAtOrDefault(LineNbr).TaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = "" : XTaxRate = 0
                End Try
                TrnTotal = xData.Lines.ElementAtOrDefault(LineNbr).Amount

                ' XTaxRate is a percentage. At 15, an inclusive 115 gives 115 / 115 * 100 = 100
                ' exclusive. An exclusive 100 gives 100 * 115 / 100 = 115 inclusive.
                If xData.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
                Else
                    TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                    TrnExclAmt = TrnTotal
                End If
                ' Both amounts are rounded to 2 places, in place, before the exclusive one is
                ' stored.
                Roundup(TrnInclAmt, 2) : Roundup(TrnExclAmt, 2)

                TotPaySub += 1
                ' The pay arrays grow 500 slots at a time. Source, date, account and amount share
                ' the index TotPaySub.
                If TotPaySub > MaxPaySub Then
                    MaxPaySub += 500
                    ReDim Preserve AryPaySrce(MaxPaySub)
                    ReDim Preserve AryPayDate(MaxPaySub), AryPayAcCode(MaxPaySub), AryPayAmount(MaxPaySub)
                End If
                AryPaySrce(TotPaySub) = sXSrce
                AryPayDate(TotPaySub) = sXDate
                AryPayAcCode(TotPaySub) = sCrtAcCode
                AryPayAmount(TotPaySub) = TrnExclAmt

            Next

        Next xData

    End Sub
    ''' <summary>
    ''' Appends one AryRec entry per non-zero receive money line dated in the period, holding the
    ''' tax-exclusive amount. It uses the same tax split as ReadSpendMoney and shares the receipts
    ''' arrays with ReadCustomerPayments.
    ''' </summary>
    Public Sub ReadReceiveMoney()

        Dim xCollection As PagedCollection(Of ReceiveMoneyTxn) = Nothing
        Dim xService As New ReceiveMoneyTxnService(APIConfig, Nothing, APITokens)
        Dim xList As New Collection
        Dim xData As New ReceiveMoneyTxn

        Try
            sX = "?$filter=Date ge datetime'" & sODBCFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            xCollection = xService.GetRange(APIDataFile, sX, APICredentials)
            For Each xData In xCollection.Items
                xList.Add(xData)
            Next
            Do Until xCollection.NextPageLink Is Nothing
                xCollection = xService.GetRange(APIDataFile, xCollection.NextPageLink.Query, APICredentials)
                For Each xData In xCollection.Items
                    xList.Add(xData)
                Next
            Loop
            Progress.Text = "Reading Receive Money"
        Catch ex As Exception
            sX = "No Receive Money entries found"
            Okay = False
            Exit Sub
        End Try

        For Each xData In xList

            sXSrce = "RM"
            sXRef = xData.ReceiptNumber
            sXDate = Left(xData.Date, 10)
            sXDescr = xData.Memo
            sXMemo = xData.Memo
            XExchRate = 1

            For LineNbr = 0 To xData.Lines.Count - 1
                If xData.Lines.ElementAtOrDefault(LineNbr).Amount = 0 Then Continue For

                Try
                    sCrtAcCode = xData.Lines.ElementAtOrDefault(LineNbr).Account.DisplayID
                Catch ex As Exception
                    Continue For
                End Try

                sCrtLD = Left(sCrtAcCode, 1)

                Try
                    sCrtTaxCode = xData.Lines.ElementAtOrDefault(LineNbr).TaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = "" : XTaxRate = 0
                End Try
                Try
                    sCrtTaxCode = xData.Lines.ElementAtOrDefault(LineNbr).TaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = "" : XTaxRate = 0
                End Try
                TrnTotal = xData.Lines.ElementAtOrDefault(LineNbr).Amount

                If xData.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
                Else
                    TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                    TrnExclAmt = TrnTotal
                End If
                Roundup(TrnInclAmt, 2) : Roundup(TrnExclAmt, 2)

                ' TotRecSub carries over between calls, so receipts from several readers build up
                ' in one list.
                TotRecSub += 1
                If TotRecSub > MaxRecSub Then
                    MaxRecSub += 500
                    ReDim Preserve AryRecSrce(MaxRecSub)
                    ReDim Preserve AryRecDate(MaxRecSub), AryRecAcCode(MaxRecSub), AryRecAmount(MaxRecSub)
                End If
                AryRecSrce(TotRecSub) = sXSrce
                AryRecDate(TotRecSub) = sXDate
                AryRecAcCode(TotRecSub) = sCrtAcCode
                AryRecAmount(TotRecSub) = TrnExclAmt

            Next

        Next xData

    End Sub
    ''' <summary>
    ''' Adds one AryRec entry per customer payment in the period, holding the whole AmountReceived
    ''' under the payment's account. No line or tax split is made.
    ''' </summary>
    Public Sub ReadCustomerPayments()

        Dim xCollection As PagedCollection(Of CustomerPayment) = Nothing
        Dim xService As New CustomerPaymentService(APIConfig, Nothing, APITokens)
        Dim xList As New Collection
        Dim xData As New CustomerPayment

        Try
            sX = "?$filter=Date ge datetime'" & sODBCFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            xCollection = xService.GetRange(APIDataFile, sX, APICredentials)
            For Each xData In xCollection.Items
                xList.Add(xData)
            Next
            Do Until xCollection.NextPageLink Is Nothing
                xCollection = xService.GetRange(APIDataFile, xCollection.NextPageLink.Query, APICredentials)
                For Each xData In xCollection.Items
                    xList.Add(xData)
                Next
            Loop
            Progress.Text = "Reading Customer Payments"
        Catch ex As Exception
            sX = "No transactions found"
            Okay = False
            Exit Sub
        End Try

        For Each xData In xList

            sXSrce = "CP"
            sXRef = xData.ReceiptNumber
            sXDate = Left(xData.Date, 10)
            sXDescr = xData.Memo
            sXMemo = sXDescr

            sCrtAcCode = xData.Account.DisplayID.ToString
            AmtV = xData.AmountReceived

            TotRecSub += 1
            If TotRecSub > MaxRecSub Then
                MaxRecSub += 500
                ReDim Preserve AryRecSrce(MaxRecSub)
                ReDim Preserve AryRecDate(MaxRecSub), AryRecAcCode(MaxRecSub), AryRecAmount(MaxRecSub)
            End If
            AryRecSrce(TotRecSub) = sXSrce
            AryRecDate(TotRecSub) = sXDate
            AryRecAcCode(TotRecSub) = sCrtAcCode
            AryRecAmount(TotRecSub) = AmtV

        Next xData

    End Sub
    ''' <summary>
    ''' Adds one AryPay entry per bill line of each supplier payment in the period, holding the
    ''' amount applied to that line under the payment's account.
    ''' </summary>
    Public Sub ReadSupplierPayments()

        Dim xCollection As PagedCollection(Of SupplierPayment) = Nothing
        Dim xService As New SupplierPaymentService(APIConfig, Nothing, APITokens)
        Dim xList As New Collection
        Dim xData As New SupplierPayment

        Try
            ' Using "gt" the day before the start and "lt" the day after the end gives the same
            ' whole-day range as the ge/lt filters in the other readers.
            sX = "?$filter=Date gt datetime'" & sAPIFromDateLessOne & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            xCollection = xService.GetRange(APIDataFile, sX, APICredentials)
            For Each xData In xCollection.Items
                xList.Add(xData)
            Next
            Do Until xCollection.NextPageLink Is Nothing
                xCollection = xService.GetRange(APIDataFile, xCollection.NextPageLink.Query, APICredentials)
                For Each xData In xCollection.Items
                    xList.Add(xData)
                Next
            Loop
            Progress.Text = "Reading Supplier Payments"
        Catch ex As Exception
            sX = "No Supplier payments found"
            Okay = False
            Exit Sub
        End Try

        For Each xData In xList

            sXSrce = "SP"
            sXRef = xData.PaymentNumber
            sXDate = Left(xData.Date, 10)
            sXMemo = sXDescr

            sCrtAcCode = xData.Account.DisplayID.ToString

            ' Each line stores the amount it applies to its bill, so the lines add up to the payment.
            For LineNbr = 0 To xData.Lines.Count - 1

                ' Lines that apply nothing are skipped, so a payment across three bills with one
                ' at 0 adds two entries.
                If xData.Lines.ElementAtOrDefault(LineNbr).AmountApplied = 0 Then Continue For
                AmtV = xData.Lines.ElementAtOrDefault(LineNbr).AmountApplied

                TotPaySub += 1
                If TotPaySub > MaxPaySub Then
                    MaxPaySub += 500
                    ReDim Preserve AryPaySrce(MaxPaySub)
                    ReDim Preserve AryPayDate(MaxPaySub), AryPayAcCode(MaxPaySub), AryPayAmount(MaxPaySub)
                End If
                AryPaySrce(TotPaySub) = sXSrce
                AryPayDate(TotPaySub) = sXDate
                AryPayAcCode(TotPaySub) = sCrtAcCode
                AryPayAmount(TotPaySub) = AmtV

            Next

        Next xData

    End Sub

    ''' <summary>
    ''' Rebuilds the journal arrays from every journal transaction dated in the period. It filters
    ''' by reporting basis, by account range and by year, and splits each line's signed amount into
    ''' a this-year or last-year column. At the end Okay tells whether any line passed the account
    ''' filters.
    ''' </summary>
    Public Sub ReadAPIJournalTransactions()

        TotJnlSub = 0 : MaxJnlSub = 0
        ReDim AryJnlUID(MaxJnlSub), AryJnlDate(MaxJnlSub), AryJnlRef(MaxJnlSub), AryJnlAcCode(MaxJnlSub)
        ReDim AryJnlAmountThisYear(MaxJnlSub), AryJnlAmountLastYear(MaxJnlSub), AryJnlSource(MaxJnlSub)
        ReDim AryJnlBankPosting(MaxJnlSub), AryJnlYear(MaxJnlSub)

        Dim LinePassedFilters As Short = 0
        Dim RecNbr As Short = 0

        ReadingDBase.Msg.Text = "Requesting transactions ..." : ReadingDBase.Show()

        Dim JnlTrnCollection As PagedCollection(Of JournalTransaction) = Nothing
        Dim JnlService As New JournalTransactionService(APIConfig, Nothing, APITokens)
        Dim JnlTrn As New JournalTransaction
        Dim JnlTrnListTemp As New Collection

        ' The same skip paging as ReadAccountsByID is used. The skip starts at -100, so requests
        ' ask for 0, 100 and so on until an empty page, and a retry clears the buffer and restarts
        ' at 0.
        PageTopV = 100 : PageSkipV = -100
        Do
            Try
                PageSkipV += 100
                ' Skip paging needs a fixed order between requests; UID settles journals of the same date.
                sX = "?$filter=DateOccurred ge datetime'" & sODBCFromDate & "' and DateOccurred lt datetime'" & sAPIToDatePlusOne & "'" &
                     "&$orderby=DateOccurred,UID&$top=" & PageTopV & "&$skip=" & PageSkipV
                JnlTrnCollection = JnlService.GetRange(APIDataFile, sX, APICredentials)
                If JnlTrnCollection.Items.Count = 0 Then Exit Do
                For Each JnlTrn In JnlTrnCollection.Items
                    JnlTrnListTemp.Add(JnlTrn)
                Next

            Catch ex As Exception
                sX = "Error while reading Journal Transactions: " & vbCrLf
                sX = sX & SelreliaExceptionInterpreter.InterpretMYOBException(ex)

                If TimeOutError <> 0 Then
                    sX = sX & "  Do you wish to continue? "
                    iMsgR = MsgBox(sX, vbYesNo, "An Error has occured")
                    If iMsgR = vbNo Then EscapeKeyPressed = True
                Else
                    MessageBox.Show(sX, "An Error has occured ")
                    EscapeKeyPressed = True
                End If
                If EscapeKeyPressed Then ReadingDBase.Close() : Okay = False : Exit Sub
                PageTopV = 100 : PageSkipV = -100
                TimeOutError = 0
                JnlTrnListTemp.Clear()
            End Try
        Loop

        iMth = 0
        For Each JnlTrn In JnlTrnListTemp

            ' The first transaction swaps the wait form for the progress bar. The maximum is Count
            ' + 1 so the bar never overflows.
            If RecNbr = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0 : Progress.PBar.Maximum = JnlTrnListTemp.Count + 1
                Progress.Show() : Progress.Text = "Reading transactions ..."
                ProgressShowing = True
                EventInterval = Int(JnlTrnCollection.Count / EventItems)
                If EventInterval < 1 Then EventInterval = 1
            End If

            N = JnlTrnCollection.Items.Count
            sCrtAcCode = ""
            sCrtUID = JnlTrn.UID.ToString
            sXDate = Left(JnlTrn.DateOccurred, 10)
            sXRef = JnlTrn.DisplayID
            sXSrce = JnlTrn.JournalType.ToString
            ' The date is passed through FlipDateNZ so it compares as a string with the ...Flipped
            ' year bounds below.
            FlipDateNZ(sXDate) 'NZ date required
            If sXRef.Contains("4159") Then
            End If

            Okay = True
            '*** Check transaction type ...
            sJournalType = JnlTrn.JournalType.ToString
            ' On a Cash basis only CashPayment and CashReceipt journals are kept, plus General
            ' ones when IncludeJournals is set. Any other basis keeps every type.
            If sReportingBasis = "Cash" Then
                sEntryType = JnlTrn.JournalType.ToString
                If sEntryType <> "CashPayment" And sEntryType <> "CashReceipt" Then Okay = False
                If sEntryType = "General" And IncludeJournals Then Okay = True
            End If

            If Okay Then
                For JnlRecNbr = 0 To JnlTrn.Lines.Count - 1
                    Okay = True
                    XGSTAmt = 0

                    sCrtAcCode = JnlTrn.Lines.ElementAtOrDefault(JnlRecNbr).Account.DisplayID
                    sCrtLD = Left(sCrtAcCode, 1)
                    ' BPFlag "B" keeps codes starting "1" to "3" and "P" keeps those starting "4"
                    ' and above. Any other value keeps every account.
                    If BPFlag = "B" And sCrtLD > "3" Then Okay = False
                    If BPFlag = "P" And sCrtLD < "4" Then Okay = False
                    If sEntryType = "General" And sCrtLD < "4" Then
                    End If

                    If Okay Then

                        ' The flag is set before the date and zero-amount tests, so a line dropped
                        ' by those tests still counts as passing.
                        LinePassedFilters = -1
                        XAmt = JnlTrn.Lines.ElementAtOrDefault(JnlRecNbr).Amount
                        ' Credits are made negative. A debit of 50 is stored as 50 and a credit of
                        ' 50 as -50.
                        If JnlTrn.Lines.ElementAtOrDefault(JnlRecNbr).IsCredit Then XAmt = -XAmt
                        AmtThisYr = 0 : AmtLastYr = 0
                        sTxt = ""
                        ' Only the matching year column gets the amount. A date outside both
                        ' ranges leaves sTxt empty and the line is dropped.
                        If sXDate >= sThisYearFlippedFrom And sXDate <= sThisYearFlippedTo Then AmtThisYr = XAmt : sTxt = "ThisYr"
                        If sXDate >= sLastYearFlippedFrom And sXDate <= sLastYearFlippedTo Then AmtLastYr = XAmt : sTxt = "LastYr"
                        If sTxt = "" Then Okay = False

                        If Okay And XAmt <> 0 Then

                            TotJnlSub += 1
                            ' The journal arrays grow 1000 slots at a time. All of them share the
                            ' index TotJnlSub.
                            If TotJnlSub > MaxJnlSub Then
                                MaxJnlSub += 1000
                                ReDim Preserve AryJnlUID(MaxJnlSub), AryJnlDate(MaxJnlSub), AryJnlRef(MaxJnlSub), AryJnlAcCode(MaxJnlSub)
                                ReDim Preserve AryJnlAmountThisYear(MaxJnlSub), AryJnlAmountLastYear(MaxJnlSub), AryJnlSource(MaxJnlSub)
                                ReDim Preserve AryJnlBankPosting(MaxJnlSub), AryJnlYear(MaxJnlSub)
                            End If
                            AryJnlUID(TotJnlSub) = sCrtUID
                            AryJnlDate(TotJnlSub) = sXDate
                            AryJnlRef(TotJnlSub) = sXRef
                            AryJnlAcCode(TotJnlSub) = sCrtAcCode
                            AryJnlAmountThisYear(TotJnlSub) = AmtThisYr
                            AryJnlAmountLastYear(TotJnlSub) = AmtLastYr
                            AryJnlSource(TotJnlSub) = sXSrce
                            AryJnlYear(TotJnlSub) = sTxt

                        End If

                    End If

                Next JnlRecNbr
            End If

            RecNbr += 1
            Progress.PBar.Value = RecNbr
            Application.DoEvents()
            If EscapeKeyPressed Then Exit For

        Next JnlTrn

        If ProgressShowing Then
            Progress.Hide() : Progress.Close()
            ProgressShowing = False
        End If
        ReadingDBase.Close()

        If EscapeKeyPressed Then Exit Sub
        ' Okay ends True only when at least one line passed the account filters.
        If LinePassedFilters <> 0 Then Okay = True Else Okay = False

    End Sub

    ''' <summary>
    ''' Finds the row after the heading that matches SheetAbbreviation within the first 30 rows of
    ''' column 2, then clears everything from there down. If no heading is found, the user chooses
    ''' between starting at row 1 and stopping, and ExitOkay carries that choice.
    ''' </summary>
    Public Sub FindStartRow()

        StartRow = 0
        '* Look in the first rows for the heading of the sheet; the data starts on the row below it.
        For RowNbr = 1 To 30
            sX1 = XLWS.Cells(RowNbr, 1).Value
            sX2 = XLWS.Cells(RowNbr, 2).Value
            If SheetAbbreviation = "SSP" Then
                ' The match ignores case, so a heading in row 4 gives StartRow 5.
                If UCase(sX2).Contains("SERVICE PERFORMANCE") Then StartRow = RowNbr + 1 : Exit For
            End If
            If SheetAbbreviation = "SFPER" Then
                If UCase(sX2).Contains("FINANCIAL PERFORMANCE") Then StartRow = RowNbr + 1 : Exit For
            End If
            If SheetAbbreviation = "SFPOS" Then
                If UCase(sX2).Contains("FINANCIAL POSITION") Then StartRow = RowNbr + 1 : Exit For
            End If
            If SheetAbbreviation = "SCF" Then
                If UCase(sX2).Contains("CASH FLOWS") Then StartRow = RowNbr + 1 : Exit For
            End If
            If SheetAbbreviation = "SRP" Then
                If UCase(sX2).Contains("RECEIPTS AND PAYMENTS") Then StartRow = RowNbr + 1 : Exit For
            End If
            If SheetAbbreviation = "SRC" Then
                If UCase(sX2).Contains("RESOURCES & COMMITTMENTS") Then StartRow = RowNbr + 1 : Exit For
            End If

        Next

        If StartRow = 0 Then
            sTxt = "No Start Row found " & vbCrLf
            sTxt = sTxt & "  Do you want to start at the top?" & vbCrLf
            N = MsgBox(sTxt, vbYesNo, "Start Row not found")
            ' Starting at the top deletes nothing, so any rows already there stay in place.
            If N = vbYes Then
                StartRow = 1
                ExitOkay = True
            Else
                ExitOkay = False
            End If
        Else
            ' Rows from StartRow through 200 are deleted, for example "5:200", to clear the area
            ' the new data will fill.
            XLWS.Rows(StartRow & ":" & 200).delete()
            ExitOkay = True
        End If

    End Sub

    ''' <summary>
    ''' Writes "For the Year" when NbrMthsPd is 12, otherwise "For the Period", followed by both
    ''' dates as day, month name and year, in bold at row XLRow of DescrCol.
    ''' </summary>
    Public Sub PrintDateHeading() ' Need to specify the date period and the Year

        If NbrMthsPd = 12 Then sX = "For the Year " Else sX = "For the Period "
        '** Process From Date
        sDD = Left(sFromDate, 2)        '** Extract the date, month and year into sDD, MM, YY
        MM = Val(Mid(sFromDate, 4, 2))
        sMM = Months(MM)
        sYY = Mid(sFromDate, 7)
        sX1 = sX & sDD & " " & sMM & " " & sYY & " to "
        '** Process To Date
        sDD = Left(sToDate, 2)        '** Extract the date, month and year into sDD, MM, YY
        MM = Val(Mid(sToDate, 4, 2))
        sMM = Months(MM)
        sYY = Mid(sToDate, 7)
        sX1 = sX1 & sDD & " " & sMM & " " & sYY
        XLWS.Cells(XLRow, DescrCol).Font.Bold = True
        ' XLRow then moves two rows down, leaving a blank row below the heading. The cell on the
        ' new row is set back to normal weight.
        XLWS.Cells(XLRow, DescrCol).Value = sX1 : XLRow += 2
        XLWS.Cells(XLRow, DescrCol).Font.Bold = False

    End Sub

End Module
