<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FilterJBPLS
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents ChkCons As System.Windows.Forms.CheckBox
    Public WithEvents ChkCombine As System.Windows.Forms.CheckBox
    Public WithEvents ChkCents As System.Windows.Forms.CheckBox
    Public WithEvents ChkYTD As System.Windows.Forms.CheckBox
    Public WithEvents ChkLastYear As System.Windows.Forms.CheckBox
    Public WithEvents ChkPercent As System.Windows.Forms.CheckBox
    Public WithEvents ChkLoading As System.Windows.Forms.CheckBox
    Public WithEvents ChkNoLoading As System.Windows.Forms.CheckBox
    Public WithEvents ChkSubTot As System.Windows.Forms.CheckBox
    Public WithEvents ChkNewJobPage As System.Windows.Forms.CheckBox
    Public WithEvents CmbLevel As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Exit_Renamed = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.ChkCons = New System.Windows.Forms.CheckBox()
        Me.ChkCombine = New System.Windows.Forms.CheckBox()
        Me.ChkCents = New System.Windows.Forms.CheckBox()
        Me.ChkYTD = New System.Windows.Forms.CheckBox()
        Me.ChkLastYear = New System.Windows.Forms.CheckBox()
        Me.ChkPercent = New System.Windows.Forms.CheckBox()
        Me.ChkLoading = New System.Windows.Forms.CheckBox()
        Me.ChkNoLoading = New System.Windows.Forms.CheckBox()
        Me.ChkSubTot = New System.Windows.Forms.CheckBox()
        Me.ChkNewJobPage = New System.Windows.Forms.CheckBox()
        Me.CmbLevel = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Command1)
        Me.Frame2.Controls.Add(Me.Exit_Renamed)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(43, 464)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(381, 81)
        Me.Frame2.TabIndex = 1
        Me.Frame2.TabStop = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(53, 27)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(89, 28)
        Me.Command1.TabIndex = 3
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.Exit_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exit_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Exit_Renamed.Location = New System.Drawing.Point(221, 27)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
        Me.Exit_Renamed.TabIndex = 2
        Me.Exit_Renamed.Text = "OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.ChkCons)
        Me.Frame1.Controls.Add(Me.ChkCombine)
        Me.Frame1.Controls.Add(Me.ChkCents)
        Me.Frame1.Controls.Add(Me.ChkYTD)
        Me.Frame1.Controls.Add(Me.ChkLastYear)
        Me.Frame1.Controls.Add(Me.ChkPercent)
        Me.Frame1.Controls.Add(Me.ChkLoading)
        Me.Frame1.Controls.Add(Me.ChkNoLoading)
        Me.Frame1.Controls.Add(Me.ChkSubTot)
        Me.Frame1.Controls.Add(Me.ChkNewJobPage)
        Me.Frame1.Controls.Add(Me.CmbLevel)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(43, 25)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(381, 423)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Print Options"
        '
        'ChkCons
        '
        Me.ChkCons.BackColor = System.Drawing.SystemColors.Control
        Me.ChkCons.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkCons.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCons.Location = New System.Drawing.Point(96, 27)
        Me.ChkCons.Name = "ChkCons"
        Me.ChkCons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkCons.Size = New System.Drawing.Size(240, 28)
        Me.ChkCons.TabIndex = 4
        Me.ChkCons.Text = "Consolidate Jobs"
        Me.ChkCons.UseVisualStyleBackColor = False
        '
        'ChkCombine
        '
        Me.ChkCombine.BackColor = System.Drawing.SystemColors.Control
        Me.ChkCombine.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkCombine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCombine.Location = New System.Drawing.Point(96, 61)
        Me.ChkCombine.Name = "ChkCombine"
        Me.ChkCombine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkCombine.Size = New System.Drawing.Size(240, 28)
        Me.ChkCombine.TabIndex = 5
        Me.ChkCombine.Text = "Combine Sub-codes"
        Me.ChkCombine.UseVisualStyleBackColor = False
        '
        'ChkCents
        '
        Me.ChkCents.BackColor = System.Drawing.SystemColors.Control
        Me.ChkCents.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkCents.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCents.Location = New System.Drawing.Point(96, 95)
        Me.ChkCents.Name = "ChkCents"
        Me.ChkCents.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkCents.Size = New System.Drawing.Size(240, 28)
        Me.ChkCents.TabIndex = 6
        Me.ChkCents.Text = "Include Cents in values"
        Me.ChkCents.UseVisualStyleBackColor = False
        '
        'ChkYTD
        '
        Me.ChkYTD.BackColor = System.Drawing.SystemColors.Control
        Me.ChkYTD.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkYTD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkYTD.Location = New System.Drawing.Point(96, 129)
        Me.ChkYTD.Name = "ChkYTD"
        Me.ChkYTD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkYTD.Size = New System.Drawing.Size(240, 28)
        Me.ChkYTD.TabIndex = 7
        Me.ChkYTD.Text = "Include a Year to Date column"
        Me.ChkYTD.UseVisualStyleBackColor = False
        '
        'ChkLastYear
        '
        Me.ChkLastYear.BackColor = System.Drawing.SystemColors.Control
        Me.ChkLastYear.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkLastYear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkLastYear.Location = New System.Drawing.Point(96, 163)
        Me.ChkLastYear.Name = "ChkLastYear"
        Me.ChkLastYear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkLastYear.Size = New System.Drawing.Size(240, 28)
        Me.ChkLastYear.TabIndex = 8
        Me.ChkLastYear.Text = "Include a column for Last Year"
        Me.ChkLastYear.UseVisualStyleBackColor = False
        '
        'ChkPercent
        '
        Me.ChkPercent.BackColor = System.Drawing.SystemColors.Control
        Me.ChkPercent.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkPercent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkPercent.Location = New System.Drawing.Point(96, 197)
        Me.ChkPercent.Name = "ChkPercent"
        Me.ChkPercent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkPercent.Size = New System.Drawing.Size(240, 28)
        Me.ChkPercent.TabIndex = 9
        Me.ChkPercent.Text = "Include Percentage columns"
        Me.ChkPercent.UseVisualStyleBackColor = False
        '
        'ChkLoading
        '
        Me.ChkLoading.BackColor = System.Drawing.SystemColors.Control
        Me.ChkLoading.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkLoading.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkLoading.Location = New System.Drawing.Point(96, 231)
        Me.ChkLoading.Name = "ChkLoading"
        Me.ChkLoading.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkLoading.Size = New System.Drawing.Size(240, 28)
        Me.ChkLoading.TabIndex = 10
        Me.ChkLoading.Text = "Use the Loading Factors"
        Me.ChkLoading.UseVisualStyleBackColor = False
        '
        'ChkNoLoading
        '
        Me.ChkNoLoading.BackColor = System.Drawing.SystemColors.Control
        Me.ChkNoLoading.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkNoLoading.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkNoLoading.Location = New System.Drawing.Point(96, 265)
        Me.ChkNoLoading.Name = "ChkNoLoading"
        Me.ChkNoLoading.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkNoLoading.Size = New System.Drawing.Size(240, 28)
        Me.ChkNoLoading.TabIndex = 11
        Me.ChkNoLoading.Text = "Do not show the Loading %"
        Me.ChkNoLoading.UseVisualStyleBackColor = False
        '
        'ChkSubTot
        '
        Me.ChkSubTot.BackColor = System.Drawing.SystemColors.Control
        Me.ChkSubTot.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkSubTot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkSubTot.Location = New System.Drawing.Point(96, 299)
        Me.ChkSubTot.Name = "ChkSubTot"
        Me.ChkSubTot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkSubTot.Size = New System.Drawing.Size(240, 28)
        Me.ChkSubTot.TabIndex = 12
        Me.ChkSubTot.Text = "Include Sub Totals"
        Me.ChkSubTot.UseVisualStyleBackColor = False
        '
        'ChkNewJobPage
        '
        Me.ChkNewJobPage.BackColor = System.Drawing.SystemColors.Control
        Me.ChkNewJobPage.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkNewJobPage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkNewJobPage.Location = New System.Drawing.Point(96, 333)
        Me.ChkNewJobPage.Name = "ChkNewJobPage"
        Me.ChkNewJobPage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkNewJobPage.Size = New System.Drawing.Size(240, 28)
        Me.ChkNewJobPage.TabIndex = 13
        Me.ChkNewJobPage.Text = "New Page for each Job"
        Me.ChkNewJobPage.UseVisualStyleBackColor = False
        '
        'CmbLevel
        '
        Me.CmbLevel.BackColor = System.Drawing.SystemColors.Window
        Me.CmbLevel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbLevel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbLevel.Location = New System.Drawing.Point(216, 379)
        Me.CmbLevel.Name = "CmbLevel"
        Me.CmbLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbLevel.Size = New System.Drawing.Size(88, 23)
        Me.CmbLevel.Sorted = True
        Me.CmbLevel.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(109, 380)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(99, 20)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Report Level"
        '
        'FilterJBPLS
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(460, 561)
        Me.ControlBox = False
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(285, 228)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterJBPLS"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Job Report Options"
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
