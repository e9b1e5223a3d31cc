' Main window of a charity reporting program built on the AccountRight SDK. On load it runs
' general startup and sets up help. It shows the buttons for the configured tier, then looks up
' the stored company file through the company file service, or opens the DataSource dialog when
' that cannot be done, and finally fills the status bar. Every report button and menu item follows
' one pattern: set the shared RptNo, call SetThingsUP, and run the report only if ExitOkay came
' back True. State passes between forms and modules through shared globals such as RptNo,
' ExitOkay, HelpContextID, ReportCompany and APILocation.
Option Strict Off
Option Explicit On

Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Services

Public Class Main_Form
#Disable Warning BC42347 ' Because 'Main_Form' inherits from 'Form' in VB.Net, it may be replaced with a Windows Forms Application Form Template, which supports automatic application of runtime visual styles. Click for more.
    Inherits System.Windows.Forms.Form
#Enable Warning BC42347 ' Because 'Main_Form' inherits from 'Form' in VB.Net, it may be replaced with a Windows Forms Application Form Template, which supports automatic application of runtime visual styles. Click for more.

    ''' <summary>
    ''' Reset to 0 before each scan of company files. It counts every file examined up to and
    ''' including the match, or all files when none match.
    ''' </summary>
    Dim NbrARFiles As Short 'Number of Accounting Right data files

    ''' <summary>
    ''' Only Escape is acted on, and it closes the form, which in turn runs Closedown through
    ''' FormClosed.
    ''' </summary>
    Private Sub Main_Form_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Keys.Escape has the value 27, the same as the character code of Esc, so the Asc result
        ' can be compared directly with the Keys value.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii > 0 Then
            Select Case KeyAscii
                Case Keys.Escape : Me.Close()
            End Select
        End If
        ' The character is written back unchanged, and Handled is set only when the code is zero,
        ' so other keys pass through to the form as typed.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Binds delegates to ThreadMessage, ThreadFinished and ShowCompany, using the delegate types
    ''' declared at the end of the class.
    ''' </summary>
    Private Sub ThreadDoLoad()
        Dim MessageDelegate As New ThreadMessageDelegate(AddressOf ThreadMessage)
        Dim FinishedDelegate As New ThreadFinishedDelegate(AddressOf ThreadFinished)
        Dim ShowCompanyDelegate As New ShowCompanyDelegate(AddressOf ShowCompany)
    End Sub

    Private Sub ThreadMessage(Message As [String])
        MsgBox(Message)
    End Sub

    ''' <summary>
    ''' Makes the form visible again and refreshes the company label and status bar from the current
    ''' globals.
    ''' </summary>
    Private Sub ThreadFinished()
        Me.Visible = True
        MainFormPanelUpdate()
    End Sub

    ''' <summary>
    ''' Callers pass text whose ampersands are already doubled. A Windows Forms label treats a
    ''' single &amp; as a mnemonic prefix, so a company name like "A &amp; B" would otherwise lose
    ''' its ampersand.
    ''' </summary>
    Private Sub ShowCompany(Name As String)
        LblUser.TextAlign = ContentAlignment.TopCenter
        LblUser.ForeColor = Color.Purple
        LblUser.Text = Name
    End Sub


    ''' <summary>
    ''' Order matters here: startup, help, tier buttons, company-file lookup or dialog, version
    ''' check, then the status bar. Later steps read globals that the earlier ones may set.
    ''' </summary>
    Private Sub Main_Form_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim DirectoryName As String
        Me.Visible = True
        sX = ReportCompany
        StartingUp = True

        ' Runs before the help, tier and API settings below are read.
        AMod1_Startup()                 'Carry out general startup stuff
        If DebugMode = "ON" Then MsgBox("In Main - finished Start Module")
        Try
            DirectoryName = My.Application.Info.DirectoryPath
            HelpFileName = FixPath(DirectoryName) & "CRMHelp.CHM"
        Catch obEx As Exception
            MsgBox("No Help file CRMHelp.Chm found")
        End Try
        ' Default help context. It is replaced below when NoIniFile is nonzero, and in that case
        ' help is opened at once.
        HelpContextID = 1000

        ' Without an ini file, help opens at context 900 on startup.
        If NoIniFile <> 0 Then
            HelpContextID = 900
            HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
        End If

        N = PrintLastYear
        sX = UserKey

        SetTierButtons()

        ' ReportCompany holds this prompt until a data file is chosen or connected, and
        ' MainFormPanelUpdate shows whatever it holds at the end of Load.
        APIDriver = True                    'Use the API to access data
        NewDataSource = False
        ReportCompany = "Select a data file ..."
        ' Cloud configuration has to exist before the company file service is set up in either
        ' branch below.
        If APILocation = "C" Then DataSource.DS_SetupCloudAPIConfig()
        ' The dialog is shown when ShowFiles is set or no company file id has been stored, so the
        ' user can pick a file.
        If ShowFiles Or APIFileUID = "" Then
            If DebugMode = "ON" Then MsgBox("In Main - About to show DataSource")
            DataSource.ShowDialog()         ' Either Just clicked "File Open" or No file so click button
        Else
            If DebugMode = "ON" Then MsgBox("In Main - About to Read files")
            NbrARFiles = 0
            APIDataFile = New CompanyFile
            ' Setup API
            DataSource.SetUpCompanyFileService()

            sX2 = ""
            ' Stops at the first file whose Id string equals APIFileUID. APIDataFile keeps the
            ' last file examined, which is the match when sX2 is set. For example, with three
            ' files and a match on the second, NbrARFiles ends at 2 and APIDataFile is the second
            ' file.
            For Each APIFile In APICompanyFileService.GetRange()
                sX = APIFile.Id.ToString
                sX1 = APIFile.Name
                APIDataFile = APIFile
                NbrARFiles += 1
                If sX = APIFileUID Then
                    sX2 = sX
                    Exit For
                End If
            Next APIFile
            If sX2 <> "" Then           ' Have found a file name that matches in the company file (APIFileName set by User after setup  )
                ' Credentials come from the stored user id and password and are built only when a
                ' matching file was found.
                APICredentials = New CompanyFileCredentials(APIUserID, APIPassword)
                If APILocation = "N" Then
                    Try
                        APIDataFile.Uri = New Uri(APIDataFile.Uri.AbsoluteUri.Replace("localhost", APIServerName))
                    Catch ex As Exception
                    End Try
                End If
                ' GotCompanyInfo is tested right after the call. When it is False, the user picks
                ' a file in the dialog instead.
                DataSource.MakeAPIConnection(GotCompanyInfo)   'Read API call here
                If Not GotCompanyInfo Then  ' okay my need to set the file name for reading data. User chooses here
                    DataSource.ShowDialog()      ' No API configured or fatal API problem
                Else                        'Have got the file and can interogate data in full comment mode for all stuff.
                    ' Now read the rest of the data fromm the file
                End If
            Else
                sX = SKVersionType
                sX1 = APIFileUID
                DataSource.ShowDialog()     ' Currently selected file not present
            End If
        End If

        If DebugMode = "ON" Then MsgBox("In Main - Other stuff")
        sX = ReportCompany                          'Set the report company name
        sX = Replace(sX, "&", "&&")
        ' ConvertToLocal is touched only when foreign currency is in use. It is 0 when the
        ' currency is retained and True otherwise, and it keeps its earlier value when no foreign
        ' currency is used.
        If UsingForeignCurrency Then                'Using foreign currency
            If RetainCurrency Then                  'Retain foreign currency
                ConvertToLocal = 0
            Else                                    'Convert tto local currency
                ConvertToLocal = True               'Convert to local currency
            End If
        End If

        If RegNbr.LockTest Then iNbr = MsgBox("You have the Lock Test active")
        sX = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor _
                        & My.Application.Info.Version.Build & CStr(My.Application.Info.Version.MinorRevision)
        SKVersionNbr = Val(sX)                      'Make up SK version number
        If SKVersionNbr < 1 Then
            sX = "This software has been run from an invalid Program File location" & vbNewLine & vbNewLine
            sX = sX & "      App Path = " & My.Application.Info.DirectoryPath & " " & vbNewLine & vbNewLine
            sX = sX & "      App Ver  = " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor _
            & My.Application.Info.Version.Build & vbNewLine & vbNewLine
            sX = sX & "      SKVersionNbr = " & SKVersionNbr & vbNewLine & vbNewLine
            sX = sX & "      Please use the correct installed location and try again" & vbNewLine & vbNewLine
            iNbr = MsgBox(sX)
            ' FileClose with no arguments closes every file opened with FileOpen. The exit handler
            ' then closes the form, and FormClosed runs Closedown.
            FileClose()
            CmdExit_Click(CmdExit, New System.EventArgs())
        End If

        ' Applied again so that button visibility follows TierLevel as it stands after the
        ' data-source steps above.
        SetTierButtons()
        MainFormPanelUpdate()

        sX = UserKey

    End Sub
    ''' <summary>
    ''' Only levels 3 and 4 change anything, and any other value, 0 included, leaves visibility as
    ''' it was. ServPerf is shown at both levels. Level 4 also moves its label and two buttons to
    ''' fixed positions, taking space left by the hidden tier 3 controls.
    ''' </summary>
    Public Sub SetTierButtons()

        If TierLevel = 3 Then
            LblTier4.Visible = False
            RecPay.Visible = False
            ResCom.Visible = False
            LblTier3.Visible = True
            FinPerf.Visible = True
            FinPos.Visible = True
            ServPerf.Visible = True
            CFlow.Visible = True
        End If

        If TierLevel = 4 Then
            LblTier3.Visible = False
            FinPerf.Visible = False
            FinPos.Visible = False
            CFlow.Visible = False
            LblTier4.Location = New Point(39, 39)
            RecPay.Location = New Point(185, 34)
            ResCom.Location = New Point(441, 34)

            LblTier4.Visible = True
            RecPay.Visible = True
            ResCom.Visible = True
            ServPerf.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Any APILocation other than "L" or "N", empty included, shows "Online file".
    ''' MainFormPanelUpdate uses the same mapping for panel 1.
    ''' </summary>
    Public Sub ResetPanelOne()
        If APILocation = "L" Then
            StatusBar1.Panels(1).Text = "Local file"
        ElseIf APILocation = "N" Then
            StatusBar1.Panels(1).Text = "Network file"
        Else
            StatusBar1.Panels(1).Text = "Online file"
        End If
    End Sub

    ''' <summary>
    ''' Status bar panels: 0 holds the product name and version, 1 the file location, 2 today's
    ''' date. Panel 3 is kept up to date by Timer1.
    ''' </summary>
    Public Sub MainFormPanelUpdate()
        ' Escapes ampersands so ShowCompany displays the name literally.
        ShowCompany(Replace(ReportCompany, "&", "&&"))
        sX = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor _
                    & My.Application.Info.Version.Build & CStr(My.Application.Info.Version.MinorRevision)
        StatusBar1.Panels(0).Text = "Charity Reports" & " v" & sX
        sX = "Charity Reports is not Registered"
        If RunMode = "Reg" Then sX = "Charity Reports is Registered"
        If APILocation = "L" Then
            StatusBar1.Panels(1).Text = "Local file"
        ElseIf APILocation = "N" Then
            StatusBar1.Panels(1).Text = "Network file"
        Else
            StatusBar1.Panels(1).Text = "Online file"
        End If

        ' Option Strict Off allows the Date to be converted implicitly to text, using the current
        ' culture's format.
        StatusBar1.Panels(2).Text = Today
    End Sub

    ''' <summary>
    ''' Every way of closing the form ends here, so Closedown runs once per close whether the close
    ''' came from Escape, a button, the menu or the window frame.
    ''' </summary>
    Private Sub Main_Form_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Closedown()
    End Sub

    Private Sub CmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdExit.Click
        ' Closedown runs in FormClosed, so it runs whichever exit path is used.
        Me.Close()
    End Sub

    Public Sub MnuDiag_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuDiag.Click
        ' Forms are opened through their default instances. ShowDialog is modal, so code after it
        ' runs only once the dialog has closed.
        Diagnostics.ShowDialog()
    End Sub
    Public Sub MnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuExit.Click
        Me.Close()
    End Sub
    Public Sub MnuCompInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuCompInfo.Click
        ' The company label is refreshed after the dialog closes, because the dialog may have
        ' changed ReportCompany.
        CompanyInfo.ShowDialog()

        sX = ReportCompany
        sX = Replace(sX, "&", "&&")
        LblUser.TextAlign = ContentAlignment.TopCenter
        LblUser.ForeColor = Color.Purple
        LblUser.Text = sX
    End Sub

    Public Sub MnuFileOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFileOpen.Click
        DataSource.ShowDialog()


        LblUser.TextAlign = ContentAlignment.TopCenter
        LblUser.ForeColor = Color.Purple
        LblUser.Text = Replace(ReportCompany, "&", "&&")

    End Sub
    ''' <summary>
    ''' The label is set here without escaping ampersands, but MainFormPanelUpdate then overwrites
    ''' it with the escaped name through ShowCompany.
    ''' </summary>
    Public Sub MnuMyobFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuMyobFile.Click
        DataSource.ShowDialog()

        LblUser.TextAlign = ContentAlignment.TopCenter
        LblUser.ForeColor = Color.Purple
        LblUser.Text = ReportCompany
        MainFormPanelUpdate()

    End Sub

    Public Sub MnuPrefs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrefs.Click
        ' The help context is set before the dialog opens, so it is in place while Preferences is
        ' shown.
        HelpContextID = 1182
        Preferences.ShowDialog()
    End Sub
    Public Sub MnuPrintSetup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrintSetup.Click
        CdlPrint.ShowDialog()
    End Sub
    Public Sub MnuReg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuReg.Click
        HelpContextID = 5100
        RegOpts.ShowDialog()

        sX = ReportCompany
        sX = Replace(sX, "&", "&&")
        LblUser.TextAlign = ContentAlignment.TopCenter
        LblUser.ForeColor = Color.Purple
        LblUser.Text = sX

        MainFormPanelUpdate()
    End Sub

    Public Sub MnuHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuHelp.Click

        If Len(HelpFileName) = 0 Then
            MsgBox("Unable to display Help Contents. There is no Help associated with this project.", _
                    MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
        Else
            ' On Error Resume Next keeps a failure in HtmlHelp from raising an error. Err.Number
            ' is checked instead and its description is shown.
            On Error Resume Next
            HelpContextID = 1000

            iNbr = HtmlHelp(0, HelpFileName, hh_help_context, HelpContextID)
            If Err.Number Then
                MsgBox(Err.Description)
            End If
        End If
    End Sub
    Public Sub MnuAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuAbout.Click
        AboutForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' A second handler for CmdExit.Click. Both handlers run on each click, and this one does
    ''' nothing.
    ''' </summary>
    Private Sub CmdExit_Click_1(sender As Object, e As EventArgs) Handles CmdExit.Click

    End Sub

    ''' <summary>
    ''' Each tick writes the current time in short format to panel 3.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        StatusBar1.Panels(3).Text = Now.ToShortTimeString
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so nothing in this class wires it to an event. MntCreateMap_Click
    ''' runs the same steps from the menu.
    ''' </summary>
    Private Sub CreateMap_Click(sender As Object, e As EventArgs)
        RptNo = "MYOBMAPFILE"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        SysCreateMYOBMapFile.CreateMapFile()
    End Sub

    ''' <summary>
    ''' Each report handler sets RptNo first, because SetThingsUP and AssignHelpID read it. The
    ''' report runs only if SetThingsUP left ExitOkay True.
    ''' </summary>
    Private Sub FinPerf_Click(sender As Object, e As EventArgs) Handles FinPerf.Click
        RptNo = "FINPERF"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        RptFinancialPerform.FinancialPerformance(RptNo)
    End Sub

    Private Sub ServPerf_Click(sender As Object, e As EventArgs) Handles ServPerf.Click
        RptNo = "SERVPERF"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        RptServicePerform.ServicePerformance(RptNo)
    End Sub

    Private Sub FinPos_Click(sender As Object, e As EventArgs) Handles FinPos.Click
        RptNo = "FINPOSN"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        RptFinancialPosition.FinancialPosition(RptNo)
    End Sub

    Private Sub CFlow_Click(sender As Object, e As EventArgs) Handles CFlow.Click
        RptNo = "CFLOW"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        RptCashFlow.CashFlow(RptNo)
    End Sub

    Private Sub RecPay_Click(sender As Object, e As EventArgs) Handles RecPay.Click
        RptNo = "RECPAY"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        RptReceiptsPayments.ReceiptsPayments(RptNo)
    End Sub

    Private Sub ResCom_Click(sender As Object, e As EventArgs) Handles ResCom.Click
        ' SetThingsUP sets HelpContextID again through AssignHelpID, and for RESCOM that also
        ' gives 1030.
        HelpContextID = 1030
        RptNo = "RESCOM"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        RptResourceCommit.ResourceComitt(RptNo)
    End Sub

    ''' <summary>
    ''' Both the tier 3 and tier 4 menus have a service performance entry, and each runs the same
    ''' report.
    ''' </summary>
    Private Sub MnuRptServPerf3_Click(sender As Object, e As EventArgs) Handles MnuRptServPerf3.Click
        RptNo = "SERVPERF"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        RptServicePerform.ServicePerformance(RptNo)
    End Sub

    Private Sub MnuRptFinPerf_Click(sender As Object, e As EventArgs) Handles MnuRptFinPerf.Click
        RptNo = "FINPERF"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        RptFinancialPerform.FinancialPerformance(RptNo)
    End Sub

    Private Sub MnuRptFinPos_Click(sender As Object, e As EventArgs) Handles MnuRptFinPos.Click
        RptNo = "FINPOSN"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        RptFinancialPosition.FinancialPosition(RptNo)
    End Sub

    Private Sub MnuRptCashFlow_Click(sender As Object, e As EventArgs) Handles MnuRptCashFlow.Click
        RptNo = "CFLOW"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        RptCashFlow.CashFlow(RptNo)
    End Sub

    Private Sub MnuRptServPerf4_Click(sender As Object, e As EventArgs) Handles MnuRptServPerf4.Click
        RptNo = "SERVPERF"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        RptServicePerform.ServicePerformance(RptNo)
    End Sub

    Private Sub MnuRptRecPay_Click(sender As Object, e As EventArgs) Handles MnuRptRecPay.Click
        RptNo = "RECPAY"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        RptReceiptsPayments.ReceiptsPayments(RptNo)
    End Sub

    Private Sub MnuRptResCom_Click(sender As Object, e As EventArgs) Handles MnuRptResCom.Click
        RptNo = "RESCOM"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        RptResourceCommit.ResourceComitt(RptNo)
    End Sub

    Private Sub MntCreateMap_Click(sender As Object, e As EventArgs) Handles MnuCreateMap.Click
        RptNo = "MYOBMAPFILE"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        SysCreateMYOBMapFile.CreateMapFile()
    End Sub

    Private Sub MnuMapCodeFile_Click(sender As Object, e As EventArgs) Handles MnuMapCodeFile.Click
        RptNo = "RPTCODEFILE"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        SysCreateReportCodeFile.CreateReportCodeFile()
    End Sub

    Private Sub MnuCreateTemplate_Click(sender As Object, e As EventArgs) Handles MnuCreateTemplate.Click
        RptNo = "TEMPLATE"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        SysCreateTemplate.CreateTemplate()
    End Sub
    Private Sub MntSelect_Click(sender As Object, e As EventArgs) Handles MnuViewChart.Click
        RptNo = "TIERS"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        FrmFlowChart.ShowDialog()
    End Sub

    ''' <summary>
    ''' Has no Handles clause in this class. It runs the same steps as the View Chart menu item.
    ''' </summary>
    Private Sub TierLevel_Click(sender As Object, e As EventArgs)
        RptNo = "TIERS"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        FrmFlowChart.ShowDialog()
    End Sub
    ''' <summary>
    ''' Tax codes are read only the first time, guarded by TaxCodesRead. ExitOkay is cleared first,
    ''' so every early exit leaves the report blocked. The job and category P&amp;L codes skip the
    ''' preference checks. For example, with TierLevel 0, FINPERF shows "No Tier Level" and does not
    ''' run, while JBPLS goes ahead.
    ''' </summary>
    Private Sub SetThingsUP()

        If TaxCodesRead = False Then ReadTaxCodes(TotLinkedTaxSub)
        ExitOkay = False
        If RptNo = "JBPLS" Or RptNo = "JBPLM" Or RptNo = "CTPLS" Or RptNo = "CTPLM" Then
        Else        'Check tier level against TierLevel
            If TierLevel = 0 Then
                N = MsgBox("Please use 'Preferences' and set up a 'Tier Level'", vbOKOnly, "No Tier Level")
                Exit Sub
            End If
            If DataSourceFileType = "" Then
                N = MsgBox("Please use 'Preferences' and set up a 'Data Source'", vbOKOnly, "No Data Source")
                Exit Sub
            End If
            If ReportOutputType = "" Then
                N = MsgBox("Please use 'Preferences' and set up a 'Output File Type'", vbOKOnly, "No Output File Type")
                Exit Sub
            End If

        End If
        ' Output path and name are cleared so that each report starts with no file left over from
        ' the previous run.
        OutputFilePath = ""
        OutputFileName = ""

        AssignHelpID(HelpContextID)
        EscapeKeyPressed = False
        ExitOkay = True
    End Sub

    ''' <summary>
    ''' ByRef writes straight into the variable passed, which here is the shared HelpContextID. It
    ''' is reset to 0 first, so any RptNo not listed, such as TIERS or JBPLS, ends with 0.
    ''' </summary>
    Public Sub AssignHelpID(ByRef HelpContextID As Short)
        HelpContextID = 0               ' To cover all rubbish
        ' Money in and money out reports
        If RptNo = "SERVPERF" Then HelpContextID = 1030
        If RptNo = "FINPERF" Then HelpContextID = 1030
        If RptNo = "FINPOSN" Then HelpContextID = 1030
        If RptNo = "CFLOW" Then HelpContextID = 1030
        If RptNo = "RECPAY" Then HelpContextID = 1030
        If RptNo = "RESCOM" Then HelpContextID = 1030

        ' System reports
        If RptNo = "MYOBMAPFILE" Then HelpContextID = 1030
        If RptNo = "RPTCODEFILE" Then HelpContextID = 1030
        If RptNo = "TEMPLATE" Then HelpContextID = 1030
    End Sub


    ''' <summary>
    ''' All four job and category P&amp;L entries call one module, and the RptNo passed in tells it
    ''' which variant to produce.
    ''' </summary>
    Private Sub MnuJobPL_Click(sender As Object, e As EventArgs) Handles MnuJobPL.Click
        RptNo = "JBPLS"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        ReportJBPLM.JBPLMReportModule(RptNo)
    End Sub

    Private Sub CategoryPL_Click(sender As Object, e As EventArgs) Handles CategoryPL.Click
        RptNo = "CTPLS"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        N = PrintLastYear
        ReportJBPLM.JBPLMReportModule(RptNo)
    End Sub

    Private Sub MnuCategoryPLM_Click(sender As Object, e As EventArgs) Handles MnuCategoryPLM.Click
        RptNo = "CTPLM"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        ReportJBPLM.JBPLMReportModule(RptNo)
    End Sub

    Private Sub MnuJobPLM_Click(sender As Object, e As EventArgs) Handles MnuJobPLM.Click
        RptNo = "JBPLM"
        SetThingsUP()
        If ExitOkay = False Then Exit Sub
        ReportJBPLM.JBPLMReportModule(RptNo)
    End Sub

    ''' <summary>
    ''' Delegate types whose signatures match ShowCompany, ThreadFinished and ThreadMessage, used by
    ''' ThreadDoLoad.
    ''' </summary>
    Private Delegate Sub ShowCompanyDelegate(Name As String)
    Private Delegate Sub ThreadFinishedDelegate()
    Private Delegate Sub ThreadMessageDelegate(Message As String)
End Class
