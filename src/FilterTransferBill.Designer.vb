<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterTransferBill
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
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.Exit_Renamed = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CmbToLocn = New System.Windows.Forms.ComboBox
        Me.CmbFromLocn = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.CmbMths = New System.Windows.Forms.ComboBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.ChkNewPageGroup = New System.Windows.Forms.CheckBox
        Me.CmbList3 = New System.Windows.Forms.ComboBox
        Me.CmbList2 = New System.Windows.Forms.ComboBox
        Me.CmbList1 = New System.Windows.Forms.ComboBox
        Me.Frame6 = New System.Windows.Forms.GroupBox
        Me.OptSelectNone = New System.Windows.Forms.RadioButton
        Me.Opt1 = New System.Windows.Forms.RadioButton
        Me.Opt2 = New System.Windows.Forms.RadioButton
        Me.Opt3 = New System.Windows.Forms.RadioButton
        Me.LblList1 = New System.Windows.Forms.Label
        Me.LblList2 = New System.Windows.Forms.Label
        Me.LblList3 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.OptCatgy = New System.Windows.Forms.RadioButton
        Me.OptLocn = New System.Windows.Forms.RadioButton
        Me.OptSortGroup = New System.Windows.Forms.RadioButton
        Me.OptSortItem = New System.Windows.Forms.RadioButton
        Me.Frame8 = New System.Windows.Forms.GroupBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.OptNoTransfer = New System.Windows.Forms.RadioButton
        Me.OptTransfer = New System.Windows.Forms.RadioButton
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.OptSuppl = New System.Windows.Forms.RadioButton
        Me.OptNotSuppl = New System.Windows.Forms.RadioButton
        Me.Frame2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Frame8.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Command1)
        Me.Frame2.Controls.Add(Me.Exit_Renamed)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(28, 497)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(804, 72)
        Me.Frame2.TabIndex = 52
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
        Me.Command1.TabIndex = 3
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.Exit_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exit_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Exit_Renamed.Location = New System.Drawing.Point(590, 27)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
        Me.Exit_Renamed.TabIndex = 2
        Me.Exit_Renamed.Text = "&OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.CmbToLocn)
        Me.GroupBox2.Controls.Add(Me.CmbFromLocn)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(549, 135)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(283, 100)
        Me.GroupBox2.TabIndex = 53
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Transfer Direction"
        '
        'CmbToLocn
        '
        Me.CmbToLocn.BackColor = System.Drawing.SystemColors.Window
        Me.CmbToLocn.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbToLocn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbToLocn.Location = New System.Drawing.Point(100, 58)
        Me.CmbToLocn.Name = "CmbToLocn"
        Me.CmbToLocn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbToLocn.Size = New System.Drawing.Size(154, 23)
        Me.CmbToLocn.Sorted = True
        Me.CmbToLocn.TabIndex = 16
        '
        'CmbFromLocn
        '
        Me.CmbFromLocn.BackColor = System.Drawing.SystemColors.Window
        Me.CmbFromLocn.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbFromLocn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbFromLocn.Location = New System.Drawing.Point(100, 24)
        Me.CmbFromLocn.Name = "CmbFromLocn"
        Me.CmbFromLocn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbFromLocn.Size = New System.Drawing.Size(154, 23)
        Me.CmbFromLocn.Sorted = True
        Me.CmbFromLocn.TabIndex = 15
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(31, 61)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(63, 19)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "To"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(31, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(73, 19)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "From"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.CmbMths)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(291, 135)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox3.Size = New System.Drawing.Size(238, 100)
        Me.GroupBox3.TabIndex = 54
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Stock Requirement"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(17, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(116, 19)
        Me.Label3.TabIndex = 53
        Me.Label3.Text = "Stock is required for "
        '
        'CmbMths
        '
        Me.CmbMths.BackColor = System.Drawing.SystemColors.Window
        Me.CmbMths.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbMths.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbMths.Location = New System.Drawing.Point(139, 27)
        Me.CmbMths.Name = "CmbMths"
        Me.CmbMths.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbMths.Size = New System.Drawing.Size(85, 23)
        Me.CmbMths.TabIndex = 52
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.ChkNewPageGroup)
        Me.Frame1.Controls.Add(Me.CmbList3)
        Me.Frame1.Controls.Add(Me.CmbList2)
        Me.Frame1.Controls.Add(Me.CmbList1)
        Me.Frame1.Controls.Add(Me.Frame6)
        Me.Frame1.Controls.Add(Me.LblList1)
        Me.Frame1.Controls.Add(Me.LblList2)
        Me.Frame1.Controls.Add(Me.LblList3)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(28, 248)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(804, 231)
        Me.Frame1.TabIndex = 55
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Item Group Options"
        '
        'ChkNewPageGroup
        '
        Me.ChkNewPageGroup.BackColor = System.Drawing.SystemColors.Control
        Me.ChkNewPageGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkNewPageGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkNewPageGroup.Location = New System.Drawing.Point(333, 168)
        Me.ChkNewPageGroup.Name = "ChkNewPageGroup"
        Me.ChkNewPageGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkNewPageGroup.Size = New System.Drawing.Size(212, 28)
        Me.ChkNewPageGroup.TabIndex = 26
        Me.ChkNewPageGroup.Text = "New page for each Heading"
        Me.ChkNewPageGroup.UseVisualStyleBackColor = False
        '
        'CmbList3
        '
        Me.CmbList3.BackColor = System.Drawing.SystemColors.Window
        Me.CmbList3.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbList3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbList3.Location = New System.Drawing.Point(331, 132)
        Me.CmbList3.Name = "CmbList3"
        Me.CmbList3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbList3.Size = New System.Drawing.Size(184, 23)
        Me.CmbList3.Sorted = True
        Me.CmbList3.TabIndex = 15
        '
        'CmbList2
        '
        Me.CmbList2.BackColor = System.Drawing.SystemColors.Window
        Me.CmbList2.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbList2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbList2.Location = New System.Drawing.Point(331, 96)
        Me.CmbList2.Name = "CmbList2"
        Me.CmbList2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbList2.Size = New System.Drawing.Size(184, 23)
        Me.CmbList2.Sorted = True
        Me.CmbList2.TabIndex = 14
        '
        'CmbList1
        '
        Me.CmbList1.BackColor = System.Drawing.SystemColors.Window
        Me.CmbList1.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbList1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbList1.Location = New System.Drawing.Point(331, 61)
        Me.CmbList1.Name = "CmbList1"
        Me.CmbList1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbList1.Size = New System.Drawing.Size(184, 23)
        Me.CmbList1.Sorted = True
        Me.CmbList1.TabIndex = 13
        '
        'Frame6
        '
        Me.Frame6.BackColor = System.Drawing.SystemColors.Control
        Me.Frame6.Controls.Add(Me.OptSelectNone)
        Me.Frame6.Controls.Add(Me.Opt1)
        Me.Frame6.Controls.Add(Me.Opt2)
        Me.Frame6.Controls.Add(Me.Opt3)
        Me.Frame6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame6.Location = New System.Drawing.Point(251, 26)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame6.Size = New System.Drawing.Size(63, 178)
        Me.Frame6.TabIndex = 5
        Me.Frame6.TabStop = False
        Me.Frame6.Text = "Select"
        '
        'OptSelectNone
        '
        Me.OptSelectNone.BackColor = System.Drawing.SystemColors.Control
        Me.OptSelectNone.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSelectNone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSelectNone.Location = New System.Drawing.Point(21, 142)
        Me.OptSelectNone.Name = "OptSelectNone"
        Me.OptSelectNone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSelectNone.Size = New System.Drawing.Size(19, 28)
        Me.OptSelectNone.TabIndex = 31
        Me.OptSelectNone.TabStop = True
        Me.OptSelectNone.UseVisualStyleBackColor = False
        '
        'Opt1
        '
        Me.Opt1.BackColor = System.Drawing.SystemColors.Control
        Me.Opt1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Opt1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Opt1.Location = New System.Drawing.Point(21, 33)
        Me.Opt1.Name = "Opt1"
        Me.Opt1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Opt1.Size = New System.Drawing.Size(19, 28)
        Me.Opt1.TabIndex = 8
        Me.Opt1.TabStop = True
        Me.Opt1.UseVisualStyleBackColor = False
        '
        'Opt2
        '
        Me.Opt2.BackColor = System.Drawing.SystemColors.Control
        Me.Opt2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Opt2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Opt2.Location = New System.Drawing.Point(21, 70)
        Me.Opt2.Name = "Opt2"
        Me.Opt2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Opt2.Size = New System.Drawing.Size(19, 28)
        Me.Opt2.TabIndex = 7
        Me.Opt2.TabStop = True
        Me.Opt2.UseVisualStyleBackColor = False
        '
        'Opt3
        '
        Me.Opt3.BackColor = System.Drawing.SystemColors.Control
        Me.Opt3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Opt3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Opt3.Location = New System.Drawing.Point(21, 104)
        Me.Opt3.Name = "Opt3"
        Me.Opt3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Opt3.Size = New System.Drawing.Size(19, 28)
        Me.Opt3.TabIndex = 6
        Me.Opt3.TabStop = True
        Me.Opt3.UseVisualStyleBackColor = False
        '
        'LblList1
        '
        Me.LblList1.BackColor = System.Drawing.SystemColors.Control
        Me.LblList1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblList1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblList1.Location = New System.Drawing.Point(18, 61)
        Me.LblList1.Name = "LblList1"
        Me.LblList1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblList1.Size = New System.Drawing.Size(200, 19)
        Me.LblList1.TabIndex = 18
        '
        'LblList2
        '
        Me.LblList2.BackColor = System.Drawing.SystemColors.Control
        Me.LblList2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblList2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblList2.Location = New System.Drawing.Point(18, 100)
        Me.LblList2.Name = "LblList2"
        Me.LblList2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblList2.Size = New System.Drawing.Size(200, 19)
        Me.LblList2.TabIndex = 17
        '
        'LblList3
        '
        Me.LblList3.BackColor = System.Drawing.SystemColors.Control
        Me.LblList3.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblList3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblList3.Location = New System.Drawing.Point(18, 136)
        Me.LblList3.Name = "LblList3"
        Me.LblList3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblList3.Size = New System.Drawing.Size(200, 19)
        Me.LblList3.TabIndex = 16
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox4.Controls.Add(Me.OptCatgy)
        Me.GroupBox4.Controls.Add(Me.OptLocn)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox4.Location = New System.Drawing.Point(552, 22)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox4.Size = New System.Drawing.Size(280, 95)
        Me.GroupBox4.TabIndex = 57
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Transfer Basis"
        '
        'OptCatgy
        '
        Me.OptCatgy.BackColor = System.Drawing.SystemColors.Control
        Me.OptCatgy.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptCatgy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptCatgy.Location = New System.Drawing.Point(66, 23)
        Me.OptCatgy.Name = "OptCatgy"
        Me.OptCatgy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptCatgy.Size = New System.Drawing.Size(152, 28)
        Me.OptCatgy.TabIndex = 31
        Me.OptCatgy.TabStop = True
        Me.OptCatgy.Text = "Use Categories"
        Me.OptCatgy.UseVisualStyleBackColor = False
        '
        'OptLocn
        '
        Me.OptLocn.BackColor = System.Drawing.SystemColors.Control
        Me.OptLocn.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptLocn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptLocn.Location = New System.Drawing.Point(66, 52)
        Me.OptLocn.Name = "OptLocn"
        Me.OptLocn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptLocn.Size = New System.Drawing.Size(152, 28)
        Me.OptLocn.TabIndex = 30
        Me.OptLocn.TabStop = True
        Me.OptLocn.Text = "Use Locations"
        Me.OptLocn.UseVisualStyleBackColor = False
        '
        'OptSortGroup
        '
        Me.OptSortGroup.BackColor = System.Drawing.SystemColors.Control
        Me.OptSortGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSortGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSortGroup.Location = New System.Drawing.Point(66, 52)
        Me.OptSortGroup.Name = "OptSortGroup"
        Me.OptSortGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSortGroup.Size = New System.Drawing.Size(152, 28)
        Me.OptSortGroup.TabIndex = 27
        Me.OptSortGroup.TabStop = True
        Me.OptSortGroup.Text = "Sort by Item Group"
        Me.OptSortGroup.UseVisualStyleBackColor = False
        '
        'OptSortItem
        '
        Me.OptSortItem.BackColor = System.Drawing.SystemColors.Control
        Me.OptSortItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSortItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSortItem.Location = New System.Drawing.Point(66, 23)
        Me.OptSortItem.Name = "OptSortItem"
        Me.OptSortItem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSortItem.Size = New System.Drawing.Size(152, 28)
        Me.OptSortItem.TabIndex = 29
        Me.OptSortItem.TabStop = True
        Me.OptSortItem.Text = "Sort by Item"
        Me.OptSortItem.UseVisualStyleBackColor = False
        '
        'Frame8
        '
        Me.Frame8.BackColor = System.Drawing.SystemColors.Control
        Me.Frame8.Controls.Add(Me.OptSortItem)
        Me.Frame8.Controls.Add(Me.OptSortGroup)
        Me.Frame8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame8.Location = New System.Drawing.Point(291, 22)
        Me.Frame8.Name = "Frame8"
        Me.Frame8.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame8.Size = New System.Drawing.Size(238, 95)
        Me.Frame8.TabIndex = 56
        Me.Frame8.TabStop = False
        Me.Frame8.Text = "Sorting"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.OptNoTransfer)
        Me.GroupBox1.Controls.Add(Me.OptTransfer)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(28, 22)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(238, 95)
        Me.GroupBox1.TabIndex = 58
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Report Basis"
        '
        'OptNoTransfer
        '
        Me.OptNoTransfer.BackColor = System.Drawing.SystemColors.Control
        Me.OptNoTransfer.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptNoTransfer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptNoTransfer.Location = New System.Drawing.Point(66, 52)
        Me.OptNoTransfer.Name = "OptNoTransfer"
        Me.OptNoTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptNoTransfer.Size = New System.Drawing.Size(152, 28)
        Me.OptNoTransfer.TabIndex = 31
        Me.OptNoTransfer.TabStop = True
        Me.OptNoTransfer.Text = "Summary Format"
        Me.OptNoTransfer.UseVisualStyleBackColor = False
        '
        'OptTransfer
        '
        Me.OptTransfer.BackColor = System.Drawing.SystemColors.Control
        Me.OptTransfer.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptTransfer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptTransfer.Location = New System.Drawing.Point(66, 23)
        Me.OptTransfer.Name = "OptTransfer"
        Me.OptTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptTransfer.Size = New System.Drawing.Size(152, 28)
        Me.OptTransfer.TabIndex = 30
        Me.OptTransfer.TabStop = True
        Me.OptTransfer.Text = "Transfer Format"
        Me.OptTransfer.UseVisualStyleBackColor = False
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox5.Controls.Add(Me.OptSuppl)
        Me.GroupBox5.Controls.Add(Me.OptNotSuppl)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox5.Location = New System.Drawing.Point(28, 135)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox5.Size = New System.Drawing.Size(238, 95)
        Me.GroupBox5.TabIndex = 59
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Supplier selection"
        '
        'OptSuppl
        '
        Me.OptSuppl.BackColor = System.Drawing.SystemColors.Control
        Me.OptSuppl.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSuppl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSuppl.Location = New System.Drawing.Point(66, 23)
        Me.OptSuppl.Name = "OptSuppl"
        Me.OptSuppl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSuppl.Size = New System.Drawing.Size(152, 28)
        Me.OptSuppl.TabIndex = 32
        Me.OptSuppl.TabStop = True
        Me.OptSuppl.Text = "Select by Supplier"
        Me.OptSuppl.UseVisualStyleBackColor = False
        '
        'OptNotSuppl
        '
        Me.OptNotSuppl.BackColor = System.Drawing.SystemColors.Control
        Me.OptNotSuppl.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptNotSuppl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptNotSuppl.Location = New System.Drawing.Point(66, 52)
        Me.OptNotSuppl.Name = "OptNotSuppl"
        Me.OptNotSuppl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptNotSuppl.Size = New System.Drawing.Size(152, 28)
        Me.OptNotSuppl.TabIndex = 31
        Me.OptNotSuppl.TabStop = True
        Me.OptNotSuppl.Text = "Selection not required"
        Me.OptNotSuppl.UseVisualStyleBackColor = False
        '
        'FilterTransferBill
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(865, 593)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Frame8)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Frame2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterTransferBill"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create a Transfer Bill"
        Me.Frame2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame6.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.Frame8.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents CmbToLocn As System.Windows.Forms.ComboBox
    Public WithEvents CmbFromLocn As System.Windows.Forms.ComboBox
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents CmbMths As System.Windows.Forms.ComboBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents ChkNewPageGroup As System.Windows.Forms.CheckBox
    Public WithEvents CmbList3 As System.Windows.Forms.ComboBox
    Public WithEvents CmbList2 As System.Windows.Forms.ComboBox
    Public WithEvents CmbList1 As System.Windows.Forms.ComboBox
    Public WithEvents Frame6 As System.Windows.Forms.GroupBox
    Public WithEvents OptSelectNone As System.Windows.Forms.RadioButton
    Public WithEvents Opt1 As System.Windows.Forms.RadioButton
    Public WithEvents Opt2 As System.Windows.Forms.RadioButton
    Public WithEvents Opt3 As System.Windows.Forms.RadioButton
    Public WithEvents LblList1 As System.Windows.Forms.Label
    Public WithEvents LblList2 As System.Windows.Forms.Label
    Public WithEvents LblList3 As System.Windows.Forms.Label
    Public WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents OptCatgy As System.Windows.Forms.RadioButton
    Public WithEvents OptLocn As System.Windows.Forms.RadioButton
    Public WithEvents OptSortGroup As System.Windows.Forms.RadioButton
    Public WithEvents OptSortItem As System.Windows.Forms.RadioButton
    Public WithEvents Frame8 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents OptTransfer As System.Windows.Forms.RadioButton
    Public WithEvents OptNoTransfer As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Public WithEvents OptSuppl As System.Windows.Forms.RadioButton
    Public WithEvents OptNotSuppl As System.Windows.Forms.RadioButton
End Class
