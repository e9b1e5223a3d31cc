''' <summary>
''' Picks the Excel template file for tier level 3, or for tier 4 when TierLevel is anything else.
''' Load shows the tier's remembered template name. The template button copies that tier's path and
''' name into the shared output fields, calls GetOutputFileName, then stores the result back into
''' that tier's fields. OK and Cancel only set ExitOkay, so a template chosen before Cancel stays
''' stored.
''' </summary>
Public Class FilterCreateTemplate
    Private Sub CreateTemplate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        sX = "Make a Template File for "
        If TierLevel = 3 Then
            sX = sX & "Tier Level 3"
            If TemplateTier3Path <> "" And TemplateTier3Name <> "" Then
                Me.LblTemplateFile.Text = TemplateTier3Name
            End If
        Else
            sX = sX & "Tier Level 4"
            If TemplateTier4Path <> "" And TemplateTier4Name <> "" Then
                Me.LblTemplateFile.Text = TemplateTier4Name
            End If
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

    Private Sub CmdTemplateFile_Click(sender As Object, e As EventArgs) Handles CmdTemplateFile.Click
        'Output File Details
        If TierLevel = 3 Then
            ' Seeding the shared output fields hands GetOutputFileName the file this tier last
            ' used.
            OutputFilePath = TemplateTier3Path
            OutputFileName = TemplateTier3Name
        Else
            OutputFilePath = TemplateTier4Path
            OutputFileName = TemplateTier4Name
        End If
        OutputFileType = "EXCEL"
        'Find the file if it exists
        GetOutputFileName(ExitOkay, OutputFileType)
        Me.LblTemplateFile.Text = OutputFileName
        If TierLevel = 3 Then
            TemplateTier3Path = OutputFilePath
            TemplateTier3Name = OutputFileName
        Else
            TemplateTier4Path = OutputFilePath
            TemplateTier4Name = OutputFileName
        End If
    End Sub

    Private Sub CreateTemplate_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ExitOkay = False
            Me.Close()
        End If
        ' OneReport.AssignHelpID sets HelpContextID from RptNo before the help opens at that
        ' context; any code it does not list gives 0.
        If e.KeyCode = Keys.F1 Then
            CharityReports.OneReport.AssignHelpID(HelpContextID)
            HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
        End If
    End Sub
End Class
