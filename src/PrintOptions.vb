''' <summary>
''' Asked after the file choice: what to do with the report. Sets OutputFileAction ("EXCEL", "PDF",
''' "PRINTER" or "PREVIEW"), KeepExcelFile, LeaveExcelClosed and ExitOkay; ExitOkay False keeps
''' the calling filter open.
''' </summary>
Public Class PrintOptions

    Private Sub PrintOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any other OutputFileAction shows as the plain Excel file, as CloseOutputFile treats it.
        If OutputFileAction = "PDF" Then
            OptPDF.Checked = True
        ElseIf OutputFileAction = "PRINTER" Then
            OptPrinter.Checked = True
        ElseIf OutputFileAction = "PREVIEW" Then
            OptPreview.Checked = True
        Else
            OptExcel.Checked = True
        End If
        If KeepExcelFile <> 0 Then ChkKeep.Checked = True Else ChkKeep.Checked = False
        If LeaveExcelClosed Then ChkLeaveClosed.Checked = True Else ChkLeaveClosed.Checked = False
        SetChecks()
        ' Closing any way other than OK leaves ExitOkay False.
        ExitOkay = False
    End Sub

    ''' <summary>
    ''' Keeping the Excel file matters only when it is turned into a PDF or printed, and nothing
    ''' is opened afterwards when the report goes to the printer.
    ''' </summary>
    Private Sub SetChecks()
        ChkKeep.Enabled = Not OptExcel.Checked
        ChkLeaveClosed.Enabled = OptExcel.Checked Or OptPDF.Checked
    End Sub

    Private Sub Opt_CheckedChanged(sender As Object, e As EventArgs) Handles OptExcel.CheckedChanged, OptPDF.CheckedChanged, OptPrinter.CheckedChanged, OptPreview.CheckedChanged
        SetChecks()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ExitOkay = False
        Me.Close()
    End Sub

    Private Sub CmdOkay_Click(sender As Object, e As EventArgs) Handles CmdOkay.Click
        If OptPDF.Checked Then
            OutputFileAction = "PDF"
        ElseIf OptPrinter.Checked Then
            OutputFileAction = "PRINTER"
        ElseIf OptPreview.Checked Then
            OutputFileAction = "PREVIEW"
        Else
            OutputFileAction = "EXCEL"
        End If
        If ChkKeep.Checked And OutputFileAction <> "EXCEL" Then KeepExcelFile = -1 Else KeepExcelFile = 0
        If ChkLeaveClosed.Checked Then LeaveExcelClosed = True Else LeaveExcelClosed = False
        ExitOkay = True
        Me.Close()
    End Sub
End Class
