<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegOpts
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
        Me.LblStatus = New System.Windows.Forms.Label()
        Me.LblUserKey = New System.Windows.Forms.Label()
        Me.TxtUserKey = New System.Windows.Forms.TextBox()
        Me.CmdClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblStatus
        '
        Me.LblStatus.Font = New System.Drawing.Font("Verdana", 9.51!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblStatus.Location = New System.Drawing.Point(20, 20)
        Me.LblStatus.Name = "LblStatus"
        Me.LblStatus.Size = New System.Drawing.Size(340, 24)
        Me.LblStatus.TabIndex = 0
        '
        'LblUserKey
        '
        Me.LblUserKey.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUserKey.Location = New System.Drawing.Point(20, 56)
        Me.LblUserKey.Name = "LblUserKey"
        Me.LblUserKey.Size = New System.Drawing.Size(86, 20)
        Me.LblUserKey.TabIndex = 1
        Me.LblUserKey.Text = "User key"
        '
        'TxtUserKey
        '
        Me.TxtUserKey.ReadOnly = True
        Me.TxtUserKey.Location = New System.Drawing.Point(110, 53)
        Me.TxtUserKey.Name = "TxtUserKey"
        Me.TxtUserKey.Size = New System.Drawing.Size(250, 20)
        Me.TxtUserKey.TabIndex = 2
        '
        'CmdClose
        '
        Me.CmdClose.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdClose.Location = New System.Drawing.Point(271, 125)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(89, 28)
        Me.CmdClose.TabIndex = 3
        Me.CmdClose.Text = "&Close"
        Me.CmdClose.UseVisualStyleBackColor = True
        '
        'RegOpts
        '
        Me.AcceptButton = Me.CmdClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdClose
        Me.ClientSize = New System.Drawing.Size(380, 170)
        Me.Controls.Add(Me.LblStatus)
        Me.Controls.Add(Me.LblUserKey)
        Me.Controls.Add(Me.TxtUserKey)
        Me.Controls.Add(Me.CmdClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RegOpts"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Registration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents LblStatus As System.Windows.Forms.Label
    Public WithEvents LblUserKey As System.Windows.Forms.Label
    Public WithEvents TxtUserKey As System.Windows.Forms.TextBox
    Public WithEvents CmdClose As System.Windows.Forms.Button
End Class
