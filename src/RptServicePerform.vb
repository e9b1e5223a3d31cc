' Builds a Statement of Service Performance in Excel. It asks for a date range and account filter,
' then loads accounts and map codes, and reads profit and loss for the period and, when asked, for
' the same period a year earlier. Accounts are grouped by their service-performance map code, so
' each distinct code becomes one report line holding the summed amounts of its accounts.
' ServicePerformance writes those lines into a new workbook or into the "SSP" sheet of a template,
' calling DoNewPage before the first line and PrintSummary after the last. The module totals and
' the shared XLRow pointer carry state between these steps.
Imports System.Windows.Forms
Imports System.Math
Imports Microsoft.Office.Interop.Excel

Module RptServicePerform
    ''' <summary>
    ''' Running totals of every line written, reset at the start of each run and read only by
    ''' PrintSummary for the closing total row.
    ''' </summary>
    Dim TotServiceThisYear As Decimal, TotServiceLastYear As Decimal
    Public Sub ServicePerformance(ByRef RptNo As String)

        ' Shared report flags and counters are reset on every run so that values left by an
        ' earlier report do not carry into this one.
        IncludeGJ = True                                'False=ignore GJ lines, True=include GJ lines
        PrintAcNbrs = 0
        PrintToPrinter = 0
        PrintToFile = 1                                 '1=Print to File - 0=Print to printer
        OutputFileType = "EXCEL"
        sLastJobCode = ""                               'identify last job code printed
        sLastLD = ""                                    'identify last Letter Digit read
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
        TotServiceThisYear = 0
        TotServiceLastYear = 0
        sLastLD = ""
        sLastAcType = ""
        sReportType = ""

        Testing = False

        ' A zero PercentDecimals setting is replaced by True; any other value is copied unchanged.
        If PercentDecimals = 0 Then
            PCDecimals = True
        Else
            PCDecimals = PercentDecimals
        End If

        ' Below tier level 3 the report is refused before any dialog is shown or any data is read.
        If TierLevel < 3 Then
            sTxt = "Your current Tier Level = 4" & vbCrLf & vbCrLf
            sTxt = sTxt & "Please change your Tier level in 'Preferences'"
            N = MsgBox(sTxt, MsgBoxStyle.OkOnly, "Tier Level")
            Exit Sub
        End If

        '********************************************************************************
        '   select dates for report
        '********************************************************************************
        If Not DatefromKeys Then
            ' DatefromKeys picks which date dialog is shown; both supply FromDateX and ToDateX,
            ' and the financial year bounds come from the shared start and end values either way.
            DateRangeMth.ShowDialog()                      'input date range 
            If Not ExitOkay Then                         'user selected to exit from date dialog form
                Exit Sub
            End If
            sFromDate = DateRangeMth.FromDateX
            sToDate = DateRangeMth.ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear
        Else
            DateRange.ShowDialog()                      'input date range 
            If Not ExitOkay Then                         'user selected to exit from date dialog form
                Exit Sub
            End If
            sFromDate = DateRange.FromDateX
            sToDate = DateRange.ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear
        End If

        If Not ExitOkay Then                            'user selected to exit from date dialog form
            Exit Sub
        End If
        '   setup dates for sql query
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sODBCFromDate, sODBCToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)

        ' The filter dialog is the last user step; cancelling it ends the run before any accounts
        ' or files are read.
        FilterReportFile.ShowDialog()                   'identify accts to be included for each report line
        If Not ExitOkay Then                         'user selected to exit from filter dialog form
            Exit Sub
        End If

        sFirstDigit = "1"
        sLastDigit = ""

        '    Get all Accounts data from MYOB
        If Not AccountsLoadedByID Then
            ' Accounts are loaded only once, guarded by AccountsLoadedByID, and pressing Escape
            ' during the load abandons the report.
            ReadAccountsByID(AcCode, AcName, AcType, AcSubType, AcLevel, TotAcSub, MaxAcSub)
            If EscapeKeyPressed Then Exit Sub
        End If
        If TotAcSub = 0 Then
            N = MsgBox("No Accounts found in your data file", , "No Accounts")
            Exit Sub
        End If

        ' The map description file and the map file are each read only once, guarded by their
        ' flags; a failed read clears ExitOkay and stops the report.
        If Not MapCodesHaveBeenRead Then
            ReadTheMapDescrFile()                        'read and check Map Code - Descr file
            If Not ExitOkay Then Exit Sub
        End If
        If Not MapFileHasBeenRead Then
            'read map file and validate file format
            ReadAndCheckTheMYOBMapFile()
            If Not ExitOkay Then Exit Sub
        End If

        ' Validation pass: every non-blank AcServPerfCode must match some entry in AryMapCode. The
        ' first code with no match stops the whole report with a message naming the code and
        ' account, before any profit and loss is read. Blank codes leave the account out of the
        ' report.
        For AcSub = 1 To TotAcSub
            sCrtAcCode = AcCode(AcSub)
            sX = AcServPerfCode(AcSub)
            If sX <> "" Then
                Okay = False
                For I = 1 To TotMapCodeSub                       'check if code on file
                    If AryMapCode(I) = sX Then
                        Okay = True
                    End If
                Next I
                If Not Okay Then
                    N = MsgBox("The Map Code " & sX & " for Account " & sCrtAcCode & " can not be found in your Map file", , "MapCode not Valid")
                    Exit Sub
                End If
            End If
        Next AcSub

        sReportingBasis = "Accrual"

        ' The first read covers the chosen period with ReadingLastYear cleared; the second read
        ' below runs only when the prior year is wanted, with the flag set.
        ReadingLastYear = 0
        ReadProfitAndLoss()
        If Not ExitOkay Then Exit Sub
        '********************************************************************************
        '   read Profit and Loss for last year
        '********************************************************************************
        If IncludeLastYear Then
            ' The first four characters of the ODBC date are read as a year with Val, reduced by
            ' one and joined back to the rest, so only the year changes. The shifted dates stay in
            ' the shared variables after this point.
            sX = Mid(sODBCFromDate, 1, 4)       'go back 1 year
            YY = Val(sX)
            YY = YY - 1
            sX = YY
            sODBCFromDate = sX & Mid(sODBCFromDate, 5)

            sX = Mid(sODBCToDate, 1, 4)         'go back 1 year
            YY = Val(sX)
            YY = YY - 1
            sX = YY
            sODBCToDate = sX & Mid(sODBCToDate, 5)

            ReadingLastYear = True
            ReadProfitAndLoss()
            If Not ExitOkay Then Exit Sub
        End If

        ' The report arrays restart at size zero. Index 0 is never used, so report lines run from
        ' 1 to TotReportSub.
        TotReportSub = 0
        MaxReportSub = 0
        ReDim ReportCode(TotReportSub)
        ReDim ReportDescr(TotReportSub)
        ReDim ReportAmountThisYear(TotReportSub)
        ReDim ReportAmountLastYear(TotReportSub)
        ReDim ReportAcType(TotReportSub)

        For AcSub = 1 To TotAcSub
            sX = AcServPerfCode(AcSub)
            If sX <> "" Then                  'Account on file
                MapCodeSub = 0
                For I = 1 To TotMapCodeSub                       'check if code on file
                    If AryMapCode(I) = sX Then
                        MapCodeSub = I
                        ReportSub = 0
                        For J = 1 To TotReportSub                       'check if code on file
                            If ReportCode(J) = sX Then          '   found report code
                                ReportSub = J
                            End If
                        Next J
                        ' A new line takes its description from the map file and its type from the
                        ' first character of the account code that created it. Later accounts with
                        ' the same code only add to its amounts.
                        If ReportSub = 0 Then           '   not on file, add a new Report line
                            TotReportSub = TotReportSub + 1
                            ' Capacity grows in steps of 100. Adding the 101st line, for instance,
                            ' finds 101 > 100 and enlarges every array to 200 while Preserve keeps
                            ' the existing entries.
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
                            ReportAcType(ReportSub) = Microsoft.VisualBasic.Left(AcCode(AcSub), 1)
                        End If
                        ReportAmountThisYear(ReportSub) = ReportAmountThisYear(ReportSub) + ProfitLossThisYear(AcSub)
                        ReportAmountLastYear(ReportSub) = ReportAmountLastYear(ReportSub) + ProfitLossLastYear(AcSub)
                    End If
                Next I
            End If
        Next AcSub

        '********************************************************************************
        '   set up spreadsheet
        '********************************************************************************
        If BodyFont = 0 Then BodyFont = 9
        ' Page lengths are set only for font sizes 8, 9 and 10, and only when no length has been
        ' set already. Any other size leaves them at zero.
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
        RptLines = LSLines
        PrnOrient = ePrtOrient.Landscape
        sX = "ABCDEFGHIJKLMNO"                     'table of column identifiers for Excel
        NextCol = 1                                'first column will be [A], 2nd will be [B], etc

        ' Both output types use the same layout: the map code in A, the description in B, this
        ' year in D and last year in E. sRightCol marks the rightmost amount column used by the
        ' heading, total and border ranges.
        If ReportOutputType = "StandAlone" Then             'Standard output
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

        If ReportOutputType = "Template" Then               'Template output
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

        '********************************************************************************
        '   set up Output file to receive report
        '   Standard Output - use default output file 
        '   Template output - use chosen template file and copy to separate output file
        '********************************************************************************
        PrintToFile = True
        PrintToPrinter = 0
        OutputFileType = "EXCEL"
        OutputFilePath = ReportOutputPath
        OutputFileName = ReportOutputName

        If ReportOutputType = "StandAlone" Then             '   Standard Output
            ' Standalone output goes to a fresh workbook opened in portrait and scaled to fit one
            ' page wide, with writing starting at row 1.
            OpenExcelFile(XLAPP, XLWB, XLWS, "P")           'open output file in portrait
            XLWS.PageSetup.Orientation = XlPageOrientation.xlPortrait
            XLWS.PageSetup.Zoom = 80
            XLWS.PageSetup.FitToPagesWide = 1
            XLRow = 1
            ExcelFile = True
            ShowPrtDialog = 0
        End If

        If ReportOutputType = "Template" Then               '   Template Output
            ' The template is first copied to "Copy of <name>" in the same folder, and the
            ' original file is then opened and written to, so the copy holds the contents from
            ' before this run.
            If My.Computer.FileSystem.FileExists(OutputFilePath & OutputFileName) Then
                sX = "Copy of " & OutputFileName
                FileCopy(OutputFilePath & OutputFileName, OutputFilePath & sX)
            Else
                sTxt = "The Template file " & OutputFileName & " does not exist." & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, vbOKOnly, "File not found")
                Exit Sub
            End If
            XLAPP = New Microsoft.Office.Interop.Excel.Application
            XLWB = XLAPP.Workbooks.Open(OutputFilePath & OutputFileName)
            SheetNbr = 0                                                    '   find Work Sheet "SSP" 
            TotalSheets = XLWB.Worksheets.Count
            ' A template with fewer than two sheets is rejected before the search. On every
            ' failure the workbook is closed without saving and Excel is quit.
            If TotalSheets < 2 Then
                sTxt = "There are not enough Work Sheets in Template file " & OutputFileName & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, vbOKOnly, "Sheet not found")
                XLWB.Close(False) : XLAPP.Quit()
                Exit Sub
            End If
            SheetFound = 0
            ' The sheet search ignores case; SheetNbr advances in step with I, so each sheet is
            ' checked once.
            For I = 1 To TotalSheets
                SheetNbr = SheetNbr + 1
                SheetName = XLWB.Worksheets.Item(SheetNbr).Name
                If UCase(SheetName) = "SSP" Then
                    XLWS = XLWB.Worksheets.Item(SheetNbr)
                    SheetFound = True
                    Exit For
                End If
            Next I
            If Not SheetFound Then
                sTxt = "The Work Sheet 'SSP' in Template file " & OutputFileName & " can not be found." & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, vbOKOnly, "Sheet not found")
                XLWB.Close(False) : XLAPP.Quit()
                Exit Sub
            End If
            SheetAbbreviation = "SSP"
            ' FindStartRow runs after the sheet is chosen; DoNewPage later places the heading at
            ' StartRow.
            FindStartRow()                                 '   find starting line to print to
            If Not ExitOkay Then XLWB.Close(False) : XLAPP.Quit() : Exit Sub
        End If

        ' All heading and progress setup happens on the first pass. With no report lines the loop
        ' body never runs, so no heading or summary is written, but MainWrapup still runs.
        For ReportSub = 1 To TotReportSub
            If ReportSub = 1 Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = TotReportSub
                Progress.Text = "Writing to Excel ..."
                Progress.Show()
                ProgressShowing = True
            End If

            ' In an unregistered run, output stops at the 16th report line. Lines skipped for zero
            ' amounts still count toward that limit, because ReportSub counts every line.
            If RunMode <> "Reg" And ReportSub > 15 And Not Lorlaro Then
                sX = "Printing ceased for unregistered version"
                XLRow = XLRow + 1
                XLWS.Cells(XLRow, "A").Value = sX
                PrtCancelled = True
                Exit For
            End If

            If ReportSub = 1 Then DoNewPage()

            If ReportSub = 1 And ReportOutputType = "Template" Then  'print date range heading 
                PrintDateHeading()
            End If

            If ReportSub = 1 Then
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
                XLWS.Cells(XLRow, DescrCol).Value = "Entity Output Summmary"
                XLRow = XLRow + 1

                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = False
            End If

            ' A line is skipped only when all shown amounts are zero; with last year included, a
            ' line whose this-year amount is zero still appears if last year is non-zero. Skipped
            ' lines still update the progress bar.
            If Not IncludeLastYear Then
                If ReportAmountThisYear(ReportSub) = 0 Then
                    GoTo SkipIt
                End If
            Else
                If ReportAmountThisYear(ReportSub) = 0 And ReportAmountLastYear(ReportSub) = 0 Then
                    GoTo SkipIt
                End If
            End If

            If ShowMapCodes Then XLWS.Cells(XLRow, "A").value = ReportCode(ReportSub)
            XLWS.Cells(XLRow, DescrCol).Value = ReportDescr(ReportSub)

            ' The format shows thousands separators, with negatives in red inside parentheses.
            XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "##,###,##0;[Red](###,##0)"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(ReportAmountThisYear(ReportSub))
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "##,###,##0;[Red](###,##0)"
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(ReportAmountLastYear(ReportSub))
            End If
            ' Every written line adds to the totals whatever its sign or account type.
            TotServiceThisYear = TotServiceThisYear + ReportAmountThisYear(ReportSub)
            TotServiceLastYear = TotServiceLastYear + ReportAmountLastYear(ReportSub)
            'write the account to the output file and update the row number
            XLRow = XLRow + 1
            TotLines = TotLines + 1
            SomethingPrinted = True

