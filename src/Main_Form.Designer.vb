<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main_Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents MnuHelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuDiag As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuAbout As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents CdlPrint As System.Windows.Forms.PrintDialog
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents CmdExit As System.Windows.Forms.Button
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents LblUser As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Setup As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuCompInfo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuMyobFile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrefs As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuReg As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuExit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrintSetup As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents MnuFile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuReports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel4 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents FinPerf As System.Windows.Forms.Button
    Friend WithEvents TierThreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ServPerf As System.Windows.Forms.Button
    Friend WithEvents ResCom As System.Windows.Forms.Button
    Friend WithEvents RecPay As System.Windows.Forms.Button
    Friend WithEvents CFlow As System.Windows.Forms.Button
    Friend WithEvents FinPos As System.Windows.Forms.Button
    Public WithEvents LblTier3 As System.Windows.Forms.Label
    Friend WithEvents MnuRptServPerf3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptFinPerf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptFinPos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TierFourToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptServPerf4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptRecPay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptResCom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptCashFlow As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents LblTier4 As System.Windows.Forms.Label
    Friend WithEvents MaintnenanceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuCreateMap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuViewChart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuCreateTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuMapCodeFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OtherReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuJobPL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CategoryPL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuCategoryPLM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuJobPLM As System.Windows.Forms.ToolStripMenuItem
