<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmErrorReview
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmErrorReview))
        Me.dgErrors = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnDir = New System.Windows.Forms.Button()
        Me.lblDir = New System.Windows.Forms.Label()
        Me.btnSavetoDisk = New System.Windows.Forms.Button()
        Me.BtnDelete = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.cboPartners = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Action = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.CompanyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MachineName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ErrorDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ErrorMsg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FileName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HasFiles = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.MachineGuid = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ErrId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgErrors
        '
        Me.dgErrors.AllowUserToAddRows = False
        Me.dgErrors.AllowUserToDeleteRows = False
        Me.dgErrors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgErrors.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgErrors.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Action, Me.CompanyName, Me.MachineName, Me.ErrorDate, Me.ErrorMsg, Me.FileName, Me.HasFiles, Me.MachineGuid, Me.ErrId})
        Me.dgErrors.Location = New System.Drawing.Point(12, 99)
        Me.dgErrors.Name = "dgErrors"
        Me.dgErrors.Size = New System.Drawing.Size(1123, 215)
        Me.dgErrors.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Save To Location"
        '
        'btnDir
        '
        Me.btnDir.Location = New System.Drawing.Point(122, 13)
        Me.btnDir.Name = "btnDir"
        Me.btnDir.Size = New System.Drawing.Size(42, 23)
        Me.btnDir.TabIndex = 10
        Me.btnDir.Text = "..."
        Me.btnDir.UseVisualStyleBackColor = True
        '
        'lblDir
        '
        Me.lblDir.AutoSize = True
        Me.lblDir.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDir.Location = New System.Drawing.Point(180, 18)
        Me.lblDir.Name = "lblDir"
        Me.lblDir.Size = New System.Drawing.Size(56, 13)
        Me.lblDir.TabIndex = 9
        Me.lblDir.Text = "C:\Temp"
        '
        'btnSavetoDisk
        '
        Me.btnSavetoDisk.Location = New System.Drawing.Point(27, 60)
        Me.btnSavetoDisk.Name = "btnSavetoDisk"
        Me.btnSavetoDisk.Size = New System.Drawing.Size(104, 23)
        Me.btnSavetoDisk.TabIndex = 8
        Me.btnSavetoDisk.Text = "Save To Disk"
        Me.btnSavetoDisk.UseVisualStyleBackColor = True
        '
        'BtnDelete
        '
        Me.BtnDelete.Location = New System.Drawing.Point(216, 60)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(104, 23)
        Me.BtnDelete.TabIndex = 7
        Me.BtnDelete.Text = "Delete from Server"
        Me.BtnDelete.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.ToolStripStatusLabel1, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 317)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1147, 22)
        Me.StatusStrip1.TabIndex = 12
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Statusbar
        '
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(1065, 17)
        Me.Statusbar.Spring = True
        Me.Statusbar.Text = "ss.Statusbar"
        Me.Statusbar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'LastTime
        '
        Me.LastTime.Name = "LastTime"
        Me.LastTime.Size = New System.Drawing.Size(67, 17)
        Me.LastTime.Text = "ss.LastTime"
        Me.LastTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboPartners
        '
        Me.cboPartners.FormattingEnabled = True
        Me.cboPartners.Location = New System.Drawing.Point(633, 60)
        Me.cboPartners.Name = "cboPartners"
        Me.cboPartners.Size = New System.Drawing.Size(290, 21)
        Me.cboPartners.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(534, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Partner"
        '
        'Action
        '
        Me.Action.HeaderText = "Action"
        Me.Action.Name = "Action"
        Me.Action.Width = 50
        '
        'CompanyName
        '
        Me.CompanyName.HeaderText = "Company Name"
        Me.CompanyName.Name = "CompanyName"
        Me.CompanyName.ReadOnly = True
        Me.CompanyName.Width = 200
        '
        'MachineName
        '
        Me.MachineName.HeaderText = "Machine Name"
        Me.MachineName.Name = "MachineName"
        Me.MachineName.ReadOnly = True
        Me.MachineName.Width = 150
        '
        'ErrorDate
        '
        Me.ErrorDate.HeaderText = "Date"
        Me.ErrorDate.Name = "ErrorDate"
        Me.ErrorDate.ReadOnly = True
        Me.ErrorDate.Width = 125
        '
        'ErrorMsg
        '
        Me.ErrorMsg.HeaderText = "Error Message"
        Me.ErrorMsg.Name = "ErrorMsg"
        Me.ErrorMsg.ReadOnly = True
        Me.ErrorMsg.Width = 500
        '
        'FileName
        '
        Me.FileName.HeaderText = "File Name"
        Me.FileName.Name = "FileName"
        Me.FileName.ReadOnly = True
        Me.FileName.Visible = False
        '
        'HasFiles
        '
        Me.HasFiles.HeaderText = "Has Files"
        Me.HasFiles.Name = "HasFiles"
        Me.HasFiles.ReadOnly = True
        Me.HasFiles.Width = 50
        '
        'MachineGuid
        '
        Me.MachineGuid.HeaderText = "MachineGuid"
        Me.MachineGuid.Name = "MachineGuid"
        Me.MachineGuid.ReadOnly = True
        Me.MachineGuid.Visible = False
        '
        'ErrId
        '
        Me.ErrId.HeaderText = "ErrId"
        Me.ErrId.Name = "ErrId"
        Me.ErrId.ReadOnly = True
        Me.ErrId.Visible = False
        '
        'frmErrorReview
        '
        Me.ClientSize = New System.Drawing.Size(1147, 339)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboPartners)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnDir)
        Me.Controls.Add(Me.lblDir)
        Me.Controls.Add(Me.btnSavetoDisk)
        Me.Controls.Add(Me.BtnDelete)
        Me.Controls.Add(Me.dgErrors)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmErrorReview"
        CType(Me.dgErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgErrors As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnDir As System.Windows.Forms.Button
    Friend WithEvents lblDir As System.Windows.Forms.Label
    Friend WithEvents btnSavetoDisk As System.Windows.Forms.Button
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Statusbar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LastTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents cboPartners As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Action As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents CompanyName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MachineName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ErrorDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ErrorMsg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FileName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HasFiles As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents MachineGuid As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ErrId As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
