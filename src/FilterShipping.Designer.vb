<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterShipping
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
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
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.Exit_Renamed = New System.Windows.Forms.Button
        Me.Frame5 = New System.Windows.Forms.GroupBox
        Me.OptShipIn = New System.Windows.Forms.RadioButton
        Me.OptShipOut = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.OptSummary = New System.Windows.Forms.RadioButton
        Me.OptDetail = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.SrtShip = New System.Windows.Forms.RadioButton
        Me.SrtDate = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ChkIncludeItems = New System.Windows.Forms.CheckBox
        Me.Frame2.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Command1)
        Me.Frame2.Controls.Add(Me.Exit_Renamed)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(28, 273)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(515, 72)
        Me.Frame2.TabIndex = 6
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
        Me.Exit_Renamed.Location = New System.Drawing.Point(351, 27)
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
        Me.Frame5.Controls.Add(Me.OptShipIn)
        Me.Frame5.Controls.Add(Me.OptShipOut)
        Me.Frame5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(28, 21)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(238, 110)
        Me.Frame5.TabIndex = 7
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Shipping Direction"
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
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.OptSummary)
        Me.GroupBox1.Controls.Add(Me.OptDetail)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(305, 21)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(238, 110)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Report Format"
        '
        'OptSummary
        '
        Me.OptSummary.BackColor = System.Drawing.SystemColors.Control
        Me.OptSummary.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSummary.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSummary.Location = New System.Drawing.Point(61, 27)
        Me.OptSummary.Name = "OptSummary"
        Me.OptSummary.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSummary.Size = New System.Drawing.Size(152, 28)
        Me.OptSummary.TabIndex = 5
        Me.OptSummary.TabStop = True
        Me.OptSummary.Text = "Summary Format"
        Me.OptSummary.UseVisualStyleBackColor = False
        '
        'OptDetail
        '
        Me.OptDetail.BackColor = System.Drawing.SystemColors.Control
        Me.OptDetail.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptDetail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptDetail.Location = New System.Drawing.Point(61, 61)
        Me.OptDetail.Name = "OptDetail"
        Me.OptDetail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptDetail.Size = New System.Drawing.Size(152, 28)
        Me.OptDetail.TabIndex = 4
        Me.OptDetail.TabStop = True
        Me.OptDetail.Text = "Detail Format"
        Me.OptDetail.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.SrtShip)
        Me.GroupBox2.Controls.Add(Me.SrtDate)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(305, 147)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(238, 110)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Sort Options (Summary)"
        '
        'SrtShip
        '
        Me.SrtShip.BackColor = System.Drawing.SystemColors.Control
        Me.SrtShip.Cursor = System.Windows.Forms.Cursors.Default
        Me.SrtShip.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SrtShip.Location = New System.Drawing.Point(61, 27)
        Me.SrtShip.Name = "SrtShip"
        Me.SrtShip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SrtShip.Size = New System.Drawing.Size(160, 28)
        Me.SrtShip.TabIndex = 5
        Me.SrtShip.TabStop = True
        Me.SrtShip.Text = "Sort by Shipping Record"
        Me.SrtShip.UseVisualStyleBackColor = False
        '
        'SrtDate
        '
        Me.SrtDate.BackColor = System.Drawing.SystemColors.Control
        Me.SrtDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.SrtDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SrtDate.Location = New System.Drawing.Point(61, 61)
        Me.SrtDate.Name = "SrtDate"
        Me.SrtDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SrtDate.Size = New System.Drawing.Size(152, 28)
        Me.SrtDate.TabIndex = 4
        Me.SrtDate.TabStop = True
        Me.SrtDate.Text = "Sort by Date Started"
        Me.SrtDate.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Controls.Add(Me.ChkIncludeItems)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(28, 147)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox3.Size = New System.Drawing.Size(238, 110)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Report Options"
        '
        'ChkIncludeItems
        '
        Me.ChkIncludeItems.BackColor = System.Drawing.SystemColors.Control
        Me.ChkIncludeItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkIncludeItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkIncludeItems.Location = New System.Drawing.Point(61, 27)
        Me.ChkIncludeItems.Name = "ChkIncludeItems"
        Me.ChkIncludeItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkIncludeItems.Size = New System.Drawing.Size(155, 28)
        Me.ChkIncludeItems.TabIndex = 49
        Me.ChkIncludeItems.Text = "Include Items on Order"
        Me.ChkIncludeItems.UseVisualStyleBackColor = False
        '
        'FilterShipping
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(575, 367)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.Frame2)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterShipping"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Shipping Report Options"
        Me.Frame2.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

	End Sub
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents OptShipIn As System.Windows.Forms.RadioButton
    Public WithEvents OptShipOut As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents OptSummary As System.Windows.Forms.RadioButton
    Public WithEvents OptDetail As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents SrtShip As System.Windows.Forms.RadioButton
    Public WithEvents SrtDate As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents ChkIncludeItems As System.Windows.Forms.CheckBox
#End Region 
End Class
