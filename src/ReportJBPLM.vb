' Builds a job or category profit and loss report in an Excel workbook, in one of four forms
' chosen by RptNo: JBPLM and CTPLM spread each account over up to twelve month or week columns,
' while JBPLS and CTPLS show one period, year to date and last year. JBPLMReportModule drives the
' run. It takes dates and options from dialogs and reads the accounts. It then reads job figures
' through Read_PLM_JournalTransactions or category figures from the category register into working
' rows of (job, account). It may merge rows, builds sorted keys and writes each row, heading and
' total to the sheet. DoNewPage starts a sheet with its heading and column titles, and PrintSpace
' skips a row. The module-level arrays and running totals are shared by these routines and the
' helpers they call, and are cleared at the start of a run and again whenever the job changes.
Partial Module ReportJBPLM

    ''' <summary>
    ''' Working rows, one per (job, account) pair, indexed by ArySub from 1 to TotArySub and grown by
    ''' JBPLM_FindArraySub. Index 0 is not used.
    ''' </summary>
    Dim AryAcSub() As Integer
    ''' <summary>
    ''' Job index of each working row, parallel to AryAcSub; the writing loop gets both back through
    ''' the row index stored in each sort key.
    ''' </summary>
    Dim AryJobSub() As Integer
    ''' <summary>
    ''' HeadingLine and TotalLine values kept per row and restored into HeadingLine and TotalLine
    ''' when the row is written; a positive total-line value puts a blank row after the account.
    ''' </summary>
    Dim AryHdgLine() As Short
    Dim AryTotLine() As Short
    Dim MTab() As Short
    ''' <summary>
    ''' Maps a month number, or a week slot in weekly mode, to its column slot 1 to NbrValidMths,
    ''' whose sheet letters are held in ValueCol and PercentageCol.
    ''' </summary>
    Dim ValidMthColNbr() As Short
    ''' <summary>
    ''' Section titles for account classes 4, 5, 6, 8 and 9 in slots 1 to 5, with slot 6 fixed; the
    ''' account scan replaces a default with the name of an account whose code starts with that
    ''' digit and ends in 0000.
    ''' </summary>
    Dim SectionHeading() As String
    ''' <summary>
    ''' Code, name and pending flag of a heading per account level, filled by the parent walk in the
    ''' writing loop and cleared once that heading row has been written.
    ''' </summary>
    Dim HeadingCode() As String
    Dim HeadingName() As String
    Dim HeadingNeeded() As Boolean
    ''' <summary>
    ''' Per level, whether a heading was written for the open parent group and whether that group
    ''' still owes its total row; both are cleared after PrintLevelTotals runs for that level.
    ''' </summary>
    Dim LastHeadingPrinted(4) As Boolean
    Dim LastHeadingNeedsTotal(4) As Boolean
    ''' <summary>
    ''' Income (accounts starting with 4) per month and job, with its year-to-date and last-year
    ''' sums per job, built only when percentage columns are on; these are the divisors of the
    ''' monthly report's percentage columns.
    ''' </summary>
    Dim JobMthSalesPLM(,) As Decimal
    Dim JobYtdSalesPLM() As Decimal
    Dim JobLastYtdSalesPLM() As Decimal
    ' Excel column letters
    Dim AcCodeCol As String
    Dim AccountCol As String
    Dim LAccount As String
    Dim LoadingCol As String
    Dim PercentageCol() As String
    ' Values of the row being written
    Dim ActPdV As Decimal
    Dim ActYtdV As Decimal
    Dim LastYearV As Decimal
    Dim LastYearTotalV As Decimal
    Dim LineTot As Decimal
    Dim V As Decimal
    Dim CrtLoading As Double
    Dim sInDent As String
    Dim sLastYearPC As String
    Dim sTotal As String
    ''' <summary>
    ''' Running totals with slots 1 to 12 for months or weeks and slot 13 for the whole range; they
    ''' are zeroed at the start and again whenever the job changes.
    ''' </summary>
    Dim GrandTot() As Decimal
    Dim GroupTot() As Decimal
    Dim SubTot() As Decimal
    ''' <summary>
    ''' Monthly section totals, the section being the first digit of the account code; slot 13 holds
    ''' the sum over the range.
    ''' </summary>
    Dim PLMIncome() As Decimal
    Dim PLMCostSales() As Decimal
    Dim PLMExpenses() As Decimal
    Dim PLMOtherInc() As Decimal
    Dim PLMOtherExp() As Decimal
    Dim PLMIncomeLastYear As Decimal
    Dim PLMCostSalesLastYear As Decimal
    Dim PLMExpensesLastYear As Decimal
    Dim PLMOtherIncLastYear As Decimal
    Dim PLMOtherExpLastYear As Decimal
    Dim PLMGroupTotLastYear As Decimal
    Dim PLMGrandTotLastYear As Decimal
    ''' <summary>
    ''' Section, group and grand totals for the single-period reports, each split into period,
    ''' year-to-date and last-year parts.
    ''' </summary>
    Dim PLSIncomePD As Decimal, PLSIncomeYTD As Decimal, PLSIncomeLastYr As Decimal
    Dim PLSCostSalesPD As Decimal, PLSCostSalesYTD As Decimal, PLSCostSalesLastYr As Decimal
    Dim PLSExpensesPD As Decimal, PLSExpensesYTD As Decimal, PLSExpensesLastYr As Decimal
    Dim PLSOtherIncPD As Decimal, PLSOtherIncYTD As Decimal, PLSOtherIncLastYr As Decimal
    Dim PLSOtherExpPD As Decimal, PLSOtherExpYTD As Decimal, PLSOtherExpLastYr As Decimal
    Dim PLSGroupTotActPd As Decimal, PLSGroupTotActYtd As Decimal, PLSGroupTotActLastYr As Decimal
    Dim PLSGrandTotActPd As Decimal, PLSGrandTotActYtd As Decimal, PLSGrandTotActLastYr As Decimal
    Dim SubTotActPd As Decimal, SubTotActYtd As Decimal, SubTotLastYear As Decimal
    ' The account and job being written, and the last ones written
    Dim CrtAcSub As Short
    Dim CrtAcParentCode As String
    Dim CrtParentAcLevel As Short
    Dim CrtParentID As Integer
    Dim ParentAcSub As Short
    ''' <summary>
    ''' Copied from the current values at the end of each written row; comparing the two sets is how
    ''' the next row detects a change of section, level, parent group or job.
    ''' </summary>
    Dim LastAcLevel As Short
    Dim LastAcParentCode As String
    Dim LastParentAcLevel As Short
    Dim LastParentID As Integer
    Dim LastJobSub As Integer
    Dim ActNameLen As Short
    Dim DisplayLoadingPC As Short
    Dim JobJustPrinted As Boolean
    Dim JobsFound As Short
    Dim PrintingGPOPEB As Boolean                   ' True while a Gross Profit row is written
    Dim PrintRqd As Boolean
    Dim SubTotLine As Short
    Dim TotalSub As Integer
    ''' <summary>
    ''' Set from UseLoadFactor in the single-period reports only; when on, each value is raised by
    ''' the account's loading percent.
    ''' </summary>
    Dim UseLoading As Boolean
    Dim sCopyFromDate As String
    Dim sSavedODBCFromDate As String
    Dim sSavedODBCToDate As String
    Dim sSelectedJob As String                      ' Code of the only job ticked
    ''' <summary>
    ''' End date in yyyymmdd form; its first six characters bound the category months, and its last
    ''' four give last year's end month and day.
    ''' </summary>
    Dim sThisYearTo As String

    Public Sub JBPLMReportModule(ByRef RptNo As String)

        ' Each working array starts with only slot 0 and is grown as rows, jobs or categories are
        ' added; ReDim without Preserve also clears anything left from an earlier run.
        MaxArySub = 0
        ReDim AryAcSub(MaxArySub)
        ReDim AryJobSub(MaxArySub)
        ReDim AryCrtPd(MaxArySub)
        ReDim AryAct12Mths(12, MaxArySub)
        ReDim AryHdgLine(MaxArySub)
        ReDim AryTotLine(MaxArySub)
        ReDim AryLastYear(12, MaxArySub)
        ReDim SortArray(MaxArySub)
        ReDim HeadingCode(6)
        ReDim HeadingName(6)
        ReDim HeadingNeeded(6)
        ReDim SectionHeading(6)
        ReDim MTab(13)
        ReDim ValidMth(12)
        ReDim ValidMthColNbr(12)

        ReDim GroupTot(13)
        ReDim GrandTot(13)
        ReDim SubTot(13)
        ReDim WeekEnd(12)
        ReDim LevelTotalPd(4)
        ReDim LevelTotalYtd(4)
        ReDim LevelTotalLastYr(4)
        ReDim PLMLevelTotal(4, 13)
        ReDim PLMLevelLastYear(4)
        ReDim PLMIncome(13)
        ReDim PLMCostSales(13)
        ReDim PLMExpenses(13)
        ReDim PLMOtherInc(13)
        ReDim PLMOtherExp(13)

        TotArySub = 0
        MaxArySub = 0
        TotCatgySub = 0
        MaxCatgySub = 0
        TotJobSub = TotCatgySub
        MaxJobSub = MaxCatgySub
        ReDim JobUID(MaxJobSub)
        ReDim JobCode(MaxJobSub)
        ReDim JobName(MaxJobSub)
        ReDim JobDescr(MaxJobSub)
        ReDim JobHeader(MaxJobSub)
        ReDim JobLevel(MaxJobSub)
        ReDim JobStart(MaxJobSub)
        ReDim JobFinish(MaxJobSub)
        ReDim JobManager(MaxJobSub)
        ReDim JobParentUID(MaxJobSub)
        ReDim JobParentCode(MaxJobSub)
        ReDim JobOpBal(MaxJobSub)
        ReDim JobIsInactive(MaxJobSub)
        ReDim JobFlag(MaxJobSub)
        ReDim JobIsActive(MaxJobSub)

        ' Default section titles; the account scan after ReadAccountsByID can replace slots 1 to
        ' 5.
        SectionHeading(1) = "Income"
        SectionHeading(2) = "Cost of Sales"
        SectionHeading(3) = "Expenses"
        SectionHeading(4) = "Other Income"
        SectionHeading(5) = "Other Expense"
        SectionHeading(6) = "Surplus/Deficit"

        Consolidate = 0
        CombineSubCodes = 0
        UseLoading = False
        JobsFound = 0
        LastAcParentCode = ""
        LastParentID = 0
        LongestJobCode = 0
        NeedRGB = False
        NewPage = 0
        NeedHdg = True
        Okay = False
        PageNbr = 0
        PrtCancelled = 0
        ShowPrtDialog = True
        SomethingPrinted = 0
        SortSub = 0
        SubTotLastYear = 0
        TotLines = 0
        TotSortSub = 0
        NbrValidMths = 0
        sLastJobCode = ""
        sLastAcType = ""
        sSelectedJob = ""

        sLastAcType = ""

        For I = 1 To 13
            GrandTot(I) = 0
        Next

        For I = 1 To 13
            GroupTot(I) = 0
        Next

        For I = 1 To 13
            SubTot(I) = 0
        Next

        For I = 1 To 4
            LevelTotalPd(I) = 0
            LevelTotalYtd(I) = 0
            LevelTotalLastYr(I) = 0
            LastHeadingPrinted(I) = 0
            LastHeadingNeedsTotal(I) = 0
            For iNbr = 1 To 12
                PLMLevelTotal(I, iNbr) = 0
            Next
        Next

        For I = 1 To 13
            PLMIncome(I) = 0
            PLMCostSales(I) = 0
            PLMExpenses(I) = 0
            PLMOtherInc(I) = 0
            PLMOtherExp(I) = 0
        Next

        PLMIncomeLastYear = 0
        PLMCostSalesLastYear = 0
        PLMExpensesLastYear = 0
        PLMOtherIncLastYear = 0
        PLMOtherExpLastYear = 0
        PLMGroupTotLastYear = 0
        PLSIncomePD = 0
        PLSCostSalesPD = 0
        PLSExpensesPD = 0
        PLSOtherIncPD = 0
        PLSOtherExpPD = 0
        PLSGroupTotActPd = 0
        PLSGroupTotActYtd = 0
        PLSGrandTotActPd = 0
        PLSGrandTotActYtd = 0
        SubTotActPd = 0
        SubTotActYtd = 0
        SubTotLastYear = 0
        FoundType4 = 0
        FoundType5 = 0
        FoundType6 = 0
        FoundType8 = 0
        FoundType9 = 0

        ' When DatefromKeys is zero, the month range dialog is used; otherwise the date range
        ' dialog is used. Either one hands over its dates and the financial year bounds before it
        ' is disposed. Cancelling either dialog ends the run through MainWrapup.
        If Not DatefromKeys Then
            DateRangeMth.ShowDialog()
            If ExitOkay = False Then
                MainWrapup()
                Exit Sub
            End If
            sFromDate = DateRangeMth.FromDateX
            sToDate = DateRangeMth.ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear
            DateRangeMth.Dispose()
        ElseIf DatefromKeys <> 0 Then
            DateRange.ShowDialog()
            If ExitOkay = False Then
                MainWrapup()
                Exit Sub
            End If
            sFromDate = DateRange.FromDateX
            sToDate = DateRange.ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear
            DateRange.Dispose()
        End If
        If EscapeKeyPressed = True Then
            Exit Sub
        End If
        sCopyFromDate = sFromDate

        If DatefromKeys <> 0 Then
            ' Months spanned, counting both ends: 1 Jul to 30 Jun gives a DateDiff of 11 plus 1,
            ' that is 12. The monthly reports have only twelve month slots, so a longer span stops
            ' them here.
            N = DateDiff(DateInterval.Month, CDate(sFromDate), CDate(sToDate)) + 1
            If N > 12 Then
                PrintYTD = False
                If RptNo = "JBPLM" Or RptNo = "CTPLM" Then
                    iMsgR = MsgBox("Please select no more that 12 months", MsgBoxStyle.OkOnly, "Too many Months")
                    MainWrapup()
                    Exit Sub
                End If

            End If
        End If

        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sODBCFromDate, sODBCToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)

        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)

        SetDatesForCurrentFile(sStartMYOBYearYMD, sEndMYOBYearYMD)
        Consolidate = 0

        ' The single-period reports take their options from FilterJBPLS, including the loading and
        ' whether it is shown. The monthly ones take theirs from FilterJBPLM, which also chooses
        ' weekly columns and whether last year prints.
        If RptNo = "JBPLS" Or RptNo = "CTPLS" Then
            FilterJBPLS.ShowDialog()
            FilterJBPLS.Dispose()
            If ExitOkay = False Then
                MainWrapup()
                Exit Sub
            End If
            If UseLoadFactor = True Then
                UseLoading = True
            Else
                UseLoading = False
            End If
            DisplayLoadingPC = True
            If NoDisplayLoading <> 0 Then
                DisplayLoadingPC = 0
            End If
            'DISABLE LOADINGS and Including Percents
            If UseLoading And DisplayLoadingPC Then
                IncludePercentCols = False
            End If
            N = PrintYTD
        Else
            FilterJBPLM.ShowDialog()
            If ExitOkay = False Then
                MainWrapup()
                Exit Sub
            End If
            ColumnsWeekly = FilterJBPLM.ColumnsWeekly
            If IncludeLastYear <> 0 Then
                PrintLastYear = True
            Else
                PrintLastYear = False
            End If
        End If

        ' When a monthly report prints last year, the start year in the heading date moves on by
        ' one: a start of 01/07/2023 gives a ReportDate of 01/07/2024 to the end date. The year
        ' sits at characters 7 to 10 in either date order.
        If (RptNo = "JBPLM" Or RptNo = "CTPLM") And PrintLastYear Then
            YY = Val(Mid(sFromDate, 7, 4))
            YY = YY + 1
            sX = Left(sFromDate, 6) & YY
            ReportDate = sX & " to " & sToDate
        End If

        sEndFY = sToDate
        ResetENDDates(sEndFY, sEndYMD)

        'Get Last Year Dates
        sThisYearFrom = Left(sODBCFromDate, 4) & Mid(sODBCFromDate, 6, 2) & Mid(sODBCFromDate, 9, 2)
        ' The dashes are dropped to get yyyymmdd, so 2023-07-01 becomes 20230701.
        sThisYearTo = Left(sODBCToDate, 4) & Mid(sODBCToDate, 6, 2) & Mid(sODBCToDate, 9, 2)
        ' Last year's range is this range less one year. From 20230701 to 20240630 it gives
        ' 20220701 to 20230630. sODBCStartDate becomes 2022-07-01, the first of last year's start
        ' month.
        If PrintLastYear Then
            sThisYearFrom = Left(sODBCFromDate, 4) & Mid(sODBCFromDate, 6, 2) & Mid(sODBCFromDate, 9, 2)
            YY = Val(Mid(sThisYearFrom, 1, 4))
            YY = YY - 1
            sLastYearFrom = YY & Mid(sODBCFromDate, 6, 2) & Mid(sODBCFromDate, 9, 2)
            YY = Val(Mid(sToDate, 7, 4))
            YY = YY - 1
            ' The year is at 7-10 of sToDate in either date order, and the month and day are taken
            ' from the yyyymmdd sThisYearTo.
            sLastYearTo = YY & Mid(sThisYearTo, 5, 4)
            sODBCStartDate = Left(sLastYearFrom, 4) & "-" & Mid(sLastYearFrom, 5, 2) & "-01"
        End If

        ReadAccountsByID(AcCode, AcName, AcType, AcSubType, AcLevel, TotAcSub, MaxAcSub)
        If EscapeKeyPressed = True Then
            Exit Sub
        End If

        ' One flag per account index, set once that account's heading has been queued for the
        ' current job; the flags are cleared at each new job so every job repeats its headings.
        Dim HeadingQueued(TotAcSub) As Short

        'READ LOADING FACTORS
        If (RptNo = "JBPLS" Or RptNo = "CTPLS") And UseLoading Then
            ReDim AcLoading(MaxAcSub)
            GetLoadings(AcCode, AcLoading)
        End If

        ' An account whose code ends in 0000 names its section, and the first digit picks the
        ' slot: 4 Income, 5 Cost of Sales, 6 Expenses, 8 Other Income, 9 Other Expense. Other
        ' first digits leave the defaults.
        For N = 1 To TotAcSub
            sCrtLD = Left(AcCode(N), 1)
            sX = Right(AcCode(N), 4)
            If sX = "0000" Then
                If sCrtLD = "4" Then
                    SectionHeading(1) = AcName(N)
                End If
                If sCrtLD = "5" Then
                    SectionHeading(2) = AcName(N)
                End If
                If sCrtLD = "6" Then
                    SectionHeading(3) = AcName(N)
                End If
                If sCrtLD = "8" Then
                    SectionHeading(4) = AcName(N)
                End If
                If sCrtLD = "9" Then
                    SectionHeading(5) = AcName(N)
                End If
            End If
        Next

        sSavedODBCFromDate = sODBCFromDate
        sSavedODBCToDate = sODBCToDate
        ' The job reports read their figures now; if TotJobSub is still zero afterwards, the run
        ' ends.
        If RptNo = "JBPLM" Or RptNo = "JBPLS" Then
            Read_PLM_JournalTransactions()
            If TotJobSub = 0 Then
                iMsgR = MsgBox("No Jobs found in the data file", MsgBoxStyle.OkOnly, "No Jobs found")
                MainWrapup()
                Exit Sub
            End If
        End If
        ' Category reports copy the categories into the Job arrays so the rest of the code treats
        ' a category exactly like a job. JobHeader is N for all of them, so every category can be
        ' listed for ticking.
        If RptNo = "CTPLM" Or RptNo = "CTPLS" Then

            'Read Category file.

            CategoryDefinition = "Category"
            ReadCategoriesByID(TotCatgySub, MaxCatgySub)
            FullJobsHaveBeenRead = False
            If TotCatgySub = 0 Then
                iMsgR = MsgBox("No " & CategoryDefinition & "s found", MsgBoxStyle.OkOnly, "No " & CategoryDefinition & "s found")
                MainWrapup()
                Exit Sub
            End If

            TotJobSub = TotCatgySub
            MaxJobSub = MaxCatgySub

            ReDim JobUID(MaxJobSub)
            ReDim JobCode(MaxJobSub)
            ReDim JobName(MaxJobSub)
            ReDim JobDescr(MaxJobSub)
            ReDim JobHeader(MaxJobSub)
            ReDim JobLevel(MaxJobSub)
            ReDim JobStart(MaxJobSub)
            ReDim JobFinish(MaxJobSub)
            ReDim JobManager(MaxJobSub)
            ReDim JobParentUID(MaxJobSub)
            ReDim JobParentCode(MaxJobSub)
            ReDim JobOpBal(MaxJobSub)
            ReDim JobIsInactive(MaxJobSub)
            ReDim JobFlag(MaxJobSub)
            ReDim JobIsActive(MaxJobSub)

            For I = 1 To TotCatgySub
                JobUID(I) = CatgyUID(I)
                JobCode(I) = CatgyCode(I)
                JobName(I) = CatgyName(I)
                JobDescr(I) = CatgyDescr(I)
                JobHeader(I) = "N"
                JobIsInactive(I) = CatgyIsInactive(I)
            Next

        End If

        'SET PRINT DEFAULTS
        If RptNo = "JBPLS" Or RptNo = "CTPLS" Then
            ' Sales divisors for the percentages: three per-job sums for the single-period
            ' reports, or a month-by-job table plus two per-job sums for the monthly ones.
            ReDim JobPeriodSalesPLS(MaxJobSub)
            ReDim JobYtdSalesPLS(MaxJobSub)
            ReDim JobLastYearSalesPLS(MaxJobSub)
        End If
        If RptNo = "JBPLM" Or RptNo = "CTPLM" Then
            ReDim JobMthSalesPLM(12, MaxJobSub)
            ReDim JobYtdSalesPLM(MaxJobSub)
            ReDim JobLastYtdSalesPLM(MaxJobSub)
        End If

        'DISPLAY "PLM REPORT SELECTION CRITERIA" SCREEN
        ReDim AryTBItemSelected(TotJobSub)
        ReDim TickBoxUID(TotJobSub)
        FilterTickBoxes.LstGroup.Items.Clear()
        TotalSub = TotJobSub
        If RptNo = "JBPLS" Or RptNo = "JBPLM" Then
            TotalSub = TotCatgySub
        End If
        LongestJobCode = 0
        NbrItems = 0
        ' Lists every job that is not a header and, in the job reports, is active, showing the
        ' code and name. Each list item carries its job index, and TickBoxUID is filled at that
        ' same index.
        For JobSub = 1 To TotJobSub
            If JobHeader(JobSub) <> "Y" Then
                Okay = True
                If RptNo = "JBPLS" Or RptNo = "JBPLM" Then
                    If Not JobIsActive(JobSub) Then
                        Okay = False
                    End If
                End If
                If Okay Then
                    sX = JobCode(JobSub)
                    sX = sX & "   " & JobName(JobSub)
                    FilterTickBoxes.LstGroup.Items.Add(New DataTransfer.CLstItem(sX, JobSub))
                    TickBoxUID(JobSub) = JobUID(JobSub)
                    NbrItems += 1
                End If
            End If
        Next

        FilterTickBoxes.TotTBSub = TotJobSub

        ' With nothing to list, the run ends here.
        If NbrItems = 0 Then
            iMsgR = MsgBox("No Jobs found in the date range specified", MsgBoxStyle.OkOnly, "No Jobs found")
            Exit Sub
        End If

        ' Every item starts unticked before the dialog loads.
        For I = 0 To FilterTickBoxes.LstGroup.Items.Count - 1
            FilterTickBoxes.LstGroup.SetItemChecked(I, False)
        Next I

        FilterTickBoxes.CurrentArray = "JBPLM"
        FilterTickBoxes.Text = JobDefinition
        sX = "Select your " & JobDefinition
        If Consolidate <> 0 Then
            sX = sX & " for Consolidation"
        End If
        If RptNo = "CTPLM" Or RptNo = "CTPLS" Then
            sX = "Select your Categories"
        End If
        FilterTickBoxes.LblHeading.Text = sX
        FilterTickBoxes.CanPreSelect = True
        FilterTickBoxes.Showing = True
        FilterTickBoxes.FilterTickBoxes_Load(Nothing, New System.EventArgs())

        FilterTickBoxes.ShowDialog()
        FilterTickBoxes.Dispose()

        If ExitOkay = False Then
            MainWrapup()
            Exit Sub
        End If

        ' With exactly one job ticked, each job gets its own sheet and sSelectedJob holds its
        ' code. That keeps the bold job row out of the sheet and puts the job into the sheet
        ' heading instead.
        If NbrSelected = 1 Then
            NewPageFlag = True
            For JobSub = 1 To TotJobSub
                If AryTBItemSelected(JobSub) Then sSelectedJob = JobCode(JobSub)
            Next
        End If

        ' A consolidated run asks for its own heading text and reports under the job code CONS.
        If Consolidate Then
            ReportUserName.ShowDialog()
            sCrtJobName = ConsolidateReportHeading
            ReportUserName.Dispose()
            If Not ExitOkay Then
                MainWrapup()
                Exit Sub
            End If
            sCrtJobCode = "CONS"

        End If

        ' Months from FstMthPd to LstMthPd, wrapping after December: 11 to 2 gives 12 - 11 + 1 + 2
        ' = 4, so Nov, Dec, Jan and Feb are then marked in ValidMth.
        If LstMthPd >= FstMthPd Then
            NbrValidMths = LstMthPd - FstMthPd + 1
        Else
            NbrValidMths = 12 - FstMthPd + 1 + LstMthPd
        End If

        M = FstMthPd - 1
        For I = 1 To 12
            M += 1
            If M > 12 Then
                M = 1
            End If
            If I <= NbrValidMths Then
                ValidMth(M) = True
            End If
        Next I

        ' Weekly mode reuses the 12 month slots for week-ending dates in yyyymmdd form, with
        ' WeekEnd(0) holding the start. The first week ends six days after the start date (day
        ' minus 1, plus 7). DateSerial rolls day overflow into the next month, so the 28th of a
        ' 31-day month gives the 3rd of the next month. The week slots replace the months marked
        ' above, and only they are counted.
        If (RptNo = "JBPLM" Or RptNo = "CTPLM") And ColumnsWeekly = True Then
            sTxt = sThisYearFrom
            WeekEnd(0) = sThisYearFrom
            ReDim ValidMth(12)
            NbrValidMths = 0
            ' At most twelve week slots are made, so a range longer than twelve weeks keeps only
            ' its first twelve.
            For iSub = 1 To 12
                DDV = Val(Right(sTxt, 2))
                MMV = Val(Mid(sTxt, 5, 2))
                YYV = Val(Left(sTxt, 4))
                If iSub = 1 Then
                    DDV = DDV - 1
                End If
                sX = DateSerial(YYV, MMV, DDV + 7)
                FixdateNZ(sX, BadDate)

                If WinDateFormat = "DMY" Then FlipDateNZ(sX) Else FlipDateUS(sX)
                sX = "20" & sX
                ' When the next week end passes the end date, the last slot is filled a day at a
                ' time from the previous week end, and the scan stops. From 20240301 to 20240320
                ' the weeks end on 20240307 and 20240314. The next would be 20240321, so the days
                ' 15 to 20 are tried and 20240320 becomes the third and last slot.
                If sX > sToYMD Then
                    sTxt = WeekEnd(iSub - 1)
                    For L = 1 To 7
                        DDV = Val(Right(sTxt, 2))
                        MMV = Val(Mid(sTxt, 5, 2))
                        YYV = Val(Left(sTxt, 4))
                        sX = DateSerial(YYV, MMV, DDV + 1)
                        FixdateNZ(sX, BadDate)

                        If WinDateFormat = "DMY" Then FlipDateNZ(sX) Else FlipDateUS(sX)
                        sX = "20" & sX
                        If sX <= sToYMD Then
                            WeekEnd(iSub) = sX
                            ValidMth(iSub) = True
                        Else
                            Exit For
                        End If
                        sTxt = sX
                    Next L
                    Exit For
                Else
                    WeekEnd(iSub) = sX
                    ValidMth(iSub) = True
                End If
                sTxt = sX
            Next iSub
            For I = 1 To 12
                If WeekEnd(I) <> "" Then
                    NbrValidMths += 1
                End If
            Next I
        End If

        ' Detail accounts are indented by three spaces unless the preference turns indents off.
        If Preferences.NoAccountIndents <> 0 Then
            sAcInDent = ""
        Else
            sAcInDent = Space(3)
        End If

        'Set printing point size and number of characters to report

        ActNameLen = 25
        ' Body font defaults to 9, and the monthly reports force 8. If no page length is set yet,
        ' the font picks the portrait and landscape line counts, five lines fewer per point: 8
        ' gives 75 and 58, 12 gives 55 and 38.
        If BodyFont = 0 Then BodyFont = 9

        If RptNo = "JBPLM" Or RptNo = "CTPLM" Then
            BodyFont = 8
        End If

        If PTLines = 0 Then
            If BodyFont = 7 Then
                PTLines = 80
                LSLines = 63
            End If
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
            If BodyFont = 11 Then
                PTLines = 60
                LSLines = 43
            End If
            If BodyFont = 12 Then
                PTLines = 55
                LSLines = 38
            End If

        End If

        ' The category reports read the whole category register through the API before using any
        ' record. The pages are followed through NextPageLink until it is Nothing, and all items
        ' go into one collection. A failure shows the interpreted error and ends the run.
        If RptNo = "CTPLM" Or RptNo = "CTPLS" Then

            JnlRecsRead = 0
            RecCount = 0

            ReadingDBase.Msg.Text = "Requesting Category transactions ..."
            ReadingDBase.Show()

            Dim api As New MYOB.AccountRight.SDK.Services.GeneralLedger.CategoryRegisterService(APIConfig, Nothing, APITokens)
            Dim fullData As New Collection
            Dim pr As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.CategoryRegister)
            Try
                pr = api.GetRange(APIDataFile, "", APICredentials, Nothing)
                For Each tt In pr.Items
                    fullData.Add(tt)
                Next
                While pr.NextPageLink IsNot Nothing
                    pr = api.GetRange(APIDataFile, pr.NextPageLink.Query, APICredentials, Nothing)
                    For Each tt In pr.Items
                        fullData.Add(tt)
                    Next
                End While

            Catch ex As Exception
                sX = "Error while reading Category transactions: " & vbNewLine
                sX += InterpretMYOBException(ex)
                iMsgR = MsgBox(sX)
                ReadingDBase.Close()
                Okay = False
                MainWrapup()
                Exit Sub
            End Try

            RecCount = 0

            ' Each register record gives a category, an account, a month and year, and an activity
            ' amount.
            For Each tr As MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.CategoryRegister In fullData

                If RecCount = 0 Then
                    Progress.PBar.Minimum = 0
                    Progress.PBar.Maximum = fullData.Count
                    Progress.Text = "Reading transaction details ..."
                    Progress.Show()
                    ProgressShowing = True
                End If

                Okay = True

                ' Job index of the record's category, left at 0 when the category is not among
                ' those read.
                sCrtJobCode = tr.Category.DisplayID
                JobSub = 0
                For I = 1 To TotCatgySub
                    If JobCode(I) = sCrtJobCode Then
                        JobSub = I
                        Exit For
                    End If
                Next I

                AmtV = tr.Activity
                DebitV = 0
                CreditV = 0
                IsCreditValue = False
                sCrtAcCode = tr.Account.DisplayID
                sX = Left(sCrtAcCode, 1)
                If sX < "4" Then
                    Okay = False
                End If
                MM = tr.Month
                YY = tr.Year

                ' Month and year are joined as yyyymm, with the month padded: 2024 and 3 give
                ' 202403. A month passes if it falls from the start of the financial year, or from
                ' last year's start when last year prints, up to the end month. Records with zero
                ' activity are skipped.
                sMM = MM
                If Len(sMM) = 1 Then
                    sMM = "0" & sMM
                End If
                sYY = YY
                sX = sYY & sMM
                Okay = False
                If Not PrintLastYear Then
                    sX1 = Left(sStartYMD, 6)
                    sX2 = Left(sThisYearTo, 6)
                    If sX >= sX1 And sX <= sX2 Then
                        Okay = True
                    End If
                Else
                    sX1 = Left(sLastYearFrom, 6)
                    sX2 = Left(sThisYearTo, 6)
                    If sX >= sX1 And sX <= sX2 Then
                        Okay = True
                    End If
                End If

                If Okay = True And AmtV <> 0 Then
                    ' The first of the transaction month is assembled in the Windows date order,
                    ' as dd/mm/yyyy or mm/dd/yyyy like the journal dates, and then as yyyy-mm-dd.
                    sXDate = "01/" & sMM & "/" & sYY
                    If WinDateFormat <> "DMY" Then sXDate = sMM & "/01/" & sYY
                    sXThisDate = sYY & "-" & sMM & "-01"
                    ' Called with no arguments, after JobSub, sCrtAcCode, AmtV and the date
                    ' strings have been set for this record.
                    UpdateJobValues()
                End If
