<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterReportFile
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FilterReportFile))
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Exit_Renamed = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CmdFile2 = New System.Windows.Forms.Button()
        Me.LblFile = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CmdMapFile = New System.Windows.Forms.Button()
        Me.LblMapFile = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ChkTrans = New System.Windows.Forms.CheckBox()
        Me.ChkCodes = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LblFileType = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LblTier = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LblTitle = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.CmdCodeFile = New System.Windows.Forms.Button()
        Me.LblCodeFile = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Command1)
        Me.Frame2.Controls.Add(Me.Exit_Renamed)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(33, 495)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(523, 72)
        Me.Frame2.TabIndex = 7
        Me.Frame2.TabStop = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(54, 26)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(89, 28)
        Me.Command1.TabIndex = 7
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.Exit_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exit_Renamed.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Exit_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Exit_Renamed.Location = New System.Drawing.Point(373, 26)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
        Me.Exit_Renamed.TabIndex = 5
        Me.Exit_Renamed.Text = "&OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.CmdFile2)
        Me.GroupBox1.Controls.Add(Me.LblFile)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(33, 177)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(523, 91)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Report File"
        '
        'CmdFile2
        '
        Me.CmdFile2.BackColor = System.Drawing.SystemColors.Control
        Me.CmdFile2.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdFile2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdFile2.Location = New System.Drawing.Point(54, 33)
        Me.CmdFile2.Name = "CmdFile2"
        Me.CmdFile2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdFile2.Size = New System.Drawing.Size(113, 30)
        Me.CmdFile2.TabIndex = 7
        Me.CmdFile2.Text = "Report File Name"
        Me.CmdFile2.UseVisualStyleBackColor = False
        '
        'LblFile
        '
        Me.LblFile.BackColor = System.Drawing.SystemColors.Control
        Me.LblFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFile.ForeColor = System.Drawing.Color.Blue
        Me.LblFile.Location = New System.Drawing.Point(213, 40)
        Me.LblFile.Name = "LblFile"
        Me.LblFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblFile.Size = New System.Drawing.Size(284, 28)
        Me.LblFile.TabIndex = 8
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.CmdMapFile)
        Me.GroupBox2.Controls.Add(Me.LblMapFile)
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(33, 285)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(523, 91)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "MYOB Map File - if you have not created the file, cancel and use 'Maintenance'"
        '
        'CmdMapFile
        '
        Me.CmdMapFile.BackColor = System.Drawing.SystemColors.Control
        Me.CmdMapFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdMapFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdMapFile.Location = New System.Drawing.Point(54, 33)
        Me.CmdMapFile.Name = "CmdMapFile"
        Me.CmdMapFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdMapFile.Size = New System.Drawing.Size(113, 30)
        Me.CmdMapFile.TabIndex = 7
        Me.CmdMapFile.Text = "MYOB Map File"
        Me.CmdMapFile.UseVisualStyleBackColor = False
        '
        'LblMapFile
        '
        Me.LblMapFile.BackColor = System.Drawing.SystemColors.Control
        Me.LblMapFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblMapFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMapFile.ForeColor = System.Drawing.Color.Blue
        Me.LblMapFile.Location = New System.Drawing.Point(213, 40)
        Me.LblMapFile.Name = "LblMapFile"
        Me.LblMapFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblMapFile.Size = New System.Drawing.Size(284, 28)
        Me.LblMapFile.TabIndex = 8
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Controls.Add(Me.ChkTrans)
        Me.GroupBox3.Controls.Add(Me.ChkCodes)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.LblFileType)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.LblTier)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.LblTitle)
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(33, 23)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox3.Size = New System.Drawing.Size(523, 135)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Report Details"
        '
        'ChkTrans
        '
        Me.ChkTrans.BackColor = System.Drawing.SystemColors.Control
        Me.ChkTrans.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkTrans.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.150944!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkTrans.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkTrans.Location = New System.Drawing.Point(216, 102)
        Me.ChkTrans.Name = "ChkTrans"
        Me.ChkTrans.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkTrans.Size = New System.Drawing.Size(163, 30)
        Me.ChkTrans.TabIndex = 29
        Me.ChkTrans.Text = "Include Transaction details"
        Me.ChkTrans.UseVisualStyleBackColor = False
        '
        'ChkCodes
        '
        Me.ChkCodes.BackColor = System.Drawing.SystemColors.Control
        Me.ChkCodes.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkCodes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.150944!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkCodes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCodes.Location = New System.Drawing.Point(385, 102)
        Me.ChkCodes.Name = "ChkCodes"
        Me.ChkCodes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkCodes.Size = New System.Drawing.Size(122, 30)
        Me.ChkCodes.TabIndex = 28
        Me.ChkCodes.Text = "Show Map Codes"
        Me.ChkCodes.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(48, 78)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(119, 28)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Output File Type:"
        '
        'LblFileType
        '
        Me.LblFileType.BackColor = System.Drawing.SystemColors.Control
        Me.LblFileType.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblFileType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFileType.ForeColor = System.Drawing.Color.DarkOrchid
        Me.LblFileType.Location = New System.Drawing.Point(181, 67)
        Me.LblFileType.Name = "LblFileType"
        Me.LblFileType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblFileType.Size = New System.Drawing.Size(326, 39)
        Me.LblFileType.TabIndex = 13
        Me.LblFileType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(48, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(92, 28)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Tier Level:"
        '
        'LblTier
        '
        Me.LblTier.BackColor = System.Drawing.SystemColors.Control
        Me.LblTier.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblTier.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTier.ForeColor = System.Drawing.Color.DarkOrchid
        Me.LblTier.Location = New System.Drawing.Point(181, 39)
        Me.LblTier.Name = "LblTier"
        Me.LblTier.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblTier.Size = New System.Drawing.Size(326, 39)
        Me.LblTier.TabIndex = 11
        Me.LblTier.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(48, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(92, 28)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Report Title:"
        '
        'LblTitle
        '
        Me.LblTitle.BackColor = System.Drawing.SystemColors.Control
        Me.LblTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTitle.ForeColor = System.Drawing.Color.DarkOrchid
        Me.LblTitle.Location = New System.Drawing.Point(181, 13)
        Me.LblTitle.Name = "LblTitle"
        Me.LblTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblTitle.Size = New System.Drawing.Size(326, 39)
        Me.LblTitle.TabIndex = 9
        Me.LblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox4.Controls.Add(Me.CmdCodeFile)
        Me.GroupBox4.Controls.Add(Me.LblCodeFile)
        Me.GroupBox4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox4.Location = New System.Drawing.Point(33, 391)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox4.Size = New System.Drawing.Size(523, 91)
        Me.GroupBox4.TabIndex = 13
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Report Codes and Descriptions - if you have not created the file, cancel and use '" &
    "Maintenance'"
        '
        'CmdCodeFile
        '
        Me.CmdCodeFile.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCodeFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCodeFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCodeFile.Location = New System.Drawing.Point(54, 33)
        Me.CmdCodeFile.Name = "CmdCodeFile"
        Me.CmdCodeFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCodeFile.Size = New System.Drawing.Size(113, 30)
        Me.CmdCodeFile.TabIndex = 7
        Me.CmdCodeFile.Text = "Report Code File"
        Me.CmdCodeFile.UseVisualStyleBackColor = False
        '
        'LblCodeFile
        '
        Me.LblCodeFile.BackColor = System.Drawing.SystemColors.Control
        Me.LblCodeFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblCodeFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCodeFile.ForeColor = System.Drawing.Color.Blue
        Me.LblCodeFile.Location = New System.Drawing.Point(213, 40)
        Me.LblCodeFile.Name = "LblCodeFile"
        Me.LblCodeFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblCodeFile.Size = New System.Drawing.Size(284, 28)
        Me.LblCodeFile.TabIndex = 8
        '
        'FilterReportFile
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(588, 590)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Frame2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterReportFile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report Files"
        Me.Frame2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents CmdFile2 As System.Windows.Forms.Button
    Public WithEvents LblFile As System.Windows.Forms.Label
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents CmdMapFile As System.Windows.Forms.Button
    Public WithEvents LblMapFile As System.Windows.Forms.Label
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents LblTitle As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents LblFileType As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents LblTier As System.Windows.Forms.Label
    Public WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents CmdCodeFile As System.Windows.Forms.Button
    Public WithEvents LblCodeFile As System.Windows.Forms.Label
    Public WithEvents ChkCodes As System.Windows.Forms.CheckBox
    Public WithEvents ChkTrans As System.Windows.Forms.CheckBox
#End Region
End Class
