<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegistration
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegistration))
        Me.txtContactName = New System.Windows.Forms.TextBox()
        Me.txtContactEmail = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtCompanyName = New System.Windows.Forms.TextBox()
        Me.BtnRegister = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.linkLicense = New System.Windows.Forms.LinkLabel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblActivationCode = New System.Windows.Forms.Label()
        Me.lblMachineGUID = New System.Windows.Forms.Label()
        Me.lblFileGUID = New System.Windows.Forms.Label()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.lblActCode = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtContactName
        '
        Me.txtContactName.Location = New System.Drawing.Point(81, 259)
        Me.txtContactName.MaxLength = 200
        Me.txtContactName.Name = "txtContactName"
        Me.txtContactName.Size = New System.Drawing.Size(334, 20)
        Me.txtContactName.TabIndex = 2
        '
        'txtContactEmail
        '
        Me.txtContactEmail.Location = New System.Drawing.Point(81, 307)
        Me.txtContactEmail.MaxLength = 200
        Me.txtContactEmail.Name = "txtContactEmail"
        Me.txtContactEmail.Size = New System.Drawing.Size(334, 20)
        Me.txtContactEmail.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(75, 243)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Contact Name"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(227, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(257, 64)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Customer Registration "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(78, 338)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Company Name"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(75, 291)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Contact Email"
        '
        'txtCompanyName
        '
        Me.txtCompanyName.Location = New System.Drawing.Point(81, 357)
        Me.txtCompanyName.MaxLength = 200
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.Size = New System.Drawing.Size(334, 20)
        Me.txtCompanyName.TabIndex = 8
        '
        'BtnRegister
        '
        Me.BtnRegister.Location = New System.Drawing.Point(199, 392)
        Me.BtnRegister.Name = "BtnRegister"
        Me.BtnRegister.Size = New System.Drawing.Size(96, 26)
        Me.BtnRegister.TabIndex = 10
        Me.BtnRegister.Text = "Register"
        Me.BtnRegister.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(60, 246)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(15, 20)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "*"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(60, 292)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(15, 20)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "*"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(60, 341)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(15, 20)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "*"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusbar, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 430)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(496, 22)
        Me.StatusStrip1.TabIndex = 13
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'statusbar
        '
        Me.statusbar.Name = "statusbar"
        Me.statusbar.Size = New System.Drawing.Size(414, 17)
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
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(-3, 412)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(87, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "* Required Fields"
        '
        'linkLicense
        '
        Me.linkLicense.AutoSize = True
        Me.linkLicense.Location = New System.Drawing.Point(518, 48)
        Me.linkLicense.Name = "linkLicense"
        Me.linkLicense.Size = New System.Drawing.Size(175, 13)
        Me.linkLicense.TabIndex = 16
        Me.linkLicense.TabStop = True
        Me.linkLicense.Text = "Click here to activate a new license"
        Me.linkLicense.Visible = False
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(250, 107)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(222, 70)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Please fill out the contact information so we can keep you up to date on bug fixe" &
    "s etc."
        '
        'lblActivationCode
        '
        Me.lblActivationCode.AutoSize = True
        Me.lblActivationCode.Location = New System.Drawing.Point(250, 210)
        Me.lblActivationCode.Name = "lblActivationCode"
        Me.lblActivationCode.Size = New System.Drawing.Size(124, 13)
        Me.lblActivationCode.TabIndex = 18
        Me.lblActivationCode.Text = "1324-56416-468-164561"
        Me.lblActivationCode.Visible = False
        '
        'lblMachineGUID
        '
        Me.lblMachineGUID.AutoSize = True
        Me.lblMachineGUID.Location = New System.Drawing.Point(509, 203)
        Me.lblMachineGUID.Name = "lblMachineGUID"
        Me.lblMachineGUID.Size = New System.Drawing.Size(70, 13)
        Me.lblMachineGUID.TabIndex = 19
        Me.lblMachineGUID.Text = "MachineGuid"
        Me.lblMachineGUID.Visible = False
        '
        'lblFileGUID
        '
        Me.lblFileGUID.AutoSize = True
        Me.lblFileGUID.Location = New System.Drawing.Point(509, 225)
        Me.lblFileGUID.Name = "lblFileGUID"
        Me.lblFileGUID.Size = New System.Drawing.Size(50, 13)
        Me.lblFileGUID.TabIndex = 20
        Me.lblFileGUID.Text = "FileGUID"
        Me.lblFileGUID.Visible = False
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(509, 248)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(49, 13)
        Me.lblFileName.TabIndex = 21
        Me.lblFileName.Text = "Filename"
        Me.lblFileName.Visible = False
        '
        'lblActCode
        '
        Me.lblActCode.AutoSize = True
        Me.lblActCode.Location = New System.Drawing.Point(250, 197)
        Me.lblActCode.Name = "lblActCode"
        Me.lblActCode.Size = New System.Drawing.Size(85, 13)
        Me.lblActCode.TabIndex = 22
        Me.lblActCode.Text = "Activation Code:"
        Me.lblActCode.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(209, 218)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 23
        Me.PictureBox1.TabStop = False
        '
        'frmRegistration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(496, 452)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblActCode)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.lblFileGUID)
        Me.Controls.Add(Me.lblMachineGUID)
        Me.Controls.Add(Me.lblActivationCode)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.linkLicense)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.BtnRegister)
        Me.Controls.Add(Me.txtCompanyName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtContactEmail)
        Me.Controls.Add(Me.txtContactName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRegistration"
        Me.Text = "Registration form"
        Me.TopMost = True
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtContactName As TextBox
    Friend WithEvents txtContactEmail As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents txtCompanyName As TextBox
    Friend WithEvents BtnRegister As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents Label8 As Label
    Friend WithEvents statusbar As ToolStripStatusLabel
    Friend WithEvents LastTime As ToolStripStatusLabel
    Friend WithEvents linkLicense As LinkLabel
    Friend WithEvents Label9 As Label
    Friend WithEvents lblActivationCode As Label
    Friend WithEvents lblMachineGUID As Label
    Friend WithEvents lblFileGUID As Label
    Friend WithEvents lblFileName As Label
    Friend WithEvents lblActCode As Label
    Friend WithEvents PictureBox1 As PictureBox
End Class
