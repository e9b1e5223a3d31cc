Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms
Imports ClosedXML.Excel

''' <summary>
''' The Tier 3 statements run from the Reports > Tier Three menu on a sample company file, with a
''' tier 3 map made by the program and the seed report code file, with a last year column. The
''' expected figures are the sums of the sample file's transactions through the map codes.
''' </summary>
Public Class Tier3Tests

    ''' <summary>Service Performance: the income of the year ending March 2026 and of the year before.</summary>
    <Fact>
    Public Sub ServicePerformanceWritesTheOutputsOfTheYear()
        Dim Folder = SetUpTier(3, "Kowhai Community Trust", "kowhai")
        ReportServPerfPath = Folder : ReportServPerfName = "SSP.XLSX"
        WriteStatement("MnuRptServPerf3_Click")

        Dim Rows = ReadStatement(Folder & "SSP.XLSX")
        Assert.Equal({98093D, 104015D}, Rows("Outputs provided by the entity"))
        Assert.Equal({98093D, 104015D}, Rows("Outputs for the Year"))
    End Sub

    ''' <summary>
    ''' Financial Performance: revenue and expense lines by map code, their totals and the surplus
    ''' (the totals are of the unrounded amounts).
    ''' </summary>
    <Fact>
    Public Sub FinancialPerformanceWritesRevenueExpensesAndTheSurplus()
        Dim Folder = SetUpTier(3, "Kowhai Community Trust", "kowhai")
        ReportFinPerfPath = Folder : ReportFinPerfName = "SFPER.XLSX"
        WriteStatement("MnuRptFinPerf_Click")

        Dim Rows = ReadStatement(Folder & "SFPER.XLSX")
        Assert.Equal({11931D, 11725D}, Rows("Donations, fundraising and other similar revenue"))
        Assert.Equal({79540D, 85750D}, Rows("Revenue from providing goods or services"))
        Assert.Equal({98093D, 104015D}, Rows("Total Revenue"))
        Assert.Equal({50400D, 48000D}, Rows("Volunteer and employee related costs"))
        Assert.Equal({88064.25D, 83453.25D}, Rows("Total Expenses"))
        Assert.Equal({10028.75D, 20561.75D}, Rows("Surplus (Deficit) for the Year"))
    End Sub

    ''' <summary>
    ''' Financial Position of a charity with no non-current liabilities, as at 31 March 2026 and a
    ''' year before: the liabilities still close on Total Liabilities and Net Assets, and the
    ''' accumulated funds total the net assets.
    ''' </summary>
    <Fact>
    Public Sub FinancialPositionClosesOnNetAssetsWithoutNonCurrentLiabilities()
        Dim Folder = SetUpTier(3, "Harbourside Animal Rescue", "rescue")
        ReportFinPosnPath = Folder : ReportFinPosnName = "SFPOS.XLSX"
        WriteStatement("MnuRptFinPos_Click")

        Dim Rows = ReadStatement(Folder & "SFPOS.XLSX")
        Assert.Equal({66576D, 50199D}, Rows("Bank accounts and cash"))
        Assert.Equal({83206D, 77699D}, Rows("Total Assets"))
        Assert.Equal({9312D, 7828D}, Rows("Total Liabilities"))
        Assert.Equal({73894D, 69871D}, Rows("Net Assets"))
        Assert.Equal({73894D, 69871D}, Rows("Total Accumulated Funds"))
    End Sub

    ''' <summary>
    ''' Cash Flow with its Details sheet: receipts and payments by map code from the cash journals,
    ''' and the opening and closing cash of every bank and card the year's receipts and payments
    ''' used, petty cash and the credit card included.
    ''' </summary>
    <Fact>
    Public Sub CashFlowWritesTheYearAndItsDetails()
        Dim Folder = SetUpTier(3, "Kowhai Community Trust", "kowhai")
        ReportCFLowPath = Folder : ReportCFLowName = "SCF.XLSX"
        IncludeDetails = True
        WriteStatement("MnuRptCashFlow_Click")

        Dim Rows = ReadStatement(Folder & "SCF.XLSX")
        Assert.Equal({85294D, 81555D}, Rows("Receipts from providing goods or services"))
        Assert.Equal({97020.65D, 93660D}, Rows("Cash Receipts from Operating Activities"))
        Assert.Equal({81789.25D, 77870.75D}, Rows("Cash Expenses of Operating Activities"))
        Assert.Equal({15031.4D, 11789.25D}, Rows("Net Increase (Decrease) in Cash"))
        Assert.Equal({73199.25D, 60010D}, Rows("Opening Cash Balances"))
        Assert.Equal({200D, 200D}, Rows("Petty Cash"))
        Assert.Equal({-1481D, -1049D}, Rows("Business Visa Card"))
        Using Book As New XLWorkbook(Folder & "SCF.XLSX")
            Dim Details = Book.Worksheet("Details")
            Assert.Contains(Details.RowsUsed(), Function(R) R.Cell("C").GetString() = "Total Donations, fundraising and other similar receipts" And R.Cell("F").GetString() = "11931")
        End Using
    End Sub

    ''' <summary>
    ''' With Preferences set to a Tier 3 template, the statement goes into the template's own sheet
    ''' on the rows below its heading, and the other sheets stay as they were: named in the order
    ''' of the contents, the policies stating the basis of preparation.
    ''' </summary>
    <Fact>
    Public Sub AStatementGoesIntoItsTemplateSheetBelowTheHeading()
        Dim Folder = SetUpTier(3, "Kowhai Community Trust", "kowhai")
        TemplateTier3Path = Folder : TemplateTier3Name = "TEMPLATE.XLSX"
        Using Boxes As New Dialogs
            Boxes.Handle("FilterCreateTemplate", Sub(F) Press(F, "CmdOkay"))
            SysCreateTemplate.CreateTemplate()
        End Using
        ReportOutputType = "Template"
        ReportFinPerfPath = Folder : ReportFinPerfName = "TEMPLATE.XLSX"
        WriteStatement("MnuRptFinPerf_Click", 0, 5)

        Using Book As New XLWorkbook(Folder & "TEMPLATE.XLSX")
            Dim Sheet = Book.Worksheet("SFPER")
            Dim Heading = Sheet.Column("B").CellsUsed().First(Function(C) C.GetString() = "FINANCIAL PERFORMANCE").Address.RowNumber
            Assert.Equal("Description", Sheet.Cell(Heading + 1, "B").GetString())
            Assert.Equal("For the Period 01 April 2025 to 30 September 2025", Sheet.Cell(Heading + 2, "B").GetString())
            Dim Surplus = Sheet.RowsUsed().First(Function(R) R.Cell("B").GetString() = "Surplus (Deficit) for the Year")
            Assert.Equal(45242D, Amount(Surplus.Cell("D")))
            Assert.Equal(53878D, Amount(Surplus.Cell("E")))
            Assert.Equal("CASH FLOWS", Book.Worksheet("SCF").Cell(Heading, "B").GetString())
            Assert.Equal({"Contents", "Entity Info", "SSP", "SFPER", "SFPOS", "SCF", "POLICIES", "NOTES"}, Book.Worksheets.Select(Function(W) W.Name))
            Assert.Equal("ENTITY INFORMATION", Book.Worksheet("Entity Info").Cell(Heading, "B").GetString())
            Assert.Contains(Book.Worksheet("POLICIES").Column("B").CellsUsed(), Function(C) C.GetString().StartsWith("Our Entity is permitted by law to apply PBE SFR-A"))
        End Using
    End Sub

    ''' <summary>
    ''' The financial position lines are sorted by map code and grouped by its digits: 100s current
    ''' assets, 200s non-current assets, 300s current liabilities, 400s non-current liabilities.
    ''' Unregistered, the statement stops after ten codes with the program's notice.
    ''' </summary>
    <Fact>
    Public Sub PositionLinesAreGroupedByCodeAndStopAtTheDemoLimit()
        Dim Folder = SetUpTier(3, "Kowhai Community Trust", "kowhai")
        SetMapCodes(Folder & "MAP.XLSX", "G", New Dictionary(Of String, String) From {
            {"1-1110", "SFPOS100"}, {"1-1120", "SFPOS130"}, {"1-2110", "SFPOS200"}, {"1-2120", "SFPOS200"},
            {"1-2210", "SFPOS210"}, {"1-2220", "SFPOS210"}, {"2-1400", "SFPOS320"}, {"2-2100", "SFPOS400"}})
        ReportFinPosnPath = Folder : ReportFinPosnName = "SFPOS.XLSX"
        Using Boxes = AnswerTheStatementsDialogs(0, 11)
            ClickMenu("MnuRptFinPos_Click")
        End Using

        Using Book As New XLWorkbook(Folder & "SFPOS.XLSX")
            Dim Lines = Book.Worksheet(1).RowsUsed().Select(Function(R) R.Cell("A").GetString() & " " & R.Cell("B").GetString() & " " & R.Cell("D").GetString()).ToList()
            Dim Codes = Lines.Where(Function(L) L.StartsWith("SFPOS")).Select(Function(L) L.Substring(0, 8)).ToList()
            Assert.Equal({"SFPOS100", "SFPOS120", "SFPOS130", "SFPOS190", "SFPOS200", "SFPOS210", "SFPOS310", "SFPOS320", "SFPOS390", "SFPOS400"}, Codes)
            Assert.Contains(" Total Current Assets 93660", Lines)
            Assert.Contains(" Total Non-Current Assets 17380", Lines)
            Assert.Contains(" Total Current Liabilities 11189", Lines)
            Assert.StartsWith("Printing ceased for unregistered version", Lines.Last(Function(L) L.Trim() <> ""))
        End Using
    End Sub

    ''' <summary>
    ''' The cash flow's sign rules for one month: a payment to a creditor counts as a payment, a GST
    ''' refund banked through a payment journal as a receipt, so the net increase in cash is the
    ''' change in the bank balances.
    ''' </summary>
    <Fact>
    Public Sub CashFlowSignsMakeTheNetIncreaseTheChangeInCash()
        Dim Folder = SetUpTier(3, "Kowhai Community Trust", "kowhai")
        ReportCFLowPath = Folder : ReportCFLowName = "SCF.XLSX"
        IncludeDetails = False
        Using Boxes = AnswerTheStatementsDialogs(1, 1)
            ClickMenu("MnuRptCashFlow_Click")
        End Using

        Dim Rows = ReadStatement(Folder & "SCF.XLSX")
        Assert.Equal({7925D, -750D}, Rows("Net GST"))
        Assert.Equal({2645D, 2300D}, Rows("Payments to suppliers and employees"))
        Assert.Equal({5279.87D, -3050D}, Rows("Net Increase (Decrease) in Cash"))
        Assert.Equal({5279.87D, -3050D}, Rows("Net Change in Cash for the Period"))
    End Sub

    ''' <summary>
    ''' The position asks for the end month only; after it, cancelled or not, the next statement's
    ''' month dialog offers the start month again and the period starts where chosen.
    ''' </summary>
    <Fact>
    Public Sub AfterThePositionTheNextStatementAsksForBothMonthsAgain()
        Dim Folder = SetUpTier(3, "Kowhai Community Trust", "kowhai")
        ReportFinPosnPath = Folder : ReportFinPosnName = "SFPOS.XLSX"
        Using Boxes = AnswerTheStatementsDialogs(0, 11)
            Boxes.Handle("DateRangeMth", Sub(F) Press(F, "Cancel"))
            ClickMenu("MnuRptFinPos_Click")
        End Using

        ReportServPerfPath = Folder : ReportServPerfName = "SSP.XLSX"
        Dim FromShown As Boolean = False
        Using Boxes = AnswerTheStatementsDialogs(6, 11)
            Boxes.Handle("DateRangeMth", Sub(F)
                                             FromShown = Find(F, "FromMth").Visible
                                             CType(Find(F, "CmbFinYear"), ComboBox).SelectedIndex = 1
                                             CType(Find(F, "FromMth"), ComboBox).SelectedIndex = 6
                                             CType(Find(F, "ToMth"), ComboBox).SelectedIndex = 11
                                             Press(F, "CmdOkay")
                                         End Sub)
            ClickMenu("MnuRptServPerf3_Click")
        End Using
        Assert.True(FromShown)
        Using Book As New XLWorkbook(Folder & "SSP.XLSX")
            Assert.Contains(Book.Worksheet(1).Column("B").CellsUsed(), Function(C) C.GetString() = "01/10/2025 to 31/03/2026")
        End Using
        Assert.Equal({11273D, 10985D}, ReadStatement(Folder & "SSP.XLSX")("Outputs for the Year"))
    End Sub

    ''' <summary>
    ''' A template without the statement's sheet is refused with the code's message, and the
    ''' template opened for it is closed again.
    ''' </summary>
    <Theory>
    <InlineData("MnuRptServPerf3_Click", "SSP")>
    <InlineData("MnuRptFinPerf_Click", "SFPER")>
    <InlineData("MnuRptFinPos_Click", "SFPOS")>
    <InlineData("MnuRptCashFlow_Click", "SCF")>
    Public Sub ATemplateWithoutTheSheetIsRefusedAndClosed(Handler As String, Sheet As String)
        Dim Folder = SetUpTier(3, "Kowhai Community Trust", "kowhai")
        Using Book As New XLWorkbook()
            Book.AddWorksheet("Contents") : Book.AddWorksheet("NOTES")
            Book.SaveAs(Folder & "TEMPLATE.XLSX")
        End Using
        ReportOutputType = "Template"
        ReportServPerfPath = Folder : ReportServPerfName = "TEMPLATE.XLSX"
        ReportFinPerfPath = Folder : ReportFinPerfName = "TEMPLATE.XLSX"
        ReportFinPosnPath = Folder : ReportFinPosnName = "TEMPLATE.XLSX"
        ReportCFLowPath = Folder : ReportCFLowName = "TEMPLATE.XLSX"
        Using Boxes = AnswerTheStatementsDialogs(0, 11)
            ClickMenu(Handler)
            Assert.True(Boxes.Said("The Work Sheet '" & Sheet & "' in Template file TEMPLATE.XLSX can not be found."))
        End Using
        Assert.Equal(0, XLAPP.Workbooks.Count)
    End Sub

    ''' <summary>
    ''' Codes a user adds to the report code file: a 15 character revenue code gets its own line
    ''' with its accounts' amounts, and a second output of the service performance in a template
    ''' keeps the one date heading.
    ''' </summary>
    <Fact>
    Public Sub CodesAddedToTheReportCodeFileAreWritten()
        Dim Folder = SetUpTier(3, "Kowhai Community Trust", "kowhai")
        File.Copy(BesideTheProgram & "NFP-Report-Codes-Tier3.xlsx", Folder & "CODES.XLSX")
        Using Book As New XLWorkbook(Folder & "CODES.XLSX")
            Dim Row = Book.Worksheet(1).LastRowUsed().RowNumber()
            Book.Worksheet(1).Cell(Row + 1, "A").Value = "SFPER100-KOHA01" : Book.Worksheet(1).Cell(Row + 1, "B").Value = "Koha received"
            Book.Worksheet(1).Cell(Row + 2, "A").Value = "SSP210" : Book.Worksheet(1).Cell(Row + 2, "B").Value = "Hall hire provided"
            Book.Save()
        End Using
        ReportCodePath = Folder : ReportCodeName = "CODES.XLSX"
        SetMapCodes(Folder & "MAP.XLSX", "F", New Dictionary(Of String, String) From {{"4-1300", "SFPER100-KOHA01"}})
        SetMapCodes(Folder & "MAP.XLSX", "E", New Dictionary(Of String, String) From {{"4-2200", "SSP210"}})
        ReportFinPerfPath = Folder : ReportFinPerfName = "SFPER.XLSX"
        Using Boxes = AnswerTheStatementsDialogs(0, 11)
            ClickMenu("MnuRptFinPerf_Click")
        End Using
        Dim Rows = ReadStatement(Folder & "SFPER.XLSX")
        Assert.Equal({11931D, 11725D}, Rows("Koha received"))
        Assert.Equal({98093D, 104015D}, Rows("Total Revenue"))

        TemplateTier3Path = Folder : TemplateTier3Name = "TEMPLATE.XLSX"
        Using Boxes As New Dialogs
            Boxes.Handle("FilterCreateTemplate", Sub(F) Press(F, "CmdOkay"))
            SysCreateTemplate.CreateTemplate()
        End Using
        ReportOutputType = "Template"
        ReportServPerfPath = Folder : ReportServPerfName = "TEMPLATE.XLSX"
        Using Boxes = AnswerTheStatementsDialogs(0, 11)
            ClickMenu("MnuRptServPerf3_Click")
        End Using
        Using Book As New XLWorkbook(Folder & "TEMPLATE.XLSX")
            Dim Texts = Book.Worksheet("SSP").Column("B").CellsUsed().Select(Function(C) C.GetString()).ToList()
            Assert.Contains("Hall hire provided", Texts)
            Assert.Single(Texts.Where(Function(T) T.StartsWith("For the ")))
        End Using
    End Sub

    ''' <summary>With tier 4 set in Preferences these statements refuse with the code's message and ask nothing.</summary>
    <Theory>
    <InlineData("MnuRptFinPerf_Click")>
    <InlineData("MnuRptFinPos_Click")>
    <InlineData("MnuRptCashFlow_Click")>
    Public Sub TierFourRefusesTheTierThreeStatements(Handler As String)
        SetUpTier(3, "Kowhai Community Trust", "kowhai")
        TierLevel = 4
        Dim Asked As Boolean = False
        Using Boxes As New Dialogs
            Boxes.Handle("FilterReportFile", Sub(F)
                                                 Asked = True
                                                 Press(F, "Command1")
                                             End Sub)
            Boxes.Handle("DateRangeMth", Sub(F)
                                             Asked = True
                                             Press(F, "Cancel")
                                         End Sub)
            ClickMenu(Handler)
            Assert.True(Boxes.Said("Your current Tier Level = 4"))
        End Using
        Assert.False(Asked)
    End Sub

    ''' <summary>
    ''' The checks on the way answer with the code's messages: an empty report file name keeps the
    ''' file dialog open, a typed range across two financial years (from the year's last month too)
    ''' is refused, and an account whose map code is not in the report code file stops the statement.
    ''' </summary>
    <Fact>
    Public Sub TheChecksOnTheWayAnswerWithTheCodesMessages()
        Dim Folder = SetUpTier(3, "Kowhai Community Trust", "kowhai")
        ReportFinPerfPath = Folder : ReportFinPerfName = ""
        Using Boxes = AnswerTheStatementsDialogs(0, 11)
            Boxes.Handle("FilterReportFile", Sub(F)
                                                 Press(F, "Exit_Renamed")
                                                 Assert.True(F.Visible)
                                                 Press(F, "Command1")
                                             End Sub)
            ClickMenu("MnuRptFinPerf_Click")
            Assert.True(Boxes.Said("Please complete (or create) all three file names."))
        End Using

        ReportFinPerfName = "SFPER.XLSX"
        DatefromKeys = True
        For Each Range In {"01/01/2025 30/06/2025", "01/03/2025 31/05/2025"}
            Using Boxes = AnswerTheStatementsDialogs(0, 11)
                Boxes.Handle("DateRange", Sub(F)
                                              Find(F, "TxtFrom").Text = Range.Split(" "c)(0)
                                              Find(F, "TxtTo").Text = Range.Split(" "c)(1)
                                              Press(F, "CmdOkay")
                                          End Sub)
                ClickMenu("MnuRptFinPerf_Click")
                Assert.True(Boxes.Said("Your date range must be within one financial year"))
            End Using
        Next
        DatefromKeys = False

        SetMapCodes(Folder & "MAP.XLSX", "F", New Dictionary(Of String, String) From {{"4-1100", "SFPER333"}})
        Using Boxes = AnswerTheStatementsDialogs(0, 11)
            ClickMenu("MnuRptFinPerf_Click")
            Assert.True(Boxes.Said("The Map Code SFPER333 for Account 4-1100 can not be found in your Map file"))
        End Using
        Assert.False(File.Exists(Folder & "SFPER.XLSX"))
    End Sub

    ''' <summary>
    ''' The API's bounds of a typed period are the days just outside it in a leap year too, while
    ''' the February of the statement's year (here 2025) has 28 days.
    ''' </summary>
    <Fact>
    Public Sub ThePeriodsBoundsAreTheDaysJustOutsideItInALeapYear()
        MthDays(2) = 28
        Dim Before As String = "", After As String = ""
        FindAPI_Dates("2024-03-01", "2024-05-31", Before, After)
        Assert.Equal({"2024-02-29", "2024-06-01"}, {Before, After})
        FindAPI_Dates("2024-02-01", "2024-02-28", Before, After)
        Assert.Equal({"2024-01-31", "2024-02-29"}, {Before, After})
    End Sub

    ''' <summary>
    ''' In twelve-month mode the To list starts at the From month; a range from March to February
    ''' starts in the year before the one it ends in.
    ''' </summary>
    <Theory>
    <InlineData(11, 11, "01/03/2025", "28/02/2026")>
    <InlineData(9, 2, "01/01/2026", "31/03/2026")>
    <InlineData(6, 5, "01/10/2025", "31/03/2026")>
    Public Sub TwelveMonthRangesRunForwards(FromMonth As Integer, ToMonth As Integer, FromDate As String, ToDate As String)
        Using Boxes As New Dialogs
            Assert.True(Connect("Kowhai Community Trust", "kowhai"))
        End Using
        AnyTwelveMonths = 1
        Using Boxes = AnswerTheStatementsDialogs(FromMonth, ToMonth)
            Forms.DateRangeMth.ShowDialog()
        End Using
        AnyTwelveMonths = 0
        Assert.True(ExitOkay)
        Assert.Equal({FromDate, ToDate}, {Forms.DateRangeMth.FromDateX, Forms.DateRangeMth.ToDateX})
    End Sub

    ''' <summary>
    ''' The report file dialog: the code file button offers the code file, not the map file just
    ''' chosen, and Esc stops the statement although its months were accepted.
    ''' </summary>
    <Fact>
    Public Sub TheCodeFileButtonOffersTheCodeFileAndEscStopsTheStatement()
        Dim Folder = SetUpTier(3, "Kowhai Community Trust", "kowhai")
        ReportFinPerfPath = Folder : ReportFinPerfName = "SFPER.XLSX"
        Using Boxes = AnswerTheStatementsDialogs(0, 11)
            Boxes.Handle("DialogForm", Sub(F) F.AcceptButton.PerformClick())
            Boxes.Handle("FilterReportFile", Sub(F)
                                                 Press(F, "CmdMapFile")
                                                 ' A tick sees the file dialog closed before the next button shows it again.
                                                 For I = 1 To 4 : Threading.Thread.Sleep(60) : Application.DoEvents() : Next
                                                 Press(F, "CmdCodeFile")
                                                 GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, {New KeyEventArgs(Keys.Escape)})
                                             End Sub)
            ClickMenu("MnuRptFinPerf_Click")
            Assert.False(Boxes.Said("An Excel file has been created"))
        End Using
        Assert.Equal({BesideTheProgram, "NFP-Report-Codes-Tier3.xlsx"}, {ReportCodePath, ReportCodeName})
        Assert.Equal({Folder, "MAP.XLSX"}, {MapFileTier3Path, MapFileTier3Name})
        Assert.False(File.Exists(Folder & "SFPER.XLSX"))
    End Sub

    ''' <summary>Gives accounts of the map file other codes in one code column (E to H), as a user edits the map.</summary>
    Private Shared Sub SetMapCodes(MapFile As String, Column As String, Codes As Dictionary(Of String, String))
        Using Book As New XLWorkbook(MapFile)
            For Each Row In Book.Worksheet(1).RowsUsed()
                If Codes.ContainsKey(Row.Cell("A").GetString()) Then Row.Cell(Column).Value = Codes(Row.Cell("A").GetString())
            Next
            Book.Save()
        End Using
        MapFileHasBeenRead = False
    End Sub

End Class
