<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCYTEZAGuidSelect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCYTEZAGuidSelect))
        Me.dgGuid = New System.Windows.Forms.DataGridView()
        Me.LicenseGuid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.companyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GUIDType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModelVersion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sourcePk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sourcetype = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModelSourceType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.dgGuid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgGuid
        '
        Me.dgGuid.AllowUserToAddRows = False
        Me.dgGuid.AllowUserToDeleteRows = False
        Me.dgGuid.AllowUserToOrderColumns = True
        Me.dgGuid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgGuid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LicenseGuid, Me.companyName, Me.GUIDType, Me.ModelVersion, Me.sourcePk, Me.sourcetype, Me.ModelSourceType})
        Me.dgGuid.Location = New System.Drawing.Point(24, 39)
        Me.dgGuid.Name = "dgGuid"
        Me.dgGuid.ReadOnly = True
        Me.dgGuid.Size = New System.Drawing.Size(531, 211)
        Me.dgGuid.TabIndex = 0
        '
        'LicenseGuid
        '
        Me.LicenseGuid.FillWeight = 300.0!
        Me.LicenseGuid.HeaderText = "LicenseGuid"
        Me.LicenseGuid.Name = "LicenseGuid"
        Me.LicenseGuid.ReadOnly = True
        Me.LicenseGuid.Width = 300
        '
        'companyName
        '
        Me.companyName.FillWeight = 400.0!
        Me.companyName.HeaderText = "File Name"
        Me.companyName.Name = "companyName"
        Me.companyName.ReadOnly = True
        Me.companyName.Width = 300
        '
        'GUIDType
        '
        Me.GUIDType.HeaderText = "GUID Type"
        Me.GUIDType.Name = "GUIDType"
        Me.GUIDType.ReadOnly = True
        '
        'ModelVersion
        '
        Me.ModelVersion.HeaderText = "ModelVersion"
        Me.ModelVersion.Name = "ModelVersion"
        Me.ModelVersion.ReadOnly = True
        Me.ModelVersion.Visible = False
        '
        'sourcePk
        '
        Me.sourcePk.HeaderText = "sourcePk"
        Me.sourcePk.Name = "sourcePk"
        Me.sourcePk.ReadOnly = True
        Me.sourcePk.Visible = False
        '
        'sourcetype
        '
        Me.sourcetype.HeaderText = "sourcetype"
        Me.sourcetype.Name = "sourcetype"
        Me.sourcetype.ReadOnly = True
        Me.sourcetype.Visible = False
        '
        'ModelSourceType
        '
        Me.ModelSourceType.HeaderText = "ModelSourceType"
        Me.ModelSourceType.Name = "ModelSourceType"
        Me.ModelSourceType.ReadOnly = True
        Me.ModelSourceType.Visible = False
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(149, 283)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(91, 39)
        Me.btnSelect.TabIndex = 1
        Me.btnSelect.Text = "Select"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 334)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(584, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Statusbar
        '
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(502, 17)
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
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(292, 283)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(91, 39)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel/Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(363, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Highlight Row for data you want to import then hit Select Button to Continue"
        '
        'frmCYTEZAGuidSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 356)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.dgGuid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCYTEZAGuidSelect"
        Me.Text = "Companies in your profile"
        CType(Me.dgGuid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgGuid As DataGridView
    Friend WithEvents btnSelect As Button
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents Statusbar As ToolStripStatusLabel
    Friend WithEvents LastTime As ToolStripStatusLabel
    Friend WithEvents btnCancel As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents LicenseGuid As DataGridViewTextBoxColumn
    Friend WithEvents companyName As DataGridViewTextBoxColumn
    Friend WithEvents GUIDType As DataGridViewTextBoxColumn
    Friend WithEvents ModelVersion As DataGridViewTextBoxColumn
    Friend WithEvents sourcePk As DataGridViewTextBoxColumn
    Friend WithEvents sourcetype As DataGridViewTextBoxColumn
    Friend WithEvents ModelSourceType As DataGridViewTextBoxColumn
End Class
