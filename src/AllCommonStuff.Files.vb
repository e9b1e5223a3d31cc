Imports System.IO
Imports System.Runtime.InteropServices
Partial Module AllCommonStuff

    Public Function CheckReportValid(ByRef RptNo As String) As Boolean
        CheckReportValid = True
        Dim R As Short, N As Short
        sTxt = "Your CPReports licence includes the follow reports only:" & vbCrLf
        ' Numbers below 200 are looked up in the report list, the rest in the tools list.
        If SKReport1 < 200 Then
            For R = 0 To TotalReports - 1
                ' The first 6 characters, trailing spaces trimmed, hold the code compared with
                ' RptNo. The 3 characters at RptNbrPos hold the licence number, and Val gives 0 if
                ' they are not digits.
                sX = RTrim(Left(RptNames(R), 6))
                N = Val(Mid(RptNames(R), RptNbrPos, 3))
                If sX = RptNo Then
                    If (N = SKReport1) Then Exit Function
                    ' The SKReport2 > 0 test stops an empty second licence slot from matching
                    ' entries whose number reads as 0.
                    If SKReport2 > 0 And N = SKReport2 Then Exit Function

                End If
                ' The licensed entries are collected during the loop, so the message lists them
                ' only when no match ended the search early.
                If N = SKReport1 Then sTxt = sTxt & vbCrLf & Space(HH_HELP_CONTEXT) & Mid$(RptNames(R), RptNamePos)
                If N = SKReport2 Then sTxt = sTxt & vbCrLf & Space(HH_HELP_CONTEXT) & Mid$(RptNames(R), RptNamePos)
            Next R
        Else
            For R = 0 To TotalTools - 1
                sX = RTrim(Left(ToolNames(R), 6))
                N = Val(Mid(ToolNames(R), ToolRptNbrPos, 3))

                If sX = RptNo Then
                    If (N = SKReport1) Then Exit Function
                    If SKReport2 > 0 And N = SKReport2 Then Exit Function
                End If
                If N = SKReport1 Then sTxt = sTxt & vbCrLf & Space(HH_HELP_CONTEXT) & "Tools: " & Mid$(ToolNames(R), ToolRptNamePos)
                If N = SKReport2 Then sTxt = sTxt & vbCrLf & Space(HH_HELP_CONTEXT) & "Tools: " & Mid$(ToolNames(R), ToolRptNamePos)
            Next R
        End If

        R = MsgBox(sTxt, , "Report selection")
        ' Reached only when RptNo matched no licensed entry; a match returns the True set at the
        ' start.
        CheckReportValid = False
    End Function

    Public Function CheckDate(ByRef sXDate As String) As Boolean
        Dim D As Short, M As Short, Y As Short, IY As Short
        If WinDateFormat = "DMY" Then
            ' Fixed positions assume a two-digit day and month with one separator, as in 05/03/24
            ' or 05/03/2024; only the last two digits of the year are used.
            D = Val(Left$(sXDate, 2))
            M = Val(Mid$(sXDate, 4, 2))
            If Len(sXDate) = 10 Then
                Y = Val(Mid$(sXDate, 9, 2))
            Else
                Y = Val(Mid$(sXDate, 7, 2))
            End If
        Else
            D = Val(Mid$(sXDate, 4, 2))
            M = Val(Mid$(sXDate, 1, 2))
            If Len(sXDate) = 10 Then
                Y = Val(Mid$(sXDate, 9, 2))
            Else
                Y = Val(Mid$(sXDate, 7, 2))
            End If
        End If
        CheckDate = True
        ' A month outside 1 to 12 matches no case below and stays False.
        If M < 1 Or M > 12 Then CheckDate = False
        Select Case M
            Case 1, 3, 5, 7, 8, 10, 12
                If D < 1 Or D > 31 Then CheckDate = False
            Case 2
                If D < 1 Or D > 29 Then CheckDate = False
                If D = 29 Then
                    ' Two-digit years above 80 count as 19xx, others as 20xx, so 29/02/00 reads as
                    ' 2000 and passes while 29/02/23 fails.
                    If Y > 80 Then
                        IY = 1900 + Y
                    Else
                        IY = 2000 + Y
                    End If
                    If IY Mod 4 = 0 Then
                        If IY Mod 100 = 0 And IY Mod 400 <> 0 Then
                            CheckDate = False
                        Else
                        End If 'O.K. - leap year
                    Else
                        CheckDate = False
                    End If
                End If
            Case 4, 6, 9, 11
                If D < 1 Or D > 30 Then CheckDate = False
        End Select

    End Function

    '     Error Handling Routine    (WIN AND DOS)

    Public Function GError(ByRef iErrNbr As Short) As String
        Dim C As Short
        Dim nl As String
        Dim Text1 As String
        GError = ""
        nl = vbCrLf ' New Line
        Text1 = ""
        sX = ""
        C = 0
        Select Case iErrNbr
            Case 70 To 72
                Text1 = "There is a problem accessing your disk." & nl
                Text1 = Text1 & "Please check the disk and try again." & nl
                GError = "R"
            Case Else : C = -1 '          No action taken determine nature of error
        End Select

        ' C is only 0 or -1, so the bitwise Not acts as a logical test.
        If Not C Then
            sX = Text1
        Else

            sX = "An unrecoverable error has ocurred." & nl
        End If

        sX = sX & " " & nl
        ' Err.Number and Err.Description are read here, so this must be called before Err is
        ' cleared.
        sX = sX & "Error      " & Str(Err.Number) & nl
        sX = sX & "Problem  " & Err.Description & nl
        sX = sX & " " & nl
        sX = sX & "For assistance please contact:" & nl
        sX = sX & "    Jane Smith, Example Support Ltd" & nl
        sX = sX & "    Phone (+00 0) 000 0000" & nl
        sX = sX & "    Fax   (+00 0) 000 0001" & nl
        sX = sX & nl

        iMsgR = MsgBox(sX)

        ' Any error outside 70 to 72 closes every open file and ends the program; only disk errors
        ' return, with "R".
        If C Then
            FileClose()
            End
        End If

    End Function

    '********                                                EXISTS

    Public Function FileExists(ByRef sFileName As String, ByRef GotError As Short) As Short
        On Error GoTo FEX
        GotError = 0
        Dim FNum As Short

        FNum = FreeFile()
        FileOpen(FNum, sFileName, OpenMode.Input)
        FileClose(FNum)
        ' Any open failure, including a file that exists but cannot be read, counts as not
        ' existing; the error number stays in GotError and the result is -1 only when found.
        If GotError Then
            FileExists = False
        Else
            FileExists = True
        End If

        Exit Function
