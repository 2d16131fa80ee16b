<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQBOSync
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQBOSync))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnExit = New System.Windows.Forms.Button()
        Me.cmdUpload = New System.Windows.Forms.Button()
        Me.dtto = New System.Windows.Forms.DateTimePicker()
        Me.dtfrom = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lblCloud = New System.Windows.Forms.Label()
        Me.lblServerType = New System.Windows.Forms.Label()
        Me.lblGUID = New System.Windows.Forms.Label()
        Me.gbQBFile = New System.Windows.Forms.GroupBox()
        Me.lblQBFileName = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.ss = New System.Windows.Forms.StatusStrip()
        Me.statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblGLXLabel = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbQBFile.SuspendLayout()
        Me.ss.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(535, 300)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(127, 36)
        Me.btnExit.TabIndex = 107
        Me.btnExit.Text = "Close"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'cmdUpload
        '
        Me.cmdUpload.Location = New System.Drawing.Point(365, 300)
        Me.cmdUpload.Name = "cmdUpload"
        Me.cmdUpload.Size = New System.Drawing.Size(127, 36)
        Me.cmdUpload.TabIndex = 109
        Me.cmdUpload.Text = "Send information"
        Me.cmdUpload.UseVisualStyleBackColor = True
        '
        'dtto
        '
        Me.dtto.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtto.Location = New System.Drawing.Point(174, 19)
        Me.dtto.Name = "dtto"
        Me.dtto.Size = New System.Drawing.Size(79, 20)
        Me.dtto.TabIndex = 116
        '
        'dtfrom
        '
        Me.dtfrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtfrom.Location = New System.Drawing.Point(36, 19)
        Me.dtfrom.Name = "dtfrom"
        Me.dtfrom.Size = New System.Drawing.Size(80, 20)
        Me.dtfrom.TabIndex = 115
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(237, 245)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 114
        Me.Label1.Text = "Mode"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(34, 242)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(99, 13)
        Me.Label4.TabIndex = 112
        Me.Label4.Text = "Partner cloud name"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dtfrom)
        Me.GroupBox1.Controls.Add(Me.dtto)
        Me.GroupBox1.Location = New System.Drawing.Point(365, 224)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(301, 60)
        Me.GroupBox1.TabIndex = 110
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Range of transaction dates to update"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(27, 30)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(282, 193)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 117
        Me.PictureBox2.TabStop = False
        '
        'lblCloud
        '
        Me.lblCloud.AutoSize = True
        Me.lblCloud.Location = New System.Drawing.Point(39, 266)
        Me.lblCloud.Name = "lblCloud"
        Me.lblCloud.Size = New System.Drawing.Size(44, 13)
        Me.lblCloud.TabIndex = 118
        Me.lblCloud.Text = "lblCloud"
        '
        'lblServerType
        '
        Me.lblServerType.AutoSize = True
        Me.lblServerType.Location = New System.Drawing.Point(237, 265)
        Me.lblServerType.Name = "lblServerType"
        Me.lblServerType.Size = New System.Drawing.Size(72, 13)
        Me.lblServerType.TabIndex = 119
        Me.lblServerType.Text = "lblServerType"
        '
        'lblGUID
        '
        Me.lblGUID.AutoSize = True
        Me.lblGUID.Location = New System.Drawing.Point(28, 53)
        Me.lblGUID.Name = "lblGUID"
        Me.lblGUID.Size = New System.Drawing.Size(44, 13)
        Me.lblGUID.TabIndex = 120
        Me.lblGUID.Text = "lblGUID"
        '
        'gbQBFile
        '
        Me.gbQBFile.Controls.Add(Me.lblGUID)
        Me.gbQBFile.Controls.Add(Me.lblQBFileName)
        Me.gbQBFile.Location = New System.Drawing.Point(365, 97)
        Me.gbQBFile.Name = "gbQBFile"
        Me.gbQBFile.Size = New System.Drawing.Size(300, 105)
        Me.gbQBFile.TabIndex = 121
        Me.gbQBFile.TabStop = False
        Me.gbQBFile.Text = "Linked QuickBooks file to sync"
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
        Me.lblName.Location = New System.Drawing.Point(370, 17)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(287, 70)
        Me.lblName.TabIndex = 122
        Me.lblName.Text = "Upload your QuickBooks Online Data to partner"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ss
        '
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusbar, Me.LastTime})
        Me.ss.Location = New System.Drawing.Point(0, 376)
        Me.ss.Name = "ss"
        Me.ss.Size = New System.Drawing.Size(710, 22)
        Me.ss.TabIndex = 123
        Me.ss.Text = "StatusStrip1"
        '
        'statusbar
        '
        Me.statusbar.Name = "statusbar"
        Me.statusbar.Size = New System.Drawing.Size(641, 17)
        Me.statusbar.Spring = True
        Me.statusbar.Text = "statusbar"
        Me.statusbar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LastTime
        '
        Me.LastTime.Name = "LastTime"
        Me.LastTime.Size = New System.Drawing.Size(54, 17)
        Me.LastTime.Text = "LastTime"
        Me.LastTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGLXLabel
        '
        Me.lblGLXLabel.AutoSize = True
        Me.lblGLXLabel.Location = New System.Drawing.Point(24, 14)
        Me.lblGLXLabel.Name = "lblGLXLabel"
        Me.lblGLXLabel.Size = New System.Drawing.Size(64, 13)
        Me.lblGLXLabel.TabIndex = 124
        Me.lblGLXLabel.Text = "lblGLXLabel"
        Me.lblGLXLabel.Visible = False
        '
        'frmQBOSync
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(710, 398)
        Me.Controls.Add(Me.lblGLXLabel)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.gbQBFile)
        Me.Controls.Add(Me.lblServerType)
        Me.Controls.Add(Me.lblCloud)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdUpload)
        Me.Controls.Add(Me.btnExit)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmQBOSync"
        Me.Text = "Update QuickBooks Online data"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbQBFile.ResumeLayout(False)
        Me.gbQBFile.PerformLayout()
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents btnExit As Button
    Friend WithEvents cmdUpload As Button
    Friend WithEvents dtto As DateTimePicker
    Friend WithEvents dtfrom As DateTimePicker
    Friend WithEvents Label1 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents lblCloud As Label
    Friend WithEvents lblServerType As Label
    Friend WithEvents lblGUID As Label
    Friend WithEvents gbQBFile As GroupBox
    Friend WithEvents lblQBFileName As Label
    Friend WithEvents lblName As Label
    Friend WithEvents ss As StatusStrip
    Friend WithEvents statusbar As ToolStripStatusLabel
    Friend WithEvents LastTime As ToolStripStatusLabel
    Friend WithEvents lblGLXLabel As Label
End Class
