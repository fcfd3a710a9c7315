<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterLandedCost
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
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.OptUpdate = New System.Windows.Forms.RadioButton()
        Me.OptTrial = New System.Windows.Forms.RadioButton()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Exit_Renamed = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ChkValue = New System.Windows.Forms.RadioButton()
        Me.ChkVolume = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ChkCosts = New System.Windows.Forms.CheckBox()
        Me.ChkCredit = New System.Windows.Forms.CheckBox()
        Me.Frame5.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.OptUpdate)
        Me.Frame5.Controls.Add(Me.OptTrial)
        Me.Frame5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(286, 24)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(233, 109)
        Me.Frame5.TabIndex = 6
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Processing Options"
        '
        'OptUpdate
        '
        Me.OptUpdate.BackColor = System.Drawing.SystemColors.Control
        Me.OptUpdate.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptUpdate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptUpdate.Location = New System.Drawing.Point(50, 25)
        Me.OptUpdate.Name = "OptUpdate"
        Me.OptUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptUpdate.Size = New System.Drawing.Size(152, 28)
        Me.OptUpdate.TabIndex = 5
        Me.OptUpdate.TabStop = True
        Me.OptUpdate.Text = "Update MYOB"
        Me.OptUpdate.UseVisualStyleBackColor = False
        '
        'OptTrial
        '
        Me.OptTrial.BackColor = System.Drawing.SystemColors.Control
        Me.OptTrial.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptTrial.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptTrial.Location = New System.Drawing.Point(50, 59)
        Me.OptTrial.Name = "OptTrial"
        Me.OptTrial.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptTrial.Size = New System.Drawing.Size(128, 28)
        Me.OptTrial.TabIndex = 4
        Me.OptTrial.TabStop = True
        Me.OptTrial.Text = "Trial run only"
        Me.OptTrial.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Command1)
        Me.Frame2.Controls.Add(Me.Exit_Renamed)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(28, 152)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(749, 72)
        Me.Frame2.TabIndex = 5
        Me.Frame2.TabStop = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(50, 27)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(89, 28)
        Me.Command1.TabIndex = 2
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.Exit_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exit_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Exit_Renamed.Location = New System.Drawing.Point(567, 27)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
        Me.Exit_Renamed.TabIndex = 1
        Me.Exit_Renamed.Text = "&OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.ChkValue)
        Me.GroupBox1.Controls.Add(Me.ChkVolume)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(27, 24)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(233, 109)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Allocating Options"
        '
        'ChkValue
        '
        Me.ChkValue.BackColor = System.Drawing.SystemColors.Control
        Me.ChkValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkValue.Location = New System.Drawing.Point(50, 25)
        Me.ChkValue.Name = "ChkValue"
        Me.ChkValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkValue.Size = New System.Drawing.Size(152, 28)
        Me.ChkValue.TabIndex = 5
        Me.ChkValue.TabStop = True
        Me.ChkValue.Text = "Allocate Costs by Value"
        Me.ChkValue.UseVisualStyleBackColor = False
        '
        'ChkVolume
        '
        Me.ChkVolume.BackColor = System.Drawing.SystemColors.Control
        Me.ChkVolume.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkVolume.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkVolume.Location = New System.Drawing.Point(50, 59)
        Me.ChkVolume.Name = "ChkVolume"
        Me.ChkVolume.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkVolume.Size = New System.Drawing.Size(176, 28)
        Me.ChkVolume.TabIndex = 4
        Me.ChkVolume.TabStop = True
        Me.ChkVolume.Text = "Allocate Costs by Volume"
        Me.ChkVolume.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.ChkCredit)
        Me.GroupBox2.Controls.Add(Me.ChkCosts)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(544, 24)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(233, 109)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Processing Options"
        '
        'ChkCosts
        '
        Me.ChkCosts.BackColor = System.Drawing.SystemColors.Control
        Me.ChkCosts.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkCosts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCosts.Location = New System.Drawing.Point(50, 25)
        Me.ChkCosts.Name = "ChkCosts"
        Me.ChkCosts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkCosts.Size = New System.Drawing.Size(182, 31)
        Me.ChkCosts.TabIndex = 13
        Me.ChkCosts.Text = "Show Cents Per Litre"
        Me.ChkCosts.UseVisualStyleBackColor = False
        '
        'ChkCredit
        '
        Me.ChkCredit.BackColor = System.Drawing.SystemColors.Control
        Me.ChkCredit.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkCredit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCredit.Location = New System.Drawing.Point(50, 59)
        Me.ChkCredit.Name = "ChkCredit"
        Me.ChkCredit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkCredit.Size = New System.Drawing.Size(180, 31)
        Me.ChkCredit.TabIndex = 14
        Me.ChkCredit.Text = "Make a Credit Adjustment"
        Me.ChkCredit.UseVisualStyleBackColor = False
        '
        'FilterLandedCost
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(804, 244)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.Frame2)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterLandedCost"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Landed Cost Options"
        Me.Frame5.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents OptUpdate As System.Windows.Forms.RadioButton
    Public WithEvents OptTrial As System.Windows.Forms.RadioButton
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents ChkValue As System.Windows.Forms.RadioButton
    Public WithEvents ChkVolume As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents ChkCredit As System.Windows.Forms.CheckBox
    Public WithEvents ChkCosts As System.Windows.Forms.CheckBox
End Class
