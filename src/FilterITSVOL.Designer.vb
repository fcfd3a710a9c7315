<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterITSVOL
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ChkShip = New System.Windows.Forms.CheckBox
        Me.ChkSalesPerson = New System.Windows.Forms.CheckBox
        Me.OptMargins = New System.Windows.Forms.RadioButton
        Me.OptAverages = New System.Windows.Forms.RadioButton
        Me.ChkTaxCode = New System.Windows.Forms.CheckBox
        Me.ChkOneLine = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.OptSortGroup = New System.Windows.Forms.RadioButton
        Me.OptSortItem = New System.Windows.Forms.RadioButton
        Me.OptSortCustomer = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.SrtState = New System.Windows.Forms.RadioButton
        Me.SrtVolume = New System.Windows.Forms.RadioButton
        Me.SrtSales = New System.Windows.Forms.RadioButton
        Me.SrtName = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.CmbLocn = New System.Windows.Forms.ComboBox
        Me.CmbCatgy = New System.Windows.Forms.ComboBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.TxtUOM = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.CmbField = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.OptInclude = New System.Windows.Forms.RadioButton
        Me.OptExclude = New System.Windows.Forms.RadioButton
        Me.Button2 = New System.Windows.Forms.Button
        Me.OptDetail = New System.Windows.Forms.RadioButton
        Me.OptSummary = New System.Windows.Forms.RadioButton
        Me.SrtItemCode = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.CmdFilter = New System.Windows.Forms.Button
        Me.Frame2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Command1)
        Me.Frame2.Controls.Add(Me.Exit_Renamed)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(29, 486)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(718, 72)
        Me.Frame2.TabIndex = 2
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
        Me.Command1.TabIndex = 3
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.Exit_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exit_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Exit_Renamed.Location = New System.Drawing.Point(551, 27)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
        Me.Exit_Renamed.TabIndex = 2
        Me.Exit_Renamed.Text = "&OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.ChkShip)
        Me.GroupBox1.Controls.Add(Me.ChkSalesPerson)
        Me.GroupBox1.Controls.Add(Me.OptMargins)
        Me.GroupBox1.Controls.Add(Me.OptAverages)
        Me.GroupBox1.Controls.Add(Me.ChkTaxCode)
        Me.GroupBox1.Controls.Add(Me.ChkOneLine)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(29, 224)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(718, 116)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Report Options"
        '
        'ChkShip
        '
        Me.ChkShip.BackColor = System.Drawing.SystemColors.Control
        Me.ChkShip.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkShip.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkShip.Location = New System.Drawing.Point(515, 64)
        Me.ChkShip.Name = "ChkShip"
        Me.ChkShip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkShip.Size = New System.Drawing.Size(175, 28)
        Me.ChkShip.TabIndex = 59
        Me.ChkShip.Text = "Include Ship Via"
        Me.ChkShip.UseVisualStyleBackColor = False
        '
        'ChkSalesPerson
        '
        Me.ChkSalesPerson.BackColor = System.Drawing.SystemColors.Control
        Me.ChkSalesPerson.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkSalesPerson.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkSalesPerson.Location = New System.Drawing.Point(515, 31)
        Me.ChkSalesPerson.Name = "ChkSalesPerson"
        Me.ChkSalesPerson.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkSalesPerson.Size = New System.Drawing.Size(163, 28)
        Me.ChkSalesPerson.TabIndex = 58
        Me.ChkSalesPerson.Text = "Include Salesperson"
        Me.ChkSalesPerson.UseVisualStyleBackColor = False
        '
        'OptMargins
        '
        Me.OptMargins.BackColor = System.Drawing.SystemColors.Control
        Me.OptMargins.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptMargins.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptMargins.Location = New System.Drawing.Point(61, 64)
        Me.OptMargins.Name = "OptMargins"
        Me.OptMargins.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptMargins.Size = New System.Drawing.Size(136, 28)
        Me.OptMargins.TabIndex = 54
        Me.OptMargins.TabStop = True
        Me.OptMargins.Text = "Include Margins"
        Me.OptMargins.UseVisualStyleBackColor = False
        '
        'OptAverages
        '
        Me.OptAverages.BackColor = System.Drawing.SystemColors.Control
        Me.OptAverages.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAverages.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptAverages.Location = New System.Drawing.Point(61, 30)
        Me.OptAverages.Name = "OptAverages"
        Me.OptAverages.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAverages.Size = New System.Drawing.Size(136, 28)
        Me.OptAverages.TabIndex = 53
        Me.OptAverages.TabStop = True
        Me.OptAverages.Text = "Include Averages"
        Me.OptAverages.UseVisualStyleBackColor = False
        '
        'ChkTaxCode
        '
        Me.ChkTaxCode.BackColor = System.Drawing.SystemColors.Control
        Me.ChkTaxCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkTaxCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkTaxCode.Location = New System.Drawing.Point(263, 64)
        Me.ChkTaxCode.Name = "ChkTaxCode"
        Me.ChkTaxCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkTaxCode.Size = New System.Drawing.Size(202, 28)
        Me.ChkTaxCode.TabIndex = 52
        Me.ChkTaxCode.Text = "Use Tax Number as Customer"
        Me.ChkTaxCode.UseVisualStyleBackColor = False
        '
        'ChkOneLine
        '
        Me.ChkOneLine.BackColor = System.Drawing.SystemColors.Control
        Me.ChkOneLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkOneLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkOneLine.Location = New System.Drawing.Point(263, 30)
        Me.ChkOneLine.Name = "ChkOneLine"
        Me.ChkOneLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkOneLine.Size = New System.Drawing.Size(163, 28)
        Me.ChkOneLine.TabIndex = 49
        Me.ChkOneLine.Text = "One line per Customer"
        Me.ChkOneLine.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.CmdFilter)
        Me.GroupBox2.Controls.Add(Me.OptSortGroup)
        Me.GroupBox2.Controls.Add(Me.OptSortItem)
        Me.GroupBox2.Controls.Add(Me.OptSortCustomer)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(29, 20)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(269, 188)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Main Sort Options"
        '
        'OptSortGroup
        '
        Me.OptSortGroup.BackColor = System.Drawing.SystemColors.Control
        Me.OptSortGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSortGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSortGroup.Location = New System.Drawing.Point(61, 83)
        Me.OptSortGroup.Name = "OptSortGroup"
        Me.OptSortGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSortGroup.Size = New System.Drawing.Size(152, 28)
        Me.OptSortGroup.TabIndex = 32
        Me.OptSortGroup.TabStop = True
        Me.OptSortGroup.Text = "Sort by Group"
        Me.OptSortGroup.UseVisualStyleBackColor = False
        '
        'OptSortItem
        '
        Me.OptSortItem.BackColor = System.Drawing.SystemColors.Control
        Me.OptSortItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSortItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSortItem.Location = New System.Drawing.Point(61, 23)
        Me.OptSortItem.Name = "OptSortItem"
        Me.OptSortItem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSortItem.Size = New System.Drawing.Size(136, 28)
        Me.OptSortItem.TabIndex = 31
        Me.OptSortItem.TabStop = True
        Me.OptSortItem.Text = "Sort by Item"
        Me.OptSortItem.UseVisualStyleBackColor = False
        '
        'OptSortCustomer
        '
        Me.OptSortCustomer.BackColor = System.Drawing.SystemColors.Control
        Me.OptSortCustomer.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSortCustomer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSortCustomer.Location = New System.Drawing.Point(61, 52)
        Me.OptSortCustomer.Name = "OptSortCustomer"
        Me.OptSortCustomer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSortCustomer.Size = New System.Drawing.Size(152, 28)
        Me.OptSortCustomer.TabIndex = 30
        Me.OptSortCustomer.TabStop = True
        Me.OptSortCustomer.Text = "Sort by Customer"
        Me.OptSortCustomer.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Controls.Add(Me.SrtItemCode)
        Me.GroupBox3.Controls.Add(Me.SrtState)
        Me.GroupBox3.Controls.Add(Me.SrtVolume)
        Me.GroupBox3.Controls.Add(Me.SrtSales)
        Me.GroupBox3.Controls.Add(Me.SrtName)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(324, 20)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox3.Size = New System.Drawing.Size(199, 188)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Secondary Sort Options"
        '
        'SrtState
        '
        Me.SrtState.BackColor = System.Drawing.SystemColors.Control
        Me.SrtState.Cursor = System.Windows.Forms.Cursors.Default
        Me.SrtState.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SrtState.Location = New System.Drawing.Point(43, 113)
        Me.SrtState.Name = "SrtState"
        Me.SrtState.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SrtState.Size = New System.Drawing.Size(116, 28)
        Me.SrtState.TabIndex = 35
        Me.SrtState.TabStop = True
        Me.SrtState.Text = "Sort by State"
        Me.SrtState.UseVisualStyleBackColor = False
        '
        'SrtVolume
        '
        Me.SrtVolume.BackColor = System.Drawing.SystemColors.Control
        Me.SrtVolume.Cursor = System.Windows.Forms.Cursors.Default
        Me.SrtVolume.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SrtVolume.Location = New System.Drawing.Point(43, 147)
        Me.SrtVolume.Name = "SrtVolume"
        Me.SrtVolume.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SrtVolume.Size = New System.Drawing.Size(116, 28)
        Me.SrtVolume.TabIndex = 34
        Me.SrtVolume.TabStop = True
        Me.SrtVolume.Text = "Sort by Volume"
        Me.SrtVolume.UseVisualStyleBackColor = False
        '
        'SrtSales
        '
        Me.SrtSales.BackColor = System.Drawing.SystemColors.Control
        Me.SrtSales.Cursor = System.Windows.Forms.Cursors.Default
        Me.SrtSales.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SrtSales.Location = New System.Drawing.Point(43, 83)
        Me.SrtSales.Name = "SrtSales"
        Me.SrtSales.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SrtSales.Size = New System.Drawing.Size(136, 28)
        Me.SrtSales.TabIndex = 33
        Me.SrtSales.TabStop = True
        Me.SrtSales.Text = "Sort by Sales"
        Me.SrtSales.UseVisualStyleBackColor = False
        '
        'SrtName
        '
        Me.SrtName.BackColor = System.Drawing.SystemColors.Control
        Me.SrtName.Cursor = System.Windows.Forms.Cursors.Default
        Me.SrtName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SrtName.Location = New System.Drawing.Point(43, 52)
        Me.SrtName.Name = "SrtName"
        Me.SrtName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SrtName.Size = New System.Drawing.Size(136, 28)
        Me.SrtName.TabIndex = 32
        Me.SrtName.TabStop = True
        Me.SrtName.Text = "Sort by Item Name"
        Me.SrtName.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.CmbLocn)
        Me.GroupBox4.Controls.Add(Me.CmbCatgy)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox4.Location = New System.Drawing.Point(29, 359)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox4.Size = New System.Drawing.Size(354, 112)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Filter Options"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(51, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(137, 20)
        Me.Label5.TabIndex = 53
        Me.Label5.Text = "Select a Location"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(51, 29)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(137, 20)
        Me.Label4.TabIndex = 52
        Me.Label4.Text = "Select a Category"
        '
        'CmbLocn
        '
        Me.CmbLocn.BackColor = System.Drawing.SystemColors.Window
        Me.CmbLocn.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbLocn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbLocn.Location = New System.Drawing.Point(205, 64)
        Me.CmbLocn.Name = "CmbLocn"
        Me.CmbLocn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbLocn.Size = New System.Drawing.Size(116, 23)
        Me.CmbLocn.Sorted = True
        Me.CmbLocn.TabIndex = 51
        '
        'CmbCatgy
        '
        Me.CmbCatgy.BackColor = System.Drawing.SystemColors.Window
        Me.CmbCatgy.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbCatgy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbCatgy.Location = New System.Drawing.Point(205, 26)
        Me.CmbCatgy.Name = "CmbCatgy"
        Me.CmbCatgy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbCatgy.Size = New System.Drawing.Size(116, 23)
        Me.CmbCatgy.Sorted = True
        Me.CmbCatgy.TabIndex = 50
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox5.Controls.Add(Me.TxtUOM)
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.CmbField)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox5.Location = New System.Drawing.Point(410, 336)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox5.Size = New System.Drawing.Size(337, 112)
        Me.GroupBox5.TabIndex = 7
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Other Options"
        '
        'TxtUOM
        '
        Me.TxtUOM.AcceptsReturn = True
        Me.TxtUOM.BackColor = System.Drawing.SystemColors.Window
        Me.TxtUOM.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtUOM.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtUOM.Location = New System.Drawing.Point(191, 63)
        Me.TxtUOM.MaxLength = 0
        Me.TxtUOM.Name = "TxtUOM"
        Me.TxtUOM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtUOM.Size = New System.Drawing.Size(116, 21)
        Me.TxtUOM.TabIndex = 46
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(37, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(137, 20)
        Me.Label2.TabIndex = 45
        Me.Label2.Text = "Volume Definition"
        '
        'CmbField
        '
        Me.CmbField.BackColor = System.Drawing.SystemColors.Window
        Me.CmbField.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbField.Location = New System.Drawing.Point(191, 28)
        Me.CmbField.Name = "CmbField"
        Me.CmbField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbField.Size = New System.Drawing.Size(116, 23)
        Me.CmbField.TabIndex = 43
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(35, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(148, 20)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "MYOB Field for Volume"
        '
        'GroupBox7
        '
        Me.GroupBox7.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox7.Controls.Add(Me.GroupBox6)
        Me.GroupBox7.Controls.Add(Me.OptDetail)
        Me.GroupBox7.Controls.Add(Me.OptSummary)
        Me.GroupBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox7.Location = New System.Drawing.Point(548, 20)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox7.Size = New System.Drawing.Size(199, 188)
        Me.GroupBox7.TabIndex = 51
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Format Options"
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox6.Controls.Add(Me.OptInclude)
        Me.GroupBox6.Controls.Add(Me.OptExclude)
        Me.GroupBox6.Controls.Add(Me.Button2)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox6.Location = New System.Drawing.Point(20, 97)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox6.Size = New System.Drawing.Size(166, 78)
        Me.GroupBox6.TabIndex = 58
        Me.GroupBox6.TabStop = False
        '
        'OptInclude
        '
        Me.OptInclude.BackColor = System.Drawing.SystemColors.Control
        Me.OptInclude.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptInclude.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptInclude.Location = New System.Drawing.Point(22, 45)
        Me.OptInclude.Name = "OptInclude"
        Me.OptInclude.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptInclude.Size = New System.Drawing.Size(133, 28)
        Me.OptInclude.TabIndex = 58
        Me.OptInclude.TabStop = True
        Me.OptInclude.Text = "Sales Include GST"
        Me.OptInclude.UseVisualStyleBackColor = False
        '
        'OptExclude
        '
        Me.OptExclude.BackColor = System.Drawing.SystemColors.Control
        Me.OptExclude.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptExclude.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptExclude.Location = New System.Drawing.Point(22, 16)
        Me.OptExclude.Name = "OptExclude"
        Me.OptExclude.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptExclude.Size = New System.Drawing.Size(136, 28)
        Me.OptExclude.TabIndex = 57
        Me.OptExclude.TabStop = True
        Me.OptExclude.Text = "Sales Exclude GST"
        Me.OptExclude.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Location = New System.Drawing.Point(551, 27)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(89, 28)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "&OK"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'OptDetail
        '
        Me.OptDetail.BackColor = System.Drawing.SystemColors.Control
        Me.OptDetail.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptDetail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptDetail.Location = New System.Drawing.Point(42, 52)
        Me.OptDetail.Name = "OptDetail"
        Me.OptDetail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptDetail.Size = New System.Drawing.Size(136, 28)
        Me.OptDetail.TabIndex = 33
        Me.OptDetail.TabStop = True
        Me.OptDetail.Text = "Detail Format"
        Me.OptDetail.UseVisualStyleBackColor = False
        '
        'OptSummary
        '
        Me.OptSummary.BackColor = System.Drawing.SystemColors.Control
        Me.OptSummary.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSummary.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSummary.Location = New System.Drawing.Point(41, 23)
        Me.OptSummary.Name = "OptSummary"
        Me.OptSummary.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSummary.Size = New System.Drawing.Size(136, 28)
        Me.OptSummary.TabIndex = 32
        Me.OptSummary.TabStop = True
        Me.OptSummary.Text = "Summary Format"
        Me.OptSummary.UseVisualStyleBackColor = False
        '
        'SrtItemCode
        '
        Me.SrtItemCode.BackColor = System.Drawing.SystemColors.Control
        Me.SrtItemCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.SrtItemCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SrtItemCode.Location = New System.Drawing.Point(43, 23)
        Me.SrtItemCode.Name = "SrtItemCode"
        Me.SrtItemCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SrtItemCode.Size = New System.Drawing.Size(153, 28)
        Me.SrtItemCode.TabIndex = 36
        Me.SrtItemCode.TabStop = True
        Me.SrtItemCode.Text = "Sort by Item Number"
        Me.SrtItemCode.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(49, 147)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(72, 20)
        Me.Label3.TabIndex = 52
        Me.Label3.Text = "Select the Group"
        '
        'CmdFilter
        '
        Me.CmdFilter.BackColor = System.Drawing.SystemColors.Control
        Me.CmdFilter.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdFilter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdFilter.Location = New System.Drawing.Point(127, 139)
        Me.CmdFilter.Name = "CmdFilter"
        Me.CmdFilter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdFilter.Size = New System.Drawing.Size(127, 30)
        Me.CmdFilter.TabIndex = 51
        Me.CmdFilter.Text = "Item Group"
        Me.CmdFilter.UseVisualStyleBackColor = False
        '
        'FilterITSVOL
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(779, 583)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Frame2)
        Me.KeyPreview = True
        Me.Name = "FilterITSVOL"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report Options"
        Me.Frame2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents OptSortItem As System.Windows.Forms.RadioButton
    Public WithEvents OptSortCustomer As System.Windows.Forms.RadioButton
    Public WithEvents SrtVolume As System.Windows.Forms.RadioButton
    Public WithEvents SrtSales As System.Windows.Forms.RadioButton
    Public WithEvents SrtName As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Public WithEvents ChkOneLine As System.Windows.Forms.CheckBox
    Public WithEvents ChkTaxCode As System.Windows.Forms.CheckBox
    Public WithEvents SrtState As System.Windows.Forms.RadioButton
    Public WithEvents OptSortGroup As System.Windows.Forms.RadioButton
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents CmbField As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents TxtUOM As System.Windows.Forms.TextBox
    Public WithEvents OptMargins As System.Windows.Forms.RadioButton
    Public WithEvents OptAverages As System.Windows.Forms.RadioButton
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents CmbLocn As System.Windows.Forms.ComboBox
    Public WithEvents CmbCatgy As System.Windows.Forms.ComboBox
    Public WithEvents ChkShip As System.Windows.Forms.CheckBox
    Public WithEvents ChkSalesPerson As System.Windows.Forms.CheckBox
    Public WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Public WithEvents OptInclude As System.Windows.Forms.RadioButton
    Public WithEvents OptExclude As System.Windows.Forms.RadioButton
    Public WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents OptDetail As System.Windows.Forms.RadioButton
    Public WithEvents OptSummary As System.Windows.Forms.RadioButton
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents CmdFilter As System.Windows.Forms.Button
    Public WithEvents SrtItemCode As System.Windows.Forms.RadioButton
End Class
