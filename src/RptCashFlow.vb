''' <summary>
''' Builds a cash flow statement as an Excel workbook from receipt, payment and, optionally, general
''' journal lines in a chosen date range, with an optional second column for the same range one year
''' earlier. CashFlow does the work in order: it gathers dates and filters through dialogs, checks
''' account map codes, and reads bank and credit card balances for the day before the range and for
''' its end. It then marks the journal lines that are the bank side of their transaction and adds
''' the remaining lines into one report line per map code. The report lines are sorted by code and
''' written under operating and investing headings, with PrintLastTotal writing section totals and
''' DoNewPage writing the sheet and column headings. Cash balance blocks follow, and a stand-alone
''' workbook also gets a Details sheet. Most of the state lives in module fields and shared globals
''' that carry a run from one step to the next.
''' </summary>
Module RptCashFlow

    ''' <summary>
    ''' Per-account flags, indexed like AcCode from 1 to TotAcSub. A flag is set to True when a bank
    ''' or credit card account takes part in a counted transaction of the current period. Only
    ''' flagged accounts feed the opening and closing cash totals and the Closing Cash Balance
    ''' Details block.
    ''' </summary>
    Dim BankIsActiveThisYr() As Short
    Dim BankIsActiveLastYr() As Short
    ''' <summary>
    ''' Per-account cash amounts, indexed like AcCode. Opening is the balance on the day before the
    ''' range starts, and closing is the balance at the to-date. Bank balances are added and credit
    ''' card balances subtracted, so a card that owes money lowers cash.
    ''' </summary>
    Dim BankOpeningCashThisYear() As Decimal
    Dim BankClosingCashThisYear() As Decimal
    ''' <summary>
    ''' Same as the two arrays above, for the range moved back one year; these are filled only when
    ''' IncludeLastYear is set.
    ''' </summary>
    Dim BankOpeningCashLastYear() As Decimal
    Dim BankClosingCashLastYear() As Decimal
    ''' <summary>
    ''' Short flags holding True (-1) or False (0). FoundInvesting decides whether the net investing
    ''' line is written after the report lines.
    ''' </summary>
    Dim FoundOperating As Short
    Dim FoundInvesting As Short
    ''' <summary>
    ''' Each flag is set when a line of its report type is written, and PrintLastTotal clears it
    ''' after writing that section's total row, so each section total is written once.
    ''' </summary>
    Dim NeedOPRevTotal As Short
    Dim NeedOPExpTotal As Short
    Dim NeedInvRevTotal As Short
    Dim NeedInvExpTotal As Short
    Dim NeedAccumulated As Short
    ''' <summary>
    ''' Index of the other line of the same transaction during the bank-posting scan in CashFlow.
    ''' </summary>
    Dim AllocSub As Short
    ''' <summary>
    ''' Signed net of the general journal amounts added to the report lines, after the sign rules.
    ''' It is shown as its own row and taken off closing cash before the net change is worked out.
    ''' </summary>
    Dim NetJournalValThisYear As Decimal
    Dim NetJournalValLastYear As Decimal
    ''' <summary>
    ''' Set to "CASH" or "DETAILS"; DoNewPage takes the sheet heading text and the merged columns
    ''' from it.
    ''' </summary>
    Dim SheetName As String
    ''' <summary>
    ''' Set for each journal line to "ThisYr", "LastYr" or empty, and read when that line's
    ''' transaction marks its bank accounts active.
    ''' </summary>
    Dim YearFlag As String
    ''' <summary>
    ''' Description and code of the previous Details group, used to write that group's total row
    ''' when the code changes.
    ''' </summary>
    Dim sLastDescr As String
    Dim sLastRptCode As String
    Dim sRptCode As String
    Dim Test1Val As Decimal
    Dim Test2Val As Decimal
    Dim Test4Val As Decimal
    Dim Test5Val As Decimal
    Dim Test6Val As Decimal
    Dim Test8Val As Decimal
    Dim Test9Val As Decimal

    ''' <summary>
    ''' Runs the report from end to end: dialogs and checks, balance reads, two passes over the
    ''' journal lines, then the Excel output. Each dialog or reader sets the shared ExitOkay flag,
    ''' and the report stops as soon as it comes back False, so later steps can rely on the earlier
    ''' ones having finished.
    ''' </summary>
    Sub CashFlow(ByRef RptNo As String)

        ' These output settings are forced on every run, so the report always goes to an Excel
        ' file and never to a printer.
        IncludeGJ = True
        PrintAcNbrs = 0
        PrintToPrinter = 0
        PrintToFile = 1
        OutputFileType = "EXCEL"
        sLastJobCode = ""
        sLastLD = ""

        EscapeKeyPressed = False
        ExcelFile = 0
        FmtBrktFound = 0
        Finished = 0
        NoMore = 0
        NeedHdg = True
        NewPage = 0
        NbrWdth = 12
        PageNbr = 0
        PrtCancelled = 0
        RoyaltyOnly = True
        ShowPrtDialog = True
        SomethingPrinted = 0
        TotArySub = 0
        TotLines = 0
        ' Section flags and running totals are cleared here because they are module or shared
        ' fields that would otherwise keep their values from the previous run.
        FoundOperating = False
        FoundInvesting = False
        NeedOPRevTotal = False
        NeedOPExpTotal = False
        NeedInvRevTotal = False
        NeedInvExpTotal = False
        NeedAccumulated = False
        TotalAmountThisYear = 0
        TotalOPRevThisYear = 0
        TotalOPExpThisYear = 0
        TotalInvRevThisYear = 0
        TotalInvExpThisYear = 0
        TotalAccumulatedThisYear = 0
        TotalAmountLastYear = 0
        TotalOPRevlastYear = 0
        TotalOPExplastYear = 0
        TotalInvRevlastYear = 0
        TotalInvExpLastYear = 0
        TotalAccumulatedLastYear = 0

        sLastLD = ""
        sLastAcType = ""
        sReportType = ""
        Testing = False

        ' A PercentDecimals of zero is passed on as -1 in PCDecimals; any other value is copied
        ' unchanged.
        If PercentDecimals = 0 Then
            PCDecimals = -1
        Else
            PCDecimals = PercentDecimals
        End If

        ' At tier level 4 the report does not run and asks the user to change the level in
        ' Preferences.
        If TierLevel = 4 Then
            sTxt = "Your current Tier Level = 4" & vbCrLf & vbCrLf
            sTxt = sTxt & "Please change your Tier level in 'Preferences'"
            N = MsgBox(sTxt, vbOKOnly, "Tier Level")
            Exit Sub
        End If

        ' DatefromKeys picks which of the two date dialogs is shown. Either way, the from and to
        ' dates come back as strings, and the financial year bounds are copied from the shared
        ' StartFinancialYear and EndFinancialYear.
        If Not DatefromKeys Then
            DateRangeMth.ShowDialog()
            If Not ExitOkay Then Exit Sub
            sFromDate = DateRangeMth.FromDateX
            sToDate = DateRangeMth.ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear
        Else
            DateRange.ShowDialog()
            If Not ExitOkay Then Exit Sub
            sFromDate = DateRange.FromDateX
            sToDate = DateRange.ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear
        End If

        ' SetDatesForODBC and GetFlippedDates derive the other date forms from the chosen range
        ' through their arguments. Further down, sODBCFromDate and the flipped dates are shifted
        ' back a year before the journal read.
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sODBCFromDate, sODBCToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)

        ' The filter dialog runs after the dates are fixed; cancelling it ends the report in the
        ' same way as cancelling a date dialog.
        FilterReportFile.ShowDialog()

        If Not ExitOkay Then Exit Sub

        sFirstDigit = "1"
        sLastDigit = ""

        ' Accounts are read once and then cached; AccountsLoadedByID skips the read on later runs.
        If Not AccountsLoadedByID Then

            ReadAccountsByID(AcCode, AcName, AcType, AcSubType, AcLevel, TotAcSub, MaxAcSub)

            If EscapeKeyPressed Then Exit Sub
        End If

        If TotAcSub = 0 Then
            N = MsgBox("No Accounts found in your data file", vbOKOnly, "No Accounts")
            Exit Sub
        End If

        ' The map descriptions and the map file are likewise read only when they are not already
        ' loaded.
        If Not MapCodesHaveBeenRead Then

            ReadTheMapDescrFile()

            If Not ExitOkay Then Exit Sub
        End If

        If Not MapFileHasBeenRead Then

            ReadAndCheckTheMYOBMapFile()
            If Not ExitOkay Then Exit Sub
        End If

        ' Every account with a cash flow code must name a code found in AryMapCode. The first
        ' account that does not stops the report before any balance is read, with a message naming
        ' the code and the account. An empty code is allowed, and that account then adds to no
        ' report line.
        For AcSub = 1 To TotAcSub

            sCrtAcCode = AcCode(AcSub)
            sX = AcCFlowCode(AcSub)

            If sX <> "" Then
                Okay = False
                For I = 1 To TotMapCodeSub
                    If AryMapCode(I) = sX Then Okay = True
                Next
                If Not Okay Then
                    N = MsgBox("The Map Code " & sX & " for Account " & sCrtAcCode & " can not be found in your Map file",
                        vbOKOnly, "MapCode not Valid")
                    Exit Sub
                End If
            End If
        Next

        OpeningCashThisYear = 0
        ClosingCashThisYear = 0
        OpeningCashLastYear = 0
        ClosingCashLastYear = 0

        ' These ReDim statements size the per-account arrays to TotAcSub and clear them, so the
        ' active flags and cash amounts start at zero on every run.
        ReDim BalSheetAcCode(TotAcSub)
        ReDim BalSheetBalanceThisYear(TotAcSub)
        ReDim BalSheetBalanceLastYear(TotAcSub)
        ReDim BalSheetCurrency(TotAcSub)
        ReDim BalSheetIsFunds(TotAcSub)
        ReDim BankIsActiveThisYr(TotAcSub)
        ReDim BankIsActiveLastYr(TotAcSub)
        ReDim BankOpeningCashThisYear(TotAcSub)
        ReDim BankClosingCashThisYear(TotAcSub)
        ReDim BankOpeningCashLastYear(TotAcSub)
        ReDim BankClosingCashLastYear(TotAcSub)

        ' sFromDate is cut by position as dd/mm/yyyy. DateSerial with day DD - 1 gives the day
        ' before the range and rolls back across a month or year start when DD is 1. CStr then
        ' formats that date in the current culture and the same positions are read back, so the
        ' culture's short date must also be dd/mm/yyyy.
        sX = sFromDate
        sYY = Mid$(sX, 7, 4)
        sMM = Mid$(sX, 4, 2)
        sDD = Mid$(sX, 1, 2)
        YY = Val(sYY)
        MM = Val(sMM)
        DD = Val(sDD)
        sX = CStr(DateSerial(YY, MM, DD - 1))
        sYY = Mid$(sX, 7, 4)
        sMM = Mid$(sX, 4, 2)
        sDD = Mid$(sX, 1, 2)
        ' Balance dates are handed to ReadBalanceSheet as yyyy-mm-dd.
        sBalanceDate = sYY & "-" & sMM & "-" & sDD

        ' With ReadingLastYear at 0, the loop that follows takes its figures from
        ' BalSheetBalanceThisYear; with True, the last-year loops take theirs from
        ' BalSheetBalanceLastYear.
        ReadingLastYear = 0
        ReadBalanceSheet()

        If Not ExitOkay Then Exit Sub

        ' Opening cash per account: bank balances are added and credit card balances subtracted.
        ' The arrays were just cleared, so each result is the single balance read, with the card's
        ' sign reversed.
        For AcSub = 1 To TotAcSub
            sCrtAcCode = AcCode(AcSub)
            sX = AcCFlowCode(AcSub)
            If AcClassType(AcSub) = "Bank" Then BankOpeningCashThisYear(AcSub) = BankOpeningCashThisYear(AcSub) + BalSheetBalanceThisYear(AcSub)
            If AcClassType(AcSub) = "CreditCard" Then BankOpeningCashThisYear(AcSub) = BankOpeningCashThisYear(AcSub) - BalSheetBalanceThisYear(AcSub)
        Next AcSub

        ' The last-year opening date keeps the same day and month with the year one lower, and it
        ' reuses sMM and sDD from the date built above.
        If IncludeLastYear Then

            sYY = Microsoft.VisualBasic.Left$(sBalanceDate, 4)
            YY = Val(sYY)
            YY = YY - 1
            sYY = CStr(YY)
            sBalanceDate = sYY & "-" & sMM & "-" & sDD

            ReadingLastYear = True
            ReadBalanceSheet()
            If Not ExitOkay Then Exit Sub

            ' Same as the this-year loop, so BankOpeningCashLastYear holds each account's balance
            ' on the day before the range one year earlier.
            For AcSub = 1 To TotAcSub
                sCrtAcCode = AcCode(AcSub)
                sX = AcCFlowCode(AcSub)
                If AcClassType(AcSub) = "Bank" Then BankOpeningCashLastYear(AcSub) = BankOpeningCashLastYear(AcSub) + BalSheetBalanceLastYear(AcSub)

                If AcClassType(AcSub) = "CreditCard" Then BankOpeningCashLastYear(AcSub) = BankOpeningCashLastYear(AcSub) - BalSheetBalanceLastYear(AcSub)
            Next AcSub
        End If

        ' Closing balances are taken at the to-date itself, cut with the same dd/mm/yyyy positions
        ' but without going through CStr.
        sX = sToDate
        sBalanceDate = Mid$(sX, 7, 4) & "-" & Mid$(sX, 4, 2) & "-" & Mid$(sX, 1, 2)

        ReadingLastYear = 0
        ReadBalanceSheet()
        If Not ExitOkay Then Exit Sub

        ' Closing cash per account, with the same bank-plus and card-minus rule as for opening
        ' cash.
        For AcSub = 1 To TotAcSub
            sCrtAcCode = AcCode(AcSub)
            sX = AcCFlowCode(AcSub)
            If AcClassType(AcSub) = "Bank" Then BankClosingCashThisYear(AcSub) = BankClosingCashThisYear(AcSub) + BalSheetBalanceThisYear(AcSub)
            If AcClassType(AcSub) = "CreditCard" Then BankClosingCashThisYear(AcSub) = BankClosingCashThisYear(AcSub) - BalSheetBalanceThisYear(AcSub)
        Next AcSub

        If IncludeLastYear Then

            sYY = Microsoft.VisualBasic.Left$(sBalanceDate, 4)
            YY = Val(sYY)
            YY = YY - 1
            sYY = CStr(YY)
            ' Only the four-digit year is replaced; Mid from position 5 keeps the "-mm-dd" part.
            sBalanceDate = sYY & Mid$(sBalanceDate, 5)

            ReadingLastYear = True
            ReadBalanceSheet()
            If Not ExitOkay Then Exit Sub

            ' Last-year closing cash per account, read from the balance sheet one year before the
            ' to-date.
            For AcSub = 1 To TotAcSub
                sCrtAcCode = AcCode(AcSub)
                sX = AcCFlowCode(AcSub)

                If AcClassType(AcSub) = "Bank" Then BankClosingCashLastYear(AcSub) = BankClosingCashLastYear(AcSub) + BalSheetBalanceLastYear(AcSub)

                If AcClassType(AcSub) = "CreditCard" Then BankClosingCashLastYear(AcSub) = BankClosingCashLastYear(AcSub) - BalSheetBalanceLastYear(AcSub)
            Next AcSub

        End If

        sReportingBasis = "Cash"

        sX = sODBCFromDate

        ' With last year included, the year of the ODBC from-date is lowered by one, so the range
        ' starts a year earlier; the to-date is not changed.
        If IncludeLastYear Then
            sYY = Microsoft.VisualBasic.Left$(sX, 4)
            YY = Val(sYY)
            YY = YY - 1
            sYY = CStr(YY)
            sODBCFromDate = sYY & Mid$(sODBCFromDate, 5)
        End If

        ' The flipped from and to dates are kept for this year. For last year they are rebuilt
        ' with the numeric value of their first two characters lowered by one and the rest of the
        ' string kept. These are worked out whether or not last year is included.
        sThisYearFlippedFrom = sFlippedFromDate

        sYY = Microsoft.VisualBasic.Left$(sFlippedFromDate, 2)
        YY = Val(sYY)
        YY = YY - 1
        sYY = CStr(YY)
        sLastYearFlippedFrom = sYY & Mid$(sThisYearFlippedFrom, 3)

        sThisYearFlippedTo = sFlippedToDate

        sYY = Microsoft.VisualBasic.Left$(sThisYearFlippedTo, 2)
        YY = Val(sYY)
        YY = YY - 1
        sYY = CStr(YY)
        sLastYearFlippedTo = sYY & Mid$(sThisYearFlippedTo, 3)

        ' ReadAPIJournalTransactions fills the AryJnl arrays and TotJnlSub; with no lines the
        ' report stops here.
        ReadAPIJournalTransactions()
        If TotJnlSub = 0 Then
            N = MsgBox("No Receipts or Payments found in your data file for the date range entered.",
                        vbOKOnly, "No Accounts")
            Exit Sub
        End If

        ' First pass: marks each line that is the bank side of its transaction in
        ' AryJnlBankPosting, so the second pass skips it and counts only the other side. Lines are
        ' taken in order, and a line is marked only when its partner line in the same UID is still
        ' unmarked. In a transfer between two banks, therefore, only the first line is marked.
        For ArySub = 1 To TotJnlSub
            sCrtUID = AryJnlUID(ArySub)
            sCrtAcCode = AryJnlAcCode(ArySub)
            TotThisYr = AryJnlAmountThisYear(ArySub)
            TotLastYr = AryJnlAmountLastYear(ArySub)
            sTxt = sTxt & CStr(ArySub) & " " & sCrtAcCode & " " & CStr(AryJnlAmountThisYear(ArySub)) & vbCrLf

            ' AcSub is the index of this line's account code, found by linear search; it stays 0
            ' when the code is not among the accounts.
            AcSub = 0
            For I = 1 To TotAcSub
                If AcCode(I) = sCrtAcCode Then
                    AcSub = I
                    Exit For
                End If
            Next I

            ' The inner loop scans all lines for others with the same UID. For a bank or credit
            ' card line, the first other unmarked line marks this one and ends the scan. The
            ' exception is an account name containing "ELECTRONIC CL": then the scan goes on and
            ' this test never marks the line.
            For AllocSub = 1 To TotJnlSub
                If AcClassType(AcSub) = "Bank" Or AcClassType(AcSub) = "CreditCard" Then

                    If AryJnlUID(AllocSub) = sCrtUID Then

                        If AllocSub <> ArySub Then
                            If AryJnlBankPosting(AllocSub) = 0 Then

                                sX = AcName(AcSub)
                                If Not UCase(AcName(AcSub)).Contains("ELECTRONIC CL") Then
                                    AryJnlBankPosting(ArySub) = True
                                    Exit For
                                End If

                            End If
                        End If
                    End If
                End If

                'If This UID is a (General) Journal entry allocate to the opposite Balance Sheet Account
                If AryJnlSource(ArySub) = "General" Then

                    ' For a general journal, the first other unmarked line of the UID ends the
                    ' scan, and this line is marked only if its account code starts below "4" as a
                    ' string. Example: a journal with lines on 1-200 and 6-100, with 1-200 first.
                    ' The 1-200 line finds its partner unmarked, so it is marked. The 6-100 line
                    ' then finds its partner already marked, so it stays unmarked and goes to the
                    ' report.
                    If AryJnlUID(AllocSub) = sCrtUID Then

                        If AllocSub <> ArySub Then

                            sX1 = Microsoft.VisualBasic.Left$(sCrtAcCode, 1)
                            sX2 = Microsoft.VisualBasic.Left$(AryJnlAcCode(AllocSub), 1)

                            ' The Exit For below is reached whether or not this line was marked,
                            ' so only the first unmarked partner is ever looked at.
                            If AryJnlBankPosting(AllocSub) = 0 Then
                                If sX1 < "4" Then
                                    AryJnlBankPosting(ArySub) = True
                                End If
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
        Next ArySub

        sX = sTxt

        For ArySub = 1 To TotJnlSub
            N = AryJnlBankPosting(ArySub)
            sCrtAcCode = AryJnlAcCode(ArySub)
            AmtV = AryJnlAmountThisYear(ArySub)
        Next

        ' Second pass: builds one report line per map code from the unmarked lines. The report
        ' arrays start with only index 0 and grow in steps of 100 as codes are added.
        NetJournalValThisYear = 0
        NetJournalValLastYear = 0

        TotReportSub = 0
        MaxReportSub = 0
        ReDim ReportCode(TotReportSub)
        ReDim ReportDescr(TotReportSub)
        ReDim ReportAmountThisYear(TotReportSub)
        ReDim ReportAmountLastYear(TotReportSub)
        ReDim ReportAcType(TotReportSub)

        For ArySub = 1 To TotJnlSub

            sCrtAcCode = AryJnlAcCode(ArySub)
            sCrtLD = Microsoft.VisualBasic.Left$(sCrtAcCode, 1)

            If sCrtLD = "1" Then
                Test1Val = Test1Val + AryJnlAmountThisYear(ArySub)
            End If

            If sCrtLD = "2" Then
                Test2Val = Test2Val + AryJnlAmountThisYear(ArySub)
            End If

            If sCrtLD = "4" Then
                Test4Val = Test4Val + AryJnlAmountThisYear(ArySub)
            End If

            If sCrtLD = "5" Then
                Test5Val = Test5Val + AryJnlAmountThisYear(ArySub)
            End If

            If sCrtLD = "6" Then
                Test6Val = Test6Val + AryJnlAmountThisYear(ArySub)
            End If

            If sCrtLD = "8" Then
                Test8Val = Test8Val + AryJnlAmountThisYear(ArySub)
            End If

            If sCrtLD = "9" Then
                Test9Val = Test9Val + AryJnlAmountThisYear(ArySub)
            End If

            ' Same account lookup as in the first pass.
            AcSub = 0
            For I = 1 To TotAcSub
                If AcCode(I) = sCrtAcCode Then
                    AcSub = I
                    Exit For
                End If
            Next I

            ' Marked lines were set to True, which is -1 in a Short, so they are skipped here.
            ' They add nothing to the report lines and do not mark any bank active.
            If AryJnlBankPosting(ArySub) = -1 Then
                sX = sCrtAcCode
                AmtV = AryJnlAmountThisYear(ArySub)
                Continue For
            End If

            ' Only cash payments and cash receipts are counted, plus general journals when
            ' IncludeJournals is set; lines from any other source are skipped.
            Okay = False
            If AryJnlSource(ArySub) = "CashPayment" Or AryJnlSource(ArySub) = "CashReceipt" Then Okay = True
            If IncludeJournals And AryJnlSource(ArySub) = "General" Then Okay = True
            If Not Okay Then Continue For

            YearFlag = ""
            ' An account with no cash flow code adds nothing to any report line.
            sX = AcCFlowCode(AcSub)
            If sX <> "" Then
                MapCodeSub = 0
                ' The loop goes through all map codes. For the matching code it finds the report
                ' line for that code, or creates it, taking the code and description from the map
                ' entry.
                For I = 1 To TotMapCodeSub
                    If AryMapCode(I) = sX Then
                        MapCodeSub = I

                        ReportSub = 0
                        For J = 1 To TotReportSub
                            If ReportCode(J) = sX Then ReportSub = J
                        Next J

                        ' A code gets a report line only when the search above found none, so each
                        ' code appears once among the report lines.
                        If ReportSub = 0 Then
                            TotReportSub = TotReportSub + 1
                            ' When TotReportSub passes MaxReportSub, the five report arrays grow
                            ' by 100 together and keep their contents, so they always share one
                            ' length.
                            If TotReportSub > MaxReportSub Then
                                MaxReportSub = MaxReportSub + 100
                                ReDim Preserve ReportCode(MaxReportSub)
                                ReDim Preserve ReportDescr(MaxReportSub)
                                ReDim Preserve ReportAmountThisYear(MaxReportSub)
                                ReDim Preserve ReportAmountLastYear(MaxReportSub)
                                ReDim Preserve ReportAcType(MaxReportSub)
                            End If
                            ReportSub = TotReportSub
                            ReportCode(ReportSub) = AryMapCode(MapCodeSub)
                            ReportDescr(ReportSub) = AryMapCodeDescr(MapCodeSub)
                        End If

                        ' Characters 4 to 6 of the map code set the report type by string
                        ' comparison. For "SCF150" they are "150", which lies in the 100 to 199
                        ' band, giving OPREV. Codes whose digits fall outside the listed bands get
                        ' no type here.
                        sX1 = Mid(ReportCode(ReportSub), 4, 3)

                        If sX1 >= "100" And sX1 < "200" Then ReportAcType(ReportSub) = "OPREV"
                        If sX1 >= "200" And sX1 < "300" Then ReportAcType(ReportSub) = "OPEXP"
                        If sX1 >= "400" And sX1 < "500" Then ReportAcType(ReportSub) = "INVREV"
                        If sX1 >= "500" And sX1 < "600" Then ReportAcType(ReportSub) = "INVEXP"
                        If sX1 >= "600" And sX1 <= "990" Then ReportAcType(ReportSub) = "ACCUM"

                        ' YearFlag ends as "LastYr" when both amounts are non-zero, because the
                        ' last-year test runs second. It is cleared for each line above, so a line
                        ' with both amounts zero, or with no map code, marks no bank active.
                        AmtThisYr = AryJnlAmountThisYear(ArySub)

                        If AmtThisYr <> 0 Then
                            YearFlag = "ThisYr"
                        End If

                        AmtLastYr = AryJnlAmountLastYear(ArySub)

                        If AmtLastYr <> 0 Then
                            YearFlag = "LastYr"
                        End If

                        ' Amounts on AccountsPayable lines are negated here, and the rules below
                        ' may negate them again.
                        If AcClassType(AcSub) = "AccountsPayable" Then
                            AmtThisYr = 0 - AmtThisYr
                            AmtLastYr = 0 - AmtLastYr
                        End If

                        ' Okay marks lines whose sign is flipped. For receipts and general
                        ' journals, it is set by a leading digit of 2, 3, 4 or 8, by a code below
                        ' "4" mapped to 990, or by an AccountReceivable account. For payments and
                        ' general journals, the last case is AccountsPayable instead. Example: a
                        ' payment line of 500 on an AccountsPayable account becomes -500 above, is
                        ' flipped back here, and +500 is added.
                        Okay = False
                        If AryJnlSource(ArySub) = "CashReceipt" Or AryJnlSource(ArySub) = "General" Then
                            If sCrtLD = "2" Or sCrtLD = "3" Or sCrtLD = "4" Or sCrtLD = "8" Then Okay = True
                            If sCrtLD < "4" And sX1 = "990" Then Okay = True
                            If AcClassType(AcSub) = "AccountReceivable" Then Okay = True
                        End If
                        If AryJnlSource(ArySub) = "CashPayment" Or AryJnlSource(ArySub) = "General" Then
                            If sCrtLD = "2" Or sCrtLD = "3" Or sCrtLD = "4" Or sCrtLD = "8" Then Okay = True
                            If sCrtLD < "4" And sX1 = "990" Then Okay = True
                            If AcClassType(AcSub) = "AccountsPayable" Then Okay = True
                        End If

                        'Reverse the sign of all Deprciation amounts
                        '6-15 Depn Expense
                        '6-30 Accum Deprn Bldg
                        '6-35 Accum Deprn Furniture and Equipment
                        If AryMapCode(MapCodeSub) = "SCF150" Then
                            Okay = True
                        End If

                        'Reverse all Revenue and an Income Expenses
                        If Okay Then
                            AmtThisYr = 0 - AmtThisYr
                            AmtLastYr = 0 - AmtLastYr
                        End If

                        ' Amounts accumulate per report line, so several accounts mapped to the
                        ' same code add into one line.
                        ReportAmountThisYear(ReportSub) = ReportAmountThisYear(ReportSub) + AmtThisYr
                        ReportAmountLastYear(ReportSub) = ReportAmountLastYear(ReportSub) + AmtLastYr

                        ' General journal amounts are also added, after the sign rules, to a
                        ' separate running total used for the Net Journals row and the closing
                        ' cash adjustment.
                        If AryJnlSource(ArySub) = "General" Then
                            NetJournalValThisYear = NetJournalValThisYear + AmtThisYr
                            NetJournalValLastYear = NetJournalValLastYear + AmtLastYr
                        End If
                    End If
                Next I
            End If

            'The Account in this JournalUID is to be included so we check if there are any accounts in this UID having a Bank or CC Account code in it
            ' The Year flag is set for each active bank account
            sCrtUID = AryJnlUID(ArySub)

            ' Marks the bank accounts of this UID as active for the year in YearFlag. Only lines
            ' that get past the Continue For tests above reach this step. Every line of the UID
            ' with a known account code is checked, so a bank or card paid from is marked too.
            For J = 1 To TotJnlSub

                If AryJnlUID(J) = sCrtUID Then
                    sCrtAcCode = AryJnlAcCode(J)
                    For AcSub = 1 To TotAcSub
                        If AcCode(AcSub) = sCrtAcCode Then
                            If AcClassType(AcSub) = "Bank" Or AcClassType(AcSub) = "CreditCard" Then
                                If Not UCase(AcName(AcSub)).Contains("ELECTRONIC CLEARING") Then
                                    If YearFlag = "ThisYr" Then BankIsActiveThisYr(AcSub) = True
                                    If YearFlag = "LastYr" Then BankIsActiveLastYr(AcSub) = True
                                End If
                            End If
                            ' This Exit For stops at the first account with the matching code,
                            ' bank or not, so the class check looks at only one account per line.
                            Exit For
                        End If
                    Next
                End If
            Next
