<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Conversions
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
        Me.LblVolumeList = New System.Windows.Forms.Label()
        Me.CmbVolumeList = New System.Windows.Forms.ComboBox()
        Me.LblVolumeField = New System.Windows.Forms.Label()
        Me.CmbVolumeField = New System.Windows.Forms.ComboBox()
        Me.LblUnit = New System.Windows.Forms.Label()
        Me.TxtUnit = New System.Windows.Forms.TextBox()
        Me.LblCents = New System.Windows.Forms.Label()
        Me.TxtCents = New System.Windows.Forms.TextBox()
        Me.LblCentsHelp = New System.Windows.Forms.Label()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblVolumeList
        '
        Me.LblVolumeList.Location = New System.Drawing.Point(12, 15)
        Me.LblVolumeList.Name = "LblVolumeList"
        Me.LblVolumeList.Size = New System.Drawing.Size(190, 20)
        Me.LblVolumeList.TabIndex = 0
        Me.LblVolumeList.Text = "Volume field for Landed Costs"
        '
        'CmbVolumeList
        '
        Me.CmbVolumeList.Location = New System.Drawing.Point(210, 12)
        Me.CmbVolumeList.Name = "CmbVolumeList"
        Me.CmbVolumeList.Size = New System.Drawing.Size(190, 21)
        Me.CmbVolumeList.TabIndex = 1
        Me.CmbVolumeList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbVolumeList.FormattingEnabled = True
        '
        'LblVolumeField
        '
        Me.LblVolumeField.Location = New System.Drawing.Point(12, 45)
        Me.LblVolumeField.Name = "LblVolumeField"
        Me.LblVolumeField.Size = New System.Drawing.Size(190, 20)
        Me.LblVolumeField.TabIndex = 2
        Me.LblVolumeField.Text = "Volume field for Sales reports"
        '
        'CmbVolumeField
        '
        Me.CmbVolumeField.Location = New System.Drawing.Point(210, 42)
        Me.CmbVolumeField.Name = "CmbVolumeField"
        Me.CmbVolumeField.Size = New System.Drawing.Size(190, 21)
        Me.CmbVolumeField.TabIndex = 3
        Me.CmbVolumeField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbVolumeField.FormattingEnabled = True
        '
        'LblUnit
        '
        Me.LblUnit.Location = New System.Drawing.Point(12, 75)
        Me.LblUnit.Name = "LblUnit"
        Me.LblUnit.Size = New System.Drawing.Size(190, 20)
        Me.LblUnit.TabIndex = 4
        Me.LblUnit.Text = "Volume unit"
        '
        'TxtUnit
        '
        Me.TxtUnit.Location = New System.Drawing.Point(210, 72)
        Me.TxtUnit.Name = "TxtUnit"
        Me.TxtUnit.Size = New System.Drawing.Size(190, 20)
        Me.TxtUnit.TabIndex = 5
        '
        'LblCents
        '
        Me.LblCents.Location = New System.Drawing.Point(12, 105)
        Me.LblCents.Name = "LblCents"
        Me.LblCents.Size = New System.Drawing.Size(190, 20)
        Me.LblCents.TabIndex = 6
        Me.LblCents.Text = "Cents per litre rates"
        '
        'TxtCents
        '
        Me.TxtCents.Location = New System.Drawing.Point(210, 102)
        Me.TxtCents.Name = "TxtCents"
        Me.TxtCents.Size = New System.Drawing.Size(190, 20)
        Me.TxtCents.TabIndex = 7
        '
        'LblCentsHelp
        '
        Me.LblCentsHelp.Location = New System.Drawing.Point(12, 130)
        Me.LblCentsHelp.Name = "LblCentsHelp"
        Me.LblCentsHelp.Size = New System.Drawing.Size(390, 20)
        Me.LblCentsHelp.TabIndex = 8
        Me.LblCentsHelp.Text = "Rate below the limit, the limit, rate over the limit (e.g. 0.85,20,0.53)"
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(12, 180)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(100, 30)
        Me.CmdCancel.TabIndex = 9
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(300, 180)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(100, 30)
        Me.CmdOK.TabIndex = 10
        Me.CmdOK.Text = "&OK"
        Me.CmdOK.UseVisualStyleBackColor = True
        '
        'Conversions
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(420, 225)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.LblCentsHelp)
        Me.Controls.Add(Me.TxtCents)
        Me.Controls.Add(Me.LblCents)
        Me.Controls.Add(Me.TxtUnit)
        Me.Controls.Add(Me.LblUnit)
        Me.Controls.Add(Me.CmbVolumeField)
        Me.Controls.Add(Me.LblVolumeField)
        Me.Controls.Add(Me.CmbVolumeList)
        Me.Controls.Add(Me.LblVolumeList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Conversions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Conversions"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents LblVolumeList As System.Windows.Forms.Label
    Public WithEvents CmbVolumeList As System.Windows.Forms.ComboBox
    Public WithEvents LblVolumeField As System.Windows.Forms.Label
    Public WithEvents CmbVolumeField As System.Windows.Forms.ComboBox
    Public WithEvents LblUnit As System.Windows.Forms.Label
    Public WithEvents TxtUnit As System.Windows.Forms.TextBox
    Public WithEvents LblCents As System.Windows.Forms.Label
    Public WithEvents TxtCents As System.Windows.Forms.TextBox
    Public WithEvents LblCentsHelp As System.Windows.Forms.Label
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOK As System.Windows.Forms.Button
End Class
