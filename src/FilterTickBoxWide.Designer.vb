<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterTickBoxWide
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
        Me.LblHeading = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.LstGroup = New System.Windows.Forms.CheckedListBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.CmdAll = New System.Windows.Forms.Button()
        Me.CmdNone = New System.Windows.Forms.Button()
        Me.LblSel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Exit_Renamed = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'LblHeading
        '
        Me.LblHeading.Font = New System.Drawing.Font("Verdana", 9.51!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeading.ForeColor = System.Drawing.Color.Blue
        Me.LblHeading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblHeading.Location = New System.Drawing.Point(37, 27)
        Me.LblHeading.Name = "LblHeading"
        Me.LblHeading.Size = New System.Drawing.Size(761, 32)
        Me.LblHeading.TabIndex = 0
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.LstGroup)
        Me.Frame1.Controls.Add(Me.Frame3)
        Me.Frame1.Controls.Add(Me.LblSel)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(45, 62)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(734, 275)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        '
        'LstGroup
        '
        Me.LstGroup.CheckOnClick = True
        Me.LstGroup.IntegralHeight = False
        Me.LstGroup.Sorted = True
        Me.LstGroup.Location = New System.Drawing.Point(18, 23)
        Me.LstGroup.Name = "LstGroup"
        Me.LstGroup.Size = New System.Drawing.Size(570, 212)
        Me.LstGroup.TabIndex = 2
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.CmdAll)
        Me.Frame3.Controls.Add(Me.CmdNone)
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(610, 23)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(108, 116)
        Me.Frame3.TabIndex = 3
        Me.Frame3.TabStop = False
        '
        'CmdAll
        '
        Me.CmdAll.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAll.Location = New System.Drawing.Point(27, 27)
        Me.CmdAll.Name = "CmdAll"
        Me.CmdAll.Size = New System.Drawing.Size(55, 28)
        Me.CmdAll.TabIndex = 4
        Me.CmdAll.Text = "All"
        Me.CmdAll.UseVisualStyleBackColor = True
        '
        'CmdNone
        '
        Me.CmdNone.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdNone.Location = New System.Drawing.Point(27, 71)
        Me.CmdNone.Name = "CmdNone"
        Me.CmdNone.Size = New System.Drawing.Size(55, 28)
        Me.CmdNone.TabIndex = 5
        Me.CmdNone.Text = "None"
        Me.CmdNone.UseVisualStyleBackColor = True
        '
        'LblSel
        '
        Me.LblSel.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSel.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.LblSel.Location = New System.Drawing.Point(593, 204)
        Me.LblSel.Name = "LblSel"
        Me.LblSel.Size = New System.Drawing.Size(125, 28)
        Me.LblSel.TabIndex = 6
        Me.LblSel.Text = "selected"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(18, 248)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(260, 19)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Use Shift-click to select a group"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.Command1)
        Me.Frame2.Controls.Add(Me.Exit_Renamed)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(45, 354)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(734, 72)
        Me.Frame2.TabIndex = 8
        Me.Frame2.TabStop = False
        '
        'Command1
        '
        Me.Command1.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.Location = New System.Drawing.Point(45, 27)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(89, 28)
        Me.Command1.TabIndex = 9
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = True
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Exit_Renamed.Location = New System.Drawing.Point(600, 26)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
        Me.Exit_Renamed.TabIndex = 10
        Me.Exit_Renamed.Text = "&OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = True
        '
        'FilterTickBoxWide
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(829, 454)
        Me.Controls.Add(Me.LblHeading)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterTickBoxWide"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Selection Options"
        Me.Frame2.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents LblHeading As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents LstGroup As System.Windows.Forms.CheckedListBox
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents CmdAll As System.Windows.Forms.Button
    Public WithEvents CmdNone As System.Windows.Forms.Button
    Public WithEvents LblSel As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
End Class
