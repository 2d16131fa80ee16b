<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQBMaintAdd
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQBMaintAdd))
        Me.dgLicenseGuid = New System.Windows.Forms.DataGridView()
        Me.lblId = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.GBLicense = New System.Windows.Forms.GroupBox()
        Me.cbLicenses = New System.Windows.Forms.ComboBox()
        Me.CompanyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ActiveFileGuid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgLicenseGuid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GBLicense.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgLicenseGuid
        '
        Me.dgLicenseGuid.AllowUserToAddRows = False
        Me.dgLicenseGuid.AllowUserToDeleteRows = False
        Me.dgLicenseGuid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgLicenseGuid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CompanyName, Me.ActiveFileGuid})
        Me.dgLicenseGuid.Location = New System.Drawing.Point(12, 76)
        Me.dgLicenseGuid.Name = "dgLicenseGuid"
        Me.dgLicenseGuid.ReadOnly = True
        Me.dgLicenseGuid.Size = New System.Drawing.Size(576, 300)
        Me.dgLicenseGuid.TabIndex = 0
        '
        'lblId
        '
        Me.lblId.AutoSize = True
        Me.lblId.Location = New System.Drawing.Point(19, 28)
        Me.lblId.Name = "lblId"
        Me.lblId.Size = New System.Drawing.Size(39, 13)
        Me.lblId.TabIndex = 1
        Me.lblId.Text = "Label1"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(76, 28)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(39, 13)
        Me.lblName.TabIndex = 2
        Me.lblName.Text = "Label2"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblId)
        Me.GroupBox1.Controls.Add(Me.lblName)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(309, 58)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Company ID/Name"
        '
        'btSave
        '
        Me.btSave.Location = New System.Drawing.Point(196, 402)
        Me.btSave.Name = "btSave"
        Me.btSave.Size = New System.Drawing.Size(90, 23)
        Me.btSave.TabIndex = 4
        Me.btSave.Text = "Save"
        Me.btSave.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(317, 402)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'GBLicense
        '
        Me.GBLicense.Controls.Add(Me.cbLicenses)
        Me.GBLicense.Location = New System.Drawing.Point(331, 13)
        Me.GBLicense.Name = "GBLicense"
        Me.GBLicense.Size = New System.Drawing.Size(257, 56)
        Me.GBLicense.TabIndex = 6
        Me.GBLicense.TabStop = False
        Me.GBLicense.Text = "License To Add"
        '
        'cbLicenses
        '
        Me.cbLicenses.FormattingEnabled = True
        Me.cbLicenses.Location = New System.Drawing.Point(37, 23)
        Me.cbLicenses.Name = "cbLicenses"
        Me.cbLicenses.Size = New System.Drawing.Size(184, 21)
        Me.cbLicenses.TabIndex = 0
        '
        'CompanyName
        '
        Me.CompanyName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.CompanyName.HeaderText = "Company Name"
        Me.CompanyName.Name = "CompanyName"
        Me.CompanyName.ReadOnly = True
        '
        'ActiveFileGuid
        '
        Me.ActiveFileGuid.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ActiveFileGuid.HeaderText = "File Guid"
        Me.ActiveFileGuid.Name = "ActiveFileGuid"
        Me.ActiveFileGuid.ReadOnly = True
        '
        'frmQBMaintAdd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(648, 450)
        Me.Controls.Add(Me.GBLicense)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btSave)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.dgLicenseGuid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmQBMaintAdd"
        Me.Text = "Add QuickBooks File"
        CType(Me.dgLicenseGuid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GBLicense.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgLicenseGuid As System.Windows.Forms.DataGridView
    Friend WithEvents lblId As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents GBLicense As System.Windows.Forms.GroupBox
    Friend WithEvents cbLicenses As System.Windows.Forms.ComboBox
    Friend WithEvents CompanyName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ActiveFileGuid As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
