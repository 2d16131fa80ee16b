<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIssuePoolActivations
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIssuePoolActivations))
        Me.lblModeText = New System.Windows.Forms.Label()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnAssign = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.gbActivations = New System.Windows.Forms.GroupBox()
        Me.cboCount = New System.Windows.Forms.ComboBox()
        Me.gbModule = New System.Windows.Forms.GroupBox()
        Me.cboModules = New System.Windows.Forms.ComboBox()
        Me.gbPartners = New System.Windows.Forms.GroupBox()
        Me.cboPartners = New System.Windows.Forms.ComboBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.gbPool = New System.Windows.Forms.GroupBox()
        Me.lblLicAvailable = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbActivations.SuspendLayout()
        Me.gbModule.SuspendLayout()
        Me.gbPartners.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.gbPool.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblModeText
        '
        Me.lblModeText.AutoSize = True
        Me.lblModeText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModeText.ForeColor = System.Drawing.Color.Red
        Me.lblModeText.Location = New System.Drawing.Point(426, 3)
        Me.lblModeText.Name = "lblModeText"
        Me.lblModeText.Size = New System.Drawing.Size(45, 13)
        Me.lblModeText.TabIndex = 23
        Me.lblModeText.Text = "Label1"
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Location = New System.Drawing.Point(383, 3)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(37, 13)
        Me.lblMode.TabIndex = 22
        Me.lblMode.Text = "Mode:"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(386, 203)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 35)
        Me.btnClose.TabIndex = 21
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnAssign
        '
        Me.btnAssign.Location = New System.Drawing.Point(257, 203)
        Me.btnAssign.Name = "btnAssign"
        Me.btnAssign.Size = New System.Drawing.Size(75, 35)
        Me.btnAssign.TabIndex = 20
        Me.btnAssign.Text = "Assign"
        Me.btnAssign.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 18)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(225, 220)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 19
        Me.PictureBox1.TabStop = False
        '
        'gbActivations
        '
        Me.gbActivations.Controls.Add(Me.cboCount)
        Me.gbActivations.Location = New System.Drawing.Point(251, 127)
        Me.gbActivations.Name = "gbActivations"
        Me.gbActivations.Size = New System.Drawing.Size(115, 49)
        Me.gbActivations.TabIndex = 18
        Me.gbActivations.TabStop = False
        Me.gbActivations.Text = "# to Activate"
        '
        'cboCount
        '
        Me.cboCount.FormattingEnabled = True
        Me.cboCount.Location = New System.Drawing.Point(19, 22)
        Me.cboCount.Name = "cboCount"
        Me.cboCount.Size = New System.Drawing.Size(53, 21)
        Me.cboCount.TabIndex = 0
        '
        'gbModule
        '
        Me.gbModule.Controls.Add(Me.cboModules)
        Me.gbModule.Location = New System.Drawing.Point(245, 72)
        Me.gbModule.Name = "gbModule"
        Me.gbModule.Size = New System.Drawing.Size(244, 49)
        Me.gbModule.TabIndex = 17
        Me.gbModule.TabStop = False
        Me.gbModule.Text = "Modules"
        '
        'cboModules
        '
        Me.cboModules.FormattingEnabled = True
        Me.cboModules.Location = New System.Drawing.Point(6, 19)
        Me.cboModules.Name = "cboModules"
        Me.cboModules.Size = New System.Drawing.Size(221, 21)
        Me.cboModules.TabIndex = 5
        '
        'gbPartners
        '
        Me.gbPartners.Controls.Add(Me.cboPartners)
        Me.gbPartners.Location = New System.Drawing.Point(245, 16)
        Me.gbPartners.Name = "gbPartners"
        Me.gbPartners.Size = New System.Drawing.Size(244, 50)
        Me.gbPartners.TabIndex = 16
        Me.gbPartners.TabStop = False
        Me.gbPartners.Text = "Partners"
        '
        'cboPartners
        '
        Me.cboPartners.FormattingEnabled = True
        Me.cboPartners.Location = New System.Drawing.Point(6, 19)
        Me.cboPartners.Name = "cboPartners"
        Me.cboPartners.Size = New System.Drawing.Size(221, 21)
        Me.cboPartners.TabIndex = 4
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 280)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(501, 22)
        Me.StatusStrip1.TabIndex = 24
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Statusbar
        '
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(419, 17)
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
        'gbPool
        '
        Me.gbPool.Controls.Add(Me.lblLicAvailable)
        Me.gbPool.Location = New System.Drawing.Point(374, 127)
        Me.gbPool.Name = "gbPool"
        Me.gbPool.Size = New System.Drawing.Size(115, 49)
        Me.gbPool.TabIndex = 25
        Me.gbPool.TabStop = False
        Me.gbPool.Text = "Licenses Available"
        '
        'lblLicAvailable
        '
        Me.lblLicAvailable.AutoSize = True
        Me.lblLicAvailable.Location = New System.Drawing.Point(31, 25)
        Me.lblLicAvailable.Name = "lblLicAvailable"
        Me.lblLicAvailable.Size = New System.Drawing.Size(39, 13)
        Me.lblLicAvailable.TabIndex = 0
        Me.lblLicAvailable.Text = "Label1"
        '
        'frmIssuePoolActivations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(501, 302)
        Me.Controls.Add(Me.gbPool)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.lblModeText)
        Me.Controls.Add(Me.lblMode)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnAssign)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.gbActivations)
        Me.Controls.Add(Me.gbModule)
        Me.Controls.Add(Me.gbPartners)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmIssuePoolActivations"
        Me.Text = "Issue Pool Activations"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbActivations.ResumeLayout(False)
        Me.gbModule.ResumeLayout(False)
        Me.gbPartners.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.gbPool.ResumeLayout(False)
        Me.gbPool.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblModeText As Label
    Friend WithEvents lblMode As Label
    Friend WithEvents btnClose As Button
    Friend WithEvents btnAssign As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents gbActivations As GroupBox
    Friend WithEvents cboCount As ComboBox
    Friend WithEvents gbModule As GroupBox
    Friend WithEvents cboModules As ComboBox
    Friend WithEvents gbPartners As GroupBox
    Friend WithEvents cboPartners As ComboBox
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents Statusbar As ToolStripStatusLabel
    Friend WithEvents LastTime As ToolStripStatusLabel
    Friend WithEvents gbPool As GroupBox
    Friend WithEvents lblLicAvailable As Label
End Class