NoCategoryTrans:
                ' Progress advances per record, DoEvents keeps the window responding, and Escape
                ' stops the loop; the run then ends without output.
                RecCount = RecCount + 1
                Progress.PBar.Value = RecCount
                System.Windows.Forms.Application.DoEvents()
                If EscapeKeyPressed Then Exit For
            Next

            ReadingDBase.Close()
            If ProgressShowing Then
                Progress.Hide()
                Progress.Close()
                ProgressShowing = False
            End If

            If EscapeKeyPressed Then
                Exit Sub
            End If

        End If

        'Modify jobs to be combined, if requested
        If CombineSubCodes <> 0 Then

            ' A ticked job whose code contains a dash is folded into the job named by the text
            ' after the first dash, so ABC-100 goes into job 100. If no such job exists, a new one
            ' is added whose code is the last job's code plus one: 250 gives 251. Source rows keep
            ' their values, but the sort later keeps only rows of jobs marked COMBO. The For bound
            ' is read once, so rows added during the loop are not visited again.
            For iSub = 1 To TotArySub
                JobSub = AryJobSub(iSub)
                If Not AryTBItemSelected(JobSub) Then
                    Continue For
                End If
                AcSub = AryAcSub(iSub)
                N = InStr(JobCode(JobSub), "-")
                If N > 0 Then
                    sX = Mid(JobCode(JobSub), N + 1)
                    sCrtJobCode = sX
                    sCrtJobName = JobName(JobSub)
                    JobSub = 0
                    For J = 1 To TotJobSub
                        If JobCode(J) = sX Then
                            JobSub = J
                            Exit For
                        End If
                    Next J
                    If JobSub = 0 Then
                        sCrtJobCode = JobCode(TotJobSub) + 1
                        AddNewCombinedJob(sCrtJobCode, sCrtJobName)
                        JobSub = TotJobSub
                    End If
                    AcSub = AryAcSub(iSub)
                    sCrtAcCode = AcCode(AcSub)
                    HeadingLine = 0
                    TotalLine = 0
                    ' JobSub and AcSub are set to the target job and the same account first. The
                    ' row returned in ArySub then receives the source row's period, month and
                    ' last-year figures.
                    JBPLM_FindArraySub(ArySub)
                    AryCrtPd(ArySub) = AryCrtPd(ArySub) + AryCrtPd(iSub)
                    For I = 1 To 12
                        AryAct12Mths(I, ArySub) = AryAct12Mths(I, ArySub) + AryAct12Mths(I, iSub)
                        AryLastYear(I, ArySub) = AryLastYear(I, ArySub) + AryLastYear(I, iSub)
                    Next
                    'Use manager member to indicate that sub totals are needed for the job,
                    'even if only 1 account found
                    JobManager(JobSub) = "COMBO"
                End If
            Next iSub
        End If

        ' Consolidating folds the rows of the other ticked jobs into those of the first ticked
        ' job, account by account, so every account prints once. The folded rows are emptied.
        If Consolidate Then
            J = 0
            For iSub = 1 To TotArySub
                JobSub = AryJobSub(iSub)
                If Not AryTBItemSelected(JobSub) Then Continue For
                ' J holds the first ticked job met in row order. That job's own rows are skipped,
                ' and each other ticked row adds into J's row for the same account. For example,
                ' with jobs 3 and 7 ticked and job 3 met first, a job 7 row for an account adds
                ' into job 3's row for that account and is zeroed, so the sort later drops it.
                If J = 0 Then J = JobSub
                If JobSub = J Then Continue For
                JobSub = J
                AcSub = AryAcSub(iSub)
                HeadingLine = 0
                TotalLine = 0
                JBPLM_FindArraySub(ArySub)
                AryCrtPd(ArySub) = AryCrtPd(ArySub) + AryCrtPd(iSub)
                AryCrtPd(iSub) = 0
                For I = 1 To 12
                    AryAct12Mths(I, ArySub) = AryAct12Mths(I, ArySub) + AryAct12Mths(I, iSub)
                    AryLastYear(I, ArySub) = AryLastYear(I, ArySub) + AryLastYear(I, iSub)
                    AryAct12Mths(I, iSub) = 0
                    AryLastYear(I, iSub) = 0
                Next
            Next iSub
        End If

        ' Find the Starting and Ending month
        If RptNo = "JBPLM" Or RptNo = "CTPLM" Then
            ' The monthly column count is taken from the month span here, and weekly columns keep
            ' the count of week ends. The ValueCol and PercentageCol arrays are sized from it.
            If ColumnsWeekly Then
                ' Counted with the week ends above.
            ElseIf LstMthPd >= FstMthPd Then
                NbrValidMths = LstMthPd - FstMthPd + 1
            Else
                NbrValidMths = 12 - FstMthPd + 1 + LstMthPd
            End If

            NbrWdth = 10
            'Define column positions for printing or Excel

            RptLines = LSLines
            PrnOrient = ePrtOrient.Landscape
            'Excel Column letter constants
            AcCodeCol = "A"
            AccountCol = "B"
            LAccount = AccountCol
            ' sX holds sheet column letters in two-character slots, with single letters padded by
            ' a leading space. Slot k starts at character 2k - 1, so NextCol 5 gives C. Each month
            ' takes one column, or two with percentages. The total follows, then its percentage,
            ' then last year and its percentage. Twelve months without percentages fill C to N
            ' with the total in O; with percentages the months fill C to Z and the total lands in
            ' AA.
            sX = " A B C D E F G H I J K L M N O P Q R S T U V W X Y ZAAABACADAEAFAGAHAIAJAK"
            ReDim ValueCol(NbrValidMths + 1)
            ReDim PercentageCol(NbrValidMths + 1)
            NextCol = 5
            N = 0
            MthNbr = FstMthPd - 1
            For I = 1 To 12
                N += 1
                If N > NbrValidMths Then
                    Exit For
                End If
                MthNbr += 1
                If MthNbr > 12 Then
                    MthNbr = 1
                End If
                ' In weekly mode the slot number is the column number itself, since WeekEnd(N) is
                ' the N-th column.
                If ColumnsWeekly Then MthNbr = N
                ValidMth(MthNbr) = True
                ' Maps a calendar month, or a week slot to itself, to its column slot. With
                ' FstMthPd 7, July goes to slot 1 and June to slot 12.
                ValidMthColNbr(MthNbr) = N
                ValueCol(N) = LTrim(Mid(sX, NextCol, 2))
                NextCol = NextCol + 2
                If IncludePercentCols = True Then
                    PercentageCol(N) = LTrim(Mid(sX, NextCol, 2))
                    NextCol = NextCol + 2
                End If
            Next I


            TotalCol = LTrim(Mid(sX, NextCol, 2))
            NextCol = NextCol + 2
            sRightCol = TotalCol
            If IncludePercentCols = True Then
                TotalPCCol = LTrim(Mid(sX, NextCol, 2))
                NextCol = NextCol + 2
                sRightCol = TotalPCCol
            End If

            If PrintLastYear Then
                LastYearCol = LTrim(Mid(sX, NextCol, 2))
                NextCol = NextCol + 2
                sRightCol = LastYearCol
                If IncludePercentCols = True Then
                    LastYearPCCol = LTrim(Mid(sX, NextCol, 2))
                    NextCol = NextCol + 2
                    sRightCol = LastYearPCCol
                End If
            End If

        End If

        ' The single-period reports use fixed letters: code A, account B, period C. Percentage,
        ' year-to-date or last-year, and loading columns follow as the options require; year to
        ' date and last year share one letter. sRightCol ends up as the last used column, and
        ' these reports are portrait with the portrait line count.
        If RptNo = "JBPLS" Or RptNo = "CTPLS" Then
            If IncludePercentCols = True Then
                NbrWdth = 14
                AcCodeCol = "A"
                AccountCol = "B"
                ActPdCol = "C"
                ActPdPcntCol = "D"
                sRightCol = ActPdPcntCol
                If PrintYTD Or PrintLastYear Then
                    ActYtdCol = "E"
                    LastYearCol = "E"
                    ActYtdPcntCol = "F"
                    sRightCol = ActYtdPcntCol
                End If
            Else
                NbrWdth = 14
                AcCodeCol = "A"
                AccountCol = "B"
                ActPdCol = "C"
                sRightCol = ActPdCol
                If PrintYTD Or PrintLastYear Then
                    ActYtdCol = "D"
                    LastYearCol = "D"
                    sRightCol = ActYtdCol
                    If UseLoading Then
                        LoadingCol = "E"
                        sRightCol = LoadingCol
                    End If
                Else
                    If UseLoading Then
                        LoadingCol = "D"
                        sRightCol = LoadingCol
                    End If
                End If
            End If
            RptLines = PTLines
            PrnOrient = ePrtOrient.Portrait
        End If

        'ERROR CHECK
        If TotArySub = 0 Then
            sTxt = "No output to print for Report "
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")
            MainWrapup()
            Exit Sub
        End If

        'SORT THE ARRAY BY JOBS ACCOUNT CODE
        SortLen = 25
        TotSortSub = 0             'First set the total array elements copied to zero
        ReDim SortArray(TotArySub)
        SortSub = 0
        For ArySub = 1 To TotArySub
            Okay = True
            JobSub = AryJobSub(ArySub)
            If Not AryTBItemSelected(JobSub) Then
                Continue For
            End If
            If Consolidate Then
                sXJob = "CONS"
            Else
                sXJob = UCase(JobCode(JobSub))
            End If

            ' A row is kept only when its twelve months, plus last year's twelve when last year
            ' prints, do not sum to zero. When sub-codes are combined, its job must also be marked
            ' COMBO.
            TotV = 0
            For I = 1 To 12
                TotV = TotV + AryAct12Mths(I, ArySub)
                If PrintLastYear Then
                    TotV = TotV + AryLastYear(I, ArySub)
                End If
            Next I
            If CombineSubCodes And JobManager(JobSub) <> "COMBO" Then
                Okay = False
            End If
            sX = AcType(AcSub)

            If TotV <> 0 And Okay Then

                AcSub = AryAcSub(ArySub)
                sCrtAcCode = AcCode(AcSub)
                sXSub = ArySub
                TotSortSub = TotSortSub + 1
                SortArray(TotSortSub) = Space(SortLen)
                Mid$(SortArray(TotSortSub), 1, 15) = sXJob
                Mid$(SortArray(TotSortSub), 16, 6) = sCrtAcCode
                Mid$(SortArray(TotSortSub), 22, 4) = sXSub
                ' For income rows with percentages on, the divisors are built from all twelve
                ' months, starting at FirstMonthForReporting. The single-period period sum counts
                ' only months in ValidMth, while year to date and last year take every month. The
                ' monthly table keeps each month separate.
                If IncludePercentCols And Left(sCrtAcCode, 1) = "4" Then
                    MthNbr = FirstMonthForReporting - 1
                    TotV = 0
                    For iNbr = 1 To 12
                        MthNbr += 1
                        If MthNbr = 13 Then
                            MthNbr = 1
                        End If
                        TotV = AryAct12Mths(MthNbr, ArySub)
                        If RptNo = "JBPLS" Or RptNo = "CTPLS" Then
                            If ValidMth(MthNbr) Then
                                JobPeriodSalesPLS(JobSub) += TotV
                            End If
                            JobYtdSalesPLS(JobSub) += TotV
                            JobLastYearSalesPLS(JobSub) += AryLastYear(MthNbr, ArySub)
                        End If
                        If RptNo = "JBPLM" Or RptNo = "CTPLM" Then
                            JobMthSalesPLM(MthNbr, JobSub) += TotV
                            JobYtdSalesPLM(JobSub) += TotV
                            JobLastYtdSalesPLM(JobSub) += AryLastYear(MthNbr, ArySub)
                        End If
                    Next iNbr
                End If
            End If
        Next ArySub

        QSort(SortArray, 1, TotSortSub, sSortOrder)

        'CREATE EXCEL WORKBOOK
        OutputFileType = "EXCEL"
        ExcelFile = True
        ' Output always goes to an Excel file; if no file is chosen, the run ends.
        GetOutputFileName(ExitOkay, OutputFileType)
        If ExitOkay Then
            PrintToPrinter = False
            PrintToFile = True
            ExcelFile = True
            ExcelOutputFile = True
        Else
            Exit Sub
        End If
        NeedNewFile = True

        ' The monthly reports open the workbook in landscape (L) and the others in portrait (P).
        If RptNo = "JBPLM" Or RptNo = "CTPLM" Then
            sX = "L"
            If IncludePercentCols Then
                sX = "L"
            End If
            If NbrMthsYtd > 6 Then
                sX = "L"
            End If

            OpenExcelFile(XLAPP, XLWB, XLWS, sX)
        Else
            OpenExcelFile(XLAPP, XLWB, XLWS, "P")
        End If

        XLRow = 1
        ExcelFile = True

