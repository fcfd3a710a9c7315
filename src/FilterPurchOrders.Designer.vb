<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterPurchOrders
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
        Me.PnlStep1 = New System.Windows.Forms.Panel()
        Me.LblFile = New System.Windows.Forms.Label()
        Me.TxtFile = New System.Windows.Forms.TextBox()
        Me.CmdBrowse = New System.Windows.Forms.Button()
        Me.LblSupplier = New System.Windows.Forms.Label()
        Me.CmbSupplier = New System.Windows.Forms.ComboBox()
        Me.LblDate = New System.Windows.Forms.Label()
        Me.DtpOrderDate = New System.Windows.Forms.DateTimePicker()
        Me.LblPONbr = New System.Windows.Forms.Label()
        Me.TxtPONbr = New System.Windows.Forms.TextBox()
        Me.LblSupplNbr = New System.Windows.Forms.Label()
        Me.TxtSupplNbr = New System.Windows.Forms.TextBox()
        Me.LblComment = New System.Windows.Forms.Label()
        Me.TxtComment = New System.Windows.Forms.TextBox()
        Me.LblBarCode = New System.Windows.Forms.Label()
        Me.CmbBarCode = New System.Windows.Forms.ComboBox()
        Me.ChkReport = New System.Windows.Forms.CheckBox()
        Me.ChkFormPrice = New System.Windows.Forms.CheckBox()
        Me.ChkUpdate = New System.Windows.Forms.CheckBox()
        Me.PnlStep2 = New System.Windows.Forms.Panel()
        Me.LblSummary = New System.Windows.Forms.Label()
        Me.LblLocation = New System.Windows.Forms.Label()
        Me.CmbLocation = New System.Windows.Forms.ComboBox()
        Me.LblCategory = New System.Windows.Forms.Label()
        Me.CmbCategory = New System.Windows.Forms.ComboBox()
        Me.ChkUpdate2 = New System.Windows.Forms.CheckBox()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.PnlStep1.SuspendLayout()
        Me.PnlStep2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlStep1
        '
        Me.PnlStep1.Controls.Add(Me.LblFile)
        Me.PnlStep1.Controls.Add(Me.TxtFile)
        Me.PnlStep1.Controls.Add(Me.CmdBrowse)
        Me.PnlStep1.Controls.Add(Me.LblSupplier)
        Me.PnlStep1.Controls.Add(Me.CmbSupplier)
        Me.PnlStep1.Controls.Add(Me.LblDate)
        Me.PnlStep1.Controls.Add(Me.DtpOrderDate)
        Me.PnlStep1.Controls.Add(Me.LblPONbr)
        Me.PnlStep1.Controls.Add(Me.TxtPONbr)
        Me.PnlStep1.Controls.Add(Me.LblSupplNbr)
        Me.PnlStep1.Controls.Add(Me.TxtSupplNbr)
        Me.PnlStep1.Controls.Add(Me.LblComment)
        Me.PnlStep1.Controls.Add(Me.TxtComment)
        Me.PnlStep1.Controls.Add(Me.LblBarCode)
        Me.PnlStep1.Controls.Add(Me.CmbBarCode)
        Me.PnlStep1.Controls.Add(Me.ChkReport)
        Me.PnlStep1.Controls.Add(Me.ChkFormPrice)
        Me.PnlStep1.Controls.Add(Me.ChkUpdate)
        Me.PnlStep1.Location = New System.Drawing.Point(0, 0)
        Me.PnlStep1.Name = "PnlStep1"
        Me.PnlStep1.Size = New System.Drawing.Size(560, 330)
        Me.PnlStep1.TabIndex = 0
        '
        'LblFile
        '
        Me.LblFile.Location = New System.Drawing.Point(12, 15)
        Me.LblFile.Name = "LblFile"
        Me.LblFile.Size = New System.Drawing.Size(125, 20)
        Me.LblFile.TabIndex = 1
        Me.LblFile.Text = "Supplier Order file"
        '
        'TxtFile
        '
        Me.TxtFile.Location = New System.Drawing.Point(140, 12)
        Me.TxtFile.Name = "TxtFile"
        Me.TxtFile.Size = New System.Drawing.Size(320, 20)
        Me.TxtFile.TabIndex = 2
        '
        'CmdBrowse
        '
        Me.CmdBrowse.Location = New System.Drawing.Point(470, 10)
        Me.CmdBrowse.Name = "CmdBrowse"
        Me.CmdBrowse.Size = New System.Drawing.Size(75, 24)
        Me.CmdBrowse.TabIndex = 3
        Me.CmdBrowse.Text = "Browse..."
        Me.CmdBrowse.UseVisualStyleBackColor = True
        '
        'LblSupplier
        '
        Me.LblSupplier.Location = New System.Drawing.Point(12, 45)
        Me.LblSupplier.Name = "LblSupplier"
        Me.LblSupplier.Size = New System.Drawing.Size(125, 20)
        Me.LblSupplier.TabIndex = 4
        Me.LblSupplier.Text = "Supplier"
        '
        'CmbSupplier
        '
        Me.CmbSupplier.Location = New System.Drawing.Point(140, 42)
        Me.CmbSupplier.Name = "CmbSupplier"
        Me.CmbSupplier.Size = New System.Drawing.Size(320, 21)
        Me.CmbSupplier.TabIndex = 5
        Me.CmbSupplier.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbSupplier.FormattingEnabled = True
        '
        'LblDate
        '
        Me.LblDate.Location = New System.Drawing.Point(12, 75)
        Me.LblDate.Name = "LblDate"
        Me.LblDate.Size = New System.Drawing.Size(125, 20)
        Me.LblDate.TabIndex = 6
        Me.LblDate.Text = "Order Date"
        '
        'DtpOrderDate
        '
        Me.DtpOrderDate.Location = New System.Drawing.Point(140, 72)
        Me.DtpOrderDate.Name = "DtpOrderDate"
        Me.DtpOrderDate.Size = New System.Drawing.Size(120, 20)
        Me.DtpOrderDate.TabIndex = 7
        Me.DtpOrderDate.CustomFormat = "dd/MM/yyyy"
        Me.DtpOrderDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        '
        'LblPONbr
        '
        Me.LblPONbr.Location = New System.Drawing.Point(12, 105)
        Me.LblPONbr.Name = "LblPONbr"
        Me.LblPONbr.Size = New System.Drawing.Size(125, 20)
        Me.LblPONbr.TabIndex = 8
        Me.LblPONbr.Text = "Purchase Order No"
        '
        'TxtPONbr
        '
        Me.TxtPONbr.Location = New System.Drawing.Point(140, 102)
        Me.TxtPONbr.Name = "TxtPONbr"
        Me.TxtPONbr.Size = New System.Drawing.Size(150, 20)
        Me.TxtPONbr.TabIndex = 9
        '
        'LblSupplNbr
        '
        Me.LblSupplNbr.Location = New System.Drawing.Point(12, 135)
        Me.LblSupplNbr.Name = "LblSupplNbr"
        Me.LblSupplNbr.Size = New System.Drawing.Size(125, 20)
        Me.LblSupplNbr.TabIndex = 10
        Me.LblSupplNbr.Text = "Supplier's Order No"
        '
        'TxtSupplNbr
        '
        Me.TxtSupplNbr.Location = New System.Drawing.Point(140, 132)
        Me.TxtSupplNbr.Name = "TxtSupplNbr"
        Me.TxtSupplNbr.Size = New System.Drawing.Size(150, 20)
        Me.TxtSupplNbr.TabIndex = 11
        '
        'LblComment
        '
        Me.LblComment.Location = New System.Drawing.Point(12, 165)
        Me.LblComment.Name = "LblComment"
        Me.LblComment.Size = New System.Drawing.Size(125, 20)
        Me.LblComment.TabIndex = 12
        Me.LblComment.Text = "Comment"
        '
        'TxtComment
        '
        Me.TxtComment.Location = New System.Drawing.Point(140, 162)
        Me.TxtComment.Name = "TxtComment"
        Me.TxtComment.Size = New System.Drawing.Size(400, 20)
        Me.TxtComment.TabIndex = 13
        '
        'LblBarCode
        '
        Me.LblBarCode.Location = New System.Drawing.Point(12, 195)
        Me.LblBarCode.Name = "LblBarCode"
        Me.LblBarCode.Size = New System.Drawing.Size(125, 20)
        Me.LblBarCode.TabIndex = 14
        Me.LblBarCode.Text = "Barcode field"
        '
        'CmbBarCode
        '
        Me.CmbBarCode.Location = New System.Drawing.Point(140, 192)
        Me.CmbBarCode.Name = "CmbBarCode"
        Me.CmbBarCode.Size = New System.Drawing.Size(150, 21)
        Me.CmbBarCode.TabIndex = 15
        Me.CmbBarCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbBarCode.FormattingEnabled = True
        '
        'ChkReport
        '
        Me.ChkReport.Location = New System.Drawing.Point(140, 225)
        Me.ChkReport.Name = "ChkReport"
        Me.ChkReport.Size = New System.Drawing.Size(300, 22)
        Me.ChkReport.TabIndex = 16
        Me.ChkReport.Text = "Produce a Report"
        Me.ChkReport.UseVisualStyleBackColor = True
        '
        'ChkFormPrice
        '
        Me.ChkFormPrice.Location = New System.Drawing.Point(140, 250)
        Me.ChkFormPrice.Name = "ChkFormPrice"
        Me.ChkFormPrice.Size = New System.Drawing.Size(300, 22)
        Me.ChkFormPrice.TabIndex = 17
        Me.ChkFormPrice.Text = "Use the Prices in the Order file"
        Me.ChkFormPrice.UseVisualStyleBackColor = True
        '
        'ChkUpdate
        '
        Me.ChkUpdate.Location = New System.Drawing.Point(140, 275)
        Me.ChkUpdate.Name = "ChkUpdate"
        Me.ChkUpdate.Size = New System.Drawing.Size(300, 22)
        Me.ChkUpdate.TabIndex = 18
        Me.ChkUpdate.Text = "Create the Purchase Order in MYOB"
        Me.ChkUpdate.UseVisualStyleBackColor = True
        '
        'PnlStep2
        '
        Me.PnlStep2.Controls.Add(Me.LblSummary)
        Me.PnlStep2.Controls.Add(Me.LblLocation)
        Me.PnlStep2.Controls.Add(Me.CmbLocation)
        Me.PnlStep2.Controls.Add(Me.LblCategory)
        Me.PnlStep2.Controls.Add(Me.CmbCategory)
        Me.PnlStep2.Controls.Add(Me.ChkUpdate2)
        Me.PnlStep2.Location = New System.Drawing.Point(0, 0)
        Me.PnlStep2.Name = "PnlStep2"
        Me.PnlStep2.Size = New System.Drawing.Size(560, 330)
        Me.PnlStep2.TabIndex = 19
        '
        'LblSummary
        '
        Me.LblSummary.Location = New System.Drawing.Point(12, 15)
        Me.LblSummary.Name = "LblSummary"
        Me.LblSummary.Size = New System.Drawing.Size(530, 80)
        Me.LblSummary.TabIndex = 20
        Me.LblSummary.Text = ""
        '
        'LblLocation
        '
        Me.LblLocation.Location = New System.Drawing.Point(12, 110)
        Me.LblLocation.Name = "LblLocation"
        Me.LblLocation.Size = New System.Drawing.Size(125, 20)
        Me.LblLocation.TabIndex = 21
        Me.LblLocation.Text = "Location"
        '
        'CmbLocation
        '
        Me.CmbLocation.Location = New System.Drawing.Point(140, 107)
        Me.CmbLocation.Name = "CmbLocation"
        Me.CmbLocation.Size = New System.Drawing.Size(250, 21)
        Me.CmbLocation.TabIndex = 22
        Me.CmbLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbLocation.FormattingEnabled = True
        '
        'LblCategory
        '
        Me.LblCategory.Location = New System.Drawing.Point(12, 140)
        Me.LblCategory.Name = "LblCategory"
        Me.LblCategory.Size = New System.Drawing.Size(125, 20)
        Me.LblCategory.TabIndex = 23
        Me.LblCategory.Text = "Category"
        '
        'CmbCategory
        '
        Me.CmbCategory.Location = New System.Drawing.Point(140, 137)
        Me.CmbCategory.Name = "CmbCategory"
        Me.CmbCategory.Size = New System.Drawing.Size(250, 21)
        Me.CmbCategory.TabIndex = 24
        Me.CmbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbCategory.FormattingEnabled = True
        '
        'ChkUpdate2
        '
        Me.ChkUpdate2.Location = New System.Drawing.Point(140, 175)
        Me.ChkUpdate2.Name = "ChkUpdate2"
        Me.ChkUpdate2.Size = New System.Drawing.Size(300, 22)
        Me.ChkUpdate2.TabIndex = 25
        Me.ChkUpdate2.Text = "Create the Purchase Order in MYOB"
        Me.ChkUpdate2.UseVisualStyleBackColor = True
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(12, 340)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(100, 30)
        Me.CmdCancel.TabIndex = 26
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(445, 340)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(100, 30)
        Me.CmdOK.TabIndex = 27
        Me.CmdOK.Text = "&OK"
        Me.CmdOK.UseVisualStyleBackColor = True
        '
        'FilterPurchOrders
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(560, 380)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.PnlStep2)
        Me.Controls.Add(Me.PnlStep1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterPurchOrders"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create a Purchase Order"
        Me.PnlStep1.ResumeLayout(False)
        Me.PnlStep1.PerformLayout()
        Me.PnlStep2.ResumeLayout(False)
        Me.PnlStep2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents PnlStep1 As System.Windows.Forms.Panel
    Public WithEvents LblFile As System.Windows.Forms.Label
    Public WithEvents TxtFile As System.Windows.Forms.TextBox
    Public WithEvents CmdBrowse As System.Windows.Forms.Button
    Public WithEvents LblSupplier As System.Windows.Forms.Label
    Public WithEvents CmbSupplier As System.Windows.Forms.ComboBox
    Public WithEvents LblDate As System.Windows.Forms.Label
    Public WithEvents DtpOrderDate As System.Windows.Forms.DateTimePicker
    Public WithEvents LblPONbr As System.Windows.Forms.Label
    Public WithEvents TxtPONbr As System.Windows.Forms.TextBox
    Public WithEvents LblSupplNbr As System.Windows.Forms.Label
    Public WithEvents TxtSupplNbr As System.Windows.Forms.TextBox
    Public WithEvents LblComment As System.Windows.Forms.Label
    Public WithEvents TxtComment As System.Windows.Forms.TextBox
    Public WithEvents LblBarCode As System.Windows.Forms.Label
    Public WithEvents CmbBarCode As System.Windows.Forms.ComboBox
    Public WithEvents ChkReport As System.Windows.Forms.CheckBox
    Public WithEvents ChkFormPrice As System.Windows.Forms.CheckBox
    Public WithEvents ChkUpdate As System.Windows.Forms.CheckBox
    Public WithEvents PnlStep2 As System.Windows.Forms.Panel
    Public WithEvents LblSummary As System.Windows.Forms.Label
    Public WithEvents LblLocation As System.Windows.Forms.Label
    Public WithEvents CmbLocation As System.Windows.Forms.ComboBox
    Public WithEvents LblCategory As System.Windows.Forms.Label
    Public WithEvents CmbCategory As System.Windows.Forms.ComboBox
    Public WithEvents ChkUpdate2 As System.Windows.Forms.CheckBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOK As System.Windows.Forms.Button
End Class
