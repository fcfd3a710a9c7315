<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Preferences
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
        Me.FraYear = New System.Windows.Forms.GroupBox()
        Me.LblFirstMonth = New System.Windows.Forms.Label()
        Me.CmbFirstMonth = New System.Windows.Forms.ComboBox()
        Me.LblCurrentYear = New System.Windows.Forms.Label()
        Me.TxtCurrentYear = New System.Windows.Forms.TextBox()
        Me.ChkDatefromKeys = New System.Windows.Forms.CheckBox()
        Me.FraReports = New System.Windows.Forms.GroupBox()
        Me.ChkNoCompanyAddress = New System.Windows.Forms.CheckBox()
        Me.ChkLeaveExcelClosed = New System.Windows.Forms.CheckBox()
        Me.ChkSpacesforZeros = New System.Windows.Forms.CheckBox()
        Me.LblPTLines = New System.Windows.Forms.Label()
        Me.TxtPTLines = New System.Windows.Forms.TextBox()
        Me.LblLSLines = New System.Windows.Forms.Label()
        Me.TxtLSLines = New System.Windows.Forms.TextBox()
        Me.FraLabels = New System.Windows.Forms.GroupBox()
        Me.OptPortrait = New System.Windows.Forms.RadioButton()
        Me.OptLandscape = New System.Windows.Forms.RadioButton()
        Me.FraCargo = New System.Windows.Forms.GroupBox()
        Me.OptStatic = New System.Windows.Forms.RadioButton()
        Me.OptInteractive = New System.Windows.Forms.RadioButton()
        Me.ChkManyShipRecords = New System.Windows.Forms.CheckBox()
        Me.FraShipping = New System.Windows.Forms.GroupBox()
        Me.LblCarrierIn = New System.Windows.Forms.Label()
        Me.TxtCarrierIn = New System.Windows.Forms.TextBox()
        Me.LblCarrierOut = New System.Windows.Forms.Label()
        Me.TxtCarrierOut = New System.Windows.Forms.TextBox()
        Me.LblShippingTermIn = New System.Windows.Forms.Label()
        Me.TxtShippingTermIn = New System.Windows.Forms.TextBox()
        Me.LblShippingTermOut = New System.Windows.Forms.Label()
        Me.TxtShippingTermOut = New System.Windows.Forms.TextBox()
        Me.FraOther = New System.Windows.Forms.GroupBox()
        Me.ChkRetainPW = New System.Windows.Forms.CheckBox()
        Me.LblMyDot = New System.Windows.Forms.Label()
        Me.TxtMyDot = New System.Windows.Forms.TextBox()
        Me.LblMyDotChoice = New System.Windows.Forms.Label()
        Me.TxtMyDotChoice = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Exit_Renamed = New System.Windows.Forms.Button()
        Me.FraYear.SuspendLayout()
        Me.FraReports.SuspendLayout()
        Me.FraLabels.SuspendLayout()
        Me.FraCargo.SuspendLayout()
        Me.FraShipping.SuspendLayout()
        Me.FraOther.SuspendLayout()
        Me.SuspendLayout()
        '
        'FraYear
        '
        Me.FraYear.Controls.Add(Me.LblFirstMonth)
        Me.FraYear.Controls.Add(Me.CmbFirstMonth)
        Me.FraYear.Controls.Add(Me.LblCurrentYear)
        Me.FraYear.Controls.Add(Me.TxtCurrentYear)
        Me.FraYear.Controls.Add(Me.ChkDatefromKeys)
        Me.FraYear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraYear.Location = New System.Drawing.Point(12, 12)
        Me.FraYear.Name = "FraYear"
        Me.FraYear.Size = New System.Drawing.Size(260, 110)
        Me.FraYear.TabIndex = 0
        Me.FraYear.TabStop = False
        Me.FraYear.Text = "Financial year"
        '
        'LblFirstMonth
        '
        Me.LblFirstMonth.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFirstMonth.Location = New System.Drawing.Point(12, 24)
        Me.LblFirstMonth.Name = "LblFirstMonth"
        Me.LblFirstMonth.Size = New System.Drawing.Size(96, 20)
        Me.LblFirstMonth.TabIndex = 1
        Me.LblFirstMonth.Text = "First month"
        '
        'CmbFirstMonth
        '
        Me.CmbFirstMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbFirstMonth.Location = New System.Drawing.Point(110, 21)
        Me.CmbFirstMonth.Name = "CmbFirstMonth"
        Me.CmbFirstMonth.Size = New System.Drawing.Size(130, 21)
        Me.CmbFirstMonth.TabIndex = 2
        '
        'LblCurrentYear
        '
        Me.LblCurrentYear.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCurrentYear.Location = New System.Drawing.Point(12, 52)
        Me.LblCurrentYear.Name = "LblCurrentYear"
        Me.LblCurrentYear.Size = New System.Drawing.Size(96, 20)
        Me.LblCurrentYear.TabIndex = 3
        Me.LblCurrentYear.Text = "Current year"
        '
        'TxtCurrentYear
        '
        Me.TxtCurrentYear.Location = New System.Drawing.Point(110, 49)
        Me.TxtCurrentYear.Name = "TxtCurrentYear"
        Me.TxtCurrentYear.Size = New System.Drawing.Size(60, 20)
        Me.TxtCurrentYear.TabIndex = 4
        '
        'ChkDatefromKeys
        '
        Me.ChkDatefromKeys.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkDatefromKeys.Location = New System.Drawing.Point(12, 78)
        Me.ChkDatefromKeys.Name = "ChkDatefromKeys"
        Me.ChkDatefromKeys.Size = New System.Drawing.Size(230, 22)
        Me.ChkDatefromKeys.TabIndex = 5
        Me.ChkDatefromKeys.Text = "Type the report dates in"
        Me.ChkDatefromKeys.UseVisualStyleBackColor = True
        '
        'FraReports
        '
        Me.FraReports.Controls.Add(Me.ChkNoCompanyAddress)
        Me.FraReports.Controls.Add(Me.ChkLeaveExcelClosed)
        Me.FraReports.Controls.Add(Me.ChkSpacesforZeros)
        Me.FraReports.Controls.Add(Me.LblPTLines)
        Me.FraReports.Controls.Add(Me.TxtPTLines)
        Me.FraReports.Controls.Add(Me.LblLSLines)
        Me.FraReports.Controls.Add(Me.TxtLSLines)
        Me.FraReports.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraReports.Location = New System.Drawing.Point(284, 12)
        Me.FraReports.Name = "FraReports"
        Me.FraReports.Size = New System.Drawing.Size(264, 150)
        Me.FraReports.TabIndex = 6
        Me.FraReports.TabStop = False
        Me.FraReports.Text = "Reports"
        '
        'ChkNoCompanyAddress
        '
        Me.ChkNoCompanyAddress.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkNoCompanyAddress.Location = New System.Drawing.Point(12, 22)
        Me.ChkNoCompanyAddress.Name = "ChkNoCompanyAddress"
        Me.ChkNoCompanyAddress.Size = New System.Drawing.Size(246, 22)
        Me.ChkNoCompanyAddress.TabIndex = 7
        Me.ChkNoCompanyAddress.Text = "No company address in headings"
        Me.ChkNoCompanyAddress.UseVisualStyleBackColor = True
        '
        'ChkLeaveExcelClosed
        '
        Me.ChkLeaveExcelClosed.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkLeaveExcelClosed.Location = New System.Drawing.Point(12, 46)
        Me.ChkLeaveExcelClosed.Name = "ChkLeaveExcelClosed"
        Me.ChkLeaveExcelClosed.Size = New System.Drawing.Size(246, 22)
        Me.ChkLeaveExcelClosed.TabIndex = 8
        Me.ChkLeaveExcelClosed.Text = "Leave Excel closed afterwards"
        Me.ChkLeaveExcelClosed.UseVisualStyleBackColor = True
        '
        'ChkSpacesforZeros
        '
        Me.ChkSpacesforZeros.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkSpacesforZeros.Location = New System.Drawing.Point(12, 70)
        Me.ChkSpacesforZeros.Name = "ChkSpacesforZeros"
        Me.ChkSpacesforZeros.Size = New System.Drawing.Size(246, 22)
        Me.ChkSpacesforZeros.TabIndex = 9
        Me.ChkSpacesforZeros.Text = "Spaces for zeroes"
        Me.ChkSpacesforZeros.UseVisualStyleBackColor = True
        '
        'LblPTLines
        '
        Me.LblPTLines.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPTLines.Location = New System.Drawing.Point(12, 98)
        Me.LblPTLines.Name = "LblPTLines"
        Me.LblPTLines.Size = New System.Drawing.Size(116, 20)
        Me.LblPTLines.TabIndex = 10
        Me.LblPTLines.Text = "Portrait lines"
        '
        'TxtPTLines
        '
        Me.TxtPTLines.Location = New System.Drawing.Point(130, 95)
        Me.TxtPTLines.Name = "TxtPTLines"
        Me.TxtPTLines.Size = New System.Drawing.Size(50, 20)
        Me.TxtPTLines.TabIndex = 11
        '
        'LblLSLines
        '
        Me.LblLSLines.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblLSLines.Location = New System.Drawing.Point(12, 124)
        Me.LblLSLines.Name = "LblLSLines"
        Me.LblLSLines.Size = New System.Drawing.Size(116, 20)
        Me.LblLSLines.TabIndex = 12
        Me.LblLSLines.Text = "Landscape lines"
        '
        'TxtLSLines
        '
        Me.TxtLSLines.Location = New System.Drawing.Point(130, 121)
        Me.TxtLSLines.Name = "TxtLSLines"
        Me.TxtLSLines.Size = New System.Drawing.Size(50, 20)
        Me.TxtLSLines.TabIndex = 13
        '
        'FraLabels
        '
        Me.FraLabels.Controls.Add(Me.OptPortrait)
        Me.FraLabels.Controls.Add(Me.OptLandscape)
        Me.FraLabels.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraLabels.Location = New System.Drawing.Point(12, 130)
        Me.FraLabels.Name = "FraLabels"
        Me.FraLabels.Size = New System.Drawing.Size(260, 60)
        Me.FraLabels.TabIndex = 14
        Me.FraLabels.TabStop = False
        Me.FraLabels.Text = "Item labels"
        '
        'OptPortrait
        '
        Me.OptPortrait.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptPortrait.Location = New System.Drawing.Point(12, 24)
        Me.OptPortrait.Name = "OptPortrait"
        Me.OptPortrait.Size = New System.Drawing.Size(110, 22)
        Me.OptPortrait.TabIndex = 15
        Me.OptPortrait.Text = "Portrait"
        Me.OptPortrait.UseVisualStyleBackColor = True
        '
        'OptLandscape
        '
        Me.OptLandscape.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptLandscape.Location = New System.Drawing.Point(130, 24)
        Me.OptLandscape.Name = "OptLandscape"
        Me.OptLandscape.Size = New System.Drawing.Size(110, 22)
        Me.OptLandscape.TabIndex = 16
        Me.OptLandscape.Text = "Landscape"
        Me.OptLandscape.UseVisualStyleBackColor = True
        '
        'FraCargo
        '
        Me.FraCargo.Controls.Add(Me.OptStatic)
        Me.FraCargo.Controls.Add(Me.OptInteractive)
        Me.FraCargo.Controls.Add(Me.ChkManyShipRecords)
        Me.FraCargo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraCargo.Location = New System.Drawing.Point(12, 198)
        Me.FraCargo.Name = "FraCargo"
        Me.FraCargo.Size = New System.Drawing.Size(260, 110)
        Me.FraCargo.TabIndex = 17
        Me.FraCargo.TabStop = False
        Me.FraCargo.Text = "Cargo Processes"
        '
        'OptStatic
        '
        Me.OptStatic.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptStatic.Location = New System.Drawing.Point(12, 22)
        Me.OptStatic.Name = "OptStatic"
        Me.OptStatic.Size = New System.Drawing.Size(236, 22)
        Me.OptStatic.TabIndex = 18
        Me.OptStatic.Text = "Static ReOrder report"
        Me.OptStatic.UseVisualStyleBackColor = True
        '
        'OptInteractive
        '
        Me.OptInteractive.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptInteractive.Location = New System.Drawing.Point(12, 46)
        Me.OptInteractive.Name = "OptInteractive"
        Me.OptInteractive.Size = New System.Drawing.Size(236, 22)
        Me.OptInteractive.TabIndex = 19
        Me.OptInteractive.Text = "Interactive ReOrder report"
        Me.OptInteractive.UseVisualStyleBackColor = True
        '
        'ChkManyShipRecords
        '
        Me.ChkManyShipRecords.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkManyShipRecords.Location = New System.Drawing.Point(12, 74)
        Me.ChkManyShipRecords.Name = "ChkManyShipRecords"
        Me.ChkManyShipRecords.Size = New System.Drawing.Size(236, 22)
        Me.ChkManyShipRecords.TabIndex = 20
        Me.ChkManyShipRecords.Text = "Use many shipping records"
        Me.ChkManyShipRecords.UseVisualStyleBackColor = True
        '
        'FraShipping
        '
        Me.FraShipping.Controls.Add(Me.LblCarrierIn)
        Me.FraShipping.Controls.Add(Me.TxtCarrierIn)
        Me.FraShipping.Controls.Add(Me.LblCarrierOut)
        Me.FraShipping.Controls.Add(Me.TxtCarrierOut)
        Me.FraShipping.Controls.Add(Me.LblShippingTermIn)
        Me.FraShipping.Controls.Add(Me.TxtShippingTermIn)
        Me.FraShipping.Controls.Add(Me.LblShippingTermOut)
        Me.FraShipping.Controls.Add(Me.TxtShippingTermOut)
        Me.FraShipping.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraShipping.Location = New System.Drawing.Point(284, 170)
        Me.FraShipping.Name = "FraShipping"
        Me.FraShipping.Size = New System.Drawing.Size(264, 138)
        Me.FraShipping.TabIndex = 21
        Me.FraShipping.TabStop = False
        Me.FraShipping.Text = "Shipping terms"
        '
        'LblCarrierIn
        '
        Me.LblCarrierIn.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCarrierIn.Location = New System.Drawing.Point(12, 24)
        Me.LblCarrierIn.Name = "LblCarrierIn"
        Me.LblCarrierIn.Size = New System.Drawing.Size(116, 20)
        Me.LblCarrierIn.TabIndex = 22
        Me.LblCarrierIn.Text = "Carrier in"
        '
        'TxtCarrierIn
        '
        Me.TxtCarrierIn.Location = New System.Drawing.Point(130, 21)
        Me.TxtCarrierIn.Name = "TxtCarrierIn"
        Me.TxtCarrierIn.Size = New System.Drawing.Size(120, 20)
        Me.TxtCarrierIn.TabIndex = 23
        '
        'LblCarrierOut
        '
        Me.LblCarrierOut.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCarrierOut.Location = New System.Drawing.Point(12, 52)
        Me.LblCarrierOut.Name = "LblCarrierOut"
        Me.LblCarrierOut.Size = New System.Drawing.Size(116, 20)
        Me.LblCarrierOut.TabIndex = 24
        Me.LblCarrierOut.Text = "Carrier out"
        '
        'TxtCarrierOut
        '
        Me.TxtCarrierOut.Location = New System.Drawing.Point(130, 49)
        Me.TxtCarrierOut.Name = "TxtCarrierOut"
        Me.TxtCarrierOut.Size = New System.Drawing.Size(120, 20)
        Me.TxtCarrierOut.TabIndex = 25
        '
        'LblShippingTermIn
        '
        Me.LblShippingTermIn.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblShippingTermIn.Location = New System.Drawing.Point(12, 80)
        Me.LblShippingTermIn.Name = "LblShippingTermIn"
        Me.LblShippingTermIn.Size = New System.Drawing.Size(116, 20)
        Me.LblShippingTermIn.TabIndex = 26
        Me.LblShippingTermIn.Text = "Shipping term in"
        '
        'TxtShippingTermIn
        '
        Me.TxtShippingTermIn.Location = New System.Drawing.Point(130, 77)
        Me.TxtShippingTermIn.Name = "TxtShippingTermIn"
        Me.TxtShippingTermIn.Size = New System.Drawing.Size(120, 20)
        Me.TxtShippingTermIn.TabIndex = 27
        '
        'LblShippingTermOut
        '
        Me.LblShippingTermOut.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblShippingTermOut.Location = New System.Drawing.Point(12, 108)
        Me.LblShippingTermOut.Name = "LblShippingTermOut"
        Me.LblShippingTermOut.Size = New System.Drawing.Size(116, 20)
        Me.LblShippingTermOut.TabIndex = 28
        Me.LblShippingTermOut.Text = "Shipping term out"
        '
        'TxtShippingTermOut
        '
        Me.TxtShippingTermOut.Location = New System.Drawing.Point(130, 105)
        Me.TxtShippingTermOut.Name = "TxtShippingTermOut"
        Me.TxtShippingTermOut.Size = New System.Drawing.Size(120, 20)
        Me.TxtShippingTermOut.TabIndex = 29
        '
        'FraOther
        '
        Me.FraOther.Controls.Add(Me.ChkRetainPW)
        Me.FraOther.Controls.Add(Me.LblMyDot)
        Me.FraOther.Controls.Add(Me.TxtMyDot)
        Me.FraOther.Controls.Add(Me.LblMyDotChoice)
        Me.FraOther.Controls.Add(Me.TxtMyDotChoice)
        Me.FraOther.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraOther.Location = New System.Drawing.Point(12, 316)
        Me.FraOther.Name = "FraOther"
        Me.FraOther.Size = New System.Drawing.Size(536, 80)
        Me.FraOther.TabIndex = 30
        Me.FraOther.TabStop = False
        Me.FraOther.Text = "Other"
        '
        'ChkRetainPW
        '
        Me.ChkRetainPW.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRetainPW.Location = New System.Drawing.Point(12, 22)
        Me.ChkRetainPW.Name = "ChkRetainPW"
        Me.ChkRetainPW.Size = New System.Drawing.Size(300, 22)
        Me.ChkRetainPW.TabIndex = 31
        Me.ChkRetainPW.Text = "Keep the passwords in the settings file"
        Me.ChkRetainPW.UseVisualStyleBackColor = True
        '
        'LblMyDot
        '
        Me.LblMyDot.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMyDot.Location = New System.Drawing.Point(12, 50)
        Me.LblMyDot.Name = "LblMyDot"
        Me.LblMyDot.Size = New System.Drawing.Size(96, 20)
        Me.LblMyDot.TabIndex = 32
        Me.LblMyDot.Text = "MYDot"
        '
        'TxtMyDot
        '
        Me.TxtMyDot.Location = New System.Drawing.Point(110, 47)
        Me.TxtMyDot.Name = "TxtMyDot"
        Me.TxtMyDot.Size = New System.Drawing.Size(60, 20)
        Me.TxtMyDot.TabIndex = 33
        '
        'LblMyDotChoice
        '
        Me.LblMyDotChoice.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMyDotChoice.Location = New System.Drawing.Point(290, 50)
        Me.LblMyDotChoice.Name = "LblMyDotChoice"
        Me.LblMyDotChoice.Size = New System.Drawing.Size(106, 20)
        Me.LblMyDotChoice.TabIndex = 34
        Me.LblMyDotChoice.Text = "MYDot choice"
        '
        'TxtMyDotChoice
        '
        Me.TxtMyDotChoice.Location = New System.Drawing.Point(400, 47)
        Me.TxtMyDotChoice.Name = "TxtMyDotChoice"
        Me.TxtMyDotChoice.Size = New System.Drawing.Size(120, 20)
        Me.TxtMyDotChoice.TabIndex = 35
        '
        'Command1
        '
        Me.Command1.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.Location = New System.Drawing.Point(24, 410)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(89, 28)
        Me.Command1.TabIndex = 36
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = True
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Exit_Renamed.Location = New System.Drawing.Point(447, 410)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
        Me.Exit_Renamed.TabIndex = 37
        Me.Exit_Renamed.Text = "&OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = True
        '
        'Preferences
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(560, 452)
        Me.Controls.Add(Me.FraYear)
        Me.Controls.Add(Me.FraReports)
        Me.Controls.Add(Me.FraLabels)
        Me.Controls.Add(Me.FraCargo)
        Me.Controls.Add(Me.FraShipping)
        Me.Controls.Add(Me.FraOther)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Exit_Renamed)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Preferences"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Preferences"
        Me.FraOther.ResumeLayout(False)
        Me.FraOther.PerformLayout()
        Me.FraShipping.ResumeLayout(False)
        Me.FraShipping.PerformLayout()
        Me.FraCargo.ResumeLayout(False)
        Me.FraLabels.ResumeLayout(False)
        Me.FraReports.ResumeLayout(False)
        Me.FraReports.PerformLayout()
        Me.FraYear.ResumeLayout(False)
        Me.FraYear.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents FraYear As System.Windows.Forms.GroupBox
    Public WithEvents LblFirstMonth As System.Windows.Forms.Label
    Public WithEvents CmbFirstMonth As System.Windows.Forms.ComboBox
    Public WithEvents LblCurrentYear As System.Windows.Forms.Label
    Public WithEvents TxtCurrentYear As System.Windows.Forms.TextBox
    Public WithEvents ChkDatefromKeys As System.Windows.Forms.CheckBox
    Public WithEvents FraReports As System.Windows.Forms.GroupBox
    Public WithEvents ChkNoCompanyAddress As System.Windows.Forms.CheckBox
    Public WithEvents ChkLeaveExcelClosed As System.Windows.Forms.CheckBox
    Public WithEvents ChkSpacesforZeros As System.Windows.Forms.CheckBox
    Public WithEvents LblPTLines As System.Windows.Forms.Label
    Public WithEvents TxtPTLines As System.Windows.Forms.TextBox
    Public WithEvents LblLSLines As System.Windows.Forms.Label
    Public WithEvents TxtLSLines As System.Windows.Forms.TextBox
    Public WithEvents FraLabels As System.Windows.Forms.GroupBox
    Public WithEvents OptPortrait As System.Windows.Forms.RadioButton
    Public WithEvents OptLandscape As System.Windows.Forms.RadioButton
    Public WithEvents FraCargo As System.Windows.Forms.GroupBox
    Public WithEvents OptStatic As System.Windows.Forms.RadioButton
    Public WithEvents OptInteractive As System.Windows.Forms.RadioButton
    Public WithEvents ChkManyShipRecords As System.Windows.Forms.CheckBox
    Public WithEvents FraShipping As System.Windows.Forms.GroupBox
    Public WithEvents LblCarrierIn As System.Windows.Forms.Label
    Public WithEvents TxtCarrierIn As System.Windows.Forms.TextBox
    Public WithEvents LblCarrierOut As System.Windows.Forms.Label
    Public WithEvents TxtCarrierOut As System.Windows.Forms.TextBox
    Public WithEvents LblShippingTermIn As System.Windows.Forms.Label
    Public WithEvents TxtShippingTermIn As System.Windows.Forms.TextBox
    Public WithEvents LblShippingTermOut As System.Windows.Forms.Label
    Public WithEvents TxtShippingTermOut As System.Windows.Forms.TextBox
    Public WithEvents FraOther As System.Windows.Forms.GroupBox
    Public WithEvents ChkRetainPW As System.Windows.Forms.CheckBox
    Public WithEvents LblMyDot As System.Windows.Forms.Label
    Public WithEvents TxtMyDot As System.Windows.Forms.TextBox
    Public WithEvents LblMyDotChoice As System.Windows.Forms.Label
    Public WithEvents TxtMyDotChoice As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
End Class
