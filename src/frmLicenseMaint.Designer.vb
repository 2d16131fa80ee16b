<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicenseMaint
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicenseMaint))
        Me.lbLicenseOptions = New System.Windows.Forms.ListBox()
        Me.dgCompany = New System.Windows.Forms.DataGridView()
        Me.QBCompanyName_machinename = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LicenseGUID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GUIDType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lbLicenseCompany = New System.Windows.Forms.ListBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.cboCategory = New System.Windows.Forms.ComboBox()
        Me.cboCompany = New System.Windows.Forms.ComboBox()
        Me.btAdd = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.lblModeText = New System.Windows.Forms.Label()
        CType(Me.dgCompany, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbLicenseOptions
        '
        Me.lbLicenseOptions.FormattingEnabled = True
        Me.lbLicenseOptions.Location = New System.Drawing.Point(12, 244)
        Me.lbLicenseOptions.MultiColumn = True
        Me.lbLicenseOptions.Name = "lbLicenseOptions"
        Me.lbLicenseOptions.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lbLicenseOptions.Size = New System.Drawing.Size(331, 264)
        Me.lbLicenseOptions.TabIndex = 0
        '
        'dgCompany
        '
        Me.dgCompany.AllowUserToAddRows = False
        Me.dgCompany.AllowUserToDeleteRows = False
        Me.dgCompany.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgCompany.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.QBCompanyName_machinename, Me.LicenseGUID, Me.GUIDType})
        Me.dgCompany.Location = New System.Drawing.Point(12, 39)
        Me.dgCompany.Name = "dgCompany"
        Me.dgCompany.ReadOnly = True
        Me.dgCompany.RowHeadersWidth = 62
        Me.dgCompany.Size = New System.Drawing.Size(766, 173)
        Me.dgCompany.TabIndex = 1
        '
        'QBCompanyName_machinename
        '
        Me.QBCompanyName_machinename.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.QBCompanyName_machinename.HeaderText = "Name"
        Me.QBCompanyName_machinename.MinimumWidth = 8
        Me.QBCompanyName_machinename.Name = "QBCompanyName_machinename"
        Me.QBCompanyName_machinename.ReadOnly = True
        '
        'LicenseGUID
        '
        Me.LicenseGUID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.LicenseGUID.HeaderText = "LicenseGUID"
        Me.LicenseGUID.MinimumWidth = 8
        Me.LicenseGUID.Name = "LicenseGUID"
        Me.LicenseGUID.ReadOnly = True
        '
        'GUIDType
        '
        Me.GUIDType.HeaderText = "GuidType"
        Me.GUIDType.MinimumWidth = 8
        Me.GUIDType.Name = "GUIDType"
        Me.GUIDType.ReadOnly = True
        Me.GUIDType.Width = 150
        '
        'lbLicenseCompany
        '
        Me.lbLicenseCompany.FormattingEnabled = True
        Me.lbLicenseCompany.Location = New System.Drawing.Point(447, 244)
        Me.lbLicenseCompany.Name = "lbLicenseCompany"
        Me.lbLicenseCompany.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lbLicenseCompany.Size = New System.Drawing.Size(331, 264)
        Me.lbLicenseCompany.TabIndex = 2
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(376, 316)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(41, 42)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.Text = ">"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(376, 376)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(41, 43)
        Me.btnDelete.TabIndex = 4
        Me.btnDelete.Text = "<"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'cboCategory
        '
        Me.cboCategory.FormattingEnabled = True
        Me.cboCategory.Location = New System.Drawing.Point(222, 217)
        Me.cboCategory.Name = "cboCategory"
        Me.cboCategory.Size = New System.Drawing.Size(121, 21)
        Me.cboCategory.TabIndex = 5
        '
        'cboCompany
        '
        Me.cboCompany.FormattingEnabled = True
        Me.cboCompany.Location = New System.Drawing.Point(12, 12)
        Me.cboCompany.Name = "cboCompany"
        Me.cboCompany.Size = New System.Drawing.Size(405, 21)
        Me.cboCompany.TabIndex = 6
        '
        'btAdd
        '
        Me.btAdd.Location = New System.Drawing.Point(455, 12)
        Me.btAdd.Name = "btAdd"
        Me.btAdd.Size = New System.Drawing.Size(139, 20)
        Me.btAdd.TabIndex = 7
        Me.btAdd.Text = "Add QB File "
        Me.btAdd.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(444, 222)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Currect Licenses"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 222)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Licenses to Give"
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Location = New System.Drawing.Point(624, 20)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(37, 13)
        Me.lblMode.TabIndex = 10
        Me.lblMode.Text = "Mode:"
        '
        'lblModeText
        '
        Me.lblModeText.AutoSize = True
        Me.lblModeText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModeText.ForeColor = System.Drawing.Color.Red
        Me.lblModeText.Location = New System.Drawing.Point(667, 20)
        Me.lblModeText.Name = "lblModeText"
        Me.lblModeText.Size = New System.Drawing.Size(45, 13)
        Me.lblModeText.TabIndex = 11
        Me.lblModeText.Text = "Label3"
        '
        'frmLicenseMaint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(813, 523)
        Me.Controls.Add(Me.lblModeText)
        Me.Controls.Add(Me.lblMode)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btAdd)
        Me.Controls.Add(Me.cboCompany)
        Me.Controls.Add(Me.cboCategory)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lbLicenseCompany)
        Me.Controls.Add(Me.dgCompany)
        Me.Controls.Add(Me.lbLicenseOptions)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLicenseMaint"
        Me.Text = "Company License Form"
        CType(Me.dgCompany, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbLicenseOptions As System.Windows.Forms.ListBox
    Friend WithEvents dgCompany As System.Windows.Forms.DataGridView
    Friend WithEvents lbLicenseCompany As System.Windows.Forms.ListBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents cboCategory As System.Windows.Forms.ComboBox
    Friend WithEvents cboCompany As System.Windows.Forms.ComboBox
    Friend WithEvents QBCompanyName_machinename As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LicenseGUID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GUIDType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btAdd As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents lblModeText As System.Windows.Forms.Label
End Class
