<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConsultantLicenses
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConsultantLicenses))
        Me.cboConsultant = New System.Windows.Forms.ComboBox()
        Me.lblModeText = New System.Windows.Forms.Label()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnAddDel = New System.Windows.Forms.Button()
        Me.dgLicenseOptions = New System.Windows.Forms.DataGridView()
        Me.chkAdd = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.CustomerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CompanyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Licensetype = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.licenseGuid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dglicenseCompany = New System.Windows.Forms.DataGridView()
        Me.chkDel = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.lcCustomerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lcCompanyname = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lcLicenseType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lcLicenseGuid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnAddAll = New System.Windows.Forms.Button()
        Me.BtnDelAll = New System.Windows.Forms.Button()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.dgLicenseOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dglicenseCompany, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboConsultant
        '
        Me.cboConsultant.FormattingEnabled = True
        Me.cboConsultant.Location = New System.Drawing.Point(12, 12)
        Me.cboConsultant.Name = "cboConsultant"
        Me.cboConsultant.Size = New System.Drawing.Size(453, 21)
        Me.cboConsultant.TabIndex = 7
        '
        'lblModeText
        '
        Me.lblModeText.AutoSize = True
        Me.lblModeText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModeText.ForeColor = System.Drawing.Color.Red
        Me.lblModeText.Location = New System.Drawing.Point(928, 12)
        Me.lblModeText.Name = "lblModeText"
        Me.lblModeText.Size = New System.Drawing.Size(45, 13)
        Me.lblModeText.TabIndex = 13
        Me.lblModeText.Text = "Label3"
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Location = New System.Drawing.Point(885, 12)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(37, 13)
        Me.lblMode.TabIndex = 12
        Me.lblMode.Text = "Mode:"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(489, 249)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(41, 43)
        Me.btnDelete.TabIndex = 17
        Me.btnDelete.Text = "<"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(489, 134)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(41, 42)
        Me.btnAdd.TabIndex = 16
        Me.btnAdd.Text = ">"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 453)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1017, 22)
        Me.StatusStrip1.TabIndex = 18
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Statusbar
        '
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(935, 17)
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
        'btnAddDel
        '
        Me.btnAddDel.Location = New System.Drawing.Point(552, 12)
        Me.btnAddDel.Name = "btnAddDel"
        Me.btnAddDel.Size = New System.Drawing.Size(127, 23)
        Me.btnAddDel.TabIndex = 19
        Me.btnAddDel.Text = "Maintain Consultant list"
        Me.btnAddDel.UseVisualStyleBackColor = True
        '
        'dgLicenseOptions
        '
        Me.dgLicenseOptions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgLicenseOptions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chkAdd, Me.CustomerName, Me.CompanyName, Me.Licensetype, Me.licenseGuid})
        Me.dgLicenseOptions.Location = New System.Drawing.Point(12, 55)
        Me.dgLicenseOptions.Name = "dgLicenseOptions"
        Me.dgLicenseOptions.Size = New System.Drawing.Size(453, 380)
        Me.dgLicenseOptions.TabIndex = 20
        '
        'chkAdd
        '
        Me.chkAdd.HeaderText = "Add"
        Me.chkAdd.Name = "chkAdd"
        Me.chkAdd.Width = 40
        '
        'CustomerName
        '
        Me.CustomerName.HeaderText = "Customer Name"
        Me.CustomerName.Name = "CustomerName"
        Me.CustomerName.ReadOnly = True
        '
        'CompanyName
        '
        Me.CompanyName.HeaderText = "Company Name"
        Me.CompanyName.Name = "CompanyName"
        Me.CompanyName.ReadOnly = True
        '
        'Licensetype
        '
        Me.Licensetype.HeaderText = "License Type"
        Me.Licensetype.Name = "Licensetype"
        Me.Licensetype.ReadOnly = True
        '
        'licenseGuid
        '
        Me.licenseGuid.HeaderText = "licenseGuid"
        Me.licenseGuid.Name = "licenseGuid"
        Me.licenseGuid.ReadOnly = True
        Me.licenseGuid.Visible = False
        '
        'dglicenseCompany
        '
        Me.dglicenseCompany.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dglicenseCompany.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chkDel, Me.lcCustomerName, Me.lcCompanyname, Me.lcLicenseType, Me.lcLicenseGuid})
        Me.dglicenseCompany.Location = New System.Drawing.Point(552, 55)
        Me.dglicenseCompany.Name = "dglicenseCompany"
        Me.dglicenseCompany.Size = New System.Drawing.Size(453, 380)
        Me.dglicenseCompany.TabIndex = 21
        '
        'chkDel
        '
        Me.chkDel.HeaderText = "Del"
        Me.chkDel.Name = "chkDel"
        Me.chkDel.Width = 40
        '
        'lcCustomerName
        '
        Me.lcCustomerName.HeaderText = "Customer Name"
        Me.lcCustomerName.Name = "lcCustomerName"
        Me.lcCustomerName.ReadOnly = True
        Me.lcCustomerName.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.lcCustomerName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'lcCompanyname
        '
        Me.lcCompanyname.HeaderText = "Company Name"
        Me.lcCompanyname.Name = "lcCompanyname"
        Me.lcCompanyname.ReadOnly = True
        Me.lcCompanyname.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.lcCompanyname.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'lcLicenseType
        '
        Me.lcLicenseType.HeaderText = "License Type"
        Me.lcLicenseType.Name = "lcLicenseType"
        Me.lcLicenseType.ReadOnly = True
        Me.lcLicenseType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.lcLicenseType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'lcLicenseGuid
        '
        Me.lcLicenseGuid.HeaderText = "LicenseGuid"
        Me.lcLicenseGuid.Name = "lcLicenseGuid"
        Me.lcLicenseGuid.ReadOnly = True
        Me.lcLicenseGuid.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.lcLicenseGuid.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.lcLicenseGuid.Visible = False
        '
        'btnAddAll
        '
        Me.btnAddAll.Location = New System.Drawing.Point(489, 182)
        Me.btnAddAll.Name = "btnAddAll"
        Me.btnAddAll.Size = New System.Drawing.Size(41, 41)
        Me.btnAddAll.TabIndex = 22
        Me.btnAddAll.Text = ">>"
        Me.btnAddAll.UseVisualStyleBackColor = True
        '
        'BtnDelAll
        '
        Me.BtnDelAll.Location = New System.Drawing.Point(489, 298)
        Me.BtnDelAll.Name = "BtnDelAll"
        Me.BtnDelAll.Size = New System.Drawing.Size(41, 40)
        Me.BtnDelAll.TabIndex = 23
        Me.BtnDelAll.Text = "<<"
        Me.BtnDelAll.UseVisualStyleBackColor = True
        '
        'frmConsultantLicenses
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1017, 475)
        Me.Controls.Add(Me.BtnDelAll)
        Me.Controls.Add(Me.btnAddAll)
        Me.Controls.Add(Me.dglicenseCompany)
        Me.Controls.Add(Me.dgLicenseOptions)
        Me.Controls.Add(Me.btnAddDel)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lblModeText)
        Me.Controls.Add(Me.lblMode)
        Me.Controls.Add(Me.cboConsultant)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConsultantLicenses"
        Me.Text = "Consultant License Form"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.dgLicenseOptions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dglicenseCompany, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cboConsultant As System.Windows.Forms.ComboBox
    Friend WithEvents lblModeText As System.Windows.Forms.Label
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Statusbar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LastTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnAddDel As System.Windows.Forms.Button
    Friend WithEvents dgLicenseOptions As System.Windows.Forms.DataGridView
    Friend WithEvents dglicenseCompany As System.Windows.Forms.DataGridView
    Friend WithEvents chkAdd As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents CustomerName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CompanyName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Licensetype As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents licenseGuid As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkDel As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents lcCustomerName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lcCompanyname As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lcLicenseType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lcLicenseGuid As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnAddAll As System.Windows.Forms.Button
    Friend WithEvents BtnDelAll As System.Windows.Forms.Button
End Class
