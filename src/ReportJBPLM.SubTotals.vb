' Closes one section of a worksheet report by turning the group totals the caller has built up
' into a subtotal row, written as cells through XLWS at row XLRow. The report code in RptNo picks
' either the monthly layout (twelve columns plus YTD and an optional last-year pair) or the period
' layout (period, YTD and last year). After writing, each figure is signed into the matching grand
' total and the group slot is zeroed. XLRow and TotLines then move on by two. After a type "5"
' section, the routine calls itself once with type "P" to print the grand totals as their own row.
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2

Partial Module ReportJBPLM

    ''' <summary>
    ''' Writes the subtotal or total row for the group just finished, rolls the group into the grand
    ''' totals, then clears the group totals and the colour request. Monthly reports (JBPLM, CTPLM)
    ''' fill twelve month columns plus YTD; period reports (JBPLS, CTPLS) fill period, YTD and
    ''' last-year columns. The row is named after the section just closed, "P" rows after the
    ''' surplus, and closing the cost of sales adds the Gross Profit row.
    ''' </summary>
    Private Sub NewSubTotalLine()

        ' The name is picked before any cell is written, so the recursive Gross Profit pass is
        ' labelled "Gross Profit" only when PrintToFile is set and otherwise falls to the "P"
        ' heading.
        If PrintingGP And PrintToFile Then
            sCrtAcName = "Gross Profit"
        ElseIf sLastAcType = "P" Then
            sCrtAcName = SectionHeading(6)
        Else
            ' InStr gives the type's place in "45689", so "4" picks heading 1, "5" heading 2, "6"
            ' heading 3, "8" heading 4 and "9" heading 5; a type not in the string gives 0.
            sCrtAcName = "Total " & SectionHeading(InStr("45689", sLastAcType))
        End If
        ' The last-year grand total is signed here, before printing, while the monthly and YTD
        ' grand totals are signed inside the column loop; a "P" row matches neither test and
        ' leaves it alone.
        If Not PrintingGPOPEB And (sLastAcType = "4" Or sLastAcType = "8") Then PLMGrandTotLastYear += PLMGroupTotLastYear
        If Not PrintingGPOPEB And (sLastAcType = "5" Or sLastAcType = "6" Or sLastAcType = "9") Then PLMGrandTotLastYear -= PLMGroupTotLastYear

        If (RptNo = "JBPLM" Or RptNo = "CTPLM") Then
            ' Monthly rows are drawn only above print level 1, except on the Gross Profit pass,
            ' which always draws its row.
            If (PrintLevel > 1 Or PrintingGPOPEB) Then
                DrawExcelLinePLM()
            End If
            If (PrintLevel > 1 Or PrintingGPOPEB) Then XLWS.Cells(XLRow, AccountCol).Value = sCrtAcName
        End If
        If (RptNo = "JBPLS" Or RptNo = "CTPLS") Then
            DrawExcelLinePLS()
            XLWS.Cells(XLRow, AccountCol).Value = sCrtAcName
        End If
        ' A "P" row prints the grand totals, so they are copied into the group slots and the same
        ' printing code below handles both kinds of row.
        If (sLastAcType = "P") Then
            For I = 1 To 13
                GroupTot(I) = GrandTot(I)
            Next
            PLSGroupTotActPd = PLSGrandTotActPd
            PLSGroupTotActYtd = PLSGrandTotActYtd
            PLSGroupTotActLastYr = PLSGrandTotActLastYr
        End If
        If (RptNo = "JBPLM" Or RptNo = "CTPLM") Then
            ' MthNbr starts one before the first month so the first increment lands on it; with
            ' FstMthPd = 7 the twelve columns hold months 7 to 12 and then 1 to 6.
            MthNbr = FstMthPd - 1
            ' The twelve-month sum has to be taken here, because the loop below zeroes each
            ' GroupTot slot once it is printed; it is used later for the last-year difference.
            TotV = 0
            For iNbr = 1 To 12
                TotV = TotV + GroupTot(iNbr)
            Next iNbr

            For iNbr = 1 To 13
                OkayToPrint = 0
                If iNbr < 13 Then
                    ' Weekly columns use the column number as the slot number directly, with no
                    ' wrap from FstMthPd.
                    If ColumnsWeekly Then
                        MthNbr = iNbr
                    Else
                        MthNbr = MthNbr + 1
                        If MthNbr = 13 Then
                            MthNbr = 1
                        End If
                    End If
                    ' Months that ValidMth rejects are neither printed nor rolled into the grand
                    ' totals, and their group slot is not zeroed until the full clear after the
                    ' loop.
                    If ValidMth(MthNbr) Then
                        OkayToPrint = True
                    End If
                Else
                    OkayToPrint = True
                    ' Pass 13 always prints the YTD slot, whatever ValidMth says.
                    MthNbr = 13    ' YTD
                End If

                If OkayToPrint Then
                    ' Str puts a leading space before a positive number; this text is what
                    ' PrepareFigs is given.
                    FmtStr = Str(GroupTot(MthNbr))
                    ' Only a "P" row passes a true FmtDlsn to PrepareFigs, so the grand-total row
                    ' can be formatted differently from section rows.
                    If sLastAcType = "P" Then
                        FmtDlsn = True
                    Else
                        FmtDlsn = 0
                    End If
                    If (IncludeCents) Then
                        FmtDecimals = 2
                    Else
                        ' A value of -1 is passed to PrepareFigs when cents are not wanted; it is
                        ' the counterpart of 2 when cents are.
                        FmtDecimals = -1
                    End If
                    PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                    If (PrintLevel > 1 Or PrintingGPOPEB) Then
                        If iNbr < 13 Then
                            If IncludeCents Then
                                ' The three sections of the format are positive, negative in
                                ' brackets, and zero.
                                XLWS.Range(XLWS.Cells(XLRow, ValueCol(iNbr)), XLWS.Cells(XLRow, ValueCol(iNbr))).NumberFormat = "$###,##0.00;($###,##0.00);$0.00"
                            Else
                                XLWS.Range(XLWS.Cells(XLRow, ValueCol(iNbr)), XLWS.Cells(XLRow, ValueCol(iNbr))).NumberFormat = "$###,##0;($###,##0);$0"
                            End If
                            If NeedRGB Then
                                XLWS.Range(XLWS.Cells(XLRow, ValueCol(iNbr)), XLWS.Cells(XLRow, ValueCol(iNbr))).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
                            End If
                            ' The cell is chosen by column position iNbr, while the value comes
                            ' from month slot MthNbr, so the columns keep their order from
                            ' FstMthPd onward.
                            XLWS.Cells(XLRow, ValueCol(iNbr)).Value = FmtStr
                            If IncludePercentCols Then
                                AmtV = GroupTot(MthNbr)
                                ' The month's sales figure goes in TotSales, so TotV keeps the
                                ' twelve-month sum for the last-year difference.
                                TotSales = JobMthSalesPLM(MthNbr, LastJobSub)
                                ' The test guards the division; when the amount or the sales
                                ' figure is zero, the cell shows the percentage of "0", or stays
                                ' blank if SpacesforZeroValues is set.
                                If (AmtV <> 0) And (TotSales <> 0) Then
                                    ' For example, a group total of 2500 against month sales of
                                    ' 10000 gives 25.
                                    Pcnt = (AmtV / TotSales) * 100
                                    FmtStr = LTrim(Str(Pcnt))
                                    PreparePercent(FmtStr)
                                    ' Six spaces are put before the non-zero percentage text but
                                    ' not before the zero one.
                                    sMthPC = Space(6) & FmtStr
                                Else
                                    FmtStr = "0"
                                    PreparePercent(FmtStr)
                                    sMthPC = FmtStr
                                    If SpacesforZeroValues Then
                                        sMthPC = ""
                                    End If
                                End If
                                If NeedRGB Then
                                    XLWS.Range(XLWS.Cells(XLRow, PercentageCol(iNbr)), XLWS.Cells(XLRow, PercentageCol(iNbr))).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
                                End If
                                XLWS.Cells(XLRow, PercentageCol(iNbr)).Value = sMthPC
                            End If
                        Else
                            ' The YTD cell uses a format with one fewer # than the month cells.
                            If IncludeCents Then
                                XLWS.Range(XLWS.Cells(XLRow, TotalCol), XLWS.Cells(XLRow, TotalCol)).NumberFormat = "$#,##0.00;($#,##0.00);$0.00"
                            Else
                                XLWS.Range(XLWS.Cells(XLRow, TotalCol), XLWS.Cells(XLRow, TotalCol)).NumberFormat = "$#,##0;($#,##0);$0"

                            End If
                            If NeedRGB Then
                                XLWS.Range(XLWS.Cells(XLRow, TotalCol), XLWS.Cells(XLRow, TotalCol)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
                            End If
                            XLWS.Cells(XLRow, TotalCol).Value = FmtStr
                            If IncludePercentCols Then
                                AmtV = GroupTot(13)
                                ' The YTD percentage is taken against the job's YTD sales figure
                                ' rather than a sum of the month sales.
                                TotSales = JobYtdSalesPLM(LastJobSub)
                                If (AmtV <> 0) And (TotSales <> 0) Then
                                    Pcnt = (AmtV / TotSales) * 100
                                    FmtStr = LTrim(Str(Pcnt))
                                    PreparePercent(FmtStr)
                                    sMthPC = Space(6) & FmtStr
                                Else
                                    FmtStr = "0"
                                    PreparePercent(FmtStr)
                                    sMthPC = FmtStr
                                    If SpacesforZeroValues Then sMthPC = ""
                                End If
                                If NeedRGB Then
                                    XLWS.Range(XLWS.Cells(XLRow, TotalPCCol), XLWS.Cells(XLRow, TotalPCCol)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
                                End If
                                XLWS.Cells(XLRow, TotalPCCol).Value = sMthPC
                            End If
                        End If
                    End If

                    ' Types 4 and 8 add to the grand totals, and 5, 6 and 9 subtract. During the
                    ' Gross Profit pass (PrintingGPOPEB) nothing is rolled in, so the grand totals
                    ' it has just printed stay as they are.
                    If sLastAcType = "4" Or sLastAcType = "8" Then
                        If Not PrintingGPOPEB Then
                            GrandTot(MthNbr) = GrandTot(MthNbr) + GroupTot(MthNbr)
                        End If
                    End If
                    If sLastAcType = "5" Or sLastAcType = "6" Or sLastAcType = "9" Then
                        If Not PrintingGPOPEB Then
                            GrandTot(MthNbr) = GrandTot(MthNbr) - GroupTot(MthNbr)
                        End If
                    End If
                    ' Only the slot just printed is zeroed here; the loop at the end clears all
                    ' thirteen slots.
                    GroupTot(MthNbr) = 0
                End If

                'Deal With Last Year Column 
                If iNbr = 13 And PrintLastYear Then
                    If (PrintLevel > 1 Or PrintingGPOPEB) Then
                        If sLastAcType = "P" Then
                            FmtStr = PLMGrandTotLastYear
                        Else
                            If PrintingGPOPEB Then
                                FmtStr = PLMGroupTotLastYear
                            Else
                                FmtStr = PLMGroupTotLastYear
                            End If
                        End If
                        If sLastAcType = "P" Then
                            FmtDlsn = True
                        Else
                            FmtDlsn = 0
                        End If
                        If IncludeCents Then
                            FmtDecimals = 2
                        Else
                            FmtDecimals = -1
                        End If
                        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        sLastYear = FmtStr

                        ' Income rows (types 4 and 8), the Gross Profit and "Operating Profit"
                        ' rows, and "P" rows show this year minus last year. Other sections show
                        ' last year minus this year, so a rise in them comes out negative. For
                        ' example, a section at 50000 this year and 45000 last year gives -5000.
                        If sLastAcType = "4" Or sLastAcType = "8" Or PrintingGP Or sCrtAcName = "Operating Profit" Or sLastAcType = "P" Then
                            If PrintingGP Or sCrtAcName = "Operating Profit" Or sLastAcType = "P" Then
                                ' These rows compare against the last-year grand total, not the
                                ' group's own last-year figure.
                                FmtStr = Str(TotV - PLMGrandTotLastYear)
                            Else
                                FmtStr = Str(TotV - PLMGroupTotLastYear)
                            End If
                        Else
                            FmtStr = Str(PLMGroupTotLastYear - TotV)
                        End If
                        If sLastAcType = "P" Then
                            FmtDlsn = True
                        Else
                            FmtDlsn = 0
                        End If
                        If IncludeCents Then
                            FmtDecimals = 2
                        Else
                            FmtDecimals = -1
                        End If
                        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        sDiff = FmtStr
                        If PrintLastYear Then
                            If NeedRGB Then
                                XLWS.Range(XLWS.Cells(XLRow, LastYearCol), XLWS.Cells(XLRow, LastYearCol)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
                            End If
                            XLWS.Cells(XLRow, LastYearCol).Value = sLastYear

                            If IncludePercentCols Then
                                ' The percentage is of the printed value: the grand total on a
                                ' "P" row, the group's last-year total otherwise.
                                AmtV = PLMGroupTotLastYear
                                If sLastAcType = "P" Then AmtV = PLMGrandTotLastYear
                                ' TotV is reused here for last year's sales, which is safe only
                                ' because the difference above has already used the twelve-month
                                ' sum.
                                TotV = JobLastYtdSalesPLM(LastJobSub)
                                If (AmtV <> 0) And (TotV <> 0) Then
                                    Pcnt = (AmtV / TotV) * 100
                                    FmtStr = LTrim(Str(Pcnt))
                                    PreparePercent(FmtStr)
                                    sMthPC = Space(6) & FmtStr
                                Else
                                    FmtStr = "0"
                                    PreparePercent(FmtStr)
                                    sMthPC = FmtStr
                                    If SpacesforZeroValues Then
                                        sMthPC = ""
                                    End If
                                End If
                                If NeedRGB Then
                                    XLWS.Range(XLWS.Cells(XLRow, LastYearPCCol), XLWS.Cells(XLRow, LastYearPCCol)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
                                End If
                                XLWS.Cells(XLRow, LastYearPCCol).Value = sMthPC
                            End If    'JBPLMLastYrColumnPercent

                        End If
                    End If
                    ' The last-year group total is cleared here only, so this happens only when
                    ' PrintLastYear is set.
                    PLMGroupTotLastYear = 0
                End If
            Next iNbr
        End If

        If (RptNo = "JBPLS" Or RptNo = "CTPLS") Then
            ' The period total is handed to PrepareFigs through FmtStr in the same way as the
            ' monthly figures.
            FmtStr = PLSGroupTotActPd
            If sLastAcType = "P" Then
                FmtDlsn = True
            Else
                FmtDlsn = 0
            End If
            If IncludeCents Then
                FmtDecimals = 2
            Else
                FmtDecimals = -1
            End If
            PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
            sActPd = FmtStr
            ' The test is made on the raw total rather than the formatted text, so a total that
            ' only rounds to zero is still printed.
            If PLSGroupTotActPd = 0 And SpacesforZeroValues Then
                sActPd = ""
            End If
            'This is needed for blank lines when we are not printing detail


            FmtStr = PLSGroupTotActYtd
            If sLastAcType = "P" Then
                FmtDlsn = True
            Else
                FmtDlsn = 0
            End If
            If IncludeCents Then
                FmtDecimals = 2
            Else
                FmtDecimals = -1
            End If
            PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
            sActYtd = FmtStr
            If (PLSGroupTotActYtd = 0) And SpacesforZeroValues Then
                sActYtd = ""
            End If
            'This is needed for blank lines when we are not printing detail
            If PrintLastYear Then
                FmtStr = PLSGroupTotActLastYr
                If sLastAcType = "P" Then
                    FmtDlsn = True
                Else
                    FmtDlsn = 0
                End If
                If IncludeCents Then
                    FmtDecimals = 2
                Else
                    FmtDecimals = -1
                End If
                PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                sActLastYear = FmtStr
                If PLSGroupTotActLastYr = 0 And SpacesforZeroValues Then
                    sActLastYear = ""
                End If

            End If
            If IncludePercentCols Then
                TotV = JobPeriodSalesPLS(LastJobSub)
                ' Unlike the monthly layout, a zero amount or zero sales leaves the period
                ' percentage blank whether or not SpacesforZeroValues is set.
                If PLSGroupTotActPd <> 0 And TotV <> 0 Then
                    Pcnt = (PLSGroupTotActPd / TotV) * 100
                    FmtStr = LTrim(Str(Pcnt))
                    PreparePercent(FmtStr)
                    sMthPC = Space(6) & FmtStr
                Else
                    sMthPC = ""
                End If
                If PrintYTD Then
                    TotV = JobYtdSalesPLS(LastJobSub)
                    If PLSGroupTotActYtd <> 0 And TotV <> 0 Then
                        Pcnt = (PLSGroupTotActYtd / TotV) * 100
                        FmtStr = LTrim(Str(Pcnt))
                        PreparePercent(FmtStr)
                        sYtdPC = Space(6) & FmtStr
                    Else
                        sYtdPC = ""
                    End If
                End If

                If PrintLastYear Then
                    TotV = JobLastYearSalesPLS(LastJobSub)
                    If PLSGroupTotActLastYr <> 0 And TotV <> 0 Then
                        Pcnt = (PLSGroupTotActLastYr / TotV) * 100
                        FmtStr = LTrim(Str(Pcnt))
                        PreparePercent(FmtStr)
                        sLastYearPC = Space(6) & FmtStr
                    Else
                        sLastYearPC = ""
                    End If
                End If

            End If

            ' The format is set before the text is written, so Excel can read the text into the
            ' column's currency format.
            If IncludeCents Then
                XLWS.Range(XLWS.Cells(XLRow, ActPdCol), XLWS.Cells(XLRow, ActPdCol)).NumberFormat = "$#,##0.00;($#,##0.00);$0.00"
            Else
                XLWS.Range(XLWS.Cells(XLRow, ActPdCol), XLWS.Cells(XLRow, ActPdCol)).NumberFormat = "$#,##0;($#,##0);$0"
            End If
            If NeedRGB Then
                XLWS.Range(XLWS.Cells(XLRow, ActPdCol), XLWS.Cells(XLRow, ActPdCol)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
            End If
            XLWS.Cells(XLRow, ActPdCol).Value = sActPd
            If IncludePercentCols Then
                If NeedRGB Then
                    XLWS.Range(XLWS.Cells(XLRow, ActPdPcntCol), XLWS.Cells(XLRow, ActPdPcntCol)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
                End If
                XLWS.Cells(XLRow, ActPdPcntCol).Value = sMthPC
            End If
            If PrintYTD Then
                If IncludeCents Then
                    XLWS.Range(XLWS.Cells(XLRow, ActYtdCol), XLWS.Cells(XLRow, ActYtdCol)).NumberFormat = "$#,##0.00;($#,##0.00);$0.00"
                Else
                    XLWS.Range(XLWS.Cells(XLRow, ActYtdCol), XLWS.Cells(XLRow, ActYtdCol)).NumberFormat = "$#,##0;($#,##0);$0"
                End If
                If NeedRGB Then
                    XLWS.Range(XLWS.Cells(XLRow, ActYtdCol), XLWS.Cells(XLRow, ActYtdCol)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
                End If
                XLWS.Cells(XLRow, ActYtdCol).Value = sActYtd
                If IncludePercentCols Then
                    If NeedRGB Then
                        XLWS.Range(XLWS.Cells(XLRow, ActYtdPcntCol), XLWS.Cells(XLRow, ActYtdPcntCol)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
                    End If
                    XLWS.Cells(XLRow, ActYtdPcntCol).Value = sYtdPC
                End If
            End If
            If PrintLastYear Then
                If IncludeCents Then
                    XLWS.Range(XLWS.Cells(XLRow, ActYtdCol), XLWS.Cells(XLRow, ActYtdCol)).NumberFormat = "$#,##0.00;($#,##0.00);$0.00"
                Else
                    XLWS.Range(XLWS.Cells(XLRow, ActYtdCol), XLWS.Cells(XLRow, ActYtdCol)).NumberFormat = "$#,##0;($#,##0);$0"
                End If
                If NeedRGB Then
                    XLWS.Range(XLWS.Cells(XLRow, ActYtdCol), XLWS.Cells(XLRow, ActYtdCol)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
                End If
                XLWS.Cells(XLRow, ActYtdCol).Value = sActLastYear
                If IncludePercentCols Then
                    If NeedRGB Then
                        XLWS.Range(XLWS.Cells(XLRow, ActYtdPcntCol), XLWS.Cells(XLRow, ActYtdPcntCol)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
                    End If
                    XLWS.Cells(XLRow, ActYtdPcntCol).Value = sLastYearPC
                End If
            End If
            ' Types 4 and 8 add to the grand totals and the other sections subtract. A "P" row
            ' printed the grand totals themselves, so it leaves them unchanged.
            If sLastAcType = "4" Or sLastAcType = "8" Then
                If Not PrintingGPOPEB Then
                    PLSGrandTotActPd = PLSGrandTotActPd + PLSGroupTotActPd
                    PLSGrandTotActYtd = PLSGrandTotActYtd + PLSGroupTotActYtd
                    PLSGrandTotActLastYr = PLSGrandTotActLastYr + PLSGroupTotActLastYr
                End If
            ElseIf sLastAcType <> "P" Then
                If Not PrintingGPOPEB Then
                    PLSGrandTotActPd = PLSGrandTotActPd - PLSGroupTotActPd
                    PLSGrandTotActYtd = PLSGrandTotActYtd - PLSGroupTotActYtd
                    PLSGrandTotActLastYr = PLSGrandTotActLastYr - PLSGroupTotActLastYr
                End If
            End If
            ' The period group totals are zeroed after every row, ready for the next section.
            PLSGroupTotActPd = 0
            PLSGroupTotActYtd = 0
            PLSGroupTotActLastYr = 0
        End If
        If (RptNo = "JBPLM" Or RptNo = "CTPLM") Then
            ' The row and line counters move only when a monthly row was actually drawn, which
            ' keeps XLRow and TotLines in step with the sheet.
            If (PrintLevel > 1 Or PrintingGPOPEB) Then
                XLRow = XLRow + 2
                TotLines = TotLines + 2
            End If
        End If
        If RptNo = "JBPLS" Or RptNo = "CTPLS" Then
            XLRow = XLRow + 2
            TotLines = TotLines + 2

        End If
        ' The colour request is cleared before the recursive call below, so the Gross Profit row
        ' is never shaded with the section's colour.
        NeedRGB = False
        For I = 1 To 13
            GroupTot(I) = 0
        Next
        ' Closing a type "5" section leads to one extra pass as type "P" with both Gross Profit
        ' flags set. That pass prints the grand totals built so far and adds nothing to them. It
        ' cannot recurse again because its type is "P", and the type is set back to "5" afterwards
        ' so the caller sees it unchanged.
        If sLastAcType = "5" Then
            sLastAcType = "P"
            PrintingGP = True
            PrintingGPOPEB = True
            NewSubTotalLine()
            PrintingGP = False
            PrintingGPOPEB = False
            sLastAcType = "5"
        End If
    End Sub
End Module
