''' <summary>
''' Dialog for choosing an Excel map file for the current tier: TierLevel 3 uses the tier 3 fields,
''' and any other value uses the tier 4 fields. On load it shows the stored name for that tier. The
''' map file button loads that tier's path and name into the shared output fields, calls
''' GetOutputFileName, then copies the result back. Escape, Cancel and Okay close the form,
''' recording the outcome in ExitOkay.
''' </summary>
Public Class FilterCreateMapFile
    Private Sub CreateMapFile_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        sX = "Make a Map File for "
        If TierLevel = 3 Then
            sX = sX & "Tier Level 3"
            ' The label keeps its designer text unless both the path and the name are non-empty.
            If MapFileTier3Path <> "" And MapFileTier3Name <> "" Then
                Me.LblMapFile.Text = MapFileTier3Name
            End If
        Else
            sX = sX & "Tier Level 4"
            If MapFileTier4Path <> "" And MapFileTier4Name <> "" Then
                Me.LblMapFile.Text = MapFileTier4Name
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

    Private Sub CmdMapFile_Click(sender As Object, e As EventArgs) Handles CmdMapFile.Click
        'Output File Details
        If TierLevel = 3 Then
            OutputFilePath = MapFileTier3Path
            OutputFileName = MapFileTier3Name
        Else
            OutputFilePath = MapFileTier4Path
            OutputFileName = MapFileTier4Name
        End If
        OutputFileType = "EXCEL"
        'Find the file if it exists
        GetOutputFileName(ExitOkay, OutputFileType)
        Me.LblMapFile.Text = OutputFileName
        ' The stored tier values follow whatever GetOutputFileName left in OutputFilePath and
        ' OutputFileName.
        If TierLevel = 3 Then
            MapFileTier3Path = OutputFilePath
            MapFileTier3Name = OutputFileName
        Else
            MapFileTier4Path = OutputFilePath
            MapFileTier4Name = OutputFileName
        End If
    End Sub

    Private Sub CreateMapFile_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ExitOkay = False
            Me.Close()
        End If
        ' F1 passes HelpContextID to AssignHelpID, then opens HelpFileName at that context.
        If e.KeyCode = Keys.F1 Then
            CharityReports.OneReport.AssignHelpID(HelpContextID)
            HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
        End If
    End Sub
End Class
