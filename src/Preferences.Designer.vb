<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Preferences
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
    Public WithEvents BottomBox As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Preferences))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BottomBox = New System.Windows.Forms.GroupBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.Exit_Renamed = New System.Windows.Forms.Button
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.FrameMore = New System.Windows.Forms.GroupBox
        Me.OptOnce = New System.Windows.Forms.RadioButton
        Me.OptAlways = New System.Windows.Forms.RadioButton
        Me.ChkMyDot = New System.Windows.Forms.CheckBox
        Me.TxtServer = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CmbOutput = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.CmbTier = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Source = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.FrameGen = New System.Windows.Forms.GroupBox
        Me.ChkInclLastYr = New System.Windows.Forms.CheckBox
        Me.ChkRetainPW = New System.Windows.Forms.CheckBox
        Me.ChkSpaceZero = New System.Windows.Forms.CheckBox
        Me.ChkInclGJ = New System.Windows.Forms.CheckBox
        Me.ChkDate = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.BottomBox.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.FrameMore.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.FrameGen.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BottomBox
        '
        Me.BottomBox.BackColor = System.Drawing.SystemColors.Control
        Me.BottomBox.Controls.Add(Me.Command1)
        Me.BottomBox.Controls.Add(Me.Exit_Renamed)
        Me.BottomBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BottomBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BottomBox.Location = New System.Drawing.Point(53, 398)
        Me.BottomBox.Name = "BottomBox"
        Me.BottomBox.Padding = New System.Windows.Forms.Padding(0)
        Me.BottomBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BottomBox.Size = New System.Drawing.Size(461, 72)
        Me.BottomBox.TabIndex = 0
        Me.BottomBox.TabStop = False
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
        Me.Command1.Size = New System.Drawing.Size(83, 28)
        Me.Command1.TabIndex = 2
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.Exit_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exit_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Exit_Renamed.Location = New System.Drawing.Point(310, 27)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exit_Renamed.Size = New System.Drawing.Size(83, 28)
        Me.Exit_Renamed.TabIndex = 1
        Me.Exit_Renamed.Text = "OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = False
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.FrameMore)
        Me.TabPage6.Location = New System.Drawing.Point(4, 24)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(453, 327)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "MYOB"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'FrameMore
        '
        Me.FrameMore.BackColor = System.Drawing.SystemColors.Control
        Me.FrameMore.Controls.Add(Me.OptOnce)
        Me.FrameMore.Controls.Add(Me.OptAlways)
        Me.FrameMore.Controls.Add(Me.ChkMyDot)
        Me.FrameMore.Controls.Add(Me.TxtServer)
        Me.FrameMore.Controls.Add(Me.Label7)
        Me.FrameMore.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrameMore.Location = New System.Drawing.Point(38, 26)
        Me.FrameMore.Name = "FrameMore"
        Me.FrameMore.Padding = New System.Windows.Forms.Padding(0)
        Me.FrameMore.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameMore.Size = New System.Drawing.Size(376, 275)
        Me.FrameMore.TabIndex = 43
        Me.FrameMore.TabStop = False
        '
        'OptOnce
        '
        Me.OptOnce.AutoSize = True
        Me.OptOnce.Location = New System.Drawing.Point(107, 85)
        Me.OptOnce.Name = "OptOnce"
        Me.OptOnce.Size = New System.Drawing.Size(131, 19)
        Me.OptOnce.TabIndex = 37
        Me.OptOnce.TabStop = True
        Me.OptOnce.Text = "Login just next time"
        Me.OptOnce.UseVisualStyleBackColor = True
        '
        'OptAlways
        '
        Me.OptAlways.AutoSize = True
        Me.OptAlways.Location = New System.Drawing.Point(107, 58)
        Me.OptAlways.Name = "OptAlways"
        Me.OptAlways.Size = New System.Drawing.Size(167, 19)
        Me.OptAlways.TabIndex = 36
        Me.OptAlways.TabStop = True
        Me.OptAlways.Text = "Login every report session"
        Me.OptAlways.UseVisualStyleBackColor = True
        '
        'ChkMyDot
        '
        Me.ChkMyDot.BackColor = System.Drawing.SystemColors.Control
        Me.ChkMyDot.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkMyDot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkMyDot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkMyDot.Location = New System.Drawing.Point(66, 31)
        Me.ChkMyDot.Name = "ChkMyDot"
        Me.ChkMyDot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkMyDot.Size = New System.Drawing.Size(214, 24)
        Me.ChkMyDot.TabIndex = 35
        Me.ChkMyDot.Text = "Logging into My.MYOB"
        Me.ChkMyDot.UseVisualStyleBackColor = False
        '
        'TxtServer
        '
        Me.TxtServer.Location = New System.Drawing.Point(204, 231)
        Me.TxtServer.Name = "TxtServer"
        Me.TxtServer.Size = New System.Drawing.Size(147, 21)
        Me.TxtServer.TabIndex = 34
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(28, 232)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(170, 28)
        Me.Label7.TabIndex = 33
        Me.Label7.Text = "Name of Network Server"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 24)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(453, 327)
        Me.TabPage3.TabIndex = 6
        Me.TabPage3.Text = "Tier Settings"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.CmbOutput)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.CmbTier)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Source)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(38, 26)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(376, 275)
        Me.GroupBox1.TabIndex = 44
        Me.GroupBox1.TabStop = False
        '
        'CmbOutput
        '
        Me.CmbOutput.BackColor = System.Drawing.SystemColors.Window
        Me.CmbOutput.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbOutput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbOutput.Font = New System.Drawing.Font("Verdana", 8.83!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbOutput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbOutput.Location = New System.Drawing.Point(185, 113)
        Me.CmbOutput.Name = "CmbOutput"
        Me.CmbOutput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbOutput.Size = New System.Drawing.Size(166, 22)
        Me.CmbOutput.TabIndex = 38
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(27, 115)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(152, 20)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "Report File Type"
        '
        'CmbTier
        '
        Me.CmbTier.BackColor = System.Drawing.SystemColors.Window
        Me.CmbTier.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbTier.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbTier.Font = New System.Drawing.Font("Verdana", 8.83!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbTier.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbTier.Location = New System.Drawing.Point(185, 70)
        Me.CmbTier.Name = "CmbTier"
        Me.CmbTier.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbTier.Size = New System.Drawing.Size(166, 22)
        Me.CmbTier.TabIndex = 36
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(27, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(152, 20)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "Tier Level"
        '
        'Source
        '
        Me.Source.BackColor = System.Drawing.SystemColors.Window
        Me.Source.Cursor = System.Windows.Forms.Cursors.Default
        Me.Source.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Source.Font = New System.Drawing.Font("Verdana", 8.83!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Source.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Source.Location = New System.Drawing.Point(185, 28)
        Me.Source.Name = "Source"
        Me.Source.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Source.Size = New System.Drawing.Size(166, 22)
        Me.Source.TabIndex = 34
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(27, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(152, 20)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "Data Source"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.FrameGen)
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(453, 327)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'FrameGen
        '
        Me.FrameGen.BackColor = System.Drawing.SystemColors.Control
        Me.FrameGen.Controls.Add(Me.ChkInclLastYr)
        Me.FrameGen.Controls.Add(Me.ChkRetainPW)
        Me.FrameGen.Controls.Add(Me.ChkSpaceZero)
        Me.FrameGen.Controls.Add(Me.ChkInclGJ)
        Me.FrameGen.Controls.Add(Me.ChkDate)
        Me.FrameGen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrameGen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrameGen.Location = New System.Drawing.Point(39, 22)
        Me.FrameGen.Name = "FrameGen"
        Me.FrameGen.Padding = New System.Windows.Forms.Padding(0)
        Me.FrameGen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameGen.Size = New System.Drawing.Size(376, 275)
        Me.FrameGen.TabIndex = 10
        Me.FrameGen.TabStop = False
        '
        'ChkInclLastYr
        '
        Me.ChkInclLastYr.BackColor = System.Drawing.SystemColors.Control
        Me.ChkInclLastYr.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkInclLastYr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.150944!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkInclLastYr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkInclLastYr.Location = New System.Drawing.Point(53, 98)
        Me.ChkInclLastYr.Name = "ChkInclLastYr"
        Me.ChkInclLastYr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkInclLastYr.Size = New System.Drawing.Size(214, 29)
        Me.ChkInclLastYr.TabIndex = 74
        Me.ChkInclLastYr.Text = "Include a Last Year Column"
        Me.ChkInclLastYr.UseVisualStyleBackColor = False
        '
        'ChkRetainPW
        '
        Me.ChkRetainPW.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRetainPW.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRetainPW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.150944!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRetainPW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkRetainPW.Location = New System.Drawing.Point(53, 168)
        Me.ChkRetainPW.Name = "ChkRetainPW"
        Me.ChkRetainPW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRetainPW.Size = New System.Drawing.Size(284, 32)
        Me.ChkRetainPW.TabIndex = 73
        Me.ChkRetainPW.Text = "Retain password (Encrypted)"
        Me.ChkRetainPW.UseVisualStyleBackColor = False
        '
        'ChkSpaceZero
        '
        Me.ChkSpaceZero.BackColor = System.Drawing.SystemColors.Control
        Me.ChkSpaceZero.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkSpaceZero.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.150944!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkSpaceZero.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkSpaceZero.Location = New System.Drawing.Point(53, 133)
        Me.ChkSpaceZero.Name = "ChkSpaceZero"
        Me.ChkSpaceZero.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkSpaceZero.Size = New System.Drawing.Size(222, 29)
        Me.ChkSpaceZero.TabIndex = 35
        Me.ChkSpaceZero.Text = "Print spaces for zero values"
        Me.ChkSpaceZero.UseVisualStyleBackColor = False
        '
        'ChkInclGJ
        '
        Me.ChkInclGJ.BackColor = System.Drawing.SystemColors.Control
        Me.ChkInclGJ.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkInclGJ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.150944!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkInclGJ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkInclGJ.Location = New System.Drawing.Point(53, 63)
        Me.ChkInclGJ.Name = "ChkInclGJ"
        Me.ChkInclGJ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkInclGJ.Size = New System.Drawing.Size(284, 29)
        Me.ChkInclGJ.TabIndex = 28
        Me.ChkInclGJ.Text = "Include Journals in Cash Reports"
        Me.ChkInclGJ.UseVisualStyleBackColor = False
        '
        'ChkDate
        '
        Me.ChkDate.BackColor = System.Drawing.SystemColors.Control
        Me.ChkDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.150944!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkDate.Location = New System.Drawing.Point(53, 27)
        Me.ChkDate.Name = "ChkDate"
        Me.ChkDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkDate.Size = New System.Drawing.Size(214, 30)
        Me.ChkDate.TabIndex = 27
        Me.ChkDate.Text = "Enter dates from keyboard"
        Me.ChkDate.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(53, 27)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(461, 355)
        Me.TabControl1.TabIndex = 40
        '
        'Preferences
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(568, 501)
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.BottomBox)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(5, 26)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Preferences"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Preferences"
        Me.BottomBox.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.FrameMore.ResumeLayout(False)
        Me.FrameMore.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.FrameGen.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Public WithEvents FrameMore As System.Windows.Forms.GroupBox
    Friend WithEvents OptOnce As System.Windows.Forms.RadioButton
    Friend WithEvents OptAlways As System.Windows.Forms.RadioButton
    Public WithEvents ChkMyDot As System.Windows.Forms.CheckBox
    Friend WithEvents TxtServer As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents CmbOutput As System.Windows.Forms.ComboBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents CmbTier As System.Windows.Forms.ComboBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Source As System.Windows.Forms.ComboBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents FrameGen As System.Windows.Forms.GroupBox
    Public WithEvents ChkRetainPW As System.Windows.Forms.CheckBox
    Public WithEvents ChkSpaceZero As System.Windows.Forms.CheckBox
    Public WithEvents ChkInclGJ As System.Windows.Forms.CheckBox
    Public WithEvents ChkDate As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Public WithEvents ChkInclLastYr As System.Windows.Forms.CheckBox
#End Region
End Class
