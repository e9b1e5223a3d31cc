<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateRange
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.LblFrom = New System.Windows.Forms.Label()
        Me.TxtFrom = New System.Windows.Forms.TextBox()
        Me.Lblto = New System.Windows.Forms.Label()
        Me.TxtTo = New System.Windows.Forms.TextBox()
        Me.LblFormat = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.CmdOkay = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(133, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(275, 19)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Enter the dates you require"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.LblFrom)
        Me.Frame1.Controls.Add(Me.TxtFrom)
        Me.Frame1.Controls.Add(Me.Lblto)
        Me.Frame1.Controls.Add(Me.TxtTo)
        Me.Frame1.Controls.Add(Me.LblFormat)
        Me.Frame1.Location = New System.Drawing.Point(36, 53)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(452, 110)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'LblFrom
        '
        Me.LblFrom.Font = New System.Drawing.Font("Verdana", 8.83!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFrom.Location = New System.Drawing.Point(40, 36)
        Me.LblFrom.Name = "LblFrom"
        Me.LblFrom.Size = New System.Drawing.Size(46, 19)
        Me.LblFrom.TabIndex = 1
        Me.LblFrom.Text = "From"
        '
        'TxtFrom
        '
        Me.TxtFrom.Font = New System.Drawing.Font("Verdana", 8.83!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtFrom.Location = New System.Drawing.Point(95, 33)
        Me.TxtFrom.MaxLength = 10
        Me.TxtFrom.Name = "TxtFrom"
        Me.TxtFrom.Size = New System.Drawing.Size(110, 22)
        Me.TxtFrom.TabIndex = 2
        '
        'Lblto
        '
        Me.Lblto.Font = New System.Drawing.Font("Verdana", 8.83!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lblto.Location = New System.Drawing.Point(248, 36)
        Me.Lblto.Name = "Lblto"
        Me.Lblto.Size = New System.Drawing.Size(30, 19)
        Me.Lblto.TabIndex = 3
        Me.Lblto.Text = "To"
        '
        'TxtTo
        '
        Me.TxtTo.Font = New System.Drawing.Font("Verdana", 8.83!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtTo.Location = New System.Drawing.Point(290, 33)
        Me.TxtTo.MaxLength = 10
        Me.TxtTo.Name = "TxtTo"
        Me.TxtTo.Size = New System.Drawing.Size(110, 22)
        Me.TxtTo.TabIndex = 4
        '
        'LblFormat
        '
        Me.LblFormat.Font = New System.Drawing.Font("Verdana", 8.83!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFormat.ForeColor = System.Drawing.SystemColors.GrayText
        Me.LblFormat.Location = New System.Drawing.Point(40, 72)
        Me.LblFormat.Name = "LblFormat"
        Me.LblFormat.Size = New System.Drawing.Size(372, 19)
        Me.LblFormat.TabIndex = 5
        Me.LblFormat.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.Cancel)
        Me.Frame2.Controls.Add(Me.CmdOkay)
        Me.Frame2.Location = New System.Drawing.Point(36, 180)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(452, 72)
        Me.Frame2.TabIndex = 1
        Me.Frame2.TabStop = False
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Font = New System.Drawing.Font("Verdana", 8.83!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel.Location = New System.Drawing.Point(62, 23)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(81, 34)
        Me.Cancel.TabIndex = 5
        Me.Cancel.Text = "C&ancel"
        '
        'CmdOkay
        '
        Me.CmdOkay.Font = New System.Drawing.Font("Verdana", 8.83!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdOkay.Location = New System.Drawing.Point(301, 23)
        Me.CmdOkay.Name = "CmdOkay"
        Me.CmdOkay.Size = New System.Drawing.Size(81, 34)
        Me.CmdOkay.TabIndex = 4
        Me.CmdOkay.Text = "&OK"
        '
        'DateRange
        '
        Me.AcceptButton = Me.CmdOkay
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(528, 280)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DateRange"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Date Range"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents LblFrom As System.Windows.Forms.Label
    Public WithEvents TxtFrom As System.Windows.Forms.TextBox
    Public WithEvents Lblto As System.Windows.Forms.Label
    Public WithEvents TxtTo As System.Windows.Forms.TextBox
    Public WithEvents LblFormat As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents CmdOkay As System.Windows.Forms.Button
End Class
