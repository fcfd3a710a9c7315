<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterReOrderSingle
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
        Me.LblFrom = New System.Windows.Forms.Label()
        Me.DtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.LblTo = New System.Windows.Forms.Label()
        Me.DtpTo = New System.Windows.Forms.DateTimePicker()
        Me.ChkSales = New System.Windows.Forms.CheckBox()
        Me.ChkBuilt = New System.Windows.Forms.CheckBox()
        Me.ChkAllItems = New System.Windows.Forms.CheckBox()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblFrom
        '
        Me.LblFrom.Location = New System.Drawing.Point(12, 15)
        Me.LblFrom.Name = "LblFrom"
        Me.LblFrom.Size = New System.Drawing.Size(120, 20)
        Me.LblFrom.TabIndex = 0
        Me.LblFrom.Text = "Sales From"
        '
        'DtpFrom
        '
        Me.DtpFrom.Location = New System.Drawing.Point(140, 12)
        Me.DtpFrom.Name = "DtpFrom"
        Me.DtpFrom.Size = New System.Drawing.Size(120, 20)
        Me.DtpFrom.TabIndex = 1
        Me.DtpFrom.CustomFormat = "dd/MM/yyyy"
        Me.DtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        '
        'LblTo
        '
        Me.LblTo.Location = New System.Drawing.Point(12, 45)
        Me.LblTo.Name = "LblTo"
        Me.LblTo.Size = New System.Drawing.Size(120, 20)
        Me.LblTo.TabIndex = 2
        Me.LblTo.Text = "Sales To"
        '
        'DtpTo
        '
        Me.DtpTo.Location = New System.Drawing.Point(140, 42)
        Me.DtpTo.Name = "DtpTo"
        Me.DtpTo.Size = New System.Drawing.Size(120, 20)
        Me.DtpTo.TabIndex = 3
        Me.DtpTo.CustomFormat = "dd/MM/yyyy"
        Me.DtpTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        '
        'ChkSales
        '
        Me.ChkSales.Location = New System.Drawing.Point(12, 80)
        Me.ChkSales.Name = "ChkSales"
        Me.ChkSales.Size = New System.Drawing.Size(350, 22)
        Me.ChkSales.TabIndex = 4
        Me.ChkSales.Text = "Use Sales to calculate the ReOrder quantity"
        Me.ChkSales.UseVisualStyleBackColor = True
        '
        'ChkBuilt
        '
        Me.ChkBuilt.Location = New System.Drawing.Point(12, 104)
        Me.ChkBuilt.Name = "ChkBuilt"
        Me.ChkBuilt.Size = New System.Drawing.Size(350, 22)
        Me.ChkBuilt.TabIndex = 5
        Me.ChkBuilt.Text = "Use Items consumed in Builds"
        Me.ChkBuilt.UseVisualStyleBackColor = True
        '
        'ChkAllItems
        '
        Me.ChkAllItems.Location = New System.Drawing.Point(12, 128)
        Me.ChkAllItems.Name = "ChkAllItems"
        Me.ChkAllItems.Size = New System.Drawing.Size(350, 22)
        Me.ChkAllItems.TabIndex = 6
        Me.ChkAllItems.Text = "Include Items with nothing to ReOrder"
        Me.ChkAllItems.UseVisualStyleBackColor = True
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(12, 180)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(100, 30)
        Me.CmdCancel.TabIndex = 7
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(265, 180)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(100, 30)
        Me.CmdOK.TabIndex = 8
        Me.CmdOK.Text = "&OK"
        Me.CmdOK.UseVisualStyleBackColor = True
        '
        'FilterReOrderSingle
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(380, 225)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.ChkAllItems)
        Me.Controls.Add(Me.ChkBuilt)
        Me.Controls.Add(Me.ChkSales)
        Me.Controls.Add(Me.DtpTo)
        Me.Controls.Add(Me.LblTo)
        Me.Controls.Add(Me.DtpFrom)
        Me.Controls.Add(Me.LblFrom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterReOrderSingle"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Inventory ReOrder Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents LblFrom As System.Windows.Forms.Label
    Public WithEvents DtpFrom As System.Windows.Forms.DateTimePicker
    Public WithEvents LblTo As System.Windows.Forms.Label
    Public WithEvents DtpTo As System.Windows.Forms.DateTimePicker
    Public WithEvents ChkSales As System.Windows.Forms.CheckBox
    Public WithEvents ChkBuilt As System.Windows.Forms.CheckBox
    Public WithEvents ChkAllItems As System.Windows.Forms.CheckBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOK As System.Windows.Forms.Button
End Class
