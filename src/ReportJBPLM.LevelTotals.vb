' Writes level subtotal rows of a job or category profit-and-loss report into an Excel worksheet.
' It reads module-level accumulators that other routines in the module fill before
' PrintLevelTotals is called. For the monthly layouts (JBPLM, CTPLM) it sums the twelve month
' buckets of the current level into a thirteenth total slot and writes each valid month, the total
' and an optional last-year figure, then zeroes levels 1 to 4. For the summary layouts (JBPLS,
' CTPLS) it writes period, year-to-date and last-year totals with optional percent-of-sales
' columns, then zeroes the levels below the current account level. Each row it writes advances
' XLRow and TotLines.
Imports System.Text
Imports Microsoft.VisualBasic.FileIO
Imports System
Imports System.Security
Imports System.Runtime.CompilerServices
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Services.Banking
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services.Company
Imports MYOB.AccountRight.SDK.Services.Contact
Imports MYOB.AccountRight.SDK.Services.GeneralLedger
Imports MYOB.AccountRight.SDK.Services.Inventory
Imports System.Reflection
Imports Newtonsoft.Json
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices


Partial Module ReportJBPLM

    ''' <summary>
    ''' Sales per job, indexed by CrtJobSub, used as the divisors for the summary layout's percent
    ''' columns.
    ''' </summary>
    Dim JobPeriodSalesPLS() As Decimal
    Dim JobYtdSalesPLS() As Decimal
    Dim JobLastYearSalesPLS() As Decimal
    ''' <summary>
    ''' A nonzero entry at a month number from 1 to 12 lets that month's cell be written in the
    ''' monthly layout.
    ''' </summary>
    Dim ValidMth() As Short
    ''' <summary>
    ''' Running totals per level for the summary layout; entries below CrtAcLevel are zeroed after
    ''' each total row is written.
    ''' </summary>
    Dim LevelTotalPd() As Decimal
    Dim LevelTotalYtd() As Decimal
    Dim LevelTotalLastYr() As Decimal
    ''' <summary>
    ''' Indexed by level and month bucket; slot 13 receives the sum of slots 1 to 12 when a total
    ''' row is printed.
    ''' </summary>
    Dim PLMLevelTotal(,) As Decimal
    Dim PLMLevelLastYear() As Decimal
    Dim ColumnsWeekly As Boolean
    Dim CrtAcLevel As Short   ' needed to write out details for JB or CT level accounts
    Dim CrtJobSub As Integer
    Dim CrtLevel As Short
    Dim NbrValidMths As Short
    ''' <summary>
    ''' Declared Short, so assigning True stores -1; the code only ever compares it with 0.
    ''' </summary>
    Dim OkayToPrint As Short
    Dim Pcnt As Double
    Dim PrintingGP As Boolean
    Dim sActPd As String
    Dim sActYtd As String
    Dim sActLastYear As String
    Dim sDiff As String
    Dim sMthPC As String
    Dim sYtdPC As String
    ''' <summary>
    ''' Worksheet column for each of positions 1 to 12 of the monthly layout.
    ''' </summary>
    Dim ValueCol() As String
    Private Sub PrintLevelTotals()

        ' prints out total lines for each level of the JBPandL

        If RptNo = "JBPLM" Or RptNo = "CTPLM" Then

            ' Starts one below the first month so the first increment lands on FstMthPd; with
            ' FstMthPd = 7, positions 1 to 12 map to months 7 to 12 and then 1 to 6.
            MthNbr = FstMthPd - 1
            TotV = 0
            For iNbr = 1 To 12
                TotV += PLMLevelTotal(CrtLevel, iNbr)
            Next iNbr
            ' Rounding the sum when cents are off keeps the total consistent with the whole-dollar
            ' month cells.
            If IncludeCents = False Then Roundup(TotV, 0)
            PLMLevelTotal(CrtLevel, 13) = TotV

            ' A level whose twelve months sum to zero gets no row, even if single months are
            ' nonzero, but its accumulators are still cleared further down.
            If TotV <> 0 Then

                DrawExcelLinePLM()

                ' Positions 1 to 12 are month columns and position 13 is the year total column.
                For iNbr = 1 To 13

                    OkayToPrint = 0
                    If iNbr < 13 Then
                        ' In weekly columns the position is the bucket number itself; otherwise
                        ' the month advances and wraps from 12 back to 1.
                        If ColumnsWeekly = True Then
                            MthNbr = iNbr
                        Else
                            MthNbr += 1
                            If MthNbr = 13 Then MthNbr = 1
                        End If
                        If ValidMth(MthNbr) <> 0 Then OkayToPrint = True
                    Else
                        If NbrValidMths >= 1 Then
                            OkayToPrint = True
                            MthNbr = 13
                        End If
                    End If

                    ' A skipped position leaves its cell empty but still reaches the label below,
                    ' so the last-year step at position 13 still runs.
                    If OkayToPrint = 0 Then GoTo NextMonthForPrinting

                    If IncludeCents = False Then Roundup(PLMLevelTotal(CrtLevel, MthNbr), 0)

                    ' The figure is written as the string produced by PrepareFigs; FmtDlsn is set
                    ' only for account type "P".
                    FmtStr = Str(PLMLevelTotal(CrtLevel, MthNbr))
                    If sLastAcType = "P" Then
                        FmtDlsn = True
                    Else
                        FmtDlsn = False
                    End If
                    If IncludeCents = True Then FmtDecimals = 2 Else FmtDecimals = -1
                    PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)

                    ' These number formats show negatives in brackets and zero as $0.
                    If iNbr < 13 Then
                        If IncludeCents = True Then
                            XLWS.Cells(XLRow, ValueCol(iNbr)).NumberFormat = "$###,##0.00;($###,##0.00);$0.00"
                        Else
                            XLWS.Cells(XLRow, ValueCol(iNbr)).NumberFormat = "$###,##0;($###,##0);$0"
                        End If
                        XLWS.Cells(XLRow, ValueCol(iNbr)).Value = FmtStr
                    Else
                        If IncludeCents = True Then
                            ' final total
                            XLWS.Cells(XLRow, TotalCol).NumberFormat = "$###,##0.00;($###,##0.00);$0.00"
                        Else
                            XLWS.Cells(XLRow, TotalCol).NumberFormat = "$###,##0;($###,##0);$0"
                        End If
                        XLWS.Cells(XLRow, TotalCol).Value = FmtStr
                    End If

