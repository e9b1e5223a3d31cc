' Sets up and validates the files needed to produce one financial statement, chosen by the shared
' RptNo code. The Load handler copies that report's stored path and name into ReportOutputPath and
' ReportOutputName, and fills the labels for the tier's map file and the code file. The browse
' buttons pass their starting file to a picker through shared globals, read the choice back, and
' store it against the current report or tier. Exit checks that all three files are named, then
' opens PrintOptions, which decides through ExitOkay whether this form closes.
Option Strict Off
Option Explicit On
Public Class FilterReportFile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each RptNo branch copies its own stored path and name into the shared ReportOutputPath and
    ''' ReportOutputName, which the browse and Exit handlers then use. If RptNo matches no branch,
    ''' both keep whatever values they already held.
    ''' </summary>
    Private Sub FilterSchedule_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ChkTrans.Hide()
        ' default values
        If RptNo = "SERVPERF" Then
            LblTitle.Text = "Statement of Service Performance"
            LblFile.Text = ReportServPerfName
            ReportOutputPath = ReportServPerfPath
            ReportOutputName = ReportServPerfName
        End If
        If RptNo = "FINPERF" Then
            LblTitle.Text = "Statement of Financial Performance"
            LblFile.Text = ReportFinPerfName
            ReportOutputPath = ReportFinPerfPath
            ReportOutputName = ReportFinPerfName
        End If
        If RptNo = "FINPOSN" Then
            LblTitle.Text = "Statement of Financial Position"
            LblFile.Text = ReportFinPosnName
            ReportOutputPath = ReportFinPosnPath
            ReportOutputName = ReportFinPosnName
        End If
        If RptNo = "CFLOW" Then
            LblTitle.Text = "Statement of Cash Flows"
            LblFile.Text = ReportCFLowName
            ReportOutputPath = ReportCFLowPath
            ReportOutputName = ReportCFLowName
            ChkTrans.Show()
            ' Any nonzero IncludeDetails ticks the box, so the True that Exit stores (-1 under
            ' Option Strict Off) also counts as ticked.
            If IncludeDetails <> 0 Then ChkTrans.Checked = True Else ChkTrans.Checked = False
        End If
        If RptNo = "RECPAY" Then
            LblTitle.Text = "Statement of Receipts and Payments"
            LblFile.Text = ReportRecPayName
            ReportOutputPath = ReportRecPayPath
            ReportOutputName = ReportRecPayName
        End If
        If RptNo = "RESCOM" Then
            LblTitle.Text = "Statement of Resources and Commitments"
            LblFile.Text = ReportResComName
            ReportOutputPath = ReportResComPath
            ReportOutputName = ReportResComName
        End If
        sX = "Report File Name "
        GroupBox1.Text = sX
        ' Only tier 3 uses the Tier3 map file; every other TierLevel falls through to Tier4.
        If TierLevel = 3 Then
            LblTier.Text = "Tier Level 3"
            LblMapFile.Text = MapFileTier3Name
        Else
            LblTier.Text = "Tier Level 4"
            LblMapFile.Text = MapFileTier4Name
        End If
        ' Any ReportOutputType other than "StandAlone" is labelled as a template.
        If ReportOutputType = "StandAlone" Then LblFileType.Text = "StandAlone Excel File" Else LblFileType.Text = "Existing Template File"
        If ShowMapCodes Then ChkCodes.Checked = True Else ChkCodes.Checked = False
        LblCodeFile.Text = ReportCodeName
        If ReportOutputType = "Template" Then GroupBox1.Text = "Report file - this should be the name of your TEMPLATE file" Else GroupBox1.Text = "Report file - this should be the name of your STAND ALONE file"
    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' cancel
        ExitOkay = False
        Me.Close()
    End Sub

    Private Sub CmdFile2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdFile2.Click


        OutputFileType = "EXCEL"
        If ReportOutputType = "StandAlone" Then
            ' report file is an output
            If Not ReportOutputPath = "" And Not ReportOutputName = "" Then
                OutputFilePath = ReportOutputPath : OutputFileName = ReportOutputName
            End If
            Call GetOutputFileName(ExitOkay, OutputFileType)
            LblFile.Text = OutputFileName
            ReportOutputPath = OutputFilePath : ReportOutputName = OutputFileName
            ' The choice is stored against the current report code, so the next Load for the same
            ' RptNo shows it.
            If RptNo = "SERVPERF" Then ReportServPerfPath = OutputFilePath : ReportServPerfName = OutputFileName
            If RptNo = "FINPERF" Then ReportFinPerfPath = OutputFilePath : ReportFinPerfName = OutputFileName
            If RptNo = "FINPOSN" Then ReportFinPosnPath = OutputFilePath : ReportFinPosnName = OutputFileName
            If RptNo = "CFLOW" Then ReportCFLowPath = OutputFilePath : ReportCFLowName = OutputFileName
            If RptNo = "RECPAY" Then ReportRecPayPath = OutputFilePath : ReportRecPayName = OutputFileName
            If RptNo = "RESCOM" Then ReportResComPath = OutputFilePath : ReportResComName = OutputFileName
        End If
        If ReportOutputType = "Template" Then
            ' report file is existing template
            TargetPath = ReportOutputPath : TargetFile = ReportOutputName : TargetType = "EXCEL"
            LblFile.Text = ReportOutputName
            ' The picker's Text is set first, so its title names the file being chosen.
            FilePath.Text = "Report Output File" : FilePath.ChgFile_Click(Nothing, New System.EventArgs())
            LblFile.Text = TargetFile : ReportOutputPath = TargetPath : ReportOutputName = TargetFile
            If RptNo = "SERVPERF" Then ReportServPerfPath = ReportOutputPath : ReportServPerfName = ReportOutputName
            If RptNo = "FINPERF" Then ReportFinPerfPath = ReportOutputPath : ReportFinPerfName = ReportOutputName
            If RptNo = "FINPOSN" Then ReportFinPosnPath = ReportOutputPath : ReportFinPosnName = ReportOutputName
            If RptNo = "CFLOW" Then ReportCFLowPath = ReportOutputPath : ReportCFLowName = ReportOutputName
            If RptNo = "RECPAY" Then ReportRecPayPath = ReportOutputPath : ReportRecPayName = ReportOutputName
            If RptNo = "RESCOM" Then ReportResComPath = ReportOutputPath : ReportResComName = ReportOutputName
        End If
    End Sub
    Private Sub CmdMapFile_Click(sender As System.Object, e As System.EventArgs) Handles CmdMapFile.Click

        ' The tier picks which stored map file pair is offered and then overwritten. For example,
        ' TierLevel 4 reads and writes MapFileTier4Path and MapFileTier4Name.
        If TierLevel = 3 Then TargetPath = MapFileTier3Path : TargetFile = MapFileTier3Name Else TargetPath = MapFileTier4Path : TargetFile = MapFileTier4Name
        TargetType = "EXCEL"
        LblMapFile.Text = MapFileName

        FilePath.Text = "Report Map File" : FilePath.ChgFile_Click(Nothing, New System.EventArgs())

        LblMapFile.Text = TargetFile
        If TierLevel = 3 Then MapFileTier3Path = TargetPath : MapFileTier3Name = TargetFile Else MapFileTier4Path = TargetPath : MapFileTier4Name = TargetFile
        ' Clearing this flag means any code that checks it treats the newly chosen map file as not
        ' yet read.
        MapFileHasBeenRead = False
    End Sub
    Private Sub CmdDescrFile_Click(sender As System.Object, e As System.EventArgs) Handles CmdCodeFile.Click

        TargetPath = ReportCodePath : TargetFile = ReportCodeName : TargetType = "EXCEL"
        LblCodeFile.Text = ReportCodeName

        FilePath.Text = "Report Code File" : FilePath.ChgFile_Click(Nothing, New System.EventArgs())

        LblCodeFile.Text = TargetFile
        ReportCodePath = TargetPath : ReportCodeName = TargetFile
        ' The flag is cleared for the same reason as for the map file: codes from the newly chosen
        ' file are treated as unread.
        MapCodesHaveBeenRead = False
    End Sub
    Private Sub Exit_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exit_Renamed.Click
        ' exit form
        If ChkCodes.Checked Then ShowMapCodes = True Else ShowMapCodes = False
        ' Under Option Strict Off, IncludeDetails receives the Boolean directly, and the Load
        ' check above reads it back as nonzero.
        If ChkTrans.Checked Then IncludeDetails = True Else IncludeDetails = False
        ' The tier-specific map file is copied into MapFilePath and MapFileName, which the check
        ' below and later report code read.
        If TierLevel = 3 Then MapFilePath = MapFileTier3Path : MapFileName = MapFileTier3Name Else MapFilePath = MapFileTier4Path : MapFileName = MapFileTier4Name
        ' N works as a flag: any empty path or name among the three files sets it to 1. For
        ' example, an empty ReportCodeName shows the message and the form stays open.
        N = 0
        If ReportOutputPath = "" Or ReportOutputName = "" Then N = 1
        If MapFilePath = "" Or MapFileName = "" Then N = 1
        If ReportCodePath = "" Or ReportCodeName = "" Then N = 1
        If N = 1 Then
            sTxt = "Please complete (or create) all three file names." & vbCrLf
            sTxt = sTxt & "   If you are starting the process, use 'Maintenance' to create the files"
            ' N is reused here only to hold the message box result.
            N = MsgBox(sTxt, vbOKOnly, "File Names")
        Else
            OutputFilePath = ReportOutputPath : OutputFileName = ReportOutputName
            ' PrintOptions is modal and decides whether this form closes. If ExitOkay comes back
            ' False, the form stays open so the user can adjust the files.
            PrintOptions.ShowDialog()
            If Not ExitOkay Then Exit Sub
            ExitOkay = True
            Me.Close()
        End If


    End Sub
    Private Sub FilterSchedule_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Escape behaves like the cancel button.
        If KeyCode = System.Windows.Forms.Keys.Escape Then ExitOkay = False : Me.Close()
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            ' HtmlHelp with HH_HELP_CONTEXT opens the topic in HelpFileName that matches the
            ' numeric HelpContextID, the same value passed to AssignHelpID just before.
            OneReport.AssignHelpID(HelpContextID)
            HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
        End If
    End Sub

End Class
