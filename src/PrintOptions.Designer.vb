<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintOptions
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
        Me.FraOutput = New System.Windows.Forms.GroupBox()
        Me.OptExcel = New System.Windows.Forms.RadioButton()
        Me.OptPDF = New System.Windows.Forms.RadioButton()
        Me.OptPrinter = New System.Windows.Forms.RadioButton()
        Me.OptPreview = New System.Windows.Forms.RadioButton()
        Me.ChkKeepExcel = New System.Windows.Forms.CheckBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Exit_Renamed = New System.Windows.Forms.Button()
        Me.FraOutput.SuspendLayout()
        Me.SuspendLayout()
        '
        'FraOutput
        '
        Me.FraOutput.Controls.Add(Me.OptExcel)
        Me.FraOutput.Controls.Add(Me.OptPDF)
        Me.FraOutput.Controls.Add(Me.OptPrinter)
        Me.FraOutput.Controls.Add(Me.OptPreview)
        Me.FraOutput.Controls.Add(Me.ChkKeepExcel)
        Me.FraOutput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraOutput.Location = New System.Drawing.Point(12, 12)
        Me.FraOutput.Name = "FraOutput"
        Me.FraOutput.Size = New System.Drawing.Size(276, 150)
        Me.FraOutput.TabIndex = 0
        Me.FraOutput.TabStop = False
        Me.FraOutput.Text = "Output"
        '
        'OptExcel
        '
        Me.OptExcel.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptExcel.Location = New System.Drawing.Point(16, 22)
        Me.OptExcel.Name = "OptExcel"
        Me.OptExcel.Size = New System.Drawing.Size(240, 22)
        Me.OptExcel.TabIndex = 1
        Me.OptExcel.Text = "Excel file"
        Me.OptExcel.UseVisualStyleBackColor = True
        '
        'OptPDF
        '
        Me.OptPDF.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptPDF.Location = New System.Drawing.Point(16, 46)
        Me.OptPDF.Name = "OptPDF"
        Me.OptPDF.Size = New System.Drawing.Size(240, 22)
        Me.OptPDF.TabIndex = 2
        Me.OptPDF.Text = "PDF file"
        Me.OptPDF.UseVisualStyleBackColor = True
        '
        'OptPrinter
        '
        Me.OptPrinter.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptPrinter.Location = New System.Drawing.Point(16, 70)
        Me.OptPrinter.Name = "OptPrinter"
        Me.OptPrinter.Size = New System.Drawing.Size(240, 22)
        Me.OptPrinter.TabIndex = 3
        Me.OptPrinter.Text = "Printer"
        Me.OptPrinter.UseVisualStyleBackColor = True
        '
        'OptPreview
        '
        Me.OptPreview.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptPreview.Location = New System.Drawing.Point(16, 94)
        Me.OptPreview.Name = "OptPreview"
        Me.OptPreview.Size = New System.Drawing.Size(240, 22)
        Me.OptPreview.TabIndex = 4
        Me.OptPreview.Text = "Print preview"
        Me.OptPreview.UseVisualStyleBackColor = True
        '
        'ChkKeepExcel
        '
        Me.ChkKeepExcel.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkKeepExcel.Location = New System.Drawing.Point(16, 120)
        Me.ChkKeepExcel.Name = "ChkKeepExcel"
        Me.ChkKeepExcel.Size = New System.Drawing.Size(240, 22)
        Me.ChkKeepExcel.TabIndex = 5
        Me.ChkKeepExcel.Text = "Keep the Excel file as well"
        Me.ChkKeepExcel.UseVisualStyleBackColor = True
        '
        'Command1
        '
        Me.Command1.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.Location = New System.Drawing.Point(24, 180)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(89, 28)
        Me.Command1.TabIndex = 6
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = True
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Exit_Renamed.Location = New System.Drawing.Point(187, 180)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
        Me.Exit_Renamed.TabIndex = 7
        Me.Exit_Renamed.Text = "&OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = True
        '
        'PrintOptions
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(300, 226)
        Me.Controls.Add(Me.FraOutput)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Exit_Renamed)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Print Options"
        Me.FraOutput.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents FraOutput As System.Windows.Forms.GroupBox
    Public WithEvents OptExcel As System.Windows.Forms.RadioButton
    Public WithEvents OptPDF As System.Windows.Forms.RadioButton
    Public WithEvents OptPrinter As System.Windows.Forms.RadioButton
    Public WithEvents OptPreview As System.Windows.Forms.RadioButton
    Public WithEvents ChkKeepExcel As System.Windows.Forms.CheckBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
End Class
