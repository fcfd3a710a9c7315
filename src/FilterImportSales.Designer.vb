<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterImportSales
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ShipButton = New System.Windows.Forms.Button
        Me.SalesFile = New System.Windows.Forms.Label
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.Exit_Renamed = New System.Windows.Forms.Button
        Me.Frame5 = New System.Windows.Forms.GroupBox
        Me.OptUpdate = New System.Windows.Forms.RadioButton
        Me.OptTrial = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CmbMths = New System.Windows.Forms.ComboBox
        Me.GroupBox2.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.ShipButton)
        Me.GroupBox2.Controls.Add(Me.SalesFile)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(26, 132)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(515, 89)
        Me.GroupBox2.TabIndex = 29
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Where is the Prior Sales file"
        '
        'ShipButton
        '
        Me.ShipButton.BackColor = System.Drawing.SystemColors.Control
        Me.ShipButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShipButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShipButton.Location = New System.Drawing.Point(26, 30)
        Me.ShipButton.Name = "ShipButton"
        Me.ShipButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShipButton.Size = New System.Drawing.Size(80, 30)
        Me.ShipButton.TabIndex = 11
        Me.ShipButton.Text = "Excel File"
        Me.ShipButton.UseVisualStyleBackColor = False
        '
        'SalesFile
        '
        Me.SalesFile.BackColor = System.Drawing.SystemColors.Control
        Me.SalesFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.SalesFile.Font = New System.Drawing.Font("Arial", 9.51!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SalesFile.ForeColor = System.Drawing.Color.Blue
        Me.SalesFile.Location = New System.Drawing.Point(132, 36)
        Me.SalesFile.Name = "SalesFile"
        Me.SalesFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SalesFile.Size = New System.Drawing.Size(343, 20)
        Me.SalesFile.TabIndex = 12
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Command1)
        Me.Frame2.Controls.Add(Me.Exit_Renamed)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(26, 237)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(515, 72)
        Me.Frame2.TabIndex = 28
        Me.Frame2.TabStop = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(54, 26)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(89, 28)
        Me.Command1.TabIndex = 7
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.Exit_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exit_Renamed.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Exit_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Exit_Renamed.Location = New System.Drawing.Point(360, 26)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
        Me.Exit_Renamed.TabIndex = 5
        Me.Exit_Renamed.Text = "&OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = False
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.OptUpdate)
        Me.Frame5.Controls.Add(Me.OptTrial)
        Me.Frame5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(26, 12)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(305, 104)
        Me.Frame5.TabIndex = 30
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Update Options"
        '
        'OptUpdate
        '
        Me.OptUpdate.BackColor = System.Drawing.SystemColors.Control
        Me.OptUpdate.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptUpdate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptUpdate.Location = New System.Drawing.Point(26, 25)
        Me.OptUpdate.Name = "OptUpdate"
        Me.OptUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptUpdate.Size = New System.Drawing.Size(118, 28)
        Me.OptUpdate.TabIndex = 5
        Me.OptUpdate.TabStop = True
        Me.OptUpdate.Text = "Update MYOB"
        Me.OptUpdate.UseVisualStyleBackColor = False
        '
        'OptTrial
        '
        Me.OptTrial.BackColor = System.Drawing.SystemColors.Control
        Me.OptTrial.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptTrial.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptTrial.Location = New System.Drawing.Point(161, 25)
        Me.OptTrial.Name = "OptTrial"
        Me.OptTrial.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptTrial.Size = New System.Drawing.Size(141, 28)
        Me.OptTrial.TabIndex = 4
        Me.OptTrial.TabStop = True
        Me.OptTrial.Text = "Check Input file only"
        Me.OptTrial.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.CmbMths)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.830189!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(355, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(186, 104)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Month"
        '
        'CmbMths
        '
        Me.CmbMths.BackColor = System.Drawing.SystemColors.Window
        Me.CmbMths.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbMths.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbMths.Location = New System.Drawing.Point(51, 27)
        Me.CmbMths.Name = "CmbMths"
        Me.CmbMths.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbMths.Size = New System.Drawing.Size(85, 23)
        Me.CmbMths.TabIndex = 51
        '
        'FilterImportSales
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(574, 329)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Frame2)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterImportSales"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import File "
        Me.GroupBox2.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents ShipButton As System.Windows.Forms.Button
    Public WithEvents SalesFile As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents OptUpdate As System.Windows.Forms.RadioButton
    Public WithEvents OptTrial As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents CmbMths As System.Windows.Forms.ComboBox
End Class
