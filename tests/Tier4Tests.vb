Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms
Imports ClosedXML.Excel

''' <summary>
''' The Tier 4 statements run from the Reports > Tier Four menu on the Kowhai sample company file,
''' with a tier 4 map made by the program and the seed report code file, for the year ending
''' March 2026 with a last year column, written stand-alone to Excel.
''' </summary>
Public Class Tier4Tests

    ''' <summary>
    ''' Receipts and Payments: opening and closing bank and cash from the balance sheet, receipts
    ''' and payments from the cash journals. It runs as the first statement of a session, before
    ''' any other statement has sized the balance sheet arrays.
    ''' </summary>
    <Fact>
    Public Sub ReceiptsAndPaymentsWritesTheYearOfTheSampleFile()
        Dim Folder = SetUpTier(4, "Kowhai Community Trust", "kowhai")
        BalSheetAcCode = Nothing : BalSheetBalanceThisYear = Nothing : BalSheetBalanceLastYear = Nothing
        ReportRecPayPath = Folder : ReportRecPayName = "RP.XLSX"
        WriteStatement("MnuRptRecPay_Click")

        Dim Rows = ReadStatement(Folder & "RP.XLSX")
        Assert.Equal({74248D, 60650D}, Rows("Balances at the start of the period"))
        Assert.Equal({91967D, 74248D}, Rows("Balances at the end of the period"))
        Assert.Equal({92403D, 88365D}, Rows("Total Operating Receipts"))
        Assert.Equal({79366.36D, 75268.51D}, Rows("Total Operating Payments"))
        Assert.Equal({8000D, 0D}, Rows("Total Capital Receipts"))
        Assert.Equal({63893D, 46581.5D}, Rows("Total Capital Payments"))
    End Sub

    ''' <summary>
    ''' Resources and Commitments: balances grouped by SRC code, last year's column from the
    ''' balance sheet a year before, whatever an earlier statement left in the report arrays, in the
    ''' total of the resources too; the unregistered program stops after ten codes with its notice.
    ''' </summary>
    <Fact>
    Public Sub ResourcesAndCommitmentsWritesBothYearsOfTheSampleFile()
        Dim Folder = SetUpTier(4, "Kowhai Community Trust", "kowhai")
        ReportAmountLastYear = {0D, 999D, 999D, 999D, 999D, 999D}
        ReportResComPath = Folder : ReportResComName = "RC.XLSX"
        WriteStatement("MnuRptResCom_Click")

        Dim Rows = ReadStatement(Folder & "RC.XLSX")
        Assert.Equal({26404.65D, 20408.25D}, Rows("Cheque accounts"))
        Assert.Equal({200D, 200D}, Rows("Cash and petty cash"))
        Assert.Equal({1092.5D, 1092.5D}, Rows("Debtors"))
        Assert.Equal({5107.35D, 2437.5D}, Rows("GST refund due"))
        Assert.Equal({83342D, 75380D}, Rows("Other resources"))
        Assert.Equal({116146.5D, 99518.25D}, Rows("Total Resources"))
        Assert.Equal({2645D, 2645D}, Rows("Creditors"))
        Assert.Equal({10000D, 12500D}, Rows("Loans"))
        Using Book As New XLWorkbook(Folder & "RC.XLSX")
            Assert.Contains(Book.Worksheet(1).Column("A").CellsUsed(), Function(C) C.GetString() = "Printing ceased for unregistered version")
        End Using
    End Sub

    ''' <summary>
    ''' With tier 3 set in Preferences both tier 4 statements refuse with the code's message and
    ''' show no dialog.
    ''' </summary>
    <Theory>
    <InlineData("MnuRptRecPay_Click")>
    <InlineData("MnuRptResCom_Click")>
    Public Sub TierThreeRefusesTheTierFourStatements(Handler As String)
        SetUpTier(4, "Kowhai Community Trust", "kowhai")
        TierLevel = 3
        Dim Asked As Boolean = False
        Using Boxes As New Dialogs
            Boxes.Handle("FilterReportFile", Sub(F)
                                                 Asked = True
                                                 F.Close()
                                             End Sub)
            ClickMenu(Handler)
            Assert.True(Boxes.Said("Your current Tier Level = 3"))
        End Using
        Assert.False(Asked)
    End Sub

    ''' <summary>
    ''' A balance sheet the company file refuses is reported, and the statement is told to stop.
    ''' </summary>
    <Fact>
    Public Sub ARefusedBalanceSheetIsShownAndStopsTheStatement()
        SetUpTier(4, "Kowhai Community Trust", "kowhai")
        ReadAccountsByID(AcCode, AcName, AcType, AcSubType, AcLevel, TotAcSub, MaxAcSub)
        ReDim BalSheetAcCode(TotAcSub), BalSheetBalanceThisYear(TotAcSub), BalSheetBalanceLastYear(TotAcSub)
        sBalanceDate = "2023-02-29"
        ExitOkay = True
        Using Boxes As New Dialogs
            ReadBalanceSheet()
            Assert.True(Boxes.Said("Unable to read the Balance Sheet for: 2023-02-29"))
        End Using
        Assert.False(ExitOkay)
    End Sub

End Class