SkipIt:
            Progress.PBar.Value = ReportSub
            System.Windows.Forms.Application.DoEvents()
        Next ReportSub

        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

        ' The total row is written only when at least one detail line was written.
        If SomethingPrinted Then PrintSummary()

        MainWrapup()

    End Sub

    ''' <summary>
    ''' Writes the bold total row at XLRow after underlining the last detail row. The amount cells
    ''' get a dollar format, a fill colour from RGBC1 to RGBC3 and a double bottom border, and XLRow
    ''' then moves past the total.
    ''' </summary>
    Private Sub PrintSummary()

        PageNbr = 0
        NeedHdg = True
        NewPage = True
        DrawExcelLine()

        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Cells(XLRow, DescrCol).Value = "Outputs for the Year"
        XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "$##,###,##0;[Red]($###,##0)"
        XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotServiceThisYear)          'put total in the correct columns
        If IncludeLastYear Then
            XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "$##,###,##0;[Red]($###,##0)"
            XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotServiceLastYear)      'put total in the correct columns
        End If
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlDouble

        XLRow = XLRow + 1

        Exit Sub

    End Sub

    ''' <summary>
    ''' XLRow always points at the next empty row, so the line goes under the row just written,
    ''' across the amount columns only.
    ''' </summary>
    Private Sub DrawExcelLine()
        XLWS.Range(XLWS.Cells(XLRow - 1, AmountThisYrCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
    End Sub

    ''' <summary>
    ''' Prepares the sheet for the first report line: it sets page breaks and fit-to-width, writes
    ''' the report heading when allowed, writes the column titles at XLRow and moves XLRow to the
    ''' first data row.
    ''' </summary>
    Private Sub DoNewPage()

        TotLines = 0
        HdgText = "Statement of Service Performance "
        MergeCols = "BE"
        XLWS.ResetAllPageBreaks()
        ' The vertical page break is set at row 52, column 18.
        XLWS.VPageBreaks.Add(XLWS.Cells(52, 18))
        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1
        XLWS.PageSetup.Zoom = False
        NeedHdg = True
        PageNbr = 0
        NoDateStamp = True

        ' In template output, the report heading is written only when the start row is 1; from any
        ' later start row, only the column titles are written at StartRow.
        If ReportOutputType = "Template" Then
            XLRow = StartRow
            If StartRow = 1 Then
                Okay = True
            Else
                Okay = False
            End If
        Else
            Okay = True
        End If                                  ' okay for start row

        If Okay Then
            ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, PrnCopies, PrtCancelled)
            ' If the heading step reports a cancel, the column titles are skipped, but the
            ' freeze-pane step below still runs.
            If PrtCancelled Then GoTo SkipAll
        End If

        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, DescrCol)).ColumnWidth = 50
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, AmountThisYrCol)).ColumnWidth = 12
        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, AmountThisYrCol)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
        XLWS.Cells(XLRow, DescrCol).Value = "Description"
        XLWS.Cells(XLRow, AmountThisYrCol).Value = "This Year"
        If IncludeLastYear Then XLWS.Cells(XLRow, AmountLastYrCol).Value = "Last Year"
        XLRow = XLRow + 1
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False
        XLWS.Cells(XLRow, sRightCol).numberformat = "$##,###,##0;($###,##0)"

        ' Only template output gets a rule under the column-title row.
        If ReportOutputType = "Template" Then
            XLWS.Range(XLWS.Cells(XLRow - 1, "A"), XLWS.Cells(XLRow - 1, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
        End If

SkipAll:
        'Set focus to new sheet and freeze top rows for heading
        Try
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "A")).Select()
            XLAPP.ActiveWindow.FreezePanes = True
        Catch ex As Exception
        End Try

        Exit Sub

    End Sub

End Module
