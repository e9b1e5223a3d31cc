' Edits the program's shared report settings through a dialog. On load, the current shared values
' and this form's own RetainPW and MyDot fields are copied into check boxes, combo boxes and a
' text box. The OK handler copies them back, writing -1 for on and 0 for off, then sets ExitOkay
' to True and calls Main_Form.SetTierButtons. The cancel handler only sets ExitOkay to False and
' closes, so nothing edited in the dialog is stored. Changing the tier rebuilds the output list so
' that its template entry names the chosen tier.
Option Strict Off
Option Explicit On
Friend Class Preferences
	Inherits System.Windows.Forms.Form
	    Public LabelOrientation As String
	    ''' <summary>
	    ''' MyDot and RetainPW hold -1 when on and 0 when off. MyDotChoice is "E" for the always
	    ''' option and "O" for the once option.
	    ''' </summary>
	    Public MyDot As Short
	    Public MyDotChoice As String
	    Public NoAccountIndents As Short
	    Public NoCompanyAddress As Short
	    Public ShowLogin As Short
	    Public RetainPW As Short
	    Public TrdAcNoCheck As Boolean

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		ExitOkay = False
		Me.Close()
	End Sub

	Private Sub Exit_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exit_Renamed.Click
		
		If ChkDate.CheckState = System.Windows.Forms.CheckState.Checked Then
			DatefromKeys = - 1
		Else
			DatefromKeys = 0
		End If
	
		' One box, ChkInclGJ, sets both CalculatePCSales (0 when checked) and IncludeJournals (-1
		' when checked), so OK always leaves the two as opposites.
		If ChkInclGJ.CheckState = System.Windows.Forms.CheckState.Checked Then
			CalculatePCSales = 0
		Else
			CalculatePCSales = - 1
		End If

        If ChkInclLastYr.Checked Then
            IncludeLastYear = -1
        Else
            IncludeLastYear = 0
        End If

        If ChkSpaceZero.CheckState = System.Windows.Forms.CheckState.Checked Then
            SpacesforZeroValues = -1
        Else
            SpacesforZeroValues = 0
        End If

        If ChkRetainPW.CheckState = System.Windows.Forms.CheckState.Checked Then
            RetainPW = -1
        Else
            RetainPW = 0
        End If

        If ChkInclGJ.Checked Then
            IncludeJournals = -1
        Else
            IncludeJournals = 0
        End If
        ' These two values are fixed on every OK, whatever the controls show, and a zero BodyFont
        ' is replaced with 9.
        RetainCurrency = 0
		ConvertToLocal = - 1

		If BodyFont = 0 Then BodyFont = 9
		
        If Source.Text.Contains("MYOB") Then
            DataSourceFileType = "MYOB"
		Else
			DataSourceFileType = "EXCEL"
		End If

        ' Any tier text without "3" gives 4.
        If CmbTier.Text.Contains("3") Then
            TierLevel = 3
        Else
            TierLevel = 4
        End If

        If CmbOutput.Text().Contains("Alone") Then
            ReportOutputType = "StandAlone"
        Else
            ReportOutputType = "Template"
        End If

		If ChkMyDot.Checked Then
			MyDot = - 1
			' MyDotChoice is written only while ChkMyDot is checked; otherwise its earlier value
			' is kept.
			If OptAlways.Checked = True Then
				MyDotChoice = "E"
			Else
				MyDotChoice = "O"
			End If
		Else
			MyDot = 0
		End If

        If TxtServer.Text <> "" Then
            APIServerName = TxtServer.Text
        Else
            APIServerName = ""
        End If
        ' Called after TierLevel is assigned, so it sees the new value.
        Main_Form.SetTierButtons()

		ExitOkay = True
		Me.Close()
	End Sub
	
	Private Sub Preferences_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.StartPosition = FormStartPosition.CenterScreen

        ' Any nonzero value counts as on here, as with the other bare If tests on these settings.
        If DatefromKeys Then
			ChkDate.CheckState = System.Windows.Forms.CheckState.Checked 
		Else
			ChkDate.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
	
		If CalculatePCSales Then
			ChkInclGJ.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			ChkInclGJ.CheckState = System.Windows.Forms.CheckState.Checked 
		End If

        If IncludeLastYear Then
            ChkInclLastYr.Checked = True
        Else
            ChkInclLastYr.Checked = False
        End If

        If SpacesforZeroValues = -1 Then
            ChkSpaceZero.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            ChkSpaceZero.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        If RetainPW = -1 Then
            ChkRetainPW.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            ChkRetainPW.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        ' This runs after the CalculatePCSales step, so IncludeJournals decides how ChkInclGJ is
        ' shown.
        If IncludeJournals Then
            ChkInclGJ.Checked = True
        Else
            ChkInclGJ.Checked = False
        End If

        Source.Items.Clear()
        Source.Items.Add("MYOB Business file")
		Source.Text = Source.Items.Item(0)
		
		' Setting CmbTier.Text fires SelectedIndexChanged, which leaves TierLevel as it is; the
		' saved value is put back afterwards all the same.
		N = TierLevel
		CmbTier.Items.Clear()
		CmbTier.Items.Add("Tier Level 3")
		CmbTier.Items.Add("Tier Level 4")
		CmbTier.Text = CmbTier.Items.Item(0)
		' Only a saved 4 selects the second entry. For example, a TierLevel of 0 shows "Tier Level
		' 3" but stays 0 until OK writes 3.
		If N = 4 Then CmbTier.Text = CmbTier.Items.Item(1)
		
		TierLevel = N
		
		CmbOutput.Items.Clear()
		CmbOutput.Items.Add("Stand Alone Excel file")
		If TierLevel = 3 Then
            CmbOutput.Items.Add("Tier 3 Template file")
        Else
            CmbOutput.Items.Add("Tier 4 Template file")
        End If
		CmbOutput.Text = CmbOutput.Items.Item(0)

        ' Only "Template" picks the second entry; any other value, including empty, leaves the
        ' stand-alone file chosen.
        Select Case ReportOutputType
            Case "Template"
                CmbOutput.Text = CmbOutput.Items.Item(1)
        End Select
		
        ChkMyDot.Checked = False

        If MyDot Then
            ChkMyDot.Checked = True
            OptAlways.Checked = True
            ' An empty choice defaults to "E", so OptAlways stays checked unless the saved choice
            ' is "O".
            If MyDotChoice = "" Then MyDotChoice = "E"
            If MyDotChoice = "O" Then OptOnce.Checked = True
        Else
            OptAlways.Enabled = False
            OptOnce.Enabled = False
        End If

        If APIServerName <> "" Then
            TxtServer.Text = APIServerName
        Else
            TxtServer.Text = ""
        End If
	End Sub
	
	''' <summary>
	''' This relabels the template entry for the chosen tier and keeps the current output choice;
	''' TierLevel is written only by OK.
	''' </summary>
	Private Sub CmbTier_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbTier.SelectedIndexChanged
        Dim Tier As Short
        Dim OutputType As String
		
        If CmbTier.Text.Contains("3") Then
            Tier = 3
        Else
            Tier = 4
        End If
        ' Read before the list is cleared, since clearing loses the current text. For example,
        ' "Tier 3 Template file" with Tier 4 now chosen becomes "Tier 4 Template file".
        If CmbOutput.Text.Contains("Alone") Then OutputType = "StandAlone" Else OutputType = "Template"

		CmbOutput.Items.Clear()
		CmbOutput.Items.Add("Stand Alone Excel file")
        If Tier = 3 Then
            CmbOutput.Items.Add("Tier 3 Template file")
        Else
            CmbOutput.Items.Add("Tier 4 Template file")
        End If
		CmbOutput.Text = CmbOutput.Items.Item(0)
		
		Select Case OutputType
			Case "Template"
				CmbOutput.Text = CmbOutput.Items.Item(1)
		End Select
	End Sub

    Private Sub FrameGenRptMode_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)

    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
    End Sub
End Class