FinishPrinting:

        ShowPrtDialog = False

        ' Writing loop, one pass per sort key in sorted order. A change of job code closes the
        ' previous job's totals, starts a sheet or a job row, and clears the totals. Then the
        ' account's missing headings are queued and written, its values are written and added to
        ' the totals, and the Last values are kept for the next pass.
        SortSub = 0
        Do
            SortSub += 1
            If SortSub > TotSortSub Then
                Finished = True
                Exit Do
            End If

            sCrtJobCode = RTrim(Left(SortArray(SortSub), 15))
            'Check to see if unregistered version's report limit has been reached.
            If RunMode <> "Reg" And SortSub > 15 And Not Lorlaro Then
                sX = "Printing ceased for unregistered version"

                XLRow += 1
                XLWS.Cells(XLRow, "A").Value = sX
                PrtCancelled = True
                Exit Do
            End If
            Okay = True

SkipPrt:

            If Okay Then
                If SortSub = 1 And PrintToFile Then
                    Progress.PBar.Minimum = 0
                    Progress.PBar.Maximum = TotSortSub
                    Progress.Text = "Writing to Excel ..."
                    Progress.Show()
                    ProgressShowing = True
                End If
                ' The row index and the account code are read back out of the key; the account
                ' code's first digit is its section.
                ArySub = Mid$(SortArray(SortSub), 22, 4)
                sCrtAcCode = Mid$(SortArray(SortSub), 16, 6)
                sCrtAcType = Left(sCrtAcCode, 1)
                CrtAcSub = AryAcSub(ArySub)
                sCrtAcName = AcName(CrtAcSub)
                CrtAcLevel = AcLevel(CrtAcSub)
                HeadingLine = AryHdgLine(ArySub)
                TotalLine = AryTotLine(ArySub)
                If UseLoading Then
                    CrtLoading = AcLoading(CrtAcSub)
                End If
                CrtJobSub = AryJobSub(ArySub)
                If Consolidate Then
                    sCrtJobName = "Consolidated "
                Else
                    sCrtJobName = JobName(CrtJobSub)
                End If

                ' A new job code starts a new job; the closing of the previous job below runs only
                ' when there was one.
                If sCrtJobCode <> sLastJobCode Then
                    If sLastJobCode <> "" Then
                        sX = sCrtAcName
                        ' Open parent groups get their total rows from the deepest level up to
                        ' level 2, or at PrintLevel only when sub-totals are excluded. A level is
                        ' closed when the section changed (N = 1), or when its heading was written
                        ' and still owes a total (N = 2). Two NewSubTotalLine calls follow; the
                        ' second has sLastAcType set to P and NeedRGB on.
                        If LastAcParentCode <> "" Then
                            If ExcludeSubTotals = False Then
                                If LastAcParentCode <> "" Then
                                    For CrtLevel = LastParentAcLevel To 2 Step -1
                                        N = 0
                                        If sCrtAcType <> sLastAcType Then N = 1
                                        If CrtParentAcLevel <= PrintLevel And LastHeadingPrinted(CrtLevel) And LastHeadingNeedsTotal(CrtLevel) Then
                                            N = 2
                                        End If
                                        If N = 1 Or N = 2 Then
                                            PrintLevelTotals()
                                            LastHeadingPrinted(CrtLevel) = False
                                            LastHeadingNeedsTotal(CrtLevel) = False
                                        End If
                                    Next
                                End If
                            Else
                                If CrtParentAcLevel <= PrintLevel And LastHeadingPrinted(PrintLevel) And LastHeadingNeedsTotal(PrintLevel) Then
                                    PrintLevelTotals()
                                    LastHeadingPrinted(PrintLevel) = False
                                End If
                            End If
                        End If
                        If FoundType4 = 0 And FoundType5 = 0 And FoundType8 = 0 And FoundType9 = 0 Then
                            NeedRGB = True
                        End If
                        NewSubTotalLine()
                        sLastAcType = "P"
                        NeedRGB = True
                        NewSubTotalLine()
                        sLastAcType = ""
                    End If

                    If Consolidate Then
                        sCrtJobName = "Consolidated "
                    End If

                    ' With a sheet per job, every job after the first gets a new sheet. When
                    ' printing to a printer, a new page also starts within ten lines of the page
                    ' end. DoNewPage then writes the heading and column titles.
                    If NewPageFlag And SomethingPrinted Then
                        PageNbr = 0
                        NewPage = True
                        NeedHdg = True
                    ElseIf PrintToPrinter And TotLines >= RptLines - 10 Then
                        NewPage = True
                    End If

                    If NewPage Or NeedHdg Then

                        DoNewPage()

                    End If
                    If PrtCancelled Then

                    Else

                        ' When several jobs share a sheet, each job starts with a bold row of its
                        ' code and name. The leading apostrophe makes Excel keep the code as text.
                        If Not NewPageFlag And Not Consolidate And sSelectedJob = "" Then
                            XLWS.Cells(XLRow, AcCodeCol).Font.Bold = True
                            XLWS.Cells(XLRow, AccountCol).Font.Bold = True
                            XLWS.Cells(XLRow, AcCodeCol).Value = "'" & sCrtJobCode
                            XLWS.Cells(XLRow, AccountCol).Value = sCrtJobName
                            XLRow += 1
                            TotLines += 1
                        End If

                        ' Everything accumulated for the previous job is cleared so the new job's
                        ' totals start from zero. HeadingQueued is cleared too, so the new job
                        ' writes its headings again.
                        sLastJobCode = sCrtJobCode
                        JobsFound = JobsFound + 1
                        PrintingGP = False
                        NeedRGB = False
                        For I = 1 To TotAcSub
                            HeadingQueued(I) = 0
                        Next
                        sLastAcType = ""

                        For I = 1 To 13
                            GrandTot(I) = 0
                        Next

                        For I = 1 To 13
                            GroupTot(I) = 0
                        Next

                        For I = 1 To 13
                            SubTot(I) = 0
                        Next

                        For I = 1 To 3
                            LevelTotalPd(I) = 0
                            LevelTotalYtd(I) = 0
                            LevelTotalLastYr(I) = 0
                            LastHeadingPrinted(I) = False
                            LastHeadingNeedsTotal(I) = False
                            For iNbr = 1 To 12
                                PLMLevelTotal(I, iNbr) = 0
                            Next
                            PLMLevelLastYear(I) = 0
                        Next

                        For I = 1 To 13
                            PLMIncome(I) = 0
                            PLMCostSales(I) = 0
                            PLMExpenses(I) = 0
                            PLMOtherInc(I) = 0
                            PLMOtherExp(I) = 0
                            PLMIncomeLastYear = 0
                            PLMCostSalesLastYear = 0
                            PLMExpensesLastYear = 0
                            PLMOtherIncLastYear = 0
                            PLMOtherExpLastYear = 0
                        Next

                        PLMGroupTotLastYear = 0
                        PLMGrandTotLastYear = 0
                        PLSIncomePD = 0
                        PLSCostSalesPD = 0
                        PLSExpensesPD = 0
                        PLSOtherIncPD = 0
                        PLSOtherExpPD = 0
                        PLSIncomeYTD = 0
                        PLSCostSalesYTD = 0
                        PLSExpensesYTD = 0
                        PLSOtherIncYTD = 0
                        PLSOtherExpYTD = 0
                        PLSIncomeLastYr = 0
                        PLSCostSalesLastYr = 0
                        PLSExpensesLastYr = 0
                        PLSOtherIncLastYr = 0
                        PLSOtherExpLastYr = 0
                        PLSGroupTotActPd = 0
                        PLSGroupTotActYtd = 0
                        PLSGroupTotActLastYr = 0
                        PLSGrandTotActPd = 0
                        PLSGrandTotActYtd = 0
                        PLSGrandTotActLastYr = 0
                        SubTotActPd = 0
                        SubTotActYtd = 0
                        SubTotLastYear = 0
                        FoundType4 = 0
                        FoundType5 = 0
                        FoundType6 = 0
                        FoundType8 = 0
                        FoundType9 = 0
                        JobJustPrinted = True
                        LastAcParentCode = ""
                        LastAcLevel = 0
                    End If

                    If PrtCancelled Then
                        GoTo SkipArraySub
                    End If
                End If
