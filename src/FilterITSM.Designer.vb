<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterITSM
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
        Me.OptSortName = New System.Windows.Forms.RadioButton()
        Me.GrpLocn = New System.Windows.Forms.GroupBox()
        Me.OptLocnNone = New System.Windows.Forms.RadioButton()
        Me.OptSortLocn = New System.Windows.Forms.RadioButton()
        Me.OptSummLocn = New System.Windows.Forms.RadioButton()
        Me.GrpCost = New System.Windows.Forms.GroupBox()
        Me.OptAvCost = New System.Windows.Forms.RadioButton()
        Me.OptLastCost = New System.Windows.Forms.RadioButton()
        Me.OptStdCost = New System.Windows.Forms.RadioButton()
        Me.GrpSales = New System.Windows.Forms.GroupBox()
        Me.ChkInvoices = New System.Windows.Forms.CheckBox()
        Me.ChkOrders = New System.Windows.Forms.CheckBox()
        Me.ChkClosed = New System.Windows.Forms.CheckBox()
        Me.ChkZeroLines = New System.Windows.Forms.CheckBox()
        Me.ChkShipAddr = New System.Windows.Forms.CheckBox()
        Me.GrpGroup = New System.Windows.Forms.GroupBox()
        Me.OptNoGroup = New System.Windows.Forms.RadioButton()
        Me.OptFilterItemGroup = New System.Windows.Forms.RadioButton()
        Me.OptReportItemGroup = New System.Windows.Forms.RadioButton()
        Me.OptReportCustGroup = New System.Windows.Forms.RadioButton()
        Me.LblItemList = New System.Windows.Forms.Label()
        Me.CmbItemList = New System.Windows.Forms.ComboBox()
        Me.LblCustList = New System.Windows.Forms.Label()
        Me.CmbCustList = New System.Windows.Forms.ComboBox()
        Me.ChkIdentifiers = New System.Windows.Forms.CheckBox()
        Me.ChkGroupTotals = New System.Windows.Forms.CheckBox()
        Me.ChkItemTotals = New System.Windows.Forms.CheckBox()
        Me.GrpCols = New System.Windows.Forms.GroupBox()
        Me.ChkNoCost = New System.Windows.Forms.CheckBox()
        Me.ChkInvNo = New System.Windows.Forms.CheckBox()
        Me.ChkQty = New System.Windows.Forms.CheckBox()
        Me.ChkPrice = New System.Windows.Forms.CheckBox()
        Me.ChkSales = New System.Windows.Forms.CheckBox()
        Me.ChkGST = New System.Windows.Forms.CheckBox()
        Me.ChkUnitSales = New System.Windows.Forms.CheckBox()
        Me.OptMonth = New System.Windows.Forms.RadioButton()
        Me.OptWeek = New System.Windows.Forms.RadioButton()
        Me.ChkDeduction = New System.Windows.Forms.CheckBox()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.GrpSort.SuspendLayout()
        Me.GrpLocn.SuspendLayout()
        Me.GrpCost.SuspendLayout()
        Me.GrpSales.SuspendLayout()
        Me.GrpGroup.SuspendLayout()
        Me.GrpCols.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrpSort
        '
        Me.GrpSort.Controls.Add(Me.OptSortItem)
        Me.GrpSort.Controls.Add(Me.OptSortName)
        Me.GrpSort.Location = New System.Drawing.Point(12, 12)
        Me.GrpSort.Name = "GrpSort"
        Me.GrpSort.Size = New System.Drawing.Size(240, 75)
        Me.GrpSort.TabIndex = 0
        Me.GrpSort.Text = "Sort by"
        Me.GrpSort.TabStop = False
        '
        'OptSortItem
        '
        Me.OptSortItem.Location = New System.Drawing.Point(12, 20)
        Me.OptSortItem.Name = "OptSortItem"
        Me.OptSortItem.Size = New System.Drawing.Size(215, 22)
        Me.OptSortItem.TabIndex = 1
        Me.OptSortItem.Text = "Item Number"
        Me.OptSortItem.UseVisualStyleBackColor = True
        '
        'OptSortName
        '
        Me.OptSortName.Location = New System.Drawing.Point(12, 44)
        Me.OptSortName.Name = "OptSortName"
        Me.OptSortName.Size = New System.Drawing.Size(215, 22)
        Me.OptSortName.TabIndex = 2
        Me.OptSortName.Text = "Item Name"
        Me.OptSortName.UseVisualStyleBackColor = True
        '
        'GrpLocn
        '
        Me.GrpLocn.Controls.Add(Me.OptLocnNone)
        Me.GrpLocn.Controls.Add(Me.OptSortLocn)
        Me.GrpLocn.Controls.Add(Me.OptSummLocn)
        Me.GrpLocn.Location = New System.Drawing.Point(12, 95)
        Me.GrpLocn.Name = "GrpLocn"
        Me.GrpLocn.Size = New System.Drawing.Size(240, 100)
        Me.GrpLocn.TabIndex = 3
        Me.GrpLocn.Text = "Locations"
        Me.GrpLocn.TabStop = False
        '
        'OptLocnNone
        '
        Me.OptLocnNone.Location = New System.Drawing.Point(12, 20)
        Me.OptLocnNone.Name = "OptLocnNone"
        Me.OptLocnNone.Size = New System.Drawing.Size(215, 22)
        Me.OptLocnNone.TabIndex = 4
        Me.OptLocnNone.Text = "No Location breakdown"
        Me.OptLocnNone.UseVisualStyleBackColor = True
        '
        'OptSortLocn
        '
        Me.OptSortLocn.Location = New System.Drawing.Point(12, 44)
        Me.OptSortLocn.Name = "OptSortLocn"
        Me.OptSortLocn.Size = New System.Drawing.Size(215, 22)
        Me.OptSortLocn.TabIndex = 5
        Me.OptSortLocn.Text = "Sort by Location"
        Me.OptSortLocn.UseVisualStyleBackColor = True
        '
        'OptSummLocn
        '
        Me.OptSummLocn.Location = New System.Drawing.Point(12, 68)
        Me.OptSummLocn.Name = "OptSummLocn"
        Me.OptSummLocn.Size = New System.Drawing.Size(215, 22)
        Me.OptSummLocn.TabIndex = 6
        Me.OptSummLocn.Text = "Summarise by Location"
        Me.OptSummLocn.UseVisualStyleBackColor = True
        '
        'GrpCost
        '
        Me.GrpCost.Controls.Add(Me.OptAvCost)
        Me.GrpCost.Controls.Add(Me.OptLastCost)
        Me.GrpCost.Controls.Add(Me.OptStdCost)
        Me.GrpCost.Location = New System.Drawing.Point(12, 203)
        Me.GrpCost.Name = "GrpCost"
        Me.GrpCost.Size = New System.Drawing.Size(240, 100)
        Me.GrpCost.TabIndex = 7
        Me.GrpCost.Text = "Cost of Sales"
        Me.GrpCost.TabStop = False
        '
        'OptAvCost
        '
        Me.OptAvCost.Location = New System.Drawing.Point(12, 20)
        Me.OptAvCost.Name = "OptAvCost"
        Me.OptAvCost.Size = New System.Drawing.Size(215, 22)
        Me.OptAvCost.TabIndex = 8
        Me.OptAvCost.Text = "Average Cost"
        Me.OptAvCost.UseVisualStyleBackColor = True
        '
        'OptLastCost
        '
        Me.OptLastCost.Location = New System.Drawing.Point(12, 44)
        Me.OptLastCost.Name = "OptLastCost"
        Me.OptLastCost.Size = New System.Drawing.Size(215, 22)
        Me.OptLastCost.TabIndex = 9
        Me.OptLastCost.Text = "Last Cost"
        Me.OptLastCost.UseVisualStyleBackColor = True
        '
        'OptStdCost
        '
        Me.OptStdCost.Location = New System.Drawing.Point(12, 68)
        Me.OptStdCost.Name = "OptStdCost"
        Me.OptStdCost.Size = New System.Drawing.Size(215, 22)
        Me.OptStdCost.TabIndex = 10
        Me.OptStdCost.Text = "Standard Cost"
        Me.OptStdCost.UseVisualStyleBackColor = True
        '
        'GrpSales
        '
        Me.GrpSales.Controls.Add(Me.ChkInvoices)
        Me.GrpSales.Controls.Add(Me.ChkOrders)
        Me.GrpSales.Controls.Add(Me.ChkClosed)
        Me.GrpSales.Controls.Add(Me.ChkZeroLines)
        Me.GrpSales.Controls.Add(Me.ChkShipAddr)
        Me.GrpSales.Location = New System.Drawing.Point(12, 311)
        Me.GrpSales.Name = "GrpSales"
        Me.GrpSales.Size = New System.Drawing.Size(240, 150)
        Me.GrpSales.TabIndex = 11
        Me.GrpSales.Text = "Sales"
        Me.GrpSales.TabStop = False
        '
        'ChkInvoices
        '
        Me.ChkInvoices.Location = New System.Drawing.Point(12, 20)
        Me.ChkInvoices.Name = "ChkInvoices"
        Me.ChkInvoices.Size = New System.Drawing.Size(215, 22)
        Me.ChkInvoices.TabIndex = 12
        Me.ChkInvoices.Text = "Include Invoices"
        Me.ChkInvoices.UseVisualStyleBackColor = True
        '
        'ChkOrders
        '
        Me.ChkOrders.Location = New System.Drawing.Point(12, 44)
        Me.ChkOrders.Name = "ChkOrders"
        Me.ChkOrders.Size = New System.Drawing.Size(215, 22)
        Me.ChkOrders.TabIndex = 13
        Me.ChkOrders.Text = "Include Sales Orders"
        Me.ChkOrders.UseVisualStyleBackColor = True
        '
        'ChkClosed
        '
        Me.ChkClosed.Location = New System.Drawing.Point(12, 68)
        Me.ChkClosed.Name = "ChkClosed"
        Me.ChkClosed.Size = New System.Drawing.Size(215, 22)
        Me.ChkClosed.TabIndex = 14
        Me.ChkClosed.Text = "Closed Sales only"
        Me.ChkClosed.UseVisualStyleBackColor = True
        '
        'ChkZeroLines
        '
        Me.ChkZeroLines.Location = New System.Drawing.Point(12, 92)
        Me.ChkZeroLines.Name = "ChkZeroLines"
        Me.ChkZeroLines.Size = New System.Drawing.Size(215, 22)
        Me.ChkZeroLines.TabIndex = 15
        Me.ChkZeroLines.Text = "Include zero quantity lines"
        Me.ChkZeroLines.UseVisualStyleBackColor = True
        '
        'ChkShipAddr
        '
        Me.ChkShipAddr.Location = New System.Drawing.Point(12, 116)
        Me.ChkShipAddr.Name = "ChkShipAddr"
        Me.ChkShipAddr.Size = New System.Drawing.Size(215, 22)
        Me.ChkShipAddr.TabIndex = 16
        Me.ChkShipAddr.Text = "Show the Shipping Address"
        Me.ChkShipAddr.UseVisualStyleBackColor = True
        '
        'GrpGroup
        '
        Me.GrpGroup.Controls.Add(Me.OptNoGroup)
        Me.GrpGroup.Controls.Add(Me.OptFilterItemGroup)
        Me.GrpGroup.Controls.Add(Me.OptReportItemGroup)
        Me.GrpGroup.Controls.Add(Me.OptReportCustGroup)
        Me.GrpGroup.Controls.Add(Me.LblItemList)
        Me.GrpGroup.Controls.Add(Me.CmbItemList)
        Me.GrpGroup.Controls.Add(Me.LblCustList)
        Me.GrpGroup.Controls.Add(Me.CmbCustList)
        Me.GrpGroup.Controls.Add(Me.ChkIdentifiers)
        Me.GrpGroup.Controls.Add(Me.ChkGroupTotals)
        Me.GrpGroup.Controls.Add(Me.ChkItemTotals)
        Me.GrpGroup.Location = New System.Drawing.Point(264, 12)
        Me.GrpGroup.Name = "GrpGroup"
        Me.GrpGroup.Size = New System.Drawing.Size(240, 290)
        Me.GrpGroup.TabIndex = 17
        Me.GrpGroup.Text = "Groups"
        Me.GrpGroup.TabStop = False
        '
        'OptNoGroup
        '
        Me.OptNoGroup.Location = New System.Drawing.Point(12, 20)
        Me.OptNoGroup.Name = "OptNoGroup"
        Me.OptNoGroup.Size = New System.Drawing.Size(215, 22)
        Me.OptNoGroup.TabIndex = 18
        Me.OptNoGroup.Text = "No grouping"
        Me.OptNoGroup.UseVisualStyleBackColor = True
        '
        'OptFilterItemGroup
        '
        Me.OptFilterItemGroup.Location = New System.Drawing.Point(12, 44)
        Me.OptFilterItemGroup.Name = "OptFilterItemGroup"
        Me.OptFilterItemGroup.Size = New System.Drawing.Size(215, 22)
        Me.OptFilterItemGroup.TabIndex = 19
        Me.OptFilterItemGroup.Text = "Select by Item Group"
        Me.OptFilterItemGroup.UseVisualStyleBackColor = True
        '
        'OptReportItemGroup
        '
        Me.OptReportItemGroup.Location = New System.Drawing.Point(12, 68)
        Me.OptReportItemGroup.Name = "OptReportItemGroup"
        Me.OptReportItemGroup.Size = New System.Drawing.Size(215, 22)
        Me.OptReportItemGroup.TabIndex = 20
        Me.OptReportItemGroup.Text = "Report by Item Group"
        Me.OptReportItemGroup.UseVisualStyleBackColor = True
        '
        'OptReportCustGroup
        '
        Me.OptReportCustGroup.Location = New System.Drawing.Point(12, 92)
        Me.OptReportCustGroup.Name = "OptReportCustGroup"
        Me.OptReportCustGroup.Size = New System.Drawing.Size(215, 22)
        Me.OptReportCustGroup.TabIndex = 21
        Me.OptReportCustGroup.Text = "Report by Customer Group"
        Me.OptReportCustGroup.UseVisualStyleBackColor = True
        '
        'LblItemList
        '
        Me.LblItemList.Location = New System.Drawing.Point(12, 125)
        Me.LblItemList.Name = "LblItemList"
        Me.LblItemList.Size = New System.Drawing.Size(80, 20)
        Me.LblItemList.TabIndex = 22
        Me.LblItemList.Text = "Item Group"
        '
        'CmbItemList
        '
        Me.CmbItemList.Location = New System.Drawing.Point(95, 122)
        Me.CmbItemList.Name = "CmbItemList"
        Me.CmbItemList.Size = New System.Drawing.Size(135, 21)
        Me.CmbItemList.TabIndex = 23
        Me.CmbItemList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbItemList.FormattingEnabled = True
        '
        'LblCustList
        '
        Me.LblCustList.Location = New System.Drawing.Point(12, 153)
        Me.LblCustList.Name = "LblCustList"
        Me.LblCustList.Size = New System.Drawing.Size(80, 20)
        Me.LblCustList.TabIndex = 24
        Me.LblCustList.Text = "Customer Group"
        '
        'CmbCustList
        '
        Me.CmbCustList.Location = New System.Drawing.Point(95, 150)
        Me.CmbCustList.Name = "CmbCustList"
        Me.CmbCustList.Size = New System.Drawing.Size(135, 21)
        Me.CmbCustList.TabIndex = 25
        Me.CmbCustList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbCustList.FormattingEnabled = True
        '
        'ChkIdentifiers
        '
        Me.ChkIdentifiers.Location = New System.Drawing.Point(12, 178)
        Me.ChkIdentifiers.Name = "ChkIdentifiers"
        Me.ChkIdentifiers.Size = New System.Drawing.Size(220, 22)
        Me.ChkIdentifiers.TabIndex = 26
        Me.ChkIdentifiers.Text = "Use Identifiers as Customer Groups"
        Me.ChkIdentifiers.UseVisualStyleBackColor = True
        '
        'ChkGroupTotals
        '
        Me.ChkGroupTotals.Location = New System.Drawing.Point(12, 204)
        Me.ChkGroupTotals.Name = "ChkGroupTotals"
        Me.ChkGroupTotals.Size = New System.Drawing.Size(220, 22)
        Me.ChkGroupTotals.TabIndex = 27
        Me.ChkGroupTotals.Text = "Group totals only"
        Me.ChkGroupTotals.UseVisualStyleBackColor = True
        '
        'ChkItemTotals
        '
        Me.ChkItemTotals.Location = New System.Drawing.Point(12, 230)
        Me.ChkItemTotals.Name = "ChkItemTotals"
        Me.ChkItemTotals.Size = New System.Drawing.Size(220, 22)
        Me.ChkItemTotals.TabIndex = 28
        Me.ChkItemTotals.Text = "Item totals only"
        Me.ChkItemTotals.UseVisualStyleBackColor = True
        '
        'GrpCols
        '
        Me.GrpCols.Controls.Add(Me.ChkNoCost)
        Me.GrpCols.Controls.Add(Me.ChkInvNo)
        Me.GrpCols.Controls.Add(Me.ChkQty)
        Me.GrpCols.Controls.Add(Me.ChkPrice)
        Me.GrpCols.Controls.Add(Me.ChkSales)
        Me.GrpCols.Controls.Add(Me.ChkGST)
        Me.GrpCols.Controls.Add(Me.ChkUnitSales)
        Me.GrpCols.Controls.Add(Me.OptMonth)
        Me.GrpCols.Controls.Add(Me.OptWeek)
        Me.GrpCols.Controls.Add(Me.ChkDeduction)
        Me.GrpCols.Location = New System.Drawing.Point(516, 12)
        Me.GrpCols.Name = "GrpCols"
        Me.GrpCols.Size = New System.Drawing.Size(230, 270)
        Me.GrpCols.TabIndex = 29
        Me.GrpCols.Text = "Columns"
        Me.GrpCols.TabStop = False
        '
        'ChkNoCost
        '
        Me.ChkNoCost.Location = New System.Drawing.Point(12, 20)
        Me.ChkNoCost.Name = "ChkNoCost"
        Me.ChkNoCost.Size = New System.Drawing.Size(210, 22)
        Me.ChkNoCost.TabIndex = 30
        Me.ChkNoCost.Text = "Sales only (no cost columns)"
        Me.ChkNoCost.UseVisualStyleBackColor = True
        '
        'ChkInvNo
        '
        Me.ChkInvNo.Location = New System.Drawing.Point(12, 44)
        Me.ChkInvNo.Name = "ChkInvNo"
        Me.ChkInvNo.Size = New System.Drawing.Size(210, 22)
        Me.ChkInvNo.TabIndex = 31
        Me.ChkInvNo.Text = "Invoice Number and Date"
        Me.ChkInvNo.UseVisualStyleBackColor = True
        '
        'ChkQty
        '
        Me.ChkQty.Location = New System.Drawing.Point(12, 68)
        Me.ChkQty.Name = "ChkQty"
        Me.ChkQty.Size = New System.Drawing.Size(210, 22)
        Me.ChkQty.TabIndex = 32
        Me.ChkQty.Text = "Quantity"
        Me.ChkQty.UseVisualStyleBackColor = True
        '
        'ChkPrice
        '
        Me.ChkPrice.Location = New System.Drawing.Point(12, 92)
        Me.ChkPrice.Name = "ChkPrice"
        Me.ChkPrice.Size = New System.Drawing.Size(210, 22)
        Me.ChkPrice.TabIndex = 33
        Me.ChkPrice.Text = "Price"
        Me.ChkPrice.UseVisualStyleBackColor = True
        '
        'ChkSales
        '
        Me.ChkSales.Location = New System.Drawing.Point(12, 116)
        Me.ChkSales.Name = "ChkSales"
        Me.ChkSales.Size = New System.Drawing.Size(210, 22)
        Me.ChkSales.TabIndex = 34
        Me.ChkSales.Text = "Sales"
        Me.ChkSales.UseVisualStyleBackColor = True
        '
        'ChkGST
        '
        Me.ChkGST.Location = New System.Drawing.Point(12, 140)
        Me.ChkGST.Name = "ChkGST"
        Me.ChkGST.Size = New System.Drawing.Size(210, 22)
        Me.ChkGST.TabIndex = 35
        Me.ChkGST.Text = "GST column"
        Me.ChkGST.UseVisualStyleBackColor = True
        '
        'ChkUnitSales
        '
        Me.ChkUnitSales.Location = New System.Drawing.Point(12, 164)
        Me.ChkUnitSales.Name = "ChkUnitSales"
        Me.ChkUnitSales.Size = New System.Drawing.Size(210, 22)
        Me.ChkUnitSales.TabIndex = 36
        Me.ChkUnitSales.Text = "Units sold per period"
        Me.ChkUnitSales.UseVisualStyleBackColor = True
        '
        'OptMonth
        '
        Me.OptMonth.Location = New System.Drawing.Point(30, 188)
        Me.OptMonth.Name = "OptMonth"
        Me.OptMonth.Size = New System.Drawing.Size(90, 22)
        Me.OptMonth.TabIndex = 37
        Me.OptMonth.Text = "Month"
        Me.OptMonth.UseVisualStyleBackColor = True
        '
        'OptWeek
        '
        Me.OptWeek.Location = New System.Drawing.Point(125, 188)
        Me.OptWeek.Name = "OptWeek"
        Me.OptWeek.Size = New System.Drawing.Size(90, 22)
        Me.OptWeek.TabIndex = 38
        Me.OptWeek.Text = "Week"
        Me.OptWeek.UseVisualStyleBackColor = True
        '
        'ChkDeduction
        '
        Me.ChkDeduction.Location = New System.Drawing.Point(12, 218)
        Me.ChkDeduction.Name = "ChkDeduction"
        Me.ChkDeduction.Size = New System.Drawing.Size(210, 22)
        Me.ChkDeduction.TabIndex = 39
        Me.ChkDeduction.Text = "Deduction Format"
        Me.ChkDeduction.UseVisualStyleBackColor = True
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(516, 431)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(100, 30)
        Me.CmdCancel.TabIndex = 40
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(646, 431)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(100, 30)
        Me.CmdOK.TabIndex = 41
        Me.CmdOK.Text = "&OK"
        Me.CmdOK.UseVisualStyleBackColor = True
        '
        'FilterITSM
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(760, 475)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.GrpCols)
        Me.Controls.Add(Me.GrpGroup)
        Me.Controls.Add(Me.GrpSales)
        Me.Controls.Add(Me.GrpCost)
        Me.Controls.Add(Me.GrpLocn)
        Me.Controls.Add(Me.GrpSort)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterITSM"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sales by Item (With Customer) Options"
        Me.GrpSort.ResumeLayout(False)
        Me.GrpSort.PerformLayout()
        Me.GrpLocn.ResumeLayout(False)
        Me.GrpLocn.PerformLayout()
        Me.GrpCost.ResumeLayout(False)
        Me.GrpCost.PerformLayout()
        Me.GrpSales.ResumeLayout(False)
        Me.GrpSales.PerformLayout()
        Me.GrpGroup.ResumeLayout(False)
        Me.GrpGroup.PerformLayout()
        Me.GrpCols.ResumeLayout(False)
        Me.GrpCols.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents GrpSort As System.Windows.Forms.GroupBox
    Public WithEvents OptSortItem As System.Windows.Forms.RadioButton
    Public WithEvents OptSortName As System.Windows.Forms.RadioButton
    Public WithEvents GrpLocn As System.Windows.Forms.GroupBox
    Public WithEvents OptLocnNone As System.Windows.Forms.RadioButton
    Public WithEvents OptSortLocn As System.Windows.Forms.RadioButton
    Public WithEvents OptSummLocn As System.Windows.Forms.RadioButton
    Public WithEvents GrpCost As System.Windows.Forms.GroupBox
    Public WithEvents OptAvCost As System.Windows.Forms.RadioButton
    Public WithEvents OptLastCost As System.Windows.Forms.RadioButton
    Public WithEvents OptStdCost As System.Windows.Forms.RadioButton
    Public WithEvents GrpSales As System.Windows.Forms.GroupBox
    Public WithEvents ChkInvoices As System.Windows.Forms.CheckBox
    Public WithEvents ChkOrders As System.Windows.Forms.CheckBox
    Public WithEvents ChkClosed As System.Windows.Forms.CheckBox
    Public WithEvents ChkZeroLines As System.Windows.Forms.CheckBox
    Public WithEvents ChkShipAddr As System.Windows.Forms.CheckBox
    Public WithEvents GrpGroup As System.Windows.Forms.GroupBox
    Public WithEvents OptNoGroup As System.Windows.Forms.RadioButton
    Public WithEvents OptFilterItemGroup As System.Windows.Forms.RadioButton
    Public WithEvents OptReportItemGroup As System.Windows.Forms.RadioButton
    Public WithEvents OptReportCustGroup As System.Windows.Forms.RadioButton
    Public WithEvents LblItemList As System.Windows.Forms.Label
    Public WithEvents CmbItemList As System.Windows.Forms.ComboBox
    Public WithEvents LblCustList As System.Windows.Forms.Label
    Public WithEvents CmbCustList As System.Windows.Forms.ComboBox
    Public WithEvents ChkIdentifiers As System.Windows.Forms.CheckBox
    Public WithEvents ChkGroupTotals As System.Windows.Forms.CheckBox
    Public WithEvents ChkItemTotals As System.Windows.Forms.CheckBox
    Public WithEvents GrpCols As System.Windows.Forms.GroupBox
    Public WithEvents ChkNoCost As System.Windows.Forms.CheckBox
    Public WithEvents ChkInvNo As System.Windows.Forms.CheckBox
    Public WithEvents ChkQty As System.Windows.Forms.CheckBox
    Public WithEvents ChkPrice As System.Windows.Forms.CheckBox
    Public WithEvents ChkSales As System.Windows.Forms.CheckBox
    Public WithEvents ChkGST As System.Windows.Forms.CheckBox
    Public WithEvents ChkUnitSales As System.Windows.Forms.CheckBox
    Public WithEvents OptMonth As System.Windows.Forms.RadioButton
    Public WithEvents OptWeek As System.Windows.Forms.RadioButton
    Public WithEvents ChkDeduction As System.Windows.Forms.CheckBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOK As System.Windows.Forms.Button
End Class
