<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmOptions))
        Me.gbLogs = New System.Windows.Forms.GroupBox()
        Me.ckDTLogging = New System.Windows.Forms.CheckBox()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnReview = New System.Windows.Forms.Button()
        Me.ss = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.gbQB = New System.Windows.Forms.GroupBox()
        Me.ckQBLogging = New System.Windows.Forms.CheckBox()
        Me.btnQBLog = New System.Windows.Forms.Button()
        Me.BtnSend = New System.Windows.Forms.Button()
        Me.btnTransfer = New System.Windows.Forms.Button()
        Me.gbtemp = New System.Windows.Forms.GroupBox()
        Me.pcCopyPath = New System.Windows.Forms.PictureBox()
        Me.lblTempLoc = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnTmpDir = New System.Windows.Forms.Button()
        Me.gbMisc = New System.Windows.Forms.GroupBox()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gbLogs.SuspendLayout()
        Me.ss.SuspendLayout()
        Me.gbQB.SuspendLayout()
        Me.gbtemp.SuspendLayout()
        CType(Me.pcCopyPath, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbMisc.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbLogs
        '
        Me.gbLogs.Controls.Add(Me.ckDTLogging)
        Me.gbLogs.Controls.Add(Me.btnClear)
        Me.gbLogs.Controls.Add(Me.btnReview)
        Me.gbLogs.Location = New System.Drawing.Point(12, 44)
        Me.gbLogs.Name = "gbLogs"
        Me.gbLogs.Size = New System.Drawing.Size(590, 67)
        Me.gbLogs.TabIndex = 0
        Me.gbLogs.TabStop = False
        Me.gbLogs.Text = "Application Log Files"
        '
        'ckDTLogging
        '
        Me.ckDTLogging.AutoSize = True
        Me.ckDTLogging.Location = New System.Drawing.Point(405, 32)
        Me.ckDTLogging.Name = "ckDTLogging"
        Me.ckDTLogging.Size = New System.Drawing.Size(143, 17)
        Me.ckDTLogging.TabIndex = 2
        Me.ckDTLogging.Text = "Turn On Robust Logging"
        Me.ckDTLogging.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(240, 28)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(125, 23)
        Me.btnClear.TabIndex = 1
        Me.btnClear.Text = "Clear Log File"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnReview
        '
        Me.btnReview.Location = New System.Drawing.Point(88, 28)
        Me.btnReview.Name = "btnReview"
        Me.btnReview.Size = New System.Drawing.Size(125, 23)
        Me.btnReview.TabIndex = 0
        Me.btnReview.Text = "Review Log File"
        Me.btnReview.UseVisualStyleBackColor = True
        '
        'ss
        '
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.LastTime})
        Me.ss.Location = New System.Drawing.Point(0, 334)
        Me.ss.Name = "ss"
        Me.ss.Size = New System.Drawing.Size(617, 22)
        Me.ss.TabIndex = 1
        Me.ss.Text = "ss"
        '
        'Statusbar
        '
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(535, 17)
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
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(527, 15)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'gbQB
        '
        Me.gbQB.Controls.Add(Me.ckQBLogging)
        Me.gbQB.Controls.Add(Me.btnQBLog)
        Me.gbQB.Location = New System.Drawing.Point(12, 200)
        Me.gbQB.Name = "gbQB"
        Me.gbQB.Size = New System.Drawing.Size(589, 56)
        Me.gbQB.TabIndex = 3
        Me.gbQB.TabStop = False
        Me.gbQB.Text = "QuickBooks Log Files"
        '
        'ckQBLogging
        '
        Me.ckQBLogging.AutoSize = True
        Me.ckQBLogging.Location = New System.Drawing.Point(405, 20)
        Me.ckQBLogging.Name = "ckQBLogging"
        Me.ckQBLogging.Size = New System.Drawing.Size(143, 17)
        Me.ckQBLogging.TabIndex = 1
        Me.ckQBLogging.Text = "Turn On Robust Logging"
        Me.ckQBLogging.UseVisualStyleBackColor = True
        '
        'btnQBLog
        '
        Me.btnQBLog.Location = New System.Drawing.Point(88, 20)
        Me.btnQBLog.Name = "btnQBLog"
        Me.btnQBLog.Size = New System.Drawing.Size(125, 23)
        Me.btnQBLog.TabIndex = 0
        Me.btnQBLog.Text = "Review Log File"
        Me.btnQBLog.UseVisualStyleBackColor = True
        '
        'BtnSend
        '
        Me.BtnSend.Location = New System.Drawing.Point(88, 19)
        Me.BtnSend.Name = "BtnSend"
        Me.BtnSend.Size = New System.Drawing.Size(125, 23)
        Me.BtnSend.TabIndex = 4
        Me.BtnSend.Text = "Send Logs to Support"
        Me.BtnSend.UseVisualStyleBackColor = True
        '
        'btnTransfer
        '
        Me.btnTransfer.Location = New System.Drawing.Point(240, 19)
        Me.btnTransfer.Name = "btnTransfer"
        Me.btnTransfer.Size = New System.Drawing.Size(125, 23)
        Me.btnTransfer.TabIndex = 6
        Me.btnTransfer.Text = "Transfer License"
        Me.btnTransfer.UseVisualStyleBackColor = True
        '
        'gbtemp
        '
        Me.gbtemp.Controls.Add(Me.pcCopyPath)
        Me.gbtemp.Controls.Add(Me.lblTempLoc)
        Me.gbtemp.Controls.Add(Me.Label1)
        Me.gbtemp.Controls.Add(Me.btnTmpDir)
        Me.gbtemp.Location = New System.Drawing.Point(12, 117)
        Me.gbtemp.Name = "gbtemp"
        Me.gbtemp.Size = New System.Drawing.Size(590, 77)
        Me.gbtemp.TabIndex = 8
        Me.gbtemp.TabStop = False
        Me.gbtemp.Text = "Temporary Directory Location"
        '
        'pcCopyPath
        '
        Me.pcCopyPath.Image = CType(resources.GetObject("pcCopyPath.Image"), System.Drawing.Image)
        Me.pcCopyPath.Location = New System.Drawing.Point(38, 48)
        Me.pcCopyPath.Name = "pcCopyPath"
        Me.pcCopyPath.Size = New System.Drawing.Size(32, 23)
        Me.pcCopyPath.TabIndex = 120
        Me.pcCopyPath.TabStop = False
        '
        'lblTempLoc
        '
        Me.lblTempLoc.AutoSize = True
        Me.lblTempLoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempLoc.Location = New System.Drawing.Point(179, 55)
        Me.lblTempLoc.Name = "lblTempLoc"
        Me.lblTempLoc.Size = New System.Drawing.Size(45, 13)
        Me.lblTempLoc.TabIndex = 2
        Me.lblTempLoc.Text = "Label2"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(85, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Current Location:"
        '
        'btnTmpDir
        '
        Me.btnTmpDir.Location = New System.Drawing.Point(87, 29)
        Me.btnTmpDir.Name = "btnTmpDir"
        Me.btnTmpDir.Size = New System.Drawing.Size(124, 23)
        Me.btnTmpDir.TabIndex = 0
        Me.btnTmpDir.Text = "Update Directory"
        Me.btnTmpDir.UseVisualStyleBackColor = True
        '
        'gbMisc
        '
        Me.gbMisc.Controls.Add(Me.btnTransfer)
        Me.gbMisc.Controls.Add(Me.BtnSend)
        Me.gbMisc.Location = New System.Drawing.Point(12, 262)
        Me.gbMisc.Name = "gbMisc"
        Me.gbMisc.Size = New System.Drawing.Size(400, 61)
        Me.gbMisc.TabIndex = 9
        Me.gbMisc.TabStop = False
        Me.gbMisc.Text = "Misc Options"
        '
        'LabelVersion
        '
        Me.LabelVersion.AutoSize = True
        Me.LabelVersion.Location = New System.Drawing.Point(478, 301)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(22, 13)
        Me.LabelVersion.TabIndex = 10
        Me.LabelVersion.Text = "0.0"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(437, 281)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Current version"
        '
        'FrmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(617, 356)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelVersion)
        Me.Controls.Add(Me.gbMisc)
        Me.Controls.Add(Me.gbtemp)
        Me.Controls.Add(Me.gbQB)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me.gbLogs)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmOptions"
        Me.Text = "Log files"
        Me.gbLogs.ResumeLayout(False)
        Me.gbLogs.PerformLayout()
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        Me.gbQB.ResumeLayout(False)
        Me.gbQB.PerformLayout()
        Me.gbtemp.ResumeLayout(False)
        Me.gbtemp.PerformLayout()
        CType(Me.pcCopyPath, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbMisc.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents gbLogs As System.Windows.Forms.GroupBox
    Friend WithEvents ckDTLogging As System.Windows.Forms.CheckBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnReview As System.Windows.Forms.Button
    Friend WithEvents ss As System.Windows.Forms.StatusStrip
    Friend WithEvents Statusbar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LastTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents gbQB As System.Windows.Forms.GroupBox
    Friend WithEvents btnQBLog As System.Windows.Forms.Button
    Friend WithEvents ckQBLogging As System.Windows.Forms.CheckBox
    Friend WithEvents BtnSend As System.Windows.Forms.Button
    Friend WithEvents btnTransfer As System.Windows.Forms.Button
    Friend WithEvents gbtemp As System.Windows.Forms.GroupBox
    Friend WithEvents lblTempLoc As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnTmpDir As System.Windows.Forms.Button
    Friend WithEvents gbMisc As System.Windows.Forms.GroupBox
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pcCopyPath As PictureBox
End Class
