Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms
Imports ClosedXML.Excel

''' <summary>
''' Answers the program's message boxes and dialogs while a test runs, as a user would, and keeps the
''' message boxes' texts. A test makes one around the code that may ask, tells it how to answer each
''' dialog (by the form's class name), and disposes of it at the end.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    Private ReadOnly Handlers As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly Answered As New HashSet(Of Form)
    Private WithEvents Watch As New Timer With {.Interval = 50}

    Public Sub New(Optional Answer As DialogResult = DialogResult.OK)
        Me.Answer = Answer
        Watch.Start()
    End Sub

    ''' <summary>Each time a form of this class comes up, Handler fills it in and closes it.</summary>
    Public Sub Handle(FormName As String, Handler As Action(Of Form))
        Handlers(FormName) = Handler
    End Sub

    Private Sub Watch_Tick(sender As Object, e As EventArgs) Handles Watch.Tick
        Answered.RemoveWhere(Function(Shown) Not Shown.Visible)
        For Each Shown As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not Shown.Visible Or Answered.Contains(Shown) Then Continue For
            If Shown.GetType().Name = "MessageBoxForm" Then
                Texts.Add(CStr(Shown.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Shown)))
                Shown.DialogResult = Answer
            ElseIf Handlers.ContainsKey(Shown.GetType().Name) Then
                Answered.Add(Shown)
                ' Answered after this tick, so that a dialog the answer opens is answered too
                ' (the timer does not tick again while its handler runs).
                Dim Handler = Handlers(Shown.GetType().Name)
                Shown.BeginInvoke(New MethodInvoker(Sub() Handler(Shown)))
            End If
        Next
    End Sub

    Public Function Said(Part As String) As Boolean
        Return Texts.Any(Function(Text) Text.Contains(Part))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Watch.Stop()
        Watch.Dispose()
    End Sub
End Class

Friend Module Program
    ''' <summary>The program's default form instances, as its own code reaches them.</summary>
    Public ReadOnly Property Forms As Global.CharityReports.My.MyProject.MyForms
        Get
            Return Global.CharityReports.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>
    ''' Starts the program's settings and connects to a sample company file as the connection
    ''' dialog does. Returns whether the company was read.
    ''' </summary>
    Public Function Connect(CompanyName As String, Password As String) As Boolean
        AMod1_Startup()
        APILocation = "L"
        Forms.DataSource.SetUpCompanyFileService()
        APIDataFile = APICompanyFileService.GetRange().First(Function(File) File.Name = CompanyName)
        APIUserID = "Administrator"
        APIPassword = Password
        APICredentials = New MYOB.AccountRight.SDK.CompanyFileCredentials(APIUserID, APIPassword)
        Dim GotCompanyInfo As Boolean
        Forms.DataSource.MakeAPIConnection(GotCompanyInfo)
        Return GotCompanyInfo
    End Function

    ''' <summary>The folder of the program, where the build puts the seed report code files.</summary>
    Public ReadOnly BesideTheProgram As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar

    ''' <summary>
    ''' Connects to the company file, sets Preferences to the tier, stand-alone, with a last year
    ''' column, makes the tier's map through Maintenance and names the seed report code file. Gives
    ''' the output folder.
    ''' </summary>
    Public Function SetUpTier(Tier As Short, Company As String, Password As String) As String
        Dim Folder = Path.Combine(Path.GetTempPath(), "CharityReportsTests-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Folder)
        Using Boxes As New Dialogs
            Assert.True(Connect(Company, Password))
            TierLevel = Tier
            DataSourceFileType = "MYOB"
            ReportOutputType = "StandAlone"
            IncludeLastYear = True
            IncludeJournals = 0
            IncludeDetails = False
            DatefromKeys = False
            ShowMapCodes = True
            LeaveExcelClosed = True
            If Tier = 3 Then
                MapFileTier3Path = Folder : MapFileTier3Name = "MAP.XLSX"
            Else
                MapFileTier4Path = Folder : MapFileTier4Name = "MAP.XLSX"
            End If
            Boxes.Handle("FilterCreateMapFile", Sub(F) Press(F, "CmdOkay"))
            SysCreateMYOBMapFile.CreateMapFile()
        End Using
        Assert.True(File.Exists(Folder & "MAP.XLSX"))
        ReportCodePath = BesideTheProgram
        ReportCodeName = "NFP-Report-Codes-Tier" & Tier & ".xlsx"
        MapCodesHaveBeenRead = False
        MapFileHasBeenRead = False
        Return Folder
    End Function

    ''' <summary>
    ''' Answers a statement's dialogs as a user would: the report files as set, an Excel file left
    ''' closed, the months counted from April (0) of the year ending March 2026.
    ''' </summary>
    Public Function AnswerTheStatementsDialogs(FromMonth As Integer, ToMonth As Integer) As Dialogs
        Dim Boxes As New Dialogs
        Boxes.Handle("FilterReportFile", Sub(F) Press(F, "Exit_Renamed"))
        Boxes.Handle("PrintOptions", Sub(F)
                                         CType(Find(F, "OptExcel"), RadioButton).Checked = True
                                         CType(Find(F, "ChkLeaveClosed"), CheckBox).Checked = True
                                         Press(F, "CmdOkay")
                                     End Sub)
        Boxes.Handle("DateRangeMth", Sub(F)
                                         CType(Find(F, "CmbFinYear"), ComboBox).SelectedIndex = 1
                                         CType(Find(F, "FromMth"), ComboBox).SelectedIndex = FromMonth
                                         CType(Find(F, "ToMth"), ComboBox).SelectedIndex = ToMonth
                                         Press(F, "CmdOkay")
                                     End Sub)
        Return Boxes
    End Function

    ''' <summary>Runs a statement from its menu handler, its dialogs answered, and checks that it wrote its file.</summary>
    Public Sub WriteStatement(Handler As String, Optional FromMonth As Integer = 0, Optional ToMonth As Integer = 11)
        Using Boxes = AnswerTheStatementsDialogs(FromMonth, ToMonth)
            ClickMenu(Handler)
            Assert.True(Boxes.Said("An Excel file has been created"))
        End Using
    End Sub

    ''' <summary>The main form's handler of a menu item, as a click on it runs it.</summary>
    Public Sub ClickMenu(Handler As String)
        GetType(Main_Form).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).Invoke(Forms.Main_Form, {Nothing, EventArgs.Empty})
    End Sub

    Public Function Find(F As Form, Name As String) As Control
        Return F.Controls.Find(Name, True).First()
    End Function

    Public Sub Press(F As Form, Name As String)
        CType(Find(F, Name), Button).PerformClick()
    End Sub

    ''' <summary>The this year and last year amounts (columns D and E) by the description in column B.</summary>
    Public Function ReadStatement(FileName As String) As Dictionary(Of String, Decimal())
        Dim Rows As New Dictionary(Of String, Decimal())
        Using Book As New XLWorkbook(FileName)
            For Each Row In Book.Worksheet(1).RowsUsed()
                Dim ThisYear = Row.Cell("D")
                If ThisYear.DataType = XLDataType.Number Or Decimal.TryParse(ThisYear.GetString(), NumberStyles.Number, CultureInfo.InvariantCulture, Nothing) Then
                    Rows(Row.Cell("B").GetString()) = {Amount(ThisYear), Amount(Row.Cell("E"))}
                End If
            Next
        End Using
        Return Rows
    End Function

    Public Function Amount(Cell As IXLCell) As Decimal
        If Cell.IsEmpty() Then Return 0D
        If Cell.DataType = XLDataType.Number Then Return CDec(Cell.GetDouble())
        Return Decimal.Parse(Cell.GetString(), NumberStyles.Number, CultureInfo.InvariantCulture)
    End Function
End Module
