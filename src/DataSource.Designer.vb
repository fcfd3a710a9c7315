<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataSource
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
        Me.FraFiles = New System.Windows.Forms.GroupBox()
        Me.LstFiles = New System.Windows.Forms.ListBox()
        Me.FraLocation = New System.Windows.Forms.GroupBox()
        Me.OptLocal = New System.Windows.Forms.RadioButton()
        Me.OptNetwork = New System.Windows.Forms.RadioButton()
        Me.OptOnline = New System.Windows.Forms.RadioButton()
        Me.LblServer = New System.Windows.Forms.Label()
        Me.TxtServer = New System.Windows.Forms.TextBox()
        Me.CmdList = New System.Windows.Forms.Button()
        Me.FraSignOn = New System.Windows.Forms.GroupBox()
        Me.LblUserID = New System.Windows.Forms.Label()
        Me.TxtUserID = New System.Windows.Forms.TextBox()
        Me.LblPassword = New System.Windows.Forms.Label()
        Me.TxtPassword = New System.Windows.Forms.TextBox()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdConnect = New System.Windows.Forms.Button()
        Me.FraFiles.SuspendLayout()
        Me.FraLocation.SuspendLayout()
        Me.FraSignOn.SuspendLayout()
        Me.SuspendLayout()
        '
        'FraFiles
        '
        Me.FraFiles.Controls.Add(Me.LstFiles)
        Me.FraFiles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraFiles.Location = New System.Drawing.Point(12, 12)
        Me.FraFiles.Name = "FraFiles"
        Me.FraFiles.Size = New System.Drawing.Size(436, 170)
        Me.FraFiles.TabIndex = 0
        Me.FraFiles.TabStop = False
        Me.FraFiles.Text = "Company files"
        '
        'LstFiles
        '
        Me.LstFiles.IntegralHeight = False
        Me.LstFiles.Location = New System.Drawing.Point(12, 22)
        Me.LstFiles.Name = "LstFiles"
        Me.LstFiles.Size = New System.Drawing.Size(412, 134)
        Me.LstFiles.TabIndex = 1
        '
        'FraLocation
        '
        Me.FraLocation.Controls.Add(Me.OptLocal)
        Me.FraLocation.Controls.Add(Me.OptNetwork)
        Me.FraLocation.Controls.Add(Me.OptOnline)
        Me.FraLocation.Controls.Add(Me.LblServer)
        Me.FraLocation.Controls.Add(Me.TxtServer)
        Me.FraLocation.Controls.Add(Me.CmdList)
        Me.FraLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraLocation.Location = New System.Drawing.Point(12, 190)
        Me.FraLocation.Name = "FraLocation"
        Me.FraLocation.Size = New System.Drawing.Size(436, 80)
        Me.FraLocation.TabIndex = 2
        Me.FraLocation.TabStop = False
        Me.FraLocation.Text = "File location"
        '
        'OptLocal
        '
        Me.OptLocal.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptLocal.Location = New System.Drawing.Point(12, 22)
        Me.OptLocal.Name = "OptLocal"
        Me.OptLocal.Size = New System.Drawing.Size(80, 20)
        Me.OptLocal.TabIndex = 3
        Me.OptLocal.Text = "Local"
        Me.OptLocal.UseVisualStyleBackColor = True
        '
        'OptNetwork
        '
        Me.OptNetwork.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptNetwork.Location = New System.Drawing.Point(100, 22)
        Me.OptNetwork.Name = "OptNetwork"
        Me.OptNetwork.Size = New System.Drawing.Size(90, 20)
        Me.OptNetwork.TabIndex = 4
        Me.OptNetwork.Text = "Network"
        Me.OptNetwork.UseVisualStyleBackColor = True
        '
        'OptOnline
        '
        Me.OptOnline.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptOnline.Location = New System.Drawing.Point(200, 22)
        Me.OptOnline.Name = "OptOnline"
        Me.OptOnline.Size = New System.Drawing.Size(80, 20)
        Me.OptOnline.TabIndex = 5
        Me.OptOnline.Text = "Online"
        Me.OptOnline.UseVisualStyleBackColor = True
        '
        'LblServer
        '
        Me.LblServer.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblServer.Location = New System.Drawing.Point(12, 50)
        Me.LblServer.Name = "LblServer"
        Me.LblServer.Size = New System.Drawing.Size(86, 20)
        Me.LblServer.TabIndex = 6
        Me.LblServer.Text = "Server name"
        '
        'TxtServer
        '
        Me.TxtServer.Location = New System.Drawing.Point(100, 47)
        Me.TxtServer.Name = "TxtServer"
        Me.TxtServer.Size = New System.Drawing.Size(200, 20)
        Me.TxtServer.TabIndex = 7
        '
        'CmdList
        '
        Me.CmdList.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdList.Location = New System.Drawing.Point(320, 44)
        Me.CmdList.Name = "CmdList"
        Me.CmdList.Size = New System.Drawing.Size(100, 26)
        Me.CmdList.TabIndex = 8
        Me.CmdList.Text = "List files"
        Me.CmdList.UseVisualStyleBackColor = True
        '
        'FraSignOn
        '
        Me.FraSignOn.Controls.Add(Me.LblUserID)
        Me.FraSignOn.Controls.Add(Me.TxtUserID)
        Me.FraSignOn.Controls.Add(Me.LblPassword)
        Me.FraSignOn.Controls.Add(Me.TxtPassword)
        Me.FraSignOn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraSignOn.Location = New System.Drawing.Point(12, 278)
        Me.FraSignOn.Name = "FraSignOn"
        Me.FraSignOn.Size = New System.Drawing.Size(436, 80)
        Me.FraSignOn.TabIndex = 9
        Me.FraSignOn.TabStop = False
        Me.FraSignOn.Text = "Sign on"
        '
        'LblUserID
        '
        Me.LblUserID.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUserID.Location = New System.Drawing.Point(12, 24)
        Me.LblUserID.Name = "LblUserID"
        Me.LblUserID.Size = New System.Drawing.Size(86, 20)
        Me.LblUserID.TabIndex = 10
        Me.LblUserID.Text = "User ID"
        '
        'TxtUserID
        '
        Me.TxtUserID.Location = New System.Drawing.Point(100, 21)
        Me.TxtUserID.Name = "TxtUserID"
        Me.TxtUserID.Size = New System.Drawing.Size(200, 20)
        Me.TxtUserID.TabIndex = 11
        '
        'LblPassword
        '
        Me.LblPassword.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPassword.Location = New System.Drawing.Point(12, 52)
        Me.LblPassword.Name = "LblPassword"
        Me.LblPassword.Size = New System.Drawing.Size(86, 20)
        Me.LblPassword.TabIndex = 12
        Me.LblPassword.Text = "Password"
        '
        'TxtPassword
        '
        Me.TxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtPassword.Location = New System.Drawing.Point(100, 49)
        Me.TxtPassword.Name = "TxtPassword"
        Me.TxtPassword.Size = New System.Drawing.Size(200, 20)
        Me.TxtPassword.TabIndex = 13
        '
        'CmdCancel
        '
        Me.CmdCancel.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCancel.Location = New System.Drawing.Point(24, 370)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(89, 28)
        Me.CmdCancel.TabIndex = 14
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'CmdConnect
        '
        Me.CmdConnect.Font = New System.Drawing.Font("Verdana", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdConnect.Location = New System.Drawing.Point(347, 370)
        Me.CmdConnect.Name = "CmdConnect"
        Me.CmdConnect.Size = New System.Drawing.Size(89, 28)
        Me.CmdConnect.TabIndex = 15
        Me.CmdConnect.Text = "&Connect"
        Me.CmdConnect.UseVisualStyleBackColor = True
        '
        'DataSource
        '
        Me.AcceptButton = Me.CmdConnect
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(460, 412)
        Me.Controls.Add(Me.FraFiles)
        Me.Controls.Add(Me.FraLocation)
        Me.Controls.Add(Me.FraSignOn)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdConnect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataSource"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MYOB Company File"
        Me.FraSignOn.ResumeLayout(False)
        Me.FraSignOn.PerformLayout()
        Me.FraLocation.ResumeLayout(False)
        Me.FraLocation.PerformLayout()
        Me.FraFiles.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents FraFiles As System.Windows.Forms.GroupBox
    Public WithEvents LstFiles As System.Windows.Forms.ListBox
    Public WithEvents FraLocation As System.Windows.Forms.GroupBox
    Public WithEvents OptLocal As System.Windows.Forms.RadioButton
    Public WithEvents OptNetwork As System.Windows.Forms.RadioButton
    Public WithEvents OptOnline As System.Windows.Forms.RadioButton
    Public WithEvents LblServer As System.Windows.Forms.Label
    Public WithEvents TxtServer As System.Windows.Forms.TextBox
    Public WithEvents CmdList As System.Windows.Forms.Button
    Public WithEvents FraSignOn As System.Windows.Forms.GroupBox
    Public WithEvents LblUserID As System.Windows.Forms.Label
    Public WithEvents TxtUserID As System.Windows.Forms.TextBox
    Public WithEvents LblPassword As System.Windows.Forms.Label
    Public WithEvents TxtPassword As System.Windows.Forms.TextBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdConnect As System.Windows.Forms.Button
End Class