NextJnlLine:
        Next ArySub

        ' When no report line was created, because every line was skipped or none had a map code,
        ' the report stops before any Excel output.
        If TotReportSub = 0 Then
            N = MsgBox("No Map Codes found in your Map file", vbOKOnly, "No MapCodes")
            Exit Sub
        End If

        TotV = Test1Val
        TotV = Test2Val
        TotV = Test4Val
        TotV = Test5Val
        TotV = Test6Val
        TotV = Test8Val
        TotV = Test9Val

        ' A missing body font is taken as 9. The page line counts are set from the font only when
        ' PTLines is still 0, and a font other than 8, 9 or 10 leaves both counts unchanged.
        If BodyFont = 0 Then BodyFont = 9
        If PTLines = 0 Then
            If BodyFont = 8 Then
                PTLines = 75
                LSLines = 58
            End If
            If BodyFont = 9 Then
                PTLines = 70
                LSLines = 53
            End If
            If BodyFont = 10 Then
                PTLines = 65
                LSLines = 48
            End If
        End If

        ' RptLines and PrnOrient take the landscape settings; the Excel page setup for a
        ' stand-alone workbook is set separately below.
        RptLines = LSLines
        PrnOrient = ePrtOrient.Landscape

        sX = "ABCDEFGHIJKLMNO"
        NextCol = 1

        ' Both output types use the same columns: code in A, description in B, notes in C, this
        ' year in D and last year in E. sRightCol is the last amount column, D or E, and bounds
        ' every formatted range after this.
        If ReportOutputType = "StandAlone" Then
            MapCodeCol = "A"
            DescrCol = "B"
            NotesCol = "C"
            AmountThisYrCol = "D"
            sRightCol = AmountThisYrCol

            If IncludeLastYear Then
                AmountLastYrCol = "E"
                sRightCol = AmountLastYrCol
            End If

        End If

        If ReportOutputType = "Template" Then
            MapCodeCol = "A"
            DescrCol = "B"
            NotesCol = "C"
            AmountThisYrCol = "D"
            sRightCol = AmountThisYrCol

            If IncludeLastYear Then
                AmountLastYrCol = "E"
                sRightCol = AmountLastYrCol
            End If
        End If

        ' Sort keys put the map code in characters 1 to 15 and the report index in 16 to 20. The
        ' part of the code after its fifth character is padded to two characters, so "SCF150"
        ' becomes "SCF1500" and sorts before "SCF1510". The index is later read back from the last
        ' five characters with Val, which ignores the trailing spaces.
        SortLen = 20
        TotSortSub = 0
        ReDim SortArray(TotReportSub)

        For ReportSub = 1 To TotReportSub

            SortArray(ReportSub) = Space(SortLen)
            sX = ReportCode(ReportSub)
            sX1 = Microsoft.VisualBasic.Left$(sX, 5)
            sX2 = Mid$(sX, 6)
            If Len(sX2) = 1 Then sX2 = "0" & sX2
            sX3 = sX1 & sX2
            Mid(SortArray(ReportSub), 1, 15) = sX3
            Mid(SortArray(ReportSub), 16, 5) = CStr(ReportSub)
        Next ReportSub

        TotSortSub = TotReportSub
        QSort(SortArray, 1, TotSortSub, "A")

        PrintToFile = True
        PrintToPrinter = 0
        OutputFileType = "EXCEL"
        OutputFilePath = ReportOutputPath
        OutputFileName = ReportOutputName

        ' A stand-alone report opens a new workbook and adds a worksheet after the last one. The
        ' first sheet is named "Cash Flow" and, with IncludeDetails, the second is named
        ' "Details"; the details step later finds that sheet by name.
        If ReportOutputType = "StandAlone" Then

            OpenExcelFile(XLAPP, XLWB, XLWS, "P")

            XLWS.PageSetup.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlPortrait
            XLWS.PageSetup.Zoom = 80
            XLWS.PageSetup.FitToPagesWide = 1

            XLRow = 1
            ExcelFile = True

            ShowPrtDialog = False

            ' Any error while adding or naming the sheets shows a message and ends the report.
            Try

                'Add a Worksheet for the Details
                With XLWB
                    .Worksheets.Add(After:=.Worksheets(.Worksheets.Count))
                    .Sheets(1).Name = "Cash Flow"
                    If IncludeDetails Then
                        .Sheets(2).Name = "Details"
                    End If
                    .Worksheets(1).Activate()

                End With

            Catch ex As Exception
                sTxt = "There is an error when creating the 'Details' worksheet." & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, vbOKOnly, "Worksheet error")
                Exit Sub
            End Try

        End If

        ' For a template, a copy named "Copy of " plus the file name is made in the same folder,
        ' and then the template file itself is opened and written to. A missing template stops the
        ' report.
        If ReportOutputType = "Template" Then
            'Find the Template workbook
            If My.Computer.FileSystem.FileExists(OutputFilePath & OutputFileName) Then
                sX = "Copy of " & OutputFileName
                FileCopy(OutputFilePath & OutputFileName, OutputFilePath & sX)
            Else
                sTxt = "The Template file " & OutputFileName & " does not exist." & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, vbOKOnly, "File not found")
                Exit Sub
            End If

            'Open the Template spreadsheet
            XLAPP = New Microsoft.Office.Interop.Excel.Application
            XLWB = XLAPP.Workbooks.Open(OutputFilePath & OutputFileName)

            ' The template needs at least two worksheets, one of them named SCF, matched without
            ' regard to case. Either check failing closes the workbook without saving and quits
            ' Excel.
            SheetNbr = 0
            TotalSheets = XLWB.Worksheets.Count
            'Find which Worksheet is which
            If TotalSheets < 2 Then
                sTxt = "There are not enough Work Sheets in Template file " & OutputFileName & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, vbOKOnly, "Sheet not found")
                XLWB.Close(False) : XLAPP.Quit()
                Exit Sub
            End If

            'This 'For' loop should find the Worksheet we are looking but the loop is set to an 'UpperLimit' in case
            ' it can not be found then we will 'Exit Sub'
            SheetFound = 0
            For I = 1 To TotalSheets
                SheetNbr = SheetNbr + 1
                SheetName = XLWB.Worksheets(SheetNbr).Name

                If UCase(SheetName) = "SCF" Then
                    XLWS = XLWB.Worksheets(SheetNbr)
                    SheetFound = True
                    Exit For
                End If
            Next

            If Not SheetFound Then
                sTxt = "The Work Sheet 'SCF' in Template file " & OutputFileName & " can not be found." & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, vbOKOnly, "Sheet not found")
                XLWB.Close(False) : XLAPP.Quit()
                Exit Sub
            End If

            ' FindStartRow works on the SCF sheet, and for a template DoNewPage later starts
            ' writing at StartRow.
            SheetAbbreviation = "SCF"

            FindStartRow()
            If Not ExitOkay Then XLWB.Close(False) : XLAPP.Quit() : Exit Sub

        End If

        ' Main output loop over the report lines in sorted order; SheetName "CASH" makes DoNewPage
        ' write the statement heading.
        SheetName = "CASH"
        For SortSub = 1 To TotSortSub

            ' The report index is read back from the last five characters of the sort key.
            ReportSub = Val(Microsoft.VisualBasic.Right(SortArray(SortSub), 5))

            ' The progress form is shown on the first line and updated on every line, including
            ' skipped ones, because the zero-amount skip jumps to Cont.
            If SortSub = 1 Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = TotSortSub
                Progress.Text = "Writing to Excel ..."
                Progress.Show()
                ProgressShowing = True
            End If

            ' When RunMode is not "Reg" and Lorlaro is not set, output stops after ten report
            ' lines with a notice row.
            If RunMode <> "Reg" And SortSub > 10 And Not Lorlaro Then
                sX = "Printing ceased for unregistered version"
                XLRow = XLRow + 1
                XLWS.Cells(XLRow, "A").Value = sX
                PrtCancelled = True
                Exit For
            End If

            ' DoNewPage writes the sheet heading and column titles once, before the first report
            ' line.
            If SortSub = 1 Then
                DoNewPage() 'Just do an extra new page before we start printing the details

            End If

            ' A line whose amounts are zero for every year shown is skipped and leaves the section
            ' state unchanged.
            If Not IncludeLastYear Then
                If ReportAmountThisYear(ReportSub) = 0 Then GoTo Cont
            Else
                If ReportAmountThisYear(ReportSub) = 0 And ReportAmountLastYear(ReportSub) = 0 Then GoTo Cont
            End If

            ' For a template, PrintDateHeading runs only before the first written line, because
            ' sLastAcType stays empty until a line has been written.
            If sLastAcType = "" And ReportOutputType = "Template" Then PrintDateHeading()

            sCrtAcType = ReportAcType(ReportSub)

            ' A change of report type writes headings. For the first written line only the top
            ' heading is written, chosen by the first two letters of its type: "OP" for operating,
            ' "IN" for investing. An ACCUM line written first gets no heading.
            If sCrtAcType <> sLastAcType Then

                If sLastAcType = "" Then

                    'This is the 1st time we have printed any data. We allow for the Operating and Investing Headings

                    sX = Microsoft.VisualBasic.Left$(sCrtAcType, 2)

                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
                    If sX = "OP" Then
                        XLWS.Cells(XLRow, DescrCol).Value = "Cash Flows From Operating Activities"
                        XLRow = XLRow + 1
                        FoundOperating = True
                    End If
                    If sX = "IN" Then
                        XLWS.Cells(XLRow, DescrCol).Value = "Cash Flows From Investing and Financing Activities"
                        XLRow = XLRow + 1
                        FoundInvesting = True
                    End If

                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "A")).Font.Bold = False

                Else
                    'This is the change to a new acType. First we will add accumulated values if any of the types
                    ' OPREV, OPEXP, INVREV or INVEXP have been accumulated

                    If sLastAcType <> "" Then
                        ' Pending section totals are written through PrintLastTotal before the new
                        ' section's headings.
                        If NeedOPRevTotal Or NeedOPExpTotal Or NeedInvRevTotal Or NeedInvExpTotal Then
                            PrintLastTotal()
                        End If
                    End If

                    ' Leaving the OPEXP section writes the net operating line as operating
                    ' receipts less operating expenses from the running totals.
                    If sLastAcType = "OPEXP" Then
                        XLWS.Cells(XLRow, DescrCol).Value = "Net Cash Flows from Operating Activities"
                        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
                        XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "$##,##,###,##0;($###,###,##0)"
                        XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalOPRevThisYear - TotalOPExpThisYear)
                        If IncludeLastYear Then
                            XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "$##,##,###,##0;($###,###,##0)"
                            XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalOPRevlastYear - TotalOPExplastYear)
                        End If
                        XLRow = XLRow + 2
                    End If

                    ' Sub-headings for the new section. INVREV and INVEXP both write the
                    ' "Investing and Financing" heading and then their own sub-heading.
                    If sCrtAcType = "OPREV" Then
                        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
                        XLWS.Cells(XLRow, DescrCol).Value = "Cash was received from:"
                        XLRow = XLRow + 1
                        FoundOperating = True
                    End If

                    If sCrtAcType = "OPEXP" Then
                        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, DescrCol)).Font.Bold = True
                        XLWS.Cells(XLRow, DescrCol).Value = "Cash was Applied to:"
                        XLRow = XLRow + 1
                        FoundOperating = True
                    End If

                    If sCrtAcType = "INVREV" Or sCrtAcType = "INVEXP" Then
                        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
                        XLWS.Cells(XLRow, DescrCol).Value = "Cash Flows from Investing and Financing"
                        XLRow = XLRow + 1
                    End If

                    If sCrtAcType = "INVREV" Then
                        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
                        XLWS.Cells(XLRow, DescrCol).Value = "Cash was received from:"
                        XLRow = XLRow + 1
                        FoundInvesting = True
                    End If

                    If sCrtAcType = "INVEXP" Then
                        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
                        XLWS.Cells(XLRow, DescrCol).Value = "Cash was Applied to"
                        XLRow = XLRow + 1
                        FoundInvesting = True
                    End If

                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "A")).Font.Bold = False

                    sLastAcType = sCrtAcType
                End If
            End If

            ' Amount cells show whole numbers, with negatives in brackets. Roundup is called on
            ' the copies written to the sheet, while the section totals below add the report
            ' amounts themselves.
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).NumberFormat = "##,##,###,##0;(###,###,##0)"
            AmtThisYr = ReportAmountThisYear(ReportSub)
            Roundup(AmtThisYr, 0)
            AmtLastYr = ReportAmountLastYear(ReportSub)
            Roundup(AmtLastYr, 0)

            ' The map code column is filled only when ShowMapCodes is set; otherwise column A
            ' stays empty.
            If ShowMapCodes Then
                XLWS.Cells(XLRow, MapCodeCol).Value = ReportCode(ReportSub)
            End If

            XLWS.Cells(XLRow, DescrCol).Value = ReportDescr(ReportSub)
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(AmtThisYr)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(AmtLastYr)
            End If

            'If the MapCode is one of the Revenue or Expense items then Set the Total this year / Total LastYear that is printed or accumulated
            If sCrtAcType = "OPREV" Then
                TotalOPRevThisYear = TotalOPRevThisYear + ReportAmountThisYear(ReportSub)
                TotalAmountThisYear = TotalAmountThisYear + ReportAmountThisYear(ReportSub)
                If IncludeLastYear Then
                    TotalOPRevlastYear = TotalOPRevlastYear + ReportAmountLastYear(ReportSub)
                    TotalAmountLastYear = TotalAmountLastYear + ReportAmountLastYear(ReportSub)
                End If

                NeedOPRevTotal = True
            End If

            ' Expense sections subtract from TotalAmount and revenue sections add to it, so it is
            ' a running net; PrintLastTotal clears its this-year part.
            If sCrtAcType = "OPEXP" Then
                TotalOPExpThisYear = TotalOPExpThisYear + ReportAmountThisYear(ReportSub)
                TotalAmountThisYear = TotalAmountThisYear - ReportAmountThisYear(ReportSub)
                If IncludeLastYear Then
                    TotalOPExplastYear = TotalOPExplastYear + ReportAmountLastYear(ReportSub)
                    TotalAmountLastYear = TotalAmountLastYear - ReportAmountLastYear(ReportSub)
                End If

                NeedOPExpTotal = True
            End If

            If sCrtAcType = "INVREV" Then
                TotalInvRevThisYear = TotalInvRevThisYear + ReportAmountThisYear(ReportSub)
                TotalAmountThisYear = TotalAmountThisYear + ReportAmountThisYear(ReportSub)
                If IncludeLastYear Then
                    TotalInvRevlastYear = TotalInvRevlastYear + ReportAmountLastYear(ReportSub)
                    TotalAmountLastYear = TotalAmountLastYear + ReportAmountLastYear(ReportSub)
                End If

                NeedInvRevTotal = True
            End If

            If sCrtAcType = "INVEXP" Then
                TotalInvExpThisYear = TotalInvExpThisYear + ReportAmountThisYear(ReportSub)
                TotalAmountThisYear = TotalAmountThisYear - ReportAmountThisYear(ReportSub)
                If IncludeLastYear Then
                    TotalInvExpLastYear = TotalInvExpLastYear + ReportAmountLastYear(ReportSub)
                    TotalAmountLastYear = TotalAmountLastYear - ReportAmountLastYear(ReportSub)
                End If

                NeedInvExpTotal = True
            End If

            ' ACCUM lines add to their own total, which is used for the Total Transfers row and
            ' added into the net increase.
            If sCrtAcType = "ACCUM" Then
                TotalAccumulatedThisYear = TotalAccumulatedThisYear + ReportAmountThisYear(ReportSub)
                If IncludeLastYear Then TotalAccumulatedLastYear = TotalAccumulatedLastYear + ReportAmountLastYear(ReportSub)
                NeedAccumulated = True
            End If
            XLRow = XLRow + 1

            SomethingPrinted = True

            sLastAcType = sCrtAcType
