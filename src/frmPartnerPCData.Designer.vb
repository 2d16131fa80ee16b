<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPartnerPCData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPartnerPCData))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.txtNameToShow = New System.Windows.Forms.TextBox()
        Me.lblNameToShow = New System.Windows.Forms.Label()
        Me.txtGLXFormHeader = New System.Windows.Forms.TextBox()
        Me.lblGLXFormHeader = New System.Windows.Forms.Label()
        Me.txtCYTEZAFormHeader = New System.Windows.Forms.TextBox()
        Me.lblCYTEZAFormHeader = New System.Windows.Forms.Label()
        Me.cboDefaultModel = New System.Windows.Forms.ComboBox()
        Me.lblDefaultModel = New System.Windows.Forms.Label()
        Me.cboCYTEZARepo = New System.Windows.Forms.ComboBox()
        Me.cboGLXRepo = New System.Windows.Forms.ComboBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblCYTEZARepo = New System.Windows.Forms.Label()
        Me.lblGLXRepo = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.txtGlxFormLabel = New System.Windows.Forms.TextBox()
        Me.lblGLXFormLabel = New System.Windows.Forms.Label()
        Me.btnImage = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.cboGLSummarylevel = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblAddNewGLXDB = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblAddNewAHADB = New System.Windows.Forms.Label()
        Me.gbContactInfo = New System.Windows.Forms.GroupBox()
        Me.lblPName = New System.Windows.Forms.Label()
        Me.lblPID = New System.Windows.Forms.Label()
        Me.lblPartnerName = New System.Windows.Forms.Label()
        Me.lblPartnerId = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.txtPhone = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GBErrors = New System.Windows.Forms.GroupBox()
        Me.lblAddNewErrDb = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboErrorRepo = New System.Windows.Forms.ComboBox()
        Me.gbDefaults = New System.Windows.Forms.GroupBox()
        Me.cboAppVersion = New System.Windows.Forms.ComboBox()
        Me.lblMinAppVersion = New System.Windows.Forms.Label()
        Me.txtLogo = New System.Windows.Forms.TextBox()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.gbContactInfo.SuspendLayout()
        Me.GBErrors.SuspendLayout()
        Me.gbDefaults.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 500)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(885, 22)
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Statusbar
        '
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(803, 17)
        Me.Statusbar.Spring = True
        Me.Statusbar.Text = "ss.Statusbar"
        Me.Statusbar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LastTime
        '
        Me.LastTime.Name = "LastTime"
        Me.LastTime.Size = New System.Drawing.Size(67, 17)
        Me.LastTime.Text = "ss.LastTime"
        Me.LastTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNameToShow
        '
        Me.txtNameToShow.Location = New System.Drawing.Point(165, 26)
        Me.txtNameToShow.MaxLength = 100
        Me.txtNameToShow.Name = "txtNameToShow"
        Me.txtNameToShow.Size = New System.Drawing.Size(314, 20)
        Me.txtNameToShow.TabIndex = 1
        '
        'lblNameToShow
        '
        Me.lblNameToShow.AutoSize = True
        Me.lblNameToShow.Location = New System.Drawing.Point(16, 26)
        Me.lblNameToShow.Name = "lblNameToShow"
        Me.lblNameToShow.Size = New System.Drawing.Size(81, 13)
        Me.lblNameToShow.TabIndex = 2
        Me.lblNameToShow.Text = "Name To Show"
        '
        'txtGLXFormHeader
        '
        Me.txtGLXFormHeader.Location = New System.Drawing.Point(162, 55)
        Me.txtGLXFormHeader.MaxLength = 200
        Me.txtGLXFormHeader.Name = "txtGLXFormHeader"
        Me.txtGLXFormHeader.Size = New System.Drawing.Size(314, 20)
        Me.txtGLXFormHeader.TabIndex = 3
        '
        'lblGLXFormHeader
        '
        Me.lblGLXFormHeader.AutoSize = True
        Me.lblGLXFormHeader.Location = New System.Drawing.Point(28, 58)
        Me.lblGLXFormHeader.Name = "lblGLXFormHeader"
        Me.lblGLXFormHeader.Size = New System.Drawing.Size(66, 13)
        Me.lblGLXFormHeader.TabIndex = 4
        Me.lblGLXFormHeader.Text = "Form header"
        '
        'txtCYTEZAFormHeader
        '
        Me.txtCYTEZAFormHeader.Location = New System.Drawing.Point(162, 24)
        Me.txtCYTEZAFormHeader.MaxLength = 200
        Me.txtCYTEZAFormHeader.Name = "txtCYTEZAFormHeader"
        Me.txtCYTEZAFormHeader.Size = New System.Drawing.Size(314, 20)
        Me.txtCYTEZAFormHeader.TabIndex = 5
        '
        'lblCYTEZAFormHeader
        '
        Me.lblCYTEZAFormHeader.AutoSize = True
        Me.lblCYTEZAFormHeader.Location = New System.Drawing.Point(6, 27)
        Me.lblCYTEZAFormHeader.Name = "lblCYTEZAFormHeader"
        Me.lblCYTEZAFormHeader.Size = New System.Drawing.Size(93, 13)
        Me.lblCYTEZAFormHeader.TabIndex = 6
        Me.lblCYTEZAFormHeader.Text = "CYTEZA Form Header"
        '
        'cboDefaultModel
        '
        Me.cboDefaultModel.FormattingEnabled = True
        Me.cboDefaultModel.Location = New System.Drawing.Point(165, 53)
        Me.cboDefaultModel.MaxLength = 200
        Me.cboDefaultModel.Name = "cboDefaultModel"
        Me.cboDefaultModel.Size = New System.Drawing.Size(314, 21)
        Me.cboDefaultModel.TabIndex = 7
        '
        'lblDefaultModel
        '
        Me.lblDefaultModel.AutoSize = True
        Me.lblDefaultModel.Location = New System.Drawing.Point(16, 54)
        Me.lblDefaultModel.Name = "lblDefaultModel"
        Me.lblDefaultModel.Size = New System.Drawing.Size(73, 13)
        Me.lblDefaultModel.TabIndex = 8
        Me.lblDefaultModel.Text = "Default Model"
        '
        'cboCYTEZARepo
        '
        Me.cboCYTEZARepo.FormattingEnabled = True
        Me.cboCYTEZARepo.Location = New System.Drawing.Point(162, 50)
        Me.cboCYTEZARepo.MaxLength = 50
        Me.cboCYTEZARepo.Name = "cboCYTEZARepo"
        Me.cboCYTEZARepo.Size = New System.Drawing.Size(314, 21)
        Me.cboCYTEZARepo.TabIndex = 9
        '
        'cboGLXRepo
        '
        Me.cboGLXRepo.FormattingEnabled = True
        Me.cboGLXRepo.Location = New System.Drawing.Point(162, 19)
        Me.cboGLXRepo.MaxLength = 50
        Me.cboGLXRepo.Name = "cboGLXRepo"
        Me.cboGLXRepo.Size = New System.Drawing.Size(314, 21)
        Me.cboGLXRepo.TabIndex = 10
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(605, 28)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(225, 172)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'lblCYTEZARepo
        '
        Me.lblCYTEZARepo.AutoSize = True
        Me.lblCYTEZARepo.Location = New System.Drawing.Point(7, 58)
        Me.lblCYTEZARepo.Name = "lblCYTEZARepo"
        Me.lblCYTEZARepo.Size = New System.Drawing.Size(82, 13)
        Me.lblCYTEZARepo.TabIndex = 12
        Me.lblCYTEZARepo.Text = "CYTEZA Repository"
        '
        'lblGLXRepo
        '
        Me.lblGLXRepo.AutoSize = True
        Me.lblGLXRepo.Location = New System.Drawing.Point(28, 22)
        Me.lblGLXRepo.Name = "lblGLXRepo"
        Me.lblGLXRepo.Size = New System.Drawing.Size(53, 13)
        Me.lblGLXRepo.TabIndex = 13
        Me.lblGLXRepo.Text = "Database"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(280, 450)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(102, 36)
        Me.btnSave.TabIndex = 14
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(447, 450)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(102, 36)
        Me.btnClose.TabIndex = 15
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblMode.Location = New System.Drawing.Point(683, 9)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(51, 16)
        Me.lblMode.TabIndex = 16
        Me.lblMode.Text = "Mode:"
        '
        'txtGlxFormLabel
        '
        Me.txtGlxFormLabel.Location = New System.Drawing.Point(162, 85)
        Me.txtGlxFormLabel.MaxLength = 200
        Me.txtGlxFormLabel.Name = "txtGlxFormLabel"
        Me.txtGlxFormLabel.Size = New System.Drawing.Size(314, 20)
        Me.txtGlxFormLabel.TabIndex = 17
        '
        'lblGLXFormLabel
        '
        Me.lblGLXFormLabel.AutoSize = True
        Me.lblGLXFormLabel.Location = New System.Drawing.Point(27, 87)
        Me.lblGLXFormLabel.Name = "lblGLXFormLabel"
        Me.lblGLXFormLabel.Size = New System.Drawing.Size(59, 13)
        Me.lblGLXFormLabel.TabIndex = 18
        Me.lblGLXFormLabel.Text = "Form Label"
        '
        'btnImage
        '
        Me.btnImage.Location = New System.Drawing.Point(655, 206)
        Me.btnImage.Name = "btnImage"
        Me.btnImage.Size = New System.Drawing.Size(120, 28)
        Me.btnImage.TabIndex = 19
        Me.btnImage.Text = "Update Image"
        Me.btnImage.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'cboGLSummarylevel
        '
        Me.cboGLSummarylevel.FormattingEnabled = True
        Me.cboGLSummarylevel.Items.AddRange(New Object() {"None", "Day", "Month"})
        Me.cboGLSummarylevel.Location = New System.Drawing.Point(162, 111)
        Me.cboGLSummarylevel.MaxLength = 50
        Me.cboGLSummarylevel.Name = "cboGLSummarylevel"
        Me.cboGLSummarylevel.Size = New System.Drawing.Size(314, 21)
        Me.cboGLSummarylevel.TabIndex = 20
        Me.cboGLSummarylevel.Text = "None"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(28, 115)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Dates Summarized by:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblAddNewGLXDB)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.lblGLXFormHeader)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtGLXFormHeader)
        Me.GroupBox1.Controls.Add(Me.cboGLSummarylevel)
        Me.GroupBox1.Controls.Add(Me.cboGLXRepo)
        Me.GroupBox1.Controls.Add(Me.lblGLXRepo)
        Me.GroupBox1.Controls.Add(Me.lblGLXFormLabel)
        Me.GroupBox1.Controls.Add(Me.txtGlxFormLabel)
        Me.GroupBox1.Location = New System.Drawing.Point(27, 130)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(490, 208)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Accounting data extraction"
        '
        'lblAddNewGLXDB
        '
        Me.lblAddNewGLXDB.AutoSize = True
        Me.lblAddNewGLXDB.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Bold)
        Me.lblAddNewGLXDB.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.lblAddNewGLXDB.Location = New System.Drawing.Point(430, 43)
        Me.lblAddNewGLXDB.Name = "lblAddNewGLXDB"
        Me.lblAddNewGLXDB.Size = New System.Drawing.Size(43, 9)
        Me.lblAddNewGLXDB.TabIndex = 25
        Me.lblAddNewGLXDB.Text = "Add New"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(27, 135)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(456, 57)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "We always keep the details in the Account and class fields but when summarizing a" &
    "mounts, all the other fields from the accounting system are replaced by ""summary" &
    """"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblAddNewAHADB)
        Me.GroupBox2.Controls.Add(Me.lblCYTEZAFormHeader)
        Me.GroupBox2.Controls.Add(Me.txtCYTEZAFormHeader)
        Me.GroupBox2.Controls.Add(Me.cboCYTEZARepo)
        Me.GroupBox2.Controls.Add(Me.lblCYTEZARepo)
        Me.GroupBox2.Location = New System.Drawing.Point(27, 344)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(490, 88)
        Me.GroupBox2.TabIndex = 23
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Cyteza "
        '
        'lblAddNewAHADB
        '
        Me.lblAddNewAHADB.AutoSize = True
        Me.lblAddNewAHADB.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Bold)
        Me.lblAddNewAHADB.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.lblAddNewAHADB.Location = New System.Drawing.Point(436, 74)
        Me.lblAddNewAHADB.Name = "lblAddNewAHADB"
        Me.lblAddNewAHADB.Size = New System.Drawing.Size(43, 9)
        Me.lblAddNewAHADB.TabIndex = 26
        Me.lblAddNewAHADB.Text = "Add New"
        '
        'gbContactInfo
        '
        Me.gbContactInfo.Controls.Add(Me.lblPName)
        Me.gbContactInfo.Controls.Add(Me.lblPID)
        Me.gbContactInfo.Controls.Add(Me.lblPartnerName)
        Me.gbContactInfo.Controls.Add(Me.lblPartnerId)
        Me.gbContactInfo.Controls.Add(Me.txtEmail)
        Me.gbContactInfo.Controls.Add(Me.txtPhone)
        Me.gbContactInfo.Controls.Add(Me.Label4)
        Me.gbContactInfo.Controls.Add(Me.Label3)
        Me.gbContactInfo.Location = New System.Drawing.Point(523, 240)
        Me.gbContactInfo.Name = "gbContactInfo"
        Me.gbContactInfo.Size = New System.Drawing.Size(337, 98)
        Me.gbContactInfo.TabIndex = 24
        Me.gbContactInfo.TabStop = False
        Me.gbContactInfo.Text = "Contact Information"
        '
        'lblPName
        '
        Me.lblPName.AutoSize = True
        Me.lblPName.Location = New System.Drawing.Point(6, 22)
        Me.lblPName.Name = "lblPName"
        Me.lblPName.Size = New System.Drawing.Size(35, 13)
        Me.lblPName.TabIndex = 13
        Me.lblPName.Text = "Name"
        '
        'lblPID
        '
        Me.lblPID.AutoSize = True
        Me.lblPID.Location = New System.Drawing.Point(296, 22)
        Me.lblPID.Name = "lblPID"
        Me.lblPID.Size = New System.Drawing.Size(13, 13)
        Me.lblPID.TabIndex = 12
        Me.lblPID.Text = "0"
        '
        'lblPartnerName
        '
        Me.lblPartnerName.AutoSize = True
        Me.lblPartnerName.Location = New System.Drawing.Point(55, 22)
        Me.lblPartnerName.Name = "lblPartnerName"
        Me.lblPartnerName.Size = New System.Drawing.Size(72, 13)
        Me.lblPartnerName.TabIndex = 4
        Me.lblPartnerName.Text = "Partner Name"
        '
        'lblPartnerId
        '
        Me.lblPartnerId.AutoSize = True
        Me.lblPartnerId.Location = New System.Drawing.Point(226, 22)
        Me.lblPartnerId.Name = "lblPartnerId"
        Me.lblPartnerId.Size = New System.Drawing.Size(55, 13)
        Me.lblPartnerId.TabIndex = 11
        Me.lblPartnerId.Text = "Partner ID"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(57, 72)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(267, 20)
        Me.txtEmail.TabIndex = 3
        '
        'txtPhone
        '
        Me.txtPhone.Location = New System.Drawing.Point(57, 46)
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Size = New System.Drawing.Size(267, 20)
        Me.txtPhone.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 75)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "EMail"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Phone"
        '
        'GBErrors
        '
        Me.GBErrors.Controls.Add(Me.lblAddNewErrDb)
        Me.GBErrors.Controls.Add(Me.Label6)
        Me.GBErrors.Controls.Add(Me.cboErrorRepo)
        Me.GBErrors.Location = New System.Drawing.Point(523, 344)
        Me.GBErrors.Name = "GBErrors"
        Me.GBErrors.Size = New System.Drawing.Size(337, 88)
        Me.GBErrors.TabIndex = 27
        Me.GBErrors.TabStop = False
        Me.GBErrors.Text = "Error Logs"
        '
        'lblAddNewErrDb
        '
        Me.lblAddNewErrDb.AutoSize = True
        Me.lblAddNewErrDb.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Bold)
        Me.lblAddNewErrDb.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.lblAddNewErrDb.Location = New System.Drawing.Point(281, 47)
        Me.lblAddNewErrDb.Name = "lblAddNewErrDb"
        Me.lblAddNewErrDb.Size = New System.Drawing.Size(43, 9)
        Me.lblAddNewErrDb.TabIndex = 26
        Me.lblAddNewErrDb.Text = "Add New"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 27)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(82, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Error Repository"
        '
        'cboErrorRepo
        '
        Me.cboErrorRepo.FormattingEnabled = True
        Me.cboErrorRepo.Location = New System.Drawing.Point(100, 23)
        Me.cboErrorRepo.Name = "cboErrorRepo"
        Me.cboErrorRepo.Size = New System.Drawing.Size(224, 21)
        Me.cboErrorRepo.TabIndex = 0
        '
        'gbDefaults
        '
        Me.gbDefaults.Controls.Add(Me.cboAppVersion)
        Me.gbDefaults.Controls.Add(Me.lblMinAppVersion)
        Me.gbDefaults.Controls.Add(Me.cboDefaultModel)
        Me.gbDefaults.Controls.Add(Me.txtNameToShow)
        Me.gbDefaults.Controls.Add(Me.lblNameToShow)
        Me.gbDefaults.Controls.Add(Me.lblDefaultModel)
        Me.gbDefaults.Location = New System.Drawing.Point(27, 12)
        Me.gbDefaults.Name = "gbDefaults"
        Me.gbDefaults.Size = New System.Drawing.Size(490, 112)
        Me.gbDefaults.TabIndex = 28
        Me.gbDefaults.TabStop = False
        Me.gbDefaults.Text = "Default Values"
        '
        'cboAppVersion
        '
        Me.cboAppVersion.FormattingEnabled = True
        Me.cboAppVersion.Location = New System.Drawing.Point(165, 80)
        Me.cboAppVersion.Name = "cboAppVersion"
        Me.cboAppVersion.Size = New System.Drawing.Size(121, 21)
        Me.cboAppVersion.TabIndex = 11
        '
        'lblMinAppVersion
        '
        Me.lblMinAppVersion.AutoSize = True
        Me.lblMinAppVersion.Location = New System.Drawing.Point(16, 83)
        Me.lblMinAppVersion.Name = "lblMinAppVersion"
        Me.lblMinAppVersion.Size = New System.Drawing.Size(108, 13)
        Me.lblMinAppVersion.TabIndex = 10
        Me.lblMinAppVersion.Text = "Minimum App Version"
        '
        'txtLogo
        '
        Me.txtLogo.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLogo.Location = New System.Drawing.Point(666, 65)
        Me.txtLogo.Multiline = True
        Me.txtLogo.Name = "txtLogo"
        Me.txtLogo.Size = New System.Drawing.Size(100, 118)
        Me.txtLogo.TabIndex = 29
        Me.txtLogo.Text = "YOUR LOGO HERE"
        '
        'frmPartnerPCData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(885, 522)
        Me.Controls.Add(Me.txtLogo)
        Me.Controls.Add(Me.gbDefaults)
        Me.Controls.Add(Me.GBErrors)
        Me.Controls.Add(Me.gbContactInfo)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnImage)
        Me.Controls.Add(Me.lblMode)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPartnerPCData"
        Me.Text = "Partner PC Data"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.gbContactInfo.ResumeLayout(False)
        Me.gbContactInfo.PerformLayout()
        Me.GBErrors.ResumeLayout(False)
        Me.GBErrors.PerformLayout()
        Me.gbDefaults.ResumeLayout(False)
        Me.gbDefaults.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents Statusbar As ToolStripStatusLabel
    Friend WithEvents LastTime As ToolStripStatusLabel
    Friend WithEvents txtNameToShow As TextBox
    Friend WithEvents lblNameToShow As Label
    Friend WithEvents txtGLXFormHeader As TextBox
    Friend WithEvents lblGLXFormHeader As Label
    Friend WithEvents txtCYTEZAFormHeader As TextBox
    Friend WithEvents lblCYTEZAFormHeader As Label
    Friend WithEvents cboDefaultModel As ComboBox
    Friend WithEvents lblDefaultModel As Label
    Friend WithEvents cboCYTEZARepo As ComboBox
    Friend WithEvents cboGLXRepo As ComboBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents lblCYTEZARepo As Label
    Friend WithEvents lblGLXRepo As Label
    Friend WithEvents btnSave As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents lblMode As Label
    Friend WithEvents txtGlxFormLabel As TextBox
    Friend WithEvents lblGLXFormLabel As Label
    Friend WithEvents btnImage As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents cboGLSummarylevel As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents gbContactInfo As GroupBox
    Friend WithEvents txtEmail As TextBox
    Friend WithEvents txtPhone As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents GBErrors As GroupBox
    Friend WithEvents Label6 As Label
    Friend WithEvents cboErrorRepo As ComboBox
    Friend WithEvents lblAddNewGLXDB As Label
    Friend WithEvents lblAddNewAHADB As Label
    Friend WithEvents lblAddNewErrDb As Label
    Friend WithEvents gbDefaults As GroupBox
    Friend WithEvents txtLogo As TextBox
    Friend WithEvents lblMinAppVersion As Label
    Friend WithEvents lblPID As Label
    Friend WithEvents lblPartnerId As Label
    Friend WithEvents lblPName As Label
    Friend WithEvents lblPartnerName As Label
    Friend WithEvents cboAppVersion As ComboBox
End Class
