<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCYTEZAImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCYTEZAImport))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cboPartnerDatabase = New System.Windows.Forms.ComboBox
        Me.rbPartner = New System.Windows.Forms.RadioButton
        Me.btnDevice = New System.Windows.Forms.Button
        Me.txtFileLocation = New System.Windows.Forms.TextBox
        Me.cbQBooks = New System.Windows.Forms.ComboBox
        Me.rbQBooks = New System.Windows.Forms.RadioButton
        Me.rbFile = New System.Windows.Forms.RadioButton
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.BtnImport = New System.Windows.Forms.Button
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel
        Me.GroupBox1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboPartnerDatabase)
        Me.GroupBox1.Controls.Add(Me.rbPartner)
        Me.GroupBox1.Controls.Add(Me.btnDevice)
        Me.GroupBox1.Controls.Add(Me.txtFileLocation)
        Me.GroupBox1.Controls.Add(Me.cbQBooks)
        Me.GroupBox1.Controls.Add(Me.rbQBooks)
        Me.GroupBox1.Controls.Add(Me.rbFile)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(576, 158)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Source For Import"
        '
        'cboPartnerDatabase
        '
        Me.cboPartnerDatabase.FormattingEnabled = True
        Me.cboPartnerDatabase.Location = New System.Drawing.Point(162, 116)
        Me.cboPartnerDatabase.Name = "cboPartnerDatabase"
        Me.cboPartnerDatabase.Size = New System.Drawing.Size(404, 21)
        Me.cboPartnerDatabase.TabIndex = 44
        '
        'rbPartner
        '
        Me.rbPartner.AutoSize = True
        Me.rbPartner.Location = New System.Drawing.Point(18, 120)
        Me.rbPartner.Name = "rbPartner"
        Me.rbPartner.Size = New System.Drawing.Size(134, 17)
        Me.rbPartner.TabIndex = 5
        Me.rbPartner.Text = "From Partner Database"
        Me.rbPartner.UseVisualStyleBackColor = True
        '
        'btnDevice
        '
        Me.btnDevice.Location = New System.Drawing.Point(521, 40)
        Me.btnDevice.Name = "btnDevice"
        Me.btnDevice.Size = New System.Drawing.Size(45, 23)
        Me.btnDevice.TabIndex = 4
        Me.btnDevice.Text = "..."
        Me.btnDevice.UseVisualStyleBackColor = True
        '
        'txtFileLocation
        '
        Me.txtFileLocation.Location = New System.Drawing.Point(162, 40)
        Me.txtFileLocation.Name = "txtFileLocation"
        Me.txtFileLocation.Size = New System.Drawing.Size(353, 20)
        Me.txtFileLocation.TabIndex = 3
        '
        'cbQBooks
        '
        Me.cbQBooks.FormattingEnabled = True
        Me.cbQBooks.Location = New System.Drawing.Point(162, 79)
        Me.cbQBooks.Name = "cbQBooks"
        Me.cbQBooks.Size = New System.Drawing.Size(404, 21)
        Me.cbQBooks.TabIndex = 2
        '
        'rbQBooks
        '
        Me.rbQBooks.AutoSize = True
        Me.rbQBooks.Checked = True
        Me.rbQBooks.Location = New System.Drawing.Point(18, 79)
        Me.rbQBooks.Name = "rbQBooks"
        Me.rbQBooks.Size = New System.Drawing.Size(109, 17)
        Me.rbQBooks.TabIndex = 1
        Me.rbQBooks.TabStop = True
        Me.rbQBooks.Text = "From QuickBooks"
        Me.rbQBooks.UseVisualStyleBackColor = True
        '
        'rbFile
        '
        Me.rbFile.AutoSize = True
        Me.rbFile.Location = New System.Drawing.Point(18, 40)
        Me.rbFile.Name = "rbFile"
        Me.rbFile.Size = New System.Drawing.Size(64, 17)
        Me.rbFile.TabIndex = 0
        Me.rbFile.Text = "From file"
        Me.rbFile.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'BtnImport
        '
        Me.BtnImport.Location = New System.Drawing.Point(261, 186)
        Me.BtnImport.Name = "BtnImport"
        Me.BtnImport.Size = New System.Drawing.Size(75, 23)
        Me.BtnImport.TabIndex = 1
        Me.BtnImport.Text = "Import"
        Me.BtnImport.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 229)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(603, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Statusbar
        '
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(521, 17)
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
        'FrmCYTEZAImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(603, 251)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.BtnImport)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmCYTEZAImport"
        Me.Text = "Import Model Data"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnDevice As System.Windows.Forms.Button
    Friend WithEvents txtFileLocation As System.Windows.Forms.TextBox
    Friend WithEvents cbQBooks As System.Windows.Forms.ComboBox
    Friend WithEvents rbQBooks As System.Windows.Forms.RadioButton
    Friend WithEvents rbFile As System.Windows.Forms.RadioButton
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents BtnImport As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Statusbar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LastTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents rbPartner As System.Windows.Forms.RadioButton
    Friend WithEvents cboPartnerDatabase As ComboBox
End Class
