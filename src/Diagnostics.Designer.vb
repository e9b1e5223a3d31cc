<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Diagnostics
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
        Me.TxtDetails = New System.Windows.Forms.TextBox()
        Me.ChkDebug = New System.Windows.Forms.CheckBox()
        Me.CmdOkay = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TxtDetails
        '
        Me.TxtDetails.BackColor = System.Drawing.SystemColors.Window
        Me.TxtDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDetails.Location = New System.Drawing.Point(12, 12)
        Me.TxtDetails.Multiline = True
        Me.TxtDetails.Name = "TxtDetails"
        Me.TxtDetails.ReadOnly = True
        Me.TxtDetails.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxtDetails.Size = New System.Drawing.Size(576, 360)
        Me.TxtDetails.TabIndex = 0
        Me.TxtDetails.WordWrap = False
        '
        'ChkDebug
        '
        Me.ChkDebug.Location = New System.Drawing.Point(12, 384)
        Me.ChkDebug.Name = "ChkDebug"
        Me.ChkDebug.Size = New System.Drawing.Size(300, 24)
        Me.ChkDebug.TabIndex = 1
        Me.ChkDebug.Text = "Show debug messages (Debug mode)"
        Me.ChkDebug.UseVisualStyleBackColor = True
        '
        'CmdOkay
        '
        Me.CmdOkay.Location = New System.Drawing.Point(420, 380)
        Me.CmdOkay.Name = "CmdOkay"
        Me.CmdOkay.Size = New System.Drawing.Size(81, 34)
        Me.CmdOkay.TabIndex = 2
        Me.CmdOkay.Text = "OK"
        Me.CmdOkay.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(507, 380)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(81, 34)
        Me.Cancel.TabIndex = 3
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Diagnostics
        '
        Me.AcceptButton = Me.CmdOkay
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(600, 426)
        Me.Controls.Add(Me.TxtDetails)
        Me.Controls.Add(Me.ChkDebug)
        Me.Controls.Add(Me.CmdOkay)
        Me.Controls.Add(Me.Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Diagnostics"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Diagnostics"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TxtDetails As System.Windows.Forms.TextBox
    Friend WithEvents ChkDebug As System.Windows.Forms.CheckBox
    Friend WithEvents CmdOkay As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
