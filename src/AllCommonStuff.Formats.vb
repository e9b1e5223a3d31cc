Partial Module AllCommonStuff

    Public Sub GetOutFileName(ByRef NewOutPath As String, ByRef NewOutName As String, ByRef OutputFileType As String, ByRef iRslt As Short)
        Dim OutputDir As String = ""
        Dim iPos As Short
        Dim PathAndFile As String = ""
        Dim sFullFile As String = ""
        iRslt = 0
        sX = "Please ensure that the file you select is not open at present (eg in Excel)" & vbCrLf
        sX += vbCrLf & Space(40) & "Click OK to continue"
        iMsgR = MsgBox(sX, MsgBoxStyle.OkCancel, "Output File")
        If iMsgR <> MsgBoxResult.Ok Then
            iRslt = 0 : Exit Sub
        End If

        If NewOutPath <> "" Then
            If My.Computer.FileSystem.DirectoryExists(NewOutPath) Then
                OutputDir = NewOutPath
                OneReport.CDLSave.InitialDirectory = NewOutPath
            Else
                OutputDir = ""
            End If
        End If

        If NewOutName <> "" Then
            PathAndFile = NewOutPath & NewOutName
            If OutputDir <> "" Then
                OutputDir += NewOutName
                OneReport.CDLSave.FileName = NewOutName
            Else
                OneReport.CDLSave.FileName = ""
            End If
        End If

        sX = ""
        If OutputFileType = "EXCEL" Then
            ExcelFile = True
            TabComma = ""
        End If
        sX += "All files (*.*)|*.*"
        OneReport.CDLSave.Filter = sX
        OneReport.CDLSave.FilterIndex = 1
        If InStr(UCase(NewOutName), "CSV") Then
            OneReport.CDLSave.FilterIndex = 2
        End If

        If OneReport.CDLSave.ShowDialog() <> DialogResult.OK Then Exit Sub

        sFullFile = OneReport.CDLSave.FileName
        For iPos = Len(sFullFile) To 1 Step -1
            sX = Mid(sFullFile, iPos, 1)
            If sX = IO.Path.DirectorySeparatorChar Then Exit For
        Next

        ' iPos ends at 0 when no backslash is found, and then NewOutPath is left unchanged.
        If iPos Then
            NewOutPath = Left(sFullFile, iPos)
            NewOutName = Mid(sFullFile, iPos + 1)
        Else
            NewOutName = sFullFile
        End If

        ' For Excel and text output the extension from the last dot is dropped, so "Report.v2.csv"
        ' becomes "Report.v2" and the extension checks below append one.
        N = InStrRev(NewOutName, ".")
        If N > 0 And (OutputFileType = "EXCEL" Or OutputFileType = "TXT") Then NewOutName = Left(NewOutName, N - 1)
        If OutputFileType = "EXCEL" Then
            If Excel2003 And UCase(Right(NewOutName, 4)) <> ".XLS" Then
                NewOutName = NewOutName & ".XLS"
            End If
            If Excel2003 = False And UCase(Right(NewOutName, 5)) <> ".XLSX" Then
                NewOutName = NewOutName & ".XLSX"
            End If
        End If
        If OutputFileType = "TXT" And UCase(Right(NewOutName, 4)) <> ".TXT" Then
            NewOutName = NewOutName & ".TXT"
        End If
        ' True stored in a Short gives -1. iRslt is 0 only when the message box or the file dialog
        ' is cancelled.
        iRslt = True
    End Sub

    Public Sub GetReportDate(ByRef ReportDate As String, ByRef sDataRec As String, ByRef RptNo As String, ByRef DontSetDates As Object, ByRef XNbrMthsPd As Object, ByRef XNbrMthsYtd As Object)
        'Go using the following rules to decide if the Report Date field on the Header record has to be converted:
        'If there are 3 commas (eg "Tax Summary February 2008, Australian Dollar,") there is no Report Date to be found
        'So exit the sub with an empty string (don't want to interpret any part of "Tax Summary") as a Report Date
        'Use InStr to check for multiple month names (eg through -> 3 months) like the easy cases is too inaccurate - some reports may not have through but a full date may have many months in it "February and March 2004"
        'If there are no "/" or "-" then exit the sub with trimmed data
        'For reports BFTRD, BGTFC and PLBGT we will have a FROM TO, and will need to return both the NbrMthsPd and NbrMthsYtd in Months for the Profit and Loss for the Year (since they may be different months -> Budget for X is for a different number of months than the YTD (0 (if The BudgetType was BGT only), X (sFromDate) -> n-1, D (sToDate))
        'Special note: a report BGTCN would have a date like "through July 2003"
        Dim FromPos As Short
        Dim FromXPos As Short
        Dim ToPos As Short
        Dim ToXPos As Short
        Dim sXZ As String = ""
        Dim sYZ As String
        Dim ProcessDate As Boolean
        Dim NbrFound As Short
        Dim MthNo As Short
        Dim Slash As Short
        Dim Minus As Short
        Dim SlshOrDash As String

        ' Tabs are stripped from the whole header record to make the report date shown.
        If DontSetDates = 0 Then
            ReportDate = ReplaceChar(sDataRec, vbTab, "")
        End If
        '*** Must have a "/" or a "-"
        FmtStr = sDataRec
        CountChar(FmtStr, "/", NbrFound)
        Slash = NbrFound
        CountChar(FmtStr, "-", NbrFound)
        Minus = NbrFound
        ' Two dates with two slashes each give 4, one date gives 2. Any other slash count falls
        ' back to "-" as the separator.
        If Slash = 4 Or Slash = 2 Then
            SlshOrDash = "/"
        Else
            SlshOrDash = "-"
        End If
        '*** Find charity names like "Mouth - Asthma" (but report BFTRD through -> 3 months)
        ProcessDate = 0
        ' These four reports always take the month-name path. For other reports, any long month
        ' name, or "through" with no "/" or "-", also switches to it.
        If RptNo = "BFTRD" Or RptNo = "BGTFC" Or RptNo = "PLBGT" Or RptNo = "PLWLY" Then ProcessDate = True
        If InStr(sDataRec, "through") > 0 And Slash = 0 And Minus = 0 Then ProcessDate = True
        For iNbr = 1 To 12
            If InStr(sDataRec, Months(iNbr)) > 0 Then ProcessDate = True
        Next
        ' Cleared, so that a header without dates does not keep the previous header's.
        sFromDate = "" : sToDate = ""
        If ProcessDate Then
            N = InStr(sDataRec, "through")
            If N > 0 Then
                ' N - 2 drops the space before "through", and N + 7 skips the word itself. A date
                ' that starts with "through" has nothing before it.
                sX = Left(sDataRec, Math.Max(N - 2, 0))
                sXZ = Mid(sDataRec, N + 7)
            Else 'if there is no "through" then all this must only apply to the FIRST date
                sX = sDataRec
                sXZ = ""
            End If
            '*** Convert the long month name to equivalent number
            sYZ = sX
            RDFindMonth(sYZ, MthNo)
            If MthNo > 0 Then sFromDate = LTrim(Str(MthNo))
            '*** Convert the long month name to equivalent number
            If sXZ <> "" Then
                sYZ = sXZ
                RDFindMonth(sYZ, MthNo)
                If MthNo > 0 Then sToDate = LTrim(Str(MthNo))
            Else
                sToDate = sFromDate
            End If
            FstYear = Val(Right(sX, 4))
            ' With no "through", sXZ is empty, so LstYear becomes 0.
            LstYear = Val(Right(sXZ, 4))
        Else

            '*** Find the From Date
            For N = 1 To 10
                sX = Mid(sDataRec, N, 1)
                If sX = SlshOrDash Then
                    If FromPos = 0 Then
                        FromPos = N + 1
                    Else
                        FromXPos = N + 1
                    End If
                End If
            Next
            If FromPos > 0 And FromXPos > 0 Then
                L = FromXPos - FromPos - 1
                sFromDate = Mid(sDataRec, FromPos, L)
                FstYear = Val(Mid(sDataRec, FromXPos, 4))
            End If
            '*** Find To Date
            For N = 11 To 30
                sX = Mid(sDataRec, N, 1)
                If sX = SlshOrDash Then
                    If ToPos = 0 Then
                        ToPos = N + 1
                    Else
                        ToXPos = N + 1
                    End If
                End If
            Next
            If ToPos > 0 And ToXPos > 0 Then
                L = ToXPos - ToPos - 1
                sToDate = Mid(sDataRec, ToPos, L)
                LstYear = Val(Mid(sDataRec, ToXPos, 4))
            End If
        End If
        '*** Convert this date into NbrMthsPd and NbrMthsYtd
        Dim FromMPd As Short
        Dim ToMPd As Short
        Dim FromMYtd As Short
        Dim ToMYtd As Short
        Dim DoMPd As Short
        Dim DoMYtd As Short
        DoMPd = 0 : DoMYtd = 0
        ' sFromDate and sToDate are module fields, cleared above, so if no month is found no
        ' counts are made.
        If sFromDate = "" Or sToDate = "" Then
        Else
            ' For other reports the period runs From to To, and the year to date runs from
            ' FirstMonth to the same end month.
            If RptNo <> "BFTRD" And RptNo <> "BGTFC" And RptNo <> "PLBGT" And RptNo <> "PLWLY" Then
                FromMPd = Val(sFromDate)
                ToMPd = Val(sToDate)
                FromMYtd = FirstMonth
                ToMYtd = ToMPd
                DoMPd = True
                DoMYtd = True
            End If
            If RptNo = "BFTRD" Or RptNo = "BGTFC" Or RptNo = "PLBGT" Then
                If FileType = "BGT" Or FileType = "YTD" Then
                    FromMYtd = FirstMonth
                    ToMYtd = Val(sToDate)
                    DoMYtd = True
                ElseIf FileType = "ACT" Or FileType = "MTH" Then
                    FromMPd = Val(sFromDate)
                    ToMPd = Val(sToDate)
                    DoMPd = True
                ElseIf FileType = "LYR" Then
                    FromMYtd = Val(sFromDate)
                    ToMYtd = Val(sToDate)
                    DoMYtd = True
                End If
            End If
            If RptNo = "PLWLY" Then
                FromMPd = Val(sFromDate)
                ToMPd = Val(sToDate)
                FromMYtd = FirstMonth
                ToMYtd = Val(sToDate)
                DoMPd = True : DoMYtd = True
            End If

            If DoMPd Then
                If ToMPd >= FromMPd Then
                    XNbrMthsPd = ToMPd - FromMPd + 1
                Else
                    ' The period runs across the year end, eg From 10 To 3 gives 12 - 10 + 1 + 3 =
                    ' 6 months.
                    XNbrMthsPd = 12 - FromMPd + 1 + ToMPd
                End If
            End If
            If DoMYtd Then
                If ToMYtd >= FromMYtd Then
                    XNbrMthsYtd = ToMYtd - FromMYtd + 1
                Else
                    XNbrMthsYtd = 12 - FromMYtd + 1 + ToMYtd
                End If
            End If
        End If
        ' When DontSetDates is non-zero only the X counts are returned, but sFromDate, sToDate,
        ' FstYear and LstYear have already been overwritten above.
        If DontSetDates Then Exit Sub

        If DoMPd Then
            FstMthPd = FromMPd
            LstMthPd = ToMPd
            NbrMthsPd = XNbrMthsPd
        End If
        If DoMYtd Then
            FstMthYtd = FromMYtd
            LstMthYtd = ToMYtd
            NbrMthsYtd = XNbrMthsYtd
        End If
    End Sub

    Private Sub RDFindMonth(ByRef sXZ As Object, ByRef Mth As Object)
        Mth = 0
        For I = 1 To 12
            If InStr(sXZ, Mths(I)) > 0 Then Mth = I : Exit For
        Next
        If Mth = 0 Then
            For I = 1 To 12
                If InStr(sXZ, Months(I)) > 0 Then Mth = I : Exit For
            Next
        End If
    End Sub

    Public Sub ExtractPathAndFile(ByRef sXData As String, ByRef sXPath As String, ByRef sXFile As String)
        '*** Given the file path and name, extract the path (Parent) and file name
        Dim S As String
        Dim N As Integer
        ' With no backslash in sXData, sXPath and sXFile keep what the caller passed in.
        N = Len(sXData)
        For I = N To 1 Step -1
            S = Mid(sXData, I, 1)
            If S = IO.Path.DirectorySeparatorChar Then sXPath = Left(sXData, I) : sXFile = Mid(sXData, I + 1) : Exit For
        Next
    End Sub

    Public Sub PrepareFigs(ByRef FmtStr As String, ByRef FmtDecimals As Short, ByRef FmtLen As Short, ByRef NbrWdth As Short, ByRef FmtDlsn As Short, ByRef Currsn As Object, ByRef FmtBrktFound As Object)
        Dim FmtPlaces As Short
        If FmtLen = 0 Then FmtLen = NbrWdth

        '*** Set up 2 or 0 decimal places as required by layout
        If FmtDecimals = 0 Then '0 = Report Default
            FmtPlaces = 2
        ElseIf FmtDecimals = -1 Then '-1 = No Decimal Places
            FmtPlaces = 0
        Else
            FmtPlaces = FmtDecimals
        End If

        '*** Round what has to be printed to the amount of Decimals requested
        Dim NbrCmmas As Short
        Dim XX As Double
        XX = Val(FmtStr)
        Roundup(XX, FmtPlaces)
        ' Str puts a leading space on positive numbers and drops the leading zero of fractions
        ' ("0.5" gives " .5"). That is why LTrim is used here and a "0" is added below.
        FmtStr = LTrim(Str(XX))
        '*** Add zeros before the decimal or after if required
        If Left(FmtStr, 1) = "." Then FmtStr = "0" & FmtStr
        If FmtPlaces > 0 Then
            AddZeros(FmtStr, FmtPlaces)
        End If
        '*** Add commas before the decimal
        AddCommas(FmtStr, NbrCmmas)

        '*** Add $ after any minus sign at the start of the string
        If FmtDlsn = True Then '-1 = Display $ after any Minus Sign
            If Left(FmtStr, 1) = "-" Then
                FmtStr = "-$" & Mid(FmtStr, 2)
            Else
                FmtStr = "$" & FmtStr
            End If
        End If
        ' Negative figures get brackets, eg "-$1,234.50" becomes "($1,234.50)".
        If Left(FmtStr, 1) = "-" Then FmtBrktFound = -1
        '*** Add brackets around any FmtBrktFound number
        AddBrackets(FmtStr, FmtBrktFound)
        '*** Make the figure right adjusted
        AddSpaces(FmtStr, FmtLen, NbrCmmas)
        FmtStr = RJustSpace(FmtStr, FmtLen)

        '*** Insert a Currency Symbol (eg "$", "E", "AUD") after the Minus sign at the start of the string
        If Currsn <> "" Then
            L = Len(Currsn)
            If L = 1 Then
                ' A one-character symbol replaces the "$", so it only appears when FmtDlsn added
                ' one.
                FmtStr = Replace(FmtStr, "$", Currsn, 1)
            Else
                Okay = 0
                ' A longer symbol overwrites leading blanks only when there are at least L of
                ' them. Otherwise the figure is printed without it.
                If Left(FmtStr, L) = Space(L) Then Okay = -1
                If Okay Then FmtStr = Currsn + Mid(FmtStr, L + 1)
            End If
        End If

        '*** Nothing left to do for this field (set these to 0 so field left alone)
        FmtDecimals = 0 : FmtDlsn = 0 : FmtLen = 0
        '*** If SpacesforZeroValues is set (-1), blank out a zero amount
        If SpacesforZeroValues And (XX = 0) Then FmtStr = ""
    End Sub

    Public Sub PreparePercent(ByRef FmtStr As Object)
        Dim XX As Double

        XX = Val(FmtStr)
        Roundup(XX, 0)
        FmtStr = LTrim(Str(XX))
        '*** Make the percentage right adjusted
        AddSpaces(FmtStr, 6, 0)
        '*** Convert any zero value to blank
        If XX <> 0 Then
            FmtStr = FmtStr + "%"
        Else
            If SpacesforZeroValues Then
                FmtStr = ""
            End If
        End If
    End Sub


    Public Sub AddZeros(ByRef FmtStr As Object, ByRef iPlaces As Object)
        N = Len(FmtStr)
        Dim iPoint As Short
        iPoint = InStr(FmtStr, ".")
        K = N - iPoint
        ' K equals N only when there is no point. Otherwise K decimal digits are padded to the
        ' places asked for.
        Select Case K
            Case N
                If iPlaces = 3 Then FmtStr = FmtStr + ".000"
                If iPlaces = 2 Then FmtStr = FmtStr + ".00"
                If iPlaces = 1 Then FmtStr = FmtStr + ".0"
            Case 1
                If iPlaces = 2 Then FmtStr = FmtStr + "0"
                If iPlaces = 3 Then FmtStr = FmtStr + "00"
            Case 2
                If iPlaces = 3 Then FmtStr = FmtStr + "0"
        End Select
    End Sub

    Public Sub AddBrackets(ByRef FmtStr As Object, ByRef FmtBrktFound As Object)
        If FmtBrktFound Then
            ' Only the first "-" is replaced, and the closing bracket always goes at the very end.
            N = InStr(FmtStr, "-")
            If N > 0 Then
                sX = Left(FmtStr, N - 1) & "(" & Mid(FmtStr, N + 1) & ")"
                FmtStr = sX
            End If
        End If
    End Sub

    Public Sub CheckBrackets(ByRef FmtStr As Object, ByRef FmtBrktFound As Object)
        '*** Get rid of any remaining open and close brackets
        N = InStr(FmtStr, "(")
        ' This reverses AddBrackets: "(" turns back into "-" and the first ")" is removed.
        If N > 0 Then Mid(FmtStr, N, 1) = "-" : FmtBrktFound = -1
        N = InStr(FmtStr, ")")
        If N > 0 Then FmtStr = Left(FmtStr, N - 1) & Mid(FmtStr, N + 1) : FmtBrktFound = -1
    End Sub

    Public Sub AddCommas(ByRef FmtStr As Object, ByRef iNbrCommas As Object)
        Dim PointInFmtStr As Short
        Dim Zeros As Short
        Zeros = 0
        PointInFmtStr = InStr(FmtStr, ".")
        ' The lengths below are of figures with a point and two decimals; Zeros makes up for a
        ' figure with no point (3) or with another number of decimals.
        If PointInFmtStr = 0 Then Zeros = 3 Else Zeros = PointInFmtStr + 2 - Len(FmtStr)

        If Left(FmtStr, 1) = "-" Then
            sX = Mid(FmtStr, 2) : FmtStr = "-"
        Else
            sX = FmtStr
            FmtStr = ""
        End If

        iNbrCommas = 0
        '999999999999
        If Len(sX) = 12 - Zeros Then
            FmtStr = FmtStr + Left(sX, 3) + ","
            sX = Mid(sX, 4)
            iNbrCommas += 1
        End If

        If Len(sX) = 11 - Zeros Then
            FmtStr = FmtStr + Left(sX, 2) + ","
            sX = Mid(sX, 3)
            iNbrCommas += 1
        End If

        If Len(sX) = 10 - Zeros Then
            FmtStr = FmtStr + Left(sX, 1) + ","
            sX = Mid(sX, 2)
            iNbrCommas += 1
        End If

        If Len(sX) = 9 - Zeros Then
            FmtStr = FmtStr + Left(sX, 3) + ","
            sX = Mid(sX, 4)
            iNbrCommas += 1
        End If

        If Len(sX) = 8 - Zeros Then
            FmtStr = FmtStr + Left(sX, 2) + ","
            sX = Mid(sX, 3)
            iNbrCommas += 1
        End If

        If Len(sX) = 7 - Zeros Then
            FmtStr = FmtStr + Left(sX, 1) + ","
            sX = Mid(sX, 2)
            iNbrCommas += 1
        End If

        FmtStr = FmtStr + sX
    End Sub

    Public Sub AddDollar(ByRef FmtStr As Object)
        Dim sDol As String
        Dim chrX As String
        Dim chrY As String
        Dim iLast As Integer
        sDol = ""
        iLast = Len(FmtStr) - 1
        For I = 1 To iLast
            chrX = Mid(FmtStr, I, 1)
            chrY = Mid(FmtStr, I + 1, 1)
            If chrX = " " And chrY = " " And Mid(FmtStr, I + 2, 1) <> " " Then
                sDol = sDol + "$"
                I += 1
            Else
                sDol = sDol + chrX
            End If
        Next

        FmtStr = sDol + Right(FmtStr, 1)
    End Sub

    Public Sub AddSpaces(ByRef FmtStr As String, ByRef FmtLen As Short, ByRef NChrs As String)
        Dim sSpc As String
        Dim N As Integer
        sSpc = ""
        ' Two spaces are added per missing character, plus one for a minus sign, two for a bracket
        ' and one per comma. Eg FmtLen 10 with "1,234.50" and one comma gives 4 + 1 spaces.
        N = FmtLen - Len(FmtStr)
        For K = 1 To N
            sSpc = sSpc + "  "
        Next

        FmtStr = sSpc + FmtStr

        If InStr(FmtStr, "-") > 0 Then
            FmtStr = " " + FmtStr
        End If

        If InStr(FmtStr, "(") > 0 Then
            FmtStr = "  " + FmtStr
        End If

        For I = 1 To NChrs
            FmtStr = " " + FmtStr
        Next I
    End Sub

End Module
