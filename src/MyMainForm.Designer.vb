Partial Class MyMainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyMainForm))
        Me.myEventLog = New System.Diagnostics.EventLog()
        Me.myToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAdmin = New System.Windows.Forms.ToolStripMenuItem()
        Me.LicensesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IssuePartnerActivationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PartnerOnBoardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateGLTransactionYearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReleaseNotesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsSyncQuickBooksLists = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManageServersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AttachToQBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DetachFromAQBFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MiscCountsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPartner = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActivationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConsultantMaintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManageServersToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManagePartnerScreensToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReviewErrorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateLicenseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoalsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CytezaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManageCytezaSourceToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManageModelDefinitionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewModelFormToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckForUpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewActivationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReleaseNotesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPartnerDemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManageModelreadOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CustomizeElveNixReadOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TeamstersReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TrusteeeReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FinalizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtGuidForCompanyFile = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.MyImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ss = New System.Windows.Forms.StatusStrip()
        Me.statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.IsSampleFile = New System.Windows.Forms.RadioButton()
        Me.IsLogginOn = New System.Windows.Forms.RadioButton()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.picUnmappedStatus = New System.Windows.Forms.PictureBox()
        Me.lblWelcome = New System.Windows.Forms.Label()
        Me.btnOpenCyteza = New System.Windows.Forms.Button()
        Me.cboCompanies = New System.Windows.Forms.ComboBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.myTabs = New System.Windows.Forms.TabControl()
        Me.TabUpdate = New System.Windows.Forms.TabPage()
        Me.lblGLXDSN = New System.Windows.Forms.Label()
        Me.lblNotifications = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblShow = New System.Windows.Forms.Label()
        Me.cboGuidType = New System.Windows.Forms.ComboBox()
        Me.btnDeleteCompany = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lblLicense = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblUnmappedCount = New System.Windows.Forms.Label()
        Me.TabQBdata = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.btnGetQBData = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dgQBdata = New System.Windows.Forms.DataGridView()
        Me.qbdataCompanyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TMONTH = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TYEAR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.transactionsloaded = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CheckSum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabMappingstats = New System.Windows.Forms.TabPage()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dgUnmapped = New System.Windows.Forms.DataGridView()
        Me.companyname = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.modelname = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.modelversion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Unnmapped_active_PL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Unmapped_active_BS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Unmapped_inactive_Accounts = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabLicenses = New System.Windows.Forms.TabPage()
        Me.dgLicenses = New System.Windows.Forms.DataGridView()
        Me.CustomerId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Company = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.QBCompanyName_machinename = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModuleName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ActiveFileGUID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.partnerid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblDevMode = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblTrial = New System.Windows.Forms.Label()
        Me.plTrialMode = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.picTrialPageLogo = New System.Windows.Forms.PictureBox()
        Me.lblTrialStarted = New System.Windows.Forms.Label()
        Me.btnOpenMapperinTrial = New System.Windows.Forms.Button()
        Me.lblTrialMessage = New System.Windows.Forms.Label()
        CType(Me.myEventLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.ss.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picUnmappedStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.myTabs.SuspendLayout()
        Me.TabUpdate.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabQBdata.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgQBdata, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabMappingstats.SuspendLayout()
        CType(Me.dgUnmapped, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabLicenses.SuspendLayout()
        CType(Me.dgLicenses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.plTrialMode.SuspendLayout()
        CType(Me.picTrialPageLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'myEventLog
        '
        Me.myEventLog.Log = "Application"
        Me.myEventLog.Source = "BrameVel"
        Me.myEventLog.SynchronizingObject = Me
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.White
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.FileToolStripMenuItem, Me.mnuAdmin, Me.mnuTools, Me.mnuPartner, Me.HelpToolStripMenuItem, Me.mnuPartnerDemo, Me.TeamstersReportsToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 1, 0, 1)
        Me.MenuStrip1.Size = New System.Drawing.Size(885, 24)
        Me.MenuStrip1.TabIndex = 14
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(12, 22)
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CloseToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 22)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'mnuAdmin
        '
        Me.mnuAdmin.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuAdmin.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LicensesToolStripMenuItem, Me.IssuePartnerActivationsToolStripMenuItem, Me.PartnerOnBoardToolStripMenuItem, Me.UpdateGLTransactionYearToolStripMenuItem, Me.ReleaseNotesToolStripMenuItem1, Me.ToolStripMenuItem3})
        Me.mnuAdmin.Name = "mnuAdmin"
        Me.mnuAdmin.Size = New System.Drawing.Size(58, 22)
        Me.mnuAdmin.Text = "&Admin "
        Me.mnuAdmin.Visible = False
        '
        'LicensesToolStripMenuItem
        '
        Me.LicensesToolStripMenuItem.Name = "LicensesToolStripMenuItem"
        Me.LicensesToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.LicensesToolStripMenuItem.Text = "&Licenses"
        '
        'IssuePartnerActivationsToolStripMenuItem
        '
        Me.IssuePartnerActivationsToolStripMenuItem.Name = "IssuePartnerActivationsToolStripMenuItem"
        Me.IssuePartnerActivationsToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.IssuePartnerActivationsToolStripMenuItem.Text = "&Issue Partner Activations"
        '
        'PartnerOnBoardToolStripMenuItem
        '
        Me.PartnerOnBoardToolStripMenuItem.Name = "PartnerOnBoardToolStripMenuItem"
        Me.PartnerOnBoardToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.PartnerOnBoardToolStripMenuItem.Text = "Add a New Partner"
        '
        'UpdateGLTransactionYearToolStripMenuItem
        '
        Me.UpdateGLTransactionYearToolStripMenuItem.Name = "UpdateGLTransactionYearToolStripMenuItem"
        Me.UpdateGLTransactionYearToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.UpdateGLTransactionYearToolStripMenuItem.Text = "Update GL Transaction Year"
        '
        'ReleaseNotesToolStripMenuItem1
        '
        Me.ReleaseNotesToolStripMenuItem1.Name = "ReleaseNotesToolStripMenuItem1"
        Me.ReleaseNotesToolStripMenuItem1.Size = New System.Drawing.Size(217, 22)
        Me.ReleaseNotesToolStripMenuItem1.Text = "Release Notes"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(217, 22)
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsSyncQuickBooksLists, Me.ManageServersToolStripMenuItem, Me.AttachToQBToolStripMenuItem, Me.DetachFromAQBFileToolStripMenuItem, Me.MiscCountsToolStripMenuItem})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(46, 22)
        Me.mnuTools.Text = "&Tools"
        '
        'mnuToolsSyncQuickBooksLists
        '
        Me.mnuToolsSyncQuickBooksLists.Name = "mnuToolsSyncQuickBooksLists"
        Me.mnuToolsSyncQuickBooksLists.Size = New System.Drawing.Size(211, 22)
        Me.mnuToolsSyncQuickBooksLists.Text = "&Sync QuickBooks Lists"
        '
        'ManageServersToolStripMenuItem
        '
        Me.ManageServersToolStripMenuItem.Name = "ManageServersToolStripMenuItem"
        Me.ManageServersToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.ManageServersToolStripMenuItem.Text = "&Manage Servers"
        Me.ManageServersToolStripMenuItem.Visible = False
        '
        'AttachToQBToolStripMenuItem
        '
        Me.AttachToQBToolStripMenuItem.Name = "AttachToQBToolStripMenuItem"
        Me.AttachToQBToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.AttachToQBToolStripMenuItem.Text = "&Attach to an Open QB File"
        '
        'DetachFromAQBFileToolStripMenuItem
        '
        Me.DetachFromAQBFileToolStripMenuItem.Name = "DetachFromAQBFileToolStripMenuItem"
        Me.DetachFromAQBFileToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.DetachFromAQBFileToolStripMenuItem.Text = "&Detach from a QB File"
        '
        'MiscCountsToolStripMenuItem
        '
        Me.MiscCountsToolStripMenuItem.Name = "MiscCountsToolStripMenuItem"
        Me.MiscCountsToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.MiscCountsToolStripMenuItem.Text = "Misc Counts"
        '
        'mnuPartner
        '
        Me.mnuPartner.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActivationsToolStripMenuItem, Me.ConsultantMaintToolStripMenuItem, Me.ManageServersToolStripMenuItem1, Me.ManagePartnerScreensToolStripMenuItem, Me.ReviewErrorsToolStripMenuItem, Me.UpdateLicenseToolStripMenuItem, Me.GoalsToolStripMenuItem, Me.ToolStripMenuItem2, Me.CytezaToolStripMenuItem})
        Me.mnuPartner.Name = "mnuPartner"
        Me.mnuPartner.Size = New System.Drawing.Size(62, 22)
        Me.mnuPartner.Text = "&Partners"
        Me.mnuPartner.Visible = False
        '
        'ActivationsToolStripMenuItem
        '
        Me.ActivationsToolStripMenuItem.Name = "ActivationsToolStripMenuItem"
        Me.ActivationsToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.ActivationsToolStripMenuItem.Text = "Activations"
        '
        'ConsultantMaintToolStripMenuItem
        '
        Me.ConsultantMaintToolStripMenuItem.Name = "ConsultantMaintToolStripMenuItem"
        Me.ConsultantMaintToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.ConsultantMaintToolStripMenuItem.Text = "Consultant Maint"
        '
        'ManageServersToolStripMenuItem1
        '
        Me.ManageServersToolStripMenuItem1.Name = "ManageServersToolStripMenuItem1"
        Me.ManageServersToolStripMenuItem1.Size = New System.Drawing.Size(229, 22)
        Me.ManageServersToolStripMenuItem1.Text = "Servers"
        '
        'ManagePartnerScreensToolStripMenuItem
        '
        Me.ManagePartnerScreensToolStripMenuItem.Name = "ManagePartnerScreensToolStripMenuItem"
        Me.ManagePartnerScreensToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.ManagePartnerScreensToolStripMenuItem.Text = "Customize ElveNix"
        '
        'ReviewErrorsToolStripMenuItem
        '
        Me.ReviewErrorsToolStripMenuItem.Name = "ReviewErrorsToolStripMenuItem"
        Me.ReviewErrorsToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.ReviewErrorsToolStripMenuItem.Text = "Review Errors"
        '
        'UpdateLicenseToolStripMenuItem
        '
        Me.UpdateLicenseToolStripMenuItem.Name = "UpdateLicenseToolStripMenuItem"
        Me.UpdateLicenseToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.UpdateLicenseToolStripMenuItem.Text = "Update UAT licenses"
        '
        'GoalsToolStripMenuItem
        '
        Me.GoalsToolStripMenuItem.Name = "GoalsToolStripMenuItem"
        Me.GoalsToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.GoalsToolStripMenuItem.Text = "Goals"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(226, 6)
        '
        'CytezaToolStripMenuItem
        '
        Me.CytezaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ManageCytezaSourceToolStripMenuItem1, Me.ManageModelDefinitionToolStripMenuItem, Me.NewModelFormToolStripMenuItem})
        Me.CytezaToolStripMenuItem.Name = "CytezaToolStripMenuItem"
        Me.CytezaToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.CytezaToolStripMenuItem.Text = "Cyteza"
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
        'NewModelFormToolStripMenuItem
        '
        Me.NewModelFormToolStripMenuItem.Name = "NewModelFormToolStripMenuItem"
        Me.NewModelFormToolStripMenuItem.Size = New System.Drawing.Size(209, 22)
        Me.NewModelFormToolStripMenuItem.Text = "New Model Form"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CheckForUpdatesToolStripMenuItem, Me.NewActivationToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.ReleaseNotesToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 22)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'CheckForUpdatesToolStripMenuItem
        '
        Me.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem"
        Me.CheckForUpdatesToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.CheckForUpdatesToolStripMenuItem.Text = "Check For &Updates"
        Me.CheckForUpdatesToolStripMenuItem.Visible = False
        '
        'NewActivationToolStripMenuItem
        '
        Me.NewActivationToolStripMenuItem.Name = "NewActivationToolStripMenuItem"
        Me.NewActivationToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.NewActivationToolStripMenuItem.Text = "&New Activation"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.OptionsToolStripMenuItem.Text = "&Options"
        '
        'ReleaseNotesToolStripMenuItem
        '
        Me.ReleaseNotesToolStripMenuItem.Name = "ReleaseNotesToolStripMenuItem"
        Me.ReleaseNotesToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ReleaseNotesToolStripMenuItem.Text = "Release Notes"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.AboutToolStripMenuItem.Text = "&About"
        '
        'mnuPartnerDemo
        '
        Me.mnuPartnerDemo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ManageModelreadOnlyToolStripMenuItem, Me.CustomizeElveNixReadOnlyToolStripMenuItem})
        Me.mnuPartnerDemo.Name = "mnuPartnerDemo"
        Me.mnuPartnerDemo.Size = New System.Drawing.Size(92, 22)
        Me.mnuPartnerDemo.Text = "Partner Demo"
        Me.mnuPartnerDemo.Visible = False
        '
        'ManageModelreadOnlyToolStripMenuItem
        '
        Me.ManageModelreadOnlyToolStripMenuItem.Name = "ManageModelreadOnlyToolStripMenuItem"
        Me.ManageModelreadOnlyToolStripMenuItem.Size = New System.Drawing.Size(294, 22)
        Me.ManageModelreadOnlyToolStripMenuItem.Text = "Manage Model (read only)"
        '
        'CustomizeElveNixReadOnlyToolStripMenuItem
        '
        Me.CustomizeElveNixReadOnlyToolStripMenuItem.Name = "CustomizeElveNixReadOnlyToolStripMenuItem"
        Me.CustomizeElveNixReadOnlyToolStripMenuItem.Size = New System.Drawing.Size(294, 22)
        Me.CustomizeElveNixReadOnlyToolStripMenuItem.Text = "Customize ElveNix (Read Only)"
        '
        'TeamstersReportsToolStripMenuItem
        '
        Me.TeamstersReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TrusteeeReportToolStripMenuItem})
        Me.TeamstersReportsToolStripMenuItem.Name = "TeamstersReportsToolStripMenuItem"
        Me.TeamstersReportsToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.TeamstersReportsToolStripMenuItem.Text = "Teamsters Reports"
        Me.TeamstersReportsToolStripMenuItem.Visible = False
        '
        'TrusteeeReportToolStripMenuItem
        '
        Me.TrusteeeReportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FinalizeToolStripMenuItem})
        Me.TrusteeeReportToolStripMenuItem.Name = "TrusteeeReportToolStripMenuItem"
        Me.TrusteeeReportToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.TrusteeeReportToolStripMenuItem.Text = "Trusteee Report"
        '
        'FinalizeToolStripMenuItem
        '
        Me.FinalizeToolStripMenuItem.Name = "FinalizeToolStripMenuItem"
        Me.FinalizeToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.FinalizeToolStripMenuItem.Text = "finalize"
        '
        'txtGuidForCompanyFile
        '
        Me.txtGuidForCompanyFile.BackColor = System.Drawing.SystemColors.Control
        Me.txtGuidForCompanyFile.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtGuidForCompanyFile.Enabled = False
        Me.txtGuidForCompanyFile.Location = New System.Drawing.Point(370, 433)
        Me.txtGuidForCompanyFile.Name = "txtGuidForCompanyFile"
        Me.txtGuidForCompanyFile.Size = New System.Drawing.Size(292, 13)
        Me.txtGuidForCompanyFile.TabIndex = 18
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(294, 457)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(73, 13)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "File License #"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label5.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'MyImageList
        '
        Me.MyImageList.ImageStream = CType(resources.GetObject("MyImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.MyImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.MyImageList.Images.SetKeyName(0, "QQube")
        Me.MyImageList.Images.SetKeyName(1, "crystal")
        Me.MyImageList.Images.SetKeyName(2, "QODBC")
        Me.MyImageList.Images.SetKeyName(3, "BIG")
        Me.MyImageList.Images.SetKeyName(4, "FishBowl")
        Me.MyImageList.Images.SetKeyName(5, "CounterPoint")
        Me.MyImageList.Images.SetKeyName(6, "PowerBI")
        Me.MyImageList.Images.SetKeyName(7, "VBO")
        Me.MyImageList.Images.SetKeyName(8, "Locate")
        '
        'ss
        '
        Me.ss.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusbar, Me.LastTime})
        Me.ss.Location = New System.Drawing.Point(0, 479)
        Me.ss.Name = "ss"
        Me.ss.Size = New System.Drawing.Size(885, 22)
        Me.ss.TabIndex = 41
        Me.ss.Text = "StatusStrip1"
        '
        'statusbar
        '
        Me.statusbar.Name = "statusbar"
        Me.statusbar.Size = New System.Drawing.Size(803, 17)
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
        'IsSampleFile
        '
        Me.IsSampleFile.AutoSize = True
        Me.IsSampleFile.Enabled = False
        Me.IsSampleFile.Location = New System.Drawing.Point(297, 150)
        Me.IsSampleFile.Name = "IsSampleFile"
        Me.IsSampleFile.Size = New System.Drawing.Size(130, 17)
        Me.IsSampleFile.TabIndex = 51
        Me.IsSampleFile.TabStop = True
        Me.IsSampleFile.Text = "Sample file connected"
        Me.IsSampleFile.UseVisualStyleBackColor = True
        Me.IsSampleFile.Visible = False
        '
        'IsLogginOn
        '
        Me.IsLogginOn.AutoSize = True
        Me.IsLogginOn.Enabled = False
        Me.IsLogginOn.Location = New System.Drawing.Point(678, -2)
        Me.IsLogginOn.Name = "IsLogginOn"
        Me.IsLogginOn.Size = New System.Drawing.Size(111, 17)
        Me.IsLogginOn.TabIndex = 52
        Me.IsLogginOn.TabStop = True
        Me.IsLogginOn.Text = "Extended Logging"
        Me.IsLogginOn.UseVisualStyleBackColor = True
        Me.IsLogginOn.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(20, 18)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(303, 287)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 68
        Me.PictureBox1.TabStop = False
        '
        'picUnmappedStatus
        '
        Me.picUnmappedStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picUnmappedStatus.Image = CType(resources.GetObject("picUnmappedStatus.Image"), System.Drawing.Image)
        Me.picUnmappedStatus.Location = New System.Drawing.Point(349, 305)
        Me.picUnmappedStatus.Name = "picUnmappedStatus"
        Me.picUnmappedStatus.Size = New System.Drawing.Size(257, 55)
        Me.picUnmappedStatus.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picUnmappedStatus.TabIndex = 95
        Me.picUnmappedStatus.TabStop = False
        '
        'lblWelcome
        '
        Me.lblWelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWelcome.Location = New System.Drawing.Point(345, 30)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(282, 48)
        Me.lblWelcome.TabIndex = 93
        Me.lblWelcome.Text = "Welcome !"
        Me.lblWelcome.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOpenCyteza
        '
        Me.btnOpenCyteza.Location = New System.Drawing.Point(628, 314)
        Me.btnOpenCyteza.Name = "btnOpenCyteza"
        Me.btnOpenCyteza.Size = New System.Drawing.Size(137, 36)
        Me.btnOpenCyteza.TabIndex = 0
        Me.btnOpenCyteza.Text = "Open Mapper"
        Me.btnOpenCyteza.UseVisualStyleBackColor = True
        '
        'cboCompanies
        '
        Me.cboCompanies.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cboCompanies.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboCompanies.FormattingEnabled = True
        Me.cboCompanies.Location = New System.Drawing.Point(11, 44)
        Me.cboCompanies.Name = "cboCompanies"
        Me.cboCompanies.Size = New System.Drawing.Size(257, 21)
        Me.cboCompanies.Sorted = True
        Me.cboCompanies.TabIndex = 0
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(286, 15)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(141, 53)
        Me.btnUpdate.TabIndex = 1
        Me.btnUpdate.Text = "Update Accounting Information"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(31, 325)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 109
        Me.Label2.Text = "Partner cloud name"
        '
        'myTabs
        '
        Me.myTabs.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.myTabs.Controls.Add(Me.TabUpdate)
        Me.myTabs.Controls.Add(Me.TabQBdata)
        Me.myTabs.Controls.Add(Me.tabMappingstats)
        Me.myTabs.Controls.Add(Me.TabLicenses)
        Me.myTabs.Location = New System.Drawing.Point(12, 44)
        Me.myTabs.Name = "myTabs"
        Me.myTabs.SelectedIndex = 0
        Me.myTabs.Size = New System.Drawing.Size(800, 405)
        Me.myTabs.TabIndex = 112
        '
        'TabUpdate
        '
        Me.TabUpdate.Controls.Add(Me.lblGLXDSN)
        Me.TabUpdate.Controls.Add(Me.lblNotifications)
        Me.TabUpdate.Controls.Add(Me.GroupBox1)
        Me.TabUpdate.Controls.Add(Me.lblUnmappedCount)
        Me.TabUpdate.Controls.Add(Me.PictureBox1)
        Me.TabUpdate.Controls.Add(Me.IsLogginOn)
        Me.TabUpdate.Controls.Add(Me.btnOpenCyteza)
        Me.TabUpdate.Controls.Add(Me.Label2)
        Me.TabUpdate.Controls.Add(Me.lblWelcome)
        Me.TabUpdate.Controls.Add(Me.picUnmappedStatus)
        Me.TabUpdate.Location = New System.Drawing.Point(4, 22)
        Me.TabUpdate.Name = "TabUpdate"
        Me.TabUpdate.Padding = New System.Windows.Forms.Padding(3)
        Me.TabUpdate.Size = New System.Drawing.Size(792, 379)
        Me.TabUpdate.TabIndex = 0
        Me.TabUpdate.Text = "Update information"
        Me.TabUpdate.UseVisualStyleBackColor = True
        '
        'lblGLXDSN
        '
        Me.lblGLXDSN.AutoSize = True
        Me.lblGLXDSN.Location = New System.Drawing.Point(31, 347)
        Me.lblGLXDSN.Name = "lblGLXDSN"
        Me.lblGLXDSN.Size = New System.Drawing.Size(39, 13)
        Me.lblGLXDSN.TabIndex = 117
        Me.lblGLXDSN.Text = "Label8"
        '
        'lblNotifications
        '
        Me.lblNotifications.AutoSize = True
        Me.lblNotifications.BackColor = System.Drawing.SystemColors.Highlight
        Me.lblNotifications.ForeColor = System.Drawing.Color.White
        Me.lblNotifications.Location = New System.Drawing.Point(765, 18)
        Me.lblNotifications.Name = "lblNotifications"
        Me.lblNotifications.Size = New System.Drawing.Size(13, 13)
        Me.lblNotifications.TabIndex = 116
        Me.lblNotifications.Text = "0"
        Me.lblNotifications.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblShow)
        Me.GroupBox1.Controls.Add(Me.cboGuidType)
        Me.GroupBox1.Controls.Add(Me.btnDeleteCompany)
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.lblLicense)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.cboCompanies)
        Me.GroupBox1.Controls.Add(Me.btnUpdate)
        Me.GroupBox1.Controls.Add(Me.IsSampleFile)
        Me.GroupBox1.Location = New System.Drawing.Point(338, 84)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 186)
        Me.GroupBox1.TabIndex = 114
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Update Financial Data"
        '
        'lblShow
        '
        Me.lblShow.AutoSize = True
        Me.lblShow.Location = New System.Drawing.Point(265, 126)
        Me.lblShow.Name = "lblShow"
        Me.lblShow.Size = New System.Drawing.Size(58, 13)
        Me.lblShow.TabIndex = 122
        Me.lblShow.Text = "Show Only"
        '
        'cboGuidType
        '
        Me.cboGuidType.FormattingEnabled = True
        Me.cboGuidType.Location = New System.Drawing.Point(339, 123)
        Me.cboGuidType.Name = "cboGuidType"
        Me.cboGuidType.Size = New System.Drawing.Size(88, 21)
        Me.cboGuidType.TabIndex = 121
        '
        'btnDeleteCompany
        '
        Me.btnDeleteCompany.Enabled = False
        Me.btnDeleteCompany.Location = New System.Drawing.Point(11, 126)
        Me.btnDeleteCompany.Name = "btnDeleteCompany"
        Me.btnDeleteCompany.Size = New System.Drawing.Size(149, 23)
        Me.btnDeleteCompany.TabIndex = 120
        Me.btnDeleteCompany.Text = "Delete Selected Company"
        Me.btnDeleteCompany.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(397, 81)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(32, 23)
        Me.PictureBox2.TabIndex = 119
        Me.PictureBox2.TabStop = False
        '
        'lblLicense
        '
        Me.lblLicense.AutoSize = True
        Me.lblLicense.Location = New System.Drawing.Point(175, 86)
        Me.lblLicense.Name = "lblLicense"
        Me.lblLicense.Size = New System.Drawing.Size(217, 13)
        Me.lblLicense.TabIndex = 118
        Me.lblLicense.Text = "XXXXXXXXXXXXXXXXXXXXXXXXXXXXXX"
        Me.lblLicense.UseMnemonic = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(13, 86)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(101, 13)
        Me.Label10.TabIndex = 117
        Me.Label10.Text = "Company License #"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 26)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(193, 13)
        Me.Label6.TabIndex = 108
        Me.Label6.Text = "Select a registered  Company to update"
        '
        'lblUnmappedCount
        '
        Me.lblUnmappedCount.AutoSize = True
        Me.lblUnmappedCount.BackColor = System.Drawing.Color.Red
        Me.lblUnmappedCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnmappedCount.ForeColor = System.Drawing.Color.White
        Me.lblUnmappedCount.Location = New System.Drawing.Point(590, 287)
        Me.lblUnmappedCount.Name = "lblUnmappedCount"
        Me.lblUnmappedCount.Size = New System.Drawing.Size(16, 18)
        Me.lblUnmappedCount.TabIndex = 113
        Me.lblUnmappedCount.Text = "0"
        '
        'TabQBdata
        '
        Me.TabQBdata.Controls.Add(Me.SplitContainer1)
        Me.TabQBdata.Location = New System.Drawing.Point(4, 22)
        Me.TabQBdata.Name = "TabQBdata"
        Me.TabQBdata.Padding = New System.Windows.Forms.Padding(3)
        Me.TabQBdata.Size = New System.Drawing.Size(792, 379)
        Me.TabQBdata.TabIndex = 1
        Me.TabQBdata.Text = "Data Uploaded"
        Me.TabQBdata.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnGetQBData)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label3)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgQBdata)
        Me.SplitContainer1.Size = New System.Drawing.Size(786, 373)
        Me.SplitContainer1.SplitterDistance = 42
        Me.SplitContainer1.TabIndex = 2
        '
        'btnGetQBData
        '
        Me.btnGetQBData.Location = New System.Drawing.Point(653, 16)
        Me.btnGetQBData.Name = "btnGetQBData"
        Me.btnGetQBData.Size = New System.Drawing.Size(75, 23)
        Me.btnGetQBData.TabIndex = 1
        Me.btnGetQBData.Text = "Get Latest status"
        Me.btnGetQBData.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(233, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(240, 25)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Status of Data loaded"
        '
        'dgQBdata
        '
        Me.dgQBdata.AllowUserToAddRows = False
        Me.dgQBdata.AllowUserToDeleteRows = False
        Me.dgQBdata.AllowUserToOrderColumns = True
        Me.dgQBdata.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgQBdata.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.qbdataCompanyName, Me.TMONTH, Me.TYEAR, Me.transactionsloaded, Me.CheckSum, Me.NI})
        Me.dgQBdata.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgQBdata.Location = New System.Drawing.Point(0, 0)
        Me.dgQBdata.Name = "dgQBdata"
        Me.dgQBdata.ReadOnly = True
        Me.dgQBdata.RowHeadersWidth = 51
        Me.dgQBdata.Size = New System.Drawing.Size(786, 327)
        Me.dgQBdata.TabIndex = 1
        '
        'qbdataCompanyName
        '
        Me.qbdataCompanyName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.qbdataCompanyName.HeaderText = "Company Name"
        Me.qbdataCompanyName.MinimumWidth = 6
        Me.qbdataCompanyName.Name = "qbdataCompanyName"
        Me.qbdataCompanyName.ReadOnly = True
        '
        'TMONTH
        '
        Me.TMONTH.HeaderText = "Month Loaded"
        Me.TMONTH.MinimumWidth = 6
        Me.TMONTH.Name = "TMONTH"
        Me.TMONTH.ReadOnly = True
        Me.TMONTH.Width = 90
        '
        'TYEAR
        '
        Me.TYEAR.HeaderText = "Year Loaded"
        Me.TYEAR.MinimumWidth = 6
        Me.TYEAR.Name = "TYEAR"
        Me.TYEAR.ReadOnly = True
        Me.TYEAR.Width = 90
        '
        'transactionsloaded
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.transactionsloaded.DefaultCellStyle = DataGridViewCellStyle1
        Me.transactionsloaded.HeaderText = "# of Transactions Loaded"
        Me.transactionsloaded.MinimumWidth = 6
        Me.transactionsloaded.Name = "transactionsloaded"
        Me.transactionsloaded.ReadOnly = True
        Me.transactionsloaded.Width = 125
        '
        'CheckSum
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "C2"
        DataGridViewCellStyle2.NullValue = "0"
        Me.CheckSum.DefaultCellStyle = DataGridViewCellStyle2
        Me.CheckSum.HeaderText = "CheckSum"
        Me.CheckSum.MinimumWidth = 6
        Me.CheckSum.Name = "CheckSum"
        Me.CheckSum.ReadOnly = True
        Me.CheckSum.Width = 75
        '
        'NI
        '
        Me.NI.HeaderText = "Net Income"
        Me.NI.Name = "NI"
        Me.NI.ReadOnly = True
        '
        'tabMappingstats
        '
        Me.tabMappingstats.Controls.Add(Me.Label7)
        Me.tabMappingstats.Controls.Add(Me.dgUnmapped)
        Me.tabMappingstats.Location = New System.Drawing.Point(4, 22)
        Me.tabMappingstats.Name = "tabMappingstats"
        Me.tabMappingstats.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMappingstats.Size = New System.Drawing.Size(792, 379)
        Me.tabMappingstats.TabIndex = 2
        Me.tabMappingstats.Text = "Mapping Counts"
        Me.tabMappingstats.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(140, 19)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(320, 20)
        Me.Label7.TabIndex = 94
        Me.Label7.Text = "Current Status of Unmapped Accounts"
        '
        'dgUnmapped
        '
        Me.dgUnmapped.AllowUserToAddRows = False
        Me.dgUnmapped.AllowUserToDeleteRows = False
        Me.dgUnmapped.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgUnmapped.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.companyname, Me.modelname, Me.modelversion, Me.Unnmapped_active_PL, Me.Unmapped_active_BS, Me.Unmapped_inactive_Accounts})
        Me.dgUnmapped.Location = New System.Drawing.Point(8, 42)
        Me.dgUnmapped.Name = "dgUnmapped"
        Me.dgUnmapped.ReadOnly = True
        Me.dgUnmapped.RowHeadersWidth = 51
        Me.dgUnmapped.Size = New System.Drawing.Size(776, 334)
        Me.dgUnmapped.TabIndex = 93
        '
        'companyname
        '
        Me.companyname.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.companyname.HeaderText = "Company"
        Me.companyname.MinimumWidth = 6
        Me.companyname.Name = "companyname"
        Me.companyname.ReadOnly = True
        '
        'modelname
        '
        Me.modelname.HeaderText = "Model"
        Me.modelname.MinimumWidth = 6
        Me.modelname.Name = "modelname"
        Me.modelname.ReadOnly = True
        Me.modelname.Width = 125
        '
        'modelversion
        '
        Me.modelversion.HeaderText = "Version"
        Me.modelversion.MinimumWidth = 6
        Me.modelversion.Name = "modelversion"
        Me.modelversion.ReadOnly = True
        Me.modelversion.Visible = False
        Me.modelversion.Width = 50
        '
        'Unnmapped_active_PL
        '
        Me.Unnmapped_active_PL.HeaderText = "PL"
        Me.Unnmapped_active_PL.MinimumWidth = 6
        Me.Unnmapped_active_PL.Name = "Unnmapped_active_PL"
        Me.Unnmapped_active_PL.ReadOnly = True
        Me.Unnmapped_active_PL.Width = 50
        '
        'Unmapped_active_BS
        '
        Me.Unmapped_active_BS.HeaderText = "BS"
        Me.Unmapped_active_BS.MinimumWidth = 6
        Me.Unmapped_active_BS.Name = "Unmapped_active_BS"
        Me.Unmapped_active_BS.ReadOnly = True
        Me.Unmapped_active_BS.Width = 50
        '
        'Unmapped_inactive_Accounts
        '
        Me.Unmapped_inactive_Accounts.HeaderText = "Inactives"
        Me.Unmapped_inactive_Accounts.MinimumWidth = 6
        Me.Unmapped_inactive_Accounts.Name = "Unmapped_inactive_Accounts"
        Me.Unmapped_inactive_Accounts.ReadOnly = True
        Me.Unmapped_inactive_Accounts.Width = 55
        '
        'TabLicenses
        '
        Me.TabLicenses.Controls.Add(Me.dgLicenses)
        Me.TabLicenses.Location = New System.Drawing.Point(4, 22)
        Me.TabLicenses.Name = "TabLicenses"
        Me.TabLicenses.Padding = New System.Windows.Forms.Padding(3)
        Me.TabLicenses.Size = New System.Drawing.Size(792, 379)
        Me.TabLicenses.TabIndex = 3
        Me.TabLicenses.Text = "Licenses"
        Me.TabLicenses.UseVisualStyleBackColor = True
        '
        'dgLicenses
        '
        Me.dgLicenses.AllowUserToAddRows = False
        Me.dgLicenses.AllowUserToDeleteRows = False
        Me.dgLicenses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgLicenses.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CustomerId, Me.Company, Me.QBCompanyName_machinename, Me.ModuleName, Me.ActiveFileGUID, Me.partnerid})
        Me.dgLicenses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgLicenses.Location = New System.Drawing.Point(3, 3)
        Me.dgLicenses.Name = "dgLicenses"
        Me.dgLicenses.ReadOnly = True
        Me.dgLicenses.RowHeadersWidth = 51
        Me.dgLicenses.Size = New System.Drawing.Size(786, 373)
        Me.dgLicenses.TabIndex = 94
        '
        'CustomerId
        '
        Me.CustomerId.HeaderText = "Customer#"
        Me.CustomerId.MinimumWidth = 6
        Me.CustomerId.Name = "CustomerId"
        Me.CustomerId.ReadOnly = True
        Me.CustomerId.Width = 75
        '
        'Company
        '
        Me.Company.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Company.HeaderText = "Company"
        Me.Company.MinimumWidth = 6
        Me.Company.Name = "Company"
        Me.Company.ReadOnly = True
        '
        'QBCompanyName_machinename
        '
        Me.QBCompanyName_machinename.HeaderText = "QB Company Name"
        Me.QBCompanyName_machinename.Name = "QBCompanyName_machinename"
        Me.QBCompanyName_machinename.ReadOnly = True
        Me.QBCompanyName_machinename.Width = 200
        '
        'ModuleName
        '
        Me.ModuleName.HeaderText = "ModuleName"
        Me.ModuleName.MinimumWidth = 6
        Me.ModuleName.Name = "ModuleName"
        Me.ModuleName.ReadOnly = True
        Me.ModuleName.Width = 175
        '
        'ActiveFileGUID
        '
        Me.ActiveFileGUID.HeaderText = "LicenseID"
        Me.ActiveFileGUID.MinimumWidth = 6
        Me.ActiveFileGUID.Name = "ActiveFileGUID"
        Me.ActiveFileGUID.ReadOnly = True
        Me.ActiveFileGUID.Width = 200
        '
        'partnerid
        '
        Me.partnerid.HeaderText = "Partner #"
        Me.partnerid.MinimumWidth = 6
        Me.partnerid.Name = "partnerid"
        Me.partnerid.ReadOnly = True
        Me.partnerid.Width = 50
        '
        'lblDevMode
        '
        Me.lblDevMode.AutoSize = True
        Me.lblDevMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDevMode.ForeColor = System.Drawing.Color.OrangeRed
        Me.lblDevMode.Location = New System.Drawing.Point(517, 24)
        Me.lblDevMode.Name = "lblDevMode"
        Me.lblDevMode.Size = New System.Drawing.Size(103, 20)
        Me.lblDevMode.TabIndex = 115
        Me.lblDevMode.Text = "DEV MODE"
        '
        'lblTrial
        '
        Me.lblTrial.AutoSize = True
        Me.lblTrial.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrial.ForeColor = System.Drawing.Color.OrangeRed
        Me.lblTrial.Location = New System.Drawing.Point(655, 24)
        Me.lblTrial.Name = "lblTrial"
        Me.lblTrial.Size = New System.Drawing.Size(145, 20)
        Me.lblTrial.TabIndex = 113
        Me.lblTrial.Text = "TRIAL VERSION"
        Me.lblTrial.Visible = False
        '
        'plTrialMode
        '
        Me.plTrialMode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.plTrialMode.Controls.Add(Me.Label4)
        Me.plTrialMode.Controls.Add(Me.picTrialPageLogo)
        Me.plTrialMode.Controls.Add(Me.lblTrialStarted)
        Me.plTrialMode.Controls.Add(Me.btnOpenMapperinTrial)
        Me.plTrialMode.Controls.Add(Me.lblTrialMessage)
        Me.plTrialMode.Location = New System.Drawing.Point(16, 523)
        Me.plTrialMode.Name = "plTrialMode"
        Me.plTrialMode.Size = New System.Drawing.Size(789, 312)
        Me.plTrialMode.TabIndex = 114
        Me.plTrialMode.Visible = False
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(326, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(438, 81)
        Me.Label4.TabIndex = 120
        Me.Label4.Text = "The CYTEZA Mapper allows you to create and manage alternate hierarchies using source" &
    " data from any ODBC datasource"
        '
        'picTrialPageLogo
        '
        Me.picTrialPageLogo.Dock = System.Windows.Forms.DockStyle.Left
        Me.picTrialPageLogo.Image = CType(resources.GetObject("picTrialPageLogo.Image"), System.Drawing.Image)
        Me.picTrialPageLogo.Location = New System.Drawing.Point(0, 0)
        Me.picTrialPageLogo.Name = "picTrialPageLogo"
        Me.picTrialPageLogo.Size = New System.Drawing.Size(310, 310)
        Me.picTrialPageLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picTrialPageLogo.TabIndex = 119
        Me.picTrialPageLogo.TabStop = False
        '
        'lblTrialStarted
        '
        Me.lblTrialStarted.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTrialStarted.AutoSize = True
        Me.lblTrialStarted.Location = New System.Drawing.Point(367, 247)
        Me.lblTrialStarted.Name = "lblTrialStarted"
        Me.lblTrialStarted.Size = New System.Drawing.Size(86, 13)
        Me.lblTrialStarted.TabIndex = 118
        Me.lblTrialStarted.Text = "Trial started on..."
        '
        'btnOpenMapperinTrial
        '
        Me.btnOpenMapperinTrial.Location = New System.Drawing.Point(453, 145)
        Me.btnOpenMapperinTrial.Name = "btnOpenMapperinTrial"
        Me.btnOpenMapperinTrial.Size = New System.Drawing.Size(137, 36)
        Me.btnOpenMapperinTrial.TabIndex = 117
        Me.btnOpenMapperinTrial.Text = "Open Mapper"
        Me.btnOpenMapperinTrial.UseVisualStyleBackColor = True
        '
        'lblTrialMessage
        '
        Me.lblTrialMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrialMessage.Location = New System.Drawing.Point(334, 218)
        Me.lblTrialMessage.Name = "lblTrialMessage"
        Me.lblTrialMessage.Size = New System.Drawing.Size(353, 29)
        Me.lblTrialMessage.TabIndex = 2
        Me.lblTrialMessage.Text = "Thanks for taking the time to do a trial of our CYTEZA tool  !" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'MyMainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(885, 501)
        Me.Controls.Add(Me.plTrialMode)
        Me.Controls.Add(Me.lblTrial)
        Me.Controls.Add(Me.lblDevMode)
        Me.Controls.Add(Me.myTabs)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me.txtGuidForCompanyFile)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.MenuStrip1)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "MyMainForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ElveNix"
        CType(Me.myEventLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picUnmappedStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.myTabs.ResumeLayout(False)
        Me.TabUpdate.ResumeLayout(False)
        Me.TabUpdate.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabQBdata.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgQBdata, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabMappingstats.ResumeLayout(False)
        Me.tabMappingstats.PerformLayout()
        CType(Me.dgUnmapped, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabLicenses.ResumeLayout(False)
        CType(Me.dgLicenses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.plTrialMode.ResumeLayout(False)
        Me.plTrialMode.PerformLayout()
        CType(Me.picTrialPageLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
