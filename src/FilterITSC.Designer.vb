<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterITSC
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
        Me.OptSortName = New System.Windows.Forms.RadioButton()
        Me.OptSortCustItem = New System.Windows.Forms.RadioButton()
        Me.OptSortCustID = New System.Windows.Forms.RadioButton()
        Me.OptSortSales = New System.Windows.Forms.RadioButton()
        Me.GrpCost = New System.Windows.Forms.GroupBox()
        Me.OptAvCost = New System.Windows.Forms.RadioButton()
        Me.OptLastCost = New System.Windows.Forms.RadioButton()
        Me.OptStdCost = New System.Windows.Forms.RadioButton()
        Me.GrpSales = New System.Windows.Forms.GroupBox()
        Me.ChkInvoices = New System.Windows.Forms.CheckBox()
        Me.ChkOrders = New System.Windows.Forms.CheckBox()
        Me.ChkClosed = New System.Windows.Forms.CheckBox()
        Me.ChkZeroLines = New System.Windows.Forms.CheckBox()
        Me.ChkConvert = New System.Windows.Forms.CheckBox()
        Me.GrpGroup = New System.Windows.Forms.GroupBox()
        Me.OptNoGroup = New System.Windows.Forms.RadioButton()
        Me.OptFilterCustGroup = New System.Windows.Forms.RadioButton()
        Me.OptReportCustGroup = New System.Windows.Forms.RadioButton()
        Me.LblCustList = New System.Windows.Forms.Label()
        Me.CmbCustList = New System.Windows.Forms.ComboBox()
        Me.ChkIdentifiers = New System.Windows.Forms.CheckBox()
        Me.ChkItemGroup = New System.Windows.Forms.CheckBox()
        Me.LblItemList = New System.Windows.Forms.Label()
        Me.CmbItemList = New System.Windows.Forms.ComboBox()
        Me.ChkGroupTotals = New System.Windows.Forms.CheckBox()
        Me.GrpCustomer = New System.Windows.Forms.GroupBox()
        Me.ChkShipAddr = New System.Windows.Forms.CheckBox()
        Me.ChkDebtor = New System.Windows.Forms.CheckBox()
        Me.ChkCardDetails = New System.Windows.Forms.CheckBox()
        Me.LblAddress = New System.Windows.Forms.Label()
        Me.CmbAddress = New System.Windows.Forms.ComboBox()
        Me.GrpCols = New System.Windows.Forms.GroupBox()
        Me.ChkInvNo = New System.Windows.Forms.CheckBox()
        Me.ChkInvTotals = New System.Windows.Forms.CheckBox()
        Me.ChkQty = New System.Windows.Forms.CheckBox()
        Me.ChkPrice = New System.Windows.Forms.CheckBox()
        Me.ChkSales = New System.Windows.Forms.CheckBox()
        Me.ChkUnitSales = New System.Windows.Forms.CheckBox()
        Me.OptMonth = New System.Windows.Forms.RadioButton()
        Me.OptWeek = New System.Windows.Forms.RadioButton()
        Me.ChkDeduction = New System.Windows.Forms.CheckBox()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.GrpSort.SuspendLayout()
        Me.GrpCost.SuspendLayout()
        Me.GrpSales.SuspendLayout()
        Me.GrpGroup.SuspendLayout()
        Me.GrpCustomer.SuspendLayout()
        Me.GrpCols.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrpSort
        '
        Me.GrpSort.Controls.Add(Me.OptSortName)
        Me.GrpSort.Controls.Add(Me.OptSortCustItem)
        Me.GrpSort.Controls.Add(Me.OptSortCustID)
        Me.GrpSort.Controls.Add(Me.OptSortSales)
        Me.GrpSort.Location = New System.Drawing.Point(12, 12)
        Me.GrpSort.Name = "GrpSort"
        Me.GrpSort.Size = New System.Drawing.Size(240, 125)
        Me.GrpSort.TabIndex = 0
        Me.GrpSort.Text = "Sort by"
        Me.GrpSort.TabStop = False
        '
        'OptSortName
        '
        Me.OptSortName.Location = New System.Drawing.Point(12, 20)
        Me.OptSortName.Name = "OptSortName"
        Me.OptSortName.Size = New System.Drawing.Size(215, 22)
        Me.OptSortName.TabIndex = 1
        Me.OptSortName.Text = "Customer Name"
        Me.OptSortName.UseVisualStyleBackColor = True
        '
        'OptSortCustItem
        '
        Me.OptSortCustItem.Location = New System.Drawing.Point(12, 44)
        Me.OptSortCustItem.Name = "OptSortCustItem"
        Me.OptSortCustItem.Size = New System.Drawing.Size(215, 22)
        Me.OptSortCustItem.TabIndex = 2
        Me.OptSortCustItem.Text = "Customer Name and Item"
        Me.OptSortCustItem.UseVisualStyleBackColor = True
        '
        'OptSortCustID
        '
        Me.OptSortCustID.Location = New System.Drawing.Point(12, 68)
        Me.OptSortCustID.Name = "OptSortCustID"
        Me.OptSortCustID.Size = New System.Drawing.Size(215, 22)
        Me.OptSortCustID.TabIndex = 3
        Me.OptSortCustID.Text = "Customer ID"
        Me.OptSortCustID.UseVisualStyleBackColor = True
        '
        'OptSortSales
        '
        Me.OptSortSales.Location = New System.Drawing.Point(12, 92)
        Me.OptSortSales.Name = "OptSortSales"
        Me.OptSortSales.Size = New System.Drawing.Size(215, 22)
        Me.OptSortSales.TabIndex = 4
        Me.OptSortSales.Text = "Customer Total Sales"
        Me.OptSortSales.UseVisualStyleBackColor = True
        '
        'GrpCost
        '
        Me.GrpCost.Controls.Add(Me.OptAvCost)
        Me.GrpCost.Controls.Add(Me.OptLastCost)
        Me.GrpCost.Controls.Add(Me.OptStdCost)
        Me.GrpCost.Location = New System.Drawing.Point(12, 145)
        Me.GrpCost.Name = "GrpCost"
        Me.GrpCost.Size = New System.Drawing.Size(240, 100)
        Me.GrpCost.TabIndex = 5
        Me.GrpCost.Text = "Cost of Sales"
        Me.GrpCost.TabStop = False
        '
        'OptAvCost
        '
        Me.OptAvCost.Location = New System.Drawing.Point(12, 20)
        Me.OptAvCost.Name = "OptAvCost"
        Me.OptAvCost.Size = New System.Drawing.Size(215, 22)
        Me.OptAvCost.TabIndex = 6
        Me.OptAvCost.Text = "Average Cost"
        Me.OptAvCost.UseVisualStyleBackColor = True
        '
        'OptLastCost
        '
        Me.OptLastCost.Location = New System.Drawing.Point(12, 44)
        Me.OptLastCost.Name = "OptLastCost"
        Me.OptLastCost.Size = New System.Drawing.Size(215, 22)
        Me.OptLastCost.TabIndex = 7
        Me.OptLastCost.Text = "Last Cost"
        Me.OptLastCost.UseVisualStyleBackColor = True
        '
        'OptStdCost
        '
        Me.OptStdCost.Location = New System.Drawing.Point(12, 68)
        Me.OptStdCost.Name = "OptStdCost"
        Me.OptStdCost.Size = New System.Drawing.Size(215, 22)
        Me.OptStdCost.TabIndex = 8
        Me.OptStdCost.Text = "Standard Cost"
        Me.OptStdCost.UseVisualStyleBackColor = True
        '
        'GrpSales
        '
        Me.GrpSales.Controls.Add(Me.ChkInvoices)
        Me.GrpSales.Controls.Add(Me.ChkOrders)
        Me.GrpSales.Controls.Add(Me.ChkClosed)
        Me.GrpSales.Controls.Add(Me.ChkZeroLines)
        Me.GrpSales.Controls.Add(Me.ChkConvert)
        Me.GrpSales.Location = New System.Drawing.Point(12, 253)
        Me.GrpSales.Name = "GrpSales"
        Me.GrpSales.Size = New System.Drawing.Size(240, 150)
        Me.GrpSales.TabIndex = 9
        Me.GrpSales.Text = "Sales"
        Me.GrpSales.TabStop = False
        '
        'ChkInvoices
        '
        Me.ChkInvoices.Location = New System.Drawing.Point(12, 20)
        Me.ChkInvoices.Name = "ChkInvoices"
        Me.ChkInvoices.Size = New System.Drawing.Size(215, 22)
        Me.ChkInvoices.TabIndex = 10
        Me.ChkInvoices.Text = "Include Invoices"
        Me.ChkInvoices.UseVisualStyleBackColor = True
        '
        'ChkOrders
        '
        Me.ChkOrders.Location = New System.Drawing.Point(12, 44)
        Me.ChkOrders.Name = "ChkOrders"
        Me.ChkOrders.Size = New System.Drawing.Size(215, 22)
        Me.ChkOrders.TabIndex = 11
        Me.ChkOrders.Text = "Include Sales Orders"
        Me.ChkOrders.UseVisualStyleBackColor = True
        '
        'ChkClosed
        '
        Me.ChkClosed.Location = New System.Drawing.Point(12, 68)
        Me.ChkClosed.Name = "ChkClosed"
        Me.ChkClosed.Size = New System.Drawing.Size(215, 22)
        Me.ChkClosed.TabIndex = 12
        Me.ChkClosed.Text = "Closed Sales only"
        Me.ChkClosed.UseVisualStyleBackColor = True
        '
        'ChkZeroLines
        '
        Me.ChkZeroLines.Location = New System.Drawing.Point(12, 92)
        Me.ChkZeroLines.Name = "ChkZeroLines"
        Me.ChkZeroLines.Size = New System.Drawing.Size(215, 22)
        Me.ChkZeroLines.TabIndex = 13
        Me.ChkZeroLines.Text = "Include zero quantity lines"
        Me.ChkZeroLines.UseVisualStyleBackColor = True
        '
        'ChkConvert
        '
        Me.ChkConvert.Location = New System.Drawing.Point(12, 116)
        Me.ChkConvert.Name = "ChkConvert"
        Me.ChkConvert.Size = New System.Drawing.Size(215, 22)
        Me.ChkConvert.TabIndex = 14
        Me.ChkConvert.Text = "Convert to local currency"
        Me.ChkConvert.UseVisualStyleBackColor = True
        '
        'GrpGroup
        '
        Me.GrpGroup.Controls.Add(Me.OptNoGroup)
        Me.GrpGroup.Controls.Add(Me.OptFilterCustGroup)
        Me.GrpGroup.Controls.Add(Me.OptReportCustGroup)
        Me.GrpGroup.Controls.Add(Me.LblCustList)
        Me.GrpGroup.Controls.Add(Me.CmbCustList)
        Me.GrpGroup.Controls.Add(Me.ChkIdentifiers)
        Me.GrpGroup.Controls.Add(Me.ChkItemGroup)
        Me.GrpGroup.Controls.Add(Me.LblItemList)
        Me.GrpGroup.Controls.Add(Me.CmbItemList)
        Me.GrpGroup.Controls.Add(Me.ChkGroupTotals)
        Me.GrpGroup.Location = New System.Drawing.Point(264, 12)
        Me.GrpGroup.Name = "GrpGroup"
        Me.GrpGroup.Size = New System.Drawing.Size(240, 235)
        Me.GrpGroup.TabIndex = 15
        Me.GrpGroup.Text = "Groups"
        Me.GrpGroup.TabStop = False
        '
        'OptNoGroup
        '
        Me.OptNoGroup.Location = New System.Drawing.Point(12, 20)
        Me.OptNoGroup.Name = "OptNoGroup"
        Me.OptNoGroup.Size = New System.Drawing.Size(215, 22)
        Me.OptNoGroup.TabIndex = 16
        Me.OptNoGroup.Text = "No grouping"
        Me.OptNoGroup.UseVisualStyleBackColor = True
        '
        'OptFilterCustGroup
        '
        Me.OptFilterCustGroup.Location = New System.Drawing.Point(12, 44)
        Me.OptFilterCustGroup.Name = "OptFilterCustGroup"
        Me.OptFilterCustGroup.Size = New System.Drawing.Size(215, 22)
        Me.OptFilterCustGroup.TabIndex = 17
        Me.OptFilterCustGroup.Text = "Select by Customer Group"
        Me.OptFilterCustGroup.UseVisualStyleBackColor = True
        '
        'OptReportCustGroup
        '
        Me.OptReportCustGroup.Location = New System.Drawing.Point(12, 68)
        Me.OptReportCustGroup.Name = "OptReportCustGroup"
        Me.OptReportCustGroup.Size = New System.Drawing.Size(215, 22)
        Me.OptReportCustGroup.TabIndex = 18
        Me.OptReportCustGroup.Text = "Report by Customer Group"
        Me.OptReportCustGroup.UseVisualStyleBackColor = True
        '
        'LblCustList
        '
        Me.LblCustList.Location = New System.Drawing.Point(12, 96)
        Me.LblCustList.Name = "LblCustList"
        Me.LblCustList.Size = New System.Drawing.Size(80, 20)
        Me.LblCustList.TabIndex = 19
        Me.LblCustList.Text = "Customer Group"
        '
        'CmbCustList
        '
        Me.CmbCustList.Location = New System.Drawing.Point(95, 93)
        Me.CmbCustList.Name = "CmbCustList"
        Me.CmbCustList.Size = New System.Drawing.Size(135, 21)
        Me.CmbCustList.TabIndex = 20
        Me.CmbCustList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbCustList.FormattingEnabled = True
        '
        'ChkIdentifiers
        '
        Me.ChkIdentifiers.Location = New System.Drawing.Point(12, 120)
        Me.ChkIdentifiers.Name = "ChkIdentifiers"
        Me.ChkIdentifiers.Size = New System.Drawing.Size(220, 22)
        Me.ChkIdentifiers.TabIndex = 21
        Me.ChkIdentifiers.Text = "Use Identifiers as Customer Groups"
        Me.ChkIdentifiers.UseVisualStyleBackColor = True
        '
        'ChkItemGroup
        '
        Me.ChkItemGroup.Location = New System.Drawing.Point(12, 146)
        Me.ChkItemGroup.Name = "ChkItemGroup"
        Me.ChkItemGroup.Size = New System.Drawing.Size(220, 22)
        Me.ChkItemGroup.TabIndex = 22
        Me.ChkItemGroup.Text = "Report by Item Group"
        Me.ChkItemGroup.UseVisualStyleBackColor = True
        '
        'LblItemList
        '
        Me.LblItemList.Location = New System.Drawing.Point(12, 174)
        Me.LblItemList.Name = "LblItemList"
        Me.LblItemList.Size = New System.Drawing.Size(80, 20)
        Me.LblItemList.TabIndex = 23
        Me.LblItemList.Text = "Item Group"
        '
        'CmbItemList
        '
        Me.CmbItemList.Location = New System.Drawing.Point(95, 171)
        Me.CmbItemList.Name = "CmbItemList"
        Me.CmbItemList.Size = New System.Drawing.Size(135, 21)
        Me.CmbItemList.TabIndex = 24
        Me.CmbItemList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbItemList.FormattingEnabled = True
        '
        'ChkGroupTotals
        '
        Me.ChkGroupTotals.Location = New System.Drawing.Point(12, 200)
        Me.ChkGroupTotals.Name = "ChkGroupTotals"
        Me.ChkGroupTotals.Size = New System.Drawing.Size(220, 22)
        Me.ChkGroupTotals.TabIndex = 25
        Me.ChkGroupTotals.Text = "Group totals only"
        Me.ChkGroupTotals.UseVisualStyleBackColor = True
        '
        'GrpCustomer
        '
        Me.GrpCustomer.Controls.Add(Me.ChkShipAddr)
        Me.GrpCustomer.Controls.Add(Me.ChkDebtor)
        Me.GrpCustomer.Controls.Add(Me.ChkCardDetails)
        Me.GrpCustomer.Controls.Add(Me.LblAddress)
        Me.GrpCustomer.Controls.Add(Me.CmbAddress)
        Me.GrpCustomer.Location = New System.Drawing.Point(264, 255)
        Me.GrpCustomer.Name = "GrpCustomer"
        Me.GrpCustomer.Size = New System.Drawing.Size(240, 148)
        Me.GrpCustomer.TabIndex = 26
        Me.GrpCustomer.Text = "Customers"
        Me.GrpCustomer.TabStop = False
        '
        'ChkShipAddr
        '
        Me.ChkShipAddr.Location = New System.Drawing.Point(12, 20)
        Me.ChkShipAddr.Name = "ChkShipAddr"
        Me.ChkShipAddr.Size = New System.Drawing.Size(220, 22)
        Me.ChkShipAddr.TabIndex = 27
        Me.ChkShipAddr.Text = "Select by Shipping Address"
        Me.ChkShipAddr.UseVisualStyleBackColor = True
        '
        'ChkDebtor
        '
        Me.ChkDebtor.Location = New System.Drawing.Point(12, 44)
        Me.ChkDebtor.Name = "ChkDebtor"
        Me.ChkDebtor.Size = New System.Drawing.Size(220, 22)
        Me.ChkDebtor.TabIndex = 28
        Me.ChkDebtor.Text = "Show the Invoice Customer"
        Me.ChkDebtor.UseVisualStyleBackColor = True
        '
        'ChkCardDetails
        '
        Me.ChkCardDetails.Location = New System.Drawing.Point(12, 68)
        Me.ChkCardDetails.Name = "ChkCardDetails"
        Me.ChkCardDetails.Size = New System.Drawing.Size(220, 22)
        Me.ChkCardDetails.TabIndex = 29
        Me.ChkCardDetails.Text = "Show Customer address details"
        Me.ChkCardDetails.UseVisualStyleBackColor = True
        '
        'LblAddress
        '
        Me.LblAddress.Location = New System.Drawing.Point(12, 99)
        Me.LblAddress.Name = "LblAddress"
        Me.LblAddress.Size = New System.Drawing.Size(80, 20)
        Me.LblAddress.TabIndex = 30
        Me.LblAddress.Text = "Address"
        '
        'CmbAddress
        '
        Me.CmbAddress.Location = New System.Drawing.Point(95, 96)
        Me.CmbAddress.Name = "CmbAddress"
        Me.CmbAddress.Size = New System.Drawing.Size(135, 21)
        Me.CmbAddress.TabIndex = 31
        Me.CmbAddress.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAddress.FormattingEnabled = True
        '
        'GrpCols
        '
        Me.GrpCols.Controls.Add(Me.ChkInvNo)
        Me.GrpCols.Controls.Add(Me.ChkInvTotals)
        Me.GrpCols.Controls.Add(Me.ChkQty)
        Me.GrpCols.Controls.Add(Me.ChkPrice)
        Me.GrpCols.Controls.Add(Me.ChkSales)
        Me.GrpCols.Controls.Add(Me.ChkUnitSales)
        Me.GrpCols.Controls.Add(Me.OptMonth)
        Me.GrpCols.Controls.Add(Me.OptWeek)
        Me.GrpCols.Controls.Add(Me.ChkDeduction)
        Me.GrpCols.Location = New System.Drawing.Point(516, 12)
        Me.GrpCols.Name = "GrpCols"
        Me.GrpCols.Size = New System.Drawing.Size(230, 245)
        Me.GrpCols.TabIndex = 32
        Me.GrpCols.Text = "Columns"
        Me.GrpCols.TabStop = False
        '
        'ChkInvNo
        '
        Me.ChkInvNo.Location = New System.Drawing.Point(12, 20)
        Me.ChkInvNo.Name = "ChkInvNo"
        Me.ChkInvNo.Size = New System.Drawing.Size(210, 22)
        Me.ChkInvNo.TabIndex = 33
        Me.ChkInvNo.Text = "Invoice Number and Date"
        Me.ChkInvNo.UseVisualStyleBackColor = True
        '
        'ChkInvTotals
        '
        Me.ChkInvTotals.Location = New System.Drawing.Point(12, 44)
        Me.ChkInvTotals.Name = "ChkInvTotals"
        Me.ChkInvTotals.Size = New System.Drawing.Size(210, 22)
        Me.ChkInvTotals.TabIndex = 34
        Me.ChkInvTotals.Text = "Invoice Totals only"
        Me.ChkInvTotals.UseVisualStyleBackColor = True
        '
        'ChkQty
        '
        Me.ChkQty.Location = New System.Drawing.Point(12, 68)
        Me.ChkQty.Name = "ChkQty"
        Me.ChkQty.Size = New System.Drawing.Size(210, 22)
        Me.ChkQty.TabIndex = 35
        Me.ChkQty.Text = "Quantity"
        Me.ChkQty.UseVisualStyleBackColor = True
        '
        'ChkPrice
        '
        Me.ChkPrice.Location = New System.Drawing.Point(12, 92)
        Me.ChkPrice.Name = "ChkPrice"
        Me.ChkPrice.Size = New System.Drawing.Size(210, 22)
        Me.ChkPrice.TabIndex = 36
        Me.ChkPrice.Text = "Price"
        Me.ChkPrice.UseVisualStyleBackColor = True
        '
        'ChkSales
        '
        Me.ChkSales.Location = New System.Drawing.Point(12, 116)
        Me.ChkSales.Name = "ChkSales"
        Me.ChkSales.Size = New System.Drawing.Size(210, 22)
        Me.ChkSales.TabIndex = 37
        Me.ChkSales.Text = "Sales"
        Me.ChkSales.UseVisualStyleBackColor = True
        '
        'ChkUnitSales
        '
        Me.ChkUnitSales.Location = New System.Drawing.Point(12, 140)
        Me.ChkUnitSales.Name = "ChkUnitSales"
        Me.ChkUnitSales.Size = New System.Drawing.Size(210, 22)
        Me.ChkUnitSales.TabIndex = 38
        Me.ChkUnitSales.Text = "Units sold per period"
        Me.ChkUnitSales.UseVisualStyleBackColor = True
        '
        'OptMonth
        '
        Me.OptMonth.Location = New System.Drawing.Point(30, 164)
        Me.OptMonth.Name = "OptMonth"
        Me.OptMonth.Size = New System.Drawing.Size(90, 22)
        Me.OptMonth.TabIndex = 39
        Me.OptMonth.Text = "Month"
        Me.OptMonth.UseVisualStyleBackColor = True
        '
        'OptWeek
        '
        Me.OptWeek.Location = New System.Drawing.Point(125, 164)
        Me.OptWeek.Name = "OptWeek"
        Me.OptWeek.Size = New System.Drawing.Size(90, 22)
        Me.OptWeek.TabIndex = 40
        Me.OptWeek.Text = "Week"
        Me.OptWeek.UseVisualStyleBackColor = True
        '
        'ChkDeduction
        '
        Me.ChkDeduction.Location = New System.Drawing.Point(12, 194)
        Me.ChkDeduction.Name = "ChkDeduction"
        Me.ChkDeduction.Size = New System.Drawing.Size(210, 22)
        Me.ChkDeduction.TabIndex = 41
        Me.ChkDeduction.Text = "Deduction Format"
        Me.ChkDeduction.UseVisualStyleBackColor = True
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(516, 373)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(100, 30)
        Me.CmdCancel.TabIndex = 42
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(646, 373)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(100, 30)
        Me.CmdOK.TabIndex = 43
        Me.CmdOK.Text = "&OK"
        Me.CmdOK.UseVisualStyleBackColor = True
        '
        'FilterITSC
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(760, 420)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.GrpCols)
        Me.Controls.Add(Me.GrpCustomer)
        Me.Controls.Add(Me.GrpGroup)
        Me.Controls.Add(Me.GrpSales)
        Me.Controls.Add(Me.GrpCost)
        Me.Controls.Add(Me.GrpSort)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterITSC"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sales by Customer (With Item) Options"
        Me.GrpSort.ResumeLayout(False)
        Me.GrpSort.PerformLayout()
        Me.GrpCost.ResumeLayout(False)
        Me.GrpCost.PerformLayout()
        Me.GrpSales.ResumeLayout(False)
        Me.GrpSales.PerformLayout()
        Me.GrpGroup.ResumeLayout(False)
        Me.GrpGroup.PerformLayout()
        Me.GrpCustomer.ResumeLayout(False)
        Me.GrpCustomer.PerformLayout()
        Me.GrpCols.ResumeLayout(False)
        Me.GrpCols.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents GrpSort As System.Windows.Forms.GroupBox
    Public WithEvents OptSortName As System.Windows.Forms.RadioButton
    Public WithEvents OptSortCustItem As System.Windows.Forms.RadioButton
    Public WithEvents OptSortCustID As System.Windows.Forms.RadioButton
    Public WithEvents OptSortSales As System.Windows.Forms.RadioButton
    Public WithEvents GrpCost As System.Windows.Forms.GroupBox
    Public WithEvents OptAvCost As System.Windows.Forms.RadioButton
    Public WithEvents OptLastCost As System.Windows.Forms.RadioButton
    Public WithEvents OptStdCost As System.Windows.Forms.RadioButton
    Public WithEvents GrpSales As System.Windows.Forms.GroupBox
    Public WithEvents ChkInvoices As System.Windows.Forms.CheckBox
    Public WithEvents ChkOrders As System.Windows.Forms.CheckBox
    Public WithEvents ChkClosed As System.Windows.Forms.CheckBox
    Public WithEvents ChkZeroLines As System.Windows.Forms.CheckBox
    Public WithEvents ChkConvert As System.Windows.Forms.CheckBox
    Public WithEvents GrpGroup As System.Windows.Forms.GroupBox
    Public WithEvents OptNoGroup As System.Windows.Forms.RadioButton
    Public WithEvents OptFilterCustGroup As System.Windows.Forms.RadioButton
    Public WithEvents OptReportCustGroup As System.Windows.Forms.RadioButton
    Public WithEvents LblCustList As System.Windows.Forms.Label
    Public WithEvents CmbCustList As System.Windows.Forms.ComboBox
    Public WithEvents ChkIdentifiers As System.Windows.Forms.CheckBox
    Public WithEvents ChkItemGroup As System.Windows.Forms.CheckBox
    Public WithEvents LblItemList As System.Windows.Forms.Label
    Public WithEvents CmbItemList As System.Windows.Forms.ComboBox
    Public WithEvents ChkGroupTotals As System.Windows.Forms.CheckBox
    Public WithEvents GrpCustomer As System.Windows.Forms.GroupBox
    Public WithEvents ChkShipAddr As System.Windows.Forms.CheckBox
    Public WithEvents ChkDebtor As System.Windows.Forms.CheckBox
    Public WithEvents ChkCardDetails As System.Windows.Forms.CheckBox
    Public WithEvents LblAddress As System.Windows.Forms.Label
    Public WithEvents CmbAddress As System.Windows.Forms.ComboBox
    Public WithEvents GrpCols As System.Windows.Forms.GroupBox
    Public WithEvents ChkInvNo As System.Windows.Forms.CheckBox
    Public WithEvents ChkInvTotals As System.Windows.Forms.CheckBox
    Public WithEvents ChkQty As System.Windows.Forms.CheckBox
    Public WithEvents ChkPrice As System.Windows.Forms.CheckBox
    Public WithEvents ChkSales As System.Windows.Forms.CheckBox
    Public WithEvents ChkUnitSales As System.Windows.Forms.CheckBox
    Public WithEvents OptMonth As System.Windows.Forms.RadioButton
    Public WithEvents OptWeek As System.Windows.Forms.RadioButton
    Public WithEvents ChkDeduction As System.Windows.Forms.CheckBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOK As System.Windows.Forms.Button
End Class
