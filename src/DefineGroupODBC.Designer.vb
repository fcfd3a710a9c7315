<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DefineGroupODBC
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
        Me.LblList = New System.Windows.Forms.Label()
        Me.CmbList = New System.Windows.Forms.ComboBox()
        Me.LblEntry = New System.Windows.Forms.Label()
        Me.CmbEntry = New System.Windows.Forms.ComboBox()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblHeading
        '
        Me.LblHeading.Location = New System.Drawing.Point(12, 12)
        Me.LblHeading.Name = "LblHeading"
        Me.LblHeading.Size = New System.Drawing.Size(330, 20)
        Me.LblHeading.TabIndex = 0
        Me.LblHeading.Text = "Select the Group"
        '
        'LblList
        '
        Me.LblList.Location = New System.Drawing.Point(12, 45)
        Me.LblList.Name = "LblList"
        Me.LblList.Size = New System.Drawing.Size(100, 20)
        Me.LblList.TabIndex = 1
        Me.LblList.Text = "Group"
        '
        'CmbList
        '
        Me.CmbList.Location = New System.Drawing.Point(120, 42)
        Me.CmbList.Name = "CmbList"
        Me.CmbList.Size = New System.Drawing.Size(220, 21)
        Me.CmbList.TabIndex = 2
        Me.CmbList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbList.FormattingEnabled = True
        '
        'LblEntry
        '
        Me.LblEntry.Location = New System.Drawing.Point(12, 75)
        Me.LblEntry.Name = "LblEntry"
        Me.LblEntry.Size = New System.Drawing.Size(100, 20)
        Me.LblEntry.TabIndex = 3
        Me.LblEntry.Text = "Entry"
        '
        'CmbEntry
        '
        Me.CmbEntry.Location = New System.Drawing.Point(120, 72)
        Me.CmbEntry.Name = "CmbEntry"
        Me.CmbEntry.Size = New System.Drawing.Size(220, 21)
        Me.CmbEntry.TabIndex = 4
        Me.CmbEntry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbEntry.FormattingEnabled = True
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(12, 150)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(100, 30)
        Me.CmdCancel.TabIndex = 5
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(240, 150)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(100, 30)
        Me.CmdOK.TabIndex = 6
        Me.CmdOK.Text = "&OK"
        Me.CmdOK.UseVisualStyleBackColor = True
        '
        'DefineGroupODBC
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(360, 195)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmbEntry)
        Me.Controls.Add(Me.LblEntry)
        Me.Controls.Add(Me.CmbList)
        Me.Controls.Add(Me.LblList)
        Me.Controls.Add(Me.LblHeading)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DefineGroupODBC"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Define the Group"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents LblHeading As System.Windows.Forms.Label
    Public WithEvents LblList As System.Windows.Forms.Label
    Public WithEvents CmbList As System.Windows.Forms.ComboBox
    Public WithEvents LblEntry As System.Windows.Forms.Label
    Public WithEvents CmbEntry As System.Windows.Forms.ComboBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOK As System.Windows.Forms.Button
End Class