FEX:
        GotError = Err.Number
        Resume Next
    End Function

    Public Function DirExists(ByRef OrigFile As String) As Short
        Dim fs
        fs = CreateObject("Scripting.FileSystemObject")

        ' The Boolean result becomes -1 or 0 in the Short return.
        DirExists = fs.folderexists(OrigFile)
    End Function

    Public Sub CheckFName(ByRef sFileName As String, ByRef Okay As Boolean)
        Okay = True
        FmtStr = sFileName
        CountChar(FmtStr, ".", iNbr)
        ' More than one dot fails the name.
        If iNbr > 1 Then Okay = False

        For K = 1 To Len(sFileName)
            N = 0
            sX = Mid$(sFileName, K, 1)
            If sX = " " Then N = -1
            ' Only letters, digits, space, dot and hyphen are allowed.
            If UCase(sX) >= "A" And UCase(sX) <= "Z" Then N = -1
            If sX >= "0" And sX <= "9" Then N = -1
            If sX = "." Or sX = "-" Then N = -1
            If Not N Then Okay = False
        Next K


        ' At most 3 characters may follow the first dot, or 4 for an .XLSX name when Excel2003 is
        ' off. Example: "Report.xlsx" has its dot at 7 of 11 characters, leaving 4, so it passes
        ' only then.
        N = 3
            If UCase$(Right$(sFileName, 5)) = ".XLSX" And Not Excel2003 Then N = 4

        K = InStr(sFileName, ".")
        If K Then
            If Len(sFileName) - K > N Then Okay = False
        End If
        If OutputFileType = "EXCEL" Then
            If InStr(sFileName, " ") > 0 Then

            End If
        End If
        If Not Okay Then iMsgR = MsgBox("Sorry - File name is not valid", , "File name")

    End Sub

    Public Sub GetCSVData(ByRef iFileNbr As Short, ByRef sFileAbbr As String, ByRef DataItems() As String, ByRef iNbrItems As Short, ByRef GotGap As Short, ByRef iRslt As Object, ByRef FmtBrktFound As Object, ByRef iRecordLen As Object)
        Dim sDataRec As String = ""
        iRslt = 0 ' Need to be able to read further if header lines are there printed by Xero or others
        If EOF(iFileNbr) Then Exit Sub
        sDataRec = LineInput(iFileNbr)

        iRecordLen = Len(sDataRec)
        ParseCommas(sDataRec, DataItems, iNbrItems)

        ' Items 1 and 2 are read below and items up to iNbrItems are written, so the array's upper
        ' bound must be at least 2 and at least iNbrItems.
        sX = DataItems(1)

        If sFileAbbr = GSTName Then
            ' In the GST file a first field without a separator at positions 3 and 6 is not a
            ' dated line, so iRslt stays 0 and the caller reads on; this skips header lines.
            If Mid$(sX, 3, 1) <> "-" And Mid$(sX, 3, 1) <> "/" Then Exit Sub
            If Mid$(sX, 6, 1) <> "-" And Mid$(sX, 6, 1) <> "/" Then Exit Sub
        End If

        For iNbr = 1 To iNbrItems
            FmtStr = DataItems(iNbr)
            ZapDollar(FmtStr)
            ZapComma(FmtStr)
            ' The budget reports keep brackets as they are; all others go through CheckBrackets.
            If RptNo = "JBGT" Or RptNo = "PLBGT" Or RptNo = "PLWLY" Then
            Else
                CheckBrackets(FmtStr, FmtBrktFound) 'used to be send data up to here minus zap and decimal but sent up in all cases
            End If
            DataItems(iNbr) = FmtStr
        Next
        ' A blank first item for GL or ITS, or a blank second item for INV, marks the line as not
        ' data unless GotGap is set.
        If DataItems(1) = "" Then
            If (sFileAbbr = "GL" Or sFileAbbr = "ITS") And GotGap = 0 Then Exit Sub
        End If
        If DataItems(2) = "" Then
            If sFileAbbr = "INV" And GotGap = 0 Then Exit Sub
        End If

        iRslt = -1 'return is iRslt, didn't need iRecLen.

    End Sub

    Public Sub GetTABData(ByRef iFileNbr As Short, ByRef sFileAbbr As String, ByRef DataItems() As String, ByRef iNbrItems As Short, ByRef GotGap As Short, ByRef iRslt As Short, ByRef FmtBrktFound As Object, ByRef iRecordLen As Short)
        Dim sDataRec As String = ""
        iRslt = 0 ' Need to be able to read further if header lines are there printed by Xero or others
        If EOF(iFileNbr) Then
            Exit Sub
        End If
        sDataRec = LineInput(iFileNbr)
        iRecordLen = CShort(Len(sDataRec))
        ParseTabs(sDataRec, DataItems, iNbrItems)

        sX = DataItems(1)

        If sFileAbbr = GSTName Then
            If Mid$(sX, 3, 1) <> "-" And Mid$(sX, 3, 1) <> "/" Then Exit Sub
            If Mid$(sX, 6, 1) <> "-" And Mid$(sX, 6, 1) <> "/" Then Exit Sub
        End If

        For iNbr = 1 To iNbrItems
            FmtStr = DataItems(iNbr)
            ZapDollar(FmtStr)
            ZapComma(FmtStr)
            If RptNo = "JBGT" Or RptNo = "PLBGT" Or RptNo = "PLWLY" Then
            Else
                ' Unlike the CSV reader, only numeric items go through CheckBrackets here.
                If IsNumeric_Renamed(FmtStr) Then
                    CheckBrackets(FmtStr, FmtBrktFound) 'used to be send data up to here minus zap and decimal but sent up in all cases
                End If
            End If
            DataItems(iNbr) = FmtStr
        Next
        If DataItems(1) = "" Then
            If (sFileAbbr = "GL" Or sFileAbbr = "ITS") And GotGap = 0 Then Exit Sub
        End If
        If DataItems(2) = "" Then
            If sFileAbbr = "INV" And GotGap = 0 Then Exit Sub
        End If

        iRslt = -1 'return is iRslt, didn't need iRecLen.

    End Sub

    Public Sub ParseCommas(ByRef sDataRec As String, ByRef DataItems() As String, ByRef iNbrItems As Short)
        Dim fltr As Short    'filter leading - and ,
        Dim nbr As Short    'this is just and counter incremented against nbritems.
        Dim FoundStart As Short     'if leading " is second char in item, after comma
        Dim Comma As Short   'found a comma
        Dim Chr As String
        Dim C As String
        N = 0
        fltr = 0
        nbr = 0
        Comma = 0
        FoundStart = 0
        sX = ""
        Dim FirstByte As Short  ' 1st byte of item is a comma

        For J = 1 To Len(sDataRec)                                              ' go through byte by byte.

            Chr = Mid$(sDataRec, J, 1)
            ' A comma not followed by three digits ends a $ amount, so it splits as any comma does.
            If Chr = "," And fltr And Not Mid$(sDataRec, J + 1, 3) Like "###" Then fltr = 0
            If Chr = "," And Not fltr And Not FoundStart Then                 ' Chr is a comma so no filter, since beg. of item isn't a quote.
                If N < iNbrItems Then
                    N = N + 1
                    DataItems(N) = sX                                           ' accumulate sX till now to dataitems()
                    nbr += 1                                              ' nbr = number of commas in record.
                    sX = ""                 'zero string back to nothing
                End If
            Else
                If Chr = """" Then
                    If sX = "" Then
                        If J < Len(sDataRec) Then
                            C = Mid$(sDataRec, J + 1, 1)                    'get next char which will be the quote char immediately after comma with no spaces.
                            ' Only a quote followed by $ or - does not open a text item; such
                            ' amounts rely on the $ filter to keep their commas.
                            If C <> "$" And C <> "-" And C <> " " Then FoundStart = -1                'so if not this then found a start quote.
                            If C = " " Then FoundStart = -1                           'leave in because didn't do the above one.
                        End If
                    Else
                        If sX <> "" And FoundStart Then FoundStart = 0
                    End If
                End If
                ' After a $ a comma no longer splits the item until a decimal point, a space or a
                ' comma without three digits after it ends the filter, which keeps $1,234.50 as one
                ' amount.
                If Chr = "$" Then fltr = -1
                If Chr = "." And fltr Then fltr = 0

                If Chr = " " Then
                    If fltr Then
                        fltr = 0
                        Chr = ""
                    End If
                    ' Leading spaces of an item are dropped, and a space right after a $ amount
                    ' ends the filter and is dropped too.
                    If sX = "" Then Chr = ""
                End If
                If Chr = "," And FoundStart Then
                    If FirstByte Then
                        sX = sX & ";" 'NO FIRST BYTE NEEDED IN CASE OF SEMI-COLON,USED TO BE COMMA
                    End If
                End If
                ' Commas inside a quoted text item are dropped rather than kept, so "Smith, J"
                ' becomes Smith J; quote characters never reach the item.
                If Chr <> """" And Chr <> "," Then 'So if get a comma or quote character as first char of item, don't put in sX or dataitems() (will be ignored).
                    sX = sX & Chr
                End If
            End If
        Next J                                                                  ' do next byte of data record.

        ' Fields past the iNbrItems limit are discarded. A short line lowers iNbrItems to the
        ' count found, so the caller must reset it before reading the next line.
        If N < iNbrItems Then                                                   ' if in line dataitems() exist then put remaining sX data in there.
            N = N + 1                                                           ' add 1 to number of items.
            DataItems(N) = sX
            iNbrItems = N                                                       ' U.K version.
        End If
    End Sub

    Public Sub ParseTabs(ByRef sDataRec As String, ByRef DataItems() As String, ByRef iNbrItems As Short)
        Dim fltr As Short    'filter leading - and ,
        Dim nbr As Short    'this is just and counter incremented against ItemsWanted.
        Dim FoundStart As Short     'if leading " is second char in item, after comma
        Dim Comma As Short   'found a comma
        Dim Chr As String
        Dim C As String
        N = 0
        fltr = 0
        nbr = 0
        Comma = 0
        FoundStart = 0
        sX = ""
        Dim FirstByte As Short

        For J = 1 To Len(sDataRec)                                              ' go through byte by byte.

            Chr = Mid$(sDataRec, J, 1)
            If Asc(Chr) = 9 Then                 ' Chr is a tab 
                If N < iNbrItems Then
                    N = N + 1
                    DataItems(N) = sX
                    nbr += 1                                              ' nbr = number of commas in record.
                    ' The filter resets at each tab so a $ in one item cannot carry into the next.
                    fltr = 0
                    sX = ""                 'zero string back to nothing
                End If
            Else
                If Chr = """" Then
                    If sX = "" Then
                        If J < Len(sDataRec) Then
                            C = Mid$(sDataRec, J + 1, 1)                    'get next char which will be the quote char immediately after comma with no spaces.
                            If C <> "$" And C <> "-" And C <> " " Then FoundStart = -1                'so if not this then found a start quote.
                            If C = " " Then FoundStart = -1                           'leave in because didn't do the above one.
                        End If
                    Else
                        If sX <> "" And FoundStart Then FoundStart = 0
                    End If
                End If
                If Chr = "$" Then fltr = -1
                If Chr = "." And fltr Then fltr = 0
                If Chr = " " Then
                    If fltr Then
                        fltr = 0
                        Chr = ""
                    End If
                    If sX = "" Then Chr = ""
                End If
                If Chr = "," And FoundStart Then
                    If FirstByte Then
                        sX = sX & ";" 'NO FIRST BYTE NEEDED IN CASE OF SEMI-COLON,USED TO BE COMMA
                    End If
                End If
                ' Every comma is dropped here, so 1,234.50 becomes 1234.50, and a tab always
                ' splits, even inside quotes.
                If Chr <> """" And Chr <> "," Then 'So if get a comma or quote character as first char of item, don't put in sX or dataitems() (will be ignored).
                    sX = sX & Chr
                End If
            End If
        Next J                                                                  ' do next byte of data record.

        If N < iNbrItems Then                                                   ' if in line dataitems() exist then put remaining sX data in there.
            N = N + 1                                                           ' add 1 to number of items.
            DataItems(N) = sX
            iNbrItems = N                                                       ' U.K version.
        End If
    End Sub

    Public Sub RenameFile(ByRef sOldFile As String, ByRef sNewFile As String, ByRef sExtn As String)
        sNewFile = ""
        Dim sDataName As String
        ' The data name is MyobFile up to its first dot. A name with no dot stops here with
        ' sNewFile left empty and nothing renamed.
        N = InStr(MyobFile, ".")
        If N > 0 Then
            sDataName = Left$(MyobFile, N - 1)
        Else
            iRslt = MsgBox("INVALID DATA FILE NAME") : Exit Sub
        End If
            AddFileDateTime(sOldFile, sNewFile, sDataName)
            sNewFile = sNewFile & sExtn
        If UCase(DebugMode) = "ON" Then sX = MsgBox("Naming " & sOldFile & " As " & sNewFile)
        ' Rename raises an error if a file with the new name already exists.
        Rename(sOldFile, sNewFile)
    End Sub

    Public Sub AddFileDateTime(ByRef sOldFile As String, ByRef sNewFile As String, ByRef sDataName As String)
        Dim D, DM, H, DL, sTime, sDay As String
        Dim Stamp As Date = FileDateTime(sOldFile)
        sDay = Stamp   'should return 08/06/2006 19:04:34

        ' Mths must have an entry at index 12, since M is the month number 1 to 12 of the file's
        ' date stamp. Month and day are read from the date itself, whatever the short date format.
        M = Month(Stamp)
        DM = Mths(M) & Format(Stamp, "dd")
        D = InStr(sDay, " ")
        H = InStr(sDay, ":")
        ' Example: "08/06/2006 19:04:34" gives D = 11, H = 14, so DL = 2 and sTime = "1904";
        ' "08/06/2006 9:04:34" gives DL = 1 and "904".
        If (H - D) = 3 Then
            DL = 2
        Else
            DL = 1
        End If
        If H = 0 Or DL = 0 Then
            sTime = Mid$(sDay, D + 1, 2)
        Else
            sTime = Mid(sDay, H - DL, DL) & Mid$(sDay, H + 1, 2)
        End If
        sNewFile = MyobPath & sDataName & "-" & DM & "-" & sTime
DO_DATE_TIME:
        N = InStr(sNewFile, ":")
        ' N > 2 keeps the drive colon in C: intact while every later colon becomes X.
        If N > 2 Then Mid$(sNewFile, N, 1) = "X" : GoTo DO_DATE_TIME
    End Sub
    Public Sub GetOutputFileName(ByRef ExitOkay As Boolean, ByRef OutputFileType As String)
        Dim sPath As String = ""
        Dim sFile As String = ""
        Dim FNCheck As String = ""
        If OutputFilePath <> "" Then sPath = OutputFilePath
        If OutputFileName <> "" Then sFile = OutputFileName
        GetOutFileName(sPath, sFile, OutputFileType, iRslt)
        If iRslt Then
            FNCheck = sFile
            CheckFName(FNCheck, Okay)
            If Okay Then
                OutputFilePath = sPath
                OutputFileName = sFile
                ' The output globals and print flags change only when a name was chosen and passed
                ' CheckFName; a cancel or a bad name leaves them as they were.
                PrintToFile = -1
                PrintToPrinter = 0
                ExitOkay = True
            Else
                ExitOkay = False
            End If
        Else
            ExitOkay = False
        End If

    End Sub


End Module
