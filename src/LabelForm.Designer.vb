<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LabelForm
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
        Me.CapFormat = New System.Windows.Forms.Label()
        Me.CmbFormat = New System.Windows.Forms.ComboBox()
        Me.CapName = New System.Windows.Forms.Label()
        Me.TxtName = New System.Windows.Forms.TextBox()
        Me.CapAcross = New System.Windows.Forms.Label()
        Me.NudAcross = New System.Windows.Forms.NumericUpDown()
        Me.CapDown = New System.Windows.Forms.Label()
        Me.NudDown = New System.Windows.Forms.NumericUpDown()
        Me.CapTopMargin = New System.Windows.Forms.Label()
        Me.TxtTopMargin = New System.Windows.Forms.TextBox()
        Me.CapLeftMargin = New System.Windows.Forms.Label()
        Me.TxtLeftMargin = New System.Windows.Forms.TextBox()
        Me.CapWidth = New System.Windows.Forms.Label()
        Me.TxtWidth = New System.Windows.Forms.TextBox()
        Me.CapHeight = New System.Windows.Forms.Label()
        Me.TxtHeight = New System.Windows.Forms.TextBox()
        Me.CapFont = New System.Windows.Forms.Label()
        Me.NudFont = New System.Windows.Forms.NumericUpDown()
        Me.ChkBold = New System.Windows.Forms.CheckBox()
        Me.GrpOrient = New System.Windows.Forms.GroupBox()
        Me.OptPortrait = New System.Windows.Forms.RadioButton()
        Me.OptLandscape = New System.Windows.Forms.RadioButton()
        Me.ChkPrint = New System.Windows.Forms.CheckBox()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOK = New System.Windows.Forms.Button()
        CType(Me.NudAcross, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudFont, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpOrient.SuspendLayout()
        Me.SuspendLayout()
        '
        'CapFormat
        '
        Me.CapFormat.Location = New System.Drawing.Point(12, 15)
        Me.CapFormat.Name = "CapFormat"
        Me.CapFormat.Size = New System.Drawing.Size(125, 20)
        Me.CapFormat.TabIndex = 0
        Me.CapFormat.Text = "Label Format"
        '
        'CmbFormat
        '
        Me.CmbFormat.Location = New System.Drawing.Point(140, 12)
        Me.CmbFormat.Name = "CmbFormat"
        Me.CmbFormat.Size = New System.Drawing.Size(120, 21)
        Me.CmbFormat.TabIndex = 1
        Me.CmbFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbFormat.FormattingEnabled = True
        '
        'CapName
        '
        Me.CapName.Location = New System.Drawing.Point(12, 45)
        Me.CapName.Name = "CapName"
        Me.CapName.Size = New System.Drawing.Size(125, 20)
        Me.CapName.TabIndex = 2
        Me.CapName.Text = "Format Name"
        '
        'TxtName
        '
        Me.TxtName.Location = New System.Drawing.Point(140, 42)
        Me.TxtName.Name = "TxtName"
        Me.TxtName.Size = New System.Drawing.Size(260, 20)
        Me.TxtName.TabIndex = 3
        '
        'CapAcross
        '
        Me.CapAcross.Location = New System.Drawing.Point(12, 75)
        Me.CapAcross.Name = "CapAcross"
        Me.CapAcross.Size = New System.Drawing.Size(125, 20)
        Me.CapAcross.TabIndex = 4
        Me.CapAcross.Text = "Labels across"
        '
        'NudAcross
        '
        Me.NudAcross.Location = New System.Drawing.Point(140, 73)
        Me.NudAcross.Name = "NudAcross"
        Me.NudAcross.Size = New System.Drawing.Size(60, 20)
        Me.NudAcross.TabIndex = 5
        Me.NudAcross.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NudAcross.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NudAcross.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'CapDown
        '
        Me.CapDown.Location = New System.Drawing.Point(210, 75)
        Me.CapDown.Name = "CapDown"
        Me.CapDown.Size = New System.Drawing.Size(95, 20)
        Me.CapDown.TabIndex = 6
        Me.CapDown.Text = "Labels down"
        '
        'NudDown
        '
        Me.NudDown.Location = New System.Drawing.Point(310, 73)
        Me.NudDown.Name = "NudDown"
        Me.NudDown.Size = New System.Drawing.Size(60, 20)
        Me.NudDown.TabIndex = 7
        Me.NudDown.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NudDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NudDown.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'CapTopMargin
        '
        Me.CapTopMargin.Location = New System.Drawing.Point(12, 105)
        Me.CapTopMargin.Name = "CapTopMargin"
        Me.CapTopMargin.Size = New System.Drawing.Size(125, 20)
        Me.CapTopMargin.TabIndex = 8
        Me.CapTopMargin.Text = "Top margin (cm)"
        '
        'TxtTopMargin
        '
        Me.TxtTopMargin.Location = New System.Drawing.Point(140, 102)
        Me.TxtTopMargin.Name = "TxtTopMargin"
        Me.TxtTopMargin.Size = New System.Drawing.Size(60, 20)
        Me.TxtTopMargin.TabIndex = 9
        '
        'CapLeftMargin
        '
        Me.CapLeftMargin.Location = New System.Drawing.Point(210, 105)
        Me.CapLeftMargin.Name = "CapLeftMargin"
        Me.CapLeftMargin.Size = New System.Drawing.Size(95, 20)
        Me.CapLeftMargin.TabIndex = 10
        Me.CapLeftMargin.Text = "Left margin (cm)"
        '
        'TxtLeftMargin
        '
        Me.TxtLeftMargin.Location = New System.Drawing.Point(310, 102)
        Me.TxtLeftMargin.Name = "TxtLeftMargin"
        Me.TxtLeftMargin.Size = New System.Drawing.Size(60, 20)
        Me.TxtLeftMargin.TabIndex = 11
        '
        'CapWidth
        '
        Me.CapWidth.Location = New System.Drawing.Point(12, 135)
        Me.CapWidth.Name = "CapWidth"
        Me.CapWidth.Size = New System.Drawing.Size(125, 20)
        Me.CapWidth.TabIndex = 12
        Me.CapWidth.Text = "Label width (cm)"
        '
        'TxtWidth
        '
        Me.TxtWidth.Location = New System.Drawing.Point(140, 132)
        Me.TxtWidth.Name = "TxtWidth"
        Me.TxtWidth.Size = New System.Drawing.Size(60, 20)
        Me.TxtWidth.TabIndex = 13
        '
        'CapHeight
        '
        Me.CapHeight.Location = New System.Drawing.Point(210, 135)
        Me.CapHeight.Name = "CapHeight"
        Me.CapHeight.Size = New System.Drawing.Size(95, 20)
        Me.CapHeight.TabIndex = 14
        Me.CapHeight.Text = "Label height (cm)"
        '
        'TxtHeight
        '
        Me.TxtHeight.Location = New System.Drawing.Point(310, 132)
        Me.TxtHeight.Name = "TxtHeight"
        Me.TxtHeight.Size = New System.Drawing.Size(60, 20)
        Me.TxtHeight.TabIndex = 15
        '
        'CapFont
        '
        Me.CapFont.Location = New System.Drawing.Point(12, 165)
        Me.CapFont.Name = "CapFont"
        Me.CapFont.Size = New System.Drawing.Size(125, 20)
        Me.CapFont.TabIndex = 16
        Me.CapFont.Text = "Font size"
        '
        'NudFont
        '
        Me.NudFont.Location = New System.Drawing.Point(140, 163)
        Me.NudFont.Name = "NudFont"
        Me.NudFont.Size = New System.Drawing.Size(60, 20)
        Me.NudFont.TabIndex = 17
        Me.NudFont.Maximum = New Decimal(New Integer() {36, 0, 0, 0})
        Me.NudFont.Minimum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.NudFont.Value = New Decimal(New Integer() {11, 0, 0, 0})
        '
        'ChkBold
        '
        Me.ChkBold.Location = New System.Drawing.Point(210, 163)
        Me.ChkBold.Name = "ChkBold"
        Me.ChkBold.Size = New System.Drawing.Size(160, 22)
        Me.ChkBold.TabIndex = 18
        Me.ChkBold.Text = "Bold Item Code"
        Me.ChkBold.UseVisualStyleBackColor = True
        '
        'GrpOrient
        '
        Me.GrpOrient.Controls.Add(Me.OptPortrait)
        Me.GrpOrient.Controls.Add(Me.OptLandscape)
        Me.GrpOrient.Location = New System.Drawing.Point(12, 195)
        Me.GrpOrient.Name = "GrpOrient"
        Me.GrpOrient.Size = New System.Drawing.Size(390, 55)
        Me.GrpOrient.TabIndex = 19
        Me.GrpOrient.Text = "Orientation"
        Me.GrpOrient.TabStop = False
        '
        'OptPortrait
        '
        Me.OptPortrait.Location = New System.Drawing.Point(12, 22)
        Me.OptPortrait.Name = "OptPortrait"
        Me.OptPortrait.Size = New System.Drawing.Size(120, 22)
        Me.OptPortrait.TabIndex = 20
        Me.OptPortrait.Text = "Portrait"
        Me.OptPortrait.UseVisualStyleBackColor = True
        '
        'OptLandscape
        '
        Me.OptLandscape.Location = New System.Drawing.Point(150, 22)
        Me.OptLandscape.Name = "OptLandscape"
        Me.OptLandscape.Size = New System.Drawing.Size(120, 22)
        Me.OptLandscape.TabIndex = 21
        Me.OptLandscape.Text = "Landscape"
        Me.OptLandscape.UseVisualStyleBackColor = True
        '
        'ChkPrint
        '
        Me.ChkPrint.Location = New System.Drawing.Point(12, 260)
        Me.ChkPrint.Name = "ChkPrint"
        Me.ChkPrint.Size = New System.Drawing.Size(390, 22)
        Me.ChkPrint.TabIndex = 22
        Me.ChkPrint.Text = "Send the labels to the printer"
        Me.ChkPrint.UseVisualStyleBackColor = True
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(12, 300)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(100, 30)
        Me.CmdCancel.TabIndex = 23
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(302, 300)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(100, 30)
        Me.CmdOK.TabIndex = 24
        Me.CmdOK.Text = "&Print Labels"
        Me.CmdOK.UseVisualStyleBackColor = True
        '
        'LabelForm
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(420, 345)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.ChkPrint)
        Me.Controls.Add(Me.GrpOrient)
        Me.Controls.Add(Me.ChkBold)
        Me.Controls.Add(Me.NudFont)
        Me.Controls.Add(Me.CapFont)
        Me.Controls.Add(Me.TxtHeight)
        Me.Controls.Add(Me.CapHeight)
        Me.Controls.Add(Me.TxtWidth)
        Me.Controls.Add(Me.CapWidth)
        Me.Controls.Add(Me.TxtLeftMargin)
        Me.Controls.Add(Me.CapLeftMargin)
        Me.Controls.Add(Me.TxtTopMargin)
        Me.Controls.Add(Me.CapTopMargin)
        Me.Controls.Add(Me.NudDown)
        Me.Controls.Add(Me.CapDown)
        Me.Controls.Add(Me.NudAcross)
        Me.Controls.Add(Me.CapAcross)
        Me.Controls.Add(Me.TxtName)
        Me.Controls.Add(Me.CapName)
        Me.Controls.Add(Me.CmbFormat)
        Me.Controls.Add(Me.CapFormat)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LabelForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Label Layout"
        CType(Me.NudAcross, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudFont, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpOrient.ResumeLayout(False)
        Me.GrpOrient.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents CapFormat As System.Windows.Forms.Label
    Public WithEvents CmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents CapName As System.Windows.Forms.Label
    Public WithEvents TxtName As System.Windows.Forms.TextBox
    Public WithEvents CapAcross As System.Windows.Forms.Label
    Public WithEvents NudAcross As System.Windows.Forms.NumericUpDown
    Public WithEvents CapDown As System.Windows.Forms.Label
    Public WithEvents NudDown As System.Windows.Forms.NumericUpDown
    Public WithEvents CapTopMargin As System.Windows.Forms.Label
    Public WithEvents TxtTopMargin As System.Windows.Forms.TextBox
    Public WithEvents CapLeftMargin As System.Windows.Forms.Label
    Public WithEvents TxtLeftMargin As System.Windows.Forms.TextBox
    Public WithEvents CapWidth As System.Windows.Forms.Label
    Public WithEvents TxtWidth As System.Windows.Forms.TextBox
    Public WithEvents CapHeight As System.Windows.Forms.Label
    Public WithEvents TxtHeight As System.Windows.Forms.TextBox
    Public WithEvents CapFont As System.Windows.Forms.Label
    Public WithEvents NudFont As System.Windows.Forms.NumericUpDown
    Public WithEvents ChkBold As System.Windows.Forms.CheckBox
    Public WithEvents GrpOrient As System.Windows.Forms.GroupBox
    Public WithEvents OptPortrait As System.Windows.Forms.RadioButton
    Public WithEvents OptLandscape As System.Windows.Forms.RadioButton
    Public WithEvents ChkPrint As System.Windows.Forms.CheckBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOK As System.Windows.Forms.Button
End Class
