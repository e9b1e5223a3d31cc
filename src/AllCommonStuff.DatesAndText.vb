' Shared helpers for date strings, text cleanup, number formatting, tax-code lookup and shutdown,
' kept as module-level state that many routines read and write. Dates go in as typed text
' ("dd/mm/yyyy" or "mm/dd/yyyy", chosen by WinDateFormat) and come out as compact year-month-day
' strings that can be compared or used in queries. Most routines hand their result back by
' changing a ByRef argument rather than through a return value. The loop counters I, J, K, M and N
' are module-wide, so calling one of these helpers can overwrite a counter that the caller is also
' using.
Imports MYOB.AccountRight.SDK
Module AllCommonStuff
    Public CurrentYear As Short
    Public DatefromKeys As Short
    Public EndFinancialYear As String
    Public FirstMonth As Short
    Public ODBCConnected As Short
    Public StartFinancialYear As String
    Public TotLines As Short

    ''' <summary>
    ''' "DMY" selects day-first parsing in every date routine here; any other value is treated as
    ''' month-first.
    ''' </summary>
    Public WinDateFormat As String
    ''' <summary>
    ''' These counters are shared by every routine below that does not declare its own local copy.
    ''' </summary>
    Public I As Integer
    Public J As Integer
    Public K As Integer
    Public M As Integer
    Public N As Integer
    Public MaxLinkedTaxSub As Short
    ''' <summary>
    ''' Parallel arrays: LinkedGSTCode(i) pairs with LinkedGSTRate(i), searched from index 1 up to
    ''' MaxLinkedTaxSub.
    ''' </summary>
    Public LinkedGSTCode() As String
    Public LinkedGSTRate() As Double
    Public iMsgR As Short
    Public iMth As Short
    Public iNbr As Short
    Public DDV As Short
    Public BadDate As Short
    Public FmtLen As Short
    Public TrnTaxCode As String
    Public sMM As String
    Public sDD As String
    Public sYY As String
    Public sChr As String
    Public sEndFY As String
    Public sEndMYOBYearYMD As String
    Public sEndYMD As String
    Public sFromDate As String
    Public sFlippedFromDate As String
    Public sFlippedToDate As String
    Public sFlippedStartFinYear As String
    Public sFlippedEndFinYear As String
    Public sODBCFromDate As String
    Public sODBCToDate As String
    Public sToDate As String
    Public sStartMYOBYearYMD As String
    Public XTaxRate As Double


    ''' <summary>
    ''' Converts day-first text to yymmdd, so "05/03/2024" gives "240305" and "05/03/24" gives the
    ''' same. Any length other than 8 or 10 yields six spaces.
    ''' </summary>
    Public Sub FlipDateNZ(ByRef sX As String) '-dd/mm/yyyy to yymmdd 
        Dim sX3 As String
        If Len(LTrim(sX)) = 8 Then
            sX1 = Mid(sX, 7, 2)
            sX2 = Mid(sX, 4, 2)
            sX3 = Mid(sX, 1, 2)
            sX = sX1 & sX2 & sX3
        ElseIf Len(LTrim(sX)) = 10 Then
            sX1 = Mid(sX, 9, 2)
            sX2 = Mid(sX, 4, 2)
            sX3 = Mid(sX, 1, 2)
            sX = sX1 & sX2 & sX3
        Else
            sX = Space(6)
        End If
    End Sub
    ''' <summary>
    ''' Same as FlipDateNZ but with a four-digit year: a two-digit year gets "20" prefixed, so
    ''' "05/03/24" gives "20240305".
    ''' </summary>
    Public Sub FlipDateNZ4(ByRef sX As String) '-dd/mm/yyyy to YYYYmmdd 
        Dim sX3 As String
        If Len(LTrim(sX)) = 8 Then
            sX1 = "20" & Mid(sX, 7, 2)
            sX2 = Mid(sX, 4, 2)
            sX3 = Mid(sX, 1, 2)
            sX = sX1 & sX2 & sX3
        ElseIf Len(LTrim(sX)) = 10 Then
            sX1 = Mid(sX, 7, 4)
            sX2 = Mid(sX, 4, 2)
            sX3 = Mid(sX, 1, 2)
            sX = sX1 & sX2 & sX3
        Else
            sX = Space(8)
        End If
    End Sub
    ''' <summary>
    ''' Month-first version: "03/05/2024" gives "240305"; an unexpected length yields six spaces.
    ''' </summary>
    Public Sub FlipDateUS(ByRef sX As String) '-mm/dd/yyyy to yymmdd 
        Dim sX3 As String

        If Len(LTrim(sX)) = 8 Then
            sX1 = Mid(sX, 7, 2)
            sX2 = Mid(sX, 1, 2)
            sX3 = Mid(sX, 4, 2)
            sX = sX1 & sX2 & sX3
        ElseIf Len(LTrim(sX)) = 10 Then
            sX1 = Mid(sX, 9, 2)
            sX2 = Mid(sX, 1, 2)
            sX3 = Mid(sX, 4, 2)
            sX = sX1 & sX2 & sX3
        Else
            sX = Space(6)
        End If
    End Sub
    Public Sub FixdateNZ(ByRef sX As String, ByRef BadDate As Short)
        Dim FirstSlash, SecondSlash As Short
        Dim sK As String
        FirstSlash = 0
        SecondSlash = 0
        BadDate = 0
        For I = 1 To Len(sX)
            If Mid(sX, I, 1) = "/" Or Mid(sX, I, 1) = "." Or Mid(sX, I, 1) = "-" Then
                If FirstSlash = 0 Then
                    FirstSlash = I
                Else
                    SecondSlash = I
                End If
                ' Dots and dashes are normalised to "/" in place, so the later split only has to
                ' look for one separator.
                Mid(sX, I, 1) = "/"
            End If
            sK = Mid(sX, I, 1)
            ' ASCII 45 to 57 spans "-", ".", "/" and the digits, so any other character, including
            ' a space or a letter, marks the date bad.
            If Asc(sK) < 45 Or Asc(sK) > 57 Then BadDate = True
        Next I
        ' Only the first and last separator are kept, so "1/2/3/2024" splits at the first and
        ' third. Fewer than two separators make the date bad as well.
        If Not BadDate And FirstSlash > 0 And SecondSlash > 0 Then
            ' Day and month are padded to two digits, and a one- or two-digit year becomes "20yy".
            ' For example "5-3-24" becomes "05/03/2024".
            sDD = Mid(sX, 1, FirstSlash - 1)
            If Len(sDD) = 1 Then sDD = "0" & sDD
            sMM = Mid(sX, FirstSlash + 1, SecondSlash - FirstSlash - 1)
            If Len(sMM) = 1 Then sMM = "0" & sMM
            sYY = Mid(sX, SecondSlash + 1)
            If Len(sYY) = 1 Then sYY = "0" & sYY
            If Len(sYY) = 2 Then sYY = "20" & sYY
            sX = sDD & "/" & sMM & "/" & sYY
        Else
            sX = "Error in Date" & vbCrLf & vbCrLf & "The format should be dd/mm/yyyy" & vbCrLf
            iMsgR = MsgBox(sX, MsgBoxStyle.Information, "Problem in Date")
            ' On failure sX holds the error text, not a date, so callers must test BadDate before
            ' using sX.
            BadDate = True
        End If
    End Sub

    Public Sub FixdateUS(ByRef sX As String, ByRef BadDate As Short)
        Dim FirstSlash, SecondSlash As Short
        Dim sK As String
        FirstSlash = 0
        SecondSlash = 0
        BadDate = 0
        ' Uses the same separator normalisation and character check as FixdateNZ.
        For I = 1 To Len(sX)
            If Mid(sX, I, 1) = "/" Or Mid(sX, I, 1) = "." Or Mid(sX, I, 1) = "-" Then
                If FirstSlash = 0 Then
                    FirstSlash = I
                Else
                    SecondSlash = I
                End If
                Mid(sX, I, 1) = "/"
            End If
            sK = Mid(sX, I, 1)
            If Asc(sK) < 45 Or Asc(sK) > 57 Then BadDate = True
        Next I
        If Not BadDate Then
            ' The normalised text is passed to the VB Format function with a month-first pattern.
            sX = Format(sX, "mm/dd/yyyy")
        Else
            sX = "Error in Date" & vbCrLf & vbCrLf & "The format should be mm/dd/yyyy" & vbCrLf
            iMsgR = MsgBox(sX, MsgBoxStyle.Information, "Problem in Date format")
        End If
    End Sub
    ''' <summary>
    ''' Converts the from/to dates and the financial-year bounds into yymmdd with the flipper that
    ''' matches WinDateFormat, so they can be compared as plain strings.
    ''' </summary>
    Public Sub GetFlippedDates(ByRef sFromDate As String, ByRef sToDate As String, ByRef sFlippedFromDate As String,
    ByRef sFlippedToDate As String, ByRef sFlippedStartFinYear As String, ByRef sFlippedEndFinYear As String)

        sXDate = sFromDate
        If WinDateFormat = "DMY" Then
            FlipDateNZ(sXDate)
        Else
            FlipDateUS(sXDate)
        End If
        sFlippedFromDate = sXDate

        sXDate = sToDate
        If WinDateFormat = "DMY" Then
            FlipDateNZ(sXDate)
        Else
            FlipDateUS(sXDate)
        End If
        sFlippedToDate = sXDate

        If Not DatefromKeys Then

            ' The financial-year bounds come from the module fields StartFinancialYear and
            ' EndFinancialYear, not from parameters.
            sXDate = StartFinancialYear
            If WinDateFormat = "DMY" Then
                FlipDateNZ(sXDate)
            Else
                FlipDateUS(sXDate)
            End If
            sFlippedStartFinYear = sXDate

            sXDate = EndFinancialYear
            If WinDateFormat = "DMY" Then
                FlipDateNZ(sXDate)
            Else
                FlipDateUS(sXDate)
            End If
            sFlippedEndFinYear = sXDate

        Else

            sXDate = StartFinancialYear
            If WinDateFormat = "DMY" Then
                FlipDateNZ(sXDate)
            Else
                FlipDateUS(sXDate)
            End If
            sFlippedStartFinYear = sXDate

            sXDate = EndFinancialYear
            If WinDateFormat = "DMY" Then
                FlipDateNZ(sXDate)
            Else
                FlipDateUS(sXDate)
            End If
            sFlippedEndFinYear = sXDate
        End If

    End Sub
    ''' <summary>
    ''' Drops leading zeros: "00120" gives "120". An input that is all zeros or empty gives "".
    ''' </summary>
    Public Sub StripLeftZeros(ByRef sX, ByRef sY)
        Dim I As Short
        sY = ""
        For I = 1 To Len(sX)
            If Mid(sX, I, 1) <> "0" Then sY = Mid(sX, I) : Exit For
        Next I
    End Sub
    ''' <summary>
    ''' Keeps only letters (either case, original case kept) and spaces: "Ab-1 c" gives "Ab c".
    ''' </summary>
    Public Sub StripNonAlpha(ByRef sX As String, ByRef sRslt As String)
        Dim I As Short
        Dim sY As String
        sRslt = ""
        For I = 1 To Len(sX)
            sY = UCase(Mid(sX, I, 1))
            If (Asc(sY) < 65 Or Asc(sY) > 90) And sY <> " " Then GoTo L10
            sRslt = sRslt & Mid(sX, I, 1)
