<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmElveNixUpload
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmElveNixUpload))
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ss = New System.Windows.Forms.StatusStrip()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.gbQBFile = New System.Windows.Forms.GroupBox()
        Me.txtMsg = New System.Windows.Forms.TextBox()
        Me.lblQBGuid = New System.Windows.Forms.Label()
        Me.lblQBFileName = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCloud = New System.Windows.Forms.Label()
        Me.lblServerType = New System.Windows.Forms.Label()
        Me.cboFileType = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.txtFileToUpload = New System.Windows.Forms.TextBox()
        Me.GridView1 = New System.Windows.Forms.DataGridView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnValidate = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.gbDates = New System.Windows.Forms.GroupBox()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.lblGLXLabel = New System.Windows.Forms.Label()
        Me.ss.SuspendLayout()
        Me.gbQBFile.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbDates.SuspendLayout()
        Me.SuspendLayout()
        '
        'LastTime
        '
        Me.LastTime.Name = "LastTime"
        Me.LastTime.Size = New System.Drawing.Size(54, 17)
        Me.LastTime.Text = "LastTime"
        Me.LastTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'statusbar
        '
        Me.statusbar.Name = "statusbar"
        Me.statusbar.Size = New System.Drawing.Size(798, 17)
        Me.statusbar.Spring = True
        Me.statusbar.Text = "statusbar"
        Me.statusbar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ss
        '
        Me.ss.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusbar, Me.LastTime})
        Me.ss.Location = New System.Drawing.Point(0, 596)
        Me.ss.Name = "ss"
        Me.ss.Size = New System.Drawing.Size(867, 22)
        Me.ss.TabIndex = 71
        Me.ss.Text = "StatusStrip1"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(532, 292)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(127, 36)
        Me.btnSave.TabIndex = 64
        Me.btnSave.Text = "Send Information"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(708, 292)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(127, 36)
        Me.btnClose.TabIndex = 72
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'gbQBFile
        '
        Me.gbQBFile.Controls.Add(Me.txtMsg)
        Me.gbQBFile.Controls.Add(Me.lblQBGuid)
        Me.gbQBFile.Controls.Add(Me.lblQBFileName)
        Me.gbQBFile.Location = New System.Drawing.Point(353, 64)
        Me.gbQBFile.Name = "gbQBFile"
        Me.gbQBFile.Size = New System.Drawing.Size(482, 118)
        Me.gbQBFile.TabIndex = 75
        Me.gbQBFile.TabStop = False
        Me.gbQBFile.Text = "Uploading for"
        '
        'txtMsg
        '
        Me.txtMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMsg.Location = New System.Drawing.Point(33, 71)
        Me.txtMsg.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtMsg.Multiline = True
        Me.txtMsg.Name = "txtMsg"
        Me.txtMsg.Size = New System.Drawing.Size(432, 35)
        Me.txtMsg.TabIndex = 2
        Me.txtMsg.Visible = False
        '
        'lblQBGuid
        '
        Me.lblQBGuid.AutoSize = True
        Me.lblQBGuid.Location = New System.Drawing.Point(24, 47)
        Me.lblQBGuid.Name = "lblQBGuid"
        Me.lblQBGuid.Size = New System.Drawing.Size(54, 13)
        Me.lblQBGuid.TabIndex = 1
        Me.lblQBGuid.Text = "lblQBGuid"
        '
        'lblQBFileName
        '
        Me.lblQBFileName.AutoSize = True
        Me.lblQBFileName.Location = New System.Drawing.Point(24, 23)
        Me.lblQBFileName.Name = "lblQBFileName"
        Me.lblQBFileName.Size = New System.Drawing.Size(76, 13)
        Me.lblQBFileName.TabIndex = 0
        Me.lblQBFileName.Text = "lblQBFileName"
        '
        'lblName
        '
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(358, 9)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(477, 57)
        Me.lblName.TabIndex = 68
        Me.lblName.Text = "Upload your Accounting .csv files to partner "
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(15, 22)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(282, 193)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 67
        Me.PictureBox2.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(23, 226)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(99, 13)
        Me.Label4.TabIndex = 83
        Me.Label4.Text = "Partner cloud name"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(239, 226)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 87
        Me.Label1.Text = "Mode"
        '
        'lblCloud
        '
        Me.lblCloud.AutoSize = True
        Me.lblCloud.Location = New System.Drawing.Point(27, 245)
        Me.lblCloud.Name = "lblCloud"
        Me.lblCloud.Size = New System.Drawing.Size(30, 13)
        Me.lblCloud.TabIndex = 90
        Me.lblCloud.Text = "DSN"
        '
        'lblServerType
        '
        Me.lblServerType.AutoSize = True
        Me.lblServerType.Location = New System.Drawing.Point(239, 245)
        Me.lblServerType.Name = "lblServerType"
        Me.lblServerType.Size = New System.Drawing.Size(62, 13)
        Me.lblServerType.TabIndex = 91
        Me.lblServerType.Text = "ServerType"
        '
        'cboFileType
        '
        Me.cboFileType.FormattingEnabled = True
        Me.cboFileType.Location = New System.Drawing.Point(357, 211)
        Me.cboFileType.Name = "cboFileType"
        Me.cboFileType.Size = New System.Drawing.Size(163, 21)
        Me.cboFileType.TabIndex = 92
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(355, 195)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 93
        Me.Label2.Text = "File Type"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(785, 247)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(50, 23)
        Me.Button1.TabIndex = 94
        Me.Button1.Text = "Browse"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtFileToUpload
        '
        Me.txtFileToUpload.Location = New System.Drawing.Point(358, 247)
        Me.txtFileToUpload.Name = "txtFileToUpload"
        Me.txtFileToUpload.Size = New System.Drawing.Size(421, 20)
        Me.txtFileToUpload.TabIndex = 95
        '
        'GridView1
        '
        Me.GridView1.AllowUserToAddRows = False
        Me.GridView1.AllowUserToDeleteRows = False
        Me.GridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridView1.Location = New System.Drawing.Point(12, 344)
        Me.GridView1.Name = "GridView1"
        Me.GridView1.RowHeadersWidth = 62
        Me.GridView1.Size = New System.Drawing.Size(843, 242)
        Me.GridView1.TabIndex = 96
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(355, 233)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.TabIndex = 97
        Me.Label3.Text = "File to upload"
        '
        'btnValidate
        '
        Me.btnValidate.Location = New System.Drawing.Point(363, 292)
        Me.btnValidate.Name = "btnValidate"
        Me.btnValidate.Size = New System.Drawing.Size(127, 36)
        Me.btnValidate.TabIndex = 98
        Me.btnValidate.Text = "Validate Data"
        Me.btnValidate.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'gbDates
        '
        Me.gbDates.Controls.Add(Me.dtpTo)
        Me.gbDates.Controls.Add(Me.dtpFrom)
        Me.gbDates.Location = New System.Drawing.Point(532, 195)
        Me.gbDates.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.gbDates.Name = "gbDates"
        Me.gbDates.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.gbDates.Size = New System.Drawing.Size(303, 44)
        Me.gbDates.TabIndex = 99
        Me.gbDates.TabStop = False
        Me.gbDates.Text = "From/To Dates"
        Me.gbDates.Visible = False
        '
        'dtpTo
        '
        Me.dtpTo.Location = New System.Drawing.Point(152, 16)
        Me.dtpTo.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(135, 20)
        Me.dtpTo.TabIndex = 1
        '
        'dtpFrom
        '
        Me.dtpFrom.Location = New System.Drawing.Point(15, 16)
        Me.dtpFrom.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(135, 20)
        Me.dtpFrom.TabIndex = 0
        '
        'lblGLXLabel
        '
        Me.lblGLXLabel.AutoSize = True
        Me.lblGLXLabel.Location = New System.Drawing.Point(12, 22)
        Me.lblGLXLabel.Name = "lblGLXLabel"
        Me.lblGLXLabel.Size = New System.Drawing.Size(64, 13)
        Me.lblGLXLabel.TabIndex = 125
        Me.lblGLXLabel.Text = "lblGLXLabel"
        '
        'frmElveNixUpload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(867, 618)
        Me.Controls.Add(Me.lblGLXLabel)
        Me.Controls.Add(Me.gbDates)
        Me.Controls.Add(Me.btnValidate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GridView1)
        Me.Controls.Add(Me.txtFileToUpload)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboFileType)
        Me.Controls.Add(Me.lblServerType)
        Me.Controls.Add(Me.lblCloud)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.gbQBFile)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmElveNixUpload"
        Me.Text = "Update Accounting Data"
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        Me.gbQBFile.ResumeLayout(False)
        Me.gbQBFile.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbDates.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LastTime As ToolStripStatusLabel
    Friend WithEvents statusbar As ToolStripStatusLabel
    Friend WithEvents ss As StatusStrip
    Friend WithEvents lblServerType As Label
    Friend WithEvents lblCloud As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents lblName As Label
    Friend WithEvents gbQBFile As GroupBox
    Friend WithEvents lblQBGuid As Label
    Friend WithEvents lblQBFileName As Label
    Friend WithEvents btnClose As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents cboFileType As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents txtFileToUpload As TextBox
    Friend WithEvents GridView1 As DataGridView
    Friend WithEvents Label3 As Label
    Friend WithEvents btnValidate As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents gbDates As GroupBox
    Friend WithEvents dtpTo As DateTimePicker
    Friend WithEvents dtpFrom As DateTimePicker
    Friend WithEvents txtMsg As TextBox
    Friend WithEvents lblGLXLabel As Label
End Class
