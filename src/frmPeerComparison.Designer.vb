<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPeerComparison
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPeerComparison))
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ss = New System.Windows.Forms.StatusStrip()
        Me.btnPushtoDestination = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dtto = New System.Windows.Forms.DateTimePicker()
        Me.dtfrom = New System.Windows.Forms.DateTimePicker()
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
        Me.lblGLXLabel = New System.Windows.Forms.Label()
        Me.ss.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gbQBFile.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.statusbar.Size = New System.Drawing.Size(641, 17)
        Me.statusbar.Spring = True
        Me.statusbar.Text = "statusbar"
        Me.statusbar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ss
        '
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusbar, Me.LastTime})
        Me.ss.Location = New System.Drawing.Point(0, 376)
        Me.ss.Name = "ss"
        Me.ss.Size = New System.Drawing.Size(710, 22)
        Me.ss.TabIndex = 71
        Me.ss.Text = "StatusStrip1"
        '
        'btnPushtoDestination
        '
        Me.btnPushtoDestination.Location = New System.Drawing.Point(353, 292)
        Me.btnPushtoDestination.Name = "btnPushtoDestination"
        Me.btnPushtoDestination.Size = New System.Drawing.Size(127, 36)
        Me.btnPushtoDestination.TabIndex = 64
        Me.btnPushtoDestination.Text = "Send Information"
        Me.btnPushtoDestination.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dtto)
        Me.GroupBox1.Controls.Add(Me.dtfrom)
        Me.GroupBox1.Location = New System.Drawing.Point(353, 216)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(301, 60)
        Me.GroupBox1.TabIndex = 66
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Range of transaction dates to update"
        '
        'dtto
        '
        Me.dtto.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtto.Location = New System.Drawing.Point(152, 34)
        Me.dtto.Name = "dtto"
        Me.dtto.Size = New System.Drawing.Size(79, 20)
        Me.dtto.TabIndex = 89
        '
        'dtfrom
        '
        Me.dtfrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtfrom.Location = New System.Drawing.Point(37, 34)
        Me.dtfrom.Name = "dtfrom"
        Me.dtfrom.Size = New System.Drawing.Size(80, 20)
        Me.dtfrom.TabIndex = 88
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(526, 292)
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
        Me.gbQBFile.Location = New System.Drawing.Point(353, 89)
        Me.gbQBFile.Name = "gbQBFile"
        Me.gbQBFile.Size = New System.Drawing.Size(300, 105)
        Me.gbQBFile.TabIndex = 75
        Me.gbQBFile.TabStop = False
        Me.gbQBFile.Text = "Linked QuickBooks file to sync"
        '
        'lblQBGuid
        '
        Me.lblQBGuid.AutoSize = True
        Me.lblQBGuid.Location = New System.Drawing.Point(24, 55)
        Me.lblQBGuid.Name = "lblQBGuid"
        Me.lblQBGuid.Size = New System.Drawing.Size(54, 13)
        Me.lblQBGuid.TabIndex = 1
        Me.lblQBGuid.Text = "lblQBGuid"
        '
        'lblQBFileName
        '
        Me.lblQBFileName.AutoSize = True
        Me.lblQBFileName.Location = New System.Drawing.Point(24, 27)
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
        Me.lblName.Size = New System.Drawing.Size(287, 70)
        Me.lblName.TabIndex = 68
        Me.lblName.Text = "Upload your QuickBooks Desktop Data to partner "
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
        Me.Label4.Location = New System.Drawing.Point(22, 237)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(99, 13)
        Me.Label4.TabIndex = 83
        Me.Label4.Text = "Partner cloud name"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(238, 237)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 87
        Me.Label1.Text = "Mode"
        '
        'lblCloud
        '
        Me.lblCloud.AutoSize = True
        Me.lblCloud.Location = New System.Drawing.Point(25, 257)
        Me.lblCloud.Name = "lblCloud"
        Me.lblCloud.Size = New System.Drawing.Size(30, 13)
        Me.lblCloud.TabIndex = 90
        Me.lblCloud.Text = "DSN"
        '
        'lblServerType
        '
        Me.lblServerType.AutoSize = True
        Me.lblServerType.Location = New System.Drawing.Point(237, 257)
        Me.lblServerType.Name = "lblServerType"
        Me.lblServerType.Size = New System.Drawing.Size(62, 13)
        Me.lblServerType.TabIndex = 91
        Me.lblServerType.Text = "ServerType"
        '
        'lblGLXLabel
        '
        Me.lblGLXLabel.AutoSize = True
        Me.lblGLXLabel.Location = New System.Drawing.Point(25, 327)
        Me.lblGLXLabel.Name = "lblGLXLabel"
        Me.lblGLXLabel.Size = New System.Drawing.Size(64, 13)
        Me.lblGLXLabel.TabIndex = 92
        Me.lblGLXLabel.Text = "lblGLXLabel"
        Me.lblGLXLabel.Visible = False
        '
        'frmPeerComparison
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(710, 398)
        Me.Controls.Add(Me.lblGLXLabel)
        Me.Controls.Add(Me.lblServerType)
        Me.Controls.Add(Me.lblCloud)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnPushtoDestination)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.gbQBFile)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPeerComparison"
        Me.Text = "Update QuickBooks Desktop Data"
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.gbQBFile.ResumeLayout(False)
        Me.gbQBFile.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LastTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusbar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ss As System.Windows.Forms.StatusStrip
    Friend WithEvents lblServerType As System.Windows.Forms.Label
    Friend WithEvents lblCloud As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents gbQBFile As System.Windows.Forms.GroupBox
    Friend WithEvents lblQBGuid As System.Windows.Forms.Label
    Friend WithEvents lblQBFileName As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents dtto As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtfrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnPushtoDestination As System.Windows.Forms.Button
    Friend WithEvents lblGLXLabel As Label
End Class