NextSortArraySub:
                'Write Heading (with sub-headings)
                sX = sCrtAcName

                ' Walks up from the account through its parents. Each ancestor not yet queued for
                ' this job is stored at its own level in HeadingCode, HeadingName and
                ' HeadingNeeded and marked queued, until a level-1 ancestor is queued. The walk
                ' needs every parent code to be present in AcCode. For example, the first account
                ' under parent P (level 2, below G at level 1) queues P and G, and the next
                ' account under P stops at once.
                K = CrtAcSub

LoopBack:
                CrtAcParentCode = (AcParentCode(K))
                ParentAcSub = BinarySearch(AcCode, CrtAcParentCode, TotAcSub)
                CrtParentAcLevel = AcLevel(ParentAcSub)

                For I = 1 To TotAcSub
                    If AcCode(I) = CrtAcParentCode Then
                        If HeadingQueued(I) = 0 Then
                            J = AcLevel(I)
                            HeadingCode(J) = AcCode(I)
                            HeadingName(J) = AcName(I)
                            HeadingNeeded(J) = True
                            AcSub = ParentAcSub
                            ' When an ancestor is already flagged, its own ancestors were
                            ' queued with it, so the walk stops there.
                            HeadingQueued(I) = True
                            If J <> 1 Then
                                K = I
                                GoTo LoopBack
                            End If
                        End If
                        GoTo LevelOneDone
                    End If
                Next
                GoTo LoopBack
