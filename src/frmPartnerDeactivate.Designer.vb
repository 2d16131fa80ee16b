<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPartnerDeactivate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPartnerDeactivate))
        Me.btnDeactivate = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtActivationCode = New System.Windows.Forms.TextBox()
        Me.txtNote = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblActivationDate = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblQBFileName = New System.Windows.Forms.Label()
        Me.lblLicenseGuid = New System.Windows.Forms.Label()
        Me.lblCompanyName = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblAssignedtoModule = New System.Windows.Forms.Label()
        Me.btnPoolReturn = New System.Windows.Forms.Button()
        Me.cmdChangeCustomer = New System.Windows.Forms.Button()
        Me.cboCustomerList = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDeactivate
        '
        Me.btnDeactivate.Location = New System.Drawing.Point(172, 367)
        Me.btnDeactivate.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDeactivate.Name = "btnDeactivate"
        Me.btnDeactivate.Size = New System.Drawing.Size(99, 31)
        Me.btnDeactivate.TabIndex = 8
        Me.btnDeactivate.Text = "Deactivate"
        Me.btnDeactivate.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(312, 367)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 31)
        Me.btnClose.TabIndex = 9
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 424)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 9, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(440, 22)
        Me.StatusStrip1.TabIndex = 10
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Statusbar
        '
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(363, 17)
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtActivationCode)
        Me.GroupBox1.Controls.Add(Me.txtNote)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.lblActivationDate)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.lblQBFileName)
        Me.GroupBox1.Controls.Add(Me.lblLicenseGuid)
        Me.GroupBox1.Controls.Add(Me.lblCompanyName)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(30, 77)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(382, 238)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        '
        'txtActivationCode
        '
        Me.txtActivationCode.Location = New System.Drawing.Point(127, 28)
        Me.txtActivationCode.Name = "txtActivationCode"
        Me.txtActivationCode.ReadOnly = True
        Me.txtActivationCode.Size = New System.Drawing.Size(236, 20)
        Me.txtActivationCode.TabIndex = 20
        '
        'txtNote
        '
        Me.txtNote.BackColor = System.Drawing.SystemColors.Window
        Me.txtNote.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNote.Location = New System.Drawing.Point(128, 172)
        Me.txtNote.Multiline = True
        Me.txtNote.Name = "txtNote"
        Me.txtNote.ReadOnly = True
        Me.txtNote.Size = New System.Drawing.Size(236, 55)
        Me.txtNote.TabIndex = 19
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(21, 175)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 13)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Notes"
        '
        'lblActivationDate
        '
        Me.lblActivationDate.AutoSize = True
        Me.lblActivationDate.Location = New System.Drawing.Point(124, 59)
        Me.lblActivationDate.Name = "lblActivationDate"
        Me.lblActivationDate.Size = New System.Drawing.Size(39, 13)
        Me.lblActivationDate.TabIndex = 17
        Me.lblActivationDate.Text = "Label6"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(21, 59)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Activation Date"
        '
        'lblQBFileName
        '
        Me.lblQBFileName.AutoSize = True
        Me.lblQBFileName.Location = New System.Drawing.Point(124, 146)
        Me.lblQBFileName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblQBFileName.Name = "lblQBFileName"
        Me.lblQBFileName.Size = New System.Drawing.Size(39, 13)
        Me.lblQBFileName.TabIndex = 15
        Me.lblQBFileName.Text = "Label8"
        '
        'lblLicenseGuid
        '
        Me.lblLicenseGuid.AutoSize = True
        Me.lblLicenseGuid.Location = New System.Drawing.Point(124, 116)
        Me.lblLicenseGuid.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLicenseGuid.Name = "lblLicenseGuid"
        Me.lblLicenseGuid.Size = New System.Drawing.Size(39, 13)
        Me.lblLicenseGuid.TabIndex = 14
        Me.lblLicenseGuid.Text = "Label7"
        '
        'lblCompanyName
        '
        Me.lblCompanyName.AutoSize = True
        Me.lblCompanyName.Location = New System.Drawing.Point(124, 86)
        Me.lblCompanyName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(39, 13)
        Me.lblCompanyName.TabIndex = 13
        Me.lblCompanyName.Text = "Label6"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(21, 146)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Licensed Name:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 116)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Licensed Guid:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 86)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Company Name"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 28)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Activation Code:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblAssignedtoModule)
        Me.GroupBox2.Location = New System.Drawing.Point(30, 22)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(382, 48)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Assigned To Module"
        '
        'lblAssignedtoModule
        '
        Me.lblAssignedtoModule.AutoSize = True
        Me.lblAssignedtoModule.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssignedtoModule.Location = New System.Drawing.Point(18, 22)
        Me.lblAssignedtoModule.Name = "lblAssignedtoModule"
        Me.lblAssignedtoModule.Size = New System.Drawing.Size(45, 13)
        Me.lblAssignedtoModule.TabIndex = 14
        Me.lblAssignedtoModule.Text = "Label6"
        '
        'btnPoolReturn
        '
        Me.btnPoolReturn.Location = New System.Drawing.Point(172, 367)
        Me.btnPoolReturn.Name = "btnPoolReturn"
        Me.btnPoolReturn.Size = New System.Drawing.Size(128, 31)
        Me.btnPoolReturn.TabIndex = 15
        Me.btnPoolReturn.Text = "Reset Activation Code"
        Me.btnPoolReturn.UseVisualStyleBackColor = True
        Me.btnPoolReturn.Visible = False
        '
        'cmdChangeCustomer
        '
        Me.cmdChangeCustomer.Location = New System.Drawing.Point(30, 367)
        Me.cmdChangeCustomer.Name = "cmdChangeCustomer"
        Me.cmdChangeCustomer.Size = New System.Drawing.Size(128, 31)
        Me.cmdChangeCustomer.TabIndex = 16
        Me.cmdChangeCustomer.Text = "Change Customer"
        Me.cmdChangeCustomer.UseVisualStyleBackColor = True
        '
        'cboCustomerList
        '
        Me.cboCustomerList.FormattingEnabled = True
        Me.cboCustomerList.Location = New System.Drawing.Point(157, 321)
        Me.cboCustomerList.Name = "cboCustomerList"
        Me.cboCustomerList.Size = New System.Drawing.Size(237, 21)
        Me.cboCustomerList.TabIndex = 17
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(34, 324)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(107, 13)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "New Company Name"
        '
        'frmPartnerDeactivate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 446)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cboCustomerList)
        Me.Controls.Add(Me.cmdChangeCustomer)
        Me.Controls.Add(Me.btnPoolReturn)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDeactivate)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmPartnerDeactivate"
        Me.Text = "Manage License"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnDeactivate As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents Statusbar As ToolStripStatusLabel
    Friend WithEvents LastTime As ToolStripStatusLabel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents lblQBFileName As Label
    Friend WithEvents lblLicenseGuid As Label
    Friend WithEvents lblCompanyName As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents lblAssignedtoModule As Label
    Protected WithEvents Label2 As Label
    Friend WithEvents lblActivationDate As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtNote As TextBox
    Friend WithEvents txtActivationCode As TextBox
    Friend WithEvents btnPoolReturn As Button
    Friend WithEvents cmdChangeCustomer As Button
    Friend WithEvents cboCustomerList As ComboBox
    Protected WithEvents Label7 As Label
End Class
