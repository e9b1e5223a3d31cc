Imports System.Windows.Forms
Imports ClosedXML.Excel

''' <summary>
''' The job and category profit and loss reports of the Other Reports menu, run as a user runs them
''' on the sample Kowhai Community Trust file (year ending March 2026). The program is unregistered,
''' so each report is kept short enough for its figures to come before the demo row limit.
''' </summary>
Public Class JobReportTests
    Implements IDisposable

    Private Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "JobReportTests")
    Private ReadOnly Output As String = Path.Combine(Folder, "Report" & Guid.NewGuid().ToString("N") & ".XLSX")
    Private Boxes As Dialogs

    ''' <summary>
    ''' Connects to the sample file and answers the print options and the save dialog (the file name
    ''' typed in full, then Save). Made in the test itself, so the dialogs are watched on its thread.
    ''' </summary>
    Private Function Start() As Dialogs
        Boxes = New Dialogs
        Assert.True(Connect("Kowhai Community Trust", "kowhai"))
        DatefromKeys = 0
        Directory.CreateDirectory(Folder)
        ' Mono's save dialog, opened on a folder of pictures, can lock up if Save is clicked while it
        ' is still making their thumbnails; so it opens on the test's own folder.
        Forms.OneReport.CDLSave.InitialDirectory = Folder
        Boxes.Handle("PrintOptions", Sub(f) DirectCast(f, PrintOptions).CmdOkay.PerformClick())
        Boxes.Handle("DialogForm", Sub(f)
                                       Dim Controls = Descendants(f)
                                       Controls.OfType(Of ComboBox).First(Function(C) C.GetType() Is GetType(ComboBox) And C.DropDownStyle = ComboBoxStyle.DropDown).Text = Output.Replace(".XLSX", ".xlsx")
                                       Controls.OfType(Of Button).First(Function(B) B.Text.Replace("&", "") = "Save").PerformClick()
                                   End Sub)
        Return Boxes
    End Function

    <Fact>
    Public Sub JobMonthlyReportShowsEachMonthOfTheJobAndTheYearToDate()
        Using Start()
            Months(0, 2)
            Options("FilterJBPLM", "")
            Tick("120")
            Dim Sheet = Run(Forms.Main_Form.MnuJobPLM).Worksheet(1)
            Assert.Equal("120  Adult Literacy", Sheet.Cell("B8").GetString())
            Assert.Equal({0D, 1500D, 0D, 1500D}, Figures(Sheet, "Course Fees", "C", "D", "E", "F"))
            Assert.Equal({31500D, 1500D, 0D, 33000D}, Figures(Sheet, "Total Income", "C", "D", "E", "F"))
            Assert.Equal({31500D, 1500D, -7350D, 25650D}, Figures(Sheet, "Surplus/Deficit", "C", "D", "E", "F"))
        End Using
    End Sub

    <Fact>
    Public Sub JobPeriodReportShowsThePeriodBesideTheYearToDate()
        Using Start()
            Months(2, 2)
            Options("FilterJBPLS", "ChkYTD")
            Tick("120")
            Dim Sheet = Run(Forms.Main_Form.MnuJobPL).Worksheet(1)
            Assert.Equal({0D, 31500D}, Figures(RowOf(Sheet, "Government Grants").RowBelow(), "C", "D"))
            Assert.Equal({0D, 33000D}, Figures(Sheet, "Total Income", "C", "D"))
            Assert.Equal({-3150D, 29850D}, Figures(Sheet, "Gross Profit", "C", "D"))
            Assert.Equal({-7350D, 25650D}, Figures(Sheet, "Surplus/Deficit", "C", "D"))
        End Using
    End Sub

    <Fact>
    Public Sub CategoryMonthlyReportFromTypedDatesShowsEachCategorysMonths()
        Using Start()
            DatefromKeys = -1
            Dates("01/04/2025", "30/06/2025")
            Options("FilterJBPLM", "")
            Tick("WGN", "POR")
            Dim Sheet = Run(Forms.Main_Form.MnuCategoryPLM).Worksheet(1)
            Assert.Equal("Wellington Central", Sheet.Cell("B11").GetString())
            Assert.Equal({63000D, 1500D, 2350D, 66850D}, Figures(Sheet, "Total Income", "C", "D", "E", "F"))
        End Using
    End Sub

    ''' <summary>
    ''' This year's and last year's activity of an account share its row, and every section, other
    ''' expenses too, goes into the surplus with its sign.
    ''' </summary>
    <Fact>
    Public Sub CategoryPeriodReportSetsLastYearBesideThePeriod()
        Using Start()
            Months(4, 4)
            Options("FilterJBPLS", "ChkLastYear ChkCents")
            Tick("WGN")
            Dim Sheet = Run(Forms.Main_Form.CategoryPL).Worksheet(1)
            Assert.Equal({840D, 800D}, Figures(Sheet, "Hall Hire", "C", "D"))
            Assert.Equal({4220D, 4180D}, Figures(Sheet, "Total Income", "C", "D"))
            Assert.Equal({1227.5D, 1227.5D}, Figures(Sheet, "Total Expenses", "C", "D"))
            Assert.Equal({620D, 620D}, Figures(Sheet, "Total Other Expenses", "C", "D"))
            Assert.Equal({2372.5D, 2332.5D}, Figures(Sheet, "Surplus/Deficit", "C", "D"))
        End Using
    End Sub

    ''' <summary>
    ''' With sub-totals ticked, the accounts under a heading are totalled on the row below them,
    ''' month by month, for the year and for last year; unticked, that row is left out.
    ''' </summary>
    <Fact>
    Public Sub SubTotalsAddTheAccountsUnderTheirHeadingUnlessUnticked()
        Using Start()
            Months(2, 2)
            Options("FilterJBPLM", "ChkLastYear")
            Tick("WGN")
            Dim Sheet = Run(Forms.Main_Form.MnuCategoryPLM).Worksheet(1)
            Dim Below = RowOf(Sheet, "KiwiSaver Employer Contributions").RowBelow()
            Assert.Equal("", Below.Cell("B").GetString())
            Assert.Equal({12978D, 12978D, 12360D}, Figures(Below, "C", "D", "E"))
            Assert.Equal({12978D, 12978D, 12360D}, Figures(Sheet, "Total Expenses", "C", "D", "E"))

            Options("FilterJBPLM", "ChkLastYear NoSubTotals")
            Sheet = Run(Forms.Main_Form.MnuCategoryPLM).Worksheet(1)
            Assert.Equal("Total Expenses", RowOf(Sheet, "KiwiSaver Employer Contributions").RowBelow().Cell("B").GetString())
            Assert.Equal({-13778D, -13010D}, Figures(Sheet, "Surplus/Deficit", "D", "E"))
        End Using
    End Sub

    ''' <summary>
    ''' Each job, here on a page of its own, has its own rows and its own totals: the second job's
    ''' start again from nothing. Last year is the same month a year before.
    ''' </summary>
    <Fact>
    Public Sub EachJobHasItsOwnRowsAndTotals()
        Using Start()
            Months(2, 2)
            Options("FilterJBPLM", "ChkLastYear ChkNewJobPage")
            Tick("120", "130")
            Dim Book = Run(Forms.Main_Form.MnuJobPLM)
            Assert.Equal("120  Adult Literacy", Book.Worksheet(1).Cell("B8").GetString())
            Assert.Equal({3150D, 3000D}, Figures(Book.Worksheet(1), "Total Cost of Sales", "C", "E"))
            Assert.Equal({4200D, 4000D}, Figures(Book.Worksheet(1), "Total Expenses", "C", "E"))
            Assert.Equal({-7350D, -7350D, -7000D}, Figures(Book.Worksheet(1), "Surplus/Deficit", "C", "D", "E"))
            Assert.Equal("130  Kai Pantry", Book.Worksheet(2).Cell("B8").GetString())
            Assert.Equal("6-1000", RowOf(Book.Worksheet(2), "Staff Costs").Cell("A").GetString())
            Assert.Equal({4200D, 4000D}, Figures(Book.Worksheet(2), "Salaries & Wages", "C", "E"))
            Assert.Equal({-4200D, -4200D, -4000D}, Figures(Book.Worksheet(2), "Surplus/Deficit", "C", "D", "E"))
        End Using
    End Sub

    ''' <summary>Consolidated, the ticked jobs' rows of an account are folded into one, under the heading the user gives.</summary>
    <Fact>
    Public Sub ConsolidatedJobsShareOneRowAnAccount()
        Using Start()
            Months(2, 2)
            Options("FilterJBPLM", "ChkLastYear ChkCons")
            Tick("120", "130")
            Boxes.Handle("ReportUserName", Sub(f)
                                               DirectCast(f, ReportUserName).TxtHeading.Text = "Programmes"
                                               DirectCast(f, ReportUserName).Exit_Renamed.PerformClick()
                                           End Sub)
            Dim Sheet = Run(Forms.Main_Form.MnuJobPLM).Worksheet(1)
            Assert.Equal("Programmes", Sheet.Cell("B8").GetString())
            Assert.Single(Sheet.RowsUsed(), Function(R) R.Cell("B").GetString().Contains("Salaries"))
            Assert.Equal({8400D, 8000D}, Figures(Sheet, "Salaries & Wages", "C", "E"))
            Assert.Equal({-11550D, -11550D, -11000D}, Figures(Sheet, "Surplus/Deficit", "C", "D", "E"))
        End Using
    End Sub

    ''' <summary>
    ''' An account whose description holds "LOADING FACTOR n %" (or "n%") is raised by n percent,
    ''' and the loading is shown beside it. Unticked, the figures are as booked.
    ''' </summary>
    <Fact>
    Public Sub LoadingFactorsInAccountDescriptionsRaiseTheirFigures()
        Using Start()
            Months(2, 2)
            Options("FilterJBPLS", "ChkLoading ChkCents NoSubTotals")
            Tick("WGN")
            Dim Sheet = Run(Forms.Main_Form.CategoryPL).Worksheet(1)
            Assert.Equal({14175D, 0.125D}, Figures(Sheet, "Salaries & Wages", "C", "D"))
            Assert.Equal({389.34D, 0.03D}, Figures(Sheet, "KiwiSaver Employer Contributions", "C", "D"))

            Options("FilterJBPLS", "ChkCents NoSubTotals")
            Sheet = Run(Forms.Main_Form.CategoryPL).Worksheet(1)
            Assert.Equal({12600D, 0D}, Figures(Sheet, "Salaries & Wages", "C", "D"))
            Assert.Equal({378D, 0D}, Figures(Sheet, "KiwiSaver Employer Contributions", "C", "D"))
        End Using
    End Sub

    ''' <summary>Percent columns follow each month and the year, measured against the job's own income.</summary>
    <Fact>
    Public Sub PercentColumnsMeasureAgainstTheJobsIncome()
        Using Start()
            Months(0, 2)
            Options("FilterJBPLM", "ChkPercent")
            Tick("120")
            Dim Sheet = Run(Forms.Main_Form.MnuJobPLM).Worksheet(1)
            Assert.Equal({31500D, 1D, 31500D, 0.95D}, Figures(Sheet, "Government Grants", "C", "D", "I", "J"))
            Assert.Equal({4200D, 4200D, 0.13D}, Figures(Sheet, "Salaries & Wages", "G", "I", "J"))
            Assert.Equal({25650D, 0.78D}, Figures(Sheet, "Surplus/Deficit", "I", "J"))

            ' Last year's gross profit and surplus against last year's income of 31500.
            Options("FilterJBPLM", "ChkPercent ChkLastYear")
            Sheet = Run(Forms.Main_Form.MnuJobPLM).Worksheet(1)
            Assert.Equal({28500D, 0.9D}, Figures(Sheet, "Gross Profit", "K", "L"))
            Assert.Equal({24500D, 0.78D}, Figures(Sheet, "Surplus/Deficit", "K", "L"))
        End Using
    End Sub

    ''' <summary>A report that cannot be made says why and goes no further.</summary>
    <Fact>
    Public Sub ReportsThatCannotBeMadeSaySo()
        Using Start()
            ' More than twelve typed months for a monthly report.
            DatefromKeys = -1
            Dates("01/04/2024", "30/06/2025")
            Options("FilterJBPLM", "")
            Tick("120")
            Forms.Main_Form.MnuJobPLM.PerformClick()
            Assert.True(Boxes.Said("Please select no more that 12 months"))
            Assert.False(File.Exists(Output))

            ' A year with no job transactions at all.
            DatefromKeys = 0
            Months(0, 0, YearEnding:=2027)
            Options("FilterJBPLS", "")
            Forms.Main_Form.MnuJobPL.PerformClick()
            Assert.True(Boxes.Said("No Jobs found in the data file"))
            Assert.False(File.Exists(Output))

            ' A ticked category with no activity.
            Months(2, 2)
            Tick("HUT")
            Forms.Main_Form.CategoryPL.PerformClick()
            Assert.True(Boxes.Said("No matching Jobs found"))
            Assert.False(Boxes.Said("file has been created"))
        End Using
    End Sub

    <Fact>
    Public Sub AMonthlyReportAtAHigherLevelKeepsEveryAccountInItsTotals()
        Using Start()
            Months(0, 2) : Options("FilterJBPLM", "", Level:=2) : Tick("120")
            Dim Sheet = Run(Forms.Main_Form.MnuJobPLM).Worksheet(1)
            Assert.DoesNotContain(Sheet.RowsUsed(), Function(R) R.Cell("B").GetString().Contains("Government Grants"))
            Assert.Equal({31500D, 1500D, 0D, 33000D}, Figures(Sheet, "Total Income", "C", "D", "E", "F"))
            Assert.Equal({31500D, 1500D, -7350D, 25650D}, Figures(Sheet, "Surplus/Deficit", "C", "D", "E", "F"))
        End Using
    End Sub

    <Fact>
    Public Sub AMonthlyReportAfterALoadedPeriodReportIsNotLoaded()
        Using Start()
            Months(2, 2) : Options("FilterJBPLS", "ChkLoading") : Tick("120")
            Run(Forms.Main_Form.MnuJobPL)
            Options("FilterJBPLM", "")
            Assert.Equal({4200D, 4200D}, Figures(Run(Forms.Main_Form.MnuJobPLM).Worksheet(1), "Salaries & Wages", "C", "D"))
        End Using
    End Sub

    ''' <summary>Cancelled at the save dialog, a report writes no file, not even over the last one.</summary>
    <Fact>
    Public Sub CancellingTheSaveDialogWritesNoReport()
        Using Start()
            Months(2, 2) : Options("FilterJBPLS", "") : Tick("120")
            Run(Forms.Main_Form.MnuJobPL).Dispose()
            File.Delete(Output)
            Boxes.Texts.Clear()
            Boxes.Handle("DialogForm", Sub(f) Descendants(f).OfType(Of Button).First(Function(B) B.Text.Replace("&", "") = "Cancel").PerformClick())
            Forms.Main_Form.MnuJobPL.PerformClick()
            Assert.False(File.Exists(Output))
            Assert.False(Boxes.Said("file has been created"))
        End Using
    End Sub

    ''' <summary>
    ''' The reports' figures: a half rounds away from zero, the decimals asked for are shown, and
    ''' commas group the thousands whatever the number of decimals.
    ''' </summary>
    <Fact>
    Public Sub FiguresRoundHalvesUpShowTheirDecimalsAndGroupTheThousands()
        Assert.Equal("1.01", Figure("1.005", 2))
        Assert.Equal("(1.01)", Figure("-1.005", 2))
        Assert.Equal("1,234.5", Figure("1234.5", 1))
        Assert.Equal("1,234,567.125", Figure("1234567.125", 3))
        Assert.Equal("(1,234.567)", Figure("-1234.567", 3))
        Dim Rounded = 1.005D
        Roundit(Rounded, 2)
        Assert.Equal(1.01D, Rounded)
    End Sub

    Private Shared Function Figure(Value As String, Places As Short) As String
        PrepareFigs(Value, Places, 0S, 20S, 0S, "", 0)
        Return Value.Trim()
    End Function

    ''' <summary>
    ''' A date typed without separators is bad, with the code's message; a report heading that starts
    ''' with "through" gives its month as the end of the period.
    ''' </summary>
    <Fact>
    Public Sub DatesWithoutSeparatorsAreBadAndThroughGivesTheEndMonth()
        Using Messages As New Dialogs
            Dim Typed = "01042025", Bad As Short = 0
            FixdateNZ(Typed, Bad)
            Assert.NotEqual(0S, Bad)
            Assert.True(Messages.Said("Error in Date"))
        End Using
        AMod1_Startup()
        Dim Heading As String = "", PeriodMonths As Object = 0, YearMonths As Object = 0
        GetReportDate(Heading, "through July 2025", "BGTCN", 0, PeriodMonths, YearMonths)
        Assert.Equal("through July 2025", Heading)
        Assert.Equal("7", sToDate)
    End Sub

    ''' <summary>A report cut short at the unregistered row limit leaves none of its totals to the next.</summary>
    <Fact>
    Public Sub AReportAfterOneCutShortStartsFromNothing()
        Using Start()
            Months(0, 11) : Options("FilterJBPLS", "ChkLastYear ChkCents") : Tick("WGN")
            Assert.Contains("Printing ceased", Run(Forms.Main_Form.CategoryPL).Worksheet(1).LastRowUsed().Cell("A").GetString())
            Months(4, 4)
            Assert.Equal({2372.5D, 2332.5D}, Figures(Run(Forms.Main_Form.CategoryPL).Worksheet(1), "Surplus/Deficit", "C", "D"))
        End Using
    End Sub

    ''' <summary>With Windows dates month first, the reports place each transaction as with dates day first.</summary>
    <Fact>
    Public Sub MonthFirstDatesGiveTheSameFigures()
        Dim DayFirst = Threading.Thread.CurrentThread.CurrentCulture
        Dim DateOrder = WinDateFormat
        Dim MonthFirst = CType(DayFirst.Clone(), Globalization.CultureInfo)
        MonthFirst.DateTimeFormat.ShortDatePattern = "MM/dd/yyyy"
        Threading.Thread.CurrentThread.CurrentCulture = MonthFirst
        Try
            Using Start()
                Months(2, 2) : Options("FilterJBPLS", "ChkYTD") : Tick("120")
                Assert.Equal({-7350D, 25650D}, Figures(Run(Forms.Main_Form.MnuJobPL).Worksheet(1), "Surplus/Deficit", "C", "D"))
                Months(4, 4) : Options("FilterJBPLS", "ChkLastYear ChkCents") : Tick("WGN")
                Assert.Equal({2372.5D, 2332.5D}, Figures(Run(Forms.Main_Form.CategoryPL).Worksheet(1), "Surplus/Deficit", "C", "D"))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = DayFirst
            WinDateFormat = DateOrder
        End Try
    End Sub

    ''' <summary>Weekly columns, set on the options form as the print options come up, take a column a week to the end date.</summary>
    <Fact>
    Public Sub WeeklyColumnsTakeAColumnAWeek()
        Using Start()
            Boxes.Handle("PrintOptions", Sub(f)
                                             Forms.FilterJBPLM.ColumnsWeekly = True
                                             DirectCast(f, PrintOptions).CmdOkay.PerformClick()
                                         End Sub)
            DatefromKeys = -1
            Dates("01/06/2025", "20/06/2025") : Options("FilterJBPLM", "") : Tick("WGN")
            Dim Sheet = Run(Forms.Main_Form.MnuCategoryPLM).Worksheet(1)
            Assert.Equal({"07/06", "14/06", "20/06", "Year to Date"}, {"C", "D", "E", "F"}.Select(Function(C) RowOf(Sheet, "Account").Cell(C).GetString()))
            Assert.Equal({-13778D, 0D, 0D, -13778D}, Figures(Sheet, "Surplus/Deficit", "C", "D", "E", "F"))
        End Using
    End Sub

    ''' <summary>Answers the month range dialog: months counted from April, in the year ending March 2026 unless told.</summary>
    Private Sub Months(FromMonth As Integer, ToMonth As Integer, Optional YearEnding As Integer = 2026)
        Boxes.Handle("DateRangeMth", Sub(f)
                                         Dim Range = DirectCast(f, DateRangeMth)
                                         Range.CmbFinYear.SelectedIndex = 2027 - YearEnding
                                         Range.FromMth.SelectedIndex = FromMonth
                                         Range.ToMth.SelectedIndex = ToMonth
                                         Range.CmdOkay.PerformClick()
                                     End Sub)
    End Sub

    ''' <summary>Answers the typed date range dialog.</summary>
    Private Sub Dates(FromDate As String, ToDate As String)
        Boxes.Handle("DateRange", Sub(f)
                                      Dim Range = DirectCast(f, DateRange)
                                      Range.TxtFrom.Text = FromDate
                                      Range.TxtTo.Text = ToDate
                                      Range.CmdOkay.PerformClick()
                                  End Sub)
    End Sub

    ''' <summary>
    ''' Answers the report options: the boxes named are ticked and the others cleared, except that
    ''' sub-totals stay ticked unless NoSubTotals is named; level 4. OK opens the print options in
    ''' turn, so it is clicked once this answer has returned.
    ''' </summary>
    Private Sub Options(Filter As String, Ticked As String, Optional Level As Integer = 4)
        Dim Names = Ticked.Split(" "c)
        Boxes.Handle(Filter, Sub(f)
                                 For Each Box In Descendants(f).OfType(Of CheckBox)
                                     Box.Checked = Names.Contains(Box.Name) Or (Box.Name = "ChkSubTot" And Not Names.Contains("NoSubTotals"))
                                 Next
                                 Descendants(f).OfType(Of ComboBox).Single().SelectedIndex = Level - 1
                                 Dim OK = Descendants(f).OfType(Of Button).Single(Function(B) B.Name = "Exit_Renamed")
                                 f.BeginInvoke(New Action(AddressOf OK.PerformClick))
                             End Sub)
    End Sub

    ''' <summary>Ticks the jobs or categories of these codes.</summary>
    Private Sub Tick(ParamArray Codes() As String)
        Boxes.Handle("FilterTickBoxes", Sub(f)
                                            Dim List = DirectCast(f, FilterTickBoxes).LstGroup
                                            For I = 0 To List.Items.Count - 1
                                                If Codes.Contains(List.Items(I).ToString().Split(" "c)(0)) Then List.SetItemChecked(I, True)
                                            Next
                                            DirectCast(f, FilterTickBoxes).Exit_Renamed.PerformClick()
                                        End Sub)
    End Sub

    ''' <summary>Chooses the report from its menu item and opens the workbook it saved.</summary>
    Private Function Run(Item As ToolStripMenuItem) As XLWorkbook
        Item.PerformClick()
        Return New XLWorkbook(Output)
    End Function

    ''' <summary>The first row whose account reads Name.</summary>
    Private Shared Function RowOf(Sheet As IXLWorksheet, Name As String) As IXLRow
        Return Sheet.RowsUsed().First(Function(R) R.Cell("B").GetString().Trim() = Name)
    End Function

    ''' <summary>The figures in these columns of the row (blank is 0).</summary>
    Private Shared Function Figures(Row As IXLRow, ParamArray Columns() As String) As Decimal()
        Return Columns.Select(Function(C) If(Row.Cell(C).IsEmpty(), 0D, CDec(Row.Cell(C).GetDouble()))).ToArray()
    End Function

    Private Shared Function Figures(Sheet As IXLWorksheet, Name As String, ParamArray Columns() As String) As Decimal()
        Return Figures(RowOf(Sheet, Name), Columns)
    End Function

    Private Shared Function Descendants(Parent As Control) As List(Of Control)
        Dim All As New List(Of Control)
        For Each Child As Control In Parent.Controls
            All.Add(Child)
            All.AddRange(Descendants(Child))
        Next
        Return All
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(Output)
    End Sub
End Class
