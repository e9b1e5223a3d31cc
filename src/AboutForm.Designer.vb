<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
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
        Me.LblProduct = New System.Windows.Forms.Label()
        Me.LblVersion = New System.Windows.Forms.Label()
        Me.LblCopyright = New System.Windows.Forms.Label()
        Me.LblDescription = New System.Windows.Forms.Label()
        Me.LblRegistration = New System.Windows.Forms.Label()
        Me.CmdOkay = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblProduct
        '
        Me.LblProduct.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblProduct.ForeColor = System.Drawing.Color.Purple
        Me.LblProduct.Location = New System.Drawing.Point(20, 18)
        Me.LblProduct.Name = "LblProduct"
        Me.LblProduct.Size = New System.Drawing.Size(380, 26)
        Me.LblProduct.TabIndex = 0
        '
        'LblVersion
        '
        Me.LblVersion.Location = New System.Drawing.Point(20, 52)
        Me.LblVersion.Name = "LblVersion"
        Me.LblVersion.Size = New System.Drawing.Size(380, 20)
        Me.LblVersion.TabIndex = 1
        '
        'LblCopyright
        '
        Me.LblCopyright.Location = New System.Drawing.Point(20, 76)
        Me.LblCopyright.Name = "LblCopyright"
        Me.LblCopyright.Size = New System.Drawing.Size(380, 20)
        Me.LblCopyright.TabIndex = 2
        '
        'LblDescription
        '
        Me.LblDescription.Location = New System.Drawing.Point(20, 100)
        Me.LblDescription.Name = "LblDescription"
        Me.LblDescription.Size = New System.Drawing.Size(380, 36)
        Me.LblDescription.TabIndex = 3
        '
        'LblRegistration
        '
        Me.LblRegistration.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblRegistration.Location = New System.Drawing.Point(20, 142)
        Me.LblRegistration.Name = "LblRegistration"
        Me.LblRegistration.Size = New System.Drawing.Size(380, 40)
        Me.LblRegistration.TabIndex = 4
        '
        'CmdOkay
        '
        Me.CmdOkay.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdOkay.Location = New System.Drawing.Point(319, 192)
        Me.CmdOkay.Name = "CmdOkay"
        Me.CmdOkay.Size = New System.Drawing.Size(81, 34)
        Me.CmdOkay.TabIndex = 5
        Me.CmdOkay.Text = "OK"
        Me.CmdOkay.UseVisualStyleBackColor = True
        '
        'AboutForm
        '
        Me.AcceptButton = Me.CmdOkay
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdOkay
        Me.ClientSize = New System.Drawing.Size(420, 240)
        Me.Controls.Add(Me.LblProduct)
        Me.Controls.Add(Me.LblVersion)
        Me.Controls.Add(Me.LblCopyright)
        Me.Controls.Add(Me.LblDescription)
        Me.Controls.Add(Me.LblRegistration)
        Me.Controls.Add(Me.CmdOkay)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LblProduct As System.Windows.Forms.Label
    Friend WithEvents LblVersion As System.Windows.Forms.Label
    Friend WithEvents LblCopyright As System.Windows.Forms.Label
    Friend WithEvents LblDescription As System.Windows.Forms.Label
    Friend WithEvents LblRegistration As System.Windows.Forms.Label
    Friend WithEvents CmdOkay As System.Windows.Forms.Button
End Class
