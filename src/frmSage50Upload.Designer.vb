<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSage50Upload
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSage50Upload))
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ss = New System.Windows.Forms.StatusStrip()
        Me.btnGetData = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.gbQBFile = New System.Windows.Forms.GroupBox()
        Me.lblQBGuid = New System.Windows.Forms.Label()
        Me.lblQBFileName = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCloud = New System.Windows.Forms.Label()
        Me.lblServerType = New System.Windows.Forms.Label()
        Me.gbDates = New System.Windows.Forms.GroupBox()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.lblGLXLabel = New System.Windows.Forms.Label()
        Me.ss.SuspendLayout()
        Me.gbQBFile.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.statusbar.Size = New System.Drawing.Size(636, 17)
        Me.statusbar.Spring = True
        Me.statusbar.Text = "statusbar"
        Me.statusbar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ss
        '
        Me.ss.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusbar, Me.LastTime})
        Me.ss.Location = New System.Drawing.Point(0, 356)
        Me.ss.Name = "ss"
        Me.ss.Size = New System.Drawing.Size(705, 22)
        Me.ss.TabIndex = 71
        Me.ss.Text = "StatusStrip1"
        '
        'btnGetData
        '
        Me.btnGetData.Location = New System.Drawing.Point(356, 233)
        Me.btnGetData.Name = "btnGetData"
        Me.btnGetData.Size = New System.Drawing.Size(127, 36)
        Me.btnGetData.TabIndex = 64
        Me.btnGetData.Text = "Get Data"
        Me.btnGetData.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(513, 232)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(127, 36)
        Me.btnClose.TabIndex = 72
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'gbQBFile
        '
        Me.gbQBFile.Controls.Add(Me.lblQBGuid)
        Me.gbQBFile.Controls.Add(Me.lblQBFileName)
        Me.gbQBFile.Location = New System.Drawing.Point(353, 74)
        Me.gbQBFile.Name = "gbQBFile"
        Me.gbQBFile.Size = New System.Drawing.Size(306, 80)
        Me.gbQBFile.TabIndex = 75
        Me.gbQBFile.TabStop = False
        Me.gbQBFile.Text = "Linked Sage File to Sync"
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
        Me.lblName.Size = New System.Drawing.Size(301, 57)
        Me.lblName.TabIndex = 68
        Me.lblName.Text = "Upload your Sage Data to partner "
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
        'gbDates
        '
        Me.gbDates.Controls.Add(Me.dtpTo)
        Me.gbDates.Controls.Add(Me.dtpFrom)
        Me.gbDates.Location = New System.Drawing.Point(353, 171)
        Me.gbDates.Margin = New System.Windows.Forms.Padding(2)
        Me.gbDates.Name = "gbDates"
        Me.gbDates.Padding = New System.Windows.Forms.Padding(2)
        Me.gbDates.Size = New System.Drawing.Size(303, 44)
        Me.gbDates.TabIndex = 99
        Me.gbDates.TabStop = False
        Me.gbDates.Text = "Reange of Transactions to Upload"
        '
        'dtpTo
        '
        Me.dtpTo.Location = New System.Drawing.Point(160, 16)
        Me.dtpTo.Margin = New System.Windows.Forms.Padding(2)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(127, 20)
        Me.dtpTo.TabIndex = 1
        '
        'dtpFrom
        '
        Me.dtpFrom.Location = New System.Drawing.Point(15, 16)
        Me.dtpFrom.Margin = New System.Windows.Forms.Padding(2)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(115, 20)
        Me.dtpFrom.TabIndex = 0
        '
        'lblGLXLabel
        '
        Me.lblGLXLabel.AutoSize = True
        Me.lblGLXLabel.Location = New System.Drawing.Point(12, 22)
        Me.lblGLXLabel.Name = "lblGLXLabel"
        Me.lblGLXLabel.Size = New System.Drawing.Size(0, 13)
        Me.lblGLXLabel.TabIndex = 125
        '
        'frmSage50Upload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(705, 378)
        Me.Controls.Add(Me.lblGLXLabel)
        Me.Controls.Add(Me.gbDates)
        Me.Controls.Add(Me.lblServerType)
        Me.Controls.Add(Me.lblCloud)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnGetData)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.gbQBFile)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSage50Upload"
        Me.Text = "Update Accounting Data"
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        Me.gbQBFile.ResumeLayout(False)
        Me.gbQBFile.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbDates.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LastTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusbar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ss As System.Windows.Forms.StatusStrip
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
    Friend WithEvents btnGetData As Button
    Friend WithEvents gbDates As System.Windows.Forms.GroupBox
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblGLXLabel As Label
End Class
