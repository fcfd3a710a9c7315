<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ToolCurrencyRate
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
        Me.LblLocal = New System.Windows.Forms.Label()
        Me.GrpDirection = New System.Windows.Forms.GroupBox()
        Me.OptToForeign = New System.Windows.Forms.RadioButton()
        Me.OptToLocal = New System.Windows.Forms.RadioButton()
        Me.LblCurrency = New System.Windows.Forms.Label()
        Me.CmbCurrency = New System.Windows.Forms.ComboBox()
        Me.LblCurrName = New System.Windows.Forms.Label()
        Me.LblAmount = New System.Windows.Forms.Label()
        Me.TxtAmount = New System.Windows.Forms.TextBox()
        Me.CmdConvert = New System.Windows.Forms.Button()
        Me.LblDecimals = New System.Windows.Forms.Label()
        Me.NudDecimals = New System.Windows.Forms.NumericUpDown()
        Me.LblRate = New System.Windows.Forms.Label()
        Me.LblResult = New System.Windows.Forms.Label()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.GrpDirection.SuspendLayout()
        CType(Me.NudDecimals, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblLocal
        '
        Me.LblLocal.Location = New System.Drawing.Point(12, 12)
        Me.LblLocal.Name = "LblLocal"
        Me.LblLocal.Size = New System.Drawing.Size(390, 20)
        Me.LblLocal.TabIndex = 0
        Me.LblLocal.Text = "Local currency"
        '
        'GrpDirection
        '
        Me.GrpDirection.Controls.Add(Me.OptToForeign)
        Me.GrpDirection.Controls.Add(Me.OptToLocal)
        Me.GrpDirection.Location = New System.Drawing.Point(12, 38)
        Me.GrpDirection.Name = "GrpDirection"
        Me.GrpDirection.Size = New System.Drawing.Size(390, 55)
        Me.GrpDirection.TabIndex = 1
        Me.GrpDirection.Text = "Convert"
        Me.GrpDirection.TabStop = False
        '
        'OptToForeign
        '
        Me.OptToForeign.Location = New System.Drawing.Point(12, 22)
        Me.OptToForeign.Name = "OptToForeign"
        Me.OptToForeign.Size = New System.Drawing.Size(180, 22)
        Me.OptToForeign.TabIndex = 2
        Me.OptToForeign.Text = "Local to Foreign"
        Me.OptToForeign.UseVisualStyleBackColor = True
        '
        'OptToLocal
        '
        Me.OptToLocal.Location = New System.Drawing.Point(200, 22)
        Me.OptToLocal.Name = "OptToLocal"
        Me.OptToLocal.Size = New System.Drawing.Size(180, 22)
        Me.OptToLocal.TabIndex = 3
        Me.OptToLocal.Text = "Foreign to Local"
        Me.OptToLocal.UseVisualStyleBackColor = True
        '
        'LblCurrency
        '
        Me.LblCurrency.Location = New System.Drawing.Point(12, 105)
        Me.LblCurrency.Name = "LblCurrency"
        Me.LblCurrency.Size = New System.Drawing.Size(130, 20)
        Me.LblCurrency.TabIndex = 4
        Me.LblCurrency.Text = "Foreign currency"
        '
        'CmbCurrency
        '
        Me.CmbCurrency.Location = New System.Drawing.Point(150, 102)
        Me.CmbCurrency.Name = "CmbCurrency"
        Me.CmbCurrency.Size = New System.Drawing.Size(100, 21)
        Me.CmbCurrency.TabIndex = 5
        Me.CmbCurrency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbCurrency.FormattingEnabled = True
        '
        'LblCurrName
        '
        Me.LblCurrName.Location = New System.Drawing.Point(260, 105)
        Me.LblCurrName.Name = "LblCurrName"
        Me.LblCurrName.Size = New System.Drawing.Size(145, 20)
        Me.LblCurrName.TabIndex = 6
        Me.LblCurrName.Text = ""
        '
        'LblAmount
        '
        Me.LblAmount.Location = New System.Drawing.Point(12, 135)
        Me.LblAmount.Name = "LblAmount"
        Me.LblAmount.Size = New System.Drawing.Size(130, 20)
        Me.LblAmount.TabIndex = 7
        Me.LblAmount.Text = "Value"
        '
        'TxtAmount
        '
        Me.TxtAmount.Location = New System.Drawing.Point(150, 132)
        Me.TxtAmount.Name = "TxtAmount"
        Me.TxtAmount.Size = New System.Drawing.Size(120, 20)
        Me.TxtAmount.TabIndex = 8
        '
        'CmdConvert
        '
        Me.CmdConvert.Location = New System.Drawing.Point(280, 130)
        Me.CmdConvert.Name = "CmdConvert"
        Me.CmdConvert.Size = New System.Drawing.Size(120, 26)
        Me.CmdConvert.TabIndex = 9
        Me.CmdConvert.Text = "&Convert"
        Me.CmdConvert.UseVisualStyleBackColor = True
        '
        'LblDecimals
        '
        Me.LblDecimals.Location = New System.Drawing.Point(12, 165)
        Me.LblDecimals.Name = "LblDecimals"
        Me.LblDecimals.Size = New System.Drawing.Size(130, 20)
        Me.LblDecimals.TabIndex = 10
        Me.LblDecimals.Text = "Rate decimals"
        '
        'NudDecimals
        '
        Me.NudDecimals.Location = New System.Drawing.Point(150, 163)
        Me.NudDecimals.Name = "NudDecimals"
        Me.NudDecimals.Size = New System.Drawing.Size(60, 20)
        Me.NudDecimals.TabIndex = 11
        Me.NudDecimals.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.NudDecimals.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'LblRate
        '
        Me.LblRate.Location = New System.Drawing.Point(12, 195)
        Me.LblRate.Name = "LblRate"
        Me.LblRate.Size = New System.Drawing.Size(390, 20)
        Me.LblRate.TabIndex = 12
        Me.LblRate.Text = ""
        '
        'LblResult
        '
        Me.LblResult.Location = New System.Drawing.Point(12, 220)
        Me.LblResult.Name = "LblResult"
        Me.LblResult.Size = New System.Drawing.Size(390, 20)
        Me.LblResult.TabIndex = 13
        Me.LblResult.Text = ""
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(12, 255)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(100, 30)
        Me.CmdCancel.TabIndex = 14
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(300, 255)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(100, 30)
        Me.CmdOK.TabIndex = 15
        Me.CmdOK.Text = "&Close"
        Me.CmdOK.UseVisualStyleBackColor = True
        '
        'ToolCurrencyRate
        '
        Me.AcceptButton = Me.CmdConvert
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(420, 300)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.LblResult)
        Me.Controls.Add(Me.LblRate)
        Me.Controls.Add(Me.NudDecimals)
        Me.Controls.Add(Me.LblDecimals)
        Me.Controls.Add(Me.CmdConvert)
        Me.Controls.Add(Me.TxtAmount)
        Me.Controls.Add(Me.LblAmount)
        Me.Controls.Add(Me.LblCurrName)
        Me.Controls.Add(Me.CmbCurrency)
        Me.Controls.Add(Me.LblCurrency)
        Me.Controls.Add(Me.GrpDirection)
        Me.Controls.Add(Me.LblLocal)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ToolCurrencyRate"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Convert Foreign Values"
        CType(Me.NudDecimals, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpDirection.ResumeLayout(False)
        Me.GrpDirection.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents LblLocal As System.Windows.Forms.Label
    Public WithEvents GrpDirection As System.Windows.Forms.GroupBox
    Public WithEvents OptToForeign As System.Windows.Forms.RadioButton
    Public WithEvents OptToLocal As System.Windows.Forms.RadioButton
    Public WithEvents LblCurrency As System.Windows.Forms.Label
    Public WithEvents CmbCurrency As System.Windows.Forms.ComboBox
    Public WithEvents LblCurrName As System.Windows.Forms.Label
    Public WithEvents LblAmount As System.Windows.Forms.Label
    Public WithEvents TxtAmount As System.Windows.Forms.TextBox
    Public WithEvents CmdConvert As System.Windows.Forms.Button
    Public WithEvents LblDecimals As System.Windows.Forms.Label
    Public WithEvents NudDecimals As System.Windows.Forms.NumericUpDown
    Public WithEvents LblRate As System.Windows.Forms.Label
    Public WithEvents LblResult As System.Windows.Forms.Label
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOK As System.Windows.Forms.Button
End Class
