<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSQLServers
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSQLServers))
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.txtDB = New System.Windows.Forms.TextBox()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.lblDB = New System.Windows.Forms.Label()
        Me.dgServers = New System.Windows.Forms.DataGridView()
        Me.Servername = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ServerDestination = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.isTrusted = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblServerType = New System.Windows.Forms.Label()
        Me.cboServerDestination = New System.Windows.Forms.ComboBox()
        Me.cboOemType = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboServerType = New System.Windows.Forms.ComboBox()
        Me.lbluserName = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtDSNName = New System.Windows.Forms.TextBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.ss = New System.Windows.Forms.StatusStrip()
        Me.statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.txtPassword2 = New System.Windows.Forms.TextBox()
        Me.gbPassword = New System.Windows.Forms.GroupBox()
        Me.ckTrusted = New System.Windows.Forms.CheckBox()
        Me.lblPassword2 = New System.Windows.Forms.Label()
        Me.lblPassword1 = New System.Windows.Forms.Label()
        Me.txtPassword1 = New System.Windows.Forms.TextBox()
        Me.ckShow = New System.Windows.Forms.CheckBox()
        Me.btnTest = New System.Windows.Forms.Button()
        CType(Me.dgServers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.ss.SuspendLayout()
        Me.gbPassword.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(109, 113)
        Me.txtPort.MaxLength = 25
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(52, 20)
        Me.txtPort.TabIndex = 3
        '
        'txtDB
        '
        Me.txtDB.Location = New System.Drawing.Point(108, 145)
        Me.txtDB.MaxLength = 255
        Me.txtDB.Name = "txtDB"
        Me.txtDB.Size = New System.Drawing.Size(291, 20)
        Me.txtDB.TabIndex = 4
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(14, 116)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(26, 13)
        Me.lblPort.TabIndex = 22
        Me.lblPort.Text = "Port"
        '
        'lblDB
        '
        Me.lblDB.AutoSize = True
        Me.lblDB.Location = New System.Drawing.Point(11, 148)
        Me.lblDB.Name = "lblDB"
        Me.lblDB.Size = New System.Drawing.Size(53, 13)
        Me.lblDB.TabIndex = 21
        Me.lblDB.Text = "Database"
        '
        'dgServers
        '
        Me.dgServers.AllowUserToAddRows = False
        Me.dgServers.AllowUserToDeleteRows = False
        Me.dgServers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgServers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Servername, Me.ServerDestination, Me.isTrusted})
        Me.dgServers.Location = New System.Drawing.Point(28, 232)
        Me.dgServers.Name = "dgServers"
        Me.dgServers.ReadOnly = True
        Me.dgServers.Size = New System.Drawing.Size(848, 276)
        Me.dgServers.TabIndex = 17
        '
        'Servername
        '
        Me.Servername.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Servername.DataPropertyName = "Servername"
        Me.Servername.HeaderText = "Server Name"
        Me.Servername.Name = "Servername"
        Me.Servername.ReadOnly = True
        '
        'ServerDestination
        '
        Me.ServerDestination.HeaderText = "ServerDestination"
        Me.ServerDestination.Name = "ServerDestination"
        Me.ServerDestination.ReadOnly = True
        '
        'isTrusted
        '
        Me.isTrusted.HeaderText = "isTrusted"
        Me.isTrusted.Name = "isTrusted"
        Me.isTrusted.ReadOnly = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(763, 31)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(109, 31)
        Me.btnCancel.TabIndex = 25
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Enabled = False
        Me.btnDelete.Location = New System.Drawing.Point(612, 31)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(109, 31)
        Me.btnDelete.TabIndex = 24
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(479, 31)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(109, 31)
        Me.btnAdd.TabIndex = 23
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(109, 60)
        Me.txtServer.MaxLength = 255
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(290, 20)
        Me.txtServer.TabIndex = 2
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(13, 60)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(38, 13)
        Me.lblServer.TabIndex = 27
        Me.lblServer.Text = "Server"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblServerType)
        Me.GroupBox1.Controls.Add(Me.cboServerDestination)
        Me.GroupBox1.Controls.Add(Me.cboOemType)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cboServerType)
        Me.GroupBox1.Controls.Add(Me.lbluserName)
        Me.GroupBox1.Controls.Add(Me.txtUserName)
        Me.GroupBox1.Controls.Add(Me.lblName)
        Me.GroupBox1.Controls.Add(Me.txtDSNName)
        Me.GroupBox1.Controls.Add(Me.lblServer)
        Me.GroupBox1.Controls.Add(Me.txtServer)
        Me.GroupBox1.Controls.Add(Me.lblDB)
        Me.GroupBox1.Controls.Add(Me.lblPort)
        Me.GroupBox1.Controls.Add(Me.txtDB)
        Me.GroupBox1.Controls.Add(Me.txtPort)
        Me.GroupBox1.Location = New System.Drawing.Point(28, 22)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(421, 204)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Server Definition"
        '
        'lblServerType
        '
        Me.lblServerType.AutoSize = True
        Me.lblServerType.Location = New System.Drawing.Point(14, 90)
        Me.lblServerType.Name = "lblServerType"
        Me.lblServerType.Size = New System.Drawing.Size(94, 13)
        Me.lblServerType.TabIndex = 36
        Me.lblServerType.Text = "Server Destination"
        '
        'cboServerDestination
        '
        Me.cboServerDestination.FormattingEnabled = True
        Me.cboServerDestination.Location = New System.Drawing.Point(108, 87)
        Me.cboServerDestination.Name = "cboServerDestination"
        Me.cboServerDestination.Size = New System.Drawing.Size(291, 21)
        Me.cboServerDestination.TabIndex = 35
        '
        'cboOemType
        '
        Me.cboOemType.FormattingEnabled = True
        Me.cboOemType.Items.AddRange(New Object() {"CYTEZA", "ERR", "GLX", "SRC"})
        Me.cboOemType.Location = New System.Drawing.Point(316, 113)
        Me.cboOemType.Name = "cboOemType"
        Me.cboOemType.Size = New System.Drawing.Size(83, 21)
        Me.cboOemType.TabIndex = 34
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(168, 116)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Types"
        '
        'cboServerType
        '
        Me.cboServerType.FormattingEnabled = True
        Me.cboServerType.Items.AddRange(New Object() {"PROD", "UAT", "DEV"})
        Me.cboServerType.Location = New System.Drawing.Point(210, 113)
        Me.cboServerType.Name = "cboServerType"
        Me.cboServerType.Size = New System.Drawing.Size(79, 21)
        Me.cboServerType.TabIndex = 32
        '
        'lbluserName
        '
        Me.lbluserName.AutoSize = True
        Me.lbluserName.Location = New System.Drawing.Point(9, 177)
        Me.lbluserName.Name = "lbluserName"
        Me.lbluserName.Size = New System.Drawing.Size(57, 13)
        Me.lbluserName.TabIndex = 31
        Me.lbluserName.Text = "UserName"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(109, 174)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(290, 20)
        Me.txtUserName.TabIndex = 5
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(14, 32)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(61, 13)
        Me.lblName.TabIndex = 29
        Me.lblName.Text = "DSN Name"
        '
        'txtDSNName
        '
        Me.txtDSNName.Location = New System.Drawing.Point(109, 29)
        Me.txtDSNName.Name = "txtDSNName"
        Me.txtDSNName.Size = New System.Drawing.Size(290, 20)
        Me.txtDSNName.TabIndex = 1
        '
        'btnUpdate
        '
        Me.btnUpdate.Enabled = False
        Me.btnUpdate.Location = New System.Drawing.Point(479, 66)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(109, 31)
        Me.btnUpdate.TabIndex = 29
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'ss
        '
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusbar, Me.LastTime})
        Me.ss.Location = New System.Drawing.Point(0, 538)
        Me.ss.Name = "ss"
        Me.ss.Size = New System.Drawing.Size(902, 22)
        Me.ss.TabIndex = 30
        Me.ss.Text = "StatusStrip1"
        '
        'statusbar
        '
        Me.statusbar.Name = "statusbar"
        Me.statusbar.Size = New System.Drawing.Size(820, 17)
        Me.statusbar.Spring = True
        Me.statusbar.Text = "ss.Statusbar"
        Me.statusbar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LastTime
        '
        Me.LastTime.Name = "LastTime"
        Me.LastTime.Size = New System.Drawing.Size(67, 17)
        Me.LastTime.Text = "ss:LastTime"
        Me.LastTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(763, 66)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(109, 31)
        Me.btnClose.TabIndex = 31
        Me.btnClose.Text = "Close"
        Me.btnClose.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'txtPassword2
        '
        Me.txtPassword2.Location = New System.Drawing.Point(109, 45)
        Me.txtPassword2.Name = "txtPassword2"
        Me.txtPassword2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword2.Size = New System.Drawing.Size(290, 20)
        Me.txtPassword2.TabIndex = 7
        '
        'gbPassword
        '
        Me.gbPassword.Controls.Add(Me.ckTrusted)
        Me.gbPassword.Controls.Add(Me.lblPassword2)
        Me.gbPassword.Controls.Add(Me.lblPassword1)
        Me.gbPassword.Controls.Add(Me.txtPassword1)
        Me.gbPassword.Controls.Add(Me.ckShow)
        Me.gbPassword.Controls.Add(Me.txtPassword2)
        Me.gbPassword.Location = New System.Drawing.Point(455, 101)
        Me.gbPassword.Name = "gbPassword"
        Me.gbPassword.Size = New System.Drawing.Size(421, 125)
        Me.gbPassword.TabIndex = 34
        Me.gbPassword.TabStop = False
        Me.gbPassword.UseCompatibleTextRendering = True
        Me.gbPassword.Visible = False
        '
        'ckTrusted
        '
        Me.ckTrusted.AutoSize = True
        Me.ckTrusted.Location = New System.Drawing.Point(15, 81)
        Me.ckTrusted.Name = "ckTrusted"
        Me.ckTrusted.Size = New System.Drawing.Size(62, 17)
        Me.ckTrusted.TabIndex = 36
        Me.ckTrusted.Text = "Trusted"
        Me.ckTrusted.UseVisualStyleBackColor = True
        '
        'lblPassword2
        '
        Me.lblPassword2.AutoSize = True
        Me.lblPassword2.Location = New System.Drawing.Point(14, 52)
        Me.lblPassword2.Name = "lblPassword2"
        Me.lblPassword2.Size = New System.Drawing.Size(91, 13)
        Me.lblPassword2.TabIndex = 35
        Me.lblPassword2.Text = "Confirm Password"
        '
        'lblPassword1
        '
        Me.lblPassword1.AutoSize = True
        Me.lblPassword1.Location = New System.Drawing.Point(12, 26)
        Me.lblPassword1.Name = "lblPassword1"
        Me.lblPassword1.Size = New System.Drawing.Size(53, 13)
        Me.lblPassword1.TabIndex = 34
        Me.lblPassword1.Text = "Password"
        '
        'txtPassword1
        '
        Me.txtPassword1.Location = New System.Drawing.Point(109, 19)
        Me.txtPassword1.Name = "txtPassword1"
        Me.txtPassword1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword1.Size = New System.Drawing.Size(290, 20)
        Me.txtPassword1.TabIndex = 6
        '
        'ckShow
        '
        Me.ckShow.AutoSize = True
        Me.ckShow.Location = New System.Drawing.Point(308, 81)
        Me.ckShow.Name = "ckShow"
        Me.ckShow.Size = New System.Drawing.Size(102, 17)
        Me.ckShow.TabIndex = 30
        Me.ckShow.Text = "Show Password"
        Me.ckShow.UseVisualStyleBackColor = True
        '
        'btnTest
        '
        Me.btnTest.Location = New System.Drawing.Point(612, 66)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(109, 31)
        Me.btnTest.TabIndex = 35
        Me.btnTest.Text = "Test"
        Me.btnTest.UseVisualStyleBackColor = True
        Me.btnTest.Visible = False
        '
        'frmSQLServers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(902, 560)
        Me.Controls.Add(Me.btnTest)
        Me.Controls.Add(Me.gbPassword)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.dgServers)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSQLServers"
        Me.Text = "Partner SQL Definitions"
        CType(Me.dgServers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        Me.gbPassword.ResumeLayout(False)
        Me.gbPassword.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents txtDB As System.Windows.Forms.TextBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents lblDB As System.Windows.Forms.Label
    Friend WithEvents dgServers As System.Windows.Forms.DataGridView
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents ss As System.Windows.Forms.StatusStrip
    Friend WithEvents statusbar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LastTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Servername As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtPassword2 As System.Windows.Forms.TextBox
    Friend WithEvents gbPassword As System.Windows.Forms.GroupBox
    Friend WithEvents lblPassword2 As System.Windows.Forms.Label
    Friend WithEvents lblPassword1 As System.Windows.Forms.Label
    Friend WithEvents txtPassword1 As System.Windows.Forms.TextBox
    Friend WithEvents ckShow As System.Windows.Forms.CheckBox
    Friend WithEvents lbluserName As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtDSNName As System.Windows.Forms.TextBox
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents Label1 As Label
    Friend WithEvents cboServerType As ComboBox
    Friend WithEvents cboOemType As ComboBox
    Friend WithEvents lblServerType As Label
    Friend WithEvents cboServerDestination As ComboBox
    Friend WithEvents ckTrusted As CheckBox
    Friend WithEvents ServerDestination As DataGridViewTextBoxColumn
    Friend WithEvents isTrusted As DataGridViewCheckBoxColumn
End Class
