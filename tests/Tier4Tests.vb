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
        Dim Folder = SetUpTier4()
        BalSheetAcCode = Nothing : BalSheetBalanceThisYear = Nothing : BalSheetBalanceLastYear = Nothing
        ReportRecPayPath = Folder : ReportRecPayName = "RP.XLSX"
        Using Boxes = AnswerTheStatementsDialogs()
            ClickMenu("MnuRptRecPay_Click")
            Assert.True(Boxes.Said("An Excel file has been created"))
        End Using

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
    ''' balance sheet a year before, whatever an earlier statement left in the report arrays; the
    ''' unregistered program stops after ten codes with its notice.
    ''' </summary>
    <Fact>
    Public Sub ResourcesAndCommitmentsWritesBothYearsOfTheSampleFile()
        Dim Folder = SetUpTier4()
        ReportAmountLastYear = {0D, 999D, 999D, 999D, 999D, 999D}
        ReportResComPath = Folder : ReportResComName = "RC.XLSX"
        Using Boxes = AnswerTheStatementsDialogs()
            ClickMenu("MnuRptResCom_Click")
            Assert.True(Boxes.Said("An Excel file has been created"))
        End Using

        Dim Rows = ReadStatement(Folder & "RC.XLSX")
        Assert.Equal({26404.65D, 20408.25D}, Rows("Cheque accounts"))
        Assert.Equal({200D, 200D}, Rows("Cash and petty cash"))
        Assert.Equal({1092.5D, 1092.5D}, Rows("Debtors"))
        Assert.Equal({5107.35D, 2437.5D}, Rows("GST refund due"))
        Assert.Equal({83342D, 75380D}, Rows("Other resources"))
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
        SetUpTier4()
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
        SetUpTier4()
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

    ''' <summary>
    ''' Connects to Kowhai, sets Preferences to tier 4 stand-alone with a last year column, makes the
    ''' tier 4 map through Maintenance and names the seed report code file. Gives the output folder.
    ''' </summary>
    Private Function SetUpTier4() As String
        Dim Folder = Path.Combine(Path.GetTempPath(), "Tier4Tests-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Folder)
        Using Boxes As New Dialogs
            Assert.True(Connect("Kowhai Community Trust", "kowhai"))
            TierLevel = 4
            DataSourceFileType = "MYOB"
            ReportOutputType = "StandAlone"
            IncludeLastYear = True
            IncludeJournals = 0
            DatefromKeys = False
            ShowMapCodes = True
            LeaveExcelClosed = True
            MapFileTier4Path = Folder : MapFileTier4Name = "MAP4.XLSX"
            Boxes.Handle("FilterCreateMapFile", Sub(F) Press(F, "CmdOkay"))
            SysCreateMYOBMapFile.CreateMapFile()
        End Using
        Assert.True(File.Exists(Folder & "MAP4.XLSX"))
        ReportCodePath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        ReportCodeName = "NFP-Report-Codes-Tier4.xlsx"
        MapCodesHaveBeenRead = False
        MapFileHasBeenRead = False
        Return Folder
    End Function

    ''' <summary>
    ''' Answers the statement's dialogs as a user would: the report files as set, an Excel file left
    ''' closed, April to March of the year ending March 2026.
    ''' </summary>
    Private Function AnswerTheStatementsDialogs() As Dialogs
        Dim Boxes As New Dialogs
        Boxes.Handle("FilterReportFile", Sub(F) Press(F, "Exit_Renamed"))
        Boxes.Handle("PrintOptions", Sub(F)
                                         CType(Find(F, "OptExcel"), RadioButton).Checked = True
                                         CType(Find(F, "ChkLeaveClosed"), CheckBox).Checked = True
                                         Press(F, "CmdOkay")
                                     End Sub)
        Boxes.Handle("DateRangeMth", Sub(F)
                                         CType(Find(F, "FromMth"), ComboBox).SelectedIndex = 0
                                         CType(Find(F, "ToMth"), ComboBox).SelectedIndex = 11
                                         CType(Find(F, "CmbFinYear"), ComboBox).SelectedIndex = 1
                                         Press(F, "CmdOkay")
                                     End Sub)
        Return Boxes
    End Function

    ''' <summary>The main form's handler of a menu item, as a click on it runs it.</summary>
    Private Shared Sub ClickMenu(Handler As String)
        GetType(Main_Form).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Forms.Main_Form, {Nothing, EventArgs.Empty})
    End Sub

    Private Shared Function Find(F As Form, Name As String) As Control
        Return F.Controls.Find(Name, True).First()
    End Function

    ''' <summary>
    ''' Clicks a button of a dialog once the watch's tick is over, so that a dialog the click opens is
    ''' answered too (the timer does not tick again while its handler runs).
    ''' </summary>
    Private Shared Sub Press(F As Form, Name As String)
        F.BeginInvoke(New MethodInvoker(Sub() CType(Find(F, Name), Button).PerformClick()))
    End Sub

    ''' <summary>The this year and last year amounts (columns D and E) by the description in column B.</summary>
    Private Shared Function ReadStatement(FileName As String) As Dictionary(Of String, Decimal())
        Dim Rows As New Dictionary(Of String, Decimal())
        Using Book As New XLWorkbook(FileName)
            For Each Row In Book.Worksheet(1).RowsUsed()
                Dim ThisYear As Decimal
                If Decimal.TryParse(Row.Cell("D").GetString(), NumberStyles.Number, CultureInfo.InvariantCulture, ThisYear) Then
                    Rows(Row.Cell("B").GetString()) = {ThisYear, Amount(Row.Cell("E"))}
                End If
            Next
        End Using
        Return Rows
    End Function

    Private Shared Function Amount(Cell As IXLCell) As Decimal
        If Cell.IsEmpty() Then Return 0D
        Return Decimal.Parse(Cell.GetString(), NumberStyles.Number, CultureInfo.InvariantCulture)
    End Function
End Class
