<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterCustSP
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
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
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.GroupBox1 = New System.Windows.Forms.GroupBox
Me.CancelOut = New System.Windows.Forms.Button
Me.Exit_Renamed = New System.Windows.Forms.Button
Me.GroupBox2 = New System.Windows.Forms.GroupBox
Me.CmdSP = New System.Windows.Forms.ComboBox
Me.Label1 = New System.Windows.Forms.Label
Me.CmbCategory = New System.Windows.Forms.ComboBox
Me.Label3 = New System.Windows.Forms.Label
Me.FrameFilters = New System.Windows.Forms.GroupBox
Me.Frame6 = New System.Windows.Forms.GroupBox
Me.OptNone = New System.Windows.Forms.RadioButton
Me.Opt1 = New System.Windows.Forms.RadioButton
Me.Opt2 = New System.Windows.Forms.RadioButton
Me.Opt3 = New System.Windows.Forms.RadioButton
Me.CmbList3 = New System.Windows.Forms.ComboBox
Me.CmbList2 = New System.Windows.Forms.ComboBox
Me.CmbList1 = New System.Windows.Forms.ComboBox
Me.LblList1 = New System.Windows.Forms.Label
Me.LblList2 = New System.Windows.Forms.Label
Me.LblList3 = New System.Windows.Forms.Label
Me.Frame5 = New System.Windows.Forms.GroupBox
Me.OptSalesMth = New System.Windows.Forms.RadioButton
Me.OptSalesYtd = New System.Windows.Forms.RadioButton
Me.GroupBox3 = New System.Windows.Forms.GroupBox
Me.OptInclZero = New System.Windows.Forms.RadioButton
Me.OptExclZero = New System.Windows.Forms.RadioButton
Me.GroupBox1.SuspendLayout()
Me.GroupBox2.SuspendLayout()
Me.FrameFilters.SuspendLayout()
Me.Frame6.SuspendLayout()
Me.Frame5.SuspendLayout()
Me.GroupBox3.SuspendLayout()
Me.SuspendLayout()
'
'GroupBox1
'
Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
Me.GroupBox1.Controls.Add(Me.CancelOut)
Me.GroupBox1.Controls.Add(Me.Exit_Renamed)
Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
Me.GroupBox1.Location = New System.Drawing.Point(27, 409)
Me.GroupBox1.Name = "GroupBox1"
Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.GroupBox1.Size = New System.Drawing.Size(792, 72)
Me.GroupBox1.TabIndex = 14
Me.GroupBox1.TabStop = False
'
'CancelOut
'
Me.CancelOut.BackColor = System.Drawing.SystemColors.Control
Me.CancelOut.Cursor = System.Windows.Forms.Cursors.Default
Me.CancelOut.DialogResult = System.Windows.Forms.DialogResult.Cancel
Me.CancelOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.CancelOut.ForeColor = System.Drawing.SystemColors.ControlText
Me.CancelOut.Location = New System.Drawing.Point(63, 27)
Me.CancelOut.Name = "CancelOut"
Me.CancelOut.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.CancelOut.Size = New System.Drawing.Size(89, 28)
Me.CancelOut.TabIndex = 2
Me.CancelOut.Text = "Cancel"
Me.CancelOut.UseVisualStyleBackColor = False
'
'Exit_Renamed
'
Me.Exit_Renamed.BackColor = System.Drawing.SystemColors.Control
Me.Exit_Renamed.Cursor = System.Windows.Forms.Cursors.Default
Me.Exit_Renamed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Exit_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
Me.Exit_Renamed.Location = New System.Drawing.Point(589, 27)
Me.Exit_Renamed.Name = "Exit_Renamed"
Me.Exit_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
Me.Exit_Renamed.TabIndex = 1
Me.Exit_Renamed.Text = "&OK"
Me.Exit_Renamed.UseVisualStyleBackColor = False
'
'GroupBox2
'
Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
Me.GroupBox2.Controls.Add(Me.CmdSP)
Me.GroupBox2.Controls.Add(Me.Label1)
Me.GroupBox2.Controls.Add(Me.CmbCategory)
Me.GroupBox2.Controls.Add(Me.Label3)
Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
Me.GroupBox2.Location = New System.Drawing.Point(396, 22)
Me.GroupBox2.Name = "GroupBox2"
Me.GroupBox2.Padding = New System.Windows.Forms.Padding(0)
Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.GroupBox2.Size = New System.Drawing.Size(406, 125)
Me.GroupBox2.TabIndex = 55
Me.GroupBox2.TabStop = False
'
'CmdSP
'
Me.CmdSP.BackColor = System.Drawing.SystemColors.Window
Me.CmdSP.Cursor = System.Windows.Forms.Cursors.Default
Me.CmdSP.ForeColor = System.Drawing.SystemColors.WindowText
Me.CmdSP.Location = New System.Drawing.Point(177, 71)
Me.CmdSP.Name = "CmdSP"
Me.CmdSP.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.CmdSP.Size = New System.Drawing.Size(186, 21)
Me.CmdSP.Sorted = True
Me.CmdSP.TabIndex = 58
'
'Label1
'
Me.Label1.BackColor = System.Drawing.SystemColors.Control
Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label1.Location = New System.Drawing.Point(48, 73)
Me.Label1.Name = "Label1"
Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label1.Size = New System.Drawing.Size(123, 19)
Me.Label1.TabIndex = 57
Me.Label1.Text = "Select a Salesperson"
'
'CmbCategory
'
Me.CmbCategory.BackColor = System.Drawing.SystemColors.Window
Me.CmbCategory.Cursor = System.Windows.Forms.Cursors.Default
Me.CmbCategory.ForeColor = System.Drawing.SystemColors.WindowText
Me.CmbCategory.Location = New System.Drawing.Point(177, 26)
Me.CmbCategory.Name = "CmbCategory"
Me.CmbCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.CmbCategory.Size = New System.Drawing.Size(186, 21)
Me.CmbCategory.Sorted = True
Me.CmbCategory.TabIndex = 56
'
'Label3
'
Me.Label3.BackColor = System.Drawing.SystemColors.Control
Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label3.Location = New System.Drawing.Point(51, 27)
Me.Label3.Name = "Label3"
Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label3.Size = New System.Drawing.Size(120, 19)
Me.Label3.TabIndex = 55
Me.Label3.Text = "Select a Category"
'
'FrameFilters
'
Me.FrameFilters.BackColor = System.Drawing.SystemColors.Control
Me.FrameFilters.Controls.Add(Me.Frame6)
Me.FrameFilters.Controls.Add(Me.CmbList3)
Me.FrameFilters.Controls.Add(Me.CmbList2)
Me.FrameFilters.Controls.Add(Me.CmbList1)
Me.FrameFilters.Controls.Add(Me.LblList1)
Me.FrameFilters.Controls.Add(Me.LblList2)
Me.FrameFilters.Controls.Add(Me.LblList3)
Me.FrameFilters.ForeColor = System.Drawing.SystemColors.ControlText
Me.FrameFilters.Location = New System.Drawing.Point(27, 167)
Me.FrameFilters.Name = "FrameFilters"
Me.FrameFilters.Padding = New System.Windows.Forms.Padding(0)
Me.FrameFilters.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.FrameFilters.Size = New System.Drawing.Size(556, 222)
Me.FrameFilters.TabIndex = 56
Me.FrameFilters.TabStop = False
Me.FrameFilters.Text = "Custom List Settings"
'
'Frame6
'
Me.Frame6.BackColor = System.Drawing.SystemColors.Control
Me.Frame6.Controls.Add(Me.OptNone)
Me.Frame6.Controls.Add(Me.Opt1)
Me.Frame6.Controls.Add(Me.Opt2)
Me.Frame6.Controls.Add(Me.Opt3)
Me.Frame6.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Frame6.ForeColor = System.Drawing.SystemColors.ControlText
Me.Frame6.Location = New System.Drawing.Point(220, 23)
Me.Frame6.Name = "Frame6"
Me.Frame6.Padding = New System.Windows.Forms.Padding(0)
Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Frame6.Size = New System.Drawing.Size(64, 180)
Me.Frame6.TabIndex = 8
Me.Frame6.TabStop = False
Me.Frame6.Text = "Select"
'
'OptNone
'
Me.OptNone.BackColor = System.Drawing.SystemColors.Control
Me.OptNone.Cursor = System.Windows.Forms.Cursors.Default
Me.OptNone.ForeColor = System.Drawing.SystemColors.ControlText
Me.OptNone.Location = New System.Drawing.Point(23, 133)
Me.OptNone.Name = "OptNone"
Me.OptNone.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.OptNone.Size = New System.Drawing.Size(19, 28)
Me.OptNone.TabIndex = 15
Me.OptNone.TabStop = True
Me.OptNone.UseVisualStyleBackColor = False
'
'Opt1
'
Me.Opt1.BackColor = System.Drawing.SystemColors.Control
Me.Opt1.Cursor = System.Windows.Forms.Cursors.Default
Me.Opt1.ForeColor = System.Drawing.SystemColors.ControlText
Me.Opt1.Location = New System.Drawing.Point(23, 24)
Me.Opt1.Name = "Opt1"
Me.Opt1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Opt1.Size = New System.Drawing.Size(19, 28)
Me.Opt1.TabIndex = 9
Me.Opt1.TabStop = True
Me.Opt1.UseVisualStyleBackColor = False
'
'Opt2
'
Me.Opt2.BackColor = System.Drawing.SystemColors.Control
Me.Opt2.Cursor = System.Windows.Forms.Cursors.Default
Me.Opt2.ForeColor = System.Drawing.SystemColors.ControlText
Me.Opt2.Location = New System.Drawing.Point(23, 62)
Me.Opt2.Name = "Opt2"
Me.Opt2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Opt2.Size = New System.Drawing.Size(19, 28)
Me.Opt2.TabIndex = 11
Me.Opt2.TabStop = True
Me.Opt2.UseVisualStyleBackColor = False
'
'Opt3
'
Me.Opt3.BackColor = System.Drawing.SystemColors.Control
Me.Opt3.Cursor = System.Windows.Forms.Cursors.Default
Me.Opt3.ForeColor = System.Drawing.SystemColors.ControlText
Me.Opt3.Location = New System.Drawing.Point(23, 98)
Me.Opt3.Name = "Opt3"
Me.Opt3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Opt3.Size = New System.Drawing.Size(19, 28)
Me.Opt3.TabIndex = 13
Me.Opt3.TabStop = True
Me.Opt3.UseVisualStyleBackColor = False
'
'CmbList3
'
Me.CmbList3.BackColor = System.Drawing.SystemColors.Window
Me.CmbList3.Cursor = System.Windows.Forms.Cursors.Default
Me.CmbList3.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.CmbList3.ForeColor = System.Drawing.SystemColors.WindowText
Me.CmbList3.Location = New System.Drawing.Point(308, 124)
Me.CmbList3.Name = "CmbList3"
Me.CmbList3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.CmbList3.Size = New System.Drawing.Size(214, 21)
Me.CmbList3.Sorted = True
Me.CmbList3.TabIndex = 7
'
'CmbList2
'
Me.CmbList2.BackColor = System.Drawing.SystemColors.Window
Me.CmbList2.Cursor = System.Windows.Forms.Cursors.Default
Me.CmbList2.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.CmbList2.ForeColor = System.Drawing.SystemColors.WindowText
Me.CmbList2.Location = New System.Drawing.Point(308, 89)
Me.CmbList2.Name = "CmbList2"
Me.CmbList2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.CmbList2.Size = New System.Drawing.Size(214, 21)
Me.CmbList2.Sorted = True
Me.CmbList2.TabIndex = 6
'
'CmbList1
'
Me.CmbList1.BackColor = System.Drawing.SystemColors.Window
Me.CmbList1.Cursor = System.Windows.Forms.Cursors.Default
Me.CmbList1.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.CmbList1.ForeColor = System.Drawing.SystemColors.WindowText
Me.CmbList1.Location = New System.Drawing.Point(308, 53)
Me.CmbList1.Name = "CmbList1"
Me.CmbList1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.CmbList1.Size = New System.Drawing.Size(214, 21)
Me.CmbList1.Sorted = True
Me.CmbList1.TabIndex = 5
'
'LblList1
'
Me.LblList1.BackColor = System.Drawing.SystemColors.Control
Me.LblList1.Cursor = System.Windows.Forms.Cursors.Default
Me.LblList1.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.LblList1.ForeColor = System.Drawing.SystemColors.ControlText
Me.LblList1.Location = New System.Drawing.Point(38, 50)
Me.LblList1.Name = "LblList1"
Me.LblList1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.LblList1.Size = New System.Drawing.Size(160, 19)
Me.LblList1.TabIndex = 14
Me.LblList1.Text = "1"
'
'LblList2
'
Me.LblList2.BackColor = System.Drawing.SystemColors.Control
Me.LblList2.Cursor = System.Windows.Forms.Cursors.Default
Me.LblList2.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.LblList2.ForeColor = System.Drawing.SystemColors.ControlText
Me.LblList2.Location = New System.Drawing.Point(38, 89)
Me.LblList2.Name = "LblList2"
Me.LblList2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.LblList2.Size = New System.Drawing.Size(160, 19)
Me.LblList2.TabIndex = 12
Me.LblList2.Text = "2"
'
'LblList3
'
Me.LblList3.BackColor = System.Drawing.SystemColors.Control
Me.LblList3.Cursor = System.Windows.Forms.Cursors.Default
Me.LblList3.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.LblList3.ForeColor = System.Drawing.SystemColors.ControlText
Me.LblList3.Location = New System.Drawing.Point(38, 126)
Me.LblList3.Name = "LblList3"
Me.LblList3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.LblList3.Size = New System.Drawing.Size(160, 19)
Me.LblList3.TabIndex = 10
Me.LblList3.Text = "3"
'
'Frame5
'
Me.Frame5.BackColor = System.Drawing.SystemColors.Control
Me.Frame5.Controls.Add(Me.OptSalesMth)
Me.Frame5.Controls.Add(Me.OptSalesYtd)
Me.Frame5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
Me.Frame5.Location = New System.Drawing.Point(27, 22)
Me.Frame5.Name = "Frame5"
Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Frame5.Size = New System.Drawing.Size(313, 125)
Me.Frame5.TabIndex = 57
Me.Frame5.TabStop = False
Me.Frame5.Text = "Update Options"
'
'OptSalesMth
'
Me.OptSalesMth.BackColor = System.Drawing.SystemColors.Control
Me.OptSalesMth.Cursor = System.Windows.Forms.Cursors.Default
Me.OptSalesMth.ForeColor = System.Drawing.SystemColors.ControlText
Me.OptSalesMth.Location = New System.Drawing.Point(60, 25)
Me.OptSalesMth.Name = "OptSalesMth"
Me.OptSalesMth.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.OptSalesMth.Size = New System.Drawing.Size(157, 28)
Me.OptSalesMth.TabIndex = 5
Me.OptSalesMth.TabStop = True
Me.OptSalesMth.Text = "Sales are for a Month"
Me.OptSalesMth.UseVisualStyleBackColor = False
'
'OptSalesYtd
'
Me.OptSalesYtd.BackColor = System.Drawing.SystemColors.Control
Me.OptSalesYtd.Cursor = System.Windows.Forms.Cursors.Default
Me.OptSalesYtd.ForeColor = System.Drawing.SystemColors.ControlText
Me.OptSalesYtd.Location = New System.Drawing.Point(60, 65)
Me.OptSalesYtd.Name = "OptSalesYtd"
Me.OptSalesYtd.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.OptSalesYtd.Size = New System.Drawing.Size(202, 28)
Me.OptSalesYtd.TabIndex = 4
Me.OptSalesYtd.TabStop = True
Me.OptSalesYtd.Text = "Sales are for a Selected Period"
Me.OptSalesYtd.UseVisualStyleBackColor = False
'
'GroupBox3
'
Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
Me.GroupBox3.Controls.Add(Me.OptInclZero)
Me.GroupBox3.Controls.Add(Me.OptExclZero)
Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
Me.GroupBox3.Location = New System.Drawing.Point(605, 167)
Me.GroupBox3.Name = "GroupBox3"
Me.GroupBox3.Padding = New System.Windows.Forms.Padding(0)
Me.GroupBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.GroupBox3.Size = New System.Drawing.Size(197, 222)
Me.GroupBox3.TabIndex = 58
Me.GroupBox3.TabStop = False
Me.GroupBox3.Text = "Customers with Zero Sales"
'
'OptInclZero
'
Me.OptInclZero.BackColor = System.Drawing.SystemColors.Control
Me.OptInclZero.Cursor = System.Windows.Forms.Cursors.Default
Me.OptInclZero.ForeColor = System.Drawing.SystemColors.ControlText
Me.OptInclZero.Location = New System.Drawing.Point(36, 27)
Me.OptInclZero.Name = "OptInclZero"
Me.OptInclZero.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.OptInclZero.Size = New System.Drawing.Size(135, 28)
Me.OptInclZero.TabIndex = 30
Me.OptInclZero.TabStop = True
Me.OptInclZero.Text = "Include Zero Sales"
Me.OptInclZero.UseVisualStyleBackColor = False
'
'OptExclZero
'
Me.OptExclZero.BackColor = System.Drawing.SystemColors.Control
Me.OptExclZero.Cursor = System.Windows.Forms.Cursors.Default
Me.OptExclZero.ForeColor = System.Drawing.SystemColors.ControlText
Me.OptExclZero.Location = New System.Drawing.Point(36, 63)
Me.OptExclZero.Name = "OptExclZero"
Me.OptExclZero.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.OptExclZero.Size = New System.Drawing.Size(135, 28)
Me.OptExclZero.TabIndex = 27
Me.OptExclZero.TabStop = True
Me.OptExclZero.Text = "Exclude Zero Sales"
Me.OptExclZero.UseVisualStyleBackColor = False
'
'FilterCustSP
'
Me.AcceptButton = Me.Exit_Renamed
Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.CancelButton = Me.CancelOut
Me.ClientSize = New System.Drawing.Size(831, 502)
Me.Controls.Add(Me.GroupBox3)
Me.Controls.Add(Me.Frame5)
Me.Controls.Add(Me.FrameFilters)
Me.Controls.Add(Me.GroupBox2)
Me.Controls.Add(Me.GroupBox1)
Me.KeyPreview = True
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.Name = "FilterCustSP"
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
Me.Text = "Sales Report Options"
Me.GroupBox1.ResumeLayout(False)
Me.GroupBox2.ResumeLayout(False)
Me.FrameFilters.ResumeLayout(False)
Me.Frame6.ResumeLayout(False)
Me.Frame5.ResumeLayout(False)
Me.GroupBox3.ResumeLayout(False)
Me.ResumeLayout(False)

