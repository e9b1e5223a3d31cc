' Shows the report's shared option settings as check boxes and a level combo box, and copies the
' user's choices back into those settings when the confirm button is pressed. Several settings
' store true as -1 and false as 0. Confirming saves the choices first, then opens the PrintOptions
' dialog, and this form closes only if ExitOkay is true after that dialog returns. Cancel and
' Escape set ExitOkay to false and close the form.
Option Strict Off
Option Explicit On
Friend Class FilterJBPLM
	Inherits System.Windows.Forms.Form
	
	Public ColumnsWeekly As Boolean
	Public UseLastYearFile As Boolean


	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' Clearing ExitOkay tells whoever opened this form that the options were cancelled.
		ExitOkay = False
		Me.Close()
		
	End Sub
	
	
	Private Sub FilterJBPLM_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.StartPosition = FormStartPosition.CenterScreen

        ' Only -1 counts as consolidated here, so any other value leaves the box unchecked.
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
        If IncludeLastYear Then
            ChkLastYear.Checked = True
        Else
            ChkLastYear.Checked = False
        End If
        If IncludePercentCols = True Then
            ChkPercent.Checked = True
        Else
            ChkPercent.Checked = False
        End If
        ' The meaning is inverted: a checked box means subtotals are shown, so ExcludeSubTotals
        ' false checks it.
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


        CmbLevel.Items.Clear()
        CmbLevel.Items.Add("Level 1")
        CmbLevel.Items.Add("Level 2")
        CmbLevel.Items.Add("Level 3")
        CmbLevel.Items.Add("Level 4")
        ' Maps the stored level 1 to 4 onto combo index 0 to 3. For example, UseJobLevel 2 gives
        ' index 1, "Level 2". A value of 0 or 7 falls back to index 3, "Level 4".
        N = UseJobLevel - 1
        If N < 0 Or N > 3 Then
            N = 3
        End If
        CmbLevel.Text = CmbLevel.Items(N)
        CmbLevel.Enabled = True

        ' Windows Vista Help call
        OneReport.AssignHelpID(1488)

    End Sub
	
	''' <summary>
	''' Confirm handler that saves every control back into the shared settings, using the same -1/0
	''' encoding the load step reads.
	''' </summary>
	Private Sub Exit_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exit_Renamed.Click
		
		If ChkCons.Enabled Then
			N = 1
		End If
		
		ColumnsWeekly = False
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
		If ChkCents.Checked = True Then
			IncludeCents = True
		Else
			IncludeCents = False
		End If
		If ChkLastYear.Checked Then
			IncludeLastYear = -1
		Else
			IncludeLastYear = 0
		End If
		If ChkPercent.Checked = True Then
			IncludePercentCols = True
		Else
			IncludePercentCols = False
		End If
		If ChkSubTot.Checked = True Then
			ExcludeSubTotals = 0
		Else
			ExcludeSubTotals = - 1
		End If
		If ChkNewJobPage.CheckState = System.Windows.Forms.CheckState.Checked Then
			NewPageFlag = - 1
		Else
			NewPageFlag = 0
		End If
		
		' With nothing selected, SelectedIndex is -1, so PrintLevel becomes 0 and is reset to 4.
		PrintLevel = CmbLevel.SelectedIndex + 1
		If PrintLevel < 1 Or PrintLevel > 4 Then
			PrintLevel = 4
		End If
		UseJobLevel = PrintLevel
		
		' The settings are already stored before this dialog opens. ExitOkay is read only after it
		' closes.
		PrintOptions.ShowDialog()
		
		If ExitOkay = False Then
			Exit Sub
		End If
		ExitOkay = True
        Me.Close()
		
		Exit Sub

	End Sub
	
	Private Sub OptLastFile_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

		' When selected, the name from GetOldFileName is cut back to its last path part by
		' scanning sX from the end for a separator. For example, "C:\data\old.dat" becomes
		' "old.dat".
		If eventSender.Checked Then

			ReportJBPLM.GetOldFileName(sX, Okay)

			If Okay Then
				I = Len(sX)
				Do While I >= 1
					If Mid(sX, I, 1) = IO.Path.DirectorySeparatorChar Then
						sX = Mid(sX, I + 1)
						Exit Do
					End If
					I = I - 1
				Loop 
			End If
			
		End If
		
	End Sub
	
	Private Sub OptThisFile_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

		If eventSender.Checked Then
		End If
		
	End Sub

    Private Sub ChkLastYear_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub FilterJBPLM_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview lets the form see Escape and F1 before the focused control.
        If e.KeyCode = Keys.Escape Then
            ' Escape cancels exactly as Command1 does.
            AllCommonStuff.ExitOkay = False
            Me.Close()
        End If
        If e.KeyCode = Keys.F1 Then
            ' F1 opens the help file at this form's context ID.
            OneReport.AssignHelpID(HelpContextID)
            HtmlHelp(0, AllCommonStuff.HelpFileName, HH_HELP_CONTEXT, AllCommonStuff.HelpContextID)
        End If
    End Sub


End Class
