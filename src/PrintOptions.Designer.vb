<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintOptions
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.OptExcel = New System.Windows.Forms.RadioButton()
        Me.OptPDF = New System.Windows.Forms.RadioButton()
        Me.OptPrinter = New System.Windows.Forms.RadioButton()
        Me.OptPreview = New System.Windows.Forms.RadioButton()
        Me.ChkKeep = New System.Windows.Forms.CheckBox()
        Me.ChkLeaveClosed = New System.Windows.Forms.CheckBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.CmdOkay = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.OptExcel)
        Me.GroupBox1.Controls.Add(Me.OptPDF)
        Me.GroupBox1.Controls.Add(Me.OptPrinter)
        Me.GroupBox1.Controls.Add(Me.OptPreview)
        Me.GroupBox1.Controls.Add(Me.ChkKeep)
        Me.GroupBox1.Controls.Add(Me.ChkLeaveClosed)
        Me.GroupBox1.Location = New System.Drawing.Point(25, 21)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(400, 190)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Send the report to"
        '
        'OptExcel
        '
        Me.OptExcel.Location = New System.Drawing.Point(30, 25)
        Me.OptExcel.Name = "OptExcel"
        Me.OptExcel.Size = New System.Drawing.Size(340, 22)
        Me.OptExcel.TabIndex = 0
        Me.OptExcel.Text = "An &Excel file"
        '
        'OptPDF
        '
        Me.OptPDF.Location = New System.Drawing.Point(30, 50)
        Me.OptPDF.Name = "OptPDF"
        Me.OptPDF.Size = New System.Drawing.Size(340, 22)
        Me.OptPDF.TabIndex = 1
        Me.OptPDF.Text = "A &PDF file"
        '
        'OptPrinter
        '
        Me.OptPrinter.Location = New System.Drawing.Point(30, 75)
        Me.OptPrinter.Name = "OptPrinter"
        Me.OptPrinter.Size = New System.Drawing.Size(340, 22)
        Me.OptPrinter.TabIndex = 2
        Me.OptPrinter.Text = "The p&rinter"
        '
        'OptPreview
        '
        Me.OptPreview.Location = New System.Drawing.Point(30, 100)
        Me.OptPreview.Name = "OptPreview"
        Me.OptPreview.Size = New System.Drawing.Size(340, 22)
        Me.OptPreview.TabIndex = 3
        Me.OptPreview.Text = "A print pre&view"
        '
        'ChkKeep
        '
        Me.ChkKeep.Location = New System.Drawing.Point(30, 130)
        Me.ChkKeep.Name = "ChkKeep"
        Me.ChkKeep.Size = New System.Drawing.Size(340, 22)
        Me.ChkKeep.TabIndex = 4
        Me.ChkKeep.Text = "&Keep the Excel file as well"
        '
        'ChkLeaveClosed
        '
        Me.ChkLeaveClosed.Location = New System.Drawing.Point(30, 155)
        Me.ChkLeaveClosed.Name = "ChkLeaveClosed"
        Me.ChkLeaveClosed.Size = New System.Drawing.Size(340, 22)
        Me.ChkLeaveClosed.TabIndex = 5
        Me.ChkLeaveClosed.Text = "&Do not open the file when it is made"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.Cancel)
        Me.Frame2.Controls.Add(Me.CmdOkay)
        Me.Frame2.Location = New System.Drawing.Point(25, 225)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(400, 72)
        Me.Frame2.TabIndex = 1
        Me.Frame2.TabStop = False
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Font = New System.Drawing.Font("Verdana", 8.83!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel.Location = New System.Drawing.Point(50, 23)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(81, 34)
        Me.Cancel.TabIndex = 1
        Me.Cancel.Text = "C&ancel"
        '
        'CmdOkay
        '
        Me.CmdOkay.Font = New System.Drawing.Font("Verdana", 8.83!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdOkay.Location = New System.Drawing.Point(270, 23)
        Me.CmdOkay.Name = "CmdOkay"
        Me.CmdOkay.Size = New System.Drawing.Size(81, 34)
        Me.CmdOkay.TabIndex = 0
        Me.CmdOkay.Text = "&OK"
        '
        'PrintOptions
        '
        Me.AcceptButton = Me.CmdOkay
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(450, 320)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Frame2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report Output"
        Me.GroupBox1.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents OptExcel As System.Windows.Forms.RadioButton
    Public WithEvents OptPDF As System.Windows.Forms.RadioButton
    Public WithEvents OptPrinter As System.Windows.Forms.RadioButton
    Public WithEvents OptPreview As System.Windows.Forms.RadioButton
    Public WithEvents ChkKeep As System.Windows.Forms.CheckBox
    Public WithEvents ChkLeaveClosed As System.Windows.Forms.CheckBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents CmdOkay As System.Windows.Forms.Button
End Class
