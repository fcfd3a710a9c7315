<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterLBLSkip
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
        Me.LblHeading = New System.Windows.Forms.Label()
        Me.LstItems = New System.Windows.Forms.CheckedListBox()
        Me.CmdAll = New System.Windows.Forms.Button()
        Me.CmdNone = New System.Windows.Forms.Button()
        Me.LblSel = New System.Windows.Forms.Label()
        Me.LblSkip = New System.Windows.Forms.Label()
        Me.NudSkip = New System.Windows.Forms.NumericUpDown()
        Me.LblPerItem = New System.Windows.Forms.Label()
        Me.NudPerItem = New System.Windows.Forms.NumericUpDown()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOK = New System.Windows.Forms.Button()
        CType(Me.NudSkip, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudPerItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblHeading
        '
        Me.LblHeading.Location = New System.Drawing.Point(12, 10)
        Me.LblHeading.Name = "LblHeading"
        Me.LblHeading.Size = New System.Drawing.Size(430, 20)
        Me.LblHeading.TabIndex = 0
        Me.LblHeading.Text = "Select the Items to label"
        '
        'LstItems
        '
        Me.LstItems.Location = New System.Drawing.Point(12, 35)
        Me.LstItems.Name = "LstItems"
        Me.LstItems.Size = New System.Drawing.Size(430, 300)
        Me.LstItems.TabIndex = 1
        Me.LstItems.CheckOnClick = True
        Me.LstItems.FormattingEnabled = True
        '
        'CmdAll
        '
        Me.CmdAll.Location = New System.Drawing.Point(12, 342)
        Me.CmdAll.Name = "CmdAll"
        Me.CmdAll.Size = New System.Drawing.Size(90, 26)
        Me.CmdAll.TabIndex = 2
        Me.CmdAll.Text = "Select All"
        Me.CmdAll.UseVisualStyleBackColor = True
        '
        'CmdNone
        '
        Me.CmdNone.Location = New System.Drawing.Point(110, 342)
        Me.CmdNone.Name = "CmdNone"
        Me.CmdNone.Size = New System.Drawing.Size(90, 26)
        Me.CmdNone.TabIndex = 3
        Me.CmdNone.Text = "Clear All"
        Me.CmdNone.UseVisualStyleBackColor = True
        '
        'LblSel
        '
        Me.LblSel.Location = New System.Drawing.Point(210, 347)
        Me.LblSel.Name = "LblSel"
        Me.LblSel.Size = New System.Drawing.Size(230, 20)
        Me.LblSel.TabIndex = 4
        Me.LblSel.Text = "No entries selected"
        '
        'LblSkip
        '
        Me.LblSkip.Location = New System.Drawing.Point(12, 382)
        Me.LblSkip.Name = "LblSkip"
        Me.LblSkip.Size = New System.Drawing.Size(200, 20)
        Me.LblSkip.TabIndex = 5
        Me.LblSkip.Text = "Labels to skip on the first sheet"
        '
        'NudSkip
        '
        Me.NudSkip.Location = New System.Drawing.Point(220, 380)
        Me.NudSkip.Name = "NudSkip"
        Me.NudSkip.Size = New System.Drawing.Size(60, 20)
        Me.NudSkip.TabIndex = 6
        Me.NudSkip.Maximum = New Decimal(New Integer() {74, 0, 0, 0})
        '
        'LblPerItem
        '
        Me.LblPerItem.Location = New System.Drawing.Point(12, 410)
        Me.LblPerItem.Name = "LblPerItem"
        Me.LblPerItem.Size = New System.Drawing.Size(200, 20)
        Me.LblPerItem.TabIndex = 7
        Me.LblPerItem.Text = "Labels for each Item"
        '
        'NudPerItem
        '
        Me.NudPerItem.Location = New System.Drawing.Point(220, 408)
        Me.NudPerItem.Name = "NudPerItem"
        Me.NudPerItem.Size = New System.Drawing.Size(60, 20)
        Me.NudPerItem.TabIndex = 8
        Me.NudPerItem.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.NudPerItem.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NudPerItem.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(12, 440)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(100, 30)
        Me.CmdCancel.TabIndex = 9
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(342, 440)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(100, 30)
        Me.CmdOK.TabIndex = 10
        Me.CmdOK.Text = "&OK"
        Me.CmdOK.UseVisualStyleBackColor = True
        '
        'FilterLBLSkip
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(460, 480)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.NudPerItem)
        Me.Controls.Add(Me.LblPerItem)
        Me.Controls.Add(Me.NudSkip)
        Me.Controls.Add(Me.LblSkip)
        Me.Controls.Add(Me.LblSel)
        Me.Controls.Add(Me.CmdNone)
        Me.Controls.Add(Me.CmdAll)
        Me.Controls.Add(Me.LstItems)
        Me.Controls.Add(Me.LblHeading)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterLBLSkip"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Inventory Item Labels"
        CType(Me.NudSkip, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudPerItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents LblHeading As System.Windows.Forms.Label
    Public WithEvents LstItems As System.Windows.Forms.CheckedListBox
    Public WithEvents CmdAll As System.Windows.Forms.Button
    Public WithEvents CmdNone As System.Windows.Forms.Button
    Public WithEvents LblSel As System.Windows.Forms.Label
    Public WithEvents LblSkip As System.Windows.Forms.Label
    Public WithEvents NudSkip As System.Windows.Forms.NumericUpDown
    Public WithEvents LblPerItem As System.Windows.Forms.Label
    Public WithEvents NudPerItem As System.Windows.Forms.NumericUpDown
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOK As System.Windows.Forms.Button
End Class
