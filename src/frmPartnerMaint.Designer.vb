<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPartnerMaint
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPartnerMaint))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboPartners = New System.Windows.Forms.ComboBox()
        Me.lblId = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.dgLicenseGuid = New System.Windows.Forms.DataGridView()
        Me.dgActivations = New System.Windows.Forms.DataGridView()
        Me.ActivationCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CompanyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LicensedGUID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LicensedName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Notes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblmode = New System.Windows.Forms.Label()
        Me.lblModeText = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.gbPoolLicenses = New System.Windows.Forms.GroupBox()
        Me.txtPoolLicenses = New System.Windows.Forms.TextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.PoolActivationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModuleID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModuleName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ActivationsRemaining = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Assigned = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Activated = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Poolable = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgLicenseGuid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgActivations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPoolLicenses.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboPartners)
        Me.GroupBox1.Controls.Add(Me.lblId)
        Me.GroupBox1.Controls.Add(Me.lblName)
        Me.GroupBox1.Location = New System.Drawing.Point(205, 27)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(459, 51)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Partner ID/Name"
        '
        'cboPartners
        '
        Me.cboPartners.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPartners.FormattingEnabled = True
        Me.cboPartners.Location = New System.Drawing.Point(55, 18)
        Me.cboPartners.Name = "cboPartners"
        Me.cboPartners.Size = New System.Drawing.Size(372, 21)
        Me.cboPartners.TabIndex = 3
        Me.cboPartners.Visible = False
        '
        'lblId
        '
        Me.lblId.AutoSize = True
        Me.lblId.Location = New System.Drawing.Point(16, 21)
        Me.lblId.Name = "lblId"
        Me.lblId.Size = New System.Drawing.Size(16, 13)
        Me.lblId.TabIndex = 1
        Me.lblId.Text = "Id"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(61, 21)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(39, 13)
        Me.lblName.TabIndex = 2
        Me.lblName.Text = "Label2"
        '
        'dgLicenseGuid
        '
        Me.dgLicenseGuid.AllowUserToAddRows = False
        Me.dgLicenseGuid.AllowUserToDeleteRows = False
        Me.dgLicenseGuid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgLicenseGuid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ModuleID, Me.ModuleName, Me.ActivationsRemaining, Me.Assigned, Me.Activated, Me.Poolable})
        Me.dgLicenseGuid.Location = New System.Drawing.Point(204, 84)
        Me.dgLicenseGuid.Name = "dgLicenseGuid"
        Me.dgLicenseGuid.ReadOnly = True
        Me.dgLicenseGuid.RowHeadersWidth = 62
        Me.dgLicenseGuid.Size = New System.Drawing.Size(460, 153)
        Me.dgLicenseGuid.TabIndex = 5
        '
        'dgActivations
        '
        Me.dgActivations.AllowUserToAddRows = False
        Me.dgActivations.AllowUserToDeleteRows = False
        Me.dgActivations.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgActivations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ActivationCode, Me.CompanyName, Me.LicensedGUID, Me.LicensedName, Me.Notes})
        Me.dgActivations.Location = New System.Drawing.Point(11, 241)
        Me.dgActivations.Margin = New System.Windows.Forms.Padding(2)
        Me.dgActivations.Name = "dgActivations"
        Me.dgActivations.ReadOnly = True
        Me.dgActivations.RowHeadersWidth = 62
        Me.dgActivations.RowTemplate.Height = 28
        Me.dgActivations.Size = New System.Drawing.Size(653, 242)
        Me.dgActivations.TabIndex = 6
        '
        'ActivationCode
        '
        Me.ActivationCode.HeaderText = "Activation Code"
        Me.ActivationCode.MinimumWidth = 8
        Me.ActivationCode.Name = "ActivationCode"
        Me.ActivationCode.ReadOnly = True
        Me.ActivationCode.Width = 250
        '
        'CompanyName
        '
        Me.CompanyName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.CompanyName.HeaderText = "Company Name"
        Me.CompanyName.MinimumWidth = 8
        Me.CompanyName.Name = "CompanyName"
        Me.CompanyName.ReadOnly = True
        '
        'LicensedGUID
        '
        Me.LicensedGUID.HeaderText = "Licensed GUID"
        Me.LicensedGUID.MinimumWidth = 8
        Me.LicensedGUID.Name = "LicensedGUID"
        Me.LicensedGUID.ReadOnly = True
        Me.LicensedGUID.Visible = False
        Me.LicensedGUID.Width = 150
        '
        'LicensedName
        '
        Me.LicensedName.HeaderText = "Licensed Name"
        Me.LicensedName.MinimumWidth = 8
        Me.LicensedName.Name = "LicensedName"
        Me.LicensedName.ReadOnly = True
        Me.LicensedName.Visible = False
        Me.LicensedName.Width = 150
        '
        'Notes
        '
        Me.Notes.HeaderText = "Notes"
        Me.Notes.Name = "Notes"
        Me.Notes.ReadOnly = True
        Me.Notes.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusbar, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 552)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 9, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(676, 22)
        Me.StatusStrip1.TabIndex = 9
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'statusbar
        '
        Me.statusbar.Name = "statusbar"
        Me.statusbar.Size = New System.Drawing.Size(599, 17)
        Me.statusbar.Spring = True
        Me.statusbar.Text = "ss.Statusbar"
        Me.statusbar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LastTime
        '
        Me.LastTime.Name = "LastTime"
        Me.LastTime.Size = New System.Drawing.Size(67, 17)
        Me.LastTime.Text = "ss.LastTime"
        Me.LastTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(260, 511)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(161, 23)
        Me.btnClose.TabIndex = 11
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblmode
        '
        Me.lblmode.AutoSize = True
        Me.lblmode.Location = New System.Drawing.Point(503, 516)
        Me.lblmode.Name = "lblmode"
        Me.lblmode.Size = New System.Drawing.Size(37, 13)
        Me.lblmode.TabIndex = 13
        Me.lblmode.Text = "Mode:"
        '
        'lblModeText
        '
        Me.lblModeText.AutoSize = True
        Me.lblModeText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModeText.ForeColor = System.Drawing.Color.Red
        Me.lblModeText.Location = New System.Drawing.Point(555, 516)
        Me.lblModeText.Name = "lblModeText"
        Me.lblModeText.Size = New System.Drawing.Size(45, 13)
        Me.lblModeText.TabIndex = 14
        Me.lblModeText.Text = "Label1"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(11, 27)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(187, 210)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 15
        Me.PictureBox1.TabStop = False
        '
        'gbPoolLicenses
        '
        Me.gbPoolLicenses.Controls.Add(Me.txtPoolLicenses)
        Me.gbPoolLicenses.Location = New System.Drawing.Point(12, 488)
        Me.gbPoolLicenses.Name = "gbPoolLicenses"
        Me.gbPoolLicenses.Size = New System.Drawing.Size(200, 46)
        Me.gbPoolLicenses.TabIndex = 16
        Me.gbPoolLicenses.TabStop = False
        Me.gbPoolLicenses.Text = "Pool Licenses Remaining"
        Me.gbPoolLicenses.Visible = False
        '
        'txtPoolLicenses
        '
        Me.txtPoolLicenses.Location = New System.Drawing.Point(66, 19)
        Me.txtPoolLicenses.Name = "txtPoolLicenses"
        Me.txtPoolLicenses.Size = New System.Drawing.Size(53, 20)
        Me.txtPoolLicenses.TabIndex = 0
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PoolActivationsToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(676, 24)
        Me.MenuStrip1.TabIndex = 17
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'PoolActivationsToolStripMenuItem
        '
        Me.PoolActivationsToolStripMenuItem.Name = "PoolActivationsToolStripMenuItem"
        Me.PoolActivationsToolStripMenuItem.Size = New System.Drawing.Size(105, 20)
        Me.PoolActivationsToolStripMenuItem.Text = "Pool Activations"
        '
        'ModuleID
        '
        Me.ModuleID.HeaderText = "ModuleID"
        Me.ModuleID.MinimumWidth = 8
        Me.ModuleID.Name = "ModuleID"
        Me.ModuleID.ReadOnly = True
        Me.ModuleID.Visible = False
        Me.ModuleID.Width = 150
        '
        'ModuleName
        '
        Me.ModuleName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ModuleName.HeaderText = "Module Name"
        Me.ModuleName.MinimumWidth = 8
        Me.ModuleName.Name = "ModuleName"
        Me.ModuleName.ReadOnly = True
        '
        'ActivationsRemaining
        '
        Me.ActivationsRemaining.HeaderText = "Remaining Activations"
        Me.ActivationsRemaining.MinimumWidth = 8
        Me.ActivationsRemaining.Name = "ActivationsRemaining"
        Me.ActivationsRemaining.ReadOnly = True
        Me.ActivationsRemaining.Width = 70
        '
        'Assigned
        '
        Me.Assigned.HeaderText = "Assigned"
        Me.Assigned.MinimumWidth = 8
        Me.Assigned.Name = "Assigned"
        Me.Assigned.ReadOnly = True
        Me.Assigned.Width = 70
        '
        'Activated
        '
        Me.Activated.HeaderText = "Activated"
        Me.Activated.MinimumWidth = 8
        Me.Activated.Name = "Activated"
        Me.Activated.ReadOnly = True
        Me.Activated.Width = 70
        '
        'Poolable
        '
        Me.Poolable.HeaderText = "Poolable"
        Me.Poolable.Name = "Poolable"
        Me.Poolable.ReadOnly = True
        Me.Poolable.Visible = False
        '
        'frmPartnerMaint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(676, 574)
        Me.Controls.Add(Me.gbPoolLicenses)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblModeText)
        Me.Controls.Add(Me.lblmode)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.dgActivations)
        Me.Controls.Add(Me.dgLicenseGuid)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmPartnerMaint"
        Me.Text = "Partner Maintenance"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dgLicenseGuid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgActivations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPoolLicenses.ResumeLayout(False)
        Me.gbPoolLicenses.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblId As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents dgLicenseGuid As System.Windows.Forms.DataGridView
    Friend WithEvents dgActivations As System.Windows.Forms.DataGridView
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents statusbar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LastTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents ActivationCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CompanyName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LicensedGUID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LicensedName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Notes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cboPartners As System.Windows.Forms.ComboBox
    Friend WithEvents lblmode As System.Windows.Forms.Label
    Friend WithEvents lblModeText As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents gbPoolLicenses As System.Windows.Forms.GroupBox
    Friend WithEvents txtPoolLicenses As System.Windows.Forms.TextBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents PoolActivationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModuleID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ModuleName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ActivationsRemaining As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Assigned As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Activated As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Poolable As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