LevelOneDone:
                ' The parent is looked up again from the account itself, because the walk above
                ' moved K and ParentAcSub; CrtParentID is the parent's account index.
                CrtAcParentCode = (AcParentCode(CrtAcSub))
                ParentAcSub = BinarySearch(AcCode, CrtAcParentCode, TotAcSub)
                CrtParentAcLevel = AcLevel(ParentAcSub)
                CrtParentID = ParentAcSub

                sX = sCrtAcName
                ' Moving into a different parent group closes the last one. Its total row is
                ' written when the section changed (N = 1), or when its heading was written and
                ' still owes a total (N = 2).
                If CrtAcParentCode <> LastAcParentCode Then
                    If Not ExcludeSubTotals Then
                        If LastAcParentCode <> "" Then
                            N = 0
                            If sCrtAcType <> sLastAcType Then N = 1
                            If CrtParentAcLevel <= PrintLevel And LastHeadingPrinted(LastParentAcLevel) And LastHeadingNeedsTotal(LastParentAcLevel) Then
                                N = 2
                            End If
                            If N = 1 Or N = 2 Then
                                CrtLevel = LastParentAcLevel ' so the correct level gets printed
                                PrintLevelTotals()
                                LastHeadingPrinted(LastParentAcLevel) = False
                                LastHeadingNeedsTotal(LastParentAcLevel) = False
                            End If
                        End If
                    End If
                End If
                ' A new section, a smaller level number than the last row, or a different parent
                ' resets the single-period totals kept for the last row's level. A new section
                ' also gets a NewSubTotalLine for the section just left.
                If sCrtAcType <> sLastAcType Or CrtAcLevel < LastAcLevel Or CrtParentID <> LastParentID Then
