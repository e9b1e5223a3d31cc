Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Services.GeneralLedger

Partial Module ReportJBPLM

    Dim AryCrtPd() As Decimal
    Dim AryAct12Mths(,) As Decimal
    Dim AryLastYear(,) As Decimal

    Dim WeekEnd() As String

    Dim HeadingLine As Short, JnlRecsRead As Short
    Dim IsLastYear As Boolean, TotalLine As Short, TranMonth As Short
    Dim UpdateArray As Boolean

    Dim sCurrentFile As String
    Dim sThisYearFrom As String

    Public Sub GetOldFileName(ByRef sX As String, ByRef Okay As Boolean)
        '                    00000000001111111111222222222233333333334
        '                    01234567890123456789012345678901234567890
        N = InStr(sX, ".MYO")                               'P+L+M 2011.myo
        If N > 0 Then
            sTxt = Mid(sX, N - 4, 4)
            TotV = Val(sTxt)
            If TotV >= 2000 And TotV <= 2050 Then

                TotV -= 1
                sTxt = TotV
                sX = Left(sX, N - 5) & sTxt & Mid(sX, N)
                Okay = True
            Else
                sX = ""
                Okay = False
            End If

        Else
            Okay = False
        End If

    End Sub

    Private Sub AddNewCombinedJob(ByRef sCrtJobCode As String, ByRef sCrtJobName As String)
        TotJobSub += 1
        ' Every Job array is grown by the same 100 slots, so they stay the same length and one
        ' subscript reads one job across all of them.
        If TotJobSub > MaxJobSub Then
            MaxJobSub += 100                                    ' allow 100 more for now
            ReDim Preserve JobUID(0 To MaxJobSub)
            ReDim Preserve JobCode(0 To MaxJobSub)
            ReDim Preserve JobName(0 To MaxJobSub)
            ReDim Preserve JobDescr(0 To MaxJobSub)
            ReDim Preserve JobHeader(0 To MaxJobSub)
            ReDim Preserve JobLevel(0 To MaxJobSub)
            ReDim Preserve JobStart(0 To MaxJobSub)
            ReDim Preserve JobFinish(0 To MaxJobSub)
            ReDim Preserve JobManager(0 To MaxJobSub)
            ReDim Preserve JobParentUID(0 To MaxJobSub)
            ReDim Preserve JobParentCode(0 To MaxJobSub)
            ReDim Preserve JobOpBal(0 To MaxJobSub)
            ReDim Preserve JobIsInactive(0 To MaxJobSub)
            ReDim Preserve JobFlag(0 To MaxJobSub)
            ReDim Preserve JobIsActive(0 To MaxJobSub)
        End If
        JobCode(TotJobSub) = sCrtJobCode
        JobName(TotJobSub) = sCrtJobName
        JobDescr(TotJobSub) = ""
        JobHeader(TotJobSub) = ""
        JobLevel(TotJobSub) = 0
        JobParentUID(TotJobSub) = 0
        JobParentCode(TotJobSub) = ""
        JobIsActive(TotJobSub) = -1                             '-1=True
    End Sub

    ''' <summary>
    ''' Finds the working row of (JobSub, AcSub), or adds it at the end with HeadingLine and
    ''' TotalLine. Every working array grows by the same 100 rows, so one ArySub reads a row across
    ''' all of them.
    ''' </summary>
    Private Sub JBPLM_FindArraySub(ByRef ArySub As Integer)
        ArySub = 0
        For I = 1 To TotArySub
            If AryJobSub(I) = JobSub And AryAcSub(I) = AcSub Then ArySub = I : Exit For
        Next
        If ArySub = 0 Then
            TotArySub += 1
            If TotArySub > MaxArySub Then
                MaxArySub += 100
                ReDim Preserve AryAcSub(MaxArySub)
                ReDim Preserve AryJobSub(MaxArySub)
                ReDim Preserve AryCrtPd(MaxArySub)
                ReDim Preserve AryAct12Mths(12, MaxArySub)
                ReDim Preserve AryHdgLine(MaxArySub)
                ReDim Preserve AryTotLine(MaxArySub)
                ReDim Preserve AryLastYear(12, MaxArySub)
            End If
            ArySub = TotArySub
            AryJobSub(ArySub) = JobSub
            AryAcSub(ArySub) = AcSub
            AryHdgLine(ArySub) = HeadingLine
            AryTotLine(ArySub) = TotalLine
        End If
    End Sub

    Private Sub UpdateJobValues()
        If sCrtJobCode = "" Or JobSub < 1 Then Exit Sub
        If JobSub > 0 Then
            ' BinarySearch needs AcCode sorted. A result above zero means found, and any other
            ' account is skipped.
            AcSub = BinarySearch(AcCode, sCrtAcCode, TotAcSub)
            If AcSub > 0 Then sCrtAcCode = AcCode(AcSub) Else Exit Sub
            HeadingLine = 0
            TotalLine = 0
            sX = Left(sCrtAcCode, 1)
            AccountTypeNbr = 0
            ' Only accounts whose code starts with 4, 5, 6, 8 or 9 are counted. Every other first
            ' digit leaves AccountTypeNbr at 0 and the line is ignored.
            Select Case sX
                Case "4" : AccountTypeNbr = 1
                Case "5" : AccountTypeNbr = 2
                Case "6" : AccountTypeNbr = 3
                Case "8" : AccountTypeNbr = 4
                Case "9" : AccountTypeNbr = 5
            End Select
            If AccountTypeNbr > 0 Then
                Call JBPLM_FindArraySub(ArySub)                 'find the right position in the array ,new or old row
                If ArySub > 0 Then
                    If WinDateFormat = "DMY" Then
                        TranMonth = Val(Mid(sXDate, 4, 2))      '03 in DD/MM/YYYY
                    Else
                        TranMonth = Val(Mid(sXDate, 1, 2))      '03 in MM/DD/YYYY
                    End If
                    If (RptNo = "JBPLM" Or RptNo = "CTPLM") And ColumnsWeekly Then
                        TranMonth = 0                           'number of the month tobe found
                        ' Builds YYYYMMDD from day, month and year positions, so a plain string
                        ' compare orders dates correctly.
                        sX = Right(sXDate, 4) & Mid(sXDate, 4, 2) & Left(sXDate, 2) 'YYYY MM DD
                        If WinDateFormat <> "DMY" Then sX = Right(sXDate, 4) & Left(sXDate, 2) & Mid(sXDate, 4, 2) 'from MM/DD/YYYY
                        ' WeekEnd must hold 13 ascending YYYYMMDD dates (0 to 12). A date equal to
                        ' a week end goes into the earlier week because the loop stops at the
                        ' first match.
                        For I = 1 To 12
                            If sX >= WeekEnd(I - 1) And sX <= WeekEnd(I) Then
                                TranMonth = I               'found exact week
                                Exit For
                            End If
                        Next
                    End If
                    ' Exactly one of CreditV and DebitV is non-zero, and the branches below use
                    ' the same account types. The net effect is that the cell always grows by
                    ' AmtV, and AmtV already carries its sign from the caller.
                    If AccountTypeNbr = 1 Or AccountTypeNbr = 4 Then 'income (1) or other income (4)
                        CreditV = AmtV
                        DebitV = 0
                    Else
                        DebitV = AmtV
                        CreditV = 0
                    End If

                    Okay = True                       'assume for now ok
                    IsLastYear = False                      'assume not last year

                    sX = Mid(sXDate, 7) & Mid(sXDate, 4, 2) & Left(sXDate, 2)   'YYYY MM DD
                    If WinDateFormat <> "DMY" Then sX = Mid(sXDate, 7) & Left(sXDate, 2) & Mid(sXDate, 4, 2) 'from MM/DD/YYYY
                    ' Dates before the start of this year are counted only if they fall inside
                    ' last year's window. Anything older is dropped. Dates on or after
                    ' sThisYearFrom are always treated as this year.
                    If PrintLastYear Then
                        'First we need to know if D < $sThisYearFrom.
                        If sX < sThisYearFrom Then
                            If sX >= sLastYearFrom And sX <= sLastYearTo Then IsLastYear = True Else Okay = False
                        End If
                    End If
                    ' In weekly columns a this-year date outside every week is dropped. A
                    ' last-year date is still added, in column TranMonth, even when no week
                    ' matched.
                    If (RptNo = "JBPLM" Or RptNo = "CTPLM") And ColumnsWeekly And Not IsLastYear Then
                        If TranMonth = 0 Then Okay = False
                    End If

                    If Okay Then
                        If IsLastYear Then
                            If AccountTypeNbr = 1 Or AccountTypeNbr = 4 Then 'income (1) or other income (4)
                                AryLastYear(TranMonth, ArySub) += CreditV
                            Else
                                AryLastYear(TranMonth, ArySub) -= CreditV
                            End If
                            If AccountTypeNbr = 2 Or AccountTypeNbr = 3 Or AccountTypeNbr = 5 Then 'expense (2) or COG's (3) or other expense(5)
                                AryLastYear(TranMonth, ArySub) += DebitV
                            Else
                                AryLastYear(TranMonth, ArySub) -= DebitV
                            End If
                        End If
                        UpdateArray = False
                        sX = Mid(sXDate, 7) & Mid(sXDate, 4, 2) & Left(sXDate, 2)   'YYYY MM DD
                        If WinDateFormat <> "DMY" Then sX = Mid(sXDate, 7) & Left(sXDate, 2) & Mid(sXDate, 4, 2) 'from MM/DD/YYYY

                        If RptNo = "JBPLM" Or RptNo = "CTPLM" Then UpdateArray = True
                        ' The period column only takes dates from sFromYMD to sToYMD. The monthly
                        ' or weekly columns below still take every accepted this-year date.
                        If RptNo = "JBPLS" Or RptNo = "CTPLS" Then
                            If sX >= sFromYMD And sX <= sToYMD Then
                                If AccountTypeNbr = 1 Or AccountTypeNbr = 4 Then 'income (1) or other income (4)
                                    AryCrtPd(ArySub) += CreditV
                                Else
                                    AryCrtPd(ArySub) -= CreditV
                                End If
                                If AccountTypeNbr = 2 Or AccountTypeNbr = 3 Or AccountTypeNbr = 5 Then 'expense (2) or COG's (3) or other expense(5)
                                    AryCrtPd(ArySub) += DebitV
                                Else
                                    AryCrtPd(ArySub) -= DebitV
                                End If
                            End If
                            UpdateArray = True
                        End If

                        ' For any other RptNo UpdateArray stays False, so nothing is added to this
                        ' year's arrays.
                        If UpdateArray And Not IsLastYear Then
                            If AccountTypeNbr = 1 Or AccountTypeNbr = 4 Then 'income (1) or other income (4)
                                AryAct12Mths(TranMonth, ArySub) += CreditV
                            Else
                                AryAct12Mths(TranMonth, ArySub) -= CreditV
                            End If
                            If AccountTypeNbr = 2 Or AccountTypeNbr = 3 Or AccountTypeNbr = 5 Then 'expense (2) or COG's (3) or other expense(5)
                                AryAct12Mths(TranMonth, ArySub) += DebitV
                            Else
                                AryAct12Mths(TranMonth, ArySub) -= DebitV
                            End If
                        End If

                    End If
                End If
            End If
        End If
    End Sub


    Public Sub Read_PLM_JournalTransactions()

        JnlRecsRead = 0
        RecCount = 0

        ReadingDBase.Msg.Text = "Requesting Job transactions ..."
        ReadingDBase.Show()

        sCurrentFile = DataSource.ODBCDataFile

        'read each Journal Transaction record. Selection is made in "GetRecordSet"
        'when Opening AcctRight
        'read field JobUID in Line Items:  If JobUID is not "" then add the value in Amount
        'to the array of Jobs in ReportBudget.  Here each array is combined Income - Expense
        'Field "AcctUID" in "Line items" identifies the account

        Dim PageTransactions As PagedCollection(Of JournalTransaction)
        Dim Service As New JournalTransactionService(APIConfig, Nothing, APITokens)
        Dim SourceData As New Collection

        Dim nextrecord As JournalTransaction = New JournalTransaction

        ' Number of records to read each time
        PageTopV = 100
        ' Starts at -100 so the first pass, after adding 100, asks for skip 0.
        PageSkipV = -100
        Do
            ' Try is only to test for time out error
            Try
                '** Important note: only this one is P+L+M specific
                PageSkipV += 100
                ' "lt" the day after the end date keeps every transaction on the end date itself.
                sX = "?$filter=DateOccurred ge datetime'" & sODBCStartDate &
                    "' and DateOccurred lt datetime'" & sAPIToDatePlusOne &
                    "'&$top=" & PageTopV & "&$skip=" & PageSkipV
                PageTransactions = Service.GetRange(APIDataFile, sX, APICredentials)
                ' Paging stops at the first empty page.
                If PageTransactions.Items.Count = 0 Then Exit Do
                For Each nextrecord In PageTransactions.Items
                    SourceData.Add(nextrecord)
                Next
            Catch ex As Exception
                sX = "Error while reading Job Transactions: " & vbNewLine
                sX += InterpretMYOBException(ex)
                If TimeOutError Then
                    sX += "  Do you wish to continue? "
                    iMsgR = MsgBox(sX, vbYesNo, "An Error has occured")
                    If iMsgR = vbNo Then EscapeKeyPressed = True
                Else
                    MessageBox.Show(sX, "An Error has occured ")
                    EscapeKeyPressed = True
                End If
                If EscapeKeyPressed Then
                    ReadingDBase.Close()
                    Okay = False
                    Exit Sub
                End If
                ' After a time-out the user chose to continue, so reading starts again from the
                ' first page. SourceData is cleared so the pages already read are not added twice.
                PageTopV = 100
                PageSkipV = -100
                TimeOutError = 0
                SourceData.Clear()
            End Try       'add records to SourceData

        Loop

        'Process each of the records from SourceData one at a time

        For Each nextrecord In SourceData
            ' RecCount is 0 only on the first record. If SourceData is empty, the progress form is
            ' never shown.
            If RecCount = 0 Then ' as soon as we have data in SourceData , close "Reading ......"
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = SourceData.Count
                Progress.Text = "Reading transaction details ..."
                Progress.Show()
                ProgressShowing = True
            End If

            ' The slicing that follows expects a 10-character date with the day at 1-2, the month
            ' at 4-5 and the year at 7-10.
            sXDate = Left(nextrecord.DateOccurred, 10)
            sJournalType = nextrecord.JournalType.ToString   '43 = General journal , 44 = Remittance, 48 = Transfer
            sTransType = nextrecord.SourceTransaction.TransactionType

            For LineNbr = 0 To nextrecord.Lines.Count - 1
                Try
                    sCrtJobCode = nextrecord.Lines.ElementAtOrDefault(LineNbr).Job.Number
                    ' A job number of a single apostrophe is treated as no job.
                    If sCrtJobCode = "'" Then sCrtJobCode = ""
                    If sCrtJobCode <> "" Then
                        JobSub = 0
                        For I = 1 To TotJobSub
                            If sCrtJobCode = JobCode(I) Then
                                JobSub = I
                                Exit For
                            End If
                        Next
                        ' A job not yet in the list is fetched by its UID. The code then takes the
                        ' last entry as that job, so GetJobDetails must append it.
                        If JobSub = 0 Then
                            XCrtGuid = nextrecord.Lines.ElementAtOrDefault(LineNbr).Job.UID
                            GetJobDetails()
                            JobSub = TotJobSub
                        End If
                        If JobSub < 1 Then Continue For 'make sure we have the subscript, and if not found - abort

                        ' *We have the Job Code and the Job Sub, so process
                    Else
                        Continue For ' skip this line and continue to next
                    End If
                Catch ex As Exception
                    ' A line whose Job cannot be read is skipped by the test below.
                    JobSub = 0

                End Try
                If JobSub < 1 Or nextrecord.Lines.ElementAtOrDefault(LineNbr).Amount = 0 Then Continue For
                'Get the Account Code related to this line item and do default processing
                Try
                    sCrtAcCode = nextrecord.Lines.ElementAtOrDefault(LineNbr).Account.DisplayID
                    AcSub = BinarySearch(AcCode, sCrtAcCode, TotAcSub)
                Catch ex As Exception
                    Continue For
                End Try
                sCrtLD = Left(sCrtAcCode, 1)
                AmtV = nextrecord.Lines.ElementAtOrDefault(LineNbr).Amount
                IsCreditValue = False
                If nextrecord.Lines.ElementAtOrDefault(LineNbr).IsCredit Then IsCreditValue = True
                'The API, with the parameter "Negative change Sign", returns the amounts in the "IsCredit" field (CR), there
                'no need to change the sign. But now, if this field = true, then the account amount has to be a "credit" by SIGN.
                If IsCreditValue Then
                    ' After this step an amount is positive when it adds to the account's usual
                    ' balance. A credit keeps its sign on 2, 3, 4 and 8 accounts, and a debit
                    ' keeps its sign on 1, 5, 6 and 9 accounts. For example, a 100 debit to a 4
                    ' account becomes -100 and lowers income.
                    If sCrtLD = "1" Or sCrtLD = "5" Or sCrtLD = "6" Or sCrtLD = "9" Then AmtV = -AmtV
                Else
                    If sCrtLD = "2" Or sCrtLD = "3" Or sCrtLD = "4" Or sCrtLD = "8" Then AmtV = -AmtV
                End If

                If AmtV <> 0 Then
                    'Transform the format to YYYY-MM-DD
                    sXThisDate = Mid(sXDate, 7, 4) & "-" & Mid(sXDate, 4, 2) & "-" & Left(sXDate, 2) 'YYYY MM DD
                    Call UpdateJobValues()
                End If
            Next LineNbr
            RecCount += 1
            Progress.PBar.Value = RecCount
            ' Lets the progress bar repaint during a long loop.
            Application.DoEvents()
        Next
        ' With no records read, the "Reading ......" window was never closed above.
        If RecCount = 0 Then ReadingDBase.Close()

        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

    End Sub

End Module
