<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRollup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRollup))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboModel = New System.Windows.Forms.ComboBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ss = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.dgValues = New System.Windows.Forms.DataGridView()
        Me.dgStandardAccountName = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.AccountNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StandardAccountnum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AccountListID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.QuickbooksAccount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AccountType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Balance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ss.SuspendLayout()
        CType(Me.dgValues, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cboModel)
        Me.GroupBox1.Controls.Add(Me.btnSave)
        Me.GroupBox1.Location = New System.Drawing.Point(33, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(486, 47)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Model to Map"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Type"
        '
        'cboModel
        '
        Me.cboModel.DisplayMember = "ValidationName"
        Me.cboModel.FormattingEnabled = True
        Me.cboModel.Location = New System.Drawing.Point(83, 18)
        Me.cboModel.Name = "cboModel"
        Me.cboModel.Size = New System.Drawing.Size(281, 21)
        Me.cboModel.TabIndex = 1
        Me.cboModel.ValueMember = "ValidationName"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(384, 13)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 11
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnClose)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtFilter)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ss)
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgValues)
        Me.SplitContainer1.Size = New System.Drawing.Size(926, 500)
        Me.SplitContainer1.SplitterDistance = 99
        Me.SplitContainer1.TabIndex = 12
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(551, 29)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 15
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(416, 69)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "Filter Standard accounts"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtFilter
        '
        Me.txtFilter.Location = New System.Drawing.Point(188, 71)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(209, 20)
        Me.txtFilter.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(30, 75)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(135, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Filter Standard account list:"
        '
        'ss
        '
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.LastTime})
        Me.ss.Location = New System.Drawing.Point(0, 375)
        Me.ss.Name = "ss"
        Me.ss.Size = New System.Drawing.Size(926, 22)
        Me.ss.TabIndex = 12
        Me.ss.Text = "ss.Statusbar"
        '
        'Statusbar
        '
        Me.Statusbar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(857, 17)
        Me.Statusbar.Spring = True
        Me.Statusbar.Text = "Statusbar"
        Me.Statusbar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LastTime
        '
        Me.LastTime.Name = "LastTime"
        Me.LastTime.Size = New System.Drawing.Size(54, 17)
        Me.LastTime.Text = "LastTime"
        Me.LastTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dgValues
        '
        Me.dgValues.AllowUserToAddRows = False
        Me.dgValues.AllowUserToDeleteRows = False
        Me.dgValues.AllowUserToOrderColumns = True
        Me.dgValues.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgValues.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgStandardAccountName, Me.AccountNumber, Me.StandardAccountnum, Me.AccountListID, Me.QuickbooksAccount, Me.AccountType, Me.Description, Me.Balance})
        Me.dgValues.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgValues.Location = New System.Drawing.Point(0, 0)
        Me.dgValues.Name = "dgValues"
        Me.dgValues.Size = New System.Drawing.Size(926, 397)
        Me.dgValues.TabIndex = 11
        '
        'dgStandardAccountName
        '
        Me.dgStandardAccountName.HeaderText = "Standard Account"
        Me.dgStandardAccountName.MinimumWidth = 150
        Me.dgStandardAccountName.Name = "dgStandardAccountName"
        Me.dgStandardAccountName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.dgStandardAccountName.Width = 150
        '
        'AccountNumber
        '
        Me.AccountNumber.HeaderText = "Account Nbr"
        Me.AccountNumber.Name = "AccountNumber"
        Me.AccountNumber.ReadOnly = True
        '
        'StandardAccountnum
        '
        Me.StandardAccountnum.HeaderText = "StandardAccountnum"
        Me.StandardAccountnum.Name = "StandardAccountnum"
        Me.StandardAccountnum.Visible = False
        '
        'AccountListID
        '
        Me.AccountListID.HeaderText = "AccountListID"
        Me.AccountListID.Name = "AccountListID"
        Me.AccountListID.Visible = False
        '
        'QuickbooksAccount
        '
        Me.QuickbooksAccount.DataPropertyName = "AccountFullName"
        Me.QuickbooksAccount.HeaderText = "Quickbooks Account"
        Me.QuickbooksAccount.Name = "QuickbooksAccount"
        Me.QuickbooksAccount.ReadOnly = True
        Me.QuickbooksAccount.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.QuickbooksAccount.Width = 150
        '
        'AccountType
        '
        Me.AccountType.HeaderText = "Account Type"
        Me.AccountType.Name = "AccountType"
        Me.AccountType.ReadOnly = True
        '
        'Description
        '
        Me.Description.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Description.HeaderText = "Description"
        Me.Description.Name = "Description"
        Me.Description.ReadOnly = True
        '
        'Balance
        '
        Me.Balance.HeaderText = "Balance"
        Me.Balance.Name = "Balance"
        Me.Balance.ReadOnly = True
        Me.Balance.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Balance.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'frmRollup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(926, 500)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRollup"
        Me.Text = "Standard Account Hierarchy Mapping"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        CType(Me.dgValues, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboModel As System.Windows.Forms.ComboBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgValues As System.Windows.Forms.DataGridView
    Friend WithEvents ss As System.Windows.Forms.StatusStrip
    Friend WithEvents Statusbar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LastTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents dgStandardAccountName As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents AccountNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StandardAccountnum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AccountListID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents QuickbooksAccount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AccountType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Description As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Balance As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
