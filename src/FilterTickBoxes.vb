Option Strict Off
Option Explicit On
''' <summary>
''' Tick list of the items to report. The caller fills LstGroup with CLstItem entries whose
''' ItemData is the item's subscript, sizes AryTBItemSelected, sets the fields below and runs
''' FilterTickBoxes_Load before ShowDialog. OK sets AryTBItemSelected(ItemData) for every ticked
''' item, NbrSelected and ExitOkay.
''' </summary>
Friend Class FilterTickBoxes
	Inherits System.Windows.Forms.Form

	Public TotTBSub As Integer              ' Upper bound of the selection array
	Public CurrentArray As String           ' Report whose selection is made ("JBPLM": AryTBItemSelected)
	Public CanPreSelect As Boolean          ' True = Select All and Clear All are offered
	Public Showing As Boolean               ' True from set up until the dialog closes


	Public Sub FilterTickBoxes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.StartPosition = FormStartPosition.CenterScreen
        CmdSelectAll.Visible = CanPreSelect
        CmdClearAll.Visible = CanPreSelect

        ' Items already marked in the selection array start ticked.
        If CanPreSelect Then
            For I = 0 To LstGroup.Items.Count - 1
                sItem = LstGroup.Items(I)
                If sItem.ItemData <= TotTBSub Then
                    If AryTBItemSelected(sItem.ItemData) Then LstGroup.SetItemChecked(I, True)
                End If
            Next I
        End If

    End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		ExitOkay = False
		Showing = False
		Me.Close()

	End Sub

	Private Sub Exit_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exit_Renamed.Click

		If LstGroup.CheckedItems.Count = 0 Then
			iMsgR = MsgBox("Please tick at least one item", MsgBoxStyle.OkOnly, Me.Text)
			Exit Sub
		End If

		For I = 1 To TotTBSub
			AryTBItemSelected(I) = False
		Next I
		NbrSelected = 0
		For Each sItem In LstGroup.CheckedItems
			AryTBItemSelected(sItem.ItemData) = True
			NbrSelected += 1
		Next

		ExitOkay = True
		Showing = False
		Me.Close()

	End Sub

	Private Sub CmdSelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSelectAll.Click
		For I = 0 To LstGroup.Items.Count - 1
			LstGroup.SetItemChecked(I, True)
		Next I
	End Sub

	Private Sub CmdClearAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClearAll.Click
		For I = 0 To LstGroup.Items.Count - 1
			LstGroup.SetItemChecked(I, False)
		Next I
	End Sub

    Private Sub FilterTickBoxes_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview lets the form see Escape before the focused control.
        If e.KeyCode = Keys.Escape Then
            AllCommonStuff.ExitOkay = False
            Showing = False
            Me.Close()
        End If
    End Sub

End Class
