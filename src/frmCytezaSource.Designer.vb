<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmCYTEZASource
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCYTEZASource))
        Me.txtSourceSql = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnGetFieldName = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.cbODBCName = New System.Windows.Forms.ComboBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateANewSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadAnExistingFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtSQLSourceName = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.txtSourcePkSql = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnVerifyPkSql = New System.Windows.Forms.Button()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.lblFilename = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.spltSQLDefinitionArea = New System.Windows.Forms.SplitContainer()
        Me.dgSampleData = New System.Windows.Forms.DataGridView()
        Me.Sourcepk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RowPK = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RowPkParent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AccountNbr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModelFilter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ActiveFlag = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.spltSQLDefinitionArea, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltSQLDefinitionArea.Panel1.SuspendLayout()
        Me.spltSQLDefinitionArea.Panel2.SuspendLayout()
        Me.spltSQLDefinitionArea.SuspendLayout()
        CType(Me.dgSampleData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtSourceSql
        '
        Me.txtSourceSql.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtSourceSql.Location = New System.Drawing.Point(28, 81)
        Me.txtSourceSql.Multiline = True
        Me.txtSourceSql.Name = "txtSourceSql"
        Me.txtSourceSql.Size = New System.Drawing.Size(360, 124)
        Me.txtSourceSql.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.txtSourceSql, resources.GetString("txtSourceSql.ToolTip"))
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(180, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "SQL to get list of items to be mapped"
        '
        'btnGetFieldName
        '
        Me.btnGetFieldName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGetFieldName.Location = New System.Drawing.Point(257, 30)
        Me.btnGetFieldName.Name = "btnGetFieldName"
        Me.btnGetFieldName.Size = New System.Drawing.Size(131, 23)
        Me.btnGetFieldName.TabIndex = 10
        Me.btnGetFieldName.Text = "Test List SQL"
        Me.btnGetFieldName.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(17, 13)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Source Name"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(573, 338)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(174, 37)
        Me.btnSave.TabIndex = 15
        Me.btnSave.Text = "Save definition"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'cbODBCName
        '
        Me.cbODBCName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbODBCName.FormattingEnabled = True
        Me.cbODBCName.Location = New System.Drawing.Point(18, 27)
        Me.cbODBCName.Name = "cbODBCName"
        Me.cbODBCName.Size = New System.Drawing.Size(239, 21)
        Me.cbODBCName.TabIndex = 22
        Me.cbODBCName.Text = "Pick an existing DSN"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 621)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(862, 22)
        Me.StatusStrip1.TabIndex = 41
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Statusbar
        '
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(780, 17)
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
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 13)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "Odbc Data Source"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(862, 24)
        Me.MenuStrip1.TabIndex = 44
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateANewSourceToolStripMenuItem, Me.LoadAnExistingFileToolStripMenuItem, Me.CloseToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'CreateANewSourceToolStripMenuItem
        '
        Me.CreateANewSourceToolStripMenuItem.Name = "CreateANewSourceToolStripMenuItem"
        Me.CreateANewSourceToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.CreateANewSourceToolStripMenuItem.Text = "Create a New Source"
        '
        'LoadAnExistingFileToolStripMenuItem
        '
        Me.LoadAnExistingFileToolStripMenuItem.Name = "LoadAnExistingFileToolStripMenuItem"
        Me.LoadAnExistingFileToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.LoadAnExistingFileToolStripMenuItem.Text = "Load an Existing Source"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'txtSQLSourceName
        '
        Me.txtSQLSourceName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSQLSourceName.Location = New System.Drawing.Point(28, 30)
        Me.txtSQLSourceName.Name = "txtSQLSourceName"
        Me.txtSQLSourceName.Size = New System.Drawing.Size(221, 20)
        Me.txtSQLSourceName.TabIndex = 45
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'txtSourcePkSql
        '
        Me.txtSourcePkSql.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSourcePkSql.Location = New System.Drawing.Point(19, 81)
        Me.txtSourcePkSql.Multiline = True
        Me.txtSourcePkSql.Name = "txtSourcePkSql"
        Me.txtSourcePkSql.Size = New System.Drawing.Size(400, 124)
        Me.txtSourcePkSql.TabIndex = 81
        Me.ToolTip1.SetToolTip(Me.txtSourcePkSql, resources.GetString("txtSourcePkSql.ToolTip"))
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(119, 13)
        Me.Label5.TabIndex = 82
        Me.Label5.Text = "SQL to get company list"
        '
        'btnVerifyPkSql
        '
        Me.btnVerifyPkSql.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnVerifyPkSql.Location = New System.Drawing.Point(283, 25)
        Me.btnVerifyPkSql.Name = "btnVerifyPkSql"
        Me.btnVerifyPkSql.Size = New System.Drawing.Size(136, 23)
        Me.btnVerifyPkSql.TabIndex = 83
        Me.btnVerifyPkSql.Text = "Test company SQL"
        Me.btnVerifyPkSql.UseVisualStyleBackColor = True
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.Location = New System.Drawing.Point(126, 347)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(423, 20)
        Me.txtFileName.TabIndex = 84
        '
        'lblFilename
        '
        Me.lblFilename.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFilename.AutoSize = True
        Me.lblFilename.Location = New System.Drawing.Point(17, 350)
        Me.lblFilename.Name = "lblFilename"
        Me.lblFilename.Size = New System.Drawing.Size(54, 13)
        Me.lblFilename.TabIndex = 85
        Me.lblFilename.Text = "File Name"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.spltSQLDefinitionArea)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblFilename)
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgSampleData)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtFileName)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnSave)
        Me.SplitContainer1.Size = New System.Drawing.Size(862, 597)
        Me.SplitContainer1.SplitterDistance = 213
        Me.SplitContainer1.TabIndex = 86
        '
        'spltSQLDefinitionArea
        '
        Me.spltSQLDefinitionArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spltSQLDefinitionArea.Location = New System.Drawing.Point(0, 0)
        Me.spltSQLDefinitionArea.Name = "spltSQLDefinitionArea"
        '
        'spltSQLDefinitionArea.Panel1
        '
        Me.spltSQLDefinitionArea.Panel1.Controls.Add(Me.Label7)
        Me.spltSQLDefinitionArea.Panel1.Controls.Add(Me.txtSourceSql)
        Me.spltSQLDefinitionArea.Panel1.Controls.Add(Me.Label4)
        Me.spltSQLDefinitionArea.Panel1.Controls.Add(Me.btnGetFieldName)
        Me.spltSQLDefinitionArea.Panel1.Controls.Add(Me.txtSQLSourceName)
        '
        'spltSQLDefinitionArea.Panel2
        '
        Me.spltSQLDefinitionArea.Panel2.Controls.Add(Me.cbODBCName)
        Me.spltSQLDefinitionArea.Panel2.Controls.Add(Me.btnVerifyPkSql)
        Me.spltSQLDefinitionArea.Panel2.Controls.Add(Me.Label3)
        Me.spltSQLDefinitionArea.Panel2.Controls.Add(Me.Label5)
        Me.spltSQLDefinitionArea.Panel2.Controls.Add(Me.txtSourcePkSql)
        Me.spltSQLDefinitionArea.Size = New System.Drawing.Size(862, 213)
        Me.spltSQLDefinitionArea.SplitterDistance = 415
        Me.spltSQLDefinitionArea.TabIndex = 0
        '
        'dgSampleData
        '
        Me.dgSampleData.AllowUserToAddRows = False
        Me.dgSampleData.AllowUserToDeleteRows = False
        Me.dgSampleData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgSampleData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgSampleData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Sourcepk, Me.RowPK, Me.Description, Me.RowPkParent, Me.AccountNbr, Me.ModelFilter, Me.ActiveFlag})
        Me.dgSampleData.Location = New System.Drawing.Point(3, 2)
        Me.dgSampleData.Name = "dgSampleData"
        Me.dgSampleData.ReadOnly = True
        Me.dgSampleData.RowHeadersWidth = 62
        Me.dgSampleData.Size = New System.Drawing.Size(856, 308)
        Me.dgSampleData.TabIndex = 41
        '
        'Sourcepk
        '
        Me.Sourcepk.HeaderText = "Sourcepk"
        Me.Sourcepk.MinimumWidth = 8
        Me.Sourcepk.Name = "Sourcepk"
        Me.Sourcepk.ReadOnly = True
        Me.Sourcepk.Width = 150
        '
        'RowPK
        '
        Me.RowPK.HeaderText = "Rowpk"
        Me.RowPK.MinimumWidth = 8
        Me.RowPK.Name = "RowPK"
        Me.RowPK.ReadOnly = True
        Me.RowPK.Width = 125
        '
        'Description
        '
        Me.Description.HeaderText = "Description"
        Me.Description.MinimumWidth = 8
        Me.Description.Name = "Description"
        Me.Description.ReadOnly = True
        Me.Description.Width = 125
        '
        'RowPkParent
        '
        Me.RowPkParent.HeaderText = "RowPkParent"
        Me.RowPkParent.MinimumWidth = 8
        Me.RowPkParent.Name = "RowPkParent"
        Me.RowPkParent.ReadOnly = True
        Me.RowPkParent.Width = 150
        '
        'AccountNbr
        '
        Me.AccountNbr.HeaderText = "AccountNbr"
        Me.AccountNbr.Name = "AccountNbr"
        Me.AccountNbr.ReadOnly = True
        '
        'ModelFilter
        '
        Me.ModelFilter.HeaderText = "Model Filter"
        Me.ModelFilter.MinimumWidth = 8
        Me.ModelFilter.Name = "ModelFilter"
        Me.ModelFilter.ReadOnly = True
        Me.ModelFilter.Width = 125
        '
        'ActiveFlag
        '
        Me.ActiveFlag.HeaderText = "Active Flag"
        Me.ActiveFlag.MinimumWidth = 8
        Me.ActiveFlag.Name = "ActiveFlag"
        Me.ActiveFlag.ReadOnly = True
        Me.ActiveFlag.Width = 50
        '
        'FrmCYTEZASource
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(862, 643)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmCYTEZASource"
        Me.Text = "New CYTEZA Data Source definition"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.spltSQLDefinitionArea.Panel1.ResumeLayout(False)
        Me.spltSQLDefinitionArea.Panel1.PerformLayout()
        Me.spltSQLDefinitionArea.Panel2.ResumeLayout(False)
        Me.spltSQLDefinitionArea.Panel2.PerformLayout()
        CType(Me.spltSQLDefinitionArea, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltSQLDefinitionArea.ResumeLayout(False)
        CType(Me.dgSampleData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtSourceSql As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnGetFieldName As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents cbODBCName As System.Windows.Forms.ComboBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Statusbar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LastTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadAnExistingFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtSQLSourceName As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CreateANewSourceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtSourcePkSql As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnVerifyPkSql As Button
    Friend WithEvents txtFileName As TextBox
    Friend WithEvents lblFilename As Label
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents spltSQLDefinitionArea As SplitContainer
    Friend WithEvents dgSampleData As DataGridView
    Friend WithEvents Sourcepk As DataGridViewTextBoxColumn
    Friend WithEvents RowPK As DataGridViewTextBoxColumn
    Friend WithEvents Description As DataGridViewTextBoxColumn
    Friend WithEvents RowPkParent As DataGridViewTextBoxColumn
    Friend WithEvents AccountNbr As DataGridViewTextBoxColumn
    Friend WithEvents ModelFilter As DataGridViewTextBoxColumn
    Friend WithEvents ActiveFlag As DataGridViewTextBoxColumn
    Friend WithEvents ToolTip1 As ToolTip
End Class
