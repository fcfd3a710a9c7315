<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateRange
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
        Me.LblFrom = New System.Windows.Forms.Label()
        Me.TxtFromDate = New System.Windows.Forms.TextBox()
        Me.LblTo = New System.Windows.Forms.Label()
        Me.TxtToDate = New System.Windows.Forms.TextBox()
        Me.LblFormat = New System.Windows.Forms.Label()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Exit_Renamed = New System.Windows.Forms.Button()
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
        'LblFrom
        '
        Me.LblFrom.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFrom.Location = New System.Drawing.Point(40, 60)
        Me.LblFrom.Name = "LblFrom"
        Me.LblFrom.Size = New System.Drawing.Size(100, 20)
        Me.LblFrom.TabIndex = 1
        Me.LblFrom.Text = "From date"
        '
        'TxtFromDate
        '
        Me.TxtFromDate.Location = New System.Drawing.Point(150, 57)
        Me.TxtFromDate.Name = "TxtFromDate"
        Me.TxtFromDate.Size = New System.Drawing.Size(100, 20)
        Me.TxtFromDate.TabIndex = 2
        '
        'LblTo
        '
        Me.LblTo.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTo.Location = New System.Drawing.Point(40, 88)
        Me.LblTo.Name = "LblTo"
        Me.LblTo.Size = New System.Drawing.Size(100, 20)
        Me.LblTo.TabIndex = 3
        Me.LblTo.Text = "To date"
        '
        'TxtToDate
        '
        Me.TxtToDate.Location = New System.Drawing.Point(150, 85)
        Me.TxtToDate.Name = "TxtToDate"
        Me.TxtToDate.Size = New System.Drawing.Size(100, 20)
        Me.TxtToDate.TabIndex = 4
        '
        'LblFormat
        '
        Me.LblFormat.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFormat.Location = New System.Drawing.Point(260, 60)
        Me.LblFormat.Name = "LblFormat"
        Me.LblFormat.Size = New System.Drawing.Size(110, 20)
        Me.LblFormat.TabIndex = 5
        '
        'Command1
        '
        Me.Command1.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.Location = New System.Drawing.Point(24, 126)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(89, 28)
        Me.Command1.TabIndex = 6
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = True
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Exit_Renamed.Location = New System.Drawing.Point(267, 126)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
        Me.Exit_Renamed.TabIndex = 7
        Me.Exit_Renamed.Text = "&OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = True
        '
        'DateRange
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(380, 170)
        Me.Controls.Add(Me.LblTitle)
        Me.Controls.Add(Me.LblFrom)
        Me.Controls.Add(Me.TxtFromDate)
        Me.Controls.Add(Me.LblTo)
        Me.Controls.Add(Me.TxtToDate)
        Me.Controls.Add(Me.LblFormat)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Exit_Renamed)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DateRange"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Date Range"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents LblTitle As System.Windows.Forms.Label
    Public WithEvents LblFrom As System.Windows.Forms.Label
    Public WithEvents TxtFromDate As System.Windows.Forms.TextBox
    Public WithEvents LblTo As System.Windows.Forms.Label
    Public WithEvents TxtToDate As System.Windows.Forms.TextBox
    Public WithEvents LblFormat As System.Windows.Forms.Label
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
End Class