NextMonthForPrinting:

                    ' At position 13 with MthNbr set to 13, this is the year total used for the
                    ' last-year difference.
                    TotV = PLMLevelTotal(CrtLevel, MthNbr)

                    ' if want last year on the end then print
                    If iNbr = 13 And PrintLastYear Then
                        ' print last year
                        FmtStr = PLMLevelLastYear(CrtLevel)
                        If sLastAcType = "P" Then
                            FmtDlsn = True
                        Else
                            FmtDlsn = False
                        End If
                        If IncludeCents = True Then FmtDecimals = 2 Else FmtDecimals = -1
                        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        sLastYear = FmtStr

                        ' Income, cost of sales, gross profit, operating profit and "P" rows take
                        ' current minus last year; other types take last year minus current, so
                        ' expenses of 800 against 1000 last year give 200. Both inner branches
                        ' compute the same expression.
                        If sLastAcType = "4" Or sLastAcType = "8" Or PrintingGP = True Or sCrtAcName = "Operating Profit" Or sLastAcType = "P" Then
                            ' income, cost of sales  /  operating profit / rest of P & L Act
                            If PrintingGP = True Or sCrtAcName = "Operating Profit" Or sLastAcType = "P" Then
                                ' cost of sales
                                FmtStr = Str(TotV - PLMLevelLastYear(CrtLevel))
                            Else
                                ' income - curt yr - prv yr
                                FmtStr = Str(TotV - PLMLevelLastYear(CrtLevel))
                            End If
                        Else
                            ' expenses
                            FmtStr = Str(PLMLevelLastYear(CrtLevel) - TotV)
                        End If

                        If sLastAcType = "P" Then
                            FmtDlsn = True
                        Else
                            FmtDlsn = False
                        End If
                        If IncludeCents = True Then FmtDecimals = 2 Else FmtDecimals = -1
                        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        ' The formatted difference is kept in a module field; only the last-year
                        ' amount is written to LastYearCol here.
                        sDiff = FmtStr
                        If IncludeCents = True Then
                            XLWS.Cells(XLRow, LastYearCol).NumberFormat = "$###,##0.00;($###,##0.00);$0.00"
                        Else
                            XLWS.Cells(XLRow, LastYearCol).NumberFormat = "$###,##0;($###,##0);$0"
                        End If
                        XLWS.Cells(XLRow, LastYearCol).Value = sLastYear
                    End If   'End If iNbr = 13 And PrintLastYear

                Next iNbr

                XLRow += 1
                TotLines += 1
            End If

            ' Runs whether or not a row was written and clears levels 1 to 4 regardless of
            ' CrtLevel, so each level starts again from zero.
            For I = 1 To 4
                For MthNbr = 1 To 13
                    PLMLevelTotal(I, MthNbr) = 0
                Next MthNbr
                PLMLevelLastYear(I) = 0
            Next I
        End If

        ' The summary layout always writes a row, even when all its totals are zero.
        If RptNo = "JBPLS" Or RptNo = "CTPLS" Then
            ' print out the Job Totals
            DrawExcelLinePLS()
            FmtStr = LevelTotalPd(CrtLevel)
            If sLastAcType = "P" Then
                FmtDlsn = True
            Else
                FmtDlsn = False
            End If
            If IncludeCents = True Then FmtDecimals = 2 Else FmtDecimals = -1
            PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
            sActPd = FmtStr

            ' With SpacesforZeroValues, a zero total becomes a blank cell instead of a formatted
            ' zero.
            If LevelTotalPd(CrtLevel) = 0 And SpacesforZeroValues Then sActPd = ""

            If PrintYTD = True Then
                FmtStr = LevelTotalYtd(CrtLevel)
                If sLastAcType = "P" Then
                    FmtDlsn = True
                Else
                    FmtDlsn = False
                End If
                If IncludeCents = True Then FmtDecimals = 2 Else FmtDecimals = -1
                PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                sActYtd = FmtStr

                If LevelTotalYtd(CrtLevel) = 0 And SpacesforZeroValues Then sActYtd = ""

            End If

            If PrintLastYear Then
                ' print last year
                FmtStr = LevelTotalLastYr(CrtLevel)
                If sLastAcType = "P" Then
                    FmtDlsn = True
                Else
                    FmtDlsn = False
                End If
                If IncludeCents = True Then FmtDecimals = 2 Else FmtDecimals = -1
                PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                sActLastYear = FmtStr

                If LevelTotalLastYr(CrtLevel) = 0 And SpacesforZeroValues Then sActLastYear = ""

            End If

            ' Each percentage is the level total over the job's sales times 100; 2500 against
            ' sales of 10000 gives 25. When either figure is zero the cell text is blank, which
            ' also avoids dividing by zero.
            If IncludePercentCols = True Then

                TotV = JobPeriodSalesPLS(CrtJobSub)
                If LevelTotalPd(CrtLevel) <> 0 And TotV <> 0 Then
                    Pcnt = LevelTotalPd(CrtLevel) / TotV * 100
                    FmtStr = LTrim(Str(Pcnt))
                    PreparePercent(FmtStr)
                    sMthPC = Space(6) & FmtStr
                Else
                    sMthPC = ""
                End If

                TotV = JobYtdSalesPLS(CrtJobSub)
                If LevelTotalYtd(CrtLevel) <> 0 And TotV <> 0 Then
                    Pcnt = LevelTotalYtd(CrtLevel) / TotV * 100
                    FmtStr = LTrim(Str(Pcnt))
                    PreparePercent(FmtStr)
                    sYtdPC = Space(6) & FmtStr
                Else
                    sYtdPC = ""
                End If

                ' The last-year percentage is stored in sYtdPC, replacing the year-to-date
                ' percentage computed just above.
                If PrintLastYear Then
                TotV = JobLastYearSalesPLS(CrtJobSub)
                If LevelTotalLastYr(CrtLevel) <> 0 And TotV <> 0 Then
                    Pcnt = LevelTotalLastYr(CrtLevel) / TotV * 100
                    FmtStr = LTrim(Str(Pcnt))
                    PreparePercent(FmtStr)
                    sYtdPC = Space(6) & FmtStr
                Else
                    sYtdPC = ""
                End If
                End If

            End If


            ' print the colums
            If IncludeCents = True Then
                XLWS.Range(XLWS.Cells(XLRow, ActPdCol), XLWS.Cells(XLRow, ActPdCol)).NumberFormat = "$#,##0.00;($#,##0.00);$0.00"
            Else
                XLWS.Range(XLWS.Cells(XLRow, ActPdCol), XLWS.Cells(XLRow, ActPdCol)).NumberFormat = "$#,##0;($#,##0);$0"
            End If

            XLWS.Cells(XLRow, ActPdCol).Value = sActPd

            If IncludePercentCols = True Then
                XLWS.Columns(ActPdPcntCol & ":" & ActPdPcntCol).NumberFormat = "##0%;(##0%);0%"
                XLWS.Cells(XLRow, ActPdPcntCol).Value = sMthPC
            End If

            If PrintYTD = True Then

                If IncludeCents = True Then
                    XLWS.Range(XLWS.Cells(XLRow, ActYtdCol), XLWS.Cells(XLRow, ActYtdCol)).NumberFormat = "$#,##0.00;($#,##0.00);$0.00"
                Else
                    XLWS.Range(XLWS.Cells(XLRow, ActYtdCol), XLWS.Cells(XLRow, ActYtdCol)).NumberFormat = "$#,##0;($#,##0);$0"
                End If

                XLWS.Cells(XLRow, ActYtdCol).Value = sActYtd

                If IncludePercentCols = True Then
                    XLWS.Columns(ActYtdPcntCol & ":" & ActYtdPcntCol).NumberFormat = "##0%;(##0%);0%"
                    XLWS.Cells(XLRow, ActYtdPcntCol).Value = sYtdPC
                End If
            End If

            ' The last-year amount and percentage go into ActYtdCol and ActYtdPcntCol, the same
            ' cells written for year to date above, so with both options on the last-year values
            ' are what remain.
            If PrintLastYear Then
                If IncludeCents = True Then
                    XLWS.Range(XLWS.Cells(XLRow, ActYtdCol), XLWS.Cells(XLRow, ActYtdCol)).NumberFormat = "$#,##0.00;($#,##0.00);$0.00"
                Else
                    XLWS.Range(XLWS.Cells(XLRow, ActYtdCol), XLWS.Cells(XLRow, ActYtdCol)).NumberFormat = "$#,##0;($#,##0);$0"
                End If
                XLWS.Cells(XLRow, ActYtdCol).Value = sActLastYear

                If IncludePercentCols Then
                    XLWS.Columns(ActYtdPcntCol & ":" & ActYtdPcntCol).NumberFormat = "##0%;(##0%);0%"
                    XLWS.Cells(XLRow, ActYtdPcntCol).Value = sYtdPC
                End If

            End If

            ' clear out the totals saved for each below - JB or CT level
            For I = CrtAcLevel - 1 To 1 Step -1
                ' Only levels below CrtAcLevel are zeroed; with CrtAcLevel 3, levels 2 and 1 are
                ' cleared while level 3 and above keep accumulating, and with CrtAcLevel 1 nothing
                ' is cleared.
                LevelTotalPd(I) = 0
                LevelTotalYtd(I) = 0
                LevelTotalLastYr(I) = 0
            Next I

            ' Each summary call writes exactly one row.
            XLRow += 1
            TotLines += 1
        End If

    End Sub

End Module
