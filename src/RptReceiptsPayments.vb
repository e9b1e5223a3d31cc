' Builds a cash-basis Statement of Receipts and Payments as an Excel worksheet, either in a new
' workbook or in the "SRP" sheet of a template workbook. ReceiptsPayments gathers dates through
' dialogs and sums opening and closing bank balances for accounts mapped to SRP61–SRP69. It then
' totals journal amounts per map code, sorts the codes, and writes one row per code with a
' subtotal whenever the section changes. It finishes with net-change and bank-balance
' reconciliation rows. The helper routines write into the same shared worksheet, and XLRow is the
' shared cursor that each one advances.
Imports Microsoft.Office.Interop

Module RptReceiptsPayments


    ''' <summary>
    ''' Flags that make the closing blocks and the surplus line appear once per report. They are
    ''' Int16 and set from True, so "done" is stored as -1.
    ''' </summary>
    Private IncreaseDone As Int16
    Private SurplusHdgDone As Int16
    Private RepresentedDone As Int16

    Private BankAcTotBOY As Decimal
    Private BankAcTotEOY As Decimal

    ''' <summary>
    ''' Running this-year sums of journal amounts for accounts whose code starts with 4, 5 or 6.
    ''' They are taken before the sign change applied later in the same loop.
    ''' </summary>
    Private Test4Val As Decimal
    Private Test5Val As Decimal
    Private Test6Val As Decimal


    ''' <summary>
    ''' Runs the whole report in sequence: dialogs and validation, balance reads, journal
    ''' accumulation, sorting, writing rows, and the closing summary. Any failed dialog or read
    ''' leaves early through Exit Sub, so nothing is written to Excel until the sort is done.
    ''' </summary>
    Public Sub ReceiptsPayments(ByRef RptNo As String)

        ' Every run resets the shared report state and its totals before the first dialog, so
        ' values left by an earlier report cannot leak into this one.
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
        GrTotal = 0
        NoMore = 0
        ' In VB, -1 is the numeric value of True, so this asks DoNewPage to write the full
        ' heading. The same convention explains the -1 and True values used for flags throughout.
        NeedHdg = -1
        NewPage = 0
        NbrWdth = 12
        PageNbr = 0
        PrtCancelled = 0
        RoyaltyOnly = True

        ShowPrtDialog = True

        SomethingPrinted = 0
        SubTotal = 0
        NeedSubTotal = 0
        TotArySub = 0
        TotLines = 0

        TotalReceiptsThisYear = 0
        TotalPaymentsThisYear = 0
        TotalCapitalReceiptsThisYear = 0
        TotalCapitalPaymentsThisYear = 0
        TotalCashBalanceThisYear = 0

        TotalReceiptsLastYear = 0
        TotalPaymentsLastYear = 0
        TotalCapitalReceiptsLastYear = 0
        TotalCapitalPaymentsLastYear = 0
        TotalCashBalanceLastYear = 0
        sLastLD = ""

        sLastAcType = ""
        sReportType = ""

        Testing = False

        ' These module flags must be cleared here, or a second run would skip the net-change and
        ' reconciliation blocks at the end.
        IncreaseDone = 0
        SurplusHdgDone = 0
        RepresentedDone = 0

        ' A zero setting is turned into -1 rather than passed on as zero.
        If PercentDecimals = 0 Then
            PCDecimals = -1
        Else
            PCDecimals = PercentDecimals
        End If

        ' At tier level 3 the report is refused outright, before any dialog is shown.
        If TierLevel = 3 Then
            sTxt = "Your current Tier Level = 3" & vbCrLf & vbCrLf
            sTxt = sTxt & "Please change your Tier level in 'Preferences'"
            N = MsgBox(sTxt, MsgBoxStyle.OkOnly, "Tier Level")
            Exit Sub
        End If

        ' Each dialog reports its outcome through ExitOkay, and a False value after any of them
        ' stops the report.
        FilterReportFile.ShowDialog()

        If ExitOkay = False Then
            Exit Sub
        End If

        ' DatefromKeys picks which of the two date dialogs is shown. Both supply the same
        ' FromDateX/ToDateX pair and the same financial-year bounds.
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

        If ExitOkay = False Then
            Exit Sub
        End If

        ' Derives the database-style and YMD forms of the chosen period. The later code reads
        ' sODBCFromDate, which it expects to begin with a four-digit year.
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sODBCFromDate, sODBCToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)

        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)

        sFirstDigit = "1"
        sLastDigit = ""

        ' Accounts are loaded only once per session. Pressing Escape during the load abandons the
        ' report.
        If AccountsLoadedByID = False Then
            ReadAccountsByID(AcCode, AcName, AcType, AcSubType, AcLevel, TotAcSub, MaxAcSub)
            If EscapeKeyPressed = True Then Exit Sub
        End If

        If TotAcSub = 0 Then
            N = MsgBox("No Accounts found in your data file", MsgBoxStyle.OkOnly, "No Accounts")
            Exit Sub
        End If

        ' The map description file and the map file are each read only on the first run. A failed
        ' read stops the report.
        If MapCodesHaveBeenRead = False Then
            ReadTheMapDescrFile()
            If ExitOkay = False Then Exit Sub
        End If

        If MapFileHasBeenRead = False Then
            ReadAndCheckTheMYOBMapFile()
            If ExitOkay = False Then Exit Sub
        End If

        ' Every non-blank receipts/payments code on an account must exist in the map file. The
        ' first one that is missing is reported and the run stops, so nothing is written with an
        ' unmapped account.
        For AcSub = 1 To TotAcSub
            sCrtAcCode = AcCode(AcSub)
            sX = AcRecPayCode(AcSub)
            If sX <> "" Then
                Okay = False
                ' The search is linear and does not stop at the first hit. A duplicate map code
                ' simply sets Okay to True again.
                For I = 1 To TotMapCodeSub
                    If AryMapCode(I) = sX Then
                        Okay = True
                    End If
                Next I
                If Okay = False Then
                    N = MsgBox("The Map Code " & sX & " for Account " & sCrtAcCode & " can not be found in your Map file", MsgBoxStyle.OkOnly, "MapCode not Valid")
                    Exit Sub
                End If
            End If
        Next AcSub

        ' One balance slot per account for each year. ReadBalanceSheet fills these, and the loops
        ' below index them with the same AcSub used for AcCode.
        ReDim BalSheetAcCode(TotAcSub), BalSheetBalanceThisYear(TotAcSub), BalSheetBalanceLastYear(TotAcSub)
        OpeningCashThisYear = 0
        ClosingCashThisYear = 0
        OpeningCashLastYear = 0
        ClosingCashLastYear = 0

        ' ===========================================
        ' Find opening cash balance on 1st day of the reporting period - this year
        ' ===========================================
        sX = sFromDate
        ' sFromDate is read as a day/month/year string, with the day at position 1, the month at 4
        ' and the year at 7.
        sYY = Mid(sX, 7, 4)
        sMM = Mid(sX, 4, 2)
        sDD = Mid(sX, 1, 2)
        YY = Val(sYY)
        MM = Val(sMM)
        DD = Val(sDD)

        ' Subtracting one day gives the balance as at the close of the day before the period. A
        ' from-date on the 1st produces day 0, which DateSerial rolls back to the last day of the
        ' previous month. The Mid calls that follow assume the date's string form keeps the same
        ' day/month/year positions.
        sX = DateSerial(YY, MM, DD - 1)
        sYY = Mid(sX, 7, 4)
        sMM = Mid(sX, 4, 2)
        sDD = Mid(sX, 1, 2)
        sBalanceDate = sYY & "-" & sMM & "-" & sDD

        ' The flag is set before each ReadBalanceSheet call, and the loop after the call sums the
        ' array for that year: ThisYear when 0, LastYear when True.
        ReadingLastYear = 0
        ReadBalanceSheet()
        If ExitOkay = False Then Exit Sub

        ' Cash accounts are those whose code lies between "SRP61" and "SRP69" as strings. Under
        ' this string comparison "SRP610" also falls inside the range, because "SRP61" is a prefix
        ' of it and its next character "0" sorts below "9".
        For AcSub = 1 To TotAcSub
            sCrtAcCode = AcCode(AcSub)
            sX = AcRecPayCode(AcSub)
            If sX >= "SRP61" And sX <= "SRP69" Then
                OpeningCashThisYear = OpeningCashThisYear + BalSheetBalanceThisYear(AcSub)
            End If
        Next AcSub

        If IncludeLastYear Then
            ' ===========================================
            ' Find opening cash balance on 1st day of the reporting period - last year
            ' ===========================================
            sX = sFromDate
            sYY = Mid(sX, 7, 4)
            sMM = Mid(sX, 4, 2)
            sDD = Mid(sX, 1, 2)
            YY = Val(sYY)
            MM = Val(sMM)
            DD = Val(sDD)

            ' The same day-before-start date, shifted back one calendar year.
            YY = YY - 1

            sX = DateSerial(YY, MM, DD - 1)
            sYY = Mid(sX, 7, 4)
            sMM = Mid(sX, 4, 2)
            sDD = Mid(sX, 1, 2)
            sBalanceDate = sYY & "-" & sMM & "-" & sDD

            ReadingLastYear = True
            ReadBalanceSheet()
            If ExitOkay = False Then Exit Sub

            For AcSub = 1 To TotAcSub
                sCrtAcCode = AcCode(AcSub)
                sX = AcRecPayCode(AcSub)
                If sX >= "SRP61" And sX <= "SRP69" Then
                    OpeningCashLastYear = OpeningCashLastYear + BalSheetBalanceLastYear(AcSub)
                End If
            Next AcSub

        End If

        ' ===========================================
        ' Find closing cash balance for the reporting period - this year
        ' ===========================================
        sX = sToDate
        ' The closing balance is taken on the period's last day itself, rebuilt as yyyy-mm-dd.
        sBalanceDate = Mid(sX, 7, 4) & "-" & Mid(sX, 4, 2) & "-" & Mid(sX, 1, 2)

        ReadingLastYear = 0
        ReadBalanceSheet()
        If ExitOkay = False Then Exit Sub

        For AcSub = 1 To TotAcSub
            sCrtAcCode = AcCode(AcSub)
            sX = AcRecPayCode(AcSub)
            If sX >= "SRP61" And sX <= "SRP69" Then
                ClosingCashThisYear = ClosingCashThisYear + BalSheetBalanceThisYear(AcSub)
            End If
        Next AcSub

        If IncludeLastYear Then
            ' ===========================================
            ' Find last balance on last day of the period last financial year
            ' ===========================================
            sYY = Left(sBalanceDate, 4)
            sMM = Mid(sBalanceDate, 6, 2)
            sDD = Mid(sBalanceDate, 9, 2)
            YY = Val(sYY)
            YY = YY - 1
            sYY = YY
            sBalanceDate = sYY & "-" & sMM & "-" & sDD

            ReadingLastYear = -1
            ReadBalanceSheet()
            If ExitOkay = False Then Exit Sub

            For AcSub = 1 To TotAcSub
                sCrtAcCode = AcCode(AcSub)
                sX = AcRecPayCode(AcSub)
                If sX >= "SRP61" And sX <= "SRP69" Then
                    ClosingCashLastYear = ClosingCashLastYear + BalSheetBalanceLastYear(AcSub)
                End If
            Next AcSub

        End If

        ' ===========================================
        ' Read Cashflow Journal Entries under this account - Current & Prev Financial Year YTD.
        ' ===========================================
        sReportingBasis = "Cash"

        ' With a prior year included, the start of the read moves back one year. A single read
        ' then covers both years, and the journal lines carry separate this-year and last-year
        ' amounts.
        sX = sODBCFromDate
        If IncludeLastYear Then
            sYY = Microsoft.VisualBasic.Left(sX, 4)
            YY = Val(sYY)
            YY = YY - 1
            sYY = YY
            sODBCFromDate = sYY & Mid(sODBCFromDate, 5)
        End If

        sThisYearFlippedFrom = sFlippedFromDate
        ' The flipped dates hold the year in their first two characters. For example "24" becomes
        ' 23 and is put back in front of the rest of the string.
        sYY = Microsoft.VisualBasic.Left(sFlippedFromDate, 2)
        YY = Val(sYY)
        YY = YY - 1
        sYY = YY
        sLastYearFlippedFrom = sYY & Mid(sThisYearFlippedFrom, 3)

        sThisYearFlippedTo = sFlippedToDate
        sYY = Microsoft.VisualBasic.Left(sThisYearFlippedTo, 2)
        YY = Val(sYY)
        YY = YY - 1
        sYY = YY
        sLastYearFlippedTo = sYY & Mid(sThisYearFlippedTo, 3)

        ' The AryJnl arrays and TotJnlSub read below come from this call. An empty result ends the
        ' report with a message.
        ReadAPIJournalTransactions()

        If TotJnlSub = 0 Then
            N = MsgBox("No Receipts or Payments found in your data file", MsgBoxStyle.OkOnly, "No Accounts")
            Exit Sub
        End If


        ' Report arrays start with only slot 0 and grow in steps of 100 as distinct map codes are
        ' met.
        TotReportSub = 0
        MaxReportSub = 0
        ReDim ReportCode(TotReportSub)
        ReDim ReportDescr(TotReportSub)
        ReDim ReportAmountThisYear(TotReportSub)
        ReDim ReportAmountLastYear(TotReportSub)
        ReDim ReportAcType(TotReportSub)

        ' Accumulate the Cash Receipts & Payments to the MapCodes
        For ArySub = 1 To TotJnlSub
            sCrtAcCode = AryJnlAcCode(ArySub)
            sCrtLD = Microsoft.VisualBasic.Left(sCrtAcCode, 1)

            ' The leading digit of the account code sorts the line into these sums. It is also
            ' used below to choose the sign rule.
            If sCrtLD = "4" Then
                Test4Val = Test4Val + AryJnlAmountThisYear(ArySub)
            End If
            If sCrtLD = "5" Then
                Test5Val = Test5Val + AryJnlAmountThisYear(ArySub)
            End If
            If sCrtLD = "6" Then
                Test6Val = Test6Val + AryJnlAmountThisYear(ArySub)
            End If

            ' The journal line is matched to its account by a linear search over AcCode. AcSub
            ' stays 0 when no account matches.
            AcSub = 0
            For I = 1 To TotAcSub
                If AcCode(I) = sCrtAcCode Then
                    AcSub = I
                    Exit For
                End If
            Next I

            sX = AcRecPayCode(AcSub)
            ' Accounts without a receipts/payments code add nothing to the report.
            If sX <> "" Then

                MapCodeSub = 0
                For I = 1 To TotMapCodeSub
                    If AryMapCode(I) = sX Then
                        ' For accounts whose code begins with 2, 4 or 8, negative amounts are
                        ' flipped to positive, for example -150 becomes 150. All other accounts
                        ' keep their sign. The flip is written back into the journal arrays.
                        If AryJnlAmountThisYear(ArySub) < 0 And (sCrtLD = "2" Or sCrtLD = "4" Or sCrtLD = "8") Then
                            AryJnlAmountThisYear(ArySub) = -AryJnlAmountThisYear(ArySub)
                        End If
                        If AryJnlAmountLastYear(ArySub) < 0 And (sCrtLD = "2" Or sCrtLD = "4" Or sCrtLD = "8") Then
                            AryJnlAmountLastYear(ArySub) = -AryJnlAmountLastYear(ArySub)
                        End If
                        MapCodeSub = I

                        '   Now accumulate this transaction amount to the underlying MapCode
                        ReportSub = 0
                        ' Looks for an existing report row for this map code. If several rows held
                        ' the same code, the last match would win.
                        For J = 1 To TotReportSub
                            If ReportCode(J) = sX Then
                                ReportSub = J
                            End If
                        Next J


                        ' A new code is appended. When the count passes capacity, all five arrays
                        ' are grown together with ReDim Preserve, so the 101st code raises
                        ' MaxReportSub from 100 to 200 without losing the existing rows.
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


                        ' Both years accumulate into the same row, so a code shared by several
                        ' accounts shows their combined amount.
                        ReportAmountThisYear(ReportSub) = ReportAmountThisYear(ReportSub) + AryJnlAmountThisYear(ArySub)
                        ReportAmountLastYear(ReportSub) = ReportAmountLastYear(ReportSub) + AryJnlAmountLastYear(ArySub)

                        ' The fourth character of the map code is the section key, for example
                        ' "SRP110" gives "1" and "SRP210" gives "2". A change in this character
                        ' starts a new section when the rows are written.
                        sX = Mid(ReportCode(ReportSub), 4, 1)
                        ReportAcType(ReportSub) = sX


                    End If
                Next I

            End If

        Next ArySub

        TotV = Test4Val
        TotV = Test5Val
        TotV = Test6Val

        If TotReportSub = 0 Then
            N = MsgBox("No Map Codes found in your Map file", MsgBoxStyle.OkOnly, "No MapCodes")
            Exit Sub
        End If


        ' The defaults fill in only when the settings are empty. For a font other than 8, 9 or 10,
        ' PTLines and LSLines stay as they are.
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

        ' The landscape line count is the one used for this report.
        RptLines = LSLines

        PrnOrient = ePrtOrient.Landscape

        sX = "ABCDEFGHIJKLMNO"
        NextCol = 1

        ' Both output types lay out the same columns: A for the code, B for the description, C for
        ' notes, D for this year, and E for last year when it is shown. sRightCol marks the last
        ' amount column, which is used for borders and bold ranges.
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

        ' Each sort key is 20 characters: the map code in positions 1–15 and the report index in
        ' 16–20. Sorting the keys therefore orders rows by code while keeping a link back to the
        ' report arrays.
        SortLen = 20
        TotSortSub = 0
        ReDim SortArray(TotReportSub)

        For ReportSub = 1 To TotReportSub
            SortArray(ReportSub) = Space(SortLen)
            If ReportCode(ReportSub) <> "" Then
                Mid(SortArray(ReportSub), 1, 15) = ReportCode(ReportSub)
                Mid(SortArray(ReportSub), 16, 5) = ReportSub
            End If
        Next ReportSub


        TotSortSub = TotReportSub
        ' Ascending string order puts SRP1xx receipts before SRP2xx payments, then SRP3xx, SRP4xx
        ' and the bank codes. The section logic below depends on that order.
        QSort(SortArray, 1, TotSortSub, "A")

        ' The output file settings are forced here regardless of what was set earlier in the sub.
        PrintToFile = True
        PrintToPrinter = 0
        OutputFileType = "EXCEL"
        OutputFilePath = ReportOutputPath
        OutputFileName = ReportOutputName

        If ReportOutputType = "StandAlone" Then
            ' Stand-alone output goes to a fresh workbook set up to print portrait at 80% zoom,
            ' one page wide, with writing starting at row 1.
            Call OpenExcelFile(XLAPP, XLWB, XLWS, "P")

            XLWS.PageSetup.Orientation = Excel.XlPageOrientation.xlPortrait
            XLWS.PageSetup.Zoom = 80
            XLWS.PageSetup.FitToPagesWide = 1

            XLRow = 1
            ExcelFile = True
            ShowPrtDialog = False
        End If

        If ReportOutputType = "Template" Then

            ' A copy of the template is saved beside it before the template itself is opened for
            ' writing. A missing template stops the report.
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

            ' The template must have at least two worksheets. Otherwise Excel is closed without
            ' saving and the report stops.
            SheetNbr = 0
            TotalSheets = XLWB.Worksheets.Count
            If TotalSheets < 2 Then
                sTxt = "There are not enough Work Sheets in Template file " & OutputFileName & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, vbOKOnly, "Sheet not found")
                XLWB.Close(False) : XLAPP.Quit()
                Exit Sub
            End If

            SheetFound = 0
            ' The sheet named "SRP" is found by a case-insensitive name check, and the first match
            ' is used.
            For I = 1 To TotalSheets
                SheetNbr = SheetNbr + 1
                SheetName = XLWB.Worksheets(SheetNbr).Name
                If UCase(SheetName) = "SRP" Then
                    XLWS = XLWB.Worksheets(SheetNbr)
                    SheetFound = -1
                    Exit For
                End If
            Next I
            If SheetFound = 0 Then
                sTxt = "The Work Sheet 'SRP' in Template file " & OutputFileName & " can not be found." & vbCrLf
                sTxt = sTxt & " " & vbCrLf
                iMsgR = MsgBox(sTxt, vbOKOnly, "Sheet not found")
                XLWB.Close(False) : XLAPP.Quit()
                Exit Sub
            End If

            SheetAbbreviation = "SRP"

            ' FindStartRow supplies the row where writing begins in the template. If it fails,
            ' Excel is closed without saving.
            FindStartRow()
            If ExitOkay = False Then XLWB.Close(False) : XLAPP.Quit() : Exit Sub

        End If

        For SortSub = 1 To TotSortSub
            ' The index is taken back from the tail of the sort key. Val ignores the blank
            ' padding, so "3    " gives 3.
            ReportSub = Val(Microsoft.VisualBasic.Right(SortArray(SortSub), 5))


            ' The progress window opens on the first sorted entry, with its range set to the
            ' number of entries.
            If SortSub = 1 Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = TotSortSub
                Progress.Text = "Writing to Excel ..."
                Progress.Show()
                ProgressShowing = True
            End If
            ' When RunMode is not "Reg" and Lorlaro is False, only the first 10 sorted entries are
            ' handled. A notice row is then written and the loop ends with PrtCancelled set.
            If RunMode <> "Reg" And SortSub > 10 And Not Lorlaro Then
                sX = "Printing ceased for unregistered version"
                XLRow = XLRow + 1
                XLWS.Cells(XLRow, "A").Value = sX
                PrtCancelled = -1
                Exit For
            End If

            ' The heading and column titles are written once, before the first entry is processed.
            If SortSub = 1 Then
                DoNewPage()
            End If

            sCrtCode = ReportCode(ReportSub)
            sCrtAcType = ReportAcType(ReportSub)
            sCrtDescr = ReportDescr(ReportSub)

            TotThisYr = ReportAmountThisYear(ReportSub)
            TotLastYr = ReportAmountLastYear(ReportSub)

            ' Step 1 - print each account's cash flow activity posted under that account.
            ' ==============================================================
            If Microsoft.VisualBasic.Left(ReportCode(ReportSub), 3) <> "SRP" Then
                GoTo NextReportSub
            End If

            ' In a template, the date heading is written just before the first SRP row is printed.
            If sLastAcType = "" And ReportOutputType = "Template" Then
                PrintDateHeading()
            End If

            ' A new section begins whenever the section character differs from the last printed
            ' row. At that point the previous section's total and the next section's heading are
            ' written before the current row.
            If sCrtAcType <> sLastAcType Then

                ' For the first printed row, only the "Operating Receipts" heading is written,
                ' bold across A to the this-year column.
                If sLastAcType = "" Then
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "Operating Receipts"
                    XLRow = XLRow + 1
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, AmountThisYrCol)).Font.Bold = False

                Else
                    ' The range tested is the one holding sLastCode, the last printed code, so the
                    ' total written belongs to the section just finished.
                    If sLastCode >= "SRP100" And sLastCode <= "SRP190" Then
                        sLastHeading = "Total Operating Receipts"
                        SubTotalThisYear = TotalReceiptsThisYear
                        SubTotalLastYear = TotalReceiptsLastYear
                        PrintSummary()
                    End If

                    If sLastCode >= "SRP200" And sLastCode <= "SRP290" Then
                        sLastHeading = "Total Operating Payments"
                        SubTotalThisYear = TotalPaymentsThisYear
                        SubTotalLastYear = TotalPaymentsLastYear
                        PrintSummary()

                    End If

                    ' The surplus line is written once, the first time a section change follows a
                    ' code at or above SRP200. It is receipts minus payments so far, for example
                    ' 1000 - 600 = 400.
                    If sLastCode >= "SRP200" And SurplusHdgDone = 0 Then
                        XLWS.Cells(XLRow, DescrCol).font.bold = True
                        XLWS.Cells(XLRow, DescrCol).Value = "Operating Surplus (Deficit)"
                        SubTotalThisYear = TotalReceiptsThisYear - TotalPaymentsThisYear
                        SubTotalLastYear = TotalReceiptsLastYear - TotalPaymentsLastYear
                        XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "$##,###,##0;[Red]($###,###,##0)"
                        XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(SubTotalThisYear)


                        If IncludeLastYear Then
                            XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "$##,###,##0;[Red]($###,###,##0)"
                            XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(SubTotalLastYear)
                        End If

                        XLRow = XLRow + 2
                        SurplusHdgDone = -1

                    End If

                    If sLastCode >= "SRP310" And sLastCode <= "SRP390" Then
                        sLastHeading = "Total Capital Receipts"
                        SubTotalThisYear = TotalCapitalReceiptsThisYear
                        SubTotalLastYear = TotalCapitalReceiptsLastYear
                        PrintSummary()

                    End If

                    ' When the previous section was capital payments, or the next code is a bank
                    ' or cash code from SRP600 on, whose lines are not printed, no heading is
                    ' written for the next section.
                    If sLastCode >= "SRP410" And sLastCode <= "SRP490" Then
                        sLastHeading = "Total Capital Payments"
                        SubTotalThisYear = TotalCapitalPaymentsThisYear
                        SubTotalLastYear = TotalCapitalPaymentsLastYear
                        PrintSummary()

                    ElseIf sCrtCode < "SRP600" Then

                        ' The heading is picked from the current code's range. If no range
                        ' matches, sCrtHeading keeps its previous value.
                        XLWS.Cells(XLRow, DescrCol).font.bold = True
                        If sCrtCode >= "SRP210" And sCrtCode <= "SRP290" Then
                            sCrtHeading = "Operating Payments"
                        End If
                        If sCrtCode >= "SRP310" And sCrtCode <= "SRP390" Then
                            sCrtHeading = "Capital Receipts"
                        End If
                        If sCrtCode >= "SRP410" And sCrtCode <= "SRP490" Then
                            sCrtHeading = "Capital Payments"
                        End If
                        If sCrtCode = "SRP510" Then
                            sCrtHeading = "Bank and Cash Accounts"
                        End If
                        If sCrtCode = "SRP520" Then
                            sCrtHeading = "Bank and Cash Accounts"
                        End If

                        XLWS.Cells(XLRow, DescrCol).font.bold = True
                        XLWS.Cells(XLRow, DescrCol).Value = sCrtHeading
                        XLRow = XLRow + 1
                        XLWS.Cells(XLRow, DescrCol).font.bold = False

                    End If

                End If
            End If

            ' The sort is ascending, so once a code reaches SRP500, every later code does too, and
            ' the loop ends here.
            If sCrtCode >= "SRP500" Then
                Exit For
            End If

            ' The code itself appears in column A only when ShowMapCodes is set.
            If ShowMapCodes Then
                XLWS.Cells(XLRow, "A").Value = sCrtCode
            End If

            ' The currency format shows whole dollars with negatives in red brackets. It is
            ' applied before the value is written.
            XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "$##,###,##0;[Red]($###,###,##0)"
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "$##,###,##0;[Red]($###,###,##0)"
            End If


            ' Each of these four ranges writes one row and adds its amounts into the matching
            ' running total. Those totals feed the section subtotals and the net-change line.
            If sCrtCode >= "SRP110" And sCrtCode <= "SRP190" Then
                XLWS.Cells(XLRow, DescrCol).Value = sCrtDescr
                XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotThisYr)
                If IncludeLastYear Then
                    XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotLastYr)
                End If
                XLRow = XLRow + 1
                ' Accumulate
                TotalReceiptsThisYear = TotalReceiptsThisYear + TotThisYr
                TotalReceiptsLastYear = TotalReceiptsLastYear + TotLastYr
            End If

            ' Payments rows feed the total that is subtracted in the surplus and net-change
            ' figures.
            If sCrtCode >= "SRP210" And sCrtCode <= "SRP290" Then
                XLWS.Cells(XLRow, DescrCol).Value = sCrtDescr
                XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotThisYr)
                If IncludeLastYear Then
                    XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotLastYr)
                End If
                XLRow = XLRow + 1
                ' Accumulate
                TotalPaymentsThisYear = TotalPaymentsThisYear + TotThisYr
                TotalPaymentsLastYear = TotalPaymentsLastYear + TotLastYr
            End If

            ' Capital receipts rows add to their own total, which is added in the net-change
            ' figure.
            If sCrtCode >= "SRP310" And sCrtCode <= "SRP390" Then
                XLWS.Cells(XLRow, DescrCol).Value = sCrtDescr
                XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotThisYr)
                If IncludeLastYear Then
                    XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotLastYr)
                End If
                XLRow = XLRow + 1

                ' Accumulate
                TotalCapitalReceiptsThisYear = TotalCapitalReceiptsThisYear + TotThisYr
                TotalCapitalReceiptsLastYear = TotalCapitalReceiptsLastYear + TotLastYr

            End If

            ' Capital payments rows add to their own total, which is subtracted in the net-change
            ' figure.
            If sCrtCode >= "SRP410" And sCrtCode <= "SRP490" Then
                XLWS.Cells(XLRow, DescrCol).Value = sCrtDescr
                XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotThisYr)
                If IncludeLastYear Then
                    XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotLastYr)
                End If
                XLRow = XLRow + 1

                ' Accumulate
                TotalCapitalPaymentsThisYear = TotalCapitalPaymentsThisYear + TotThisYr
                TotalCapitalPaymentsLastYear = TotalCapitalPaymentsLastYear + TotLastYr

            End If

            If sCrtCode >= "SRP500" Then
                XLWS.Cells(XLRow, DescrCol).Value = sCrtDescr
                XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(TotThisYr)
                If IncludeLastYear Then
                    XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(TotLastYr)
                End If
                XLRow = XLRow + 1

            End If

            ' A grand total of every printed row across both years.
            TotAmountThisYear = TotAmountThisYear + ReportAmountThisYear(ReportSub)
            TotAmountLastYear = TotAmountLastYear + ReportAmountLastYear(ReportSub)

            ' sLastCode and sLastAcType change only for rows actually printed. Skipped non-SRP
            ' codes therefore do not count toward a section change.
            sLastCode = sCrtCode


            SomethingPrinted = True
            sLastAcType = sCrtAcType

NextReportSub:

            ' Each entry, including skipped ones, moves the progress bar. DoEvents lets the window
            ' repaint during a long write.
            Progress.PBar.Value = SortSub

            System.Windows.Forms.Application.DoEvents()


        Next SortSub

        ' The progress window is closed here whether the loop finished, ended at SRP500 or hit the
        ' 10-entry limit.
        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If


        ' Net change = receipts - payments + capital receipts - capital payments. For example 1000
        ' - 600 + 200 - 50 = 550.
        If IncreaseDone = 0 Then
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
            XLWS.Cells(XLRow, DescrCol).Value = "Net Change in Cash for the Period"
            SubTotalThisYear = TotalReceiptsThisYear - TotalPaymentsThisYear + TotalCapitalReceiptsThisYear - TotalCapitalPaymentsThisYear
            XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "$##,###,##0;[Red]($###,###,##0)"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(SubTotalThisYear)

            If IncludeLastYear Then
                SubTotalLastYear = TotalReceiptsLastYear - TotalPaymentsLastYear + TotalCapitalReceiptsLastYear - TotalCapitalPaymentsLastYear
                XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "$##,###,##0;[Red]($###,###,##0)"
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(SubTotalLastYear)
            End If


            ' A single rule goes under the row above and a double rule under the net-change row,
            ' across every amount column.
            With XLWS.Range(XLWS.Cells(XLRow - 1, AmountThisYrCol), XLWS.Cells(XLRow - 1, sRightCol))
                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
            End With

            With XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol))
                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlDouble
            End With

            XLRow = XLRow + 2
            IncreaseDone = True
        End If

        ' The reconciliation block shows the opening and closing totals of the SRP61–SRP69
        ' balances and their difference. That difference can be read against the net change
        ' written above.
        If RepresentedDone = 0 Then

            XLWS.Cells(XLRow, DescrCol).font.bold = True
            XLWS.Cells(XLRow, DescrCol).Value = "Represented by Bank and Cash Balances:"
            XLRow = XLRow + 1


            ' Each balance is passed to Roundup with 0 places before it is written.
            Call Roundup(OpeningCashThisYear, 0)
            Call Roundup(ClosingCashThisYear, 0)
            Call Roundup(OpeningCashLastYear, 0)
            Call Roundup(ClosingCashLastYear, 0)

            XLWS.Cells(XLRow, DescrCol).Value = "Balances at the start of the period"
            ' The balance rows use the same number format without the dollar sign. Only the totals
            ' carry it.
            XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "##,###,##0;[Red](###,###,##0)"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(OpeningCashThisYear)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "##,###,##0;[Red](###,###,##0)"
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(OpeningCashLastYear)
            End If


            XLRow = XLRow + 1
            XLWS.Cells(XLRow, DescrCol).Value = "Balances at the end of the period"
            XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "##,###,##0;[Red](###,###,##0)"
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(ClosingCashThisYear)

            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "##,###,##0;[Red](###,###,##0)"
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(ClosingCashLastYear)
            End If

            XLRow = XLRow + 1
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
            XLWS.Cells(XLRow, DescrCol).Value = "Net Increase / (Decrease) in Bank Accounts"
            XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "$##,###,##0;[Red]($###,###,##0)"
            ' A closing balance of 5550 against an opening balance of 5000 gives 550.
            AmtThisYr = ClosingCashThisYear - OpeningCashThisYear
            XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(AmtThisYr)
            If IncludeLastYear Then
                XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "$##,###,##0;[Red]($###,###,##0)"
                AmtLastYr = ClosingCashLastYear - OpeningCashLastYear
                XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(AmtLastYr)
            End If


            With XLWS.Range(XLWS.Cells(XLRow - 1, AmountThisYrCol), XLWS.Cells(XLRow - 1, sRightCol))
                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
            End With

            With XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, sRightCol))
                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlDouble
            End With

            XLRow = XLRow + 1
            XLWS.Cells(XLRow, DescrCol).font.bold = False

            RepresentedDone = True

        End If

        ' MainWrapup is reached only if no earlier Exit Sub has been taken.
        MainWrapup()


    End Sub

    ''' <summary>
    ''' Underlines the cell above the current row in the this-year column and sets the currency
    ''' format on the current row. It writes no value.
    ''' </summary>
    Private Sub PrintLastTotal()


        With XLWS.Cells(XLRow - 1, AmountThisYrCol)
            .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        End With


        XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "$##,###,##0;[Red]($###,###,##0)"


    End Sub


    ''' <summary>
    ''' Writes a section total row: a rule under the previous row, the heading from sLastHeading,
    ''' and SubTotalThisYear/SubTotalLastYear. The caller must set all three before calling.
    ''' </summary>
    Private Sub PrintSummary()


        DrawExcelLine()


        XLWS.Cells(XLRow, AmountThisYrCol).numberformat = "$##,###,##0;[Red]($###,###,##0)"
        XLWS.Cells(XLRow, DescrCol).font.bold = True
        XLWS.Cells(XLRow, DescrCol).Value = sLastHeading
        XLWS.Cells(XLRow, AmountThisYrCol).Value = CStr(SubTotalThisYear)

        If IncludeLastYear Then
            XLWS.Cells(XLRow, AmountLastYrCol).numberformat = "$##,###,##0;[Red]($###,###,##0)"
            XLWS.Cells(XLRow, AmountLastYrCol).Value = CStr(SubTotalLastYear)
        End If


        ' Moving down two rows leaves one blank row after each total. SubTotal and NeedSubTotal
        ' are cleared for the next section.
        XLRow = XLRow + 2
        SubTotal = 0
        NeedSubTotal = 0

        XLWS.Cells(XLRow, DescrCol).font.bold = False

    End Sub

    ''' <summary>
    ''' Draws a thin rule under the row above XLRow, from the this-year column to sRightCol.
    ''' </summary>
    Private Sub DrawExcelLine()
        With XLWS.Range(XLWS.Cells(XLRow - 1, AmountThisYrCol), XLWS.Cells(XLRow - 1, sRightCol))
            .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        End With


    End Sub

    ''' <summary>
    ''' Sets page breaks and fit-to-width, then writes the report heading and the column titles. It
    ''' leaves XLRow on the first data row and freezes the panes there.
    ''' </summary>
    Private Sub DoNewPage()


        TotLines = 0

        HdgText = "Statement of Receipts and Payments"
        MergeCols = "BE"

        ' Existing page breaks are cleared before a vertical break is added at row 52, column 18.
        XLWS.ResetAllPageBreaks()

        XLWS.ResetAllPageBreaks()
        XLWS.VPageBreaks.Add(XLWS.Cells(52, 18))

        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1
        XLWS.PageSetup.Zoom = False

        ' When NeedHdg is 0, only the page setup is applied and no heading is written.
        If NeedHdg = 0 Then
            NewPage = False
            Exit Sub
        End If

        XLWS.PageSetup.Zoom = False

        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1


        NeedHdg = True
        PageNbr = 0

        NoDateStamp = True
        ' In a template, writing starts at StartRow. The full ReportHeading is produced only when
        ' that row is 1, or always for stand-alone output.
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
        If Okay = True Then
            ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, PrnCopies, PrtCancelled)
            ' If the heading step reports a cancel, the column titles are skipped, but the panes
            ' are still frozen.
            If PrtCancelled Then GoTo SkipHdgCols
        End If

        ' The description column is set to width 50 and the this-year column to width 14,
        ' right-aligned. Titles are bold from A to D.
        XLWS.Cells(XLRow, DescrCol).ColumnWidth = 50

        XLWS.Cells(XLRow, AmountThisYrCol).ColumnWidth = 14
        XLWS.Cells(XLRow, AmountThisYrCol).HorizontalAlignment = Excel.Constants.xlRight
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
        XLWS.Cells(XLRow, DescrCol).Value = "Description"
        XLWS.Cells(XLRow, AmountThisYrCol).Value = "This Year"

        If IncludeLastYear Then
            XLWS.Cells(XLRow, AmountLastYrCol).Value = "Last Year"
        End If

        XLRow = XLRow + 1
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = False

        ' In templates, the title row is also underlined from column A to the this-year column.
        If ReportOutputType = "Template" Then
            With XLWS.Range(XLWS.Cells(XLRow - 1, "A"), XLWS.Cells(XLRow - 1, AmountThisYrCol))
                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
            End With
        End If

SkipHdgCols:
        ' Freezing the panes needs a selection and an active window. Any exception is swallowed so
        ' that the report still completes.
        Try
            XLWS.Cells(XLRow, "A").Select()
            XLAPP.ActiveWindow.FreezePanes = True
        Catch ex As Exception


        End Try

        Exit Sub

    End Sub
End Module