XTotLSTPD:
                    If sLastAcType <> "" Then
                        LevelTotalPd(LastAcLevel) = 0
                        LevelTotalYtd(LastAcLevel) = 0
                        LevelTotalLastYr(LastAcLevel) = 0
                        If sCrtAcType <> sLastAcType Then
                            NewSubTotalLine()
                            If PrtCancelled Then
                                GoTo SkipArraySub
                            End If
                        End If
                    End If

                    sLastAcType = sCrtAcType
                    sCrtAcName = AcName(CrtAcSub)
                End If

DoDetailLine:
                ' Demo mode stops once 30 lines or rows are reached and writes the notice in
                ' sCeasePrinting.
                If RunMode = "Demo" And (TotLines > 30 Or XLRow > 30) And Not Lorlaro Then
                    XLRow += 1
                    XLWS.Cells(XLRow, "A").Value = sCeasePrinting
                    PrtCancelled = True
                    GoTo SkipPrintLine
                End If

                ' An account without a name writes nothing and adds to no totals.
                If sCrtAcName = "" Then
                    GoTo SkipPrintLine
                End If
                PrintRqd = True
                If NeedHdg Or NewPage Then
                    DoNewPage()
                End If
                If PrtCancelled Then
                    GoTo SkipPrintLine
                End If


                ' Queued headings are written top level first. In the monthly reports, a heading
                ' deeper than PrintLevel is not written, and the heading at PrintLevel keeps its
                ' row, so the next output lands on that same row. The single-period reports give
                ' every queued heading a row of its own. Each written heading marks its level as
                ' owing a total.
                For N = 1 To 3
                    If HeadingNeeded(N) Then
                        If N = 1 Then
                            J = 12
                        End If
                        If N = 2 Then
                            J = 10
                        End If
                        If N = 3 Then
                            J = 8
                        End If
                        If N = 1 Then
                            XLWS.Cells(XLRow, AcCodeCol).Font.Bold = True
                            XLWS.Cells(XLRow, AccountCol).Font.Bold = True
                        End If
                        If RptNo = "JBPLM" Or RptNo = "CTPLM" Then
                            If N <= PrintLevel Then
                                XLWS.Cells(XLRow, AcCodeCol).Value = "'" & HeadingCode(N)
                                XLWS.Cells(XLRow, AccountCol).Value = HeadingName(N)

                            End If
                            If N < PrintLevel Then
                                XLRow += 1
                            End If
                        Else
                            XLWS.Cells(XLRow, AcCodeCol).Value = "'" & HeadingCode(N)
                            XLWS.Cells(XLRow, AccountCol).Value = HeadingName(N)

                            XLRow += 1
                        End If
                        XLWS.Cells(XLRow, AcCodeCol).Font.Bold = False
                        HeadingNeeded(N) = False
                        LastHeadingPrinted(N) = True
                        LastHeadingNeedsTotal(N) = True
                        SomethingPrinted = True
                    End If
                Next N

                ' The monthly reports write the account's code and name only at or above
                ' PrintLevel, while the single-period reports always write them. Only detail
                ' accounts are indented.
                Okay = False
                If RptNo = "JBPLM" Or RptNo = "CTPLM" Then
                    If CrtAcLevel <= PrintLevel Then
                        Okay = True
                    End If
                Else
                    Okay = True
                End If

                If Okay Then
                    LineTot = 0

                    For I = 1 To 12
                        LineTot = LineTot + AryAct12Mths(I, ArySub)
                    Next
                    N = 0
                    If AcType(CrtAcSub) <> "D" Then
                        sInDent = ""
                        If HeadingLine Then N = 1
                    Else
                        sInDent = sAcInDent
                    End If
                    sCrtAcName = AcName(CrtAcSub)

                    XLWS.Cells(XLRow, AcCodeCol).Value = "'" & AcCode(CrtAcSub)
                    XLWS.Cells(XLRow, AccountCol).Value = sInDent & sCrtAcName

                End If

                ' Twelve slots are visited from FstMthYtd, or week slots 1 to 12 in weekly mode,
                ' and zero months are skipped. Only months in ValidMth are loaded, written to
                ' their column, and added to TotV and the group, level and section totals. TotYTD
                ' adds every non-zero month, in the range or not, and fills the Year to Date
                ' column. TotV is the base of that column's percentage.
                If RptNo = "JBPLM" Or RptNo = "CTPLM" Then

                    MthNbr = FstMthYtd - 1
                    TotV = 0
                    TotYTD = 0
                    For iNbr = 1 To 12
                        If ColumnsWeekly Then
                            MthNbr = iNbr
                        Else
                            MthNbr += 1
                            If MthNbr = 13 Then
                                MthNbr = 1
                            End If
                        End If
                        V = AryAct12Mths(MthNbr, ArySub)
                        If V = 0 Then
                            GoTo SkipMth
                        End If
                        If ValidMth(MthNbr) Then

                            ' Loading raises the value by its percent: 200 with a loading of 10
                            ' becomes 200 × 1.1 = 220.
                            If UseLoading And CrtLoading <> 0 Then
                                V = V * (1 + CrtLoading / 100)
                                Roundup(V, 2)
                            End If

                            TotV += V
                            If CrtAcLevel <= PrintLevel Then
                                FmtStr = Str(V)
                                If IncludeCents = True Then
                                    FmtDecimals = 2
                                Else
                                    FmtDecimals = -1
                                End If
                                PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                                ColNbr = ValidMthColNbr(MthNbr)
                                XLWS.Cells(XLRow, ValueCol(ColNbr)).Value = FmtStr
                                ' The month percentage is the account's unloaded month value over
                                ' the job's income for that month: 250 against 1000 gives 25. A
                                ' zero on either side writes a zero percentage, or nothing when
                                ' zero values are shown as spaces.
                                If IncludePercentCols Then
                                    AmtV = AryAct12Mths(MthNbr, ArySub)
                                    TotSales = JobMthSalesPLM(MthNbr, CrtJobSub)
                                    If AmtV <> 0 And TotSales <> 0 Then
                                        Pcnt = (AmtV / TotSales) * 100
                                        FmtStr = LTrim(Str(Pcnt))
                                        PreparePercent(FmtStr)
                                        sMthPC = Space(6) & FmtStr
                                    Else
                                        FmtStr = "0"
                                        PreparePercent(FmtStr)
                                        sMthPC = FmtStr
                                        If SpacesforZeroValues <> 0 Then
                                            sMthPC = ""
                                        End If
                                    End If
                                    XLWS.Cells(XLRow, PercentageCol(ColNbr)).Value = sMthPC
                                End If
                            End If

                            PLSGroupTotActPd = PLSGroupTotActPd + V
                            PLSGroupTotActYtd = PLSGroupTotActYtd + V
                            GroupTot(MthNbr) = GroupTot(MthNbr) + V

                            ' The month value is added to every level above the account, so a
                            ' level-3 account adds to levels 2 and 1. The section totals take the
                            ' unloaded month value, with slot 13 summing the range.
                            For I = CrtAcLevel - 1 To 1 Step -1
                                PLMLevelTotal(I, MthNbr) = PLMLevelTotal(I, MthNbr) + V
                            Next
                            If sCrtAcType = "4" Then
                                PLMIncome(MthNbr) = PLMIncome(MthNbr) + AryAct12Mths(MthNbr, ArySub)
                                PLMIncome(13) = PLMIncome(13) + AryAct12Mths(MthNbr, ArySub)
                            End If
                            If sCrtAcType = "5" Then
                                PLMCostSales(MthNbr) = PLMCostSales(MthNbr) + AryAct12Mths(MthNbr, ArySub)
                                PLMCostSales(13) = PLMCostSales(13) + AryAct12Mths(MthNbr, ArySub)
                            End If
                            If sCrtAcType = "6" Then
                                PLMExpenses(MthNbr) = PLMExpenses(MthNbr) + AryAct12Mths(MthNbr, ArySub)
                                PLMExpenses(13) = PLMExpenses(13) + AryAct12Mths(MthNbr, ArySub)
                            End If
                            If sCrtAcType = "8" Then
                                PLMOtherInc(MthNbr) = PLMOtherInc(MthNbr) + AryAct12Mths(MthNbr, ArySub)
                                PLMOtherInc(13) = PLMOtherInc(13) + AryAct12Mths(MthNbr, ArySub)
                            End If
                            If sCrtAcType = "9" Then
                                PLMOtherExp(MthNbr) = PLMOtherExp(MthNbr) + AryAct12Mths(MthNbr, ArySub)
                                PLMOtherExp(13) = PLMOtherExp(13) + AryAct12Mths(MthNbr, ArySub)
                            End If

                        End If
                        TotYTD = TotYTD + V
