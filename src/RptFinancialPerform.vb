' Builds a Statement of Financial Performance in Excel. It collects a date range and filters
' through dialogs, then reads profit and loss per account for that period and, optionally, for the
' same period one year earlier. Account amounts are rolled up by their financial performance map
' code, and the codes are sorted and written one row each. The rows go either to a new workbook or
' into the SFPER sheet of a template workbook. FinancialPerformance drives the run and calls
' DoNewPage for the column heading, PrintLastTotal when a revenue or expense section closes, and
' PrintSummary for the surplus line. All four share the worksheet, the column letters, the running
' totals and XLRow, which points at the next row to write, so the column letters must be set
' before DoNewPage or any detail row.
Option Explicit On
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Module RptFinancialPerform

    ''' <summary>
    ''' Every validation failure below shows a message box and returns. Failures after a template
    ''' workbook is open close it unsaved and quit Excel first.
    ''' </summary>
    Public Sub FinancialPerformance(ByRef RptNo As String)

        ' Resets the shared print flags, counters and totals so nothing from an earlier run
        ' carries into this one.
        IncludeGJ = True
        PrintAcNbrs = False
        PrintToPrinter = False
        PrintToFile = 1
        OutputFileType = "EXCEL"
        sLastJobCode = ""
        sLastLD = ""
        EscapeKeyPressed = False
        ExcelFile = False
        FmtBrktFound = False
        Finished = False
        NoMore = False

        NeedHdg = True
        NewPage = False
        NbrWdth = 12
        PageNbr = 0
        PrtCancelled = False
        RoyaltyOnly = True
        ShowPrtDialog = True
        SomethingPrinted = False
        TotArySub = 0
        TotLines = 0

        ' These totals grow through the detail loop. PrintLastTotal also clears
        ' TotalAmountThisYear at each section end, but never the revenue and expense totals.
        TotalAmountThisYear = 0
        TotalAmountLastYear = 0
        TotalRevenueThisYear = 0
        TotalRevenueLastYear = 0
        TotalExpenseThisYear = 0
        TotalExpenseLastYear = 0

        ' This line is required here so the routines shared with the GUI Profit and Loss still work
        sLastLD = ""
        sLastAcType = ""
        sReportType = ""
        Testing = False

        ' When no percentage decimal count is set, PCDecimals becomes True; otherwise it takes the
        ' count.
        If PercentDecimals = 0 Then
            PCDecimals = True
        Else
            PCDecimals = PercentDecimals
        End If

        If TierLevel = 4 Then
            sTxt = "Your current Tier Level = 4" & vbCrLf & vbCrLf
            sTxt = sTxt & "Please change your Tier level in 'Preferences'"
            N = MsgBox(sTxt, , "Tier Level")
            Exit Sub
        End If

        ' DatefromKeys chooses which date dialog to show. Both report cancel through ExitOkay, and
        ' both take the financial-year bounds from StartFinancialYear and EndFinancialYear.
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

        ' Converts the chosen range into the ODBC, YMD and flipped forms used by the reads.
        ' sODBCFromDate and sODBCToDate are rewritten below for the last-year read.
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sODBCFromDate, sODBCToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)
        ' TwoFinancialYears is tested only after the conversions above, and a range that crosses a
        ' financial-year boundary is refused.
        If TwoFinancialYears Then
            N = MsgBox("Your date range must be within one financial year", , "Same Year")
            Exit Sub
        End If

        FilterReportFile.ShowDialog()
        If Not ExitOkay Then Exit Sub
        sFirstDigit = "1"
        sLastDigit = ""

        ' Accounts are loaded once and reused. The parallel arrays are indexed 1 to TotAcSub, and
        ' the loops below walk them by AcSub.
        If Not AccountsLoadedByID Then
            ReadAccountsByID(AcCode, AcName, AcType, AcSubType, AcLevel, TotAcSub, MaxAcSub)
            If EscapeKeyPressed Then Exit Sub
        End If

        If TotAcSub = 0 Then
            N = MsgBox("No Accounts found in your data file", , "No Accounts")
            Exit Sub
        End If

        ' The map descriptions and the map file are each read only while their flag is unset.
        ' Either read can cancel the report through ExitOkay.
        If Not MapCodesHaveBeenRead Then
            ReadTheMapDescrFile()
            If Not ExitOkay Then Exit Sub
        End If

        If Not MapFileHasBeenRead Then
            ReadAndCheckTheMYOBMapFile()
            If Not ExitOkay Then Exit Sub
        End If

        ' Checks every non-blank map code on every account before any figures are read, so a
        ' single unknown code stops the report. Each account does a full linear scan of
        ' AryMapCode.
        For AcSub = 1 To TotAcSub
            sCrtAcCode = AcCode(AcSub)
            sX = AcFinPerfCode(AcSub)
            If sX <> "" Then
                Okay = False
                For I = 1 To TotMapCodeSub
                    If AryMapCode(I) = sX Then Okay = True
                Next I
                If Not Okay Then
                    N = MsgBox("The Map Code " & sX & " for Account " & sCrtAcCode & " can not be found in your Map file", , "MapCode not Valid")
                    Exit Sub
                End If
            End If
        Next AcSub

        ' ReadingLastYear tells the two reads apart. Per-account amounts are later taken from
        ' ProfitLossThisYear and ProfitLossLastYear.
        sReportingBasis = "Accrual"
        ReadingLastYear = False
        ReadProfitAndLoss()
        If IncludeLastYear Then
            ' Takes the first four characters as the year, subtracts one and rejoins them with
            ' characters 5 onward, so only the year part of each ODBC date changes.
            sX = Mid(sODBCFromDate, 1, 4)
            YY = Val(sX) : YY = YY - 1
            sX = YY
            sODBCFromDate = sX & Mid(sODBCFromDate, 5)
            sX = Mid(sODBCToDate, 1, 4)
            YY = Val(sX) : YY = YY - 1
            sX = YY
            sODBCToDate = sX & Mid(sODBCToDate, 5)
            ReadingLastYear = True
            ReadProfitAndLoss()
        End If

        ' A cancel during either read ends the report here, before any workbook is touched.
        If Not ExitOkay Then Exit Sub

        ' The report arrays start at size 0 and grow 100 slots at a time with ReDim Preserve.
        ' TotReportSub counts used slots from 1, and MaxReportSub is the allocated upper bound.
        TotReportSub = 0
        MaxReportSub = 0
        ReDim ReportCode(TotReportSub), ReportDescr(TotReportSub), ReportAmountThisYear(TotReportSub), ReportAmountLastYear(TotReportSub), ReportAcType(TotReportSub)
        For AcSub = 1 To TotAcSub
            sCrtAcCode = AcCode(AcSub)
            sCrtLD = Left(sCrtAcCode, 1)
            sX = AcFinPerfCode(AcSub)
            ' Each account with a map code adds both years' amounts to the row for that code, and
            ' the row is created the first time the code is seen. Accounts sharing a code collapse
            ' into one line. If AryMapCode listed a code twice, the amount would be added once per
            ' match.
            If sX <> "" Then
                MapCodeSub = 0
                For I = 1 To TotMapCodeSub
                    If AryMapCode(I) = sX Then
                        MapCodeSub = I
                        ReportSub = 0
                        For J = 1 To TotReportSub
                            If ReportCode(J) = sX Then ReportSub = J
                        Next J
                        If ReportSub = 0 Then
                            TotReportSub = TotReportSub + 1
                            If TotReportSub > MaxReportSub Then
                                MaxReportSub = MaxReportSub + 100
                                ReDim Preserve ReportCode(MaxReportSub), ReportDescr(MaxReportSub), ReportAmountThisYear(MaxReportSub), ReportAmountLastYear(MaxReportSub), ReportAcType(MaxReportSub)
                            End If
                            ReportSub = TotReportSub
                            ReportCode(ReportSub) = AryMapCode(MapCodeSub)
                            ReportDescr(ReportSub) = AryMapCodeDescr(MapCodeSub)
                            sX = ReportCode(ReportSub)
                            ' Characters 6 and 7 of the code pick the section by string
                            ' comparison. For example, '12' is below '50' and gives REV, while
                            ' '50' or '73' gives EXP. A code shorter than 6 characters yields an
                            ' empty string, which is below '50' and so counts as revenue.
                            sX1 = Mid(sX, 6, 2)
                            If sX1 < "50" Then
                                ReportAcType(ReportSub) = "REV"
                            Else
                                ReportAcType(ReportSub) = "EXP"
                            End If
                        End If
                        ReportAmountThisYear(ReportSub) = ReportAmountThisYear(ReportSub) + ProfitLossThisYear(AcSub)
                        ReportAmountLastYear(ReportSub) = ReportAmountLastYear(ReportSub) + ProfitLossLastYear(AcSub)
                    End If
                Next I
            End If
        Next AcSub

        If TotReportSub = 0 Then
            N = MsgBox("No Map Codes found in your Map file", , "No MapCodes")
            Exit Sub
        End If

        ' The body font defaults to 9 when none is set.
        If BodyFont = 0 Then BodyFont = 9

        ' Set up variables for Writing to Excel File
        sX = "ABCDEFGHIJKLMNO"
        NextCol = 1
        ' Both output types use the same layout: map code in A, description in B, notes in C, this
        ' year in D and last year in E. sRightCol is the rightmost amount column, so borders and
        ' alignment span one or two amount columns.
        If ReportOutputType = "StandAlone" Then
            MapCodeCol = "A"
            DescrCol = "B"
            NotesCol = "C"
            AmountThisYrCol = "D"
            sRightCol = AmountThisYrCol        ' This is used to set formatting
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
            sRightCol = AmountThisYrCol         ' This is used to set formatting
            If IncludeLastYear Then
                AmountLastYrCol = "E"
                sRightCol = AmountLastYrCol
            End If
        End If

        ' Sort the Map Code Table
        SortLen = 20
        ' Each sort key is 20 characters: the code padded into positions 1-15 and the report index
        ' from position 16. For example, code '4000' at index 7 becomes '4000', 11 spaces, then
        ' '7' and 4 spaces. After the ascending QSort, Val of the last five characters recovers 7.
        ' Codes longer than 15 characters are cut short in the key.
        TotSortSub = 0
        ReDim SortArray(TotReportSub)
        For ReportSub = 1 To TotReportSub
            SortArray(ReportSub) = Space(SortLen)
            Mid$(SortArray(ReportSub), 1, 15) = ReportCode(ReportSub)
            Mid$(SortArray(ReportSub), 16, 5) = ReportSub
        Next ReportSub
        TotSortSub = TotReportSub
        QSort(SortArray, 1, TotSortSub, "A")

        PrintToFile = True
        PrintToPrinter = False
        OutputFileType = "EXCEL"
        OutputFilePath = ReportOutputPath
        OutputFileName = ReportOutputName

        '  The 2 most common Example sets of code are shown next:
        If ReportOutputType = "StandAlone" Then
            ' StandAlone opens a fresh portrait workbook fitted one page wide and starts writing
            ' at row 1.
            OpenExcelFile(XLAPP, XLWB, XLWS, "P")
            With XLWS
                .PageSetup.Orientation = XlPageOrientation.xlPortrait
                .PageSetup.Zoom = 80
                .PageSetup.FitToPagesWide = 1
            End With
            XLRow = 1
            ExcelFile = True
            ShowPrtDialog = False
        End If

        If ReportOutputType = "Template" Then
            ' Template mode first copies the template to 'Copy of <name>' in the same folder, then
            ' opens and fills the named file itself.
            If My.Computer.FileSystem.FileExists(OutputFilePath & OutputFileName) Then
                sX = "Copy of " & OutputFileName
                FileCopy(OutputFilePath & OutputFileName, OutputFilePath & sX)
            Else
                sTxt = "The Template file " & OutputFileName & " does not exist." & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, , "File not found")
                Exit Sub
            End If

            XLAPP = New Excel.Application
            XLWB = XLAPP.Workbooks.Open(OutputFilePath & OutputFileName)

            SheetNbr = 0
            TotalSheets = XLWB.Worksheets.Count
            ' The template needs at least two worksheets plus one named SFPER, matched without
            ' regard to case.
            If TotalSheets < 2 Then
                sTxt = "There are not enough Work Sheets in Template file " & OutputFileName & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, , "Sheet not found")
                XLWB.Close(False) : XLAPP.Quit()
                Exit Sub
            End If

            SheetFound = False
            For I = 1 To TotalSheets
                SheetNbr = SheetNbr + 1
                SheetName = XLWB.Worksheets.Item(SheetNbr).Name
                If UCase(SheetName) = "SFPER" Then
                    XLWS = XLWB.Worksheets.Item(SheetNbr)
                    SheetFound = True
                    Exit For
                End If
            Next I

            If Not SheetFound Then
                sTxt = "The Work Sheet 'SFPER' in Template file " & OutputFileName & " can not be found." & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, , "Sheet not found")
                XLWB.Close(False) : XLAPP.Quit()
                Exit Sub
            End If
            SheetAbbreviation = "SFPER"

            ' DoNewPage reads StartRow after this call. A cancel closes the workbook unsaved and
            ' quits Excel before returning, all on the one-line If.
            FindStartRow()
            If Not ExitOkay Then XLWB.Close(False) : XLAPP.Quit() : Exit Sub
        End If

        For SortSub = 1 To TotSortSub
            ' Recovers the report index from the last five key characters, so rows come out in
            ' map-code order.
            ReportSub = Val(Right(SortArray(SortSub), 5))

            ' The progress bar is created on the first pass only and is sized to the number of
            ' codes.
            If SortSub = 1 Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = TotReportSub
                Progress.Text = "Writing to Excel ..."
                Progress.Show()
                ProgressShowing = True
            End If

            ' Unless RunMode is 'Reg' or Lorlaro is set, the eleventh sorted code writes a notice
            ' row and stops the loop. Skipped zero-amount codes still count toward the ten.
            If RunMode <> "Reg" And SortSub > 10 And Not Lorlaro Then
                sX = "Printing ceased for unregistered version"
                XLRow = XLRow + 1
                XLWS.Cells(XLRow, "A").Value = sX
                PrtCancelled = True
                Exit For
            End If

            ' The heading is written once, before any detail row, and leaves XLRow on the first
            ' detail row.
            If SortSub = 1 Then DoNewPage()

            ''''''''''''''''''''''''''''''          DETAIL PRINT SECTION OF REPORT:        '''''''''''''''''''''''''''''''

            ' For the Financial Performance Schedule use this: for others remove it
            If Not IncludeLastYear Then
                ' Codes that are zero this year, or zero in both years when comparing, are
                ' skipped. They still advance the progress bar.
                If ReportAmountThisYear(ReportSub) = 0 Then GoTo LoopForPrintDetail
            Else
                If ReportAmountThisYear(ReportSub) = 0 And ReportAmountLastYear(ReportSub) = 0 Then GoTo LoopForPrintDetail
            End If

            ' sLastAcType stays empty until a row has printed, so a template's date heading is
            ' written only once, above the first section.
            If sLastAcType = "" And ReportOutputType = "Template" Then
                PrintDateHeading()
            End If
            sCrtAcType = ReportAcType(ReportSub)

            ' The first printed row writes a Revenue or Expenses heading. A later type change
            ' prints the previous section's total and, when moving to EXP, an Expenses heading.
            If sCrtAcType <> sLastAcType Then
                If sLastAcType = "" Then
                    ' Print REV/EXP Heading
                    If sCrtAcType = "REV" Then
                        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, "A")).Font.Bold = True
                        XLWS.Cells(XLRow, DescrCol).Value = "Revenue"
                        XLRow = XLRow + 1
                        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "A")).Font.Bold = False
                    Else
                        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
                        XLWS.Cells(XLRow, DescrCol).Value = "Expenses"
                        XLRow = XLRow + 1
                        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = False
                    End If
                Else
                    If sLastAcType <> "" Then
                        ' PrintLastTotal clears TotalAmountThisYear, so this guard skips a section
                        ' total whose this-year figures net to zero.
                        If TotalAmountThisYear <> 0 Then PrintLastTotal()
                    End If
                    If sCrtAcType = "EXP" Then
                        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
                        XLWS.Cells(XLRow, DescrCol).Value = "Expenses"
                        XLRow = XLRow + 1
                    End If
                    XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = False
                    sLastAcType = sCrtAcType
                End If
            End If

            ' Detail amounts show as whole numbers with thousands separators, and negatives in red
            ' parentheses.
            XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "##,##,###,##0;[Red](###,##0)"
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "##,##,###,##0;[Red](###,##0)"
            End If
            TotThisYr = ReportAmountThisYear(ReportSub) : Roundup(TotThisYr, 0)
            TotLastYr = ReportAmountLastYear(ReportSub) : Roundup(TotLastYr, 0)

            '... Print Data here ...
            ' This is the standard detail print line:
            ' If you want to omit the code you must NOT print the relevant line.

            If ShowMapCodes Then
                XLWS.Cells(XLRow, MapCodeCol).Value = ReportCode(ReportSub)
            End If
            XLWS.Cells(XLRow, DescrCol).Value = ReportDescr(ReportSub)
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotThisYr)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotLastYr)
            End If

            ' REV rows add to the revenue totals and to TotalAmountThisYear, while EXP rows
            ' subtract from it. TotalAmountThisYear is used only as the non-zero test before a
            ' mid-report section total. These sums use the ReportAmount values, not TotThisYr.
            If sCrtAcType = "REV" Then
                TotalRevenueThisYear = TotalRevenueThisYear + ReportAmountThisYear(ReportSub)
                TotalAmountThisYear = TotalAmountThisYear + ReportAmountThisYear(ReportSub)
                If IncludeLastYear Then
                    TotalRevenueLastYear = TotalRevenueLastYear + ReportAmountLastYear(ReportSub)
                    TotalAmountLastYear = TotalAmountLastYear + ReportAmountLastYear(ReportSub)
                End If
            Else
                TotalExpenseThisYear = TotalExpenseThisYear + ReportAmountThisYear(ReportSub)
                TotalAmountThisYear = TotalAmountThisYear - ReportAmountThisYear(ReportSub)
                If IncludeLastYear Then
                    TotalExpenseLastYear = TotalExpenseLastYear + ReportAmountLastYear(ReportSub)
                    TotalAmountLastYear = TotalAmountLastYear + ReportAmountLastYear(ReportSub)
                End If
            End If

            ' XLRow advances only for printed rows, so skipped codes leave no gaps.
            XLRow = XLRow + 1
            TotLines = TotLines + 1
            SomethingPrinted = True
            sLastAcType = sCrtAcType