L10:
        Next I
    End Sub

    ''' <summary>
    ''' Copies printable ASCII (32 to 126) and stops at the first character outside that range, so
    ''' everything from that point on is dropped.
    ''' </summary>
    Public Sub StripUnwantedChars(ByRef sX As String)
        sX1 = ""
        For I = 1 To Len(sX)
            sChr = Mid(sX, I, 1)
            If Asc(sChr) >= 32 And Asc(sChr) <= 126 Then
                sX1 = sX1 & sChr
            Else
                Exit For
            End If
        Next I
        sX = sX1
    End Sub

    ''' <summary>
    ''' Removes every comma: "1,234,567" becomes "1234567".
    ''' </summary>
    Public Sub ZapComma(ByRef FmtStr As String)
        Do While InStr(FmtStr, ",") <> 0
            N = InStr(FmtStr, ",")
            If N = 0 Then Exit Do
            'Rem The First part of STR varrie, the second  do not
            FmtStr = Left(FmtStr, N - 1) & Mid(FmtStr, N + 1)
        Loop
    End Sub
    ''' <summary>
    ''' Removes every dollar sign from the string, wherever it occurs.
    ''' </summary>
    Public Sub ZapDollar(ByRef FmtStr As String)
        Do While InStr(FmtStr, "$") <> 0
            N = InStr(FmtStr, "$")
            If N = 0 Then Exit Do
    ' The start of the string vary, the end is fix i.e the $ sign
            FmtStr = Left(FmtStr, N - 1) & Mid(FmtStr, N + 1)
        Loop
    End Sub
    ''' <summary>
    ''' Removes every space, including interior ones.
    ''' </summary>
    Public Sub ZapSpace(ByRef FmtStr As String)
        Do While InStr(FmtStr, " ") <> 0
            N = InStr(FmtStr, " ")
            If N = 0 Then Exit Do
            FmtStr = Left(FmtStr, N - 1) & Mid(FmtStr, N + 1)
        Loop
    End Sub
    ''' <summary>
    ''' Counts occurrences of CChr; uses the module-wide K as its counter.
    ''' </summary>
    Public Sub CountChar(ByRef FmtStr As String, ByRef CChr As String, ByRef iNbr As Short)
        iNbr = 0
        For K = 1 To Len(FmtStr)
            If Mid(FmtStr, K, 1) = CChr Then iNbr = iNbr + 1
        Next
    End Sub
    ''' <summary>
    ''' Returns True (-1) when no character sorts above "9", so punctuation and spaces pass but any
    ''' letter fails. An empty string returns True.
    ''' </summary>
    Public Function CheckNoAlpha(ByRef FmtStr As String) As Short
        Dim K As Short
        CheckNoAlpha = True
        For K = 1 To Len(FmtStr)
            If Asc(Mid(FmtStr, K, 1)) > Asc("9") Then CheckNoAlpha = False
        Next K
    End Function
    ''' <summary>
    ''' Pads on the right to FmtLen; a longer string is returned unchanged. FmtStr itself is also
    ''' padded.
    ''' </summary>
    Public Function LJustSpace(ByRef FmtStr As String, ByRef FmtLen As Short) As String
        If Len(FmtStr) < FmtLen Then
            FmtStr = FmtStr & Space(FmtLen - Len(FmtStr))
        End If
        LJustSpace = FmtStr
    End Function
    ''' <summary>
    ''' Prints NbrLines blank lines and adds the same number to the caller's running line count.
    ''' </summary>
    Public Sub PrintGap(ByRef NbrLines As Short, ByRef TotLines As Short)
        For I = 1 To NbrLines
            Printer.Print(Space(2))
            TotLines = TotLines + 1
        Next I
    End Sub
    ''' <summary>
    ''' Linear search for the tax code. If nothing matches, the rate is 0 and TrnTaxCode is cleared,
    ''' so callers can treat an unknown code as untaxed.
    ''' </summary>
    Public Sub GetTaxRate(ByRef sCrtTaxCode As String, ByRef XTaxRate As Double, ByRef TrnTaxCode As String)

        J = 0
        For I = 1 To MaxLinkedTaxSub
            If LinkedGSTCode(I) = sCrtTaxCode Then J = I : Exit For
        Next I

        If J > 0 Then
            XTaxRate = LinkedGSTRate(I)
            TrnTaxCode = sCrtTaxCode
        Else
            XTaxRate = 0
            TrnTaxCode = ""                                    '-10/11/2008
        End If

    End Sub
    ''' <summary>
    ''' Returns the text after the first "=": "Path=C:\x" gives "C:\x". With no "=", InStr gives 0
    ''' and the whole string is returned.
    ''' </summary>
    Public Function GetValue(ByRef sX) As String
        N = InStr(sX, "=")
        GetValue = Mid(sX, N + 1)
    End Function
    ''' <summary>
    ''' Adds two spaces for each missing character, so "ab" with FmtLen 4 gets four spaces in front
    ''' (result length 6), not a true right alignment.
    ''' </summary>
    Public Function RJustSpace(ByRef FmtStr, ByRef FmtLen)
        Dim I As Short
        Dim K As String
        K = ""
        If Len(FmtStr) < FmtLen Then
            For I = 1 To FmtLen - Len(FmtStr)
                K = K & "  "  ' only move each time by 2 spaces, use "   " "= 3 to center it
            Next I
        End If
        RJustSpace = K + FmtStr
    End Function
    Public Function RJustZero(ByRef Nbr As String, ByRef FmtLen As Short) As String
        'Rem This Function is used when we need to convert a true number
        'Rem to the corresponding string without the decimal point ie:
        'Rem  Amt% = 123678&  ->  Amt = "123,678" ->"$ 123,768.00" ->
        'Rem  Amt = "12368" with FmtLen=5 or Amt="0012368" with FmtLen=7
        Dim sZero As String
        sZero = ""
        N = 0
        ' Walks backwards from the last character and collects at most FmtLen characters, so a
        ' longer input keeps only its rightmost digits: "1234567" with FmtLen 5 gives "34567".
        K = Len(Nbr) + 1
L10:
        K = K - 1
        If K = 0 Then GoTo L20
        sZero = Mid(Nbr, K, 1) & sZero
        N = N + 1
        If N = FmtLen Then GoTo L20
        GoTo L10
L20:
        ' A shorter result is left-padded with zeros to exactly FmtLen.
        If Len(sZero) < FmtLen Then sZero = New String("0"c, FmtLen - Len(sZero)) & sZero
        RJustZero = sZero
    End Function

    ''' <summary>
    ''' Cuts or space-pads FmtStr to exactly iNbr characters and also writes that back into FmtStr.
    ''' </summary>
    Public Function RightSpace(ByRef FmtStr As String, ByRef iNbr As Short) As String
        FmtStr = Left(FmtStr, iNbr)
        If Len(FmtStr) < iNbr Then
            FmtStr = FmtStr & Space(iNbr - Len(FmtStr))
        End If
        RightSpace = FmtStr
    End Function
    ''' <summary>
    ''' Rounds half away from zero to N places and writes the result back into X: -2.345 with N = 2
    ''' gives Abs(-234.5) + 0.5 = 235, then -2.35.
    ''' </summary>
    Public Function Roundit(ByRef X As Decimal, ByRef N As Integer) As Decimal
        X = Math.Sign(X) * Int(Math.Abs(X * CDec(10 ^ N)) + 0.5D) / CDec(10 ^ N)
    End Function
    ''' <summary>
    ''' Repeatedly removes sX from the end of FmtStr: "12.500" with "0" leaves "12.5" in FmtStr. The
    ''' function's own value is always "".
    ''' </summary>
    Public Function RTrimChar(ByRef FmtStr As String, ByRef sX As String) As String
        RTrimChar = ""
