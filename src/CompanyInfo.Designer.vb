<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompanyInfo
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
        Me.FraCompany = New System.Windows.Forms.GroupBox()
        Me.LblNameCap = New System.Windows.Forms.Label()
        Me.LblName = New System.Windows.Forms.Label()
        Me.LblAddressCap = New System.Windows.Forms.Label()
        Me.LblAddress = New System.Windows.Forms.Label()
        Me.LblPhoneCap = New System.Windows.Forms.Label()
        Me.LblPhone = New System.Windows.Forms.Label()
        Me.LblFaxCap = New System.Windows.Forms.Label()
        Me.LblFax = New System.Windows.Forms.Label()
        Me.LblSerialCap = New System.Windows.Forms.Label()
        Me.LblSerial = New System.Windows.Forms.Label()
        Me.FraContact = New System.Windows.Forms.GroupBox()
        Me.ChkPhone = New System.Windows.Forms.CheckBox()
        Me.ChkFax = New System.Windows.Forms.CheckBox()
        Me.FraLinked = New System.Windows.Forms.GroupBox()
        Me.LblLinked = New System.Windows.Forms.Label()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Exit_Renamed = New System.Windows.Forms.Button()
        Me.FraCompany.SuspendLayout()
        Me.FraContact.SuspendLayout()
        Me.FraLinked.SuspendLayout()
        Me.SuspendLayout()
        '
        'FraCompany
        '
        Me.FraCompany.Controls.Add(Me.LblNameCap)
        Me.FraCompany.Controls.Add(Me.LblName)
        Me.FraCompany.Controls.Add(Me.LblAddressCap)
        Me.FraCompany.Controls.Add(Me.LblAddress)
        Me.FraCompany.Controls.Add(Me.LblPhoneCap)
        Me.FraCompany.Controls.Add(Me.LblPhone)
        Me.FraCompany.Controls.Add(Me.LblFaxCap)
        Me.FraCompany.Controls.Add(Me.LblFax)
        Me.FraCompany.Controls.Add(Me.LblSerialCap)
        Me.FraCompany.Controls.Add(Me.LblSerial)
        Me.FraCompany.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraCompany.Location = New System.Drawing.Point(12, 12)
        Me.FraCompany.Name = "FraCompany"
        Me.FraCompany.Size = New System.Drawing.Size(436, 212)
        Me.FraCompany.TabIndex = 0
        Me.FraCompany.TabStop = False
        Me.FraCompany.Text = "Company"
        '
        'LblNameCap
        '
        Me.LblNameCap.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblNameCap.Location = New System.Drawing.Point(12, 24)
        Me.LblNameCap.Name = "LblNameCap"
        Me.LblNameCap.Size = New System.Drawing.Size(96, 20)
        Me.LblNameCap.TabIndex = 1
        Me.LblNameCap.Text = "Name"
        '
        'LblName
        '
        Me.LblName.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblName.Location = New System.Drawing.Point(110, 24)
        Me.LblName.Name = "LblName"
        Me.LblName.Size = New System.Drawing.Size(314, 20)
        Me.LblName.TabIndex = 2
        '
        'LblAddressCap
        '
        Me.LblAddressCap.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAddressCap.Location = New System.Drawing.Point(12, 48)
        Me.LblAddressCap.Name = "LblAddressCap"
        Me.LblAddressCap.Size = New System.Drawing.Size(96, 20)
        Me.LblAddressCap.TabIndex = 3
        Me.LblAddressCap.Text = "Address"
        '
        'LblAddress
        '
        Me.LblAddress.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAddress.Location = New System.Drawing.Point(110, 48)
        Me.LblAddress.Name = "LblAddress"
        Me.LblAddress.Size = New System.Drawing.Size(314, 80)
        Me.LblAddress.TabIndex = 4
        '
        'LblPhoneCap
        '
        Me.LblPhoneCap.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPhoneCap.Location = New System.Drawing.Point(12, 132)
        Me.LblPhoneCap.Name = "LblPhoneCap"
        Me.LblPhoneCap.Size = New System.Drawing.Size(96, 20)
        Me.LblPhoneCap.TabIndex = 5
        Me.LblPhoneCap.Text = "Phone"
        '
        'LblPhone
        '
        Me.LblPhone.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPhone.Location = New System.Drawing.Point(110, 132)
        Me.LblPhone.Name = "LblPhone"
        Me.LblPhone.Size = New System.Drawing.Size(314, 20)
        Me.LblPhone.TabIndex = 6
        '
        'LblFaxCap
        '
        Me.LblFaxCap.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFaxCap.Location = New System.Drawing.Point(12, 156)
        Me.LblFaxCap.Name = "LblFaxCap"
        Me.LblFaxCap.Size = New System.Drawing.Size(96, 20)
        Me.LblFaxCap.TabIndex = 7
        Me.LblFaxCap.Text = "Fax"
        '
        'LblFax
        '
        Me.LblFax.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFax.Location = New System.Drawing.Point(110, 156)
        Me.LblFax.Name = "LblFax"
        Me.LblFax.Size = New System.Drawing.Size(314, 20)
        Me.LblFax.TabIndex = 8
        '
        'LblSerialCap
        '
        Me.LblSerialCap.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSerialCap.Location = New System.Drawing.Point(12, 180)
        Me.LblSerialCap.Name = "LblSerialCap"
        Me.LblSerialCap.Size = New System.Drawing.Size(96, 20)
        Me.LblSerialCap.TabIndex = 9
        Me.LblSerialCap.Text = "Serial number"
        '
        'LblSerial
        '
        Me.LblSerial.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSerial.Location = New System.Drawing.Point(110, 180)
        Me.LblSerial.Name = "LblSerial"
        Me.LblSerial.Size = New System.Drawing.Size(314, 20)
        Me.LblSerial.TabIndex = 10
        '
        'FraContact
        '
        Me.FraContact.Controls.Add(Me.ChkPhone)
        Me.FraContact.Controls.Add(Me.ChkFax)
        Me.FraContact.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraContact.Location = New System.Drawing.Point(12, 232)
        Me.FraContact.Name = "FraContact"
        Me.FraContact.Size = New System.Drawing.Size(436, 54)
        Me.FraContact.TabIndex = 11
        Me.FraContact.TabStop = False
        Me.FraContact.Text = "Report headings show"
        '
        'ChkPhone
        '
        Me.ChkPhone.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkPhone.Location = New System.Drawing.Point(12, 22)
        Me.ChkPhone.Name = "ChkPhone"
        Me.ChkPhone.Size = New System.Drawing.Size(100, 22)
        Me.ChkPhone.TabIndex = 12
        Me.ChkPhone.Text = "Phone"
        Me.ChkPhone.UseVisualStyleBackColor = True
        '
        'ChkFax
        '
        Me.ChkFax.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkFax.Location = New System.Drawing.Point(130, 22)
        Me.ChkFax.Name = "ChkFax"
        Me.ChkFax.Size = New System.Drawing.Size(100, 22)
        Me.ChkFax.TabIndex = 13
        Me.ChkFax.Text = "Fax"
        Me.ChkFax.UseVisualStyleBackColor = True
        '
        'FraLinked
        '
        Me.FraLinked.Controls.Add(Me.LblLinked)
        Me.FraLinked.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraLinked.Location = New System.Drawing.Point(12, 294)
        Me.FraLinked.Name = "FraLinked"
        Me.FraLinked.Size = New System.Drawing.Size(436, 100)
        Me.FraLinked.TabIndex = 14
        Me.FraLinked.TabStop = False
        Me.FraLinked.Text = "Linked accounts"
        '
        'LblLinked
        '
        Me.LblLinked.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblLinked.Location = New System.Drawing.Point(12, 20)
        Me.LblLinked.Name = "LblLinked"
        Me.LblLinked.Size = New System.Drawing.Size(412, 72)
        Me.LblLinked.TabIndex = 15
        '
        'Command1
        '
        Me.Command1.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Command1.Location = New System.Drawing.Point(24, 410)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(89, 28)
        Me.Command1.TabIndex = 16
        Me.Command1.Text = "Cancel"
        Me.Command1.UseVisualStyleBackColor = True
        '
        'Exit_Renamed
        '
        Me.Exit_Renamed.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Exit_Renamed.Location = New System.Drawing.Point(347, 410)
        Me.Exit_Renamed.Name = "Exit_Renamed"
        Me.Exit_Renamed.Size = New System.Drawing.Size(89, 28)
        Me.Exit_Renamed.TabIndex = 17
        Me.Exit_Renamed.Text = "&OK"
        Me.Exit_Renamed.UseVisualStyleBackColor = True
        '
        'CompanyInfo
        '
        Me.AcceptButton = Me.Exit_Renamed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Command1
        Me.ClientSize = New System.Drawing.Size(460, 452)
        Me.Controls.Add(Me.FraCompany)
        Me.Controls.Add(Me.FraContact)
        Me.Controls.Add(Me.FraLinked)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Exit_Renamed)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CompanyInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Company Information"
        Me.FraLinked.ResumeLayout(False)
        Me.FraContact.ResumeLayout(False)
        Me.FraCompany.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents FraCompany As System.Windows.Forms.GroupBox
    Public WithEvents LblNameCap As System.Windows.Forms.Label
    Public WithEvents LblName As System.Windows.Forms.Label
    Public WithEvents LblAddressCap As System.Windows.Forms.Label
    Public WithEvents LblAddress As System.Windows.Forms.Label
    Public WithEvents LblPhoneCap As System.Windows.Forms.Label
    Public WithEvents LblPhone As System.Windows.Forms.Label
    Public WithEvents LblFaxCap As System.Windows.Forms.Label
    Public WithEvents LblFax As System.Windows.Forms.Label
    Public WithEvents LblSerialCap As System.Windows.Forms.Label
    Public WithEvents LblSerial As System.Windows.Forms.Label
    Public WithEvents FraContact As System.Windows.Forms.GroupBox
    Public WithEvents ChkPhone As System.Windows.Forms.CheckBox
    Public WithEvents ChkFax As System.Windows.Forms.CheckBox
    Public WithEvents FraLinked As System.Windows.Forms.GroupBox
    Public WithEvents LblLinked As System.Windows.Forms.Label
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Exit_Renamed As System.Windows.Forms.Button
End Class
