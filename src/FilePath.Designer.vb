<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilePath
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
        Me.LblPath = New System.Windows.Forms.Label()
        Me.TxtPath = New System.Windows.Forms.TextBox()
        Me.ChgFile = New System.Windows.Forms.Button()
        Me.LblFile = New System.Windows.Forms.Label()
        Me.TxtFile = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Exit_Renamed = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblPath
        '
        Me.LblPath.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPath.Location = New System.Drawing.Point(12, 20)
        Me.LblPath.Name = "LblPath"
        Me.LblPath.Size = New System.Drawing.Size(64, 20)
        Me.LblPath.TabIndex = 0
        Me.LblPath.Text = "Folder"
        '
        'TxtPath
        '
        Me.TxtPath.Location = New System.Drawing.Point(80, 17)
        Me.TxtPath.Name = "TxtPath"
        Me.TxtPath.Size = New System.Drawing.Size(330, 20)
        Me.TxtPath.TabIndex = 1
        '
        'ChgFile
        '
        Me.ChgFile.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChgFile.Location = New System.Drawing.Point(420, 14)
        Me.ChgFile.Name = "ChgFile"
        Me.ChgFile.Size = New System.Drawing.Size(88, 26)
        Me.ChgFile.TabIndex = 2
        Me.ChgFile.Text = "Browse ..."
        Me.ChgFile.UseVisualStyleBackColor = True
        '
        'LblFile
        '
        Me.LblFile.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFile.Location = New System.Drawing.Point(12, 50)
        Me.LblFile.Name = "LblFile"
        Me.LblFile.Size = New System.Drawing.Size(64, 20)
        Me.LblFile.TabIndex = 3
        Me.LblFile.Text = "File"
        '
        'TxtFile
        '
        Me.TxtFile.Location = New System.Drawing.Point(80, 47)
        Me.TxtFile.Name = "TxtFile"
        Me.TxtFile.Size = New System.Drawing.Size(330, 20)
        Me.TxtFile.TabIndex = 4
        '
        'Command1
        '
        Me.Command1.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.Location = New System.Drawing.Point(80, 100)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(89, 28)
        Me.Command1.TabIndex = 5
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = True
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Exit_Renamed.Location = New System.Drawing.Point(321, 100)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
        Me.Exit_Renamed.TabIndex = 6
        Me.Exit_Renamed.Text = "&OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = True
        '
        'FilePath
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(520, 150)
        Me.Controls.Add(Me.LblPath)
        Me.Controls.Add(Me.TxtPath)
        Me.Controls.Add(Me.ChgFile)
        Me.Controls.Add(Me.LblFile)
        Me.Controls.Add(Me.TxtFile)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Exit_Renamed)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilePath"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "File"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents LblPath As System.Windows.Forms.Label
    Public WithEvents TxtPath As System.Windows.Forms.TextBox
    Public WithEvents ChgFile As System.Windows.Forms.Button
    Public WithEvents LblFile As System.Windows.Forms.Label
    Public WithEvents TxtFile As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
End Class
