<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterSaleOrderStatus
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
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Exit_Renamed = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.SrtOrder = New System.Windows.Forms.RadioButton()
        Me.SrtItem = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.OptAvailable = New System.Windows.Forms.RadioButton()
        Me.OptOnHand = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CmbLocn = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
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
        Me.Frame2.Location = New System.Drawing.Point(25, 261)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(498, 72)
        Me.Frame2.TabIndex = 7
        Me.Frame2.TabStop = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(47, 27)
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
        Me.Exit_Renamed.Location = New System.Drawing.Point(350, 27)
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
        Me.GroupBox2.Controls.Add(Me.SrtOrder)
        Me.GroupBox2.Controls.Add(Me.SrtItem)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(25, 130)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(232, 113)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Sort Options "
        '
        'SrtOrder
        '
        Me.SrtOrder.BackColor = System.Drawing.SystemColors.Control
        Me.SrtOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.SrtOrder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SrtOrder.Location = New System.Drawing.Point(62, 27)
        Me.SrtOrder.Name = "SrtOrder"
        Me.SrtOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SrtOrder.Size = New System.Drawing.Size(149, 28)
        Me.SrtOrder.TabIndex = 5
        Me.SrtOrder.TabStop = True
        Me.SrtOrder.Text = "Sort by Sales Order"
        Me.SrtOrder.UseVisualStyleBackColor = False
        '
        'SrtItem
        '
        Me.SrtItem.BackColor = System.Drawing.SystemColors.Control
        Me.SrtItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.SrtItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SrtItem.Location = New System.Drawing.Point(62, 61)
        Me.SrtItem.Name = "SrtItem"
        Me.SrtItem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SrtItem.Size = New System.Drawing.Size(152, 28)
        Me.SrtItem.TabIndex = 4
        Me.SrtItem.TabStop = True
        Me.SrtItem.Text = "Sort by Item"
        Me.SrtItem.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.OptAvailable)
        Me.GroupBox1.Controls.Add(Me.OptOnHand)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(291, 130)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(232, 113)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Report Options "
        '
        'OptAvailable
        '
        Me.OptAvailable.BackColor = System.Drawing.SystemColors.Control
        Me.OptAvailable.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAvailable.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptAvailable.Location = New System.Drawing.Point(62, 27)
        Me.OptAvailable.Name = "OptAvailable"
        Me.OptAvailable.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAvailable.Size = New System.Drawing.Size(149, 28)
        Me.OptAvailable.TabIndex = 5
        Me.OptAvailable.TabStop = True
        Me.OptAvailable.Text = "Use Stock Available"
        Me.OptAvailable.UseVisualStyleBackColor = False
        '
        'OptOnHand
        '
        Me.OptOnHand.BackColor = System.Drawing.SystemColors.Control
        Me.OptOnHand.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptOnHand.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptOnHand.Location = New System.Drawing.Point(62, 61)
        Me.OptOnHand.Name = "OptOnHand"
        Me.OptOnHand.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptOnHand.Size = New System.Drawing.Size(152, 28)
        Me.OptOnHand.TabIndex = 4
        Me.OptOnHand.TabStop = True
        Me.OptOnHand.Text = "Use Stock On Hand"
        Me.OptOnHand.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Controls.Add(Me.CmbLocn)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(25, 25)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox3.Size = New System.Drawing.Size(498, 86)
        Me.GroupBox3.TabIndex = 13
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select a Location"
        '
        'CmbLocn
        '
        Me.CmbLocn.BackColor = System.Drawing.SystemColors.Window
        Me.CmbLocn.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbLocn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbLocn.Location = New System.Drawing.Point(183, 32)
        Me.CmbLocn.Name = "CmbLocn"
        Me.CmbLocn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbLocn.Size = New System.Drawing.Size(187, 23)
        Me.CmbLocn.Sorted = True
        Me.CmbLocn.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(118, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(59, 19)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Location"
        '
        'FilterSaleOrderStatus
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(549, 358)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Frame2)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterSaleOrderStatus"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Order Status Options"
        Me.Frame2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents SrtOrder As System.Windows.Forms.RadioButton
    Public WithEvents SrtItem As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents OptAvailable As System.Windows.Forms.RadioButton
    Public WithEvents OptOnHand As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents CmbLocn As System.Windows.Forms.ComboBox
    Public WithEvents Label2 As System.Windows.Forms.Label
End Class
