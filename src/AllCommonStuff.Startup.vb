' Sets up the process-wide state for a reporting program that reads accounting data through the
' MYOB AccountRight SDK and can write to Excel. AMod1_Startup chooses and creates the data
' folders, calls ReadINIFile, then calls LoadSystemDetails. LoadSystemDetails fills month tables,
' picks the API endpoint and credentials, sets country-specific tax wording, fills defaults for
' empty or out-of-range settings, and probes the installed Excel version. All results live in
' public module-level variables, so every other part of the program reads them after startup has
' run.
Imports System.Net.Http
Imports System.Runtime.Serialization.Json
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Services
Imports Newtonsoft.Json


Partial Module AllCommonStuff

#Region " Global Definitions "

        ' Excel Objects

        'colours in RGB format

        Public Address(6) As String

        'API Stuff

    Public APITokens As MYOBCloudTokens = Nothing
    ''' <summary>
    ''' Holds empty credentials until LoadSystemDetails rebuilds them from APIUserID and
    ''' APIPassword.
    ''' </summary>
    Public APICredentials As New CompanyFileCredentials("", "")

    Public APICompanyFileService As New CompanyFileService(APIConfig, Nothing, APITokens)

#End Region

#Region " Global declarations to pass report variables "

    Public ColumnType As String = ""
    ''' <summary>
    ''' Only the value "ON" makes LoadSystemDetails show its progress message boxes.
    ''' </summary>
    Public DebugMode As String = ""

        ' Identification Fields
    Public IDFDescr(26) As String

        Public iRslt As Short = 0

        Public AccountTypeNbr As Short = 0

        Public ActivitySub As Short = 0
        Public AllEntries As Short = 0
        Public FmtStr As String = ""
        Public FranchiseeSub As Short = 0

        Public MaxAcSub As Short = 0
        Public MaxActivitySub As Short = 0
        Public MaxArySub As Integer = 0
        Public MaxCardSub As Short = 0
        Public MaxCashSub As Short = 0
        Public MaxCatgySub As Short = 0
        Public MaxCustSub As Short = 0
        Public MaxPersSub As Short = 0
    Public MaxExchSub As Short = 0
    Public MaxFranchiseeSub As Short = 0
        Public MaxGroupSub As Short = 0
        Public MaxInvceSub As Short = 0
        Public MaxItemSub As Integer = 0
        Public MaxJobSub As Short = 0
        Public MaxListSub As Short = 0
        Public MaxCustListSub1 As Short = 0
        Public MaxCustListSub2 As Short = 0
        Public MaxCustListSub3 As Short = 0
        Public MaxSupplListSub1 As Short = 0
        Public MaxSupplListSub2 As Short = 0
        Public MaxSupplListSub3 As Short = 0
        Public MaxItemListSub1 As Short = 0
        Public MaxItemListSub2 As Short = 0
        Public MaxItemListSub3 As Short = 0
        Public MaxServiceSub As Short = 0

        ''' <summary>
        ''' Month arrays are used from index 1 to 12, so element 0 stays unused and Mths(3) is
        ''' "Mar".
        ''' </summary>
        Public Months(12) As String
        Public Mths(12) As String
        Public MthDays(12) As Short

        Public Printer As New Printer

        Public ReportCompany As String = ""
        Public ReportDate As String = ""
        Public ReportMonth As String = ""
        Public ReportFile As String = ""
        Public ReportOutputType As String = ""
        Public ReportOrientation As String = ""
        Public ReportPath As String = ""
        Public RptNo As String = ""
        Public RptName As String = ""
        Public SKVersionType As String = ""
        Public SalesPersonJob As String = ""
        Public SelectedListName As String = ""
        Public SelectedListText As String = ""

        ''' <summary>
        ''' Parallel arrays of 21 slots, indexes 0 to 20, where the same index describes one linked
        ''' currency across every array.
        ''' </summary>
        Public LinkedCurrID(20) As Integer
        Public LinkedCurrCode(20) As String
        Public LinkedCurrName(20) As String
        Public LinkedCurrRate(20) As Double
        Public LinkedCurrSymbol(20) As String
        Public LinkedCurrDtrsAcID(20) As Integer
        Public LinkedCurrDtrsAcUID(20) As String
        Public LinkedCurrCtrsAcID(20) As Integer
        Public LinkedCurrCtrsAcUID(20) As String
        Public LinkedCurrDtrsAdjAcID(20) As Integer
        Public LinkedCurrDtrsAdjAcUID(20) As String
        Public LinkedCurrCtrsAdjAcID(20) As Integer
        Public LinkedCurrCtrsAdjAcUID(20) As String

        Public sArrayType As String = ""
        Public sCrtItemUID As String = ""
        Public sCrtJobCode As String = ""
        Public sFlipFrom As String = ""
        Public sFlipTo As String = ""

        Public sFromYM As String = ""
        Public sFromYYMM As String = ""
        Public sToYYMM As String = ""
        Public sInDate As String = ""
        Public sOutDate As String = ""
        Public sReportType As String = ""
        Public sWeekEnded As String = ""
        Public sCrtTaxCode As String = ""
        Public sJobCatFlag As String = ""
        Public sRegKey As String = ""
        Public sX As String = ""
        Public sX1 As String = ""
        Public sX2 As String = ""
        Public sX3 As String = ""
        Public sX4 As String = ""
        Public sXA1 As String = ""
        Public sXA2 As String = ""
        Public sXA3 As String = ""
        Public sXAcCode As String = ""
        Public sXCardName As String = ""
        Public sXCatgyCode As String = ""
        Public sXCust As String = ""
        Public sXComment As String = ""
        Public sXCurrCode As String = ""
        Public sXCurrName As String = ""
        Public sXCurrSymbol As String = ""
        Public sXCustName As String = ""
        Public sXDate As String = ""
        Public sXDay As String = ""

        Public TotActivitySub As Short = 0
        Public TotArySub As Integer = 0
        Public TotCardSub As Short = 0
        Public TotCashSub As Short = 0
        Public TotCatgySub As Short = 0
        Public TotCustSub As Short = 0
        Public TotPersSub As Short = 0
        Public TotExchSub As Short = 0
        Public TotFranchiseeSub As Short = 0
        Public TotGroupSub As Short = 0
        Public TotInvceSub As Integer = 0
        Public TotInvItems As Short = 0
        Public TotItems As Short = 0
    Public TotItemSub As Integer = 0
    Public TotJobs As Short = 0
        Public TotJobSub As Short = 0
        Public TotLocnSub As Short = 0
        Public TotMainAcSub As Short = 0
        Public TotMainActSub As Short = 0
        Public TotMainCrdSub As Short = 0
        Public TotMainItemSub As Integer = 0
        Public TotMainJobSub As Short = 0
        Public TotPriceSub As Short = 0
        Public TotPurchSub As Short = 0
        Public TotCost As Decimal = 0
        Public TotServiceSub As Short = 0

#End Region

    Public Sub AMod1_Startup()
        On Error GoTo ErrorHandler

        ' Shortens the WinVer text to a compact name, so "Microsoft Windows XP Professional"
        ' becomes "XP".
        WindowsVersion = WinVer()
        If InStr(WindowsVersion, "XP") > 0 Then
            WindowsVersion = "XP"
        End If
        If InStr(WindowsVersion, "Vista") > 0 Then
            WindowsVersion = "Vista"
        End If
        ' Mid from position 10 keeps the space after "Microsoft", so "Microsoft Windows 10"
        ' becomes " Windows 10".
        If Left(WindowsVersion, 9) = "Microsoft" Then
            WindowsVersion = Mid(WindowsVersion, 10)
        End If

        ' On XP or Vista, or when the shared sX already holds "Use AppFolder", data stays beside
        ' the executable. Otherwise a CharityReports folder under the all-users application data
        ' path is used.
        If WindowsVersion = "XP" Or WindowsVersion = "Vista" Or sX = "Use AppFolder" Then
            ProgramDataFolder = My.Application.Info.DirectoryPath
            UsingProgramDataFolder = False
        Else
            ProgramDataFolder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CharityReports")
            UsingProgramDataFolder = True
        End If

        ' The folder is only created for the common-data case, because the executable's own
        ' directory already exists.
        If UsingProgramDataFolder Then
            If Not DirExists(ProgramDataFolder) Then
                MkDir(ProgramDataFolder)
            End If
        End If

        ' WinFileCache is always placed under the all-users application data path, whatever the
        ' Windows version.
        ProgramFileFolder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "WinFileCache")
        If Not DirExists(ProgramFileFolder) Then
            MkDir(ProgramFileFolder)
        End If

        ' LoadSystemDetails only replaces empty or out-of-range settings, so values set by
        ' ReadINIFile take precedence over its defaults.
        ReadINIFile()
        LoadSystemDetails()
        SideKickMode = -1
        Exit Sub

ErrorHandler:
        ' GError maps the error number to an action. "R" retries the failing line, "RN" skips it,
        ' and any other result leaves the sub.
        sTxt = GError(Err.Number)
        If sTxt = "R" Then Resume
        If sTxt = "RN" Then Resume Next
    End Sub

    Public Sub LoadSystemDetails()
        RunMode = "Demo"
        CrLf = vbCrLf

        Mths(1) = "Jan"
        Mths(2) = "Feb"
        Mths(3) = "Mar"
        Mths(4) = "Apr"
        Mths(5) = "May"
        Mths(6) = "Jun"
        Mths(7) = "Jul"
        Mths(8) = "Aug"
        Mths(9) = "Sep"
        Mths(10) = "Oct"
        Mths(11) = "Nov"
        Mths(12) = "Dec"

        Months(1) = "January"
        Months(2) = "February"
        Months(3) = "March"
        Months(4) = "April"
        Months(5) = "May"
        Months(6) = "June"
        Months(7) = "July"
        Months(8) = "August"
        Months(9) = "September"
        Months(10) = "October"
        Months(11) = "November"
        Months(12) = "December"

        MthDays(1) = 31
        ' February is 28 here and becomes 29 below when the current calendar year is a leap year.
        ' It does not depend on the report year.
        MthDays(2) = 28
        MthDays(3) = 31
        MthDays(4) = 30
        MthDays(5) = 31
        MthDays(6) = 30
        MthDays(7) = 31
        MthDays(8) = 31
        MthDays(9) = 30
        MthDays(10) = 31
        MthDays(11) = 30
        MthDays(12) = 31

        YY = CShort(DateTime.Now.Year)
        If DateTime.IsLeapYear(YY) Then MthDays(2) = 29

        AllowAPI = True
        If MYOBInterface = "" Then MYOBInterface = "API"
        If APILocation = "" Then APILocation = "L"

        ' "L" targets a local server and "N" uses the URL in APIConfigText. Any other value,
        ' including an unknown one, is forced to "C" and set up for the cloud.
        If APILocation = "L" Then
            APIConfig = New ApiConfiguration("http://localhost:8080/accountright")
        ElseIf APILocation = "N" Then
            APIConfig = New ApiConfiguration(APIConfigText)
            Try
                ' Swaps the "localhost" host in the company file's URI for APIServerName. If
                ' APIDataFile or its Uri is Nothing, or the new text is not a valid URI, the
                ' exception is swallowed and the Uri keeps its old value.
                APIDataFile.Uri = New Uri(APIDataFile.Uri.AbsoluteUri.Replace("localhost", APIServerName))
            Catch am As Exception
            End Try
        Else
            APILocation = "C"
            My.Forms.DataSource.DS_SetupCloudAPIConfig()
        End If

        If APIUserID = "" Then APIUserID = "Administrator"
        ' Replaces the empty credentials created at module load, with "Administrator" as the
        ' default user.
        APICredentials = New CompanyFileCredentials(APIUserID, APIPassword)

        APIKey = "YOUR_API_KEY"
        APISecret = "YOUR_API_SECRET"

        If DebugMode = "ON" Then MsgBox("Checking settings")

        sX = ReportCompany
        sX1 = UserKey
        sX = MYOBInterface
        N = IniFileLinesAssigned
        N = ShowFiles

        ' A FirstMonth outside 1 to 12 becomes 4. UseCalendarYear then overrides the reporting
        ' start with 1, so FirstMonth 0 with a financial year gives FirstMonthForReporting 4.
        If FirstMonth < 1 Or FirstMonth > 12 Then FirstMonth = 4
        If UseCalendarYear Then
            FirstMonthForReporting = 1
        Else
            FirstMonthForReporting = FirstMonth
        End If

        If JobDefinition = "" Then JobDefinition = "Jobs"
        ' A plural ending in "s" or "S" loses its last letter, so "Jobs" gives "Job". Other
        ' endings leave SingleJobDefinition as it was.
        sX = UCase(Right(JobDefinition, 1))
        If sX = "S" Then SingleJobDefinition = Left(JobDefinition, Len(JobDefinition) - 1)

        If Underline < 1 Then Underline = 2
        If My.Forms.Preferences.LabelOrientation = "" Then My.Forms.Preferences.LabelOrientation = "P"
        If LblEject = "" Then LblEject = "ON"

        SubTotalsOnly = 0
        TaxCodesRead = False

        SupplierTerm = "Supplier "
        ' Countries not listed keep whatever GSTName already held. USA also switches SupplierTerm,
        ' and both terms keep a trailing space for joining with following text.
        If UserCountry = "NZ" Or UserCountry = "AUS" Or UserCountry = "MY" Or UserCountry = "SG" Then GSTName = "GST"
        If UserCountry = "UK" Then GSTName = "VAT"
        If UserCountry = "USA" Then
            GSTName = "TAX"
            SupplierTerm = "Vendor "
        End If

        ' The help file name is appended directly to FixPath's result with no separator added
        ' here.
        AppHelpFile = FixPath(My.Application.Info.DirectoryPath) & "CRMHelp.CHM"
        sCeasePrinting = "Printing ceased for unregistered version"

        ' Clears the loaded flags and list counters so that custom lists, balance sheet accounts
        ' and full item data are read again after a reload.
        CustomListsCustomerLoaded = False
        CustomListsSupplierLoaded = False
        CustomListsItemLoaded = False
        ShowFiles = 0
        TotListSub = 0
        MaxListSub = 0
        MaxCustListSub1 = 0
        MaxCustListSub2 = 0
        MaxCustListSub3 = 0
        MaxSupplListSub1 = 0
        MaxSupplListSub2 = 0
        MaxSupplListSub3 = 0
        MaxItemListSub1 = 0
        MaxItemListSub2 = 0
        MaxItemListSub3 = 0
        BSAcsLoaded = False
        EventItems = 20
        FullItemsRead = False
        isEnterprise = False

        ' Two background colours given as red, green and blue parts from 0 to 255. The second set
        ' has equal parts, which makes a light grey.
        RGBC1 = 215
        RGBC2 = 238
        RGBC3 = 238
        RGBVLG1 = 240
        RGBVLG2 = 240
        RGBVLG3 = 240

        RegNbr.LockTest = 0
        sX = SKVersionType

        If DebugMode = "ON" Then MsgBox("Testing Excel")
        Okay = True
        If DontOPenExcel Then
            Excel2003 = False
        Else
            ' Starts Excel only long enough to read its version and then quits it, so no Excel
            ' process is left running.
            Try
                N = 12345
                Excel2003 = True
                XLAPP = New Excel.Application
                sX = XLAPP.Version
                ' Val reads the major version from the first two characters, so "16.0" gives 16
                ' and clears Excel2003, while "11.0" gives 11 and keeps it True.
                If Val(Left(sX, 2)) >= 12 Then Excel2003 = False
                XLAPP.Quit()
                XLAPP = Nothing
            Catch ex As Exception
                ' Okay reports the failure to the caller. Excel2003 stays True if the failure came
                ' after it was set.
                MsgBox("An error has occurred when testing Excel")
                Okay = False
                ' An Excel started before the failure is closed as well, if it still answers.
                Try
                    If XLAPP IsNot Nothing Then XLAPP.Quit()
                Catch
                End Try
                XLAPP = Nothing
            End Try
        End If

        ' Fixed field widths for the full customer name, item code and item name.
        FullCustNameLen = 52
        FullItemCodeLen = 30
        FullItemNameLen = 30

        If DebugMode = "ON" Then MsgBox("Going to Main Form")
    End Sub

End Module