LoopForPrintDetail:
            Progress.PBar.Value = SortSub
            System.Windows.Forms.Application.DoEvents()
        Next SortSub

        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

        ' The last section has no type change after it, so its total is printed here, even when it
        ' nets to zero.
        If sLastAcType <> "" Then
            PrintLastTotal()
        End If

        ' The surplus line is written only when at least one detail row printed. MainWrapup runs
        ' in every case that reaches this point.
        If SomethingPrinted Then
            PrintSummary()
        End If
        MainWrapup()

    End Sub

    ''' <summary>
    ''' Underlines the last detail row across the amount columns. It then writes the total for the
    ''' section named by sLastAcType from the cumulative totals and leaves one blank row by moving
    ''' XLRow down two.
    ''' </summary>
    Private Sub PrintLastTotal()
        XLWS.Range(XLWS.Cells(XLRow - 1, AmountThisYrCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
        XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "$##,###,##0;[Red]($###,##0)"
        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, "A")).Font.Bold = True
        If sLastAcType = "REV" Then
            XLWS.Cells(XLRow, DescrCol).Value = "Total Revenue"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalRevenueThisYear)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalRevenueLastYear)
            End If
        Else
            XLWS.Cells(XLRow, DescrCol).Value = "Total Expenses"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalExpenseThisYear)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalExpenseLastYear)
            End If
        End If

        XLRow = XLRow + 2
        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, "A")).Font.Bold = False
        TotalAmountThisYear = 0
    End Sub

    ''' <summary>
    ''' Writes revenue minus expenses for each year. For example, revenue 120,000 and expenses
    ''' 95,500 give 24,500, and a negative result shows red in parentheses. The amount cells are
    ''' shaded with RGBC1-RGBC3 and given a double bottom border.
    ''' </summary>
    Private Sub PrintSummary()
        PageNbr = 0
        NeedHdg = True
        NewPage = True

        XLWS.Range(XLWS.Cells(XLRow - 1, AmountThisYrCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
        If IncludeLastYear Then
            XLWS.Range(XLWS.Cells(XLRow - 1, AmountLastYrCol), XLWS.Cells(XLRow - 1, AmountLastYrCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
        End If
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
        XLWS.Cells(XLRow, DescrCol).Value = "Surplus (Deficit) for the Year"
        XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "$##,###,##0;[Red]($###,##0)"
        XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalRevenueThisYear - TotalExpenseThisYear)
        If IncludeLastYear Then
            XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "$##,###,##0;[Red]($###,##0)"
            XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalRevenueLastYear - TotalExpenseLastYear)
        End If
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlDouble
        XLRow = XLRow + 1
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = False
    End Sub

    ''' <summary>
    ''' Underlines the previous row from the description column to the rightmost amount column.
    ''' </summary>
    Private Sub DrawExcelLine()
        XLWS.Range(XLWS.Cells(XLRow - 1, DescrCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
    End Sub

    ''' <summary>
    ''' Sets the page layout, writes the column-heading row at XLRow and freezes the panes below it.
    ''' In template mode XLRow jumps to StartRow, and ReportHeading runs only when StartRow is 1.
    ''' </summary>
    Private Sub DoNewPage()
        ' Nothing on this page needs changing UNLESS you want to add an extra line of print to the page heading
        TotLines = 0
        HdgText = "Statement of Financial Performance"
        MergeCols = "BE"
        XLWS.ResetAllPageBreaks()
        XLWS.ResetAllPageBreaks()

        ' Adds a vertical page break at the cell in row 52, column 18.
        XLWS.VPageBreaks.Add(XLWS.Cells(52, 18))
        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1
        XLWS.PageSetup.Zoom = False
        If NeedHdg = False Then
            NewPage = False
        Else
            With XLWS
                .PageSetup.Zoom = False
                .PageSetup.FitToPagesTall = False
                .PageSetup.FitToPagesWide = 1
            End With
            NeedHdg = True
            PageNbr = 0
            NoDateStamp = True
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
                ' If the print dialog shown by ReportHeading is cancelled, the column headings are
                ' skipped and only the panes are frozen.
                ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, PrnCopies, PrtCancelled)
                If PrtCancelled Then GoTo FreezeThePanes
            End If
            ' Sets column widths: the description column is 50 characters wide and the amount
            ' columns are 12.
            XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, DescrCol)).ColumnWidth = 50
            XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol)).ColumnWidth = 12
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
            XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Excel.Constants.xlRight
            XLWS.Cells(XLRow, DescrCol).Value = "Description"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = "This Year"
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).Value = "Last Year"
            End If
            XLRow = XLRow + 1

            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False
            If ReportOutputType = "Template" Then
                ' Template output also underlines the heading row just written.
                XLWS.Range(XLWS.Cells(XLRow - 1, "A"), XLWS.Cells(XLRow - 1, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
            End If

FreezeThePanes:
            ' FreezePanes works on the selected cell in the active window. Any error is swallowed
            ' so the report carries on.
            Try
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "A")).Select()
                XLAPP.ActiveWindow.FreezePanes = True

            Catch ex As Exception

            End Try
        End If
    End Sub

End Module
