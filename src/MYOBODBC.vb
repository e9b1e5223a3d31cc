''' <summary>
''' Reads company-level settings from an AccountRight company file through the MYOB AccountRight SDK
''' and stores them in shared AllCommonStuff and CompanyInfo fields. GetCompanyInformation runs
''' first: it sets APIFileUID, CompanyFileName and UserCountry, which CheckRegistration and the tax
''' code loaders then read. CheckRegistration keeps a per-install text list of licensed file UIDs
''' and sets the run mode from the user key and that list. ReadLinkedAccounts and ReadTaxCodes fill
''' account codes and parallel tax arrays, advancing the shared RecCount progress count. The module
''' also holds a reversible per-character text cipher, a locale string reader and a WOW64 check.
''' </summary>
Module MYOBODBC
    ''' <summary>
    ''' Is64bit uses GetModuleHandle and GetProcAddress to look up IsWow64Process by name, so that
    ''' function is only called where kernel32 exports it.
    ''' </summary>
    Private Declare Function GetProcAddress Lib "kernel32" (ByVal hModule As Integer, ByVal lpProcName As String) As Integer
    Private Declare Function GetModuleHandle Lib "kernel32" Alias "GetModuleHandleA" (ByVal lpModuleName As String) As Integer
    Private Declare Function GetCurrentProcess Lib "kernel32" () As Integer
    Private Declare Function IsWow64Process Lib "kernel32" (ByVal hProc As Integer, ByRef bWow64Process As Boolean) As Integer
    Declare Function GetSystemDefaultLCID Lib "kernel32" () As Integer
    ''' <summary>
    ''' GetLocaleString passes a preallocated string buffer. The ANSI call writes the value into it
    ''' and returns the character count, including the terminating null.
    ''' </summary>
    Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As String, ByVal cchData As Integer) As Integer
    Declare Function SetLocaleInfo Lib "kernel32" Alias "SetLocaleInfoA" (ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As String) As Integer
    Public Const LOCALE_SSHORTDATE = &H1F                   ' short date format string
    Public Const LOCALE_SYSTEM_DEFAULT = &H400
    Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Object) As Integer
    Const WM_SETTINGCHANGE = 26
    Const HWND_BROADCAST = 65535
    Public Windows64Bit As Boolean
    '---------------------------------------------------------------------
    '  Declare any public variables
    '---------------------------------------------------------------------

    Public ConnectError, SwitchedToDemo As Short
    Dim LoginMessage As Boolean
    ''' <summary>
    ''' One-based list of company file UIDs read from CRFilesUID.Txt. Index 0 is not used, and
    ''' CheckRegistration sizes the list to MaxNbrfiles.
    ''' </summary>
    Private AryFileUID() As String
    ''' <summary>
    ''' These fields hold the current tax code's values while ReadTaxCodes hands them to the Load
    ''' routines, which copy them into the shared LinkedGST arrays. Each pass of the tax code loop
    ''' overwrites sTaxCode, sCollUID and sPaidUID.
    ''' </summary>
    Private CollID As Integer
    Private PaidID As Integer
    Private sCollUID As String
    Private sPaidUID As String
    Private sTaxCode As String
    Public gdbMYOBConnection As New ADODB.Connection
    Private rstSalesRecordset As ADODB.Recordset = Nothing
    Private rstSaleLinesRecordset As ADODB.Recordset = Nothing
    Private rstTableRecordset As ADODB.Recordset = Nothing
    Private rstRecordset As ADODB.Recordset = Nothing

    ''' <summary>
    ''' Sets the run mode from the user key, then checks the current company file's UID against the
    ''' licensed-file list. While the list has room, the user may add the file. It reads APIFileUID
    ''' and CompanyFileName, so GetCompanyInformation must have filled them first.
    ''' </summary>
    Public Sub CheckRegistration()

        AllCommonStuff.sX = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & My.Application.Info.Version.Build & My.Application.Info.Version.MinorRevision

        AllCommonStuff.SKVersionNbr = CSng(Val(AllCommonStuff.sX))
        AllCommonStuff.SKVersionType = ""       ' Charity Reports is no longer supporting Basis
        AllCommonStuff.SKReport1 = 0            ' not using standard function that checks Reports
        AllCommonStuff.SKReport2 = 0            ' not using standard function that checks Reports
        AllCommonStuff.RegOkay = 0
        ' With an empty key, ValidateKey is not called and RegOkay stays 0, which leads to Demo
        ' mode below.
        If AllCommonStuff.UserKey <> "" Then
            RegNbr.TestKey = AllCommonStuff.UserKey
            RegNbr.ValidateKey()
        End If
        If AllCommonStuff.RegOkay Then
            ' A PreReg mode set earlier is kept rather than replaced by Reg.
            If AllCommonStuff.RunMode <> "PreReg" Then AllCommonStuff.RunMode = "Reg"
        Else
            AllCommonStuff.RunMode = "Demo"
            AllCommonStuff.UserName = "Unregistered"
        End If

        ' Creating an empty file first lets the Input open below succeed on the first run. The
        ' read loop then reads no lines and NbrFiles stays 0.
        If Not AllCommonStuff.FileExists(AllCommonStuff.FixPath(AllCommonStuff.ProgramFileFolder) & "CRFilesUID.Txt", AllCommonStuff.GotError) Then
            FileOpen(1, AllCommonStuff.FixPath(AllCommonStuff.ProgramFileFolder) & "CRFilesUID.Txt", OpenMode.Output)
            FileClose(1)
        End If
        ' File number 1 is fixed, so no other file may be open on that number while this sub runs.
        FileOpen(1, AllCommonStuff.FixPath(AllCommonStuff.ProgramFileFolder) & "CRFilesUID.Txt", OpenMode.Input)
        AllCommonStuff.NbrFiles = 0
        ' Indexes 1 to MaxNbrfiles are used. Lines past that limit are still counted in NbrFiles
        ' but not stored.
        ReDim AryFileUID(AllCommonStuff.MaxNbrfiles)
        Do While EOF(1) = False
            AllCommonStuff.sX = LineInput(1)
            ' Len is taken once when the loop starts. After the first comma cuts the line, later
            ' positions lie past the new end and Mid returns nothing. Only the text before the
            ' first comma survives, so "abc,Company" gives "abc".
            For AllCommonStuff.I = 1 To Len(AllCommonStuff.sX)
                If Mid(AllCommonStuff.sX, AllCommonStuff.I, 1) = "," Then
                    AllCommonStuff.sX = Left(AllCommonStuff.sX, AllCommonStuff.I - 1)
                End If
            Next
            AllCommonStuff.NbrFiles = AllCommonStuff.NbrFiles + 1
            If AllCommonStuff.NbrFiles <= AllCommonStuff.MaxNbrfiles Then
                AryFileUID(AllCommonStuff.NbrFiles) = AllCommonStuff.sX
            End If
        Loop
        AllCommonStuff.Okay = False
        ' Math.Min keeps the search inside the stored entries when the file holds more lines than
        ' the licence allows.
        For AllCommonStuff.I = 1 To Math.Min(AllCommonStuff.NbrFiles, AllCommonStuff.MaxNbrfiles)
            If AryFileUID(AllCommonStuff.I) = AllCommonStuff.APIFileUID Then
                AllCommonStuff.Okay = True
            End If
        Next
        FileClose(1)
        ' A matching UID leaves the run mode set above unchanged.
        If AllCommonStuff.Okay = True Then Exit Sub

        ' When the file holds more lines than MaxNbrfiles, neither branch runs. The sub then ends
        ' without a message and the file is not added.
        If AllCommonStuff.NbrFiles = AllCommonStuff.MaxNbrfiles Then
            AllCommonStuff.sTxt = "You have reached the maximum number of data files in your licence." & vbNewLine
            AllCommonStuff.sTxt = AllCommonStuff.sTxt & "Please contact info@reports.example and request more data files."
            AllCommonStuff.N = MsgBox(AllCommonStuff.sTxt, , "File limit reached")
        Else
            If AllCommonStuff.NbrFiles < AllCommonStuff.MaxNbrfiles Then
                AllCommonStuff.sTxt = "Do you want to add this MYOB file to the valid files in your licence."
                AllCommonStuff.N = MsgBox(AllCommonStuff.sTxt, MsgBoxStyle.YesNo, "Add this file")
                ' Declining switches to Demo mode even if the key validated above.
                If AllCommonStuff.N = vbNo Then
                    AllCommonStuff.RunMode = "Demo"
                    AllCommonStuff.UserName = "Unregistered"
                    Exit Sub
                End If
                AllCommonStuff.NbrFiles = AllCommonStuff.NbrFiles + 1
                AryFileUID(AllCommonStuff.NbrFiles) = AllCommonStuff.APIFileUID
                ' The whole list is rewritten rather than appended. Each line is written as a UID,
                ' a comma and the first 10 characters of the current CompanyFileName; only the
                ' part before the comma is read back above.
                FileOpen(1, AllCommonStuff.FixPath(AllCommonStuff.ProgramFileFolder) & "CRFilesUID.Txt", OpenMode.Output)
                For AllCommonStuff.I = 1 To AllCommonStuff.NbrFiles
                    PrintLine(1, AryFileUID(AllCommonStuff.I) & "," & Left(AllCommonStuff.CompanyFileName, 10))
                Next
                FileClose(1)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Connects to the company file chosen by APILocation and reads three things: the accounting
    ''' properties, the matching entry in the company file list, and the company record. From these
    ''' it fills AllCommonStuff with year, file type, name, address, contact and country data, then
    ''' checks the short date pattern. GotCompanyInfo becomes True only when the end is reached.
    ''' Each failure path shows a message and returns early; most of them also set Okay to False.
    ''' </summary>
    Public Sub GetCompanyInformation(ByRef GotCompanyInfo As Boolean)
        AllCommonStuff.TableError = False
        GotCompanyInfo = False
        AllCommonStuff.RecCount = 0 ' start the count - this section will be only about 4 or 5% of the processing.
        If AllCommonStuff.NewDataSource Then
            ' Maximum 4 matches the RecCount steps below: accounting properties, company file
            ' list, company record, and one more step when APIDriver is set.
            Progress.PBar.Minimum = 0
            Progress.PBar.Maximum = 4
            Progress.PBar.Value = 0
            Progress.Text = "Reading Company details ..."
            Progress.Show()
            AllCommonStuff.ProgressShowing = True
        End If

        ' first do <accountingProperties> record - only have to read ONE <accountingProperties> record
        Dim AccountingPropertiesSrv As New MYOB.AccountRight.SDK.Services.GeneralLedger.AccountingPropertiesService(AllCommonStuff.APIConfig, Nothing, Nothing)
        Dim AccountingProperties As MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.AccountingProperties = Nothing ' list of acounting properties

        ' Local and network files get a service with no tokens; only the cloud branch passes
        ' APITokens.
        If AllCommonStuff.APILocation = "L" Then ' local file
            AccountingPropertiesSrv = New MYOB.AccountRight.SDK.Services.GeneralLedger.AccountingPropertiesService(AllCommonStuff.APIConfig, Nothing, Nothing)
        End If

        If AllCommonStuff.APILocation = "N" Then ' convert localhost to local server name
            ' The text localhost in the file URI is replaced with APIServerName before the service
            ' is rebuilt, so the request goes to the named server.
            AllCommonStuff.APIDataFile.Uri = New Uri(AllCommonStuff.APIDataFile.Uri.AbsoluteUri.Replace("localhost", AllCommonStuff.APIServerName))
            AccountingPropertiesSrv = New MYOB.AccountRight.SDK.Services.GeneralLedger.AccountingPropertiesService(AllCommonStuff.APIConfig, Nothing, Nothing)
        End If

        If AllCommonStuff.APILocation = "C" Then ' read from the cloud
            DataSource.DS_SetupCloudAPIConfig()
            ' DS_SetupCloudAPIConfig is expected to set APITokens. If it stays Nothing, the sub
            ' returns with GotCompanyInfo False and makes no service call.
            If AllCommonStuff.APITokens Is Nothing Then
                MsgBox("Unable to connect to cloud file", , "MYOB Connection")
                Return
            End If
            AccountingPropertiesSrv = New MYOB.AccountRight.SDK.Services.GeneralLedger.AccountingPropertiesService(AllCommonStuff.APIConfig, Nothing, AllCommonStuff.APITokens)
        End If
        Dim AccountingPropertiesPage As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.AccountingProperties) = Nothing
        Try
            AccountingPropertiesPage = AccountingPropertiesSrv.GetRange(AllCommonStuff.APIDataFile, "", AllCommonStuff.APICredentials, Nothing)
            ' APIFileUID is set only after a successful read. It is compared below against the
            ' company file list, and later against the licensed-file list in CheckRegistration.
            AllCommonStuff.APIFileUID = AllCommonStuff.APIDataFile.Id.ToString
            AllCommonStuff.N = CInt(AccountingPropertiesPage.Count.Value)
        Catch Ex As Exception
            ' The status code is found only by searching the inner exception's message text. A 501
            ' is reported as a version mismatch, a 401 as bad credentials, and anything else with
            ' the outer message.
            If Ex.InnerException IsNot Nothing AndAlso Ex.InnerException.Message.Contains("501") Then
                AllCommonStuff.sX = "This file version is not compatible with your computer's version of MYOB." & vbNewLine
            ElseIf Ex.InnerException IsNot Nothing AndAlso Ex.InnerException.Message.Contains("401") Then
                AllCommonStuff.sX = "Invalid Username or Password. Please try again."
            Else
                AllCommonStuff.sX = "Unable to read the company file." & vbNewLine & Ex.Message
            End If
            AllCommonStuff.iMsgR = MsgBox(AllCommonStuff.sX, , "MYOB Connection")
            AllCommonStuff.Okay = False
            Return
        End Try

        ' Each item overwrites the year values, so if several items came back the last one would
        ' win.
        For Each AccountingPropertie In AccountingPropertiesPage.Items ' there is only one record in this collection
            AccountingProperties = AccountingPropertie
            AllCommonStuff.CurrentYear = AccountingProperties.CurrentFinancialYear
            AllCommonStuff.LastMonthInYear = AccountingProperties.LastMonthFinancialYear
            ' A last month of 6 gives a first month of 7, and a last month of 12 wraps to 1.
            AllCommonStuff.FirstMonth = AllCommonStuff.LastMonthInYear + 1
            If AllCommonStuff.FirstMonth = 13 Then
                AllCommonStuff.FirstMonth = 1
            End If
        Next
        AllCommonStuff.RecCount = AllCommonStuff.RecCount + 1 ' count this record
        If AllCommonStuff.NewDataSource Then
            Progress.PBar.Value = AllCommonStuff.RecCount
            Application.DoEvents()
        End If


        ' this section gets the Company File from the list of SubscribedCompany Files
        AllCommonStuff.APICompanyFileService = New MYOB.AccountRight.SDK.Services.CompanyFileService(AllCommonStuff.APIConfig, Nothing, AllCommonStuff.APITokens)
        ' the Main Data Source is setup with AllComandStuff.APIConfig and AllCommonStuff.APITokens for OKTA
        DataSource.SetUpCompanyFileService() ' changes to Company File Service
        ' the CompanyFile Collection is obtained here

        Dim CompanyFilePage As MYOB.AccountRight.SDK.Contracts.CompanyFile()
        Try
            ' Expanding Subscription asks the service to include each file's subscription details
            ' in the same response; the product checks below read them.
            CompanyFilePage = AllCommonStuff.APICompanyFileService.GetRange("?$expand=Subscription")
            For Each ListedFile As MYOB.AccountRight.SDK.Contracts.CompanyFile In CompanyFilePage

                ' APIFile is overwritten by every listed file, so when nothing matches it holds
                ' the last file in the list.
                AllCommonStuff.APIFile = ListedFile

                AllCommonStuff.sX2 = AllCommonStuff.APIFile.Id.ToString
                ' Files are matched by comparing GUIDs as strings. When no file matches, the name,
                ' product and type fields keep their previous values.
                If AllCommonStuff.sX2 = AllCommonStuff.APIFileUID Then ' found the Company File
                    AllCommonStuff.CompanyFileUID = AllCommonStuff.sX2 ' Company file GUID
                    AllCommonStuff.CompanyFileName = AllCommonStuff.APIFile.Name ' Company File Name
                    AllCommonStuff.CompanyFileProduct = AllCommonStuff.APIFile.ProductLevel.Name.ToString
                    AllCommonStuff.CompanyFileVersion = AllCommonStuff.APIFile.ProductVersion
                    AllCommonStuff.CompanyFileType = "AR" 'put AccountRight
                    ' A UIAccessFlags value of 2 marks the file as ESS; any other value leaves it
                    ' as AR.
                    AllCommonStuff.N = AllCommonStuff.APIFile.UIAccessFlags ' if itwo it is an ESS only file
                    If AllCommonStuff.N = 2 Then
                        AllCommonStuff.CompanyFileType = "ESS" ' change to Essentials
                    End If

                    AllCommonStuff.sTxt = "Before Subscription"

                    ' A file without subscription data throws on this property chain. The catch
                    ' then blanks all four values, so the Connected test below simply fails.
                    Try
                        AllCommonStuff.sX1 = AllCommonStuff.APIFile.Subscription.Product.ProductLine
                        AllCommonStuff.sX2 = AllCommonStuff.APIFile.Subscription.Product.Name
                        AllCommonStuff.sX3 = AllCommonStuff.APIFile.Subscription.Product.DisplayName
                        AllCommonStuff.sX4 = AllCommonStuff.APIFile.Subscription.Product.Id
                    Catch ex As Exception
                        AllCommonStuff.sX1 = ""
                        AllCommonStuff.sX2 = ""
                        AllCommonStuff.sX3 = ""
                        AllCommonStuff.sX4 = ""
                    End Try

                    ' This test runs after the ESS check, so a Connected product is marked CNL
                    ' even when UIAccessFlags was 2.
                    If AllCommonStuff.sX2.Contains("Connected") Then ' change to   ' these should work BUT need to test it
                        AllCommonStuff.CompanyFileType = "CNL" ' this is the 'Connected' Cloud version
                    End If
                    AllCommonStuff.sTxt = "After Subscription"

                    Exit For
                End If
            Next


        Catch Ex As Exception
            ' A failure listing the company files returns with GotCompanyInfo False, before the
            ' company record is read.
            AllCommonStuff.sX = "Unable to read the list of company files." & vbNewLine & Ex.Message
            AllCommonStuff.iMsgR = MsgBox(AllCommonStuff.sX, , "MYOB Connection")
            AllCommonStuff.Okay = False
            Return
        End Try

        AllCommonStuff.RecCount = AllCommonStuff.RecCount + 1 ' count this record
        If AllCommonStuff.NewDataSource Then
            Progress.PBar.Value = AllCommonStuff.RecCount
            Application.DoEvents()
        End If

        ' now read the <company> record to get company info
        Dim Companysrv As New MYOB.AccountRight.SDK.Services.CompanyService(AllCommonStuff.APIConfig, Nothing, AllCommonStuff.APITokens)
        ' Credentials are rebuilt from APIUserID and APIPassword before the company record is
        ' read.
        AllCommonStuff.APICredentials = New MYOB.AccountRight.SDK.CompanyFileCredentials(AllCommonStuff.APIUserID, AllCommonStuff.APIPassword)
        Dim Company As MYOB.AccountRight.SDK.Contracts.Company

        Try
            ' Each Companysrv.Get is a separate request for the same record. A failure here ends
            ' the sub, while the separate address read below falls back to an empty string
            ' instead.
            Company = Companysrv.Get(AllCommonStuff.APIDataFile, AllCommonStuff.APICredentials, Nothing)
            AllCommonStuff.ReportCompany = Companysrv.Get(AllCommonStuff.APIDataFile, AllCommonStuff.APICredentials, Nothing).CompanyName
            AllCommonStuff.sX = Companysrv.Get(AllCommonStuff.APIDataFile, AllCommonStuff.APICredentials, Nothing).Address
        Catch ex As Exception
            AllCommonStuff.sX = "Company file not found"
            AllCommonStuff.iMsgR = MsgBox(AllCommonStuff.sX)
            AllCommonStuff.Okay = False
            Return
        End Try
        Try
            AllCommonStuff.sX = Companysrv.Get(AllCommonStuff.APIDataFile, AllCommonStuff.APICredentials, Nothing).Address
        Catch ex As Exception
            AllCommonStuff.sX = ""
        End Try

        ' The address is split on CR and LF into up to six Address entries. The line number only
        ' advances when the current entry has text, so a CR LF pair or blank lines produce no
        ' empty entries.
        If AllCommonStuff.sX <> "" Then ' need to break this into 4 lines of text !!!!!
            For AllCommonStuff.I = 1 To 6
                AllCommonStuff.Address(AllCommonStuff.I) = ""
            Next
            AllCommonStuff.L = 1
            For AllCommonStuff.I = 1 To Len(AllCommonStuff.sX)
                If Mid(AllCommonStuff.sX, AllCommonStuff.I, 1) = vbCr Or Mid(AllCommonStuff.sX, AllCommonStuff.I, 1) = vbLf Then
                    ' At the sixth entry a further break stops the split, and any text after it is
                    ' dropped. For example, "1 Main St" CR LF "Town" gives Address(1) = "1 Main
                    ' St" and Address(2) = "Town".
                    If AllCommonStuff.L = 6 Then
                        Exit For
                    End If
                    If AllCommonStuff.Address(AllCommonStuff.L) <> "" Then
                        AllCommonStuff.L = AllCommonStuff.L + 1
                    End If
                Else
                    AllCommonStuff.Address(AllCommonStuff.L) = AllCommonStuff.Address(AllCommonStuff.L) & Mid(AllCommonStuff.sX, AllCommonStuff.I, 1)
                End If
            Next
        End If
        Try
            AllCommonStuff.DBasePhone = Companysrv.Get(AllCommonStuff.APIDataFile, AllCommonStuff.APICredentials, Nothing).PhoneNumber
            AllCommonStuff.DBaseFax = Companysrv.Get(AllCommonStuff.APIDataFile, AllCommonStuff.APICredentials, Nothing).FaxNumber
        Catch ex As Exception
            AllCommonStuff.iMsgR = MsgBox("Unable to read the company details." & vbNewLine & ex.Message, , "MYOB Connection")
            Exit Sub
        End Try
        Try
            ' Failures reading phone, fax or serial number show a message and exit without setting
            ' Okay, leaving GotCompanyInfo False.
            AllCommonStuff.CompanySerialNumber = Companysrv.Get(AllCommonStuff.APIDataFile, AllCommonStuff.APICredentials, Nothing).SerialNumber
        Catch ex As Exception
            AllCommonStuff.iMsgR = MsgBox("Unable to read the company details." & vbNewLine & ex.Message, , "MYOB Connection")
            Exit Sub
        End Try
        AllCommonStuff.UserCountry = ""
        AllCommonStuff.UsingForeignCurrency = 0
        ' The first two characters of the serial number decide the country. When neither prefix
        ' matches, the email suffix and then the address text are tried. The address test runs
        ' last, so it overrides an email match.
        If Left(AllCommonStuff.CompanySerialNumber, 2) = "64" Then
            AllCommonStuff.UserCountry = "NZ"
        End If
        If Left(AllCommonStuff.CompanySerialNumber, 2) = "61" Then
            AllCommonStuff.UserCountry = "AU"
        End If
        If AllCommonStuff.UserCountry = "" Then
            AllCommonStuff.sX = Companysrv.Get(AllCommonStuff.APIDataFile, AllCommonStuff.APICredentials, Nothing).EmailAddress
            If Right(AllCommonStuff.sX, 3) = ".au" Then AllCommonStuff.UserCountry = "AU"
            If Right(AllCommonStuff.sX, 3) = ".nz" Then AllCommonStuff.UserCountry = "NZ"
            AllCommonStuff.sX = Companysrv.Get(AllCommonStuff.APIDataFile, AllCommonStuff.APICredentials, Nothing).Address
            If InStr(AllCommonStuff.sX, "Wellington") > 0 Then AllCommonStuff.UserCountry = "NZ"
        End If
        AllCommonStuff.DBaseCountry = AllCommonStuff.UserCountry
        AllCommonStuff.RecCount = AllCommonStuff.RecCount + 1 ' count this record
        If AllCommonStuff.NewDataSource Then
            Progress.PBar.Value = AllCommonStuff.RecCount
            Application.DoEvents()
        End If

        ' When UserCountry stays empty none of these match, and GSTName keeps whatever value it
        ' had before.
        If AllCommonStuff.UserCountry = "NZ" Then AllCommonStuff.GSTName = "GST"
        If AllCommonStuff.UserCountry = "AU" Then AllCommonStuff.GSTName = "GST"
        If AllCommonStuff.UserCountry = "HK" Then AllCommonStuff.GSTName = "TAX"
        If AllCommonStuff.UserCountry = "MY" Then AllCommonStuff.GSTName = "TAX"
        If AllCommonStuff.UserCountry = "SG" Then AllCommonStuff.GSTName = "GST"
        If AllCommonStuff.UserCountry = "UK" Then AllCommonStuff.GSTName = "VAT"
        If AllCommonStuff.UserCountry = "USA" Then AllCommonStuff.GSTName = "TAX"

        If AllCommonStuff.UsingForeignCurrency Then
            If AllCommonStuff.APIDriver Then
            Else
            End If
        End If

        ' This is the fourth progress step, taken only in APIDriver mode.
        If AllCommonStuff.APIDriver Then
            AllCommonStuff.RecCount = AllCommonStuff.RecCount + 1 ' count this record
            If AllCommonStuff.NewDataSource Then
                Progress.PBar.Value = AllCommonStuff.RecCount
                Application.DoEvents()
            End If
        Else
        End If

        If AllCommonStuff.APIDriver Then

            AllCommonStuff.Clearwater = 0 'CHECK IF WE ARE CONNECTED TO A SUPER COMPANY FILE
            If InStr(UCase(AllCommonStuff.ReportCompany), "CLEARWATER") > 0 Then AllCommonStuff.Clearwater = -1 'THIS IS A SUPER COMPANY FILE
            If AllCommonStuff.CompanySerialNumber = New String("0"c, 12) Then AllCommonStuff.Clearwater = -1  'THIS IS A 'DEMO' FILE
            AllCommonStuff.sX = AllCommonStuff.CompanySerialNumber
        Else

            If UCase(AllCommonStuff.CompanySerialNumber) = "QAZWSXEDCRFV" Then
                AllCommonStuff.Clearwater = -1 ' not sure if this is still VaLiD
            Else
                AllCommonStuff.Clearwater = 0  'THIS IS A UNREGISTERED COMPANY FILE
            End If
        End If

        Dim ReturnCode As Integer
        Dim szShortDate As String
        ReturnCode = System.Globalization.CultureInfo.CurrentCulture.LCID
        ' The pattern is uppercased so "dd/MM/yyyy" compares as "DD/MM/YYYY". Patterns starting
        ' with neither D nor M, such as year-first ones, pass both checks and are treated as DMY
        ' below.
        szShortDate = UCase(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
        If Left(szShortDate, 1) = "D" And szShortDate <> "DD/MM/YYYY" Then
            AllCommonStuff.sX = "This software requires your Windows date format to be 'dd/MM/yyyy' " & vbCr
            AllCommonStuff.sX = AllCommonStuff.sX & "Currently set to " & szShortDate & "    If you want to change it yourself ... " & vbCr & vbCr
            AllCommonStuff.sX = AllCommonStuff.sX & "   use Settings / Control Panel / Regional Settings / Customise / Date " & vbCr
            AllCommonStuff.sX = AllCommonStuff.sX & "   and change the short date format to 'dd/MM/yyyy'  (ie two 'd's)" & vbCr & vbCr
            AllCommonStuff.sX = AllCommonStuff.sX & "Would you like this software to change it now ? " & vbCr
            AllCommonStuff.iMsgR = MsgBox(AllCommonStuff.sX, vbYesNo, "Date Format Error")
            If AllCommonStuff.iMsgR = vbYes Then
                ' Cloning gives a writable copy to change. The new pattern is applied to the
                ' current thread's culture only, and szShortDate keeps the old text for the
                ' WinDateFormat test below.
                Dim DateCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture.Clone()
                DateCulture.DateTimeFormat.ShortDatePattern = "dd/MM/yyyy"
                DateCulture.DateTimeFormat.DateSeparator = "/"
                System.Threading.Thread.CurrentThread.CurrentCulture = DateCulture
            Else
            End If
        End If
        If Left(szShortDate, 1) = "M" And szShortDate <> "MM/DD/YYYY" Then
            AllCommonStuff.sX = "This software requires your Windows date format to be 'mm/dd/yyyy' " & vbCr
            AllCommonStuff.sX = AllCommonStuff.sX & "Currently set to " & szShortDate & "    If you want to change it yourself ... " & vbCr & vbCr
            AllCommonStuff.sX = AllCommonStuff.sX & "   use Settings / Control Panel / Regional Settings / Customise / Date " & vbCr
            AllCommonStuff.sX = AllCommonStuff.sX & "   and change the short date format to 'mm/dd/yyyy'  (ie two 'm's and two 'd's)" & vbCr & vbCr
            AllCommonStuff.sX = AllCommonStuff.sX & "Would you like this software to change it now ? " & vbCr
            AllCommonStuff.iMsgR = MsgBox(AllCommonStuff.sX, vbYesNo, "Date Format Error")
            If AllCommonStuff.iMsgR = vbYes Then
                Dim DateCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture.Clone()
                DateCulture.DateTimeFormat.ShortDatePattern = "MM/dd/yyyy"
                DateCulture.DateTimeFormat.DateSeparator = "/"
                System.Threading.Thread.CurrentThread.CurrentCulture = DateCulture
            Else
            End If
        End If

        ' Clearing these flags makes the later readers load accounts, activities, cards, items and
        ' jobs again for the file just opened.
        AllCommonStuff.MainAccountsRead = False
        AllCommonStuff.MainActivitysRead = False
        AllCommonStuff.MainCardsRead = False
        AllCommonStuff.MainItemsRead = False
        AllCommonStuff.MainJobsRead = False
        AllCommonStuff.AccountsLoadedByID = False

        ' Only the first letter of the original pattern is tested, and the optional culture change
        ' above does not alter it.
        If Left(szShortDate, 1) = "M" Then AllCommonStuff.WinDateFormat = "MDY" Else AllCommonStuff.WinDateFormat = "DMY" ' Windows is M-D-Y or D-M-Y
        ' The progress form is closed and disposed only on this path, which is reached only when
        ' every read above succeeded.
        If AllCommonStuff.ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            AllCommonStuff.ProgressShowing = False
            Progress.Dispose()
        End If
        GotCompanyInfo = True
    End Sub

    ''' <summary>
    ''' Reads the file's linked accounts and stores each account's display ID in the CompanyInfo
    ''' field chosen by a keyword in its description. Without APIDriver nothing is read, but
    ''' LinkedAccountsRead is still set. A failed read returns without setting it.
    ''' </summary>
    Public Sub ReadLinkedAccounts()

        If AllCommonStuff.APIDriver Then
            Dim linkedAccountsvc As New MYOB.AccountRight.SDK.Services.GeneralLedger.LinkedAccountService(AllCommonStuff.APIConfig, Nothing, AllCommonStuff.APITokens)
            Dim LinkedAccountPage As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.LinkedAccount)
            Dim LinkedAccount As MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.LinkedAccount

            Try
                LinkedAccountPage = linkedAccountsvc.GetRange(AllCommonStuff.APIDataFile, "", AllCommonStuff.APICredentials, Nothing)
            Catch ex As Exception

                AllCommonStuff.sX = "No Linked Accounts found"
                AllCommonStuff.iMsgR = MsgBox(AllCommonStuff.sX, , Nothing)
                AllCommonStuff.Okay = False
                Return
            End Try

            ' The matches are substring tests, so one description can fill more than one field,
            ' and a later matching entry overwrites an earlier one.
            For Each LinkedAccount In LinkedAccountPage.Items
                AllCommonStuff.sX = LinkedAccount.Description


                ' An entry with no account throws on the property chain. The empty catch skips it,
                ' leaving its fields as they were.
                Try
                    AllCommonStuff.sX1 = LinkedAccount.Account.UID.ToString
                    If InStr(AllCommonStuff.sX, "TrackingRec") > 0 Then CompanyInfo.LinkedReceivablesAcCode = LinkedAccount.Account.DisplayID
                    If InStr(AllCommonStuff.sX, "TrackingPay") > 0 Then CompanyInfo.LinkedPayablesAcCode = LinkedAccount.Account.DisplayID

                    If InStr(AllCommonStuff.sX, "CustomerDeposits") > 0 Then CompanyInfo.LinkedReceivablesDepositsAcCode = LinkedAccount.Account.DisplayID
                    If InStr(AllCommonStuff.sX, "SalesAccountDiscounts") > 0 Then CompanyInfo.LinkedReceivablesDiscountsAcCode = LinkedAccount.Account.DisplayID
                    If InStr(AllCommonStuff.sX, "SalesAccountFreight") > 0 Then CompanyInfo.LinkedReceivablesFreightAcCode = LinkedAccount.Account.DisplayID
                    If InStr(AllCommonStuff.sX, "SupplierDeposits") > 0 Then CompanyInfo.LinkedPayablesDepositsAcCode = LinkedAccount.Account.DisplayID
                    If InStr(AllCommonStuff.sX, "PurchaseAccountDiscounts") > 0 Then CompanyInfo.LinkedPayablesDiscountsAcCode = LinkedAccount.Account.DisplayID
                    If InStr(AllCommonStuff.sX, "Current") > 0 Then CompanyInfo.LinkedCurrentEarningsAcCode = LinkedAccount.Account.DisplayID
                    If InStr(AllCommonStuff.sX, "Retained") > 0 Then CompanyInfo.LinkedRetainedEarningsAcCode = LinkedAccount.Account.DisplayID
                Catch ex As Exception

                End Try
            Next


            AllCommonStuff.RecCount = AllCommonStuff.RecCount + 1 ' count this record
            If AllCommonStuff.NewDataSource Then
                Progress.PBar.Value = AllCommonStuff.RecCount
                Application.DoEvents()
            End If

        Else

        End If

        AllCommonStuff.LinkedAccountsRead = True
    End Sub


    ''' <summary>
    ''' Rebuilds the eight parallel LinkedGST arrays with room for 20 codes. In APIDriver mode it
    ''' then appends one row per tax code in the file. TotLinkedTaxSub is the starting count, so
    ''' with 0 the first code lands at index 1; being ByVal, the caller's variable is untouched and
    ''' the final count goes to LinkedGSTCodes.
    ''' </summary>
    Public Sub ReadTaxCodes(ByVal TotLinkedTaxSub As Short)
        AllCommonStuff.MaxLinkedTaxSub = 20
        ReDim AllCommonStuff.LinkedGSTCodeID(AllCommonStuff.MaxLinkedTaxSub)
        ReDim AllCommonStuff.LinkedGSTCodeUID(AllCommonStuff.MaxLinkedTaxSub)
        ReDim AllCommonStuff.LinkedGSTCode(AllCommonStuff.MaxLinkedTaxSub)
        ReDim AllCommonStuff.LinkedGSTCollectedID(AllCommonStuff.MaxLinkedTaxSub)
        ReDim AllCommonStuff.LinkedGSTCollectedAcCode(AllCommonStuff.MaxLinkedTaxSub)
        ReDim AllCommonStuff.LinkedGSTPaidID(AllCommonStuff.MaxLinkedTaxSub)
        ReDim AllCommonStuff.LinkedGSTPaidAcCode(AllCommonStuff.MaxLinkedTaxSub)
        ReDim AllCommonStuff.LinkedGSTRate(AllCommonStuff.MaxLinkedTaxSub)

        If AllCommonStuff.APIDriver Then

            Dim TaxCodeSrv As New MYOB.AccountRight.SDK.Services.GeneralLedger.TaxCodeService(AllCommonStuff.APIConfig, Nothing, AllCommonStuff.APITokens)
            Dim TaxCodePage As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCode)
            Dim TaxCode As MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCode

            Try
                ' A failed read shows a message, sets Okay False and returns. In that case
                ' LinkedGSTCodes and TaxCodesRead are not updated.
                TaxCodePage = TaxCodeSrv.GetRange(AllCommonStuff.APIDataFile, "", AllCommonStuff.APICredentials, Nothing)
            Catch ex As Exception
                AllCommonStuff.sX = "No Linked Accounts found"
                AllCommonStuff.iMsgR = MsgBox(AllCommonStuff.sX, , Nothing)
                AllCommonStuff.Okay = False
                Return
            End Try

            For Each TaxCode In TaxCodePage.Items
                ' XLong, sCrtUID, sTaxCode, sCollUID, sPaidUID and XDouble are staged in shared
                ' fields because API_LoadTaxCodes reads them from there rather than from
                ' parameters. XLong is set to 0, so every row's code ID is 0.
                AllCommonStuff.XLong = 0
                AllCommonStuff.sCrtUID = TaxCode.UID.ToString
                sTaxCode = TaxCode.Code

                AllCommonStuff.sX = TaxCode.Type.ToString ' GST Goods Sold
                ' Codes without a collected or paid account, or without a rate, throw on these
                ' reads. The catches store an empty string or a rate of 0 instead.
                Try
                    sCollUID = TaxCode.TaxCollectedAccount.DisplayID ' 2400
                Catch ex As Exception
                    sCollUID = ""
                End Try
                Try
                    sPaidUID = TaxCode.TaxPaidAccount.DisplayID ' 1200
                Catch ex As Exception
                    sPaidUID = ""
                End Try

                Try
                    AllCommonStuff.XDouble = TaxCode.Rate
                Catch ex As Exception
                    AllCommonStuff.XDouble = 0
                End Try


                ' The counter and the array bound are passed by reference, so growth inside the
                ' call carries over to the next tax code.
                API_LoadTaxCodes(TotLinkedTaxSub, AllCommonStuff.MaxLinkedTaxSub)
            Next

            AllCommonStuff.RecCount = AllCommonStuff.RecCount + 1 ' count this record
            If AllCommonStuff.NewDataSource Then
                Progress.PBar.Value = AllCommonStuff.RecCount
                Application.DoEvents()
            End If
        Else

        End If

        AllCommonStuff.LinkedGSTCodes = TotLinkedTaxSub
        AllCommonStuff.TaxCodesRead = True

    End Sub

    ''' <summary>
    ''' Appends the staged tax code values as the next row of the eight LinkedGST arrays, growing
    ''' them together so the same index always refers to one code. For example, with a bound of 20
    ''' the 21st code raises it to 30, and ReDim Preserve keeps rows 1 to 20.
    ''' </summary>
    Private Sub API_LoadTaxCodes(ByRef TotLinkedTaxSub As Short, ByRef MaxLinkedTaxSub As Short)

        TotLinkedTaxSub = TotLinkedTaxSub + 1
        If TotLinkedTaxSub > MaxLinkedTaxSub Then
            MaxLinkedTaxSub = MaxLinkedTaxSub + 10
            ReDim Preserve AllCommonStuff.LinkedGSTCodeID(MaxLinkedTaxSub)
            ReDim Preserve AllCommonStuff.LinkedGSTCodeUID(MaxLinkedTaxSub)
            ReDim Preserve AllCommonStuff.LinkedGSTCode(MaxLinkedTaxSub)
            ReDim Preserve AllCommonStuff.LinkedGSTCollectedID(MaxLinkedTaxSub)
            ReDim Preserve AllCommonStuff.LinkedGSTCollectedAcCode(MaxLinkedTaxSub)
            ReDim Preserve AllCommonStuff.LinkedGSTPaidID(MaxLinkedTaxSub)
            ReDim Preserve AllCommonStuff.LinkedGSTPaidAcCode(MaxLinkedTaxSub)
            ReDim Preserve AllCommonStuff.LinkedGSTRate(MaxLinkedTaxSub)
        End If
        AllCommonStuff.LinkedGSTCodeID(TotLinkedTaxSub) = AllCommonStuff.XLong
        AllCommonStuff.LinkedGSTCodeUID(TotLinkedTaxSub) = AllCommonStuff.sCrtUID
        AllCommonStuff.LinkedGSTCode(TotLinkedTaxSub) = sTaxCode
        AllCommonStuff.LinkedGSTCollectedID(TotLinkedTaxSub) = CollID
        AllCommonStuff.LinkedGSTCollectedAcCode(TotLinkedTaxSub) = sCollUID
        ' For USA the paid ID and paid account are not written, so those slots keep the default
        ' values ReDim gave them.
        If AllCommonStuff.UserCountry <> "USA" Then AllCommonStuff.LinkedGSTPaidID(TotLinkedTaxSub) = PaidID
        If AllCommonStuff.UserCountry <> "USA" Then AllCommonStuff.LinkedGSTPaidAcCode(TotLinkedTaxSub) = sPaidUID
        AllCommonStuff.LinkedGSTRate(TotLinkedTaxSub) = AllCommonStuff.XDouble

    End Sub

    ''' <summary>
    ''' Does the same row append as API_LoadTaxCodes and reads the same staged fields, so either
    ''' routine leaves the arrays in the same layout.
    ''' </summary>
    Private Sub ODBC_LoadTaxCodes(ByRef TotLinkedTaxSub As Short, ByRef MaxLinkedTaxSub As Short)

        TotLinkedTaxSub = TotLinkedTaxSub + 1
        If TotLinkedTaxSub > MaxLinkedTaxSub Then
            MaxLinkedTaxSub = MaxLinkedTaxSub + 10
            ReDim Preserve AllCommonStuff.LinkedGSTCodeID(MaxLinkedTaxSub)
            ReDim Preserve AllCommonStuff.LinkedGSTCodeUID(MaxLinkedTaxSub)
            ReDim Preserve AllCommonStuff.LinkedGSTCode(MaxLinkedTaxSub)
            ReDim Preserve AllCommonStuff.LinkedGSTCollectedID(MaxLinkedTaxSub)
            ReDim Preserve AllCommonStuff.LinkedGSTCollectedAcCode(MaxLinkedTaxSub)
            ReDim Preserve AllCommonStuff.LinkedGSTPaidID(MaxLinkedTaxSub)
            ReDim Preserve AllCommonStuff.LinkedGSTPaidAcCode(MaxLinkedTaxSub)
            ReDim Preserve AllCommonStuff.LinkedGSTRate(MaxLinkedTaxSub)
        End If
        AllCommonStuff.LinkedGSTCodeID(TotLinkedTaxSub) = AllCommonStuff.XLong
        AllCommonStuff.LinkedGSTCodeUID(TotLinkedTaxSub) = AllCommonStuff.sCrtUID
        AllCommonStuff.LinkedGSTCode(TotLinkedTaxSub) = sTaxCode
        AllCommonStuff.LinkedGSTCollectedID(TotLinkedTaxSub) = CollID
        AllCommonStuff.LinkedGSTCollectedAcCode(TotLinkedTaxSub) = sCollUID
        If AllCommonStuff.UserCountry <> "USA" Then AllCommonStuff.LinkedGSTPaidID(TotLinkedTaxSub) = PaidID
        If AllCommonStuff.UserCountry <> "USA" Then AllCommonStuff.LinkedGSTPaidAcCode(TotLinkedTaxSub) = sPaidUID
        AllCommonStuff.LinkedGSTRate(TotLinkedTaxSub) = AllCommonStuff.XDouble

    End Sub

    ''' <summary>
    ''' Reads a system-default locale value, such as LOCALE_SSHORTDATE, into a 256-character buffer
    ''' of nulls. A positive return counts the terminating null, so one character is dropped before
    ''' uppercasing. When the call fails, the result is an empty string.
    ''' </summary>
    Public Function GetLocaleString(ByVal lLocaleNum As Integer) As String
        Dim szBuffer As String
        Dim lResult As String
        Dim iRetVal As Integer
        GetLocaleString = ""
        lResult = 256
        szBuffer = New String(vbNullChar, lResult)
        iRetVal = GetLocaleInfo(LOCALE_SYSTEM_DEFAULT, lLocaleNum, szBuffer, lResult)
        If iRetVal > 0 Then
            GetLocaleString = UCase(Left(szBuffer, iRetVal - 1))
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Worked example: "A" has code 65, which masks to 191 and pads to 290. With rand 15 the
    ''' product is 4350, giving the seed 431550. In base 93 that is 49, 83 and 30, written as
    ''' Chr(82), Chr(116) and Chr(63), and prefixed with its length 3.
    ''' </summary>
    Public Function Encrypt(ByVal StringToEncrypt As String) As String

        'This is the encrypt function.  It takes a string as a passed value and returns
        'the encrypted version of that string.

        'Turn on error trapping so that the program can still continue to function.

        On Error GoTo ErrorHandler

        'Show a wait cursor while the string is being encrypted.

        Dim OldCursor As Object
        OldCursor = Windows.Forms.Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        'Each character is encrypted on its own: a random number is mixed in, the
        'character value is "Masked" and "Padded", and the result is encoded in base 93.

        'First we clear the resultant encrypted string
        Encrypt = ""
        Dim StrLen As Double
        For StrLen = 1 To Len(StringToEncrypt)

            ' Randomize reseeds from the timer on each pass, so rand can differ per character and
            ' the same input can encrypt to different output.
            Randomize()

            'We use a random number between 10 and 28
            '(the decrypt routine relies on it being two digits).
            Dim rand As Short

            rand = Int(19 * Rnd() + 10)

            'We place our character to encrypt into a variable (makes for easier reading)
            Dim ThisChar As String

            ThisChar = Mid(StringToEncrypt, StrLen, 1)

            'This converts the character into a simple number
            'This allows us to carry out math functions on them.

            Dim chVal As Short


            chVal = Asc(ThisChar)

            'We "Mask" our character value by a simple subtraction from 256
            '(We have to remember to add this back in when we decrypt the string).

            Dim Masked As Short

            ' For codes 0 to 255 the padded value is 100 to 355. Multiplied by a rand of 10 to 28,
            ' the product runs from 1000 to 9940, always four digits, which keeps the seed at six
            ' digits for Decrypt.
            Masked = 256 - chVal

            'Padding adds a constant value of 99 to the masked value.

            Dim Padded As Short

            Padded = Masked + 99

            'We now times our Padded value by our random number (rand).

            Dim TimesResult As Double

            TimesResult = Padded * rand


            'We insert our rand value in between pos 2 & 3 of our TimesResult
            'This number is the "seed" value for the decryption process.

            Dim Seed As Double
            ' The seed is the product's first two digits, then rand, then the product's last two
            ' digits. So 4350 with rand 15 gives 431550.
            Seed = CStr(Mid(TimesResult, 1, 2) & rand & Mid(TimesResult, 3, 2))

            'We now need to convert our seed number to base 93.
            'First work out the largest power of 93 that fits in the seed.

            Dim MaxIncrement As Short

            Dim I As Short
            ' Powers up to 93^5 are tested, but a six-digit seed is below 93^4. So MaxIncrement is
            ' at most 3, and each encoded group has at most 4 digits, which fits the single length
            ' digit.
            For I = 0 To 5
                If (Seed / (93 ^ I)) >= 1 Then
                    MaxIncrement = I
                End If
            Next I

            'We now loop over all the increments dividing the Seed value by
            'each of the increment values - starting from the largest

            Dim Str As String = ""

            For I = MaxIncrement To 0 Step -1
                ' Each base-93 digit from 0 to 92 is offset by 33, giving characters Chr(33) to
                ' Chr(125). This keeps out control characters and the space.
                Str = Str & Chr(Int(Seed / (93 ^ I)) + 33)
                Seed = Seed Mod (93 ^ I)
            Next I

            ' The group length is written as one decimal digit in front of the digits, which is
            ' how Decrypt finds where each character ends.
            Encrypt = Encrypt & Len(Str) & Str
        Next StrLen

EndFunction:

        'When this function ends, we need show the user that it doesn't need a wait cursor
        'anymore.
        Cursor.Current = OldCursor

        Exit Function

' Any runtime error is cleared and execution resumes at the next statement, so one failing
' character does not stop the rest of the string from being processed.
ErrorHandler:
        Dim errNum As Integer
        errNum = Err.Number


        Err.Clear()

        Resume Next

    End Function

    ''' <summary>
    ''' Reverses Encrypt. It reads each length digit and the base-93 digits after it, rebuilds the
    ''' six-digit seed, divides the outer four digits by the middle two, then removes the padding
    ''' and the mask. Continuing the Encrypt example, "Rt?" gives 49*8649 + 83*93 + 30 = 431550, a
    ''' mask of 15, and 4350 / 15 = 290; then 290 - 99 = 191 and 256 - 191 = 65, which is "A".
    ''' </summary>
    Function Decrypt(ByVal StringToDecrypt As String) As String

        'This function decrypts a string that has been previously
        'encrypted with the encrypt version.

        'Our error trapping
        On Error GoTo ErrorHandler

        'Change the cursor into a "WaitCursor" while the string is decrypted.
        Dim OldCursor As Object
        OldCursor = Windows.Forms.Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        'Now the function begins to decrypt
        Decrypt = ""
        Dim StrLen As Double
        For StrLen = 1 To Len(StringToDecrypt)
            'We read in the length written out in front of each encoded
            'character by the encrypt function.

            Dim thisStrLength As Short

            ' Each group starts with a single length digit. After the character is decoded, StrLen
            ' moves to the group's last digit, and Next steps onto the following length digit.
            thisStrLength = Mid(StringToDecrypt, StrLen, 1)
            'We have established the length of the string we need to divide

            Dim StrSeedLength As String

            StrSeedLength = Mid(StringToDecrypt, StrLen + 1, thisStrLength)
            'We have the string now.  The first task is to convert this string of numbers
            'back into a decimal based number system

            'First reset whatever was in there previously.

            Dim decSeed As Double

            decSeed = 0

            'Now loop over the base 93 digits

            Dim sSeedLength As Short
            For sSeedLength = 1 To Len(StrSeedLength)
                ' Digits are read most significant first: the digit at position k is weighted by
                ' 93 raised to (length - k).
                decSeed = decSeed + ((Asc(Mid(StrSeedLength, sSeedLength, 1)) - 33) * (93 ^ (Len(StrSeedLength) - sSeedLength)))
            Next sSeedLength

            'We have worked out the decimal number for our seed
            'Now break it down.
            'start with the third and fourth digits as the mask
            Dim decMask As Short

            ' Mid on a Double uses its text form, so these digit positions rely on the seed being
            ' written as six plain digits.
            decMask = Mid(decSeed, 3, 2)

            'now we append the first two and the last two digits together

            Dim decPadded As Short

            decPadded = (Mid(decSeed, 1, 2) & Mid(decSeed, 5, 2))

            'Now we divide the decPadded by decMask - this returns decPaddedMulti
            'decPaddedMulti is the original padded number

            Dim decPaddedMulti As Short

            ' For a seed built by Encrypt this division is exact, because the outer four digits
            ' are the padded value multiplied by rand.
            decPaddedMulti = (decPadded / decMask)

            'We remove the padding of 99

            Dim decPadded2 As Short

            decPadded2 = decPaddedMulti - 99

            'now unmask with * -1 +256 (inverse of subtraction) = Chr value

            Dim decChr As Short

            decChr = 256 - decPadded2

            'Finally add to result string by getting the screen representation of
            'our decChr number

            Decrypt = Decrypt & Chr(decChr)

            'We need to increment our StrLen by the length of string position.
            StrLen = StrLen + thisStrLength


        Next StrLen

EndFunction:
        'Again we set the Cursor back to the default cursor so the users
        'knows that the application is free for his use again.
        Cursor.Current = OldCursor

        Exit Function

' As in Encrypt, errors are cleared and execution resumes at the next statement, so a malformed
' group does not stop the loop.
ErrorHandler:
        Dim errNum As Integer
        errNum = Err.Number

        Err.Clear()
        Resume Next

    End Function

    ''' <summary>
    ''' Returns the flag IsWow64Process reports for the current process, which is True when a 32-bit
    ''' process runs on 64-bit Windows. A 64-bit process, or a kernel32 without that export, gives
    ''' False.
    ''' </summary>
    Public Function Is64bit() As Boolean
        Dim hProcess As Integer
        Dim bSuccess As Boolean = False
        Dim pAddr As Integer
        Dim p As String

        p = "kernel32"

        hProcess = GetModuleHandle(p)
        p = "IsWow64Process"

        pAddr = GetProcAddress(hProcess, p)
        ' The export is checked first so that IsWow64Process is never called on Windows versions
        ' that lack it.
        If pAddr > 0 Then
            IsWow64Process(GetCurrentProcess(), bSuccess)

        End If
        Is64bit = bSuccess
    End Function

End Module