SkipMth:
                    Next iNbr

                    FmtStr = Str(TotYTD)
                    GroupTot(13) = GroupTot(13) + TotYTD
                    If IncludeCents Then
                        FmtDecimals = 2
                    Else
                        FmtDecimals = -1
                    End If
                    PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                    sTotal = FmtStr
                    If CrtAcLevel <= PrintLevel Then
                        XLWS.Cells(XLRow, TotalCol).Value = sTotal

                        If IncludePercentCols Then
                            YtdV = JobYtdSalesPLM(CrtJobSub)
                            If TotV <> 0 And YtdV <> 0 Then
                                Pcnt = (TotV / YtdV) * 100
                                FmtStr = LTrim(Str(Pcnt))
                                PreparePercent(FmtStr)
                                sMthPC = Space(6) & FmtStr
                            Else
                                FmtStr = "0"
                                PreparePercent(FmtStr)
                                sMthPC = FmtStr
                                If SpacesforZeroValues <> 0 Then
                                    sMthPC = ""
                                End If
                            End If
                            XLWS.Cells(XLRow, TotalPCCol).Value = sMthPC
                        End If

                    End If

                    'PRINT LAST YEAR, if requested
                    If PrintLastYear <> 0 Then
                        ' Last year's figure sums AryLastYear over the ValidMth months, and its
                        ' percentage divides by the job's last-year income. The figure is also
                        ' added to the levels above the account and to the group and section
                        ' last-year totals.
                        MthNbr = FstMthPd - 1
                        TotalV = TotV
                        LastYearTotalV = 0
                        For iNbr = 1 To 12
                            MthNbr += 1
                            If MthNbr = 13 Then MthNbr = 1
                            If ValidMth(MthNbr) Then
                                LastYearTotalV = LastYearTotalV + AryLastYear(MthNbr, ArySub)
                            End If
                        Next
                        FmtStr = LastYearTotalV
                        If IncludeCents Then
                            FmtDecimals = 2
                        Else
                            FmtDecimals = -1
                        End If
                        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        sLastYear = FmtStr
                        If CrtAcLevel <= PrintLevel Then
                            If PrintLastYear Then
                                XLWS.Cells(XLRow, LastYearCol).Value = sLastYear
                            End If

                            If IncludePercentCols Then
                                YtdV = JobLastYtdSalesPLM(CrtJobSub)
                                TotV = LastYearTotalV
                                If TotV <> 0 And YtdV <> 0 Then
                                    Pcnt = (TotV / YtdV) * 100
                                    FmtStr = LTrim(Str(Pcnt))
                                    PreparePercent(FmtStr)
                                    sMthPC = Space(6) & FmtStr
                                Else
                                    FmtStr = "0"
                                    PreparePercent(FmtStr)
                                    sMthPC = FmtStr
                                    If SpacesforZeroValues <> 0 Then
                                        sMthPC = ""
                                    End If
                                End If
                                XLWS.Cells(XLRow, LastYearPCCol).Value = sMthPC
                            End If

                        End If

                        For I = CrtAcLevel - 1 To 1 Step -1
                            PLMLevelLastYear(I) = PLMLevelLastYear(I) + LastYearTotalV
                        Next

                        PLMGroupTotLastYear = PLMGroupTotLastYear + LastYearTotalV

                        If sCrtAcType = "4" Then PLMIncomeLastYear = PLMIncomeLastYear + LastYearTotalV
                        If sCrtAcType = "5" Then PLMCostSalesLastYear = PLMCostSalesLastYear + LastYearTotalV
                        If sCrtAcType = "6" Then PLMExpensesLastYear = PLMExpensesLastYear + LastYearTotalV
                        If sCrtAcType = "8" Then PLMOtherIncLastYear = PLMOtherIncLastYear + LastYearTotalV
                        If sCrtAcType = "9" Then PLMOtherExpLastYear = PLMOtherExpLastYear + LastYearTotalV

                    End If

                    ' Only rows at or above PrintLevel move on to the next sheet row; deeper
                    ' accounts add to the totals without a row of their own.
                    If CrtAcLevel <= PrintLevel Then    ' We want to print this line
                        If PrintRqd Then
                            XLRow += 1
                        End If
                        SomethingPrinted = True
                        If PrintRqd Then
                            TotLines += 1
                        End If

                    End If

                End If

                ' Single-period figures: the period from AryCrtPd, year to date as the sum of all
                ' twelve months when PrintYTD is on, and last year as the sum of all twelve
                ' last-year months when it prints. Each is raised by the loading when the account
                ' has one.
                If RptNo = "JBPLS" Or RptNo = "CTPLS" Then

                    MthNbr = FirstMonthForReporting - 1
                    ActPdV = 0
                    ActYtdV = 0
                    LastYearV = 0
                    ActPdV = AryCrtPd(ArySub)
                    For iNbr = 1 To 12
                        MthNbr += 1
                        If MthNbr = 13 Then
                            MthNbr = 1
                        End If

                        If PrintYTD Then
                            V = AryAct12Mths(MthNbr, ArySub)
                            ActYtdV = ActYtdV + V
                        End If
                        If PrintLastYear Then
                            V = AryLastYear(MthNbr, ArySub)
                            LastYearV = LastYearV + V
                        End If
                    Next iNbr

                    'ALLOW FOR LOADING FACTOR
                    If UseLoading And CrtLoading <> 0 Then
                        ActPdV = ActPdV * (1 + CrtLoading / 100)
                        Roundup(ActPdV, 2)
                    End If

                    FmtStr = ActPdV
                    If IncludeCents Then
                        FmtDecimals = 2
                    Else
                        FmtDecimals = -1
                    End If
                    PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                    sActPd = FmtStr
                    If ActPdV = 0 And SpacesforZeroValues Then
                        sActPd = ""
                    End If

                    If PrintYTD Then

                        If UseLoading And CrtLoading <> 0 Then
                            ActYtdV = ActYtdV * (1 + CrtLoading / 100)
                            Roundup(ActYtdV, 2)
                        End If

                        FmtStr = ActYtdV
                        If IncludeCents Then
                            FmtDecimals = 2
                        Else
                            FmtDecimals = -1
                        End If
                        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        sActYtd = FmtStr
                        If ActYtdV = 0 And SpacesforZeroValues Then
                            sActYtd = ""
                        End If
                    End If

                    If PrintLastYear <> 0 Then

                        If UseLoading And CrtLoading <> 0 Then
                            LastYearV = LastYearV * (1 + CrtLoading / 100)
                            Roundup(LastYearV, 2)
                        End If

                        FmtStr = LastYearV
                        If IncludeCents Then
                            FmtDecimals = 2
                        Else
                            FmtDecimals = -1
                        End If
                        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        sActLastYear = FmtStr
                    End If

                    ' Each percentage divides by the job's income for the same part: the period by
                    ' JobPeriodSalesPLS, year to date by JobYtdSalesPLS and last year by
                    ' JobLastYearSalesPLS. When last year prints, its percentage replaces the
                    ' year-to-date one in sYtdPC.
                    If IncludePercentCols Then
                        TotV = JobPeriodSalesPLS(CrtJobSub)
                        If ActPdV <> 0 And TotV <> 0 Then
                            Pcnt = (ActPdV / TotV) * 100
                            FmtStr = LTrim(Str(Pcnt))
                            PreparePercent(FmtStr)
                            sMthPC = Space(6) & FmtStr
                        Else
                            If SpacesforZeroValues Then
                                sMthPC = ""
                            Else
                                sMthPC = "0.0%"
                            End If
                        End If
                        If PrintYTD Then
                            TotV = JobYtdSalesPLS(CrtJobSub)
                            If ActYtdV <> 0 And TotV <> 0 Then
                                Pcnt = (ActYtdV / TotV) * 100
                                FmtStr = LTrim(Str(Pcnt))
                                PreparePercent(FmtStr)
                                sYtdPC = Space(6) & FmtStr
                            Else
                                If SpacesforZeroValues Then
                                    sYtdPC = ""
                                Else
                                    sYtdPC = "0.0%"
                                End If
                            End If
                        End If
                        If PrintLastYear <> 0 Then
                            TotV = JobLastYearSalesPLS(CrtJobSub)
                            If LastYearV <> 0 And TotV <> 0 Then
                                Pcnt = (LastYearV / TotV) * 100
                                FmtStr = LTrim(Str(Pcnt))
                                PreparePercent(FmtStr)
                                sYtdPC = Space(6) & FmtStr
                            Else
                                If SpacesforZeroValues Then
                                    sYtdPC = ""
                                Else
                                    sYtdPC = "0.0%"
                                End If
                            End If
                        End If
                    End If

                    XLWS.Cells(XLRow, ActPdCol).Value = sActPd
                    If IncludePercentCols Then
                        XLWS.Cells(XLRow, ActPdPcntCol).Value = sMthPC
                    End If
                    If PrintYTD Then
                        XLWS.Cells(XLRow, ActYtdCol).Value = sActYtd
                        If IncludePercentCols Then
                            XLWS.Cells(XLRow, ActYtdPcntCol).Value = sYtdPC
                        End If
                    End If

                    If PrintLastYear Then

                        XLWS.Cells(XLRow, LastYearCol).Value = sActLastYear
                        If IncludePercentCols Then
                            XLWS.Cells(XLRow, ActYtdPcntCol).Value = sYtdPC
                        End If
                    End If
                    ' The loading percent is written as text, for example 10 %.
                    If UseLoading And DisplayLoadingPC And CrtLoading <> 0 Then
                        XLWS.Cells(XLRow, LoadingCol).Value = CrtLoading & " %"
                    End If

                    XLRow += 1
                    SomethingPrinted = True


                    ' Single-period level totals include the account's own level, so a level-3
                    ' account adds to levels 3, 2 and 1. The section and group totals follow.
                    For I = CrtAcLevel To 1 Step -1
                        LevelTotalPd(I) = LevelTotalPd(I) + ActPdV
                        LevelTotalYtd(I) = LevelTotalYtd(I) + ActYtdV
                        LevelTotalLastYr(I) = LevelTotalLastYr(I) + LastYearV

                    Next
                    If sCrtAcType = "4" Then
                        PLSIncomePD = PLSIncomePD + ActPdV
                        PLSIncomeYTD = PLSIncomeYTD + ActYtdV
                        PLSIncomeLastYr = PLSIncomeLastYr + LastYearV

                    End If
                    If sCrtAcType = "5" Then
                        PLSCostSalesPD = PLSCostSalesPD + ActPdV
                        PLSCostSalesYTD = PLSCostSalesYTD + ActYtdV
                        PLSCostSalesLastYr = PLSCostSalesLastYr + LastYearV

                    End If
                    If sCrtAcType = "6" Then
                        PLSExpensesPD = PLSExpensesPD + ActPdV
                        PLSExpensesYTD = PLSExpensesYTD + ActYtdV
                        PLSExpensesLastYr = PLSExpensesLastYr + LastYearV

                    End If
                    If sCrtAcType = "8" Then
                        PLSOtherIncPD = PLSOtherIncPD + ActPdV
                        PLSOtherIncYTD = PLSOtherIncYTD + ActYtdV
                        PLSOtherIncLastYr = PLSOtherIncLastYr + LastYearV

                    End If
                    If sCrtAcType = "9" Then
                        PLSOtherExpPD = PLSOtherExpPD + ActPdV
                        PLSOtherExpYTD = PLSOtherExpYTD + ActYtdV
                        PLSOtherExpLastYr = PLSOtherExpLastYr + LastYearV
                    End If
                    PLSGroupTotActPd = PLSGroupTotActPd + ActPdV
                    PLSGroupTotActYtd = PLSGroupTotActYtd + ActYtdV
                    PLSGroupTotActLastYr = PLSGroupTotActLastYr + LastYearV


                End If

                ' A blank row follows an account whose name contains Gross Profit or Operating
                ' Profit, or whose row has a positive total-line value, unless only sub-totals
                ' print.
                SubTotLine = 0
                If InStr(sCrtAcName, "Gross Profit") Then SubTotLine = -1
                If InStr(sCrtAcName, "Operating Profit") Then SubTotLine = -1
                If SubTotalsOnly = 0 And (TotalLine > 0 Or SubTotLine) Then
                    PrintSpace(TotLines)
                End If

                sCrtAcName = ""

                ' The Last values let the next row tell whether the section, level, parent group
                ' or job changed.
                sLastAcType = sCrtAcType
                LastAcLevel = CrtAcLevel
                LastAcParentCode = CrtAcParentCode
                LastParentAcLevel = CrtParentAcLevel
                LastParentID = CrtParentID
                LastJobSub = CrtJobSub