#End Region
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_Form))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDiag = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.CdlPrint = New System.Windows.Forms.PrintDialog()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.CmdExit = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.LblUser = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.LblTier4 = New System.Windows.Forms.Label()
        Me.ResCom = New System.Windows.Forms.Button()
        Me.RecPay = New System.Windows.Forms.Button()
        Me.CFlow = New System.Windows.Forms.Button()
        Me.FinPos = New System.Windows.Forms.Button()
        Me.LblTier3 = New System.Windows.Forms.Label()
        Me.ServPerf = New System.Windows.Forms.Button()
        Me.FinPerf = New System.Windows.Forms.Button()
        Me.Setup = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuCompInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuMyobFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrefs = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuReg = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrintSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuReports = New System.Windows.Forms.ToolStripMenuItem()
        Me.TierThreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptServPerf3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptFinPerf = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptFinPos = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptCashFlow = New System.Windows.Forms.ToolStripMenuItem()
        Me.TierFourToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptServPerf4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptRecPay = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptResCom = New System.Windows.Forms.ToolStripMenuItem()
        Me.OtherReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuJobPL = New System.Windows.Forms.ToolStripMenuItem()
        Me.CategoryPL = New System.Windows.Forms.ToolStripMenuItem()
        Me.MaintnenanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuCreateMap = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuMapCodeFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuCreateTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuViewChart = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel4 = New System.Windows.Forms.StatusBarPanel()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MnuJobPLM = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuCategoryPLM = New System.Windows.Forms.ToolStripMenuItem()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MnuHelp
        '
        Me.MnuHelp.Name = "MnuHelp"
        Me.MnuHelp.Size = New System.Drawing.Size(191, 22)
        Me.MnuHelp.Text = "Contents"
        '
        'Help
        '
        Me.Help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHelp, Me.MnuDiag, Me.MnuAbout})
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(44, 20)
        Me.Help.Text = "Help"
        '
        'MnuDiag
        '
        Me.MnuDiag.Name = "MnuDiag"
        Me.MnuDiag.Size = New System.Drawing.Size(191, 22)
        Me.MnuDiag.Text = "Diagnostics"
        '
        'MnuAbout
        '
        Me.MnuAbout.Name = "MnuAbout"
        Me.MnuAbout.Size = New System.Drawing.Size(191, 22)
        Me.MnuAbout.Text = "About Charity Reports"
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.CmdExit)
        Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(53, 321)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(698, 108)
        Me.Frame3.TabIndex = 11
        Me.Frame3.TabStop = False
        '
        'CmdExit
        '
        Me.CmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.CmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdExit.ForeColor = System.Drawing.Color.Purple
        Me.CmdExit.Image = CType(resources.GetObject("CmdExit.Image"), System.Drawing.Image)
        Me.CmdExit.Location = New System.Drawing.Point(276, 26)
        Me.CmdExit.Name = "CmdExit"
        Me.CmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdExit.Size = New System.Drawing.Size(99, 65)
        Me.CmdExit.TabIndex = 6
        Me.CmdExit.Text = "&Exit"
        Me.CmdExit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdExit.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.LblUser)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(53, 35)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(698, 55)
        Me.Frame2.TabIndex = 9
        Me.Frame2.TabStop = False
        '
        'LblUser
        '
        Me.LblUser.BackColor = System.Drawing.SystemColors.Control
        Me.LblUser.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.22642!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUser.ForeColor = System.Drawing.Color.DarkOrchid
        Me.LblUser.Location = New System.Drawing.Point(18, 15)
        Me.LblUser.Name = "LblUser"
        Me.LblUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblUser.Size = New System.Drawing.Size(604, 28)
        Me.LblUser.TabIndex = 1
        Me.LblUser.Text = "getting ready ..."
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.LblTier4)
        Me.Frame1.Controls.Add(Me.ResCom)
        Me.Frame1.Controls.Add(Me.RecPay)
        Me.Frame1.Controls.Add(Me.CFlow)
        Me.Frame1.Controls.Add(Me.FinPos)
        Me.Frame1.Controls.Add(Me.LblTier3)
        Me.Frame1.Controls.Add(Me.ServPerf)
        Me.Frame1.Controls.Add(Me.FinPerf)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(53, 106)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(698, 198)
        Me.Frame1.TabIndex = 10
        Me.Frame1.TabStop = False
        '
        'LblTier4
        '
        Me.LblTier4.BackColor = System.Drawing.SystemColors.Control
        Me.LblTier4.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblTier4.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTier4.ForeColor = System.Drawing.Color.Purple
        Me.LblTier4.Location = New System.Drawing.Point(43, 134)
        Me.LblTier4.Name = "LblTier4"
        Me.LblTier4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblTier4.Size = New System.Drawing.Size(114, 26)
        Me.LblTier4.TabIndex = 14
        Me.LblTier4.Text = "Reports - Tier 4"
        Me.LblTier4.Visible = False
        '
        'ResCom
        '
        Me.ResCom.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.18868!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResCom.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.ResCom.Location = New System.Drawing.Point(441, 129)
        Me.ResCom.Name = "ResCom"
        Me.ResCom.Size = New System.Drawing.Size(208, 29)
        Me.ResCom.TabIndex = 13
        Me.ResCom.Text = "Resources and Commitments"
        Me.ResCom.UseVisualStyleBackColor = True
        Me.ResCom.Visible = False
        '
        'RecPay
        '
        Me.RecPay.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.18868!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RecPay.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.RecPay.Location = New System.Drawing.Point(189, 129)
        Me.RecPay.Name = "RecPay"
        Me.RecPay.Size = New System.Drawing.Size(204, 29)
        Me.RecPay.TabIndex = 12
        Me.RecPay.Text = "Receipts and Payments"
        Me.RecPay.UseVisualStyleBackColor = True
        Me.RecPay.Visible = False
        '
        'CFlow
        '
        Me.CFlow.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.18868!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CFlow.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.CFlow.Location = New System.Drawing.Point(441, 80)
        Me.CFlow.Name = "CFlow"
        Me.CFlow.Size = New System.Drawing.Size(204, 29)
        Me.CFlow.TabIndex = 11
        Me.CFlow.Text = "Cash Flow"
        Me.CFlow.UseVisualStyleBackColor = True
        Me.CFlow.Visible = False
        '
        'FinPos
        '
        Me.FinPos.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.18868!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FinPos.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.FinPos.Location = New System.Drawing.Point(441, 34)
        Me.FinPos.Name = "FinPos"
        Me.FinPos.Size = New System.Drawing.Size(204, 29)
        Me.FinPos.TabIndex = 10
        Me.FinPos.Text = "Financial Position"
        Me.FinPos.UseVisualStyleBackColor = True
        Me.FinPos.Visible = False
        '
        'LblTier3
        '
        Me.LblTier3.BackColor = System.Drawing.SystemColors.Control
        Me.LblTier3.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblTier3.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTier3.ForeColor = System.Drawing.Color.Purple
        Me.LblTier3.Location = New System.Drawing.Point(39, 39)
        Me.LblTier3.Name = "LblTier3"
        Me.LblTier3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblTier3.Size = New System.Drawing.Size(114, 26)
        Me.LblTier3.TabIndex = 8
        Me.LblTier3.Text = "Reports - Tier 3"
        Me.LblTier3.Visible = False
        '
        'ServPerf
        '
        Me.ServPerf.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.18868!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ServPerf.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.ServPerf.Location = New System.Drawing.Point(185, 80)
        Me.ServPerf.Name = "ServPerf"
        Me.ServPerf.Size = New System.Drawing.Size(204, 29)
        Me.ServPerf.TabIndex = 6
        Me.ServPerf.Text = "Service Performance"
        Me.ServPerf.UseVisualStyleBackColor = True
        Me.ServPerf.Visible = False
        '
        'FinPerf
        '
        Me.FinPerf.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.18868!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FinPerf.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.FinPerf.Location = New System.Drawing.Point(185, 34)
        Me.FinPerf.Name = "FinPerf"
        Me.FinPerf.Size = New System.Drawing.Size(204, 29)
        Me.FinPerf.TabIndex = 5
        Me.FinPerf.Text = "Financial Performance"
        Me.FinPerf.UseVisualStyleBackColor = True
        Me.FinPerf.Visible = False
        '
        'Setup
        '
        Me.Setup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuCompInfo, Me.MnuMyobFile, Me.MnuPrefs, Me.MnuReg})
        Me.Setup.Name = "Setup"
        Me.Setup.Size = New System.Drawing.Size(49, 20)
        Me.Setup.Text = "Setup"
        '
        'MnuCompInfo
        '
        Me.MnuCompInfo.Name = "MnuCompInfo"
        Me.MnuCompInfo.Size = New System.Drawing.Size(192, 22)
        Me.MnuCompInfo.Text = "Company Information"
        '
        'MnuMyobFile
        '
        Me.MnuMyobFile.Name = "MnuMyobFile"
        Me.MnuMyobFile.Size = New System.Drawing.Size(192, 22)
        Me.MnuMyobFile.Text = "MYOB Connection"
        '
        'MnuPrefs
        '
        Me.MnuPrefs.Name = "MnuPrefs"
        Me.MnuPrefs.Size = New System.Drawing.Size(192, 22)
        Me.MnuPrefs.Text = "Preferences"
        '
        'MnuReg
        '
        Me.MnuReg.Name = "MnuReg"
        Me.MnuReg.Size = New System.Drawing.Size(192, 22)
        Me.MnuReg.Text = "Registration"
        '
        'MnuExit
        '
        Me.MnuExit.Name = "MnuExit"
        Me.MnuExit.Size = New System.Drawing.Size(132, 22)
        Me.MnuExit.Text = "Exit"
        '
        'MnuPrintSetup
        '
        Me.MnuPrintSetup.Name = "MnuPrintSetup"
        Me.MnuPrintSetup.Size = New System.Drawing.Size(132, 22)
        Me.MnuPrintSetup.Text = "Print Setup"
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(18, 18)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFile, Me.Setup, Me.MnuReports, Me.MaintnenanceToolStripMenuItem, Me.Help})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(807, 24)
        Me.MainMenu1.TabIndex = 13
        '
        'MnuFile
        '
        Me.MnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFileOpen, Me.MnuPrintSetup, Me.MnuExit})
        Me.MnuFile.Name = "MnuFile"
        Me.MnuFile.Size = New System.Drawing.Size(37, 20)
        Me.MnuFile.Text = "File"
        '
        'MnuFileOpen
        '
        Me.MnuFileOpen.Name = "MnuFileOpen"
        Me.MnuFileOpen.Size = New System.Drawing.Size(132, 22)
        Me.MnuFileOpen.Text = "Open"
        '
        'MnuReports
        '
        Me.MnuReports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TierThreeToolStripMenuItem, Me.TierFourToolStripMenuItem, Me.OtherReportsToolStripMenuItem})
        Me.MnuReports.Name = "MnuReports"
        Me.MnuReports.Size = New System.Drawing.Size(59, 20)
        Me.MnuReports.Text = "Reports"
        '
        'TierThreeToolStripMenuItem
        '
        Me.TierThreeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuRptServPerf3, Me.MnuRptFinPerf, Me.MnuRptFinPos, Me.MnuRptCashFlow})
        Me.TierThreeToolStripMenuItem.Name = "TierThreeToolStripMenuItem"
        Me.TierThreeToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.TierThreeToolStripMenuItem.Text = "Tier Three"
        '
        'MnuRptServPerf3
        '
        Me.MnuRptServPerf3.Name = "MnuRptServPerf3"
        Me.MnuRptServPerf3.Size = New System.Drawing.Size(192, 22)
        Me.MnuRptServPerf3.Text = "Service Performance"
        '
        'MnuRptFinPerf
        '
        Me.MnuRptFinPerf.Name = "MnuRptFinPerf"
        Me.MnuRptFinPerf.Size = New System.Drawing.Size(192, 22)
        Me.MnuRptFinPerf.Text = "Financial Performance"
        '
        'MnuRptFinPos
        '
        Me.MnuRptFinPos.Name = "MnuRptFinPos"
        Me.MnuRptFinPos.Size = New System.Drawing.Size(192, 22)
        Me.MnuRptFinPos.Text = "Financial Position"
        '
        'MnuRptCashFlow
        '
        Me.MnuRptCashFlow.Name = "MnuRptCashFlow"
        Me.MnuRptCashFlow.Size = New System.Drawing.Size(192, 22)
        Me.MnuRptCashFlow.Text = "Cash Flow"
        '
        'TierFourToolStripMenuItem
        '
        Me.TierFourToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuRptServPerf4, Me.MnuRptRecPay, Me.MnuRptResCom})
        Me.TierFourToolStripMenuItem.Name = "TierFourToolStripMenuItem"
        Me.TierFourToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.TierFourToolStripMenuItem.Text = "Tier Four"
        '
        'MnuRptServPerf4
        '
        Me.MnuRptServPerf4.Name = "MnuRptServPerf4"
        Me.MnuRptServPerf4.Size = New System.Drawing.Size(230, 22)
        Me.MnuRptServPerf4.Text = "Service Performance"
        '
        'MnuRptRecPay
        '
        Me.MnuRptRecPay.Name = "MnuRptRecPay"
        Me.MnuRptRecPay.Size = New System.Drawing.Size(230, 22)
        Me.MnuRptRecPay.Text = "Receipts and Payments"
        '
        'MnuRptResCom
        '
        Me.MnuRptResCom.Name = "MnuRptResCom"
        Me.MnuRptResCom.Size = New System.Drawing.Size(230, 22)
        Me.MnuRptResCom.Text = "Resources and Commitments"
        '
        'OtherReportsToolStripMenuItem
        '
        Me.OtherReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CategoryPL, Me.MnuCategoryPLM, Me.MnuJobPL, Me.MnuJobPLM})
        Me.OtherReportsToolStripMenuItem.Name = "OtherReportsToolStripMenuItem"
        Me.OtherReportsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.OtherReportsToolStripMenuItem.Text = "Other Reports"
        '
        'MnuJobPL
        '
        Me.MnuJobPL.Name = "MnuJobPL"
        Me.MnuJobPL.Size = New System.Drawing.Size(265, 22)
        Me.MnuJobPL.Text = "Job Profit and Loss"
        '
        'CategoryPL
        '
        Me.CategoryPL.Name = "CategoryPL"
        Me.CategoryPL.Size = New System.Drawing.Size(265, 22)
        Me.CategoryPL.Text = "Category Profit and Loss"
        '
        'MaintnenanceToolStripMenuItem
        '
        Me.MaintnenanceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuCreateMap, Me.MnuMapCodeFile, Me.MnuCreateTemplate, Me.MnuViewChart})
        Me.MaintnenanceToolStripMenuItem.Name = "MaintnenanceToolStripMenuItem"
        Me.MaintnenanceToolStripMenuItem.Size = New System.Drawing.Size(88, 20)
        Me.MaintnenanceToolStripMenuItem.Text = "Maintenance"
        '
        'MnuCreateMap
        '
        Me.MnuCreateMap.Name = "MnuCreateMap"
        Me.MnuCreateMap.Size = New System.Drawing.Size(227, 22)
        Me.MnuCreateMap.Text = "Create a MYOB Map File"
        '
        'MnuMapCodeFile
        '
        Me.MnuMapCodeFile.Name = "MnuMapCodeFile"
        Me.MnuMapCodeFile.Size = New System.Drawing.Size(227, 22)
        Me.MnuMapCodeFile.Text = "Create a Report Code  File"
        '
        'MnuCreateTemplate
        '
        Me.MnuCreateTemplate.Name = "MnuCreateTemplate"
        Me.MnuCreateTemplate.Size = New System.Drawing.Size(227, 22)
        Me.MnuCreateTemplate.Text = "Create a Report Template File"
        '
        'MnuViewChart
        '
        Me.MnuViewChart.Name = "MnuViewChart"
        Me.MnuViewChart.Size = New System.Drawing.Size(227, 22)
        Me.MnuViewChart.Text = "View the Tier Level Chart"
        '
        'StatusBar1
        '
        Me.StatusBar1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusBar1.Location = New System.Drawing.Point(0, 455)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2, Me.StatusBarPanel3, Me.StatusBarPanel4})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(807, 31)
        Me.StatusBar1.SizingGrip = False
        Me.StatusBar1.TabIndex = 33
        Me.StatusBar1.Text = "StatusBar1"
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Text = "Charity  Reports"
        Me.StatusBarPanel1.Width = 250
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 300
        '
        'StatusBarPanel3
        '
        Me.StatusBarPanel3.Name = "StatusBarPanel3"
        Me.StatusBarPanel3.Text = "Date"
        Me.StatusBarPanel3.Width = 120
        '
        'StatusBarPanel4
        '
        Me.StatusBarPanel4.Name = "StatusBarPanel4"
        Me.StatusBarPanel4.Text = "Time"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "E:\VB-MyProgsVBNet\Sidekick Two\bin\CRMHelp.chm"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'MnuJobPLM
        '
        Me.MnuJobPLM.Name = "MnuJobPLM"
        Me.MnuJobPLM.Size = New System.Drawing.Size(265, 22)
        Me.MnuJobPLM.Text = "Job Profit and Loss (Monthly)"
        '
        'MnuCategoryPLM
        '
        Me.MnuCategoryPLM.Name = "MnuCategoryPLM"
        Me.MnuCategoryPLM.Size = New System.Drawing.Size(265, 22)
        Me.MnuCategoryPLM.Text = "Category Profit and Loass (Monthly)"
        '
        'Main_Form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(807, 486)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.MainMenu1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Main_Form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Charity Reports"
        Me.Frame3.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
