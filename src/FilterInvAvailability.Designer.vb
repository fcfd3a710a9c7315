<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterInvAvailability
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
        Me.GrpSort = New System.Windows.Forms.GroupBox()
        Me.OptSortItem = New System.Windows.Forms.RadioButton()
        Me.OptSortSupplier = New System.Windows.Forms.RadioButton()
        Me.OptSortGroup = New System.Windows.Forms.RadioButton()
        Me.OptSortTurnover = New System.Windows.Forms.RadioButton()
        Me.OptSortAvailable = New System.Windows.Forms.RadioButton()
        Me.ChkRank = New System.Windows.Forms.CheckBox()
        Me.GrpShow = New System.Windows.Forms.GroupBox()
        Me.OptShowAll = New System.Windows.Forms.RadioButton()
        Me.OptShowBelow = New System.Windows.Forms.RadioButton()
        Me.OptShowNegative = New System.Windows.Forms.RadioButton()
        Me.GrpOptions = New System.Windows.Forms.GroupBox()
        Me.ChkSales = New System.Windows.Forms.CheckBox()
        Me.ChkBuilt = New System.Windows.Forms.CheckBox()
        Me.ChkZeroStock = New System.Windows.Forms.CheckBox()
        Me.ChkNoSales = New System.Windows.Forms.CheckBox()
        Me.ChkAvCost = New System.Windows.Forms.CheckBox()
        Me.ChkDouble = New System.Windows.Forms.CheckBox()
        Me.ChkRepeat = New System.Windows.Forms.CheckBox()
        Me.GrpSelect = New System.Windows.Forms.GroupBox()
        Me.LblCatgy = New System.Windows.Forms.Label()
        Me.CmbCatgy = New System.Windows.Forms.ComboBox()
        Me.LblList = New System.Windows.Forms.Label()
        Me.CmbList = New System.Windows.Forms.ComboBox()
        Me.LblEntry = New System.Windows.Forms.Label()
        Me.CmbEntry = New System.Windows.Forms.ComboBox()
        Me.ChkShowList = New System.Windows.Forms.CheckBox()
        Me.LblMonths = New System.Windows.Forms.Label()
        Me.NudMonths = New System.Windows.Forms.NumericUpDown()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.GrpSort.SuspendLayout()
        Me.GrpShow.SuspendLayout()
        Me.GrpOptions.SuspendLayout()
        Me.GrpSelect.SuspendLayout()
        CType(Me.NudMonths, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GrpSort
        '
        Me.GrpSort.Controls.Add(Me.OptSortItem)
        Me.GrpSort.Controls.Add(Me.OptSortSupplier)
        Me.GrpSort.Controls.Add(Me.OptSortGroup)
        Me.GrpSort.Controls.Add(Me.OptSortTurnover)
        Me.GrpSort.Controls.Add(Me.OptSortAvailable)
        Me.GrpSort.Controls.Add(Me.ChkRank)
        Me.GrpSort.Location = New System.Drawing.Point(12, 12)
        Me.GrpSort.Name = "GrpSort"
        Me.GrpSort.Size = New System.Drawing.Size(220, 175)
        Me.GrpSort.TabIndex = 0
        Me.GrpSort.Text = "Sort by"
        Me.GrpSort.TabStop = False
        '
        'OptSortItem
        '
        Me.OptSortItem.Location = New System.Drawing.Point(12, 20)
        Me.OptSortItem.Name = "OptSortItem"
        Me.OptSortItem.Size = New System.Drawing.Size(195, 22)
        Me.OptSortItem.TabIndex = 1
        Me.OptSortItem.Text = "Item"
        Me.OptSortItem.UseVisualStyleBackColor = True
        '
        'OptSortSupplier
        '
        Me.OptSortSupplier.Location = New System.Drawing.Point(12, 44)
        Me.OptSortSupplier.Name = "OptSortSupplier"
        Me.OptSortSupplier.Size = New System.Drawing.Size(195, 22)
        Me.OptSortSupplier.TabIndex = 2
        Me.OptSortSupplier.Text = "Supplier"
        Me.OptSortSupplier.UseVisualStyleBackColor = True
        '
        'OptSortGroup
        '
        Me.OptSortGroup.Location = New System.Drawing.Point(12, 68)
        Me.OptSortGroup.Name = "OptSortGroup"
        Me.OptSortGroup.Size = New System.Drawing.Size(195, 22)
        Me.OptSortGroup.TabIndex = 3
        Me.OptSortGroup.Text = "Item Group"
        Me.OptSortGroup.UseVisualStyleBackColor = True
        '
        'OptSortTurnover
        '
        Me.OptSortTurnover.Location = New System.Drawing.Point(12, 92)
        Me.OptSortTurnover.Name = "OptSortTurnover"
        Me.OptSortTurnover.Size = New System.Drawing.Size(195, 22)
        Me.OptSortTurnover.TabIndex = 4
        Me.OptSortTurnover.Text = "Units Sold"
        Me.OptSortTurnover.UseVisualStyleBackColor = True
        '
        'OptSortAvailable
        '
        Me.OptSortAvailable.Location = New System.Drawing.Point(12, 116)
        Me.OptSortAvailable.Name = "OptSortAvailable"
        Me.OptSortAvailable.Size = New System.Drawing.Size(195, 22)
        Me.OptSortAvailable.TabIndex = 5
        Me.OptSortAvailable.Text = "Availability"
        Me.OptSortAvailable.UseVisualStyleBackColor = True
        '
        'ChkRank
        '
        Me.ChkRank.Location = New System.Drawing.Point(12, 142)
        Me.ChkRank.Name = "ChkRank"
        Me.ChkRank.Size = New System.Drawing.Size(200, 22)
        Me.ChkRank.TabIndex = 6
        Me.ChkRank.Text = "Rank by Units Sold"
        Me.ChkRank.UseVisualStyleBackColor = True
        '
        'GrpShow
        '
        Me.GrpShow.Controls.Add(Me.OptShowAll)
        Me.GrpShow.Controls.Add(Me.OptShowBelow)
        Me.GrpShow.Controls.Add(Me.OptShowNegative)
        Me.GrpShow.Location = New System.Drawing.Point(12, 195)
        Me.GrpShow.Name = "GrpShow"
        Me.GrpShow.Size = New System.Drawing.Size(220, 100)
        Me.GrpShow.TabIndex = 7
        Me.GrpShow.Text = "Show"
        Me.GrpShow.TabStop = False
        '
        'OptShowAll
        '
        Me.OptShowAll.Location = New System.Drawing.Point(12, 20)
        Me.OptShowAll.Name = "OptShowAll"
        Me.OptShowAll.Size = New System.Drawing.Size(195, 22)
        Me.OptShowAll.TabIndex = 8
        Me.OptShowAll.Text = "All Items"
        Me.OptShowAll.UseVisualStyleBackColor = True
        '
        'OptShowBelow
        '
        Me.OptShowBelow.Location = New System.Drawing.Point(12, 44)
        Me.OptShowBelow.Name = "OptShowBelow"
        Me.OptShowBelow.Size = New System.Drawing.Size(195, 22)
        Me.OptShowBelow.TabIndex = 9
        Me.OptShowBelow.Text = "Items below ReOrder level"
        Me.OptShowBelow.UseVisualStyleBackColor = True
        '
        'OptShowNegative
        '
        Me.OptShowNegative.Location = New System.Drawing.Point(12, 68)
        Me.OptShowNegative.Name = "OptShowNegative"
        Me.OptShowNegative.Size = New System.Drawing.Size(195, 22)
        Me.OptShowNegative.TabIndex = 10
        Me.OptShowNegative.Text = "Negative Stock only"
        Me.OptShowNegative.UseVisualStyleBackColor = True
        '
        'GrpOptions
        '
        Me.GrpOptions.Controls.Add(Me.ChkSales)
        Me.GrpOptions.Controls.Add(Me.ChkBuilt)
        Me.GrpOptions.Controls.Add(Me.ChkZeroStock)
        Me.GrpOptions.Controls.Add(Me.ChkNoSales)
        Me.GrpOptions.Controls.Add(Me.ChkAvCost)
        Me.GrpOptions.Controls.Add(Me.ChkDouble)
        Me.GrpOptions.Controls.Add(Me.ChkRepeat)
        Me.GrpOptions.Location = New System.Drawing.Point(244, 12)
        Me.GrpOptions.Name = "GrpOptions"
        Me.GrpOptions.Size = New System.Drawing.Size(220, 200)
        Me.GrpOptions.TabIndex = 11
        Me.GrpOptions.Text = "Options"
        Me.GrpOptions.TabStop = False
        '
        'ChkSales
        '
        Me.ChkSales.Location = New System.Drawing.Point(12, 20)
        Me.ChkSales.Name = "ChkSales"
        Me.ChkSales.Size = New System.Drawing.Size(200, 22)
        Me.ChkSales.TabIndex = 12
        Me.ChkSales.Text = "Include Sales"
        Me.ChkSales.UseVisualStyleBackColor = True
        '
        'ChkBuilt
        '
        Me.ChkBuilt.Location = New System.Drawing.Point(12, 44)
        Me.ChkBuilt.Name = "ChkBuilt"
        Me.ChkBuilt.Size = New System.Drawing.Size(200, 22)
        Me.ChkBuilt.TabIndex = 13
        Me.ChkBuilt.Text = "Include Built Items"
        Me.ChkBuilt.UseVisualStyleBackColor = True
        '
        'ChkZeroStock
        '
        Me.ChkZeroStock.Location = New System.Drawing.Point(12, 68)
        Me.ChkZeroStock.Name = "ChkZeroStock"
        Me.ChkZeroStock.Size = New System.Drawing.Size(200, 22)
        Me.ChkZeroStock.TabIndex = 14
        Me.ChkZeroStock.Text = "Include Items with no Stock"
        Me.ChkZeroStock.UseVisualStyleBackColor = True
        '
        'ChkNoSales
        '
        Me.ChkNoSales.Location = New System.Drawing.Point(12, 92)
        Me.ChkNoSales.Name = "ChkNoSales"
        Me.ChkNoSales.Size = New System.Drawing.Size(200, 22)
        Me.ChkNoSales.TabIndex = 15
        Me.ChkNoSales.Text = "Include Items with no Sales"
        Me.ChkNoSales.UseVisualStyleBackColor = True
        '
        'ChkAvCost
        '
        Me.ChkAvCost.Location = New System.Drawing.Point(12, 116)
        Me.ChkAvCost.Name = "ChkAvCost"
        Me.ChkAvCost.Size = New System.Drawing.Size(200, 22)
        Me.ChkAvCost.TabIndex = 16
        Me.ChkAvCost.Text = "Show Average Cost"
        Me.ChkAvCost.UseVisualStyleBackColor = True
        '
        'ChkDouble
        '
        Me.ChkDouble.Location = New System.Drawing.Point(12, 140)
        Me.ChkDouble.Name = "ChkDouble"
        Me.ChkDouble.Size = New System.Drawing.Size(200, 22)
        Me.ChkDouble.TabIndex = 17
        Me.ChkDouble.Text = "Double Spacing"
        Me.ChkDouble.UseVisualStyleBackColor = True
        '
        'ChkRepeat
        '
        Me.ChkRepeat.Location = New System.Drawing.Point(12, 164)
        Me.ChkRepeat.Name = "ChkRepeat"
        Me.ChkRepeat.Size = New System.Drawing.Size(200, 22)
        Me.ChkRepeat.TabIndex = 18
        Me.ChkRepeat.Text = "Repeat Headings"
        Me.ChkRepeat.UseVisualStyleBackColor = True
        '
        'GrpSelect
        '
        Me.GrpSelect.Controls.Add(Me.LblCatgy)
        Me.GrpSelect.Controls.Add(Me.CmbCatgy)
        Me.GrpSelect.Controls.Add(Me.LblList)
        Me.GrpSelect.Controls.Add(Me.CmbList)
        Me.GrpSelect.Controls.Add(Me.LblEntry)
        Me.GrpSelect.Controls.Add(Me.CmbEntry)
        Me.GrpSelect.Controls.Add(Me.ChkShowList)
        Me.GrpSelect.Location = New System.Drawing.Point(476, 12)
        Me.GrpSelect.Name = "GrpSelect"
        Me.GrpSelect.Size = New System.Drawing.Size(210, 205)
        Me.GrpSelect.TabIndex = 19
        Me.GrpSelect.Text = "Selection"
        Me.GrpSelect.TabStop = False
        '
        'LblCatgy
        '
        Me.LblCatgy.Location = New System.Drawing.Point(12, 20)
        Me.LblCatgy.Name = "LblCatgy"
        Me.LblCatgy.Size = New System.Drawing.Size(185, 18)
        Me.LblCatgy.TabIndex = 20
        Me.LblCatgy.Text = "Category"
        '
        'CmbCatgy
        '
        Me.CmbCatgy.Location = New System.Drawing.Point(12, 40)
        Me.CmbCatgy.Name = "CmbCatgy"
        Me.CmbCatgy.Size = New System.Drawing.Size(185, 21)
        Me.CmbCatgy.TabIndex = 21
        Me.CmbCatgy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbCatgy.FormattingEnabled = True
        '
        'LblList
        '
        Me.LblList.Location = New System.Drawing.Point(12, 70)
        Me.LblList.Name = "LblList"
        Me.LblList.Size = New System.Drawing.Size(185, 18)
        Me.LblList.TabIndex = 22
        Me.LblList.Text = "Item Group (Custom List)"
        '
        'CmbList
        '
        Me.CmbList.Location = New System.Drawing.Point(12, 90)
        Me.CmbList.Name = "CmbList"
        Me.CmbList.Size = New System.Drawing.Size(185, 21)
        Me.CmbList.TabIndex = 23
        Me.CmbList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbList.FormattingEnabled = True
        '
        'LblEntry
        '
        Me.LblEntry.Location = New System.Drawing.Point(12, 120)
        Me.LblEntry.Name = "LblEntry"
        Me.LblEntry.Size = New System.Drawing.Size(185, 18)
        Me.LblEntry.TabIndex = 24
        Me.LblEntry.Text = "Group Entry"
        '
        'CmbEntry
        '
        Me.CmbEntry.Location = New System.Drawing.Point(12, 140)
        Me.CmbEntry.Name = "CmbEntry"
        Me.CmbEntry.Size = New System.Drawing.Size(185, 21)
        Me.CmbEntry.TabIndex = 25
        Me.CmbEntry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbEntry.FormattingEnabled = True
        '
        'ChkShowList
        '
        Me.ChkShowList.Location = New System.Drawing.Point(12, 170)
        Me.ChkShowList.Name = "ChkShowList"
        Me.ChkShowList.Size = New System.Drawing.Size(190, 22)
        Me.ChkShowList.TabIndex = 26
        Me.ChkShowList.Text = "Show the Group on the Report"
        Me.ChkShowList.UseVisualStyleBackColor = True
        '
        'LblMonths
        '
        Me.LblMonths.Location = New System.Drawing.Point(244, 224)
        Me.LblMonths.Name = "LblMonths"
        Me.LblMonths.Size = New System.Drawing.Size(170, 20)
        Me.LblMonths.TabIndex = 27
        Me.LblMonths.Text = "Months of forecast Sales"
        '
        'NudMonths
        '
        Me.NudMonths.Location = New System.Drawing.Point(420, 222)
        Me.NudMonths.Name = "NudMonths"
        Me.NudMonths.Size = New System.Drawing.Size(44, 20)
        Me.NudMonths.TabIndex = 28
        Me.NudMonths.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(476, 390)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(100, 30)
        Me.CmdCancel.TabIndex = 29
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(586, 390)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(100, 30)
        Me.CmdOK.TabIndex = 30
        Me.CmdOK.Text = "&OK"
        Me.CmdOK.UseVisualStyleBackColor = True
        '
        'FilterInvAvailability
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(700, 435)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.NudMonths)
        Me.Controls.Add(Me.LblMonths)
        Me.Controls.Add(Me.GrpSelect)
        Me.Controls.Add(Me.GrpOptions)
        Me.Controls.Add(Me.GrpShow)
        Me.Controls.Add(Me.GrpSort)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterInvAvailability"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Inventory Availability Options"
        CType(Me.NudMonths, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpSort.ResumeLayout(False)
        Me.GrpSort.PerformLayout()
        Me.GrpShow.ResumeLayout(False)
        Me.GrpShow.PerformLayout()
        Me.GrpOptions.ResumeLayout(False)
        Me.GrpOptions.PerformLayout()
        Me.GrpSelect.ResumeLayout(False)
        Me.GrpSelect.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents GrpSort As System.Windows.Forms.GroupBox
    Public WithEvents OptSortItem As System.Windows.Forms.RadioButton
    Public WithEvents OptSortSupplier As System.Windows.Forms.RadioButton
    Public WithEvents OptSortGroup As System.Windows.Forms.RadioButton
    Public WithEvents OptSortTurnover As System.Windows.Forms.RadioButton
    Public WithEvents OptSortAvailable As System.Windows.Forms.RadioButton
    Public WithEvents ChkRank As System.Windows.Forms.CheckBox
    Public WithEvents GrpShow As System.Windows.Forms.GroupBox
    Public WithEvents OptShowAll As System.Windows.Forms.RadioButton
    Public WithEvents OptShowBelow As System.Windows.Forms.RadioButton
    Public WithEvents OptShowNegative As System.Windows.Forms.RadioButton
    Public WithEvents GrpOptions As System.Windows.Forms.GroupBox
    Public WithEvents ChkSales As System.Windows.Forms.CheckBox
    Public WithEvents ChkBuilt As System.Windows.Forms.CheckBox
    Public WithEvents ChkZeroStock As System.Windows.Forms.CheckBox
    Public WithEvents ChkNoSales As System.Windows.Forms.CheckBox
    Public WithEvents ChkAvCost As System.Windows.Forms.CheckBox
    Public WithEvents ChkDouble As System.Windows.Forms.CheckBox
    Public WithEvents ChkRepeat As System.Windows.Forms.CheckBox
    Public WithEvents GrpSelect As System.Windows.Forms.GroupBox
    Public WithEvents LblCatgy As System.Windows.Forms.Label
    Public WithEvents CmbCatgy As System.Windows.Forms.ComboBox
    Public WithEvents LblList As System.Windows.Forms.Label
    Public WithEvents CmbList As System.Windows.Forms.ComboBox
    Public WithEvents LblEntry As System.Windows.Forms.Label
    Public WithEvents CmbEntry As System.Windows.Forms.ComboBox
    Public WithEvents ChkShowList As System.Windows.Forms.CheckBox
    Public WithEvents LblMonths As System.Windows.Forms.Label
    Public WithEvents NudMonths As System.Windows.Forms.NumericUpDown
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOK As System.Windows.Forms.Button
End Class
