<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateRangeMth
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
        Me.LblTitle = New System.Windows.Forms.Label()
        Me.FraFrom = New System.Windows.Forms.GroupBox()
        Me.CmbFromMth = New System.Windows.Forms.ComboBox()
        Me.NudFromYear = New System.Windows.Forms.NumericUpDown()
        Me.FraTo = New System.Windows.Forms.GroupBox()
        Me.CmbToMth = New System.Windows.Forms.ComboBox()
        Me.NudToYear = New System.Windows.Forms.NumericUpDown()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Exit_Renamed = New System.Windows.Forms.Button()
        Me.FraFrom.SuspendLayout()
        Me.FraTo.SuspendLayout()
        CType(Me.NudFromYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudToYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblTitle
        '
        Me.LblTitle.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblTitle.Location = New System.Drawing.Point(12, 12)
        Me.LblTitle.Name = "LblTitle"
        Me.LblTitle.Size = New System.Drawing.Size(356, 36)
        Me.LblTitle.TabIndex = 0
        '
        'FraFrom
        '
        Me.FraFrom.Controls.Add(Me.CmbFromMth)
        Me.FraFrom.Controls.Add(Me.NudFromYear)
        Me.FraFrom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraFrom.Location = New System.Drawing.Point(12, 52)
        Me.FraFrom.Name = "FraFrom"
        Me.FraFrom.Size = New System.Drawing.Size(176, 80)
        Me.FraFrom.TabIndex = 1
        Me.FraFrom.TabStop = False
        Me.FraFrom.Text = "From"
        '
        'CmbFromMth
        '
        Me.CmbFromMth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbFromMth.Location = New System.Drawing.Point(10, 22)
        Me.CmbFromMth.Name = "CmbFromMth"
        Me.CmbFromMth.Size = New System.Drawing.Size(156, 21)
        Me.CmbFromMth.TabIndex = 2
        '
        'NudFromYear
        '
        Me.NudFromYear.Maximum = New Decimal(New Integer() {2100, 0, 0, 0})
        Me.NudFromYear.Minimum = New Decimal(New Integer() {1990, 0, 0, 0})
        Me.NudFromYear.Value = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.NudFromYear.Location = New System.Drawing.Point(10, 50)
        Me.NudFromYear.Name = "NudFromYear"
        Me.NudFromYear.Size = New System.Drawing.Size(80, 20)
        Me.NudFromYear.TabIndex = 3
        '
        'FraTo
        '
        Me.FraTo.Controls.Add(Me.CmbToMth)
        Me.FraTo.Controls.Add(Me.NudToYear)
        Me.FraTo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraTo.Location = New System.Drawing.Point(192, 52)
        Me.FraTo.Name = "FraTo"
        Me.FraTo.Size = New System.Drawing.Size(176, 80)
        Me.FraTo.TabIndex = 4
        Me.FraTo.TabStop = False
        Me.FraTo.Text = "To"
        '
        'CmbToMth
        '
        Me.CmbToMth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbToMth.Location = New System.Drawing.Point(10, 22)
        Me.CmbToMth.Name = "CmbToMth"
        Me.CmbToMth.Size = New System.Drawing.Size(156, 21)
        Me.CmbToMth.TabIndex = 5
        '
        'NudToYear
        '
        Me.NudToYear.Maximum = New Decimal(New Integer() {2100, 0, 0, 0})
        Me.NudToYear.Minimum = New Decimal(New Integer() {1990, 0, 0, 0})
        Me.NudToYear.Value = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.NudToYear.Location = New System.Drawing.Point(10, 50)
        Me.NudToYear.Name = "NudToYear"
        Me.NudToYear.Size = New System.Drawing.Size(80, 20)
        Me.NudToYear.TabIndex = 6
        '
        'Command1
        '
        Me.Command1.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.Location = New System.Drawing.Point(24, 146)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(89, 28)
        Me.Command1.TabIndex = 7
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = True
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Exit_Renamed.Location = New System.Drawing.Point(267, 146)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
        Me.Exit_Renamed.TabIndex = 8
        Me.Exit_Renamed.Text = "&OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = True
        '
        'DateRangeMth
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(380, 190)
        Me.Controls.Add(Me.LblTitle)
        Me.Controls.Add(Me.FraFrom)
        Me.Controls.Add(Me.FraTo)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Exit_Renamed)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DateRangeMth"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Date Range"
        CType(Me.NudFromYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudToYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraTo.ResumeLayout(False)
        Me.FraTo.PerformLayout()
        Me.FraFrom.ResumeLayout(False)
        Me.FraFrom.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents LblTitle As System.Windows.Forms.Label
    Public WithEvents FraFrom As System.Windows.Forms.GroupBox
    Public WithEvents CmbFromMth As System.Windows.Forms.ComboBox
    Public WithEvents NudFromYear As System.Windows.Forms.NumericUpDown
    Public WithEvents FraTo As System.Windows.Forms.GroupBox
    Public WithEvents CmbToMth As System.Windows.Forms.ComboBox
    Public WithEvents NudToYear As System.Windows.Forms.NumericUpDown
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
End Class