End Sub
	Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Public WithEvents CancelOut As System.Windows.Forms.Button
	Public WithEvents Exit_Renamed As System.Windows.Forms.Button
	Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Public WithEvents CmbCategory As System.Windows.Forms.ComboBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents FrameFilters As System.Windows.Forms.GroupBox
	Public WithEvents Frame6 As System.Windows.Forms.GroupBox
	Public WithEvents OptNone As System.Windows.Forms.RadioButton
	Public WithEvents Opt1 As System.Windows.Forms.RadioButton
	Public WithEvents Opt2 As System.Windows.Forms.RadioButton
	Public WithEvents Opt3 As System.Windows.Forms.RadioButton
	Public WithEvents CmbList3 As System.Windows.Forms.ComboBox
	Public WithEvents CmbList2 As System.Windows.Forms.ComboBox
	Public WithEvents CmbList1 As System.Windows.Forms.ComboBox
	Public WithEvents LblList1 As System.Windows.Forms.Label
	Public WithEvents LblList2 As System.Windows.Forms.Label
	Public WithEvents LblList3 As System.Windows.Forms.Label
	Public WithEvents CmdSP As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
	Public WithEvents OptSalesMth As System.Windows.Forms.RadioButton
	Public WithEvents OptSalesYtd As System.Windows.Forms.RadioButton
	Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Public WithEvents OptInclZero As System.Windows.Forms.RadioButton
	Public WithEvents OptExclZero As System.Windows.Forms.RadioButton
#End Region 
End Class
