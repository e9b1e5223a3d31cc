' Reads loading percentages from MYOB AccountRight general-ledger account descriptions and draws
' bottom borders under rows of an Excel report. GetLoadings steps the shared index AcSub from 1 to
' TotAcSub, queries accounts by DisplayID and passes each description to GetLoadingPercent.
' GetLoadingPercent stores any percentage it finds at AcLoading(AcSub), so it depends on AcSub
' having been set by GetLoadings. Each border routine picks the rightmost column from the print
' options, then underlines the previously written row.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Filter

Partial Module ReportJBPLM

    Dim AcLoading() As Double
    ''' <summary>
    ''' Column identifiers for the actual, percent, year-to-date, last-year and total columns, used
    ''' by the border routines to bound the underline.
    ''' </summary>
    Dim ActPdCol As String, ActPdPcntCol As String
    Dim ActYtdCol As String
    Dim ActYtdPcntCol As String
    Dim LastYearCol As String
    Dim LastYearPCCol As String
    Dim TotalCol As String
    Dim TotalPCCol As String

    ''--------------------------------------------------------------------''
    ''Get the Loading percentages for the Expenses from the Account names''
    ''--------------------------------------------------------------------''
    Public Sub GetLoadings(ByRef AcCode() As String, ByRef AcLoading() As Double)

        Dim iMax As Int16

        ' Indexing starts at 1, so element 0 of AcCode is never read.
        iMax = TotAcSub
        AcSub = 1

        Do While AcSub <= iMax
            sCrtAcCode = AcCode(AcSub)

            Dim AccountsCollection As Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.Account)
            Dim NewService As New MYOB.AccountRight.SDK.Services.GeneralLedger.AccountService(APIConfig, Nothing, APITokens)
            Dim MyCol As New Collection
            Dim AcItem As New MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.Account

            Try

                ' Doubling single quotes escapes the code inside the OData string literal, so A'B
                ' is sent as 'A''B'.
                sX = "?$filter=DisplayID eq '" & Replace(sCrtAcCode, "'", "''") & "'"
                AccountsCollection = NewService.GetRange(APIDataFile, sX, APICredentials)

            Catch ex As Exception

                ' Any API error stops the whole loop and sets Okay to False, leaving the remaining
                ' codes unprocessed.
                sX = "No Accounts found"
                iMsgR = MsgBox(sX)
                Okay = False
                Exit Do

            End Try

            ' A code may match several accounts; each description is parsed, and a later match
            ' overwrites an earlier result.
            For Each AcItem In AccountsCollection.Items

                sX = AcItem.Description
                GetLoadingPercent(sX, AcLoading)

            Next

            AcSub += 1

        Loop

    End Sub
    Private Sub GetLoadingPercent(ByRef sX As String, ByRef AcLoading() As Double)

        Dim iPos As Int16, bNum As Boolean

        iPos = InStr(sX, "LOADING FACTOR")

        If iPos = 0 Then Exit Sub

        iPos = InStr(sX, "%")

        If iPos = 0 Then Exit Sub

        sPercent = ""

' Scans leftward from the character before the first %, prepending digits and dots. Spaces before
' the first digit are skipped; a space after digits, any other character, or the string start ends
' the scan. For example, "LOADING FACTOR 12.5 %" yields "12.5".
Pcnt1:

        iPos -= 1

        If iPos = 0 Then GoTo Pcnt2

        sChr = Mid(sX, iPos, 1)

        If InStr("0123456789.", sChr) <> 0 Then
            sPercent = sChr & sPercent
            bNum = True
            GoTo Pcnt1
        End If

        If (sChr = " ") And bNum = True Then GoTo Pcnt2

        If sChr = " " Then GoTo Pcnt1

Pcnt2:

        Dim dTmp As Decimal
        dTmp = Val(sPercent)

        ' A result of 0 or above 100 is discarded, keeping the existing entry.
        If dTmp > 0 And dTmp <= 100 Then AcLoading(AcSub) = dTmp

    End Sub
    Private Sub DrawExcelLinePLM()

        ' The underline ends at the last-year column when it is printed, otherwise at the total
        ' column, using the percent variant when percent columns are included.
        If PrintLastYear Then
            sX = LastYearCol
            If IncludePercentCols Then sX = LastYearPCCol
        Else
            sX = TotalCol
            If IncludePercentCols Then sX = TotalPCCol
        End If

        ' "P" rows get a double rule and all others a single rule, drawn on XLRow - 1, the row
        ' just written.
        If sLastAcType = "P" Then
            XLWS.Range(XLWS.Cells(XLRow - 1, LAccount), XLWS.Cells(XLRow - 1, sX)).Borders(Excel.XlBordersIndex.xlEdgeBottom) _
                .LineStyle = Excel.XlLineStyle.xlDouble
        Else
            XLWS.Range(XLWS.Cells(XLRow - 1, LAccount), XLWS.Cells(XLRow - 1, sX)).Borders(Excel.XlBordersIndex.xlEdgeBottom) _
                .LineStyle = Excel.XlLineStyle.xlContinuous
        End If

    End Sub
    Private Sub DrawExcelLinePLS()

        ' Later checks override sX2, so PrintLastYear takes precedence over PrintYTD, though both
        ' end at the year-to-date column pair.
        sX1 = ActPdCol
        If IncludePercentCols Then
            sX2 = ActPdPcntCol
        Else
            sX2 = ActPdCol
        End If

        If PrintYTD Then
            If IncludePercentCols Then
                sX2 = ActYtdPcntCol
            Else
                sX2 = ActYtdCol
            End If
        End If

        If PrintLastYear Then
            If IncludePercentCols Then
                sX2 = ActYtdPcntCol
            Else
                sX2 = ActYtdCol
            End If
        End If

        If sLastAcType = "P" Then
            XLWS.Range(XLWS.Cells(XLRow - 1, sX1), XLWS.Cells(XLRow - 1, sX2)).Borders(Excel.XlBordersIndex.xlEdgeBottom) _
                .LineStyle = Excel.XlLineStyle.xlDouble
        Else
            XLWS.Range(XLWS.Cells(XLRow - 1, sX1), XLWS.Cells(XLRow - 1, sX2)).Borders(Excel.XlBordersIndex.xlEdgeBottom) _
                .LineStyle = Excel.XlLineStyle.xlContinuous
        End If

    End Sub
End Module
