<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterShipItems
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
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Exit_Renamed As System.Windows.Forms.Button
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
	Public WithEvents ChkIncludeItems As System.Windows.Forms.CheckBox
	Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Public WithEvents OptSortItem As System.Windows.Forms.RadioButton
	Public WithEvents OptSortShip As System.Windows.Forms.RadioButton
	Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Public WithEvents OptShipIn As System.Windows.Forms.RadioButton
	Public WithEvents OptShipOut As System.Windows.Forms.RadioButton
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Exit_Renamed = New System.Windows.Forms.Button()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.ChkIncludeItems = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.OptSortItem = New System.Windows.Forms.RadioButton()
        Me.OptSortShip = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.OptShipIn = New System.Windows.Forms.RadioButton()
        Me.OptShipOut = New System.Windows.Forms.RadioButton()
        Me.Frame2.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Command1)
        Me.Frame2.Controls.Add(Me.Exit_Renamed)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(28, 146)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(764, 72)
        Me.Frame2.TabIndex = 7
        Me.Frame2.TabStop = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(61, 27)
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
        Me.Exit_Renamed.Location = New System.Drawing.Point(612, 27)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
        Me.Exit_Renamed.TabIndex = 1
        Me.Exit_Renamed.Text = "&OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = False
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.ChkIncludeItems)
        Me.Frame5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(556, 21)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(236, 110)
        Me.Frame5.TabIndex = 8
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Report Options"
        '
        'ChkIncludeItems
        '
        Me.ChkIncludeItems.BackColor = System.Drawing.SystemColors.Control
        Me.ChkIncludeItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkIncludeItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkIncludeItems.Location = New System.Drawing.Point(27, 26)
        Me.ChkIncludeItems.Name = "ChkIncludeItems"
        Me.ChkIncludeItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkIncludeItems.Size = New System.Drawing.Size(194, 28)
        Me.ChkIncludeItems.TabIndex = 50
        Me.ChkIncludeItems.Text = "Show Items with no Shipments"
        Me.ChkIncludeItems.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.OptSortItem)
        Me.GroupBox1.Controls.Add(Me.OptSortShip)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(292, 21)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(238, 110)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Report Options"
        '
        'OptSortItem
        '
        Me.OptSortItem.BackColor = System.Drawing.SystemColors.Control
        Me.OptSortItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSortItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSortItem.Location = New System.Drawing.Point(42, 24)
        Me.OptSortItem.Name = "OptSortItem"
        Me.OptSortItem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSortItem.Size = New System.Drawing.Size(152, 28)
        Me.OptSortItem.TabIndex = 7
        Me.OptSortItem.TabStop = True
        Me.OptSortItem.Text = "Sort by Item"
        Me.OptSortItem.UseVisualStyleBackColor = False
        '
        'OptSortShip
        '
        Me.OptSortShip.BackColor = System.Drawing.SystemColors.Control
        Me.OptSortShip.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSortShip.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSortShip.Location = New System.Drawing.Point(42, 58)
        Me.OptSortShip.Name = "OptSortShip"
        Me.OptSortShip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSortShip.Size = New System.Drawing.Size(152, 28)
        Me.OptSortShip.TabIndex = 6
        Me.OptSortShip.TabStop = True
        Me.OptSortShip.Text = "Sort by Shipment"
        Me.OptSortShip.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.OptShipIn)
        Me.GroupBox2.Controls.Add(Me.OptShipOut)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(28, 21)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(238, 110)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Shipping Direction"
        '
        'OptShipIn
        '
        Me.OptShipIn.BackColor = System.Drawing.SystemColors.Control
        Me.OptShipIn.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptShipIn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptShipIn.Location = New System.Drawing.Point(61, 27)
        Me.OptShipIn.Name = "OptShipIn"
        Me.OptShipIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptShipIn.Size = New System.Drawing.Size(152, 28)
        Me.OptShipIn.TabIndex = 5
        Me.OptShipIn.TabStop = True
        Me.OptShipIn.Text = "Shipping Inwards"
        Me.OptShipIn.UseVisualStyleBackColor = False
        '
        'OptShipOut
        '
        Me.OptShipOut.BackColor = System.Drawing.SystemColors.Control
        Me.OptShipOut.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptShipOut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptShipOut.Location = New System.Drawing.Point(61, 61)
        Me.OptShipOut.Name = "OptShipOut"
        Me.OptShipOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptShipOut.Size = New System.Drawing.Size(152, 28)
        Me.OptShipOut.TabIndex = 4
        Me.OptShipOut.TabStop = True
        Me.OptShipOut.Text = "Shipping Outwards"
        Me.OptShipOut.UseVisualStyleBackColor = False
        '
        'FilterShipItems
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(814, 250)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.Frame2)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterShipItems"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Shipping Item Status"
        Me.Frame2.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
