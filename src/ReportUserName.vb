Option Strict Off
Option Explicit On
''' <summary>
''' Asks the heading of a consolidated report: OK sets ConsolidateReportHeading and ExitOkay.
''' </summary>
Friend Class ReportUserName
	Inherits System.Windows.Forms.Form


	Private Sub ReportUserName_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.StartPosition = FormStartPosition.CenterScreen
        ' A heading is offered from the kind of report; it can be typed over.
        If RptNo = "CTPLM" Or RptNo = "CTPLS" Then
            TxtHeading.Text = "Consolidated Categories"
        Else
            TxtHeading.Text = "Consolidated " & JobDefinition
        End If

    End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		ExitOkay = False
		Me.Close()

	End Sub

	Private Sub Exit_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exit_Renamed.Click

		If Trim(TxtHeading.Text) = "" Then
			iMsgR = MsgBox("Please enter a heading for the report", MsgBoxStyle.OkOnly, Me.Text)
			Exit Sub
		End If
		ConsolidateReportHeading = Trim(TxtHeading.Text)
		ExitOkay = True
		Me.Close()

	End Sub

    Private Sub ReportUserName_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview lets the form see Escape before the focused control.
        If e.KeyCode = Keys.Escape Then
            AllCommonStuff.ExitOkay = False
            Me.Close()
        End If
    End Sub

End Class
