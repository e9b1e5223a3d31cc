<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataSource
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FraLocation = New System.Windows.Forms.GroupBox()
        Me.OptLocal = New System.Windows.Forms.RadioButton()
        Me.OptNetwork = New System.Windows.Forms.RadioButton()
        Me.TxtServer = New System.Windows.Forms.TextBox()
        Me.OptOnline = New System.Windows.Forms.RadioButton()
        Me.FraFiles = New System.Windows.Forms.GroupBox()
        Me.LstFiles = New System.Windows.Forms.ListBox()
        Me.CmdList = New System.Windows.Forms.Button()
        Me.FraLogin = New System.Windows.Forms.GroupBox()
        Me.LblUserID = New System.Windows.Forms.Label()
        Me.TxtUserID = New System.Windows.Forms.TextBox()
        Me.LblPassword = New System.Windows.Forms.Label()
        Me.TxtPassword = New System.Windows.Forms.TextBox()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdConnect = New System.Windows.Forms.Button()
        Me.FraLocation.SuspendLayout()
        Me.FraFiles.SuspendLayout()
        Me.FraLogin.SuspendLayout()
        Me.SuspendLayout()
        '
        'FraLocation
        '
        Me.FraLocation.Controls.Add(Me.OptLocal)
        Me.FraLocation.Controls.Add(Me.OptNetwork)
        Me.FraLocation.Controls.Add(Me.TxtServer)
        Me.FraLocation.Controls.Add(Me.OptOnline)
        Me.FraLocation.Location = New System.Drawing.Point(16, 12)
        Me.FraLocation.Name = "FraLocation"
        Me.FraLocation.Size = New System.Drawing.Size(480, 104)
        Me.FraLocation.TabIndex = 0
        Me.FraLocation.TabStop = False
        Me.FraLocation.Text = "Where is the company file?"
        '
        'OptLocal
        '
        Me.OptLocal.Location = New System.Drawing.Point(16, 20)
        Me.OptLocal.Name = "OptLocal"
        Me.OptLocal.Size = New System.Drawing.Size(200, 24)
        Me.OptLocal.TabIndex = 0
        Me.OptLocal.Text = "On this &computer"
        '
        'OptNetwork
        '
        Me.OptNetwork.Location = New System.Drawing.Point(16, 46)
        Me.OptNetwork.Name = "OptNetwork"
        Me.OptNetwork.Size = New System.Drawing.Size(200, 24)
        Me.OptNetwork.TabIndex = 1
        Me.OptNetwork.Text = "On the &network server"
        '
        'TxtServer
        '
        Me.TxtServer.Location = New System.Drawing.Point(222, 47)
        Me.TxtServer.Name = "TxtServer"
        Me.TxtServer.Size = New System.Drawing.Size(240, 20)
        Me.TxtServer.TabIndex = 2
        '
        'OptOnline
        '
        Me.OptOnline.Location = New System.Drawing.Point(16, 72)
        Me.OptOnline.Name = "OptOnline"
        Me.OptOnline.Size = New System.Drawing.Size(200, 24)
        Me.OptOnline.TabIndex = 3
        Me.OptOnline.Text = "Onl&ine"
        '
        'FraFiles
        '
        Me.FraFiles.Controls.Add(Me.LstFiles)
        Me.FraFiles.Controls.Add(Me.CmdList)
        Me.FraFiles.Location = New System.Drawing.Point(16, 124)
        Me.FraFiles.Name = "FraFiles"
        Me.FraFiles.Size = New System.Drawing.Size(480, 150)
        Me.FraFiles.TabIndex = 1
        Me.FraFiles.TabStop = False
        Me.FraFiles.Text = "Company files"
        '
        'LstFiles
        '
        Me.LstFiles.Location = New System.Drawing.Point(16, 22)
        Me.LstFiles.Name = "LstFiles"
        Me.LstFiles.Size = New System.Drawing.Size(340, 108)
        Me.LstFiles.TabIndex = 0
        '
        'CmdList
        '
        Me.CmdList.Location = New System.Drawing.Point(372, 22)
        Me.CmdList.Name = "CmdList"
        Me.CmdList.Size = New System.Drawing.Size(90, 30)
        Me.CmdList.TabIndex = 1
        Me.CmdList.Text = "&List files"
        Me.CmdList.UseVisualStyleBackColor = True
        '
        'FraLogin
        '
        Me.FraLogin.Controls.Add(Me.LblUserID)
        Me.FraLogin.Controls.Add(Me.TxtUserID)
        Me.FraLogin.Controls.Add(Me.LblPassword)
        Me.FraLogin.Controls.Add(Me.TxtPassword)
        Me.FraLogin.Location = New System.Drawing.Point(16, 282)
        Me.FraLogin.Name = "FraLogin"
        Me.FraLogin.Size = New System.Drawing.Size(480, 84)
        Me.FraLogin.TabIndex = 2
        Me.FraLogin.TabStop = False
        Me.FraLogin.Text = "Sign on to the company file"
        '
        'LblUserID
        '
        Me.LblUserID.Location = New System.Drawing.Point(16, 24)
        Me.LblUserID.Name = "LblUserID"
        Me.LblUserID.Size = New System.Drawing.Size(90, 20)
        Me.LblUserID.TabIndex = 0
        Me.LblUserID.Text = "&User ID"
        '
        'TxtUserID
        '
        Me.TxtUserID.Location = New System.Drawing.Point(112, 22)
        Me.TxtUserID.Name = "TxtUserID"
        Me.TxtUserID.Size = New System.Drawing.Size(244, 20)
        Me.TxtUserID.TabIndex = 1
        '
        'LblPassword
        '
        Me.LblPassword.Location = New System.Drawing.Point(16, 52)
        Me.LblPassword.Name = "LblPassword"
        Me.LblPassword.Size = New System.Drawing.Size(90, 20)
        Me.LblPassword.TabIndex = 2
        Me.LblPassword.Text = "&Password"
        '
        'TxtPassword
        '
        Me.TxtPassword.Location = New System.Drawing.Point(112, 50)
        Me.TxtPassword.Name = "TxtPassword"
        Me.TxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtPassword.Size = New System.Drawing.Size(244, 20)
        Me.TxtPassword.TabIndex = 3
        '
        'CmdCancel
        '
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Location = New System.Drawing.Point(78, 380)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(81, 34)
        Me.CmdCancel.TabIndex = 4
        Me.CmdCancel.Text = "C&ancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdConnect
        '
        Me.CmdConnect.Location = New System.Drawing.Point(352, 380)
        Me.CmdConnect.Name = "CmdConnect"
        Me.CmdConnect.Size = New System.Drawing.Size(81, 34)
        Me.CmdConnect.TabIndex = 3
        Me.CmdConnect.Text = "C&onnect"
        Me.CmdConnect.UseVisualStyleBackColor = True
        '
        'DataSource
        '
        Me.AcceptButton = Me.CmdConnect
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(512, 430)
        Me.Controls.Add(Me.FraLocation)
        Me.Controls.Add(Me.FraFiles)
        Me.Controls.Add(Me.FraLogin)
        Me.Controls.Add(Me.CmdConnect)
        Me.Controls.Add(Me.CmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataSource"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MYOB Connection"
        Me.FraLocation.ResumeLayout(False)
        Me.FraLocation.PerformLayout()
        Me.FraFiles.ResumeLayout(False)
        Me.FraLogin.ResumeLayout(False)
        Me.FraLogin.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents FraLocation As System.Windows.Forms.GroupBox
    Public WithEvents OptLocal As System.Windows.Forms.RadioButton
    Public WithEvents OptNetwork As System.Windows.Forms.RadioButton
    Public WithEvents TxtServer As System.Windows.Forms.TextBox
    Public WithEvents OptOnline As System.Windows.Forms.RadioButton
    Public WithEvents FraFiles As System.Windows.Forms.GroupBox
    Public WithEvents LstFiles As System.Windows.Forms.ListBox
    Public WithEvents CmdList As System.Windows.Forms.Button
    Public WithEvents FraLogin As System.Windows.Forms.GroupBox
    Public WithEvents LblUserID As System.Windows.Forms.Label
    Public WithEvents TxtUserID As System.Windows.Forms.TextBox
    Public WithEvents LblPassword As System.Windows.Forms.Label
    Public WithEvents TxtPassword As System.Windows.Forms.TextBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdConnect As System.Windows.Forms.Button
End Class
