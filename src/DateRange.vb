''' <summary>
''' Dialog for a date range typed from the keyboard (used when DatefromKeys is set). Results go to
''' FromDateX, ToDateX (in the Windows date format), StartFinancialYear and EndFinancialYear, and
''' are only meaningful when ExitOkay is True. The range last accepted is kept in LastFromDate
''' and LastToDate, which the settings file carries.
''' </summary>
Public Class DateRange

    Public FromDateX As String
    Public ToDateX As String

    Private Sub DateRange_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If WinDateFormat = "DMY" Then
            LblFormat.Text = "Type the dates as dd/mm/yyyy"
        Else
            LblFormat.Text = "Type the dates as mm/dd/yyyy"
        End If
        TxtFrom.Text = LastFromDate
        TxtTo.Text = LastToDate
        ' A report that needs only the end date (a balance at a date) hides the start date; the
        ' start of that date's financial year is then handed back as FromDateX.
        If OnlyToNeeded <> 0 Then
            LblFrom.Hide()
            TxtFrom.Hide()
        Else
            LblFrom.Show()
            TxtFrom.Show()
        End If
        ' Closing any way other than a valid OK leaves ExitOkay False.
        ExitOkay = False
    End Sub

    ''' <summary>
    ''' Checks a typed date and hands it back as dd/mm/yyyy or mm/dd/yyyy (a two digit year is
    ''' taken as 20yy), or "" when it is not a date.
    ''' </summary>
    Private Function TypedDate(ByVal sTyped As String) As String
        Dim S1 As String = ""
        CheckTheDate(Trim(sTyped), S1)
        If S1 = "" Then Return ""
        If Len(S1) = 8 Then S1 = Mid(S1, 1, 6) & "20" & Mid(S1, 7, 2)
        If Len(S1) <> 10 Or Not CheckDate(S1) Then
            iRslt = MsgBox("The date is not valid", MsgBoxStyle.Critical, "Bad Date")
            Return ""
        End If
        Return S1
    End Function

    Private Sub CmdOkay_Click(sender As Object, e As EventArgs) Handles CmdOkay.Click
        Dim sFrom, sTo, sFlipFrom, sFlipTo, S3 As String
        Dim LastMth, kMth, kYear, iYear As Short

        ExitOkay = False
        sFrom = ""
        If OnlyToNeeded = 0 Then
            sFrom = TypedDate(TxtFrom.Text)
            If sFrom = "" Then
                TxtFrom.Focus()
                Exit Sub
            End If
        End If
        sTo = TypedDate(TxtTo.Text)
        If sTo = "" Then
            TxtTo.Focus()
            Exit Sub
        End If

        If OnlyToNeeded = 0 Then
            ' The two dates may be typed either way round; the earlier one becomes the start.
            sFlipFrom = sFrom
            sFlipTo = sTo
            If WinDateFormat = "DMY" Then
                FlipDateNZ(sFlipFrom)
                FlipDateNZ(sFlipTo)
            Else
                FlipDateUS(sFlipFrom)
                FlipDateUS(sFlipTo)
            End If
            If sFlipFrom > sFlipTo Then
                sFlipFrom = sFrom
                sFrom = sTo
                sTo = sFlipFrom
            End If
        End If

        If WinDateFormat = "DMY" Then
            kMth = Val(Mid(sTo, 4, 2))
        Else
            kMth = Val(Mid(sTo, 1, 2))
        End If
        kYear = Val(Mid(sTo, 7, 4))

        ' The financial year is the one the end date falls in. LastMth is the month before
        ' FirstMonth: with FirstMonth 4 the year ending March 2024 runs 01/04/2023 to 31/03/2024,
        ' and 15/05/2024 falls in the year ending March 2025.
        If FirstMonth > 1 Then
            LastMth = FirstMonth - 1
        Else
            LastMth = 12
        End If
        If kMth <= LastMth Then
            iYear = kYear
        Else
            iYear = kYear + 1
        End If
        ' February's length follows the year the financial year ends in.
        If (iYear Mod 4) = 0 Then
            MthDays(2) = 29
        Else
            MthDays(2) = 28
        End If
        N = iYear
        If FirstMonth > 1 Then N = N - 1
        S3 = CStr(FirstMonth)
        If Len(S3) = 1 Then S3 = "0" & S3
        If WinDateFormat = "DMY" Then
            StartFinancialYear = "01/" & S3 & "/" & N
        Else
            StartFinancialYear = S3 & "/01/" & N
        End If
        S3 = CStr(LastMth)
        If Len(S3) = 1 Then S3 = "0" & S3
        If WinDateFormat = "DMY" Then
            EndFinancialYear = MthDays(LastMth) & "/" & S3 & "/" & iYear
        Else
            EndFinancialYear = S3 & "/" & MthDays(LastMth) & "/" & iYear
        End If

        If OnlyToNeeded <> 0 Then
            FromDateX = StartFinancialYear
        Else
            FromDateX = sFrom
            LastFromDate = sFrom
        End If
        ToDateX = sTo
        LastToDate = sTo

        ExitOkay = True
        ' The dates were typed; the other two are cleared as DateRangeMth clears them.
        DateTypedIn = 1
        OnlyFromNeeded = 0
        OnlyToNeeded = 0
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ExitOkay = False
        OnlyToNeeded = 0
        Me.Close()
    End Sub
End Class
