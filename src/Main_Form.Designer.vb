<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main_Form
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_Form))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDiag = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.CdlPrint = New System.Windows.Forms.PrintDialog()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.CmdRptClose = New System.Windows.Forms.Button()
        Me.CmdExit = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.LblUser = New System.Windows.Forms.Label()
        Me.FrameReports = New System.Windows.Forms.GroupBox()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.Sample = New System.Windows.Forms.Button()
        Me.CmdSelect = New System.Windows.Forms.Button()
        Me.Notes = New System.Windows.Forms.Button()
        Me.DGReports = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Setup = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuCompInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuMyobFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrefs = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuReg = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrintSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuReports = New System.Windows.Forms.ToolStripMenuItem()
        Me.InventoryReportsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptInvAvail = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptItemDtls = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptLandedCost = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptLocations = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptReOrder = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptInvTransfer = New System.Windows.Forms.ToolStripMenuItem()
        Me.PurchasesReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptPurchCurrency = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptPurchItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptPurchDetail = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptPurchSummary = New System.Windows.Forms.ToolStripMenuItem()
        Me.SalesReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptSalesCurrency = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptSalesCustomerItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptSalesCustSP = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptSalesItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptSalesItemCustomer = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptSalesItemVolume = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptSalesOrderStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShippingReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptItemStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRptShipStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuConversions = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolConvertForeign = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToolPurchImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTooImportSales = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel4 = New System.Windows.Forms.StatusBarPanel()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.FrameMain = New System.Windows.Forms.GroupBox()
        Me.CmdReports = New System.Windows.Forms.Button()
        Me.CmdTools = New System.Windows.Forms.Button()
        Me.FrameTools = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CmdToolsSelect = New System.Windows.Forms.Button()
        Me.CmdToolNotes = New System.Windows.Forms.Button()
        Me.DGTools = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CDLSave = New System.Windows.Forms.SaveFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.MnuRptItemLbls = New System.Windows.Forms.ToolStripMenuItem()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.FrameReports.SuspendLayout()
        Me.Frame5.SuspendLayout()
        CType(Me.DGReports, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FrameMain.SuspendLayout()
        Me.FrameTools.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DGTools, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MnuHelp
        '
        Me.MnuHelp.Name = "MnuHelp"
        Me.MnuHelp.Size = New System.Drawing.Size(192, 22)
        Me.MnuHelp.Text = "Contents"
        '
        'Help
        '
        Me.Help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHelp, Me.MnuDiag, Me.MnuAbout})
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(44, 20)
        Me.Help.Text = "Help"
        '
        'MnuDiag
        '
        Me.MnuDiag.Name = "MnuDiag"
        Me.MnuDiag.Size = New System.Drawing.Size(192, 22)
        Me.MnuDiag.Text = "Diagnostics"
        '
        'MnuAbout
        '
        Me.MnuAbout.Name = "MnuAbout"
        Me.MnuAbout.Size = New System.Drawing.Size(192, 22)
        Me.MnuAbout.Text = "About Cargo Manager"
        '
        'CdlPrint
        '
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.CmdRptClose)
        Me.Frame3.Controls.Add(Me.CmdExit)
        Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(53, 347)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(645, 108)
        Me.Frame3.TabIndex = 11
        Me.Frame3.TabStop = False
        '
        'CmdRptClose
        '
        Me.CmdRptClose.BackColor = System.Drawing.SystemColors.Control
        Me.CmdRptClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdRptClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdRptClose.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdRptClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdRptClose.Location = New System.Drawing.Point(430, 41)
        Me.CmdRptClose.Name = "CmdRptClose"
        Me.CmdRptClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdRptClose.Size = New System.Drawing.Size(81, 37)
        Me.CmdRptClose.TabIndex = 21
        Me.CmdRptClose.Text = "Close"
        Me.CmdRptClose.UseVisualStyleBackColor = False
        Me.CmdRptClose.Visible = False
        '
        'CmdExit
        '
        Me.CmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.CmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdExit.ForeColor = System.Drawing.Color.Purple
        Me.CmdExit.Image = CType(resources.GetObject("CmdExit.Image"), System.Drawing.Image)
        Me.CmdExit.Location = New System.Drawing.Point(276, 26)
        Me.CmdExit.Name = "CmdExit"
        Me.CmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdExit.Size = New System.Drawing.Size(99, 65)
        Me.CmdExit.TabIndex = 6
        Me.CmdExit.Text = "&Exit"
        Me.CmdExit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdExit.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.LblUser)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(53, 35)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(645, 55)
        Me.Frame2.TabIndex = 9
        Me.Frame2.TabStop = False
        '
        'LblUser
        '
        Me.LblUser.BackColor = System.Drawing.SystemColors.Control
        Me.LblUser.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUser.ForeColor = System.Drawing.Color.DarkOrchid
        Me.LblUser.Location = New System.Drawing.Point(18, 15)
        Me.LblUser.Name = "LblUser"
        Me.LblUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblUser.Size = New System.Drawing.Size(604, 28)
        Me.LblUser.TabIndex = 1
        Me.LblUser.Text = "getting ready ..."
        '
        'FrameReports
        '
        Me.FrameReports.BackColor = System.Drawing.SystemColors.Control
        Me.FrameReports.Controls.Add(Me.Frame5)
        Me.FrameReports.Controls.Add(Me.DGReports)
        Me.FrameReports.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrameReports.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrameReports.Location = New System.Drawing.Point(5300, 106)
        Me.FrameReports.Name = "FrameReports"
        Me.FrameReports.Padding = New System.Windows.Forms.Padding(0)
        Me.FrameReports.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameReports.Size = New System.Drawing.Size(645, 231)
        Me.FrameReports.TabIndex = 10
        Me.FrameReports.TabStop = False
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.Sample)
        Me.Frame5.Controls.Add(Me.CmdSelect)
        Me.Frame5.Controls.Add(Me.Notes)
        Me.Frame5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(504, 28)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(105, 179)
        Me.Frame5.TabIndex = 33
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Options"
        '
        'Sample
        '
        Me.Sample.BackColor = System.Drawing.SystemColors.Control
        Me.Sample.Cursor = System.Windows.Forms.Cursors.Default
        Me.Sample.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Sample.Location = New System.Drawing.Point(15, 27)
        Me.Sample.Name = "Sample"
        Me.Sample.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sample.Size = New System.Drawing.Size(77, 28)
        Me.Sample.TabIndex = 12
        Me.Sample.Text = "Sample"
        Me.Sample.UseVisualStyleBackColor = False
        '
        'CmdSelect
        '
        Me.CmdSelect.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSelect.Location = New System.Drawing.Point(15, 80)
        Me.CmdSelect.Name = "CmdSelect"
        Me.CmdSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSelect.Size = New System.Drawing.Size(77, 28)
        Me.CmdSelect.TabIndex = 11
        Me.CmdSelect.Text = "Select"
        Me.CmdSelect.UseVisualStyleBackColor = False
        '
        'Notes
        '
        Me.Notes.BackColor = System.Drawing.SystemColors.Control
        Me.Notes.Cursor = System.Windows.Forms.Cursors.Default
        Me.Notes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Notes.Location = New System.Drawing.Point(15, 133)
        Me.Notes.Name = "Notes"
        Me.Notes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Notes.Size = New System.Drawing.Size(77, 28)
        Me.Notes.TabIndex = 10
        Me.Notes.Text = "Notes"
        Me.Notes.UseVisualStyleBackColor = False
        '
        'DGReports
        '
        Me.DGReports.AllowUserToAddRows = False
        Me.DGReports.AllowUserToDeleteRows = False
        Me.DGReports.AllowUserToResizeColumns = False
        Me.DGReports.AllowUserToResizeRows = False
        Me.DGReports.BackgroundColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGReports.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DGReports.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGReports.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGReports.DefaultCellStyle = DataGridViewCellStyle2
        Me.DGReports.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGReports.Location = New System.Drawing.Point(193, 46)
        Me.DGReports.Name = "DGReports"
        Me.DGReports.ReadOnly = True
        Me.DGReports.RowHeadersVisible = False
        Me.DGReports.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.LightCyan
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.DGReports.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DGReports.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DGReports.Size = New System.Drawing.Size(259, 143)
        Me.DGReports.TabIndex = 32
        '
        'Column1
        '
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column1.HeaderText = "AgriStat Reports"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.Column1.Width = 320
        '
        'Setup
        '
        Me.Setup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuCompInfo, Me.MnuMyobFile, Me.MnuPrefs, Me.MnuReg})
        Me.Setup.Name = "Setup"
        Me.Setup.Size = New System.Drawing.Size(49, 20)
        Me.Setup.Text = "Setup"
        '
        'MnuCompInfo
        '
        Me.MnuCompInfo.Name = "MnuCompInfo"
        Me.MnuCompInfo.Size = New System.Drawing.Size(192, 22)
        Me.MnuCompInfo.Text = "Company Information"
        '
        'MnuMyobFile
        '
        Me.MnuMyobFile.Name = "MnuMyobFile"
        Me.MnuMyobFile.Size = New System.Drawing.Size(192, 22)
        Me.MnuMyobFile.Text = "MYOB Connection"
        '
        'MnuPrefs
        '
        Me.MnuPrefs.Name = "MnuPrefs"
        Me.MnuPrefs.Size = New System.Drawing.Size(192, 22)
        Me.MnuPrefs.Text = "Preferences"
        '
        'MnuReg
        '
        Me.MnuReg.Name = "MnuReg"
        Me.MnuReg.Size = New System.Drawing.Size(192, 22)
        Me.MnuReg.Text = "Registration"
        '
        'MnuExit
        '
        Me.MnuExit.Name = "MnuExit"
        Me.MnuExit.Size = New System.Drawing.Size(132, 22)
        Me.MnuExit.Text = "Exit"
        '
        'MnuPrintSetup
        '
        Me.MnuPrintSetup.Name = "MnuPrintSetup"
        Me.MnuPrintSetup.Size = New System.Drawing.Size(132, 22)
        Me.MnuPrintSetup.Text = "Print Setup"
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(18, 18)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFile, Me.Setup, Me.MnuReports, Me.ToolsToolStripMenuItem, Me.Help})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(742, 24)
        Me.MainMenu1.TabIndex = 13
        '
        'MnuFile
        '
        Me.MnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFileOpen, Me.MnuPrintSetup, Me.MnuExit})
        Me.MnuFile.Name = "MnuFile"
        Me.MnuFile.Size = New System.Drawing.Size(37, 20)
        Me.MnuFile.Text = "File"
        '
        'MnuFileOpen
        '
        Me.MnuFileOpen.Name = "MnuFileOpen"
        Me.MnuFileOpen.Size = New System.Drawing.Size(132, 22)
        Me.MnuFileOpen.Text = "Open"
        '
        'MnuReports
        '
        Me.MnuReports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InventoryReportsToolStripMenuItem1, Me.PurchasesReportsToolStripMenuItem, Me.SalesReportsToolStripMenuItem, Me.ShippingReportsToolStripMenuItem})
        Me.MnuReports.Name = "MnuReports"
        Me.MnuReports.Size = New System.Drawing.Size(59, 20)
        Me.MnuReports.Text = "Reports"
        '
        'InventoryReportsToolStripMenuItem1
        '
        Me.InventoryReportsToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuRptInvAvail, Me.MnuRptItemDtls, Me.MnuRptLandedCost, Me.MnuRptLocations, Me.MnuRptReOrder, Me.MnuRptInvTransfer})
        Me.InventoryReportsToolStripMenuItem1.Name = "InventoryReportsToolStripMenuItem1"
        Me.InventoryReportsToolStripMenuItem1.Size = New System.Drawing.Size(180, 22)
        Me.InventoryReportsToolStripMenuItem1.Text = "Inventory Reports"
        '
        'MnuRptInvAvail
        '
        Me.MnuRptInvAvail.Name = "MnuRptInvAvail"
        Me.MnuRptInvAvail.Size = New System.Drawing.Size(222, 22)
        Me.MnuRptInvAvail.Text = "Inventory Availability"
        '
        'MnuRptItemDtls
        '
        Me.MnuRptItemDtls.Name = "MnuRptItemDtls"
        Me.MnuRptItemDtls.Size = New System.Drawing.Size(222, 22)
        Me.MnuRptItemDtls.Text = "Inventory Item Details"
        '
        'MnuRptLandedCost
        '
        Me.MnuRptLandedCost.Name = "MnuRptLandedCost"
        Me.MnuRptLandedCost.Size = New System.Drawing.Size(222, 22)
        Me.MnuRptLandedCost.Text = "Inventory Landed Costs"
        '
        'MnuRptLocations
        '
        Me.MnuRptLocations.Name = "MnuRptLocations"
        Me.MnuRptLocations.Size = New System.Drawing.Size(222, 22)
        Me.MnuRptLocations.Text = "Inventory Locations"
        '
        'MnuRptReOrder
        '
        Me.MnuRptReOrder.Name = "MnuRptReOrder"
        Me.MnuRptReOrder.Size = New System.Drawing.Size(222, 22)
        Me.MnuRptReOrder.Text = "Inventory ReOrders"
        '
        'MnuRptInvTransfer
        '
        Me.MnuRptInvTransfer.Name = "MnuRptInvTransfer"
        Me.MnuRptInvTransfer.Size = New System.Drawing.Size(222, 22)
        Me.MnuRptInvTransfer.Text = "Inventory Transfer Summary"
        '
        'PurchasesReportsToolStripMenuItem
        '
        Me.PurchasesReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuRptPurchCurrency, Me.MnuRptPurchItem, Me.MnuRptPurchDetail, Me.MnuRptPurchSummary})
        Me.PurchasesReportsToolStripMenuItem.Name = "PurchasesReportsToolStripMenuItem"
        Me.PurchasesReportsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.PurchasesReportsToolStripMenuItem.Text = "Purchases Reports"
        '
        'MnuRptPurchCurrency
        '
        Me.MnuRptPurchCurrency.Name = "MnuRptPurchCurrency"
        Me.MnuRptPurchCurrency.Size = New System.Drawing.Size(194, 22)
        Me.MnuRptPurchCurrency.Text = "Purchases By Currency"
        '
        'MnuRptPurchItem
        '
        Me.MnuRptPurchItem.Name = "MnuRptPurchItem"
        Me.MnuRptPurchItem.Size = New System.Drawing.Size(194, 22)
        Me.MnuRptPurchItem.Text = "Purchases By Item"
        '
        'MnuRptPurchDetail
        '
        Me.MnuRptPurchDetail.Name = "MnuRptPurchDetail"
        Me.MnuRptPurchDetail.Size = New System.Drawing.Size(194, 22)
        Me.MnuRptPurchDetail.Text = "Purchases Details"
        '
        'MnuRptPurchSummary
        '
        Me.MnuRptPurchSummary.Name = "MnuRptPurchSummary"
        Me.MnuRptPurchSummary.Size = New System.Drawing.Size(194, 22)
        Me.MnuRptPurchSummary.Text = "Purchases Summary"
        '
        'SalesReportsToolStripMenuItem
        '
        Me.SalesReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuRptSalesCurrency, Me.MnuRptSalesCustomerItem, Me.MnuRptSalesCustSP, Me.MnuRptSalesItem, Me.MnuRptSalesItemCustomer, Me.MnuRptSalesItemVolume, Me.MnuRptSalesOrderStatus})
        Me.SalesReportsToolStripMenuItem.Name = "SalesReportsToolStripMenuItem"
        Me.SalesReportsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.SalesReportsToolStripMenuItem.Text = "Sales Reports"
        '
        'MnuRptSalesCurrency
        '
        Me.MnuRptSalesCurrency.Name = "MnuRptSalesCurrency"
        Me.MnuRptSalesCurrency.Size = New System.Drawing.Size(272, 22)
        Me.MnuRptSalesCurrency.Text = "Sales By Currency"
        '
        'MnuRptSalesCustomerItem
        '
        Me.MnuRptSalesCustomerItem.Name = "MnuRptSalesCustomerItem"
        Me.MnuRptSalesCustomerItem.Size = New System.Drawing.Size(272, 22)
        Me.MnuRptSalesCustomerItem.Text = "Sales by Customer (With Item)"
        '
        'MnuRptSalesCustSP
        '
        Me.MnuRptSalesCustSP.Name = "MnuRptSalesCustSP"
        Me.MnuRptSalesCustSP.Size = New System.Drawing.Size(272, 22)
        Me.MnuRptSalesCustSP.Text = "Sales by Customer (With Salesperson)"
        '
        'MnuRptSalesItem
        '
        Me.MnuRptSalesItem.Name = "MnuRptSalesItem"
        Me.MnuRptSalesItem.Size = New System.Drawing.Size(272, 22)
        Me.MnuRptSalesItem.Text = "Sales By Item"
        '
        'MnuRptSalesItemCustomer
        '
        Me.MnuRptSalesItemCustomer.Name = "MnuRptSalesItemCustomer"
        Me.MnuRptSalesItemCustomer.Size = New System.Drawing.Size(272, 22)
        Me.MnuRptSalesItemCustomer.Text = "Sales by Item (With Customer)"
        '
        'MnuRptSalesItemVolume
        '
        Me.MnuRptSalesItemVolume.Name = "MnuRptSalesItemVolume"
        Me.MnuRptSalesItemVolume.Size = New System.Drawing.Size(272, 22)
        Me.MnuRptSalesItemVolume.Text = "Sales By Item (With Volumes)"
        '
        'MnuRptSalesOrderStatus
        '
        Me.MnuRptSalesOrderStatus.Name = "MnuRptSalesOrderStatus"
        Me.MnuRptSalesOrderStatus.Size = New System.Drawing.Size(272, 22)
        Me.MnuRptSalesOrderStatus.Text = "Sales Order Status"
        '
        'ShippingReportsToolStripMenuItem
        '
        Me.ShippingReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuRptItemStatus, Me.MnuRptShipStatus})
        Me.ShippingReportsToolStripMenuItem.Name = "ShippingReportsToolStripMenuItem"
        Me.ShippingReportsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ShippingReportsToolStripMenuItem.Text = "Shipping Reports"
        '
        'MnuRptItemStatus
        '
        Me.MnuRptItemStatus.Name = "MnuRptItemStatus"
        Me.MnuRptItemStatus.Size = New System.Drawing.Size(196, 22)
        Me.MnuRptItemStatus.Text = "Shipping Item Status"
        '
        'MnuRptShipStatus
        '
        Me.MnuRptShipStatus.Name = "MnuRptShipStatus"
        Me.MnuRptShipStatus.Size = New System.Drawing.Size(196, 22)
        Me.MnuRptShipStatus.Text = "Shipping Record Status"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuConversions, Me.MnuToolConvertForeign, Me.MnuToolPurchImport, Me.MnuTooImportSales, Me.MnuRptItemLbls})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'MnuConversions
        '
        Me.MnuConversions.Name = "MnuConversions"
        Me.MnuConversions.Size = New System.Drawing.Size(201, 22)
        Me.MnuConversions.Text = "Conversions"
        '
        'MnuToolConvertForeign
        '
        Me.MnuToolConvertForeign.Name = "MnuToolConvertForeign"
        Me.MnuToolConvertForeign.Size = New System.Drawing.Size(201, 22)
        Me.MnuToolConvertForeign.Text = "Convert Foreign Values"
        '
        'MnuToolPurchImport
        '
        Me.MnuToolPurchImport.Name = "MnuToolPurchImport"
        Me.MnuToolPurchImport.Size = New System.Drawing.Size(201, 22)
        Me.MnuToolPurchImport.Text = "Create a Purchase Order"
        '
        'MnuTooImportSales
        '
        Me.MnuTooImportSales.Name = "MnuTooImportSales"
        Me.MnuTooImportSales.Size = New System.Drawing.Size(201, 22)
        Me.MnuTooImportSales.Text = "Import Prior Sales"
        '
        'StatusBar1
        '
        Me.StatusBar1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusBar1.Location = New System.Drawing.Point(0, 483)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2, Me.StatusBarPanel3, Me.StatusBarPanel4})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(742, 25)
        Me.StatusBar1.SizingGrip = False
        Me.StatusBar1.TabIndex = 33
        Me.StatusBar1.Text = "StatusBar1"
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 250
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 300
        '
        'StatusBarPanel3
        '
        Me.StatusBarPanel3.Name = "StatusBarPanel3"
        Me.StatusBarPanel3.Text = "Date"
        Me.StatusBarPanel3.Width = 120
        '
        'StatusBarPanel4
        '
        Me.StatusBarPanel4.Name = "StatusBarPanel4"
        Me.StatusBarPanel4.Text = "Time"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "E:\VB-MyProgsVBNet\Sidekick Two\bin\SHReports.chm"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'FrameMain
        '
        Me.FrameMain.BackColor = System.Drawing.SystemColors.Control
        Me.FrameMain.Controls.Add(Me.CmdReports)
        Me.FrameMain.Controls.Add(Me.CmdTools)
        Me.FrameMain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrameMain.Location = New System.Drawing.Point(53, 106)
        Me.FrameMain.Name = "FrameMain"
        Me.FrameMain.Padding = New System.Windows.Forms.Padding(0)
        Me.FrameMain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameMain.Size = New System.Drawing.Size(645, 231)
        Me.FrameMain.TabIndex = 34
        Me.FrameMain.TabStop = False
        '
        'CmdReports
        '
        Me.CmdReports.BackColor = System.Drawing.SystemColors.Control
        Me.CmdReports.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdReports.ForeColor = System.Drawing.Color.Purple
        Me.CmdReports.Image = CType(resources.GetObject("CmdReports.Image"), System.Drawing.Image)
        Me.CmdReports.Location = New System.Drawing.Point(178, 61)
        Me.CmdReports.Name = "CmdReports"
        Me.CmdReports.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdReports.Size = New System.Drawing.Size(99, 65)
        Me.CmdReports.TabIndex = 11
        Me.CmdReports.Text = "&Reports"
        Me.CmdReports.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdReports.UseVisualStyleBackColor = False
        '
        'CmdTools
        '
        Me.CmdTools.BackColor = System.Drawing.SystemColors.Control
        Me.CmdTools.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdTools.ForeColor = System.Drawing.Color.Purple
        Me.CmdTools.Image = CType(resources.GetObject("CmdTools.Image"), System.Drawing.Image)
        Me.CmdTools.Location = New System.Drawing.Point(384, 61)
        Me.CmdTools.Name = "CmdTools"
        Me.CmdTools.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdTools.Size = New System.Drawing.Size(99, 65)
        Me.CmdTools.TabIndex = 10
        Me.CmdTools.Text = "&Tools"
        Me.CmdTools.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdTools.UseVisualStyleBackColor = False
        '
        'FrameTools
        '
        Me.FrameTools.BackColor = System.Drawing.SystemColors.Control
        Me.FrameTools.Controls.Add(Me.GroupBox2)
        Me.FrameTools.Controls.Add(Me.DGTools)
        Me.FrameTools.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrameTools.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrameTools.Location = New System.Drawing.Point(5300, 106)
        Me.FrameTools.Name = "FrameTools"
        Me.FrameTools.Padding = New System.Windows.Forms.Padding(0)
        Me.FrameTools.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameTools.Size = New System.Drawing.Size(645, 231)
        Me.FrameTools.TabIndex = 35
        Me.FrameTools.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.CmdToolsSelect)
        Me.GroupBox2.Controls.Add(Me.CmdToolNotes)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(502, 46)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(105, 138)
        Me.GroupBox2.TabIndex = 33
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Options"
        '
        'CmdToolsSelect
        '
        Me.CmdToolsSelect.BackColor = System.Drawing.SystemColors.Control
        Me.CmdToolsSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdToolsSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdToolsSelect.Location = New System.Drawing.Point(16, 34)
        Me.CmdToolsSelect.Name = "CmdToolsSelect"
        Me.CmdToolsSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdToolsSelect.Size = New System.Drawing.Size(77, 28)
        Me.CmdToolsSelect.TabIndex = 11
        Me.CmdToolsSelect.Text = "Select"
        Me.CmdToolsSelect.UseVisualStyleBackColor = False
        '
        'CmdToolNotes
        '
        Me.CmdToolNotes.BackColor = System.Drawing.SystemColors.Control
        Me.CmdToolNotes.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdToolNotes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdToolNotes.Location = New System.Drawing.Point(16, 87)
        Me.CmdToolNotes.Name = "CmdToolNotes"
        Me.CmdToolNotes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdToolNotes.Size = New System.Drawing.Size(77, 28)
        Me.CmdToolNotes.TabIndex = 10
        Me.CmdToolNotes.Text = "Notes"
        Me.CmdToolNotes.UseVisualStyleBackColor = False
        '
        'DGTools
        '
        Me.DGTools.AllowUserToAddRows = False
        Me.DGTools.AllowUserToDeleteRows = False
        Me.DGTools.AllowUserToResizeColumns = False
        Me.DGTools.AllowUserToResizeRows = False
        Me.DGTools.BackgroundColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGTools.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DGTools.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGTools.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGTools.DefaultCellStyle = DataGridViewCellStyle6
        Me.DGTools.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGTools.Location = New System.Drawing.Point(193, 46)
        Me.DGTools.Name = "DGTools"
        Me.DGTools.ReadOnly = True
        Me.DGTools.RowHeadersVisible = False
        Me.DGTools.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.Color.LightCyan
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.Black
        Me.DGTools.RowsDefaultCellStyle = DataGridViewCellStyle7
        Me.DGTools.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DGTools.Size = New System.Drawing.Size(259, 143)
        Me.DGTools.TabIndex = 32
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle8.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle8
        Me.DataGridViewTextBoxColumn1.HeaderText = "AgriStat Tools"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn1.Width = 320
        '
        'CDLSave
        '
        '
        'SaveFileDialog1
        '
        '
        'MnuRptItemLbls
        '
        Me.MnuRptItemLbls.Name = "MnuRptItemLbls"
        Me.MnuRptItemLbls.Size = New System.Drawing.Size(201, 22)
        Me.MnuRptItemLbls.Text = "Inventory Item Labels"
        '
        'Main_Form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdExit
        Me.ClientSize = New System.Drawing.Size(742, 508)
        Me.Controls.Add(Me.FrameTools)
        Me.Controls.Add(Me.FrameMain)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.FrameReports)
        Me.Controls.Add(Me.MainMenu1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "Main_Form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cargo Manager for MYOB"
        Me.Frame3.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.FrameReports.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        CType(Me.DGReports, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrameMain.ResumeLayout(False)
        Me.FrameTools.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.DGTools, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents MnuHelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuDiag As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuAbout As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents CdlPrint As System.Windows.Forms.PrintDialog
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents CmdExit As System.Windows.Forms.Button
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents LblUser As System.Windows.Forms.Label
    Public WithEvents FrameReports As System.Windows.Forms.GroupBox
    Public WithEvents Setup As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuCompInfo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuMyobFile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrefs As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuReg As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuExit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrintSetup As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents MnuFile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuReports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel4 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents DGReports As System.Windows.Forms.DataGridView
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents Sample As System.Windows.Forms.Button
    Public WithEvents CmdSelect As System.Windows.Forms.Button
    Public WithEvents Notes As System.Windows.Forms.Button
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents FrameMain As System.Windows.Forms.GroupBox
    Public WithEvents CmdRptClose As System.Windows.Forms.Button
    Public WithEvents FrameTools As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents CmdToolsSelect As System.Windows.Forms.Button
    Public WithEvents CmdToolNotes As System.Windows.Forms.Button
    Friend WithEvents DGTools As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents CmdReports As System.Windows.Forms.Button
    Public WithEvents CmdTools As System.Windows.Forms.Button
    Friend WithEvents MnuConversions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CDLSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MnuToolConvertForeign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuToolPurchImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTooImportSales As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InventoryReportsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptInvAvail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptItemDtls As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptLandedCost As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptReOrder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PurchasesReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptPurchCurrency As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptPurchItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptPurchDetail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptPurchSummary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SalesReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptSalesCustomerItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptSalesCurrency As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShippingReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptShipStatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptSalesItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptSalesItemCustomer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptSalesItemVolume As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptLocations As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptSalesCustSP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptSalesOrderStatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptInvTransfer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptItemStatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRptItemLbls As System.Windows.Forms.ToolStripMenuItem
End Class