Pt1:
        If Right(FmtStr, 1) = sX Then
            FmtStr = Left(FmtStr, Len(FmtStr) - 1)
            GoTo Pt1
        End If
    End Function
    ''' <summary>
    ''' Cuts FmtStr at the first tab; with no tab, FmtStr becomes "". The function value itself is
    ''' always "".
    ''' </summary>
    Public Function LeftofTab(ByRef FmtStr As String) As String
        LeftofTab = ""
        N = InStr(FmtStr, vbTab)
        If N > 0 Then
            FmtStr = Left(FmtStr, N - 1)
        Else
            FmtStr = ""
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Replaces each sOldChar in place. The Mid statement writes one character, so only the first
    ''' character of sNewChar is used.
    ''' </summary>
    Public Function ReplaceChar(ByRef FmtStr As String, ByRef sOldChar As String, ByRef sNewChar As String) As String
        Dim K As Short
        For K = 1 To Len(FmtStr)
            If Mid(FmtStr, K, 1) = sOldChar Then
                If sNewChar = "" Then
                    Mid(FmtStr, K, 1) = " "
                Else
                    Mid(FmtStr, K, 1) = sNewChar
                End If
            End If
        Next K
        ' An empty sNewChar turns matches into spaces and then trims the end: "a,b," with ","
        ' gives "a b".
        If sNewChar = "" Then FmtStr = RTrim(FmtStr)
        ReplaceChar = FmtStr
    End Function

    ''' <summary>
    ''' Same half-away-from-zero rounding as Roundit, done in place on Z.
    ''' </summary>
    Public Sub Roundup(ByRef Z As Decimal, ByRef N As Short)
        ' If the arithmetic raises an error (such as overflow), the assignment is skipped and Z
        ' keeps its original value.
        On Error GoTo L0
        Z = Math.Sign(Z) * Int(Math.Abs(Z * CDec(10 ^ N)) + 0.5D) / CDec(10 ^ N)
        Exit Sub
L0:
        Resume Next
    End Sub

    ''' <summary>
    ''' Strips "$" and "," so "$1,234.50" becomes "1234.50", ready for numeric conversion.
    ''' </summary>
    Public Function MakeNumeric(ByRef FmtStr As String) As String
        Dim K As String
        K = ""
        'Rem Remove the $ sign and the commas
        For I = 1 To Len(FmtStr)
            If Mid(FmtStr, I, 1) <> "$" And Mid(FmtStr, I, 1) <> "," Then K = K & Mid(FmtStr, I, 1)
        Next I
        MakeNumeric = K
    End Function
    ''' <summary>
    ''' Returns -1 when every character is a digit; an empty string also gives -1.
    ''' </summary>
    Public Function AllNumbers(ByRef sX As String) As Short
        AllNumbers = -1
        For I = 1 To Len(sX)
            If InStr("0123456789", Mid(sX, I, 1)) = 0 Then
                AllNumbers = 0
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Accepts digits and the characters ()-.,$ so "(1,200)" and "$5.00" pass. An empty string is
    ''' False.
    ''' </summary>
    Public Function IsNumeric_Renamed(ByRef FmtStr As String) As Short
        If FmtStr <> "" Then
            IsNumeric_Renamed = True
        Else
            IsNumeric_Renamed = False
        End If
        For I = 1 To Len(FmtStr)
            If InStr("0123456789()-.,$", Mid(FmtStr, I, 1)) = 0 Then
                IsNumeric_Renamed = False
                Exit For
            End If
        Next I

    End Function
    Public Function FixPath(ByRef FmtStr As String) As String
        If FmtStr = "" Then
            FixPath = FmtStr
        Else
            ' The result always ends in exactly one path separator (a backslash on Windows), so
            ' "C:\Data\\" gives "C:\Data\". An empty path stays empty.
            Do While Right(FmtStr, 1) = IO.Path.DirectorySeparatorChar
                FmtStr = Left(FmtStr, Len(FmtStr) - 1)
            Loop
            FixPath = FmtStr + IO.Path.DirectorySeparatorChar
        End If
    End Function

    ''' <summary>
    ''' Closes and releases the database connection only when the flag says it is open, then writes
    ''' the system file whether or not a connection was open.
    ''' </summary>
    Public Sub Closedown()

        If ODBCConnected Then
            gdbMYOBConnection.Close()
            gdbMYOBConnection = Nothing
            ODBCConnected = False
        End If

        WriteSystemFile()

    End Sub
    ''' <summary>
    ''' Builds year, month and a day taken from MthDays for that month. In DMY mode "15/06/2024"
    ''' gives "2024" &amp; "06" &amp; MthDays(6).
    ''' </summary>
    Public Sub ResetENDDates(ByRef sEndFY As String, ByRef sEndYMD As String)
        Dim sDD As String
        If WinDateFormat = "DMY" Then
            iMth = Val(Mid(sEndFY, 4, 2))
            sDD = MthDays(iMth)
            sEndYMD = Mid(sEndFY, 7) & Mid(sEndFY, 4, 2) & sDD
        Else
            iMth = Val(Mid(sEndFY, 1, 2))
            sDD = MthDays(iMth)
            sEndYMD = Mid(sEndFY, 7) & Mid(sEndFY, 1, 2) & sDD
        End If

    End Sub
    ''' <summary>
    ''' Inputs are expected to start with a four-digit year, which is decremented: "20240701"
    ''' becomes "20230701".
    ''' </summary>
    Public Sub SetLastYearDates(ByRef sODBCFromDate As String, ByRef sODBCToDate As String)

        sX = Left(sODBCFromDate, 4)
        N = Val(sX)
        N = N - 1
        sODBCFromDate = N & Mid(sODBCFromDate, 5)

        sX = Left(sODBCToDate, 4)
        N = Val(sX)
        N = N - 1
        sODBCToDate = N & Mid(sODBCToDate, 5)

    End Sub

    Public Sub CheckTheDate(ByRef sInDate As String, ByRef sOutDate As String)

        Dim sMth As String
        Dim sDay As String
        Dim sYear As String
        Dim J As Short
        Dim I As Short
        Dim iCtr As Short

        sOutDate = ""
        sX = sInDate
        iCtr = 0

        If sInDate = "" Then
            sOutDate = ""
        Else
            ' Dots become slashes, and the date is rejected unless it has exactly two separators.
            For I = 1 To Len(sX)
                If Mid(sX, I, 1) = "." Then Mid(sX, I, 1) = "/"
                If Mid(sX, I, 1) = "/" Then iCtr = iCtr + 1
            Next I
            If iCtr <> 2 Then GoTo L1
            If WinDateFormat = "DMY" Then
                J = InStr(sX, "/")
                sDay = Left(sX, J - 1)
                sX = Mid(sX, J + 1)
                ' Pads day and month to two digits and a one-digit year to two, so "1.2.24" in DMY
                ' mode gives "01/02/24". The year is not widened to four digits.
                If Len(sDay) = 1 Then sDay = "0" + sDay
                J = InStr(sX, "/")
                sMth = Left(sX, J - 1)
                sX = Mid(sX, J + 1)
                If Len(sMth) = 1 Then sMth = "0" & sMth
                sYear = sX
                If Len(sYear) = 1 Then sYear = "0" & sYear
                sOutDate = sDay + "/" + sMth + "/" & sYear
            Else
                J = InStr(sX, "/")
                sMth = Left(sX, J - 1)
                sX = Mid(sX, J + 1)
                If Len(sMth) = 1 Then sMth = "0" & sMth
                J = InStr(sX, "/")
                sDay = Left(sX, J - 1)
                sX = Mid(sX, J + 1)
                If Len(sDay) = 1 Then sDay = "0" + sDay
                sYear = sX
                If Len(sYear) = 1 Then sYear = "0" & sYear
                sOutDate = sMth + "/" + sDay + "/" & sYear
            End If
        End If
L1:
        ' An empty result, including one from empty input, shows the invalid-date message.
        If sOutDate = "" Then iRslt = MsgBox("The date is not valid", MsgBoxStyle.Critical, "Bad Date")
    End Sub

    ''' <summary>
    ''' Derives the financial year from FirstMonth and CurrentYear. With FirstMonth 7 and
    ''' CurrentYear 2024 the start is "20230701" and the end is "202406" followed by MthDays(6).
    ''' </summary>
    Public Sub SetDatesForCurrentFile(ByRef sStartMYOBYearYMD As String, ByRef sEndMYOBYearYMD As String)

        sMM = FirstMonth
        If Len(sMM) = 1 Then sMM = "0" & sMM
        Dim iYear As Short
        ' A year that starts in January falls entirely within CurrentYear, so the start year is
        ' not moved back.
        If FirstMonth = 1 Then
            iYear = CurrentYear
        Else
            iYear = CurrentYear - 1
        End If
        sStartMYOBYearYMD = iYear & sMM & "01"
        M = FirstMonth - 1
        ' The month before January wraps to December.
        If M = 0 Then
            M = 12
        End If
        sMM = M
        If Len(sMM) = 1 Then sMM = "0" & sMM
        DDV = MthDays(M)
        ' DDV is assigned directly without zero padding, so the day part comes straight from
        ' MthDays.
        sDD = DDV
        sEndMYOBYearYMD = CurrentYear & sMM & sDD

    End Sub

End Module
