<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompanyInfo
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
        Me.FraCompany = New System.Windows.Forms.GroupBox()
        Me.LvwCompany = New System.Windows.Forms.ListView()
        Me.ColCompanyCaption = New System.Windows.Forms.ColumnHeader()
        Me.ColCompanyValue = New System.Windows.Forms.ColumnHeader()
        Me.FraLinked = New System.Windows.Forms.GroupBox()
        Me.LvwLinked = New System.Windows.Forms.ListView()
        Me.ColLinkedCaption = New System.Windows.Forms.ColumnHeader()
        Me.ColLinkedValue = New System.Windows.Forms.ColumnHeader()
        Me.FraHeadings = New System.Windows.Forms.GroupBox()
        Me.ChkPhone = New System.Windows.Forms.CheckBox()
        Me.ChkFax = New System.Windows.Forms.CheckBox()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOkay = New System.Windows.Forms.Button()
        Me.FraCompany.SuspendLayout()
        Me.FraLinked.SuspendLayout()
        Me.FraHeadings.SuspendLayout()
        Me.SuspendLayout()
        '
        'FraCompany
        '
        Me.FraCompany.Controls.Add(Me.LvwCompany)
        Me.FraCompany.Location = New System.Drawing.Point(16, 12)
        Me.FraCompany.Name = "FraCompany"
        Me.FraCompany.Size = New System.Drawing.Size(480, 236)
        Me.FraCompany.TabIndex = 0
        Me.FraCompany.TabStop = False
        Me.FraCompany.Text = "Company"
        '
        'LvwCompany
        '
        Me.LvwCompany.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColCompanyCaption, Me.ColCompanyValue})
        Me.LvwCompany.FullRowSelect = True
        Me.LvwCompany.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LvwCompany.Location = New System.Drawing.Point(12, 20)
        Me.LvwCompany.Name = "LvwCompany"
        Me.LvwCompany.Size = New System.Drawing.Size(456, 204)
        Me.LvwCompany.TabIndex = 0
        Me.LvwCompany.View = System.Windows.Forms.View.Details
        '
        'ColCompanyCaption
        '
        Me.ColCompanyCaption.Width = 120
        '
        'ColCompanyValue
        '
        Me.ColCompanyValue.Width = 310
        '
        'FraLinked
        '
        Me.FraLinked.Controls.Add(Me.LvwLinked)
        Me.FraLinked.Location = New System.Drawing.Point(16, 256)
        Me.FraLinked.Name = "FraLinked"
        Me.FraLinked.Size = New System.Drawing.Size(480, 186)
        Me.FraLinked.TabIndex = 1
        Me.FraLinked.TabStop = False
        Me.FraLinked.Text = "Linked accounts"
        '
        'LvwLinked
        '
        Me.LvwLinked.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColLinkedCaption, Me.ColLinkedValue})
        Me.LvwLinked.FullRowSelect = True
        Me.LvwLinked.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LvwLinked.Location = New System.Drawing.Point(12, 20)
        Me.LvwLinked.Name = "LvwLinked"
        Me.LvwLinked.Size = New System.Drawing.Size(456, 154)
        Me.LvwLinked.TabIndex = 0
        Me.LvwLinked.View = System.Windows.Forms.View.Details
        '
        'ColLinkedCaption
        '
        Me.ColLinkedCaption.Width = 160
        '
        'ColLinkedValue
        '
        Me.ColLinkedValue.Width = 270
        '
        'FraHeadings
        '
        Me.FraHeadings.Controls.Add(Me.ChkPhone)
        Me.FraHeadings.Controls.Add(Me.ChkFax)
        Me.FraHeadings.Location = New System.Drawing.Point(16, 450)
        Me.FraHeadings.Name = "FraHeadings"
        Me.FraHeadings.Size = New System.Drawing.Size(480, 52)
        Me.FraHeadings.TabIndex = 2
        Me.FraHeadings.TabStop = False
        Me.FraHeadings.Text = "Report headings show"
        '
        'ChkPhone
        '
        Me.ChkPhone.Location = New System.Drawing.Point(16, 20)
        Me.ChkPhone.Name = "ChkPhone"
        Me.ChkPhone.Size = New System.Drawing.Size(180, 24)
        Me.ChkPhone.TabIndex = 0
        Me.ChkPhone.Text = "the &phone number"
        '
        'ChkFax
        '
        Me.ChkFax.Location = New System.Drawing.Point(222, 20)
        Me.ChkFax.Name = "ChkFax"
        Me.ChkFax.Size = New System.Drawing.Size(180, 24)
        Me.ChkFax.TabIndex = 1
        Me.ChkFax.Text = "the &fax number"
        '
        'CmdCancel
        '
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Location = New System.Drawing.Point(78, 514)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(81, 34)
        Me.CmdCancel.TabIndex = 4
        Me.CmdCancel.Text = "C&ancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdOkay
        '
        Me.CmdOkay.Location = New System.Drawing.Point(352, 514)
        Me.CmdOkay.Name = "CmdOkay"
        Me.CmdOkay.Size = New System.Drawing.Size(81, 34)
        Me.CmdOkay.TabIndex = 3
        Me.CmdOkay.Text = "&OK"
        Me.CmdOkay.UseVisualStyleBackColor = True
        '
        'CompanyInfo
        '
        Me.AcceptButton = Me.CmdOkay
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(512, 564)
        Me.Controls.Add(Me.FraCompany)
        Me.Controls.Add(Me.FraLinked)
        Me.Controls.Add(Me.FraHeadings)
        Me.Controls.Add(Me.CmdOkay)
        Me.Controls.Add(Me.CmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CompanyInfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Company Information"
        Me.FraCompany.ResumeLayout(False)
        Me.FraLinked.ResumeLayout(False)
        Me.FraHeadings.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents FraCompany As System.Windows.Forms.GroupBox
    Public WithEvents LvwCompany As System.Windows.Forms.ListView
    Public WithEvents ColCompanyCaption As System.Windows.Forms.ColumnHeader
    Public WithEvents ColCompanyValue As System.Windows.Forms.ColumnHeader
    Public WithEvents FraLinked As System.Windows.Forms.GroupBox
    Public WithEvents LvwLinked As System.Windows.Forms.ListView
    Public WithEvents ColLinkedCaption As System.Windows.Forms.ColumnHeader
    Public WithEvents ColLinkedValue As System.Windows.Forms.ColumnHeader
    Public WithEvents FraHeadings As System.Windows.Forms.GroupBox
    Public WithEvents ChkPhone As System.Windows.Forms.CheckBox
    Public WithEvents ChkFax As System.Windows.Forms.CheckBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOkay As System.Windows.Forms.Button
End Class