Cont:
            Progress.PBar.Value = SortSub
            System.Windows.Forms.Application.DoEvents()

        Next SortSub

        ' The progress form is closed once after the loop, including when the loop ended early at
        ' the line limit.
        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

        ' After the last line the pending totals are written. Here NeedAccumulated also counts, so
        ' a run ending in an ACCUM section closes with its Total Transfers row.
        If sCrtAcType <> "" Then
            If NeedOPRevTotal Or NeedOPExpTotal Or NeedInvRevTotal Or NeedInvExpTotal Or NeedAccumulated Then
                PrintLastTotal()

            End If
        End If

        ' The net investing line is written only if an investing section was started.
        If FoundInvesting Then

            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
            XLWS.Cells(XLRow, DescrCol).Value = "Net Cash Flows from Investing and Financing Activities"
            XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "$##,##,###,##0;($###,###,##0)"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalInvRevThisYear - TotalInvExpThisYear)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "$##,##,###,##0;($###,###,##0)"
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalInvRevlastYear - TotalInvExpLastYear)
            End If
            XLRow = XLRow + 2
        End If

        'Add the Opening Cash Value
        OpeningCashThisYear = 0
        ClosingCashThisYear = 0
        OpeningCashLastYear = 0
        ClosingCashLastYear = 0

        For AcSub = 1 To TotAcSub
            If BankIsActiveThisYr(AcSub) Then
                OpeningCashThisYear = OpeningCashThisYear + BankOpeningCashThisYear(AcSub)
                ClosingCashThisYear = ClosingCashThisYear + BankClosingCashThisYear(AcSub)
                sX = AcName(AcSub)
            End If

            If IncludeLastYear Then
                If BankIsActiveLastYr(AcSub) Then
                    OpeningCashLastYear = OpeningCashLastYear + BankOpeningCashLastYear(AcSub)
                    ClosingCashLastYear = ClosingCashLastYear + BankClosingCashLastYear(AcSub)
                End If

            End If

        Next AcSub

        ' Net increase row: operating and investing receipts less payments, plus transfers, with a
        ' single border above it and a double border below it.
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).NumberFormat = "$##,##,###,##0;($###,###,##0)"

        XLWS.Range(XLWS.Cells(XLRow - 1, AmountThisYrCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble

        XLWS.Cells(XLRow, DescrCol).Value = "Net Increase (Decrease) in Cash"

        TotV = TotalOPRevThisYear - TotalOPExpThisYear + TotalInvRevThisYear - TotalInvExpThisYear + TotalAccumulatedThisYear
        XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotV)
        If IncludeLastYear Then
            TotV = TotalOPRevlastYear - TotalOPExplastYear + TotalInvRevlastYear - TotalInvExpLastYear + TotalAccumulatedLastYear
            XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotV)
        End If

        XLRow = XLRow + 2

        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Cells(XLRow, DescrCol).Value = "Cash Balances"
        XLRow = XLRow + 1
        XLWS.Cells(XLRow, DescrCol).Value = "Opening Cash Balances"

        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).NumberFormat = "$##,##,###,##0;($###,###,##0)"
        XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(OpeningCashThisYear)
        If IncludeLastYear Then XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(OpeningCashLastYear)
        XLRow = XLRow + 1
        XLWS.Cells(XLRow, DescrCol).Value = "Closing Cash Balances"
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).NumberFormat = "$##,##,###,##0;($###,###,##0)"
        XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(ClosingCashThisYear)
        If IncludeLastYear Then XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(ClosingCashLastYear)
        XLRow = XLRow + 1

        ' With journals included and a non-zero net, the journal total is shown with cents and
        ' taken off closing cash before the net change is worked out. Example: closing cash of
        ' 10,000 and net journals of 250 give 9,750.
        If IncludeJournals And NetJournalValThisYear <> 0 Then
            XLWS.Cells(XLRow, DescrCol).Value = "Net Journals Entries"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(NetJournalValThisYear)
            XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "$##,##,###,##0.00;($###,###,##0.00)"
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(NetJournalValLastYear)
                XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "$##,##,###,##0.00;($###,###,##0.00)"
            End If
            XLRow = XLRow + 1
            ClosingCashThisYear = ClosingCashThisYear + (0 - NetJournalValThisYear)
            ClosingCashLastYear = ClosingCashLastYear + (0 - NetJournalValLastYear)
        End If

        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Cells(XLRow, DescrCol).Value = "Net Change in Cash for the Period"
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).NumberFormat = "$##,##,###,##0;($###,###,##0)"
        ' The net change is closing less opening cash of the active accounts, set beside the same
        ' net flow written in the Net Increase row.
        AmtV = ClosingCashThisYear - OpeningCashThisYear
        TotV = TotalOPRevThisYear - TotalOPExpThisYear + TotalInvRevThisYear - TotalInvExpThisYear + TotalAccumulatedThisYear
        TotAmtV = AmtV - TotV
        ' If the change in bank balances is within 2 of TotV, the same year's net flow written
        ' above, TotV is shown instead. Rounding differences therefore do not appear. For example,
        ' 6501.40 against 6500 differs by 1.40, so 6500 is shown.
        If TotAmtV > -2 And TotAmtV < 2 Then AmtV = TotV
        XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(AmtV)
        If IncludeLastYear Then
            AmtV = ClosingCashLastYear - OpeningCashLastYear
            TotV = TotalOPRevlastYear - TotalOPExplastYear + TotalInvRevlastYear - TotalInvExpLastYear + TotalAccumulatedLastYear
            TotAmtV = AmtV - TotV
            If TotAmtV > -2 And TotAmtV < 2 Then AmtV = TotV
            XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(AmtV)
        End If
        XLWS.Range(XLWS.Cells(XLRow - 1, AmountThisYrCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble

        XLRow = XLRow + 1

        ' The closing totals are reused as sums for the bank detail block below, so they are
        ' cleared first.
        ClosingCashThisYear = 0
        ClosingCashLastYear = 0

        XLRow = XLRow + 1
        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        XLRow = XLRow + 1

        'Closing Cash Balance Details
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Cells(XLRow, DescrCol).Value = "Closing Cash Balance Details"

        XLRow = XLRow + 1
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False
        N = 0
        For AcSub = 1 To TotAcSub
            If AcClassType(AcSub) = "Bank" Then
                If Not BankIsActiveThisYr(AcSub) Then
                    N = N + 1
                End If
            End If

            ' A row is written for an account that is active in either year with a non-zero
            ' closing balance in that year. And binds tighter than Or, so each year is tested as a
            ' pair. A year that fails its own test leaves its cell blank and adds nothing to that
            ' year's total.
            If BankIsActiveThisYr(AcSub) And BankClosingCashThisYear(AcSub) <> 0 Or BankIsActiveLastYr(AcSub) And BankClosingCashLastYear(AcSub) <> 0 Then
                XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol)).NumberFormat = "$##,##,###,##0;($###,###,##0)"
                XLWS.Cells(XLRow, DescrCol).Value = AcName(AcSub)
                If BankIsActiveThisYr(AcSub) And BankClosingCashThisYear(AcSub) <> 0 Then
                    XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(BankClosingCashThisYear(AcSub))
                    ClosingCashThisYear = ClosingCashThisYear + BankClosingCashThisYear(AcSub)
                End If
                If IncludeLastYear And BankIsActiveLastYr(AcSub) And BankClosingCashLastYear(AcSub) <> 0 Then
                    XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(BankClosingCashLastYear(AcSub))
                    ClosingCashLastYear = ClosingCashLastYear + BankClosingCashLastYear(AcSub)
                End If
                XLRow = XLRow + 1
            End If
        Next AcSub

        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).NumberFormat = "$##,##,###,##0;($###,###,##0)"
        XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(ClosingCashThisYear)
        XLWS.Range(XLWS.Cells(XLRow - 1, AmountThisYrCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble
        If IncludeLastYear Then XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(ClosingCashLastYear)
        XLRow = XLRow + 1

        ClosingCashThisYear = 0
        ClosingCashLastYear = 0
        ' A rule across the description and amount columns separates this block from the next.
        XLRow = XLRow + 1
        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        XLRow = XLRow + 1
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
        XLWS.Cells(XLRow, DescrCol).Value = "Other Cash Balances"
        XLRow = XLRow + 1
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = False

        ' Other Cash Balances lists bank accounts, but not credit cards, that were not active this
        ' year yet have a non-zero closing balance this year. For those accounts, last year's
        ' closing amount is added whatever last year's flag says.
        N = 0
        For AcSub = 1 To TotAcSub
            If AcClassType(AcSub) = "Bank" Then
                If Not BankIsActiveThisYr(AcSub) And BankClosingCashThisYear(AcSub) <> 0 Then
                    XLWS.Cells(XLRow, DescrCol).Value = AcName(AcSub)
                    XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(BankClosingCashThisYear(AcSub))
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).NumberFormat = "$##,##,###,##0;($###,###,##0)"
                    If IncludeLastYear Then XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(BankClosingCashLastYear(AcSub))
                    XLRow = XLRow + 1
                    ClosingCashThisYear = ClosingCashThisYear + BankClosingCashThisYear(AcSub)
                    ClosingCashLastYear = ClosingCashLastYear + BankClosingCashLastYear(AcSub)
                End If
            End If
        Next

        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).NumberFormat = "$##,##,###,##0;($###,###,##0)"
        XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(ClosingCashThisYear)
        If IncludeLastYear Then XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(ClosingCashLastYear)
        XLWS.Range(XLWS.Cells(XLRow - 1, AmountThisYrCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble

        XLRow = XLRow + 1

        ' The Details sheet is built only for a stand-alone report with IncludeDetails, because
        ' only then was the "Details" sheet created.
        If ReportOutputType = "StandAlone" And IncludeDetails Then
            ' Here for the Excel option - The details array is already in the necessary order, but the Groups
            ' are immediately under the Account code, not at the top as we want.
            XLWS = XLWB.Sheets("Details")
            XLWB.Worksheets(2).Activate()
            ' Detail sort keys hold the report code in characters 1 to 10, the account code in 11
            ' to 16, the date in 17 to 22 and the journal line index in 23 to 27. Sorting
            ' therefore groups lines by report code, then account, then date.
            SortLen = 27       'Account code and Date and Reference number
            SortSub = 0
            TotSortSub = 0
            ReDim SortArray(TotJnlSub)

            ' Each report code is paired with every counted, unmarked journal line whose account
            ' carries that cash flow code, so each such line appears once, under its own code.
            For ReportSub = 1 To TotReportSub

                sRptCode = ReportCode(ReportSub)

                For ArySub = 1 To TotJnlSub

                    ' Lines marked as bank postings in the first pass are left out here too, so
                    ' the details match the statement lines.
                    If AryJnlBankPosting(ArySub) = True Then Continue For

                    Okay = False
                    If AryJnlSource(ArySub) = "CashPayment" Or AryJnlSource(ArySub) = "CashReceipt" Then Okay = True
                    If IncludeJournals And AryJnlSource(ArySub) = "General" Then Okay = True
                    If Not Okay Then Continue For

                    sCrtAcCode = AryJnlAcCode(ArySub)
                    AcSub = 0
                    For I = 1 To TotAcSub
                        If AcCode(I) = sCrtAcCode Then
                            AcSub = I
                            Exit For
                        End If
                    Next I

                    Okay = False
                    For I = 1 To TotMapCodeSub
                        If AcCFlowCode(AcSub) = sRptCode Then Okay = True
                    Next I

                    If Okay Then

                        'Prepare the date for the Details array
                        sXDate = AryJnlDate(ArySub)
                        FlipDateNZ(sXDate)

                        SortSub = SortSub + 1
                        SortArray(SortSub) = Space(SortLen)
                        Mid(SortArray(SortSub), 1, 10) = sRptCode
                        Mid(SortArray(SortSub), 11, 6) = sCrtAcCode
                        Mid(SortArray(SortSub), 17, 6) = sXDate
                        Mid(SortArray(SortSub), 23, 5) = CStr(ArySub)
                    End If
                Next ArySub
            Next ReportSub

            TotSortSub = SortSub
            QSort(SortArray, 1, TotSortSub, "A")

            ' "DETAILS" makes DoNewPage write the details heading. The page count and heading flag
            ' are reset so the heading is written as for a new sheet.
            SheetName = "DETAILS"
            sLastRptCode = ""
            TotV = 0

            PageNbr = 0
            NeedHdg = True

            DoNewPage()

            ' Moving back one row makes the detail column titles overwrite the Description and
            ' year titles that DoNewPage has just written.
            XLRow = XLRow - 1

            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "F")).Font.Bold = True
            XLWS.Cells(XLRow, "A").Value = "Account Code"
            XLWS.Cells(XLRow, "B").Value = "Source"
            XLWS.Cells(XLRow, "C").Value = "Account Name"
            XLWS.Cells(XLRow, "D").Value = "Reference"
            XLWS.Cells(XLRow, "E").Value = "Date"
            XLWS.Cells(XLRow, "F").Value = "Amount"
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "F")).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
            XLWS.Range(XLWS.Cells(XLRow, "F"), XLWS.Cells(XLRow, "F")).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
            XLRow = XLRow + 1

            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "F")).Font.Bold = False

            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).ColumnWidth = 12
            XLWS.Range(XLWS.Cells(XLRow, "B"), XLWS.Cells(XLRow, "B")).ColumnWidth = 8
            XLWS.Range(XLWS.Cells(XLRow, "C"), XLWS.Cells(XLRow, "C")).ColumnWidth = 25

            ' Each key is decoded back into a line index, report code and account code, and the
            ' report line and account are found again by linear search.
            For SortSub = 1 To TotSortSub
                ArySub = Val(Microsoft.VisualBasic.Right(SortArray(SortSub), 5))
                sRptCode = RTrim(Microsoft.VisualBasic.Left(SortArray(SortSub), 10))
                sCrtAcCode = Mid(SortArray(SortSub), 11, 6)

                For I = 1 To TotReportSub
                    If ReportCode(I) = sRptCode Then ReportSub = I
                Next
                sCrtDescr = ReportDescr(ReportSub)

                For I = 1 To TotAcSub
                    If AcCode(I) = sCrtAcCode Then
                        AcSub = I
                        Exit For
                    End If
                Next
                sCrtLD = Microsoft.VisualBasic.Left$(sCrtAcCode, 1)

                ' When the report code changes, the previous group's total row is written first,
                ' then a bold header with the new code and description.
                If sRptCode <> sLastRptCode Then

                    If sLastRptCode <> "" Then
                        'Print the previous Group Total line
                        XLWS.Range(XLWS.Cells(XLRow - 1, "F"), XLWS.Cells(XLRow - 1, "F")).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                        XLWS.Cells(XLRow, "C").Value = "Total " & sLastDescr
                        XLWS.Cells(XLRow, "F").numberformat = "$##,##,###,##0.00;$###,###,##0.00)"
                        XLWS.Cells(XLRow, "F").Value = CStr(TotV)

                        XLRow = XLRow + 2
                        TotV = 0
                    End If

                    'Add the MapCode group name
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "B")).Font.Bold = True
                    XLWS.Cells(XLRow, "A").Value = sRptCode
                    XLWS.Cells(XLRow, "B").Value = ""
                    XLWS.Cells(XLRow, "C").Value = sCrtDescr
                    XLRow = XLRow + 1
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "C")).Font.Bold = False

                End If

                sXDate = AryJnlDate(ArySub)
                AmtV = AryJnlAmountThisYear(ArySub)

                Okay = False

                ' The source is shown as CR, CD or GJ.
                If AryJnlSource(ArySub) = "CashReceipt" Then sX1 = "CR"
                If AryJnlSource(ArySub) = "CashPayment" Then sX1 = "CD"
                If AryJnlSource(ArySub) = "General" Then sX1 = "GJ"

                ' Amounts are shown as positive numbers, because a negative amount is negated, so
                ' a group total is a sum of sizes rather than a signed net.
                If AmtV < 0 Then Okay = True
                If Okay Then AmtV = 0 - AmtV

                'Print the transaction
                XLWS.Cells(XLRow, "D").numberformat = "##,##,###,##0.00;(###,###,##0.00)"

                ' The leading apostrophe makes Excel store the account code as text, so it is not
                ' turned into a number or a date.
                XLWS.Cells(XLRow, "A").Value = "'" & sCrtAcCode
                XLWS.Cells(XLRow, "B").Value = sX1
                XLWS.Cells(XLRow, "C").Value = AcName(AcSub)
                XLWS.Cells(XLRow, "D").Value = AryJnlRef(ArySub)
                XLWS.Cells(XLRow, "E").Value = sXDate
                XLWS.Cells(XLRow, "F").Value = CStr(AmtV)
                XLRow = XLRow + 1

                TotV = TotV + AmtV
                sLastRptCode = sRptCode
                sLastDescr = sCrtDescr

            Next SortSub

            'Print the final group total
            XLWS.Range(XLWS.Cells(XLRow - 1, "F"), XLWS.Cells(XLRow - 1, "F")).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            XLWS.Cells(XLRow, "C").Value = "Total " & sLastDescr
            XLWS.Cells(XLRow, "F").numberformat = "$##,##,###,##0.00;$###,###,##0.00)"
            XLWS.Cells(XLRow, "F").Value = CStr(TotV)

            XLRow = XLRow + 2

            ' After the details, XLWS points back to the statement sheet and the first sheet is
            ' made active again before MainWrapup runs.
            XLWS = XLWB.Sheets("Cash Flow")
            XLWB.Worksheets(1).Activate()
        End If

        MainWrapup()

    End Sub

    ''' <summary>
    ''' Writes the pending section total on the current row, in bold, with a border under the row
    ''' above. Each set flag writes its label and total and is then cleared. The Total Transfers row
    ''' is chosen by sLastAcType rather than by a flag. One blank row is left after it, and
    ''' TotalAmountThisYear is cleared.
    ''' </summary>
    Private Sub PrintLastTotal()

        XLWS.Range(XLWS.Cells(XLRow - 1, AmountThisYrCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).NumberFormat = "$##,###,##0;($###,###,##0)"

        If NeedOPRevTotal Then
            XLWS.Cells(XLRow, DescrCol).Value = "Cash Receipts from Operating Activities"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalOPRevThisYear)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "$##,###,##0;($###,###,##0)"
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalOPRevlastYear)
            End If

            NeedOPRevTotal = 0
        End If

        If NeedOPExpTotal Then
            XLWS.Cells(XLRow, DescrCol).Value = "Cash Expenses of Operating Activities"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalOPExpThisYear)
            If IncludeLastYear Then XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalOPExplastYear)

            NeedOPExpTotal = 0
        End If

        If NeedInvRevTotal Then
            XLWS.Cells(XLRow, DescrCol).Value = "Cash Receipts from Investing Activities"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalInvRevThisYear)
            If IncludeLastYear Then XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalInvRevlastYear)
            NeedInvRevTotal = 0
        End If

        If NeedInvExpTotal Then
            XLWS.Cells(XLRow, DescrCol).Value = "Cash Expenses of Investing Activities"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalInvExpThisYear)
            If IncludeLastYear Then XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalInvExpLastYear)

            NeedInvExpTotal = 0
        End If

        If sLastAcType = "ACCUM" Then
            XLWS.Cells(XLRow, DescrCol).Value = "Total Transfers"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalAccumulatedThisYear)
            If IncludeLastYear Then XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalAccumulatedLastYear)
        End If

        XLRow = XLRow + 2
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "A")).Font.Bold = False

        TotalAmountThisYear = 0
    End Sub

    Private Sub PrintSummary()
        PageNbr = 0
        NeedHdg = True
        NewPage = True

        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, sRightCol)).NumberFormat = "$##,##,###,##0"

        XLWS.Range(XLWS.Cells(XLRow - 1, AmountThisYrCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble

        If sLastAcType = "INVEXP" Then
            XLWS.Cells(XLRow, DescrCol).Value = "Net Cash from Investing"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalEquityThisYear)
            If IncludeLastYear Then XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalEquityLastYear)
            XLRow = XLRow + 1
        End If

    End Sub

    Private Sub DrawExcelLine()

        XLWS.Range(XLWS.Cells(XLRow - 1, "A"), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous

    End Sub

    ''' <summary>
    ''' Sets the heading text and merged columns from SheetName, resets the page breaks and fits the
    ''' sheet to one page wide. If a heading is needed, it then writes the report heading and the
    ''' column title row and freezes panes below it.
    ''' </summary>
    Private Sub DoNewPage()
        TotLines = 0

        If SheetName = "CASH" Then
            HdgText = "Statement of Cash Flows"
            MergeCols = "BE"

        Else
            HdgText = "Cash Flow Heading Details"
            MergeCols = "BC"
        End If
        XLWS.ResetAllPageBreaks()

        XLWS.ResetAllPageBreaks()
        XLWS.VPageBreaks.Add(XLWS.Cells(52, 18))

        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1
        XLWS.PageSetup.Zoom = False

        ' With no heading requested, only the page setup is done and NewPage is cleared.
        If NeedHdg = 0 Then
            NewPage = 0
            Exit Sub
        End If

        XLWS.PageSetup.Zoom = False
        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1

        NeedHdg = True
        PageNbr = 0
        NoDateStamp = True

        ' For a template, writing starts at StartRow, and the report heading is written only when
        ' StartRow is 1. A template that starts lower keeps whatever it has in the rows above.
        If ReportOutputType = "Template" Then
            XLRow = StartRow
            If StartRow = 1 Then
                Okay = True
            Else
                Okay = False
            End If
        Else
            Okay = True
        End If

        If Okay Then
            Call ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs,
                MergeCols, NoDateStamp, TotLines, PrnCopies, PrtCancelled)

            ' A cancel from ReportHeading skips the column titles and goes straight to the freeze
            ' step.
            If PrtCancelled Then GoTo finis
        End If

        'Add the Headings line

        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, DescrCol)).ColumnWidth = 50
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, AmountThisYrCol)).ColumnWidth = 12

        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
        XLWS.Cells(XLRow, DescrCol).Value = "Description"
        XLWS.Cells(XLRow, AmountThisYrCol).Value = "This Year"
        If IncludeLastYear Then XLWS.Cells(XLRow, AmountLastYrCol).Value = "Last Year"
        XLRow = XLRow + 1
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False

        ' Template reports get a rule under the column titles.
        If ReportOutputType = "Template" Then
            XLWS.Range(XLWS.Cells(XLRow - 1, "A"), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        End If
finis:
        ' Freezes panes at the current row so the titles stay in view. If Excel raises an error
        ' here, it is ignored and the report carries on.
        Try
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "A")).Select()
            XLAPP.ActiveWindow.FreezePanes = True
        Catch ex As Exception
        End Try

    End Sub

End Module
