<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCYTEZAModel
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
        Dim Node1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("99- mapped item")
        Dim Node2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("88 - mapped item")
        Dim Node3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("1 - Standard pk ", New System.Windows.Forms.TreeNode() {Node1, Node2})
        Dim Node4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("77 - Mapped item")
        Dim Node5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("2- Standard pk 2", New System.Windows.Forms.TreeNode() {Node4})
        Dim Node6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Standard Rollup 3", New System.Windows.Forms.TreeNode() {Node3, Node5})
        Dim Node7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Standard Rollup 2", New System.Windows.Forms.TreeNode() {Node6})
        Dim Node8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Standard Rollup 1", New System.Windows.Forms.TreeNode() {Node7})
        Dim Node9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("3 - Standard pk")
        Dim Node10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Standard Rollup 3", New System.Windows.Forms.TreeNode() {Node9})
        Dim Node11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Standard Rollup 2", New System.Windows.Forms.TreeNode() {Node10})
        Dim Node12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Standard Rollup 1", New System.Windows.Forms.TreeNode() {Node11})
        Dim Node13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Model Name", New System.Windows.Forms.TreeNode() {Node8, Node12})
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCYTEZAModel))
        Me.tvMapping = New System.Windows.Forms.TreeView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtModelName = New System.Windows.Forms.TextBox()
        Me.btnSaveNode = New System.Windows.Forms.Button()
        Me.btnClearDetails = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.gbDetails = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cboAlternateMapping = New System.Windows.Forms.ComboBox()
        Me.cboModelFilter = New System.Windows.Forms.ComboBox()
        Me.btnClone = New System.Windows.Forms.Button()
        Me.cboRollup3 = New System.Windows.Forms.ComboBox()
        Me.cboRollup2 = New System.Windows.Forms.ComboBox()
        Me.cboRollup1 = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.txtRowPk = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.gbRollup = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtModelFilter = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtAlternateMapping = New System.Windows.Forms.TextBox()
        Me.txtStandardRollup3 = New System.Windows.Forms.TextBox()
        Me.txtStandardRollup2 = New System.Windows.Forms.TextBox()
        Me.txtStandardRollup1 = New System.Windows.Forms.TextBox()
        Me.btnClearRollup = New System.Windows.Forms.Button()
        Me.btnAddRollups = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadFileFromDiscToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FromRdefFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FromCSVFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteModelRdefsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.lblModelname = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblModelType = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.lblModelVersion = New System.Windows.Forms.Label()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnExpDir = New System.Windows.Forms.Button()
        Me.lblExportDir = New System.Windows.Forms.Label()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.gbExport = New System.Windows.Forms.GroupBox()
        Me.chkVersion = New System.Windows.Forms.CheckBox()
        Me.gbDetails.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.gbRollup.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.gbExport.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvMapping
        '
        Me.tvMapping.AllowDrop = True
        Me.tvMapping.Location = New System.Drawing.Point(30, 57)
        Me.tvMapping.Name = "tvMapping"
        Node1.Name = "Node1"
        Node1.Text = "99- mapped item"
        Node2.Name = "Node0"
        Node2.Text = "88 - mapped item"
        Node3.Name = "Node2"
        Node3.Text = "1 - Standard pk "
        Node4.Name = "Node0"
        Node4.Text = "77 - Mapped item"
        Node5.Name = "Node1"
        Node5.Text = "2- Standard pk 2"
        Node6.Name = "Node3"
        Node6.Text = "Standard Rollup 3"
        Node7.Name = "Node2"
        Node7.Text = "Standard Rollup 2"
        Node8.Name = "Node1"
        Node8.Text = "Standard Rollup 1"
        Node9.Name = "Node7"
        Node9.Text = "3 - Standard pk"
        Node10.Name = "Node6"
        Node10.Text = "Standard Rollup 3"
        Node11.Name = "Node5"
        Node11.Text = "Standard Rollup 2"
        Node12.Name = "Node4"
        Node12.Text = "Standard Rollup 1"
        Node13.Name = "Node0"
        Node13.Text = "Model Name"
        Me.tvMapping.Nodes.AddRange(New System.Windows.Forms.TreeNode() {Node13})
        Me.tvMapping.Size = New System.Drawing.Size(312, 573)
        Me.tvMapping.TabIndex = 30
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 41
        Me.Label1.Text = "Model name"
        '
        'txtModelName
        '
        Me.txtModelName.Location = New System.Drawing.Point(100, 31)
        Me.txtModelName.Name = "txtModelName"
        Me.txtModelName.Size = New System.Drawing.Size(242, 20)
        Me.txtModelName.TabIndex = 42
        '
        'btnSaveNode
        '
        Me.btnSaveNode.Location = New System.Drawing.Point(237, 217)
        Me.btnSaveNode.Name = "btnSaveNode"
        Me.btnSaveNode.Size = New System.Drawing.Size(97, 23)
        Me.btnSaveNode.TabIndex = 44
        Me.btnSaveNode.Text = "Save node"
        Me.btnSaveNode.UseVisualStyleBackColor = True
        '
        'btnClearDetails
        '
        Me.btnClearDetails.Location = New System.Drawing.Point(6, 217)
        Me.btnClearDetails.Name = "btnClearDetails"
        Me.btnClearDetails.Size = New System.Drawing.Size(111, 23)
        Me.btnClearDetails.TabIndex = 46
        Me.btnClearDetails.Text = "Clear Node details"
        Me.btnClearDetails.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(368, 607)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(340, 23)
        Me.btnSave.TabIndex = 53
        Me.btnSave.Text = "Save RDef File"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'gbDetails
        '
        Me.gbDetails.Controls.Add(Me.Label8)
        Me.gbDetails.Controls.Add(Me.cboAlternateMapping)
        Me.gbDetails.Controls.Add(Me.cboModelFilter)
        Me.gbDetails.Controls.Add(Me.btnClone)
        Me.gbDetails.Controls.Add(Me.cboRollup3)
        Me.gbDetails.Controls.Add(Me.cboRollup2)
        Me.gbDetails.Controls.Add(Me.cboRollup1)
        Me.gbDetails.Controls.Add(Me.Label11)
        Me.gbDetails.Controls.Add(Me.Label7)
        Me.gbDetails.Controls.Add(Me.Label4)
        Me.gbDetails.Controls.Add(Me.txtDescription)
        Me.gbDetails.Controls.Add(Me.txtRowPk)
        Me.gbDetails.Controls.Add(Me.btnSaveNode)
        Me.gbDetails.Controls.Add(Me.btnClearDetails)
        Me.gbDetails.Controls.Add(Me.Label6)
        Me.gbDetails.Controls.Add(Me.Label10)
        Me.gbDetails.Controls.Add(Me.Label5)
        Me.gbDetails.Location = New System.Drawing.Point(368, 84)
        Me.gbDetails.Name = "gbDetails"
        Me.gbDetails.Size = New System.Drawing.Size(340, 253)
        Me.gbDetails.TabIndex = 54
        Me.gbDetails.TabStop = False
        Me.gbDetails.Text = "Node details"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(26, 183)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(93, 13)
        Me.Label8.TabIndex = 72
        Me.Label8.Text = "Alternate Mapping"
        '
        'cboAlternateMapping
        '
        Me.cboAlternateMapping.FormattingEnabled = True
        Me.cboAlternateMapping.Location = New System.Drawing.Point(125, 180)
        Me.cboAlternateMapping.Name = "cboAlternateMapping"
        Me.cboAlternateMapping.Size = New System.Drawing.Size(190, 21)
        Me.cboAlternateMapping.TabIndex = 71
        '
        'cboModelFilter
        '
        Me.cboModelFilter.FormattingEnabled = True
        Me.cboModelFilter.Items.AddRange(New Object() {"Income Statement", "Balance Sheet"})
        Me.cboModelFilter.Location = New System.Drawing.Point(125, 71)
        Me.cboModelFilter.Name = "cboModelFilter"
        Me.cboModelFilter.Size = New System.Drawing.Size(190, 21)
        Me.cboModelFilter.TabIndex = 70
        '
        'btnClone
        '
        Me.btnClone.Location = New System.Drawing.Point(132, 217)
        Me.btnClone.Name = "btnClone"
        Me.btnClone.Size = New System.Drawing.Size(89, 23)
        Me.btnClone.TabIndex = 85
        Me.btnClone.Text = "Clone Node"
        Me.btnClone.UseVisualStyleBackColor = True
        '
        'cboRollup3
        '
        Me.cboRollup3.FormattingEnabled = True
        Me.cboRollup3.Location = New System.Drawing.Point(125, 153)
        Me.cboRollup3.Name = "cboRollup3"
        Me.cboRollup3.Size = New System.Drawing.Size(190, 21)
        Me.cboRollup3.TabIndex = 69
        '
        'cboRollup2
        '
        Me.cboRollup2.FormattingEnabled = True
        Me.cboRollup2.Location = New System.Drawing.Point(125, 126)
        Me.cboRollup2.Name = "cboRollup2"
        Me.cboRollup2.Size = New System.Drawing.Size(190, 21)
        Me.cboRollup2.TabIndex = 68
        '
        'cboRollup1
        '
        Me.cboRollup1.FormattingEnabled = True
        Me.cboRollup1.Location = New System.Drawing.Point(125, 99)
        Me.cboRollup1.Name = "cboRollup1"
        Me.cboRollup1.Size = New System.Drawing.Size(190, 21)
        Me.cboRollup1.TabIndex = 67
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(27, 155)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(92, 13)
        Me.Label11.TabIndex = 66
        Me.Label11.Text = "Standard-Rollup-3"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(27, 126)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(92, 13)
        Me.Label7.TabIndex = 65
        Me.Label7.Text = "Standard-Rollup-2"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(27, 97)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(92, 13)
        Me.Label4.TabIndex = 61
        Me.Label4.Text = "Standard-Rollup-1"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(125, 45)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(190, 20)
        Me.txtDescription.TabIndex = 58
        '
        'txtRowPk
        '
        Me.txtRowPk.Location = New System.Drawing.Point(125, 19)
        Me.txtRowPk.Name = "txtRowPk"
        Me.txtRowPk.Size = New System.Drawing.Size(190, 20)
        Me.txtRowPk.TabIndex = 57
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(27, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 13)
        Me.Label6.TabIndex = 53
        Me.Label6.Text = "Row primary key "
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(27, 71)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(61, 13)
        Me.Label10.TabIndex = 54
        Me.Label10.Text = "Model Filter"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(27, 45)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 13)
        Me.Label5.TabIndex = 52
        Me.Label5.Text = "Description "
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 649)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(731, 22)
        Me.StatusStrip1.TabIndex = 55
        Me.StatusStrip1.Text = "ss.Statusbar"
        '
        'Statusbar
        '
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(649, 17)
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
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 72
        Me.Label2.Text = "Standard-Rollup-3"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 86)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 71
        Me.Label3.Text = "Standard-Rollup-2"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(22, 60)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(92, 13)
        Me.Label12.TabIndex = 68
        Me.Label12.Text = "Standard-Rollup-1"
        '
        'gbRollup
        '
        Me.gbRollup.Controls.Add(Me.Label13)
        Me.gbRollup.Controls.Add(Me.txtModelFilter)
        Me.gbRollup.Controls.Add(Me.Label9)
        Me.gbRollup.Controls.Add(Me.txtAlternateMapping)
        Me.gbRollup.Controls.Add(Me.txtStandardRollup3)
        Me.gbRollup.Controls.Add(Me.txtStandardRollup2)
        Me.gbRollup.Controls.Add(Me.txtStandardRollup1)
        Me.gbRollup.Controls.Add(Me.Label12)
        Me.gbRollup.Controls.Add(Me.btnClearRollup)
        Me.gbRollup.Controls.Add(Me.Label2)
        Me.gbRollup.Controls.Add(Me.btnAddRollups)
        Me.gbRollup.Controls.Add(Me.Label3)
        Me.gbRollup.Location = New System.Drawing.Point(368, 343)
        Me.gbRollup.Name = "gbRollup"
        Me.gbRollup.Size = New System.Drawing.Size(340, 193)
        Me.gbRollup.TabIndex = 74
        Me.gbRollup.TabStop = False
        Me.gbRollup.Text = "Add a Rollup"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(22, 38)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(61, 13)
        Me.Label13.TabIndex = 79
        Me.Label13.Text = "Model Filter"
        '
        'txtModelFilter
        '
        Me.txtModelFilter.Location = New System.Drawing.Point(125, 31)
        Me.txtModelFilter.Name = "txtModelFilter"
        Me.txtModelFilter.Size = New System.Drawing.Size(190, 20)
        Me.txtModelFilter.TabIndex = 78
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(22, 138)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(93, 13)
        Me.Label9.TabIndex = 77
        Me.Label9.Text = "Alternate Mapping"
        '
        'txtAlternateMapping
        '
        Me.txtAlternateMapping.Location = New System.Drawing.Point(125, 135)
        Me.txtAlternateMapping.Name = "txtAlternateMapping"
        Me.txtAlternateMapping.Size = New System.Drawing.Size(190, 20)
        Me.txtAlternateMapping.TabIndex = 76
        '
        'txtStandardRollup3
        '
        Me.txtStandardRollup3.Location = New System.Drawing.Point(125, 109)
        Me.txtStandardRollup3.Name = "txtStandardRollup3"
        Me.txtStandardRollup3.Size = New System.Drawing.Size(190, 20)
        Me.txtStandardRollup3.TabIndex = 75
        '
        'txtStandardRollup2
        '
        Me.txtStandardRollup2.Location = New System.Drawing.Point(125, 83)
        Me.txtStandardRollup2.Name = "txtStandardRollup2"
        Me.txtStandardRollup2.Size = New System.Drawing.Size(190, 20)
        Me.txtStandardRollup2.TabIndex = 74
        '
        'txtStandardRollup1
        '
        Me.txtStandardRollup1.Location = New System.Drawing.Point(125, 57)
        Me.txtStandardRollup1.Name = "txtStandardRollup1"
        Me.txtStandardRollup1.Size = New System.Drawing.Size(190, 20)
        Me.txtStandardRollup1.TabIndex = 73
        '
        'btnClearRollup
        '
        Me.btnClearRollup.Location = New System.Drawing.Point(6, 161)
        Me.btnClearRollup.Name = "btnClearRollup"
        Me.btnClearRollup.Size = New System.Drawing.Size(105, 23)
        Me.btnClearRollup.TabIndex = 76
        Me.btnClearRollup.Text = "Clear Rollups"
        Me.btnClearRollup.UseVisualStyleBackColor = True
        '
        'btnAddRollups
        '
        Me.btnAddRollups.Location = New System.Drawing.Point(229, 161)
        Me.btnAddRollups.Name = "btnAddRollups"
        Me.btnAddRollups.Size = New System.Drawing.Size(105, 23)
        Me.btnAddRollups.TabIndex = 75
        Me.btnAddRollups.Text = "Add Rolllups"
        Me.btnAddRollups.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(731, 24)
        Me.MenuStrip1.TabIndex = 77
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewModelToolStripMenuItem, Me.LoadFileToolStripMenuItem, Me.LoadFileFromDiscToolStripMenuItem, Me.DeleteModelRdefsToolStripMenuItem, Me.ToolStripMenuItem2, Me.CloseToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'NewModelToolStripMenuItem
        '
        Me.NewModelToolStripMenuItem.Name = "NewModelToolStripMenuItem"
        Me.NewModelToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.NewModelToolStripMenuItem.Text = "&New Model"
        '
        'LoadFileToolStripMenuItem
        '
        Me.LoadFileToolStripMenuItem.Name = "LoadFileToolStripMenuItem"
        Me.LoadFileToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.LoadFileToolStripMenuItem.Text = "&Open an Existing model"
        '
        'LoadFileFromDiscToolStripMenuItem
        '
        Me.LoadFileFromDiscToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FromRdefFileToolStripMenuItem, Me.FromCSVFileToolStripMenuItem})
        Me.LoadFileFromDiscToolStripMenuItem.Name = "LoadFileFromDiscToolStripMenuItem"
        Me.LoadFileFromDiscToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.LoadFileFromDiscToolStripMenuItem.Text = "&Import Model"
        '
        'FromRdefFileToolStripMenuItem
        '
        Me.FromRdefFileToolStripMenuItem.Name = "FromRdefFileToolStripMenuItem"
        Me.FromRdefFileToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.FromRdefFileToolStripMenuItem.Text = "From Rdef File"
        '
        'FromCSVFileToolStripMenuItem
        '
        Me.FromCSVFileToolStripMenuItem.Name = "FromCSVFileToolStripMenuItem"
        Me.FromCSVFileToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.FromCSVFileToolStripMenuItem.Text = "From CSV File"
        '
        'DeleteModelRdefsToolStripMenuItem
        '
        Me.DeleteModelRdefsToolStripMenuItem.Name = "DeleteModelRdefsToolStripMenuItem"
        Me.DeleteModelRdefsToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.DeleteModelRdefsToolStripMenuItem.Text = "Delete Model Rdefs"
        Me.DeleteModelRdefsToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(200, 22)
        Me.ToolStripMenuItem2.Text = "__________________"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.CloseToolStripMenuItem.Text = "&Close"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'lblModelname
        '
        Me.lblModelname.AutoSize = True
        Me.lblModelname.Location = New System.Drawing.Point(27, 34)
        Me.lblModelname.Name = "lblModelname"
        Me.lblModelname.Size = New System.Drawing.Size(67, 13)
        Me.lblModelname.TabIndex = 78
        Me.lblModelname.Text = "Model Name"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(397, 33)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(79, 13)
        Me.Label14.TabIndex = 81
        Me.Label14.Text = "Current Version"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(397, 57)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(68, 13)
        Me.Label15.TabIndex = 82
        Me.Label15.Text = "Source Type"
        '
        'lblModelType
        '
        Me.lblModelType.AutoSize = True
        Me.lblModelType.Location = New System.Drawing.Point(495, 57)
        Me.lblModelType.Name = "lblModelType"
        Me.lblModelType.Size = New System.Drawing.Size(66, 13)
        Me.lblModelType.TabIndex = 83
        Me.lblModelType.Text = "UserDefined"
        '
        'lblModelVersion
        '
        Me.lblModelVersion.AutoSize = True
        Me.lblModelVersion.Location = New System.Drawing.Point(495, 34)
        Me.lblModelVersion.Name = "lblModelVersion"
        Me.lblModelVersion.Size = New System.Drawing.Size(42, 13)
        Me.lblModelVersion.TabIndex = 84
        Me.lblModelVersion.Text = "Version"
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(279, 13)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(49, 23)
        Me.btnExport.TabIndex = 86
        Me.btnExport.Text = "Export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnExpDir
        '
        Me.btnExpDir.Location = New System.Drawing.Point(6, 16)
        Me.btnExpDir.Name = "btnExpDir"
        Me.btnExpDir.Size = New System.Drawing.Size(31, 18)
        Me.btnExpDir.TabIndex = 87
        Me.btnExpDir.Text = "..."
        Me.btnExpDir.UseVisualStyleBackColor = True
        '
        'lblExportDir
        '
        Me.lblExportDir.AutoSize = True
        Me.lblExportDir.Location = New System.Drawing.Point(45, 19)
        Me.lblExportDir.Name = "lblExportDir"
        Me.lblExportDir.Size = New System.Drawing.Size(60, 13)
        Me.lblExportDir.TabIndex = 88
        Me.lblExportDir.Text = "lblExportDir"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(368, 590)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(340, 23)
        Me.btnDelete.TabIndex = 89
        Me.btnDelete.Text = "Delete Model"
        Me.btnDelete.UseVisualStyleBackColor = True
        Me.btnDelete.Visible = False
        '
        'gbExport
        '
        Me.gbExport.Controls.Add(Me.lblExportDir)
        Me.gbExport.Controls.Add(Me.btnExpDir)
        Me.gbExport.Controls.Add(Me.btnExport)
        Me.gbExport.Location = New System.Drawing.Point(374, 542)
        Me.gbExport.Name = "gbExport"
        Me.gbExport.Size = New System.Drawing.Size(334, 42)
        Me.gbExport.TabIndex = 91
        Me.gbExport.TabStop = False
        Me.gbExport.Text = "Export to:"
        '
        'chkVersion
        '
        Me.chkVersion.AutoSize = True
        Me.chkVersion.Location = New System.Drawing.Point(551, 34)
        Me.chkVersion.Name = "chkVersion"
        Me.chkVersion.Size = New System.Drawing.Size(168, 17)
        Me.chkVersion.TabIndex = 92
        Me.chkVersion.Text = "Increment Version Upon Save"
        Me.chkVersion.UseVisualStyleBackColor = True
        '
        'frmCYTEZAModel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(731, 671)
        Me.Controls.Add(Me.chkVersion)
        Me.Controls.Add(Me.gbExport)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.lblModelVersion)
        Me.Controls.Add(Me.lblModelType)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.lblModelname)
        Me.Controls.Add(Me.gbRollup)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.gbDetails)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.txtModelName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tvMapping)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmCYTEZAModel"
        Me.Text = "Model Management"
        Me.gbDetails.ResumeLayout(False)
        Me.gbDetails.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.gbRollup.ResumeLayout(False)
        Me.gbRollup.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.gbExport.ResumeLayout(False)
        Me.gbExport.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvMapping As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtModelName As System.Windows.Forms.TextBox
    Friend WithEvents btnSaveNode As System.Windows.Forms.Button
    Friend WithEvents btnClearDetails As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents gbDetails As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtRowPk As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Statusbar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LastTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents gbRollup As System.Windows.Forms.GroupBox
    Friend WithEvents txtStandardRollup3 As System.Windows.Forms.TextBox
    Friend WithEvents txtStandardRollup2 As System.Windows.Forms.TextBox
    Friend WithEvents txtStandardRollup1 As System.Windows.Forms.TextBox
    Friend WithEvents btnAddRollups As System.Windows.Forms.Button
    Friend WithEvents btnClearRollup As System.Windows.Forms.Button
    Friend WithEvents cboRollup3 As System.Windows.Forms.ComboBox
    Friend WithEvents cboRollup2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboRollup1 As System.Windows.Forms.ComboBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents NewModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblModelname As System.Windows.Forms.Label
    Friend WithEvents cboModelFilter As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboAlternateMapping As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtAlternateMapping As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtModelFilter As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblModelType As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents LoadFileFromDiscToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblModelVersion As System.Windows.Forms.Label
    Friend WithEvents btnClone As System.Windows.Forms.Button
    Friend WithEvents FromRdefFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FromCSVFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnExpDir As System.Windows.Forms.Button
    Friend WithEvents lblExportDir As System.Windows.Forms.Label
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents gbExport As System.Windows.Forms.GroupBox
    Friend WithEvents chkVersion As System.Windows.Forms.CheckBox
    Friend WithEvents DeleteModelRdefsToolStripMenuItem As ToolStripMenuItem
End Class