SkipPrintLine:
NoPrintSinceLevelLow:

                ' Sections met for this job are flagged and cleared at each job change; the
                ' job-change block reads types 4, 5, 8 and 9 to decide NeedRGB.
                If sCrtAcType = "4" Then FoundType4 = True
                If sCrtAcType = "5" Then FoundType5 = True
                If sCrtAcType = "6" Then FoundType6 = True
                If sCrtAcType = "8" Then FoundType8 = True
                If sCrtAcType = "9" Then FoundType9 = True

                ' Progress follows the sort position, and DoEvents keeps the window responding.
                If PrintToFile And OutputFileType = "EXCEL" Then
                    Progress.PBar.Value = SortSub
                    System.Windows.Forms.Application.DoEvents()
                End If

SkipArraySub:

            End If

            If PrtCancelled Then
                Exit Do
            End If
        Loop

        ' After the last key, the last job is closed the same way as at a job change, including
        ' the two NewSubTotalLine calls. If nothing was written, a run for one selected job that
        ' found no job says so, and any other run reports that there is no output.
        If Not PrtCancelled Then
            If SomethingPrinted Then

                'Print Totals line for last job reported
                If sLastAcType <> "" Then
                    sX = sCrtAcName
                    If LastAcParentCode <> "" Then
                        If Not ExcludeSubTotals Then
                            If LastAcParentCode <> "" Then
                                For CrtLevel = LastParentAcLevel To 2 Step -1
                                    N = 0
                                    If sCrtAcType <> sLastAcType Then N = 1
                                    If CrtParentAcLevel <= PrintLevel And LastHeadingPrinted(CrtLevel) And LastHeadingNeedsTotal(CrtLevel) Then
                                        N = 2
                                    End If
                                    If N = 1 Or N = 2 Then
                                        PrintLevelTotals()
                                        LastHeadingPrinted(CrtLevel) = False
                                        LastHeadingNeedsTotal(CrtLevel) = False
                                    End If
                                Next
                            End If
                        Else
                            If CrtParentAcLevel <= PrintLevel And LastHeadingPrinted(PrintLevel) And LastHeadingNeedsTotal(PrintLevel) Then
                                PrintLevelTotals()
                                LastHeadingPrinted(PrintLevel) = False
                            End If
                        End If
                    End If
                    NewSubTotalLine()
                    sLastAcType = "P"
                    NeedRGB = True
                    NewSubTotalLine()
                End If

            Else
PrtTPLines:
                If sSelectedJob <> "" Then
                    If SortSub >= TotSortSub And JobsFound = 0 Then
                        iMsgR = MsgBox("No matching Jobs found", MsgBoxStyle.OkOnly, "Selected Job")
                        Finished = True
                    End If
                Else
                    sTxt = "No output to print for Report "
                    iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")
                End If

            End If
        End If

        ' Every path that reaches the end of the run finishes through MainWrapup.
        MainWrapup()

    End Sub

    ''' <summary>
    ''' Writes the report heading and the column titles, and freezes the panes below them. With a
    ''' page for each job, every later job gets a sheet of its own, because ReportHeading writes
    ''' from row 1.
    ''' </summary>
    Private Sub DoNewPage()
        ' TotLines counts lines on the current sheet, so it restarts at zero.
        TotLines = 0
        If SomethingPrinted Then
            XLWB.Worksheets.Add(After:=XLWB.Worksheets(XLWB.Worksheets.Count))
            XLWS = XLWB.Worksheets(XLWB.Worksheets.Count)
            XLWS.PageSetup.Orientation = PrnOrient
        End If
        ' The heading names jobs or categories and adds (Monthly) for the monthly forms. The
        ' monthly heading merges columns B to H; the others merge B to the last used column.
        If RptNo = "JBPLM" Or RptNo = "JBPLS" Then
            HdgText = SingleJobDefinition & " Profit and Loss"
        Else
            HdgText = "Category Profit and Loss"
        End If
        If RptNo = "JBPLM" Or RptNo = "CTPLM" Then
            HdgText = HdgText & " (Monthly)"
            MergeCols = "BH"
        Else
            MergeCols = "B" & sRightCol
        End If
        ' The job goes in the heading when it has no bold row of its own.
        HdgText2 = ""
        If Consolidate Then
            HdgText2 = ConsolidateReportHeading
        ElseIf NewPageFlag Or sSelectedJob <> "" Then
            HdgText2 = sCrtJobCode & "  " & sCrtJobName
        End If
        ' The sheet is scaled to one page wide with no limit on height.
        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1
        XLWS.PageSetup.Zoom = False
        NeedHdg = True
        PageNbr = 0
        NoDateStamp = True
        ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, PrnCopies, PrtCancelled)
        If PrtCancelled Then Exit Sub

        'Add the Headings line
        XLWS.Cells(XLRow, AcCodeCol).ColumnWidth = 8
        ' The title row is bold and right-aligned from column C, and it sets the widths: 8 for the
        ' code column and the name length plus 10 for the account column.
        XLWS.Cells(XLRow, AccountCol).ColumnWidth = ActNameLen + 10
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Range(XLWS.Cells(XLRow, "C"), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
        XLWS.Cells(XLRow, AcCodeCol).Value = "Code"
        XLWS.Cells(XLRow, AccountCol).Value = "Account"
        If RptNo = "JBPLM" Or RptNo = "CTPLM" Then
            ' Column N shows month FstMthPd + N - 1, wrapping after 12, or the N-th week end.
            MthNbr = FstMthPd - 1
            For N = 1 To NbrValidMths
                ' MthNbr Mod 12 + 1 wraps December to January, so with FstMthPd 11 the columns
                ' read Nov, Dec, Jan. Weekly titles show the day and month of the yyyymmdd week
                ' end, so 20240307 gives 07/03. The apostrophe makes Excel keep the title as text.
                MthNbr = MthNbr Mod 12 + 1
                XLWS.Cells(XLRow, ValueCol(N)).ColumnWidth = NbrWdth + 2
                If ColumnsWeekly Then
                    XLWS.Cells(XLRow, ValueCol(N)).Value = "'" & Right(WeekEnd(N), 2) & "/" & Mid(WeekEnd(N), 5, 2)
                Else
                    XLWS.Cells(XLRow, ValueCol(N)).Value = MonthName(MthNbr, True)
                End If
                If IncludePercentCols Then XLWS.Cells(XLRow, PercentageCol(N)).Value = "%"
            Next
            XLWS.Cells(XLRow, TotalCol).ColumnWidth = NbrWdth + 2
            XLWS.Cells(XLRow, TotalCol).Value = "Year to Date"
            If IncludePercentCols Then XLWS.Cells(XLRow, TotalPCCol).Value = "%"
            If PrintLastYear Then
                XLWS.Cells(XLRow, LastYearCol).ColumnWidth = NbrWdth + 2
                XLWS.Cells(XLRow, LastYearCol).Value = "Last Year"
                If IncludePercentCols Then XLWS.Cells(XLRow, LastYearPCCol).Value = "%"
            End If
        Else
            XLWS.Cells(XLRow, ActPdCol).ColumnWidth = NbrWdth
            XLWS.Cells(XLRow, ActPdCol).Value = "This Period"
            If IncludePercentCols Then XLWS.Cells(XLRow, ActPdPcntCol).Value = "%"
            If PrintYTD Or PrintLastYear Then
                XLWS.Cells(XLRow, ActYtdCol).ColumnWidth = NbrWdth
                ' Year to date and last year share one column letter; it is titled Year to Date
                ' when PrintYTD is on, and Last Year otherwise.
                If PrintYTD Then XLWS.Cells(XLRow, ActYtdCol).Value = "Year to Date" Else XLWS.Cells(XLRow, LastYearCol).Value = "Last Year"
                If IncludePercentCols Then XLWS.Cells(XLRow, ActYtdPcntCol).Value = "%"
            End If
            If UseLoading And DisplayLoadingPC Then XLWS.Cells(XLRow, LoadingCol).Value = "Loading"
        End If
        ' XLRow now points at the first data row, below the titles.
        XLRow = XLRow + 1
        TotLines = TotLines + 1
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False

        ' Selecting column A of the first data row and freezing panes keeps the heading rows
        ' visible while scrolling; any failure is ignored so the report carries on.
        Try
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "A")).Select()
            XLAPP.ActiveWindow.FreezePanes = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Leaves a blank row.
    ''' </summary>
    Private Sub PrintSpace(ByRef TotLines As Short)
        ' The caller passes the module's TotLines, so both the sheet row and the sheet's line
        ' count move on by one.
        XLRow = XLRow + 1
        TotLines = TotLines + 1
    End Sub

End Module
