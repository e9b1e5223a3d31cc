' Converts the user's report dates into the string forms the reports need, and writes the
' first-page heading rows of a report onto an Excel worksheet. SetDatesForODBC reads the from and
' to dates in the field order set by WinDateFormat. It builds yyyy-mm-dd and yyyymmdd strings,
' counts the months covered, finds where the first month falls in the financial year and whether
' the period crosses a year end. It then calls FindAPI_Dates for the dates one day outside the
' range. ReportHeading advances the shared XLRow cursor as it writes company, heading and date
' lines. Centre sets a printer's X position so text comes out centred.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Partial Module AllCommonStuff

    ''' <summary>
    ''' Input dates are fixed-width strings read by character position. In DMY mode "31/05/2003"
    ''' gives an sODBCFromDate of "2003-05-31". Results go to the ByRef arguments and to module
    ''' variables such as NbrMthsPd, FstMthNbr and TwoFinancialYears.
    ''' </summary>
    Public Sub SetDatesForODBC(ByRef sFromDate As String, ByRef sToDate As String, ByRef sODBCStartDate As String, ByRef sODBCFromDate As String, ByRef sODBCToDate As String, ByRef sFromYMD As String, ByRef sToYMD As String, ByRef sStartFY As String, ByRef sEndFY As String, ByRef sStartYMD As String, ByRef sEndYMD As String, ByRef ReportDate As String)
        Dim SmthDays, SrcDate, SAPIToDate As String
        If WinDateFormat = "DMY" Then
            sX = sFromDate
            sODBCFromDate = VB.Right(sX, 4) & "-" & VB.Mid(sX, 4, 2) & "-" & VB.Left(sX, 2)
            sX = sToDate
            sODBCToDate = VB.Right(sX, 4) & "-" & VB.Mid(sX, 4, 2) & "-" & VB.Left(sX, 2)
            ' DateString returns the system date as mm-dd-yyyy, so this swaps the first two fields
            ' to get dd-mm-yyyy.
            SrcDate = VB.Mid(DateString, 4, 2) & "-" & VB.Left(DateString, 2) & "-" & VB.Right(DateString, 4)
            SAPIToDate = Format(SrcDate, "dd mmmm yyyy")
            If VB.Left(SAPIToDate, 1) = "0" Then SAPIToDate = VB.Mid(SAPIToDate, 2)
        Else
            'sFromDate = 05/31/2003
            sX = sFromDate
            ' In MDY mode the month comes first, so "05/31/2003" also gives "2003-05-31".
            sODBCFromDate = VB.Right(sX, 4) & "-" & VB.Mid(sX, 1, 2) & "-" & VB.Mid(sX, 4, 2)
            sX = sToDate
            sODBCToDate = VB.Right(sX, 4) & "-" & VB.Mid(sX, 1, 2) & "-" & VB.Mid(sX, 4, 2)
            SrcDate = VB.Mid(DateString, 1, 2) & "-" & VB.Mid(DateString, 4, 2) & "-" & VB.Right(DateString, 4)
            SAPIToDate = SrcDate
        End If
        ' The month numbers are read from positions 6-7 of the yyyy-mm-dd strings built above.
        FstMthPd = Val(VB.Mid(sODBCFromDate, 6, 2))
        LstMthPd = Val(VB.Mid(sODBCToDate, 6, 2))
        ' A period that wraps past December is counted across the year end. From May (5) to
        ' February (2) gives 12 - 5 + 1 + 2 = 10 months, and a single month gives 1.
        If LstMthPd >= FstMthPd Then
            NbrMthsPd = LstMthPd - FstMthPd + 1
        Else
            NbrMthsPd = 12 - FstMthPd + 1 + LstMthPd
        End If
        NbrMthsYtd = NbrMthsPd
        If WinDateFormat = "DMY" Then
            ' Builds yyyymmdd by joining the year from position 7 onward with the month and day,
            ' so "31/05/2003" becomes "20030531". The financial year start is pinned to day 01,
            ' and its end takes the day that MthDays gives for the end month.
            sFromYMD = VB.Mid(sFromDate, 7) & VB.Mid(sFromDate, 4, 2) & VB.Left(sFromDate, 2)
            sToYMD = VB.Mid(sToDate, 7) & VB.Mid(sToDate, 4, 2) & VB.Left(sToDate, 2)
            sStartYMD = VB.Mid(sStartFY, 7) & VB.Mid(sStartFY, 4, 2) & "01"
            iMth = Val(VB.Mid(sEndFY, 4, 2))
            SmthDays = MthDays(iMth)
            sEndYMD = VB.Mid(sEndFY, 7) & VB.Mid(sEndFY, 4, 2) & SmthDays
        Else
            sFromYMD = VB.Mid(sFromDate, 7) & VB.Mid(sFromDate, 1, 2) & VB.Mid(sFromDate, 4, 2)
            sToYMD = VB.Mid(sToDate, 7) & VB.Mid(sToDate, 1, 2) & VB.Mid(sToDate, 4, 2)
            sStartYMD = VB.Mid(sStartFY, 7) & VB.Mid(sStartFY, 1, 2) & "01"
            iMth = Val(VB.Mid(sEndFY, 1, 2))
            SmthDays = MthDays(iMth)
            sEndYMD = VB.Mid(sEndFY, 7) & VB.Mid(sEndFY, 1, 2) & SmthDays
        End If
        ' Steps month by month from the financial year start until it meets the period's first
        ' month, leaving FstMthNbr as its 1-based position. With a start of 200304 and a from-date
        ' of 200306 it stops at 3. If no match comes within 12 steps, it ends at 12.
        sX = VB.Left(sStartYMD, 6)
        sTxt = VB.Left(sFromYMD, 6)
        FstMthNbr = 0
        For I = 1 To 12
            FstMthNbr = FstMthNbr + 1
            If sX = sTxt Then Exit For
            M = Val(VB.Left(sX, 4))
            N = Val(VB.Mid(sX, 5, 2))
            N = N + 1
            If N > 12 Then
                N = 1
                M = M + 1
            End If
            ' Rebuilds yyyymm with a zero-padded month. After 200312 the month becomes 13, which
            ' rolls to 1 and bumps the year, giving "200401".
            sX = N
            If Len(sX) = 1 Then sX = "0" & sX
            sX = M & sX
        Next I
        ' This is a bitwise And of the two flags, so it is nonzero only when they share a set bit,
        ' for example when both are True (-1).
        If (MultiPeriodReport And PrintMonthName) <> 0 Then
            ReportDate = Months(LstMthPd) & " " & VB.Mid(sToDate, 7)
        Else
            ReportDate = sFromDate & " to " & sToDate
        End If
        ' Reformats sStartYMD such as "20030401" into "2003-04-01".
        sODBCStartDate = VB.Left(sStartYMD, 4) & "-" & VB.Mid(sStartYMD, 5, 2) & "-" & VB.Mid(sStartYMD, 7, 2)
        'Find out if report covers two Financial years.
        TwoFinancialYears = 0
        ' Walks the months from the first. The period is flagged as spanning two financial years
        ' only when the year's last month comes before the period's last month; a period ending on
        ' that month stays in one year.
        N = NbrMthsPd - 1
        L = FstMthPd
        If L = LastMonthInYear And N > 0 Then TwoFinancialYears = True
        For I = 1 To N
            L = L + 1
            If L > 12 Then L = L - 12
            If L = LastMonthInYear Then
                If I < N Then TwoFinancialYears = True
            End If
        Next I
        'check for leap year end date on 0228 or 0229 in ToDate.
        If VB.Mid(sODBCToDate, 6, 2) = "02" Then
            N = Val(VB.Left(sODBCToDate, 4))
            K = Val(VB.Mid(sODBCToDate, 9, 2))
            sX = VB.Mid(sODBCToDate, 9, 2)
            ' When DateTypedIn is set, only a typed 29 in a year not divisible by 4 is lowered to
            ' 28. Otherwise the day is forced to the end of February by the Mod 4 test, giving 29
            ' for 2004 and 28 for 2003.
            If DateTypedIn Then
                If N Mod 4 <> 0 And K = 29 Then sX = "28"
            Else
                If N Mod 4 = 0 Then
                    sX = "29"
                Else
                    sX = "28"
                End If
            End If
            ' The Mid statement overwrites characters 9-10 of the string in place.
            Mid(sODBCToDate, 9, 2) = sX
        End If
        'check for leap year end date on 0228 or 0229 in ToDate.
        If VB.Mid(sToYMD, 5, 2) = "02" Then
            N = Val(VB.Left(sToYMD, 4))
            K = Val(VB.Mid(sToYMD, 7, 2))
            sX = VB.Mid(sToYMD, 7, 2)
            ' This does the same as above for the compact yyyymmdd form, where the day sits at
            ' positions 7-8 and DatefromKeys chooses the rule.
            If DatefromKeys Then
                If N Mod 4 <> 0 And K = 29 Then sX = "28"
            Else
                If N Mod 4 = 0 Then
                    sX = "29"
                Else
                    sX = "28"
                End If
            End If
            Mid(sToYMD, 7, 2) = sX
        End If
        ' Writes the day before the from-date and the day after the to-date into module-level
        ' strings.
        FindAPI_Dates(sODBCFromDate, sODBCToDate, sAPIFromDateLessOne, sAPIToDatePlusOne)
        If DebugMode = "ON" Then
            sX = "sODBCFromDate = " & sODBCFromDate & " sODBCToDate = " & sODBCToDate & vbCrLf
            ' This message box only appears when DebugMode is "ON", and it shows the two final
            ' yyyy-mm-dd dates.
            iMsgR = MsgBox(sX)
        End If

    End Sub

    ''' <summary>
    ''' Both inputs must be yyyy-mm-dd strings. The year is written unpadded and the month and day
    ''' are padded to two digits.
    ''' </summary>
    Public Sub FindAPI_Dates(ByRef sODBCFromDate As String, ByRef sODBCToDate As String, ByRef sAPIFromDateLessOne As String, ByRef sAPIToDatePlusOne As String)
        YY = Val(VB.Left(sODBCFromDate, 4))
        MM = Val(VB.Mid(sODBCFromDate, 6, 2))
        DD = Val(VB.Mid(sODBCFromDate, 9, 2))
        ' Stepping back from the 1st borrows from the previous month, and across January from the
        ' previous year. "2003-01-01" gives "2002-12-31".
        DD = DD - 1
        If DD = 0 Then
            MM = MM - 1
            If MM = 0 Then
                YY = YY - 1
                MM = 12
            End If
            DD = Date.DaysInMonth(YY, MM)
        End If
        sDD = DD
        If Len(sDD) = 1 Then sDD = "0" & sDD
        sMM = MM
        If Len(sMM) = 1 Then sMM = "0" & sMM
        sAPIFromDateLessOne = YY & "-" & sMM & "-" & sDD
        YY = Val(VB.Left(sODBCToDate, 4))
        MM = Val(VB.Mid(sODBCToDate, 6, 2))
        DD = Val(VB.Mid(sODBCToDate, 9, 2))
        ' A to-date on the month's last day moves to the 1st of the next month, so "2003-12-31"
        ' gives "2004-01-01".
        If DD = Date.DaysInMonth(YY, MM) Then
            MM = MM + 1
            If MM > 12 Then
                YY = YY + 1
                MM = 1
            End If
            sMM = MM
            If Len(sMM) = 1 Then sMM = "0" & sMM
            sDD = "01"
        Else
            DD = DD + 1
            ' Catches a day beyond the month's length in that year, such as 29 February 2025, and
            ' rolls to the 1st of the next month.
            If DD > Date.DaysInMonth(YY, MM) Then
                MM = MM + 1
                If MM > 12 Then
                    YY = YY + 1
                    MM = 1
                End If
                sMM = MM
                If Len(sMM) = 1 Then sMM = "0" & sMM
                sDD = "01"
            Else
                ' On an ordinary day only the day changes, so "2003-05-09" gives "2003-05-10".
                sDD = DD
                If Len(sDD) = 1 Then sDD = "0" & sDD
                sMM = MM
                If Len(sMM) = 1 Then sMM = "0" & sMM
            End If
        End If
        sAPIToDatePlusOne = YY & "-" & sMM & "-" & sDD
    End Sub
    ''' <summary>
    ''' XLRow is the worksheet row cursor, restarted at 1 on each call, and TotLines counts the
    ''' heading lines added. A NeedHdg of -3 only skips two rows and writes nothing.
    ''' </summary>
    Public Sub ReportHeading(ByRef ShowPrtDialog As Short, ByRef NeedHdg As Short, ByRef NewPage As Short, ByRef HdgText As String, ByRef HdgTabs As Short, ByRef MergeCols As String, ByRef NoDateStamp As Short, ByRef TotLines As Short, ByRef PrnCopies As Short, ByRef PrtCancelled As Short)
        NewPage = 0
        PageNbr = PageNbr + 1
        XLRow = 1

        If NeedHdg = -3 Then
            XLRow = XLRow + 2
            TotLines = 2
        Else
            If TMLines > 0 Then
                ' TMLines extra rows are left blank above the heading.
                XLRow = XLRow + TMLines
            End If
            ' PageNbr < 2 is -1 (True) on the first page, so the bitwise And keeps NeedHdg only
            ' there. Later pages just get one blank row.
            If NeedHdg And PageNbr < 2 Then 'NoHdg - Needs a print dialog
                If Not NoCompanyHeading Then
                    CompanyName = ReportCompany
                    ' For a left-placed heading only column B is centred. Otherwise MergeCells
                    ' merges the columns listed in MergeCols and sets sMergeLeftCol.
                    If PrintHeadingLeft Then
                        sMergeLeftCol = "B"
                        XLWS.Cells(XLRow, sMergeLeftCol).HorizontalAlignment = Excel.Constants.xlCenter
                    Else
                        MergeCells(XLWS, MergeCols, sMergeLeftCol, sMergeRightCol)
                    End If
                    XLWS.Cells(XLRow, sMergeLeftCol).Font.Bold = True
                    XLWS.Cells(XLRow, sMergeLeftCol).Font.Size = 12
                    XLWS.Cells(XLRow, sMergeLeftCol).Font.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.DarkBlue)
                    XLWS.Cells(XLRow, sMergeLeftCol).Value = CompanyName
                    XLRow = XLRow + 1
                    TotLines = TotLines + 1
                    If Not CharityReports.Preferences.NoCompanyAddress Then
                        ' Up to five address lines are written, and blank entries leave no row.
                        For N = 1 To 5 Step 1
                            If Address(N) <> "" Then
                                sX = Address(N)
                                If Not PrintHeadingLeft Then
                                    MergeCells(XLWS, MergeCols, sMergeLeftCol, sMergeRightCol)
                                Else
                                    XLWS.Cells(XLRow, sMergeLeftCol).HorizontalAlignment = Excel.Constants.xlCenter
                                End If
                                XLWS.Cells(XLRow, sMergeLeftCol).Value = sX
                                XLRow = XLRow + 1
                                TotLines = TotLines + 1
                            End If
                        Next
                        sX = CharityReports.CompanyInfo.ContactDetails
                        If sX <> "" Then
                            sChr = ""
                            ' The letters P and F in ContactDetails choose phone and fax, so "PF"
                            ' gives "Phone: ...    Fax: ...".
                            If InStr(sX, "P") <> 0 Then
                                sChr = "Phone: " & DBasePhone
                            End If
                            If InStr(sX, "F") <> 0 Then
                                sChr = sChr & "    Fax: " & DBaseFax
                            End If
                            sX = sChr
                            ' The contact row is only written for Excel files, but TotLines still
                            ' counts it.
                            If ExcelFile Then
                                If Not PrintHeadingLeft Then
                                    MergeCells(XLWS, MergeCols, sMergeLeftCol, sMergeRightCol)
                                Else
                                    XLWS.Cells(XLRow, sMergeLeftCol).HorizontalAlignment = Excel.Constants.xlCenter
                                End If
                                XLWS.Cells(XLRow, sMergeLeftCol).Value = sX
                                XLRow = XLRow + 1
                            End If
                            TotLines = TotLines + 1
                        End If
                    End If
                    ' Leaves a blank row between the company block and the report heading.
                    XLRow = XLRow + 1
                End If

                If HdgText <> "" Then
                    If Not PrintHeadingLeft Then
                        MergeCells(XLWS, MergeCols, sMergeLeftCol, sMergeRightCol)
                    Else
                        XLWS.Cells(XLRow, sMergeLeftCol).HorizontalAlignment = Excel.Constants.xlCenter
                    End If
                    XLWS.Cells(XLRow, sMergeLeftCol).Font.Bold = False
                    XLWS.Cells(XLRow, sMergeLeftCol).Font.Size = 12
                    XLWS.Cells(XLRow, sMergeLeftCol).Font.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black)
                    XLWS.Cells(XLRow, sMergeLeftCol).interior.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.LightCyan)
                    XLWS.Cells(XLRow, sMergeLeftCol).Value = HdgText
                    XLRow = XLRow + 1
                    TotLines = TotLines + 1
                    ' The second heading line is only considered when the first one is present.
                    If HdgText2 <> "" Then
                        If Not PrintHeadingLeft Then
                            MergeCells(XLWS, MergeCols, sMergeLeftCol, sMergeRightCol)
                        Else
                            XLWS.Cells(XLRow, sMergeLeftCol).HorizontalAlignment = Excel.Constants.xlCenter
                        End If
                        XLWS.Cells(XLRow, sMergeLeftCol).Font.Bold = True
                        XLWS.Cells(XLRow, sMergeLeftCol).Font.Size = 12
                        XLWS.Cells(XLRow, sMergeLeftCol).Font.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.RoyalBlue)
                        XLWS.Cells(XLRow, sMergeLeftCol).Value = HdgText2
                        XLRow = XLRow + 1
                        TotLines = TotLines + 1
                    End If
                End If
                If ReportDate <> "" And Not NoReportDate Then
                    If UseOnlyToDate = -1 Then
                        ' With UseOnlyToDate set, the last 10 characters are kept, which is the
                        ' to-date when ReportDate has the "from to to" form with 10-character
                        ' dates.
                        sX = "As at " & VB.Right(ReportDate, 10)
                    Else
                        sX = ReportDate
                    End If
                    If Not PrintHeadingLeft Then
                        MergeCells(XLWS, MergeCols, sMergeLeftCol, sMergeRightCol)
                    Else
                        XLWS.Cells(XLRow, sMergeLeftCol).HorizontalAlignment = Excel.Constants.xlCenter
                    End If
                    ' The date line uses font size 12, or 14 for one particular
                    ' CompanySerialNumber.
                    N = 12
                    'Version 1.1.1.2 increased size
                    If CompanySerialNumber = "641827007361" Then
                        N = 14
                    End If
                    XLWS.Cells(XLRow, sMergeLeftCol).Font.Size = N
                    XLWS.Cells(XLRow, sMergeLeftCol).Value = sX
                    XLRow = XLRow + 2
                    TotLines = TotLines + 2
                End If
                If NoDateStamp = 0 Then
                    ' Rearranges DateString from mm-dd-yyyy to dd/mm/yyyy. The leading apostrophe
                    ' makes Excel store the stamp as text rather than turning it into a date
                    ' value.
                    sX = VB.Mid(DateString, 4, 2) & "/" & VB.Mid(DateString, 1, 2) & "/" & VB.Mid(DateString, 7, 4)
                    XLWS.Cells(XLRow, "A").Value = "'" & sX & "  " & TimeString
                    XLRow = XLRow + 1
                End If
            Else
                XLRow = XLRow + 1
                TotLines = TotLines + 1
            End If
        End If
        ' Clearing NeedHdg and NoCompanyHeading means each request applies to a single call.
        NeedHdg = 0
        If PrintToFile Then
            ' Sets a 10-point font on columns A to Z for the 201 rows starting at the cursor.
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow + 200, "Z")).Font.Size = 10
        End If
        NoCompanyHeading = False
    End Sub
    ''' <summary>
    ''' CurrentX becomes half the scale width less half the text width, using integer division. A
    ''' width of 10000 and a text width of 3000 give 3500.
    ''' </summary>
    Public Sub Centre(ByRef Printer As VB.PowerPacks.Printing.Compatibility.VB6.Printer, ByRef sX As Object)
        Dim iBreak As Short
        iBreak = Printer.TextWidth(sX) \ 2
        Printer.CurrentX = Printer.ScaleWidth \ 2 - iBreak
    End Sub
End Module
