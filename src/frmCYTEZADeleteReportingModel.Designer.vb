<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCYTEZADeleteReportingModel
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCYTEZADeleteReportingModel))
        Me.dgModels = New System.Windows.Forms.DataGridView()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.chkDelete = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SourceName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModelName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModelVersion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SQLSourceName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourcePk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgModels, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgModels
        '
        Me.dgModels.AllowUserToAddRows = False
        Me.dgModels.AllowUserToDeleteRows = False
        Me.dgModels.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgModels.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chkDelete, Me.SourceName, Me.ModelName, Me.ModelVersion, Me.SourceType, Me.SQLSourceName, Me.SourcePk})
        Me.dgModels.Location = New System.Drawing.Point(33, 32)
        Me.dgModels.Name = "dgModels"
        Me.dgModels.Size = New System.Drawing.Size(790, 314)
        Me.dgModels.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 385)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(847, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Statusbar
        '
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(765, 17)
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
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(224, 352)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(155, 23)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "Delete Reporting Models"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(463, 352)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'chkDelete
        '
        Me.chkDelete.HeaderText = "Delete"
        Me.chkDelete.Name = "chkDelete"
        Me.chkDelete.Width = 50
        '
        'SourceName
        '
        Me.SourceName.HeaderText = "Source Name"
        Me.SourceName.Name = "SourceName"
        Me.SourceName.ReadOnly = True
        Me.SourceName.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SourceName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SourceName.Width = 200
        '
        'ModelName
        '
        Me.ModelName.HeaderText = "Model Name"
        Me.ModelName.Name = "ModelName"
        Me.ModelName.ReadOnly = True
        Me.ModelName.Width = 200
        '
        'ModelVersion
        '
        Me.ModelVersion.HeaderText = "Model Version"
        Me.ModelVersion.Name = "ModelVersion"
        Me.ModelVersion.ReadOnly = True
        Me.ModelVersion.Width = 50
        '
        'SourceType
        '
        Me.SourceType.HeaderText = "Source Type"
        Me.SourceType.Name = "SourceType"
        Me.SourceType.ReadOnly = True
        Me.SourceType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SourceType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SourceType.Width = 50
        '
        'SQLSourceName
        '
        Me.SQLSourceName.HeaderText = "SQLSourceName"
        Me.SQLSourceName.Name = "SQLSourceName"
        Me.SQLSourceName.ReadOnly = True
        '
        'SourcePk
        '
        Me.SourcePk.HeaderText = "Source Guid"
        Me.SourcePk.Name = "SourcePk"
        Me.SourcePk.ReadOnly = True
        Me.SourcePk.Width = 200
        '
        'frmCYTEZADeleteReportingModel
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(847, 407)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.dgModels)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCYTEZADeleteReportingModel"
        Me.Text = "Delete CYTEZA Reporting Model"
        CType(Me.dgModels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgModels As DataGridView
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents Statusbar As ToolStripStatusLabel
    Friend WithEvents LastTime As ToolStripStatusLabel
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents chkDelete As DataGridViewCheckBoxColumn
    Friend WithEvents SourceName As DataGridViewTextBoxColumn
    Friend WithEvents ModelName As DataGridViewTextBoxColumn
    Friend WithEvents ModelVersion As DataGridViewTextBoxColumn
    Friend WithEvents SourceType As DataGridViewTextBoxColumn
    Friend WithEvents SQLSourceName As DataGridViewTextBoxColumn
    Friend WithEvents SourcePk As DataGridViewTextBoxColumn
End Class
