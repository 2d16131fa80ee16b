Partial Class frmCYTEZA
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewModel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenExistingModelFromCloud = New System.Windows.Forms.ToolStripMenuItem()
        Me.FromFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FromRepositoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateCYTEZAModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateCYTEZAModelToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteReportingModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAutoMap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ByAccountNumberToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ByCategoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ByTaxLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ByParentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUnmap = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCytezaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManageCytezaSourceToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManageModelDefinitionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DetailedHelpVideosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReleaseNotesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitForm = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblRollupDef = New System.Windows.Forms.Label()
        Me.cboRollupDef = New System.Windows.Forms.ComboBox()
        Me.lblRollupDefName = New System.Windows.Forms.Label()
        Me.lblMappingSource = New System.Windows.Forms.Label()
        Me.cboSource = New System.Windows.Forms.ComboBox()
        Me.lblMappingSourceName = New System.Windows.Forms.Label()
        Me.lblReadModels = New System.Windows.Forms.Label()
        Me.txtReadModelsFrom = New System.Windows.Forms.TextBox()
        Me.btnReadFilesFrom = New System.Windows.Forms.Button()
        Me.lblSaveMappings = New System.Windows.Forms.Label()
        Me.txtMappingFile = New System.Windows.Forms.TextBox()
        Me.lblRepository = New System.Windows.Forms.Label()
        Me.lblCloud = New System.Windows.Forms.Label()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.btnSaveMappingFile = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblDemo = New System.Windows.Forms.Label()
        Me.SplitFormBody = New System.Windows.Forms.SplitContainer()
        Me.gbFilters = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboFilter = New System.Windows.Forms.ComboBox()
        Me.lblCategory = New System.Windows.Forms.Label()
        Me.cboSourceFilter = New System.Windows.Forms.ComboBox()
        Me.btnMultiSelect = New System.Windows.Forms.Button()
        Me.BtnMultiCancel = New System.Windows.Forms.Button()
        Me.ckCollapseRollup = New System.Windows.Forms.CheckBox()
        Me.ckInactive = New System.Windows.Forms.CheckBox()
        Me.ckZeroBal = New System.Windows.Forms.CheckBox()
        Me.ckCollapseSource = New System.Windows.Forms.CheckBox()
        Me.SplitModelArea = New System.Windows.Forms.SplitContainer()
        Me.lblModel = New System.Windows.Forms.Label()
        Me.tvMapping = New System.Windows.Forms.TreeView()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblSource = New System.Windows.Forms.Label()
        Me.tvDataSource = New System.Windows.Forms.TreeView()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.SplitForm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitForm.Panel1.SuspendLayout()
        Me.SplitForm.Panel2.SuspendLayout()
        Me.SplitForm.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitFormBody, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitFormBody.Panel1.SuspendLayout()
        Me.SplitFormBody.Panel2.SuspendLayout()
        Me.SplitFormBody.SuspendLayout()
        Me.gbFilters.SuspendLayout()
        CType(Me.SplitModelArea, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitModelArea.Panel1.SuspendLayout()
        Me.SplitModelArea.Panel2.SuspendLayout()
        Me.SplitModelArea.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.mnuCytezaToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1000, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewModel, Me.mnuOpenExistingModelFromCloud, Me.FromFileToolStripMenuItem, Me.FromRepositoryToolStripMenuItem, Me.UpdateCYTEZAModelToolStripMenuItem, Me.DeleteReportingModelToolStripMenuItem, Me.ToolStripMenuItem2, Me.mnuClose})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'mnuNewModel
        '
        Me.mnuNewModel.Name = "mnuNewModel"
        Me.mnuNewModel.Size = New System.Drawing.Size(230, 22)
        Me.mnuNewModel.Text = "&New Model"
        '
        'mnuOpenExistingModelFromCloud
        '
        Me.mnuOpenExistingModelFromCloud.Name = "mnuOpenExistingModelFromCloud"
        Me.mnuOpenExistingModelFromCloud.Size = New System.Drawing.Size(230, 22)
        Me.mnuOpenExistingModelFromCloud.Text = "&Open Existing Model"
        '
        'FromFileToolStripMenuItem
        '
        Me.FromFileToolStripMenuItem.Name = "FromFileToolStripMenuItem"
        Me.FromFileToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.FromFileToolStripMenuItem.Text = "Open Model From File"
        Me.FromFileToolStripMenuItem.Visible = False
        '
        'FromRepositoryToolStripMenuItem
        '
        Me.FromRepositoryToolStripMenuItem.Name = "FromRepositoryToolStripMenuItem"
        Me.FromRepositoryToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.FromRepositoryToolStripMenuItem.Text = "Open Model From Repository"
        Me.FromRepositoryToolStripMenuItem.Visible = False
        '
        'UpdateCYTEZAModelToolStripMenuItem
        '
        Me.UpdateCYTEZAModelToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpdateCYTEZAModelToolStripMenuItem1})
        Me.UpdateCYTEZAModelToolStripMenuItem.Name = "UpdateCYTEZAModelToolStripMenuItem"
        Me.UpdateCYTEZAModelToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.UpdateCYTEZAModelToolStripMenuItem.Text = "&Update CYTEZA Model"
        '
        'UpdateCYTEZAModelToolStripMenuItem1
        '
        Me.UpdateCYTEZAModelToolStripMenuItem1.Name = "UpdateCYTEZAModelToolStripMenuItem1"
        Me.UpdateCYTEZAModelToolStripMenuItem1.Size = New System.Drawing.Size(230, 22)
        Me.UpdateCYTEZAModelToolStripMenuItem1.Text = "Reload Model Definition"
        Me.UpdateCYTEZAModelToolStripMenuItem1.Visible = False
        '
        'DeleteReportingModelToolStripMenuItem
        '
        Me.DeleteReportingModelToolStripMenuItem.Name = "DeleteReportingModelToolStripMenuItem"
        Me.DeleteReportingModelToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.DeleteReportingModelToolStripMenuItem.Text = "&Delete Reporting Model"
        Me.DeleteReportingModelToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(230, 22)
        Me.ToolStripMenuItem2.Text = "__________________"
        '
        'mnuClose
        '
        Me.mnuClose.Name = "mnuClose"
        Me.mnuClose.Size = New System.Drawing.Size(230, 22)
        Me.mnuClose.Text = "&Close"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FindToolStripMenuItem, Me.mnuAutoMap, Me.mnuUnmap})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.EditToolStripMenuItem.Text = "&Edit"
        '
        'FindToolStripMenuItem
        '
        Me.FindToolStripMenuItem.Enabled = False
        Me.FindToolStripMenuItem.Name = "FindToolStripMenuItem"
        Me.FindToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.FindToolStripMenuItem.Text = "&Find"
        '
        'mnuAutoMap
        '
        Me.mnuAutoMap.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ByAccountNumberToolStripMenuItem, Me.ByCategoryToolStripMenuItem, Me.ByTaxLineToolStripMenuItem, Me.ByParentToolStripMenuItem})
        Me.mnuAutoMap.Enabled = False
        Me.mnuAutoMap.Name = "mnuAutoMap"
        Me.mnuAutoMap.Size = New System.Drawing.Size(190, 22)
        Me.mnuAutoMap.Text = "&AutoMap"
        '
        'ByAccountNumberToolStripMenuItem
        '
        Me.ByAccountNumberToolStripMenuItem.Name = "ByAccountNumberToolStripMenuItem"
        Me.ByAccountNumberToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ByAccountNumberToolStripMenuItem.Text = "By Account Number"
        '
        'ByCategoryToolStripMenuItem
        '
        Me.ByCategoryToolStripMenuItem.Name = "ByCategoryToolStripMenuItem"
        Me.ByCategoryToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ByCategoryToolStripMenuItem.Text = "By Category"
        '
        'ByTaxLineToolStripMenuItem
        '
        Me.ByTaxLineToolStripMenuItem.Name = "ByTaxLineToolStripMenuItem"
        Me.ByTaxLineToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ByTaxLineToolStripMenuItem.Text = "By Tax Line"
        '
        'ByParentToolStripMenuItem
        '
        Me.ByParentToolStripMenuItem.Name = "ByParentToolStripMenuItem"
        Me.ByParentToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ByParentToolStripMenuItem.Text = "By Parent"
        '
        'mnuUnmap
        '
        Me.mnuUnmap.Enabled = False
        Me.mnuUnmap.Name = "mnuUnmap"
        Me.mnuUnmap.Size = New System.Drawing.Size(190, 22)
        Me.mnuUnmap.Text = "&Unmap All Accounts"
        '
        'mnuCytezaToolStripMenuItem
        '
        Me.mnuCytezaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ManageCytezaSourceToolStripMenuItem1, Me.ManageModelDefinitionToolStripMenuItem})
        Me.mnuCytezaToolStripMenuItem.Name = "mnuCytezaToolStripMenuItem"
        Me.mnuCytezaToolStripMenuItem.Size = New System.Drawing.Size(51, 20)
        Me.mnuCytezaToolStripMenuItem.Text = "Cyteza"
        Me.mnuCytezaToolStripMenuItem.Visible = False
        '
        'ManageCytezaSourceToolStripMenuItem1
        '
        Me.ManageCytezaSourceToolStripMenuItem1.Name = "ManageCytezaSourceToolStripMenuItem1"
        Me.ManageCytezaSourceToolStripMenuItem1.Size = New System.Drawing.Size(209, 22)
        Me.ManageCytezaSourceToolStripMenuItem1.Text = "Manage Cyteza Source"
        '
        'ManageModelDefinitionToolStripMenuItem
        '
        Me.ManageModelDefinitionToolStripMenuItem.Name = "ManageModelDefinitionToolStripMenuItem"
        Me.ManageModelDefinitionToolStripMenuItem.Size = New System.Drawing.Size(209, 22)
        Me.ManageModelDefinitionToolStripMenuItem.Text = "Manage Model Definition"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DetailedHelpVideosToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.ReleaseNotesToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'DetailedHelpVideosToolStripMenuItem
        '
        Me.DetailedHelpVideosToolStripMenuItem.Name = "DetailedHelpVideosToolStripMenuItem"
        Me.DetailedHelpVideosToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.DetailedHelpVideosToolStripMenuItem.Text = "Detailed Help Videos"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.OptionsToolStripMenuItem.Text = "&Options"
        '
        'ReleaseNotesToolStripMenuItem
        '
        Me.ReleaseNotesToolStripMenuItem.Name = "ReleaseNotesToolStripMenuItem"
        Me.ReleaseNotesToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.ReleaseNotesToolStripMenuItem.Text = "Release Notes"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.AboutToolStripMenuItem.Text = "&About"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 678)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1000, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "ss.Statusbar"
        '
        'Statusbar
        '
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(918, 17)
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
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ImageList1
        '
        ' The five account-type images in GetAccoutTypeImage order: 0 balance sheet and other
        ' types, 1 income, 2 expense, 3 cost of goods sold, 4 other. They are blank placeholders.
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.Add("BalanceSheet", New System.Drawing.Bitmap(16, 16))
        Me.ImageList1.Images.Add("Income", New System.Drawing.Bitmap(16, 16))
        Me.ImageList1.Images.Add("Expense", New System.Drawing.Bitmap(16, 16))
        Me.ImageList1.Images.Add("CostOfGoodsSold", New System.Drawing.Bitmap(16, 16))
        Me.ImageList1.Images.Add("Other", New System.Drawing.Bitmap(16, 16))
        '
        'SplitForm
        '
        Me.SplitForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitForm.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitForm.Location = New System.Drawing.Point(0, 24)
        Me.SplitForm.Name = "SplitForm"
        Me.SplitForm.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitForm.Panel1
        '
        Me.SplitForm.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitForm.Panel1.Controls.Add(Me.PictureBox1)
        Me.SplitForm.Panel1.Controls.Add(Me.lblDemo)
        '
        'SplitForm.Panel2
        '
        Me.SplitForm.Panel2.Controls.Add(Me.SplitFormBody)
        Me.SplitForm.Size = New System.Drawing.Size(1000, 654)
        Me.SplitForm.SplitterDistance = 110
        Me.SplitForm.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblRollupDef)
        Me.GroupBox1.Controls.Add(Me.cboRollupDef)
        Me.GroupBox1.Controls.Add(Me.lblRollupDefName)
        Me.GroupBox1.Controls.Add(Me.lblMappingSource)
        Me.GroupBox1.Controls.Add(Me.cboSource)
        Me.GroupBox1.Controls.Add(Me.lblMappingSourceName)
        Me.GroupBox1.Controls.Add(Me.lblReadModels)
        Me.GroupBox1.Controls.Add(Me.txtReadModelsFrom)
        Me.GroupBox1.Controls.Add(Me.btnReadFilesFrom)
        Me.GroupBox1.Controls.Add(Me.lblSaveMappings)
        Me.GroupBox1.Controls.Add(Me.txtMappingFile)
        Me.GroupBox1.Controls.Add(Me.lblRepository)
        Me.GroupBox1.Controls.Add(Me.lblCloud)
        Me.GroupBox1.Controls.Add(Me.lblMode)
        Me.GroupBox1.Controls.Add(Me.btnSaveMappingFile)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(770, 104)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Reporting Model and Data Source"
        '
        'lblRollupDef
        '
        Me.lblRollupDef.AutoSize = True
        Me.lblRollupDef.Location = New System.Drawing.Point(10, 22)
        Me.lblRollupDef.Name = "lblRollupDef"
        Me.lblRollupDef.Size = New System.Drawing.Size(135, 13)
        Me.lblRollupDef.TabIndex = 0
        Me.lblRollupDef.Text = "Select a Rollup Definition"
        '
        'cboRollupDef
        '
        Me.cboRollupDef.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRollupDef.FormattingEnabled = True
        Me.cboRollupDef.Location = New System.Drawing.Point(170, 19)
        Me.cboRollupDef.Name = "cboRollupDef"
        Me.cboRollupDef.Size = New System.Drawing.Size(250, 21)
        Me.cboRollupDef.TabIndex = 1
        '
        'lblRollupDefName
        '
        Me.lblRollupDefName.AutoSize = True
        Me.lblRollupDefName.Location = New System.Drawing.Point(170, 22)
        Me.lblRollupDefName.Name = "lblRollupDefName"
        Me.lblRollupDefName.Size = New System.Drawing.Size(84, 13)
        Me.lblRollupDefName.TabIndex = 2
        Me.lblRollupDefName.Text = "Reporting Model"
        Me.lblRollupDefName.Visible = False
        '
        'lblMappingSource
        '
        Me.lblMappingSource.AutoSize = True
        Me.lblMappingSource.Location = New System.Drawing.Point(10, 49)
        Me.lblMappingSource.Name = "lblMappingSource"
        Me.lblMappingSource.Size = New System.Drawing.Size(122, 13)
        Me.lblMappingSource.TabIndex = 3
        Me.lblMappingSource.Text = "Select a Source to map"
        '
        'cboSource
        '
        Me.cboSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource.FormattingEnabled = True
        Me.cboSource.Location = New System.Drawing.Point(170, 46)
        Me.cboSource.Name = "cboSource"
        Me.cboSource.Size = New System.Drawing.Size(250, 21)
        Me.cboSource.TabIndex = 4
        '
        'lblMappingSourceName
        '
        Me.lblMappingSourceName.AutoSize = True
        Me.lblMappingSourceName.Location = New System.Drawing.Point(170, 49)
        Me.lblMappingSourceName.Name = "lblMappingSourceName"
        Me.lblMappingSourceName.Size = New System.Drawing.Size(86, 13)
        Me.lblMappingSourceName.TabIndex = 5
        Me.lblMappingSourceName.Text = "Select a Source"
        Me.lblMappingSourceName.Visible = False
        '
        'lblReadModels
        '
        Me.lblReadModels.AutoSize = True
        Me.lblReadModels.Location = New System.Drawing.Point(10, 76)
        Me.lblReadModels.Name = "lblReadModels"
        Me.lblReadModels.Size = New System.Drawing.Size(97, 13)
        Me.lblReadModels.TabIndex = 6
        Me.lblReadModels.Text = "Read Models From"
        '
        'txtReadModelsFrom
        '
        Me.txtReadModelsFrom.Location = New System.Drawing.Point(170, 73)
        Me.txtReadModelsFrom.Name = "txtReadModelsFrom"
        Me.txtReadModelsFrom.Size = New System.Drawing.Size(214, 20)
        Me.txtReadModelsFrom.TabIndex = 7
        '
        'btnReadFilesFrom
        '
        Me.btnReadFilesFrom.Location = New System.Drawing.Point(390, 72)
        Me.btnReadFilesFrom.Name = "btnReadFilesFrom"
        Me.btnReadFilesFrom.Size = New System.Drawing.Size(30, 22)
        Me.btnReadFilesFrom.TabIndex = 8
        Me.btnReadFilesFrom.Text = "..."
        Me.btnReadFilesFrom.UseVisualStyleBackColor = True
        '
        'lblSaveMappings
        '
        Me.lblSaveMappings.AutoSize = True
        Me.lblSaveMappings.Location = New System.Drawing.Point(440, 22)
        Me.lblSaveMappings.Name = "lblSaveMappings"
        Me.lblSaveMappings.Size = New System.Drawing.Size(94, 13)
        Me.lblSaveMappings.TabIndex = 9
        Me.lblSaveMappings.Text = "Save Mappings As"
        '
        'txtMappingFile
        '
        Me.txtMappingFile.Location = New System.Drawing.Point(545, 19)
        Me.txtMappingFile.Name = "txtMappingFile"
        Me.txtMappingFile.Size = New System.Drawing.Size(215, 20)
        Me.txtMappingFile.TabIndex = 10
        '
        'lblRepository
        '
        Me.lblRepository.AutoSize = True
        Me.lblRepository.Location = New System.Drawing.Point(440, 49)
        Me.lblRepository.Name = "lblRepository"
        Me.lblRepository.Size = New System.Drawing.Size(60, 13)
        Me.lblRepository.TabIndex = 11
        Me.lblRepository.Text = "Repository:"
        '
        'lblCloud
        '
        Me.lblCloud.AutoSize = True
        Me.lblCloud.Location = New System.Drawing.Point(545, 49)
        Me.lblCloud.Name = "lblCloud"
        Me.lblCloud.Size = New System.Drawing.Size(0, 13)
        Me.lblCloud.TabIndex = 12
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Location = New System.Drawing.Point(440, 76)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(37, 13)
        Me.lblMode.TabIndex = 13
        Me.lblMode.Text = "Mode:"
        '
        'btnSaveMappingFile
        '
        Me.btnSaveMappingFile.Enabled = False
        Me.btnSaveMappingFile.Location = New System.Drawing.Point(545, 71)
        Me.btnSaveMappingFile.Name = "btnSaveMappingFile"
        Me.btnSaveMappingFile.Size = New System.Drawing.Size(215, 25)
        Me.btnSaveMappingFile.TabIndex = 14
        Me.btnSaveMappingFile.Text = "Save Mappings"
        Me.btnSaveMappingFile.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Location = New System.Drawing.Point(785, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(200, 60)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox1, "Getting started with a new model")
        '
        'lblDemo
        '
        Me.lblDemo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDemo.AutoSize = True
        Me.lblDemo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDemo.ForeColor = System.Drawing.Color.Red
        Me.lblDemo.Location = New System.Drawing.Point(785, 80)
        Me.lblDemo.Name = "lblDemo"
        Me.lblDemo.Size = New System.Drawing.Size(70, 13)
        Me.lblDemo.TabIndex = 2
        Me.lblDemo.Text = "Demo Mode"
        '
        'SplitFormBody
        '
        Me.SplitFormBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitFormBody.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitFormBody.Location = New System.Drawing.Point(0, 0)
        Me.SplitFormBody.Name = "SplitFormBody"
        Me.SplitFormBody.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitFormBody.Panel1
        '
        Me.SplitFormBody.Panel1.Controls.Add(Me.gbFilters)
        '
        'SplitFormBody.Panel2
        '
        Me.SplitFormBody.Panel2.Controls.Add(Me.SplitModelArea)
        Me.SplitFormBody.Size = New System.Drawing.Size(1000, 540)
        Me.SplitFormBody.SplitterDistance = 75
        Me.SplitFormBody.TabIndex = 0
        '
        'gbFilters
        '
        Me.gbFilters.Controls.Add(Me.Label2)
        Me.gbFilters.Controls.Add(Me.cboFilter)
        Me.gbFilters.Controls.Add(Me.lblCategory)
        Me.gbFilters.Controls.Add(Me.cboSourceFilter)
        Me.gbFilters.Controls.Add(Me.btnMultiSelect)
        Me.gbFilters.Controls.Add(Me.BtnMultiCancel)
        Me.gbFilters.Controls.Add(Me.ckCollapseRollup)
        Me.gbFilters.Controls.Add(Me.ckInactive)
        Me.gbFilters.Controls.Add(Me.ckZeroBal)
        Me.gbFilters.Controls.Add(Me.ckCollapseSource)
        Me.gbFilters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbFilters.Location = New System.Drawing.Point(0, 0)
        Me.gbFilters.Name = "gbFilters"
        Me.gbFilters.Size = New System.Drawing.Size(1000, 75)
        Me.gbFilters.TabIndex = 0
        Me.gbFilters.TabStop = False
        Me.gbFilters.Text = "Filters"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Model Filter"
        '
        'cboFilter
        '
        Me.cboFilter.FormattingEnabled = True
        Me.cboFilter.Location = New System.Drawing.Point(90, 19)
        Me.cboFilter.Name = "cboFilter"
        Me.cboFilter.Size = New System.Drawing.Size(180, 21)
        Me.cboFilter.TabIndex = 1
        '
        'lblCategory
        '
        Me.lblCategory.AutoSize = True
        Me.lblCategory.Location = New System.Drawing.Point(290, 22)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(49, 13)
        Me.lblCategory.TabIndex = 2
        Me.lblCategory.Text = "Category"
        '
        'cboSourceFilter
        '
        Me.cboSourceFilter.Enabled = False
        Me.cboSourceFilter.FormattingEnabled = True
        Me.cboSourceFilter.Items.AddRange(New Object() {"No Filter", "Income", "Other Income", "Expense", "Other Expense", "Cost of Goods Sold", "Other"})
        Me.cboSourceFilter.Location = New System.Drawing.Point(350, 19)
        Me.cboSourceFilter.Name = "cboSourceFilter"
        Me.cboSourceFilter.Size = New System.Drawing.Size(180, 21)
        Me.cboSourceFilter.TabIndex = 3
        '
        'btnMultiSelect
        '
        Me.btnMultiSelect.Enabled = False
        Me.btnMultiSelect.Location = New System.Drawing.Point(560, 17)
        Me.btnMultiSelect.Name = "btnMultiSelect"
        Me.btnMultiSelect.Size = New System.Drawing.Size(120, 25)
        Me.btnMultiSelect.TabIndex = 4
        Me.btnMultiSelect.Text = "Multi Select"
        Me.btnMultiSelect.UseVisualStyleBackColor = True
        '
        'BtnMultiCancel
        '
        Me.BtnMultiCancel.Enabled = False
        Me.BtnMultiCancel.Location = New System.Drawing.Point(690, 17)
        Me.BtnMultiCancel.Name = "BtnMultiCancel"
        Me.BtnMultiCancel.Size = New System.Drawing.Size(120, 25)
        Me.BtnMultiCancel.TabIndex = 5
        Me.BtnMultiCancel.Text = "Cancel Multi Select"
        Me.BtnMultiCancel.UseVisualStyleBackColor = True
        '
        'ckCollapseRollup
        '
        Me.ckCollapseRollup.AutoSize = True
        Me.ckCollapseRollup.Enabled = False
        Me.ckCollapseRollup.Location = New System.Drawing.Point(10, 50)
        Me.ckCollapseRollup.Name = "ckCollapseRollup"
        Me.ckCollapseRollup.Size = New System.Drawing.Size(124, 17)
        Me.ckCollapseRollup.TabIndex = 6
        Me.ckCollapseRollup.Text = "Collapse Model Tree"
        Me.ckCollapseRollup.UseVisualStyleBackColor = True
        '
        'ckInactive
        '
        Me.ckInactive.AutoSize = True
        Me.ckInactive.Enabled = False
        Me.ckInactive.Location = New System.Drawing.Point(290, 50)
        Me.ckInactive.Name = "ckInactive"
        Me.ckInactive.Size = New System.Drawing.Size(140, 17)
        Me.ckInactive.TabIndex = 7
        Me.ckInactive.Text = "Show Inactive Accounts"
        Me.ckInactive.UseVisualStyleBackColor = True
        '
        'ckZeroBal
        '
        Me.ckZeroBal.AutoSize = True
        Me.ckZeroBal.Enabled = False
        Me.ckZeroBal.Location = New System.Drawing.Point(460, 50)
        Me.ckZeroBal.Name = "ckZeroBal"
        Me.ckZeroBal.Size = New System.Drawing.Size(160, 17)
        Me.ckZeroBal.TabIndex = 8
        Me.ckZeroBal.Text = "Gray Zero Balance Accounts"
        Me.ckZeroBal.UseVisualStyleBackColor = True
        '
        'ckCollapseSource
        '
        Me.ckCollapseSource.AutoSize = True
        Me.ckCollapseSource.Enabled = False
        Me.ckCollapseSource.Location = New System.Drawing.Point(690, 50)
        Me.ckCollapseSource.Name = "ckCollapseSource"
        Me.ckCollapseSource.Size = New System.Drawing.Size(128, 17)
        Me.ckCollapseSource.TabIndex = 9
        Me.ckCollapseSource.Text = "Collapse Source Tree"
        Me.ckCollapseSource.UseVisualStyleBackColor = True
        '
        'SplitModelArea
        '
        Me.SplitModelArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitModelArea.Location = New System.Drawing.Point(0, 0)
        Me.SplitModelArea.Name = "SplitModelArea"
        '
        'SplitModelArea.Panel1
        '
        Me.SplitModelArea.Panel1.Controls.Add(Me.lblModel)
        Me.SplitModelArea.Panel1.Controls.Add(Me.tvMapping)
        Me.SplitModelArea.Panel1.Controls.Add(Me.Label6)
        '
        'SplitModelArea.Panel2
        '
        Me.SplitModelArea.Panel2.Controls.Add(Me.lblSource)
        Me.SplitModelArea.Panel2.Controls.Add(Me.tvDataSource)
        Me.SplitModelArea.Panel2.Controls.Add(Me.Label5)
        Me.SplitModelArea.Size = New System.Drawing.Size(1000, 461)
        Me.SplitModelArea.SplitterDistance = 500
        Me.SplitModelArea.TabIndex = 0
        '
        'lblModel
        '
        Me.lblModel.AutoSize = True
        Me.lblModel.BackColor = System.Drawing.Color.White
        Me.lblModel.Location = New System.Drawing.Point(20, 40)
        Me.lblModel.Name = "lblModel"
        Me.lblModel.Size = New System.Drawing.Size(220, 13)
        Me.lblModel.TabIndex = 2
        Me.lblModel.Text = "Select a Reporting Model to show it here"
        '
        'tvMapping
        '
        Me.tvMapping.AllowDrop = True
        Me.tvMapping.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvMapping.HideSelection = False
        Me.tvMapping.ImageIndex = 0
        Me.tvMapping.ImageList = Me.ImageList1
        Me.tvMapping.Location = New System.Drawing.Point(0, 20)
        Me.tvMapping.Name = "tvMapping"
        Me.tvMapping.SelectedImageIndex = 0
        Me.tvMapping.ShowNodeToolTips = True
        Me.tvMapping.Size = New System.Drawing.Size(500, 441)
        Me.tvMapping.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(500, 20)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Reporting Model (drop accounts here)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSource
        '
        Me.lblSource.AutoSize = True
        Me.lblSource.BackColor = System.Drawing.Color.White
        Me.lblSource.Location = New System.Drawing.Point(20, 40)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(220, 13)
        Me.lblSource.TabIndex = 2
        Me.lblSource.Text = "Select a Data Source to show its accounts here"
        '
        'tvDataSource
        '
        Me.tvDataSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvDataSource.ImageIndex = 0
        Me.tvDataSource.ImageList = Me.ImageList1
        Me.tvDataSource.Location = New System.Drawing.Point(0, 20)
        Me.tvDataSource.Name = "tvDataSource"
        Me.tvDataSource.SelectedImageIndex = 0
        Me.tvDataSource.ShowNodeToolTips = True
        Me.tvDataSource.Size = New System.Drawing.Size(496, 441)
        Me.tvDataSource.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(496, 20)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Source Accounts (drag to the model)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmCYTEZA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.SplitForm)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(900, 500)
        Me.Name = "frmCYTEZA"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CYTEZA Mapper"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFilters.ResumeLayout(False)
        Me.gbFilters.PerformLayout()
        Me.SplitModelArea.Panel1.ResumeLayout(False)
        Me.SplitModelArea.Panel1.PerformLayout()
        Me.SplitModelArea.Panel2.ResumeLayout(False)
        Me.SplitModelArea.Panel2.PerformLayout()
        CType(Me.SplitModelArea, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitModelArea.ResumeLayout(False)
        Me.SplitFormBody.Panel1.ResumeLayout(False)
        Me.SplitFormBody.Panel2.ResumeLayout(False)
        CType(Me.SplitFormBody, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitFormBody.ResumeLayout(False)
        Me.SplitForm.Panel1.ResumeLayout(False)
        Me.SplitForm.Panel1.PerformLayout()
        Me.SplitForm.Panel2.ResumeLayout(False)
        CType(Me.SplitForm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitForm.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
        ' frmCYTEZA_Activated (frmCYTEZA.ActivatedAndHelp.vb) has no Handles clause; it shows the
        ' new-model introduction once when the mapper first becomes active.
        AddHandler Me.Activated, AddressOf Me.frmCYTEZA_Activated

    End Sub
    Friend WithEvents tvDataSource As System.Windows.Forms.TreeView
    Friend WithEvents tvMapping As System.Windows.Forms.TreeView
    Friend WithEvents ckInactive As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboFilter As System.Windows.Forms.ComboBox
    Friend WithEvents ckCollapseRollup As System.Windows.Forms.CheckBox
    Friend WithEvents lblMappingSource As System.Windows.Forms.Label
    Friend WithEvents btnSaveMappingFile As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Statusbar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LastTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents lblModel As System.Windows.Forms.Label
    Friend WithEvents lblRollupDef As System.Windows.Forms.Label
    Friend WithEvents lblRollupDefName As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cboSource As System.Windows.Forms.ComboBox
    Friend WithEvents cboRollupDef As System.Windows.Forms.ComboBox
    Friend WithEvents mnuNewModel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblMappingSourceName As System.Windows.Forms.Label
    Friend WithEvents lblRepository As System.Windows.Forms.Label
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpenExistingModelFromCloud As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitForm As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitFormBody As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitModelArea As System.Windows.Forms.SplitContainer
    Friend WithEvents lblDemo As System.Windows.Forms.Label
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents lblCloud As System.Windows.Forms.Label
    Friend WithEvents gbFilters As System.Windows.Forms.GroupBox
    Friend WithEvents lblCategory As System.Windows.Forms.Label
    Friend WithEvents cboSourceFilter As System.Windows.Forms.ComboBox
    Friend WithEvents btnMultiSelect As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents BtnMultiCancel As System.Windows.Forms.Button
    Friend WithEvents ckCollapseSource As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAutoMap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUnmap As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents txtMappingFile As System.Windows.Forms.TextBox
    Friend WithEvents lblSaveMappings As System.Windows.Forms.Label
    Friend WithEvents txtReadModelsFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblReadModels As System.Windows.Forms.Label
    Friend WithEvents btnReadFilesFrom As System.Windows.Forms.Button
End Class
