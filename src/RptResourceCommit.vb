' Builds an Excel statement of resources and commitments from account balances grouped by the map
' code set on each account. ResourceComitt resets shared report state, asks for a filter and a
' date range, loads accounts and map files, checks every account's map code, and reads balances at
' the end date (and one year earlier when IncludeLastYear is set). It then sums balances per map
' code, sorts the codes, and writes section headings, detail rows, section totals and the Total
' Resources and Total Committments lines to a new workbook or to the SRC sheet of a template.
' PrintLastTotal and DoNewPage work on the same row cursor XLRow, column letters and running
' totals, so they rely on ResourceComitt having set these first.
Imports Microsoft.Office.Interop

Module RptResourceCommit

    Private RCSub As Short
    Private TotRCSub As Short
    Private MaxRCSub As Short
    Private AryRCCode() As String
    Private AryRCDescr() As String
    Private AryRCAmount() As Decimal
    Private AryRCType() As String
    ''' <summary>
    ''' Heading flags use 0 for not yet written and -1 once written. Each heading is written at most
    ''' once per run.
    ''' </summary>
    Private CommittmentHdg As Short
    Private TotalResHdg As Short
    ''' <summary>
    ''' Running totals for resource codes (SRC1 to SRC4) and commitment codes (SRC5 to SRC7), kept
    ''' separately for this year and last year.
    ''' </summary>
    Private TotalResourcesThisYear As Decimal
    Private TotalResourcesLastYear As Decimal
    Private TotalCommittmentsThisYear As Decimal
    Private TotalCommittmentsLastYear As Decimal
    ''' <summary>
    ''' The report stops with no output if the user cancels a dialog (ExitOkay False), Tier Level is
    ''' 3, no accounts exist, or a map code is missing. Flags in this module use -1 for true and 0
    ''' for false.
    ''' </summary>
    Public Sub ResourceComitt(ByRef RptNo As String)

        ' Totals, heading flags and the row cursor are module-level or shared. Resetting them here
        ' keeps values from an earlier run out of this report.
        CommittmentHdg = 0
        IncludeGJ = -1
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
        NeedHdg = -1
        NewPage = 0
        NbrWdth = 12
        PageNbr = 0
        PrtCancelled = 0
        RoyaltyOnly = True
        ShowPrtDialog = -1
        SomethingPrinted = 0
        SubTotalThisYear = 0
        SubTotalLastYear = 0
        TotArySub = 0
        TotLines = 0
        TotalResHdg = 0

        TotalCashBalanceThisYear = 0
        TotalResourcesThisYear = 0
        TotalCommittmentsThisYear = 0
        TotalCashBalanceLastYear = 0
        TotalResourcesLastYear = 0
        TotalCommittmentsLastYear = 0
        XLRow = 0
        sLastLD = ""
        sLastAcType = ""
        sReportType = ""
        Testing = False
        ReDim SectionTotal(10)
        ' Tier Level 3 blocks this report before any dialog is shown.
        If TierLevel = 3 Then
            sTxt = "Your current Tier Level = 3" & vbCrLf & vbCrLf
            sTxt = sTxt + "Please change your Tier level in 'Preferences'"
            N = MsgBox(sTxt, vbOKOnly, "Tier Level")
            Exit Sub
        End If

        FilterReportFile.ShowDialog()
        If ExitOkay = False Then Exit Sub
        ' Both branches fill the same date and financial-year variables. DatefromKeys only chooses
        ' which dialog collects the range.
        If Not DatefromKeys Then
            DateRangeMth.ShowDialog()
            If ExitOkay = False Then Exit Sub
            sFromDate = DateRangeMth.FromDateX
            sToDate = DateRangeMth.ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear
        Else
            DateRange.ShowDialog()
            If ExitOkay = False Then Exit Sub
            sFromDate = DateRange.FromDateX
            sToDate = DateRange.ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear
        End If
        'Set ODBC Dates
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sODBCFromDate, sODBCToDate, _
                        sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, _
                        ReportDate)
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, _
                        sFlippedStartFinYear, sFlippedEndFinYear)
        sFirstDigit = "1"
        sLastDigit = ""

        ' Accounts are read once and reused by later runs while AccountsLoadedByID stays set.
        If AccountsLoadedByID = False Then
            ReadAccountsByID(AcCode, AcName, AcType, AcSubType, AcLevel, TotAcSub, MaxAcSub)
            If EscapeKeyPressed Then Exit Sub
        End If
        If TotAcSub = 0 Then
            N = MsgBox("No Accounts found in your data file", vbOKOnly, "No Accounts")
            Exit Sub
        End If
        If MapCodesHaveBeenRead = False Then
            ReadTheMapDescrFile()
            If ExitOkay = False Then Exit Sub
        End If

        If MapFileHasBeenRead = False Then
            ReadAndCheckTheMYOBMapFile()
            If ExitOkay = False Then Exit Sub
        End If
        'Check for MapCodes on Accounts
        For AcSub = 1 To TotAcSub
            sCrtAcCode = AcCode(AcSub)
            sX = AcResComCode(AcSub)
            If sX = "" Then GoTo NxtAc
            Okay = False
            For I = 1 To TotMapCodeSub
                If AryMapCode(I) = sX Then Okay = True
            Next
            If Okay = False Then
                N = MsgBox("The Map Code " & sX & " for Account " & sCrtAcCode & " can not be found in your Map file", _
                           vbOKOnly, "MapCode not Valid")
                Exit Sub
            End If
NxtAc:
        Next

        ' Balance arrays are sized to the account count so that BalSheetBalance…(AcSub) lines up
        ' with AcCode(AcSub) in the totals loop below.
        ReDim BalSheetAcCode(TotAcSub)
        ReDim BalSheetBalanceThisYear(TotAcSub)
        ReDim BalSheetBalanceLastYear(TotAcSub)
        ReDim BalSheetCurrency(TotAcSub)
        ReDim BalSheetIsFunds(TotAcSub)

        ' sToDate is read as DD/MM/YYYY by position: characters 7-10 give the year, 4-5 the month
        ' and 1-2 the day. For example, "DD/MM/YYYY" becomes "YYYY-MM-DD".
        sX = sToDate
        sYY = Mid(sX, 7, 4)
        sMM = Mid(sX, 4, 2)
        sDD = Mid(sX, 1, 2)
        sBalanceDate = sYY & "-" & sMM & "-" & sDD
        ' ReadingLastYear is 0 for the first read at the end date and -1 for the second read,
        ' which uses the same day and month with the year reduced by one.
        ReadingLastYear = 0

        ReadBalanceSheet()
        If IncludeLastYear Then
            YY = Val(sYY)
            YY = YY - 1
            sYY = CStr(YY)
            sBalanceDate = sYY & "-" & sMM & "-" & sDD
            ReadingLastYear = -1
            ReadBalanceSheet()
        End If

        ' ExitOkay is tested only after both reads, so a failure in the first read still lets the
        ' second read run.
        If ExitOkay = False Then Exit Sub
        'Report for of MapCodes
        TotReportSub = 0
        MaxReportSub = 0
        ReDim ReportCode(TotReportSub)
        ReDim ReportDescr(TotReportSub)
        ReDim ReportAmountThisYear(TotReportSub), ReportAmountLastYear(TotReportSub)
        ReDim ReportAcType(TotReportSub)
        ' One report row is built per distinct map code. Each account's balances are added to the
        ' row for its code, so two accounts with the same code give a single row holding their
        ' sum.
        For AcSub = 1 To TotAcSub
            sCrtAcCode = AcCode(AcSub)
            sCrtLD = Left(sCrtAcCode, 1)
            sX = AcResComCode(AcSub)
            If sX = "" Then GoTo NextAcct
            MapCodeSub = 0
            For I = 1 To TotMapCodeSub
                If AryMapCode(I) = sX Then
                    MapCodeSub = I
                    ReportSub = 0
                    ' A linear search over the codes already collected. ReportSub stays 0 when the
                    ' code is new, and a new row is then added.
                    For J = 1 To TotReportSub
                        If ReportCode(J) = sX Then ReportSub = J
                    Next
                    If ReportSub = 0 Then
                        TotReportSub = TotReportSub + 1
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
                    ReportAmountThisYear(ReportSub) = ReportAmountThisYear(ReportSub) + BalSheetBalanceThisYear(AcSub)
                    ReportAmountLastYear(ReportSub) = ReportAmountLastYear(ReportSub) + BalSheetBalanceLastYear(AcSub)
                    sX = ReportCode(ReportSub)
                    sX1 = Mid(sX, 4)
                    ReportAcType(ReportSub) = ReportCode(ReportSub)
                End If
NxtMapCode:
            Next
NextAcct:
        Next
        If TotReportSub = 0 Then
            N = MsgBox("No Map Codes found in your Map file", vbOKOnly, "No MapCodes")
            Exit Sub
        End If

        ' Line counts are set only when PTLines is still 0 and the font is 8, 9 or 10. Any other
        ' font leaves PTLines and LSLines as they were.
        If BodyFont = 0 Then BodyFont = 9    'Set default Bodyfont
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

        'Define excel columns
        sX = "ABCDEFGHIJKLMNO"
        NextCol = 1 ' must use 1.
        ' Both output types use the same layout: A map code, B description, C notes, D this year,
        ' E last year. sRightCol is the rightmost amount column and sets how wide the bold and
        ' shaded ranges reach.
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
        'Report is to be in mapcode sequence
        SortLen = 20
        TotSortSub = 0
        ReDim SortArray(TotReportSub)
        For ReportSub = 1 To TotReportSub
            SortArray(ReportSub) = Space(SortLen)
            sX = ReportCode(ReportSub)
            sX1 = Left(sX, 3)
            sX2 = Mid(sX, 4, 2)
            If Len(sX2) = 1 Then sX2 = "0" & sX2
            sX3 = sX1 & sX2
            Mid(SortArray(ReportSub), 1, 15) = sX3
            Mid(SortArray(ReportSub), 16, 5) = CStr(ReportSub)
        Next
        TotSortSub = TotReportSub
        QSort(SortArray, 1, TotSortSub, "A")

        'Set output variables
        PrintToFile = -1
        PrintToPrinter = 0
        OutputFileType = "EXCEL"
        OutputFilePath = ReportOutputPath
        OutputFileName = ReportOutputName
        ' A standalone workbook is opened, set to portrait, 80% zoom and one page wide, and
        ' writing starts at row 1.
        If ReportOutputType = "StandAlone" Then
            OpenExcelFile(XLAPP, XLWB, XLWS, "P")
            XLWS.PageSetup.Orientation = Excel.XlPageOrientation.xlPortrait
            XLWS.PageSetup.Zoom = 80
            XLWS.PageSetup.FitToPagesWide = 1
            XLRow = 1
            ExcelFile = -1
            ShowPrtDialog = 0
        End If

        If ReportOutputType = "Template" Then
            ' The template is copied to "Copy of <name>" in the same folder before the original
            ' file is opened and written, so the copy keeps the template as it was.
            If My.Computer.FileSystem.FileExists(OutputFilePath & OutputFileName) Then
                sX = "Copy of " & OutputFileName
                FileCopy(OutputFilePath & OutputFileName, OutputFilePath & sX)
            Else
                sTxt = "The Template file " & OutputFileName & " does not exist." & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, vbOKOnly, "File not found")
                Exit Sub
            End If
            XLAPP = New Excel.Application
            XLWB = XLAPP.Workbooks.Open(OutputFilePath & OutputFileName)
            'Check if SRC Tabsheet exists.
            SheetNbr = 0
            TotalSheets = XLWB.Worksheets.Count
            ' The template needs at least two sheets. It is closed without saving and Excel is
            ' quit on every failure path, so no Excel instance is left open.
            If TotalSheets < 2 Then
                sTxt = "There are not enough Work Sheets in Template file " & OutputFileName & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, vbOKOnly, "Sheet not found")
                XLWB.Close(False) : XLAPP.Quit()
                Exit Sub
            End If
            SheetFound = 0
            ' Sheet names are compared in upper case, so "src" also matches. If more than one
            ' sheet matches, the last one becomes XLWS.
            For I = 1 To TotalSheets
                SheetNbr = SheetNbr + 1
                SheetName = XLWB.Worksheets(SheetNbr).Name
                If UCase(SheetName) = "SRC" Then
                    XLWS = XLWB.Worksheets(SheetNbr)
                    SheetFound = -1
                End If
            Next
            If Not SheetFound Then
                sTxt = "The Work Sheet 'SRC' in Template file " & OutputFileName & " can not be found." & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, vbOKOnly, "Sheet not found")
                XLWB.Close(False) : XLAPP.Quit()
                Exit Sub
            End If
            SheetAbbreviation = "SRC"
            ' DoNewPage later starts a template run at StartRow. If FindStartRow fails, the
            ' workbook is closed unsaved.
            FindStartRow()
            If ExitOkay = False Then XLWB.Close(False) : XLAPP.Quit() : Exit Sub
        End If
        For SortSub = 1 To TotSortSub
            ' Right(…, 5) takes the index columns 16 to 20, and Val ignores the spaces. For
            ' example, "3    " gives ReportSub 3. Indexes above 99999 would not fit the key.
            ReportSub = Val(Right(SortArray(SortSub), 5))
            ' The progress bar is set up on the first entry, and its range is the number of sort
            ' keys.
            If SortSub = 1 Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = TotSortSub
                Progress.Text = "Writing to Excel ..."
                Progress.Show()
                ProgressShowing = True
            End If

            ' Outside RunMode "Reg", and when Lorlaro is False, output stops after ten sort
            ' entries. The count includes entries that are skipped, and a notice row is written in
            ' column A.
            If RunMode <> "Reg" And SortSub > 10 And Not Lorlaro Then
                sX = "Printing ceased for unregistered version"
                XLRow = XLRow + 1
                XLWS.Cells(XLRow, "A").Value = sX
                PrtCancelled = -1
                Exit For
            End If

            ' The page and column headings are written on the first entry, before the checks
            ' below, so they appear even when that entry is skipped.
            If SortSub = 1 Then DoNewPage()
            sCrtCode = ReportCode(ReportSub)
            ' The group is the first four characters of the code. For example, "SRC215" falls in
            ' group "SRC2".
            sCrtAcType = Left(sCrtCode, 4)
            sCrtDescr = ReportDescr(ReportSub)
            TotThisYr = ReportAmountThisYear(ReportSub)
            TotLastYr = ReportAmountLastYear(ReportSub)
            ' Only codes starting with SRC are printed. Rows that are zero in every year shown are
            ' skipped, and they do not change sLastAcType.
            If Left(sCrtCode, 3) <> "SRC" Then GoTo NextSort
            If Not IncludeLastYear Then
                If TotThisYr = 0 Then GoTo NextSort
            Else
                If TotThisYr = 0 And TotLastYr = 0 Then GoTo NextSort
            End If
            ' In a template, the date heading is written once, just before the first printed row.
            If sLastAcType = "" And ReportOutputType = "Template" Then
                Call PrintDateHeading()
            End If

            ' A change of group closes the previous group with its total and then writes the
            ' heading for the new group. Group order follows the sort, so groups run from SRC1 to
            ' SRC7.
            If sCrtAcType <> sLastAcType Then
                'This is here in case the printout does not have Resources
                If sLastAcType = "" Then
                    XLWS.Cells(XLRow, DescrCol).font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "Schedule of Rescources"
                    XLRow = XLRow + 1
                    XLWS.Cells(XLRow, DescrCol).font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "Bank Accounts and Cash"
                    XLRow = XLRow + 1
                    XLWS.Cells(XLRow, DescrCol).font.Bold = False
                Else
                    If TotalAmountThisYear <> 0 Or TotalAmountLastYear <> 0 Then PrintLastTotal()
                    ' "Total Resources" is written once, on the first move past SRC4.
                    If sCrtAcType > "SRC4" And TotalResHdg = 0 Then
                        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
                        XLWS.Cells(XLRow, AmountThisYrCol).numberformat = _
                                "$##,###,##0;[Red]($###,###,##0)"
                        XLWS.Cells(XLRow, DescrCol).Value = "Total Resources"
                        XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalResourcesThisYear)
                        If IncludeLastYear Then XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalResourcesLastYear)
                        XLRow = XLRow + 2
                        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = False
                        TotalResHdg = -1
                    End If
                    TotalAmountThisYear = 0
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
                    If sCrtAcType = "SRC2" Then XLWS.Cells(XLRow, DescrCol).Value = "Money Held on Behalf of Others"
                    If sCrtAcType = "SRC3" Then XLWS.Cells(XLRow, DescrCol).Value = "Money Owed to the Entity"
                    If sCrtAcType = "SRC4" Then XLWS.Cells(XLRow, DescrCol).Value = "Other Resources"
                    ' On the first group at or above SRC5, the Schedule heading is written and the
                    ' next row is labelled "Money Payable by the Entity". If that group is SRC6 or
                    ' SRC7, the lines below overwrite this same cell with that group's own label.
                    If sCrtAcType >= "SRC5" And CommittmentHdg = 0 Then
                        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
                        XLWS.Cells(XLRow, DescrCol).Value = "Schedule of Committments"
                        XLRow = XLRow + 1
                        CommittmentHdg = -1
                        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
                        XLWS.Cells(XLRow, DescrCol).Value = "Money Payable by the Entity"
                    End If
                    If sCrtAcType = "SRC6" Then XLWS.Cells(XLRow, DescrCol).Value = "Other Committments"
                    If sCrtAcType = "SRC6" Then XLWS.Cells(XLRow, DescrCol).Value = "Other Committments"
                    If sCrtAcType = "SRC7" Then XLWS.Cells(XLRow, DescrCol).Value = "Guarantees"
                    XLRow = XLRow + 1
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = False
                End If
            End If
            ' Detail amounts use a plain number format, and negative values are shown in red in
            ' parentheses. Total rows use the $ format instead.
            XLWS.Cells(XLRow, AmountThisYrCol).numberformat = _
                "##,###,##0;[Red](###,###,##0)"
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).numberformat = _
                    "##,###,##0;[Red](###,###,##0)"
            End If
            ' Codes are compared as text, so "SRC15" falls inside SRC100-SRC190, while "SRC195" or
            ' a bare "SRC1" falls outside and writes no row.
            If sCrtCode >= "SRC100" And sCrtCode <= "SRC190" Then
                XLWS.Cells(XLRow, DescrCol).Value = sCrtDescr
                XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotThisYr)
                If IncludeLastYear Then
                    XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotLastYr)
                End If
                XLRow = XLRow + 1
                ' Each printed row adds to the group total (TotalAmount…) and to the resource
                ' total. PrintLastTotal prints the group total and clears it.
                TotalAmountThisYear = TotalAmountThisYear + TotThisYr
                TotalResourcesThisYear = TotalResourcesThisYear + TotThisYr
                If IncludeLastYear Then
                    TotalAmountLastYear = TotalAmountLastYear + TotLastYr
                    TotalResourcesLastYear = TotalResourcesLastYear + TotLastYr
                End If
            End If
            'Rescources
            If sCrtCode >= "SRC200" And sCrtCode <= "SRC290" Then
                XLWS.Cells(XLRow, DescrCol).Value = sCrtDescr
                XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotThisYr)
                If IncludeLastYear Then
                    XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotLastYr)
                End If
                XLRow = XLRow + 1
                TotalAmountThisYear = TotalAmountThisYear + TotThisYr
                TotalResourcesThisYear = TotalResourcesThisYear + TotThisYr
                If IncludeLastYear Then
                    TotalAmountLastYear = TotalAmountLastYear + TotLastYr
                    TotalResourcesLastYear = TotalResourcesLastYear + TotLastYr
                End If
            End If
            'Resources are credit balances so need to flip sign
            If sCrtCode >= "SRC300" And sCrtCode <= "SRC390" Then
                XLWS.Cells(XLRow, DescrCol).Value = sCrtDescr
                ' Math.Abs makes every amount positive. For example, -1500 and 1500 both print and
                ' add as 1500.
                TotThisYr = Math.Abs(TotThisYr) : TotLastYr = Math.Abs(TotLastYr)
                XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotThisYr)
                If IncludeLastYear Then
                    XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotLastYr)
                End If
                XLRow = XLRow + 1
                TotalAmountThisYear = TotalAmountThisYear + TotThisYr
                TotalResourcesThisYear = TotalResourcesThisYear + TotThisYr
                If IncludeLastYear Then
                    TotalAmountLastYear = TotalAmountLastYear + TotLastYr
                    TotalResourcesLastYear = TotalResourcesLastYear + TotLastYr
                End If
            End If

            If sCrtCode >= "SRC400" And sCrtCode <= "SRC490" Then
                XLWS.Cells(XLRow, DescrCol).Value = sCrtDescr
                XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotThisYr)
                If IncludeLastYear Then
                    XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotLastYr)
                End If
                XLRow = XLRow + 1
                TotalAmountThisYear = TotalAmountThisYear + TotThisYr
                TotalResourcesThisYear = TotalResourcesThisYear + TotThisYr
                If IncludeLastYear Then
                    TotalAmountLastYear = TotalAmountLastYear + TotLastYr
                    TotalResourcesLastYear = TotalResourcesLastYear + TotLastYr
                End If
            End If
            'Committments
            If sCrtCode >= "SRC500" And sCrtCode <= "SRC590" Then
                XLWS.Cells(XLRow, DescrCol).Value = sCrtDescr
                XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotThisYr)
                If IncludeLastYear Then
                    XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotLastYr)
                End If
                XLRow = XLRow + 1
                TotalAmountThisYear = TotalAmountThisYear + TotThisYr
                TotalCommittmentsThisYear = TotalCommittmentsThisYear + TotThisYr
                If IncludeLastYear Then
                    TotalAmountLastYear = TotalAmountLastYear + TotLastYr
                    TotalCommittmentsLastYear = TotalCommittmentsLastYear + TotLastYr
                End If
            End If
            If sCrtCode >= "SRC600" And sCrtCode <= "SRC690" Then
                XLWS.Cells(XLRow, DescrCol).Value = sCrtDescr
                XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotThisYr)
                If IncludeLastYear Then
                    XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotLastYr)
                End If
                XLRow = XLRow + 1
                TotalAmountThisYear = TotalAmountThisYear + TotThisYr
                TotalCommittmentsThisYear = TotalCommittmentsThisYear + TotThisYr
                If IncludeLastYear Then
                    TotalAmountLastYear = TotalAmountLastYear + TotLastYr
                    TotalCommittmentsLastYear = TotalCommittmentsLastYear + TotLastYr
                End If
            End If

            If sCrtCode >= "SRC700" And sCrtCode <= "SRC790" Then
                XLWS.Cells(XLRow, DescrCol).Value = sCrtDescr
                XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotThisYr)
                If IncludeLastYear Then
                    XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotLastYr)
                End If
                XLRow = XLRow + 1
                TotalAmountThisYear = TotalAmountThisYear + TotThisYr
                TotalCommittmentsThisYear = TotalCommittmentsThisYear + TotThisYr
                If IncludeLastYear Then
                    TotalAmountLastYear = TotalAmountLastYear + TotLastYr
                    TotalCommittmentsLastYear = TotalCommittmentsLastYear + TotLastYr
                End If
            End If
            ' sLastAcType is updated only for printed rows. PrintLastTotal uses it to choose which
            ' total label to write.
            sLastAcType = sCrtAcType
            SomethingPrinted = -1
NextSort:
            Progress.PBar.Value = SortSub
            ' DoEvents keeps the progress form and the rest of the UI responsive during a long
            ' write.
            Application.DoEvents()

        Next SortSub
        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If


        ' The last group has no following group to trigger its total, so its total is written
        ' here.
        If TotalAmountThisYear <> 0 Or TotalAmountLastYear <> 0 Then PrintLastTotal()

        ' The Total Committments line is always written, even when no commitment rows were
        ' printed, in which case it shows 0.
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "$##,###,##0;[Red]($###,###,##0)"
        XLWS.Cells(XLRow, DescrCol).Value = "Total Committments"
        XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalCommittmentsThisYear)
        If IncludeLastYear Then
            XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalCommittmentsLastYear)
        End If
        XLRow = XLRow + 1
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False
        MainWrapup()
    End Sub

    ''' <summary>
    ''' Closes a group. It underlines the amounts in the previous row, then writes "Total
    ''' &lt;group&gt;" for sLastAcType and leaves one blank row after it. The total row is written
    ''' only when this year's total is nonzero. A group with only last-year amounts gets the border
    ''' and format but no total line. Both group totals are cleared at the end, whatever was
    ''' written.
    ''' </summary>
    Private Sub PrintLastTotal()

        ' The border goes under the previous row, which is the last detail row of the group, from
        ' the this-year column to sRightCol.
        XLWS.Range(XLWS.Cells(XLRow - 1, AmountThisYrCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders( _
                       Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous

        XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "$##,###,##0;[Red]($###,###,##0)"
        If IncludeLastYear Then
            XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "$##,###,##0;[Red]($###,###,##0)"
        End If

        If sLastAcType = "SRC1" And TotalAmountThisYear <> 0 Then
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
            XLWS.Cells(XLRow, DescrCol).Value = "Total Bank Accounts and Cash"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalAmountThisYear)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalAmountLastYear)
            End If
            XLRow = XLRow + 2
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = False
        End If

        If sLastAcType = "SRC2" And TotalAmountThisYear <> 0 Then
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
            XLWS.Cells(XLRow, DescrCol).Value = "Total Money Held on Behalf of Others"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalAmountThisYear)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalAmountLastYear)
            End If
            XLRow = XLRow + 2
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = False
        End If

        If sLastAcType = "SRC3" And TotalAmountThisYear <> 0 Then
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
            XLWS.Cells(XLRow, DescrCol).Value = "Total Money Owed to the Entity"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalAmountThisYear)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalAmountLastYear)
            End If
            XLRow = XLRow + 2
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = False
        End If

        If sLastAcType = "SRC4" And TotalAmountThisYear <> 0 Then
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
            XLWS.Cells(XLRow, DescrCol).Value = "Total Other Resources"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalAmountThisYear)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalAmountLastYear)
            End If
            XLRow = XLRow + 2
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = False
        End If
        If sLastAcType = "SRC5" And TotalAmountThisYear <> 0 Then
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
            XLWS.Cells(XLRow, DescrCol).Value = "Total Money Payable by the Entity"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalAmountThisYear)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalAmountLastYear)
            End If
            XLRow = XLRow + 2
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = False
        End If
        If sLastAcType = "SRC6" And TotalAmountThisYear <> 0 Then
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
            XLWS.Cells(XLRow, DescrCol).Value = "Total Other Committments"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalAmountThisYear)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalAmountLastYear)
            End If
            XLRow = XLRow + 2
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = False
        End If

        If sLastAcType = "SRC7" And TotalAmountThisYear <> 0 Then
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
            XLWS.Cells(XLRow, DescrCol).Value = "Total Guarantees"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotalAmountThisYear)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotalAmountLastYear)
            End If
            XLRow = XLRow + 2
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False
        End If
        ' Clearing both totals here keeps one group's amounts from flowing into the next group's
        ' total.
        TotalAmountThisYear = 0
        TotalAmountLastYear = 0
    End Sub
    ''' <summary>
    ''' Writes sLastHeading with the subtotals in $ format and shades the amount cells with
    ''' RGB(RGBC1, RGBC2, RGBC3). It then skips a row and clears the subtotals, the cash balance
    ''' totals and NeedSubTotal.
    ''' </summary>
    Private Sub PrintSummary()

        DrawExcelLine()
        XLWS.Cells(XLRow, AmountThisYrCol).numberformat = _
                "$##,###,##0;[Red]($###,###,##0)"
        If IncludeLastYear Then
            XLWS.Cells(XLRow, AmountLastYrCol).numberformat = _
                    "$##,###,##0;[Red]($###,###,##0)"
        End If
        XLWS.Cells(XLRow, DescrCol).font.Bold = True
        XLWS.Cells(XLRow, DescrCol).Value = sLastHeading
        XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(SubTotalThisYear)
        If IncludeLastYear Then
            XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(SubTotalLastYear)
        End If
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol)).Interior.Color = _
            RGB(RGBC1, RGBC2, RGBC3)
        XLRow = XLRow + 2
        TotalCashBalanceThisYear = 0
        TotalCashBalanceLastYear = 0
        SubTotalThisYear = 0
        SubTotalLastYear = 0
        NeedSubTotal = 0
        XLWS.Cells(XLRow, DescrCol).font.Bold = False

    End Sub

    ''' <summary>
    ''' Underlines only the this-year amount cell of the previous row.
    ''' </summary>
    Private Sub DrawExcelLine()

        XLWS.Range(XLWS.Cells(XLRow - 1, AmountThisYrCol), XLWS.Cells(XLRow - 1, AmountThisYrCol)).Borders( _
                        Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous

    End Sub

    ''' <summary>
    ''' Sets page layout and writes the heading and column titles. When NeedHdg is 0, only the
    ''' layout is reset, and the row cursor and heading are left as they are.
    ''' </summary>
    Private Sub DoNewPage()

        TotLines = 0

        HdgText = "Statement of Resources and Comittments "
        MergeCols = "BE"

        ' Page breaks are cleared before a single vertical break is added at row 52, column 18, so
        ' breaks from a template or an earlier run do not stay.
        XLWS.ResetAllPageBreaks()
        XLWS.ResetAllPageBreaks()
        XLWS.VPageBreaks.Add(XLWS.Cells(52, 18))
        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1
        ' Zoom is set to False because Excel ignores FitToPagesWide and FitToPagesTall while a
        ' zoom value is set.
        XLWS.PageSetup.Zoom = False

        If NeedHdg = 0 Then
            NewPage = 0
            Exit Sub
        End If

        XLWS.PageSetup.Zoom = False
        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1
        NeedHdg = -1
        PageNbr = 0
        NoDateStamp = -1
        ' In a template, writing starts at StartRow. The report heading is written only when
        ' StartRow is 1, because otherwise the rows above it already belong to the template.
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
            ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, _
            NoDateStamp, TotLines, PrnCopies, PrtCancelled)
            ' A cancelled heading skips the column titles but still freezes panes at the current
            ' row.
            If PrtCancelled Then GoTo FreezeRow
        End If
        ' Description is given a width of 50 and This Year a width of 14. The This Year titles and
        ' values are right-aligned.
        XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, DescrCol)).ColumnWidth = 50
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, AmountThisYrCol)).ColumnWidth = 14
        XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, AmountThisYrCol)).HorizontalAlignment = Excel.Constants.xlRight
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
        XLWS.Cells(XLRow, DescrCol).Value = "Description"
        XLWS.Cells(XLRow, AmountThisYrCol).Value = "This Year"
        If IncludeLastYear Then
            XLWS.Cells(XLRow, AmountLastYrCol).Value = "Last Year"
        End If
        XLRow = XLRow + 1
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = False
        ' In a template, a bottom border under the title row sets the column titles apart from the
        ' data below.
        If ReportOutputType = "Template" Then
            XLWS.Range(XLWS.Cells(XLRow - 1, "A"), XLWS.Cells(XLRow - 1, AmountThisYrCol)).Borders( _
                       Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        End If
FreezeRow:
        ' This puts the cursor in column A of the current row and freezes the rows above it.
        Try
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "A")).Select()
            XLAPP.ActiveWindow.FreezePanes = True
        Catch ex As Exception
        End Try

    End Sub

End Module
