<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIssuePartnerActivations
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIssuePartnerActivations))
        Me.cboPartners = New System.Windows.Forms.ComboBox()
        Me.cboModules = New System.Windows.Forms.ComboBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.gbPartners = New System.Windows.Forms.GroupBox()
        Me.gbModule = New System.Windows.Forms.GroupBox()
        Me.gbActivations = New System.Windows.Forms.GroupBox()
        Me.cboCount = New System.Windows.Forms.ComboBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnAssign = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.lblModeText = New System.Windows.Forms.Label()
        Me.StatusStrip1.SuspendLayout()
        Me.gbPartners.SuspendLayout()
        Me.gbModule.SuspendLayout()
        Me.gbActivations.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboPartners
        '
        Me.cboPartners.FormattingEnabled = True
        Me.cboPartners.Location = New System.Drawing.Point(6, 19)
        Me.cboPartners.Name = "cboPartners"
        Me.cboPartners.Size = New System.Drawing.Size(221, 21)
        Me.cboPartners.TabIndex = 4
        '
        'cboModules
        '
        Me.cboModules.FormattingEnabled = True
        Me.cboModules.Location = New System.Drawing.Point(6, 19)
        Me.cboModules.Name = "cboModules"
        Me.cboModules.Size = New System.Drawing.Size(221, 21)
        Me.cboModules.TabIndex = 5
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 262)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(532, 22)
        Me.StatusStrip1.TabIndex = 6
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Statusbar
        '
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(450, 17)
        Me.Statusbar.Spring = True
        Me.Statusbar.Text = "ss.Statusbar"
        Me.Statusbar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(0, 17)
        '
        'LastTime
        '
        Me.LastTime.Name = "LastTime"
        Me.LastTime.Size = New System.Drawing.Size(67, 17)
        Me.LastTime.Text = "ss.LastTime"
        Me.LastTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gbPartners
        '
        Me.gbPartners.Controls.Add(Me.cboPartners)
        Me.gbPartners.Location = New System.Drawing.Point(257, 24)
        Me.gbPartners.Name = "gbPartners"
        Me.gbPartners.Size = New System.Drawing.Size(244, 50)
        Me.gbPartners.TabIndex = 7
        Me.gbPartners.TabStop = False
        Me.gbPartners.Text = "Partners"
        '
        'gbModule
        '
        Me.gbModule.Controls.Add(Me.cboModules)
        Me.gbModule.Location = New System.Drawing.Point(257, 80)
        Me.gbModule.Name = "gbModule"
        Me.gbModule.Size = New System.Drawing.Size(244, 49)
        Me.gbModule.TabIndex = 8
        Me.gbModule.TabStop = False
        Me.gbModule.Text = "Modules"
        '
        'gbActivations
        '
        Me.gbActivations.Controls.Add(Me.cboCount)
        Me.gbActivations.Location = New System.Drawing.Point(257, 135)
        Me.gbActivations.Name = "gbActivations"
        Me.gbActivations.Size = New System.Drawing.Size(244, 49)
        Me.gbActivations.TabIndex = 10
        Me.gbActivations.TabStop = False
        Me.gbActivations.Text = "# of Activations"
        '
        'cboCount
        '
        Me.cboCount.FormattingEnabled = True
        Me.cboCount.Location = New System.Drawing.Point(6, 19)
        Me.cboCount.Name = "cboCount"
        Me.cboCount.Size = New System.Drawing.Size(53, 21)
        Me.cboCount.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 14)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(225, 220)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'btnAssign
        '
        Me.btnAssign.Location = New System.Drawing.Point(289, 199)
        Me.btnAssign.Name = "btnAssign"
        Me.btnAssign.Size = New System.Drawing.Size(75, 35)
        Me.btnAssign.TabIndex = 12
        Me.btnAssign.Text = "Assign"
        Me.btnAssign.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(409, 199)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 35)
        Me.btnClose.TabIndex = 13
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Location = New System.Drawing.Point(406, 9)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(37, 13)
        Me.lblMode.TabIndex = 14
        Me.lblMode.Text = "Mode:"
        '
        'lblModeText
        '
        Me.lblModeText.AutoSize = True
        Me.lblModeText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModeText.ForeColor = System.Drawing.Color.Red
        Me.lblModeText.Location = New System.Drawing.Point(449, 9)
        Me.lblModeText.Name = "lblModeText"
        Me.lblModeText.Size = New System.Drawing.Size(45, 13)
        Me.lblModeText.TabIndex = 15
        Me.lblModeText.Text = "Label1"
        '
        'frmIssuePartnerActivations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(532, 284)
        Me.Controls.Add(Me.lblModeText)
        Me.Controls.Add(Me.lblMode)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnAssign)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.gbActivations)
        Me.Controls.Add(Me.gbModule)
        Me.Controls.Add(Me.gbPartners)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmIssuePartnerActivations"
        Me.Text = "Issue Partner Activations"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.gbPartners.ResumeLayout(False)
        Me.gbModule.ResumeLayout(False)
        Me.gbActivations.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboPartners As Windows.Forms.ComboBox
    Friend WithEvents cboModules As Windows.Forms.ComboBox
    Friend WithEvents StatusStrip1 As Windows.Forms.StatusStrip
    Friend WithEvents Statusbar As Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LastTime As Windows.Forms.ToolStripStatusLabel
    Friend WithEvents gbPartners As Windows.Forms.GroupBox
    Friend WithEvents gbModule As Windows.Forms.GroupBox
    Friend WithEvents gbActivations As Windows.Forms.GroupBox
    Friend WithEvents cboCount As Windows.Forms.ComboBox
    Friend WithEvents PictureBox1 As Windows.Forms.PictureBox
    Friend WithEvents btnAssign As Windows.Forms.Button
    Friend WithEvents btnClose As Windows.Forms.Button
    Friend WithEvents lblMode As Label
    Friend WithEvents lblModeText As Label
End Class
