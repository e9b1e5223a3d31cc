Public Class FilterMapCodeFile
    Private Sub MapCodeFile_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        sX = "Make a Report Code File for "
        ' Any TierLevel other than 3 is treated as tier 4; there is one Report Code File name for
        ' both tiers.
        If TierLevel = 3 Then
            sX = sX & "Tier Level 3"
        Else
            sX = sX & "Tier Level 4"
        End If
        ' The label is only filled when both path and name are set; otherwise it stays blank.
        If ReportCodePath <> "" And ReportCodeName <> "" Then
            Me.LblCodeFile.Text = ReportCodeName
        End If
        Me.GroupBox1.Text = sX
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ExitOkay = False
        Me.Close()
    End Sub

    Private Sub CmdOkay_Click(sender As Object, e As EventArgs) Handles CmdOkay.Click
        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub CmdCodeFile_Click(sender As Object, e As EventArgs) Handles CmdCodeFile.Click
        'Output File Details
        ' Seed the shared output fields, so GetOutputFileName is handed the remembered file.
        OutputFilePath = ReportCodePath
        OutputFileName = ReportCodeName
        OutputFileType = "EXCEL"
        'Find the file if it exists
        GetOutputFileName(ExitOkay, OutputFileType)
        Me.LblCodeFile.Text = OutputFileName
        ReportCodePath = OutputFilePath
        ReportCodeName = OutputFileName
    End Sub

    ''' <summary>
    ''' KeyPreview is set, so these keys reach the form even when a button has focus.
    ''' </summary>
    Private Sub MapCodeFile_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ExitOkay = False
            Me.Close()
        End If
        If e.KeyCode = Keys.F1 Then
            CharityReports.OneReport.AssignHelpID(HelpContextID)
            HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
        End If
    End Sub
End Class
