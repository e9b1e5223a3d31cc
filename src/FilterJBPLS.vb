Option Strict Off
Option Explicit On
''' <summary>
''' Options of the period Job and Category Profit and Loss (JBPLS, CTPLS). The Year to Date and the
''' Last Year figures share one column there, so only one of the two can be ticked.
''' </summary>
Friend Class FilterJBPLS
	Inherits System.Windows.Forms.Form


	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		ExitOkay = False
		Me.Close()

	End Sub


	Private Sub FilterJBPLS_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.StartPosition = FormStartPosition.CenterScreen

        ' Only -1 counts as on here; any other nonzero value loads unchecked.
        If Consolidate = -1 Then
            ChkCons.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            ChkCons.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If CombineSubCodes Then
            ChkCombine.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            ChkCombine.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If IncludeCents = True Then
            ChkCents.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            ChkCents.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        ChkYTD.Checked = PrintYTD
        ChkLastYear.Checked = (PrintLastYear <> 0 And Not PrintYTD)
        ChkPercent.Checked = IncludePercentCols
        ChkLoading.Checked = UseLoadFactor
        ChkNoLoading.Checked = (NoDisplayLoading <> 0)
        ChkNoLoading.Enabled = ChkLoading.Checked
        If ExcludeSubTotals = False Then
            ChkSubTot.Checked = True
        Else
            ChkSubTot.Checked = False
        End If
        If NewPageFlag Then
            ChkNewJobPage.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            ChkNewJobPage.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If RptNo = "CTPLS" Then
            Me.Text = "Category Report Options"
            ChkCons.Text = "Consolidate Categories"
            ChkNewJobPage.Text = "New Page for each Category"
        End If

        CmbLevel.Items.Clear()
        CmbLevel.Items.Add("Level 1")
        CmbLevel.Items.Add("Level 2")
        CmbLevel.Items.Add("Level 3")
        CmbLevel.Items.Add("Level 4")
        ' A stored level outside 1 to 4 shows as "Level 4" (index 3).
        N = UseJobLevel - 1
        If N < 0 Or N > 3 Then
            N = 3
        End If
        CmbLevel.Text = CmbLevel.Items(N)
        CmbLevel.Enabled = True

    End Sub

	Private Sub Exit_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exit_Renamed.Click

		If ChkCons.Checked = True Then
			Consolidate = - 1
		Else
			Consolidate = 0
		End If
		If ChkCombine.CheckState = System.Windows.Forms.CheckState.Checked Then
			CombineSubCodes = True
		Else
			CombineSubCodes = False
		End If
		IncludeCents = ChkCents.Checked
		PrintYTD = ChkYTD.Checked
		' The period report reads PrintLastYear itself, the monthly one sets it from IncludeLastYear.
		If ChkLastYear.Checked Then
			IncludeLastYear = -1
		Else
			IncludeLastYear = 0
		End If
		PrintLastYear = IncludeLastYear
		IncludePercentCols = ChkPercent.Checked
		UseLoadFactor = ChkLoading.Checked
		If ChkNoLoading.Checked Then
			NoDisplayLoading = 1
		Else
			NoDisplayLoading = 0
		End If
		If ChkSubTot.Checked = True Then
			' The stored flag is the inverse of the box: checked means subtotals are kept, so 0.
			ExcludeSubTotals = 0
		Else
			ExcludeSubTotals = - 1
		End If
		If ChkNewJobPage.CheckState = System.Windows.Forms.CheckState.Checked Then
			NewPageFlag = - 1
		Else
			NewPageFlag = 0
		End If

		' "Level 1" to "Level 4" sort in numeric order, so the index plus one is the level.
		PrintLevel = CmbLevel.SelectedIndex + 1
		If PrintLevel < 1 Or PrintLevel > 4 Then
			PrintLevel = 4
		End If
		UseJobLevel = PrintLevel

		PrintOptions.ShowDialog()

		' If the print options dialog leaves ExitOkay False this form stays open so the options
		' can be changed.
		If ExitOkay = False Then
			Exit Sub
		End If
		ExitOkay = True
        Me.Close()

	End Sub

    Private Sub ChkYTD_CheckedChanged(sender As Object, e As EventArgs) Handles ChkYTD.CheckedChanged
        If ChkYTD.Checked Then ChkLastYear.Checked = False
    End Sub

    Private Sub ChkLastYear_CheckedChanged(sender As Object, e As EventArgs) Handles ChkLastYear.CheckedChanged
        If ChkLastYear.Checked Then ChkYTD.Checked = False
    End Sub

    Private Sub ChkLoading_CheckedChanged(sender As Object, e As EventArgs) Handles ChkLoading.CheckedChanged
        ChkNoLoading.Enabled = ChkLoading.Checked
    End Sub

    Private Sub FilterJBPLS_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview lets the form see Escape before the focused control.
        If e.KeyCode = Keys.Escape Then
            AllCommonStuff.ExitOkay = False
            Me.Close()
        End If
    End Sub

End Class
