<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmConsultantMaint
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConsultantMaint))
        Me.dgCustomers = New System.Windows.Forms.DataGridView()
        Me.CompanyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CustomerId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Consultantid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.isConsult = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LastTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.cmdClose = New System.Windows.Forms.Button()
        CType(Me.dgCustomers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgCustomers
        '
        Me.dgCustomers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgCustomers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CompanyName, Me.CustomerId, Me.Consultantid, Me.isConsult})
        Me.dgCustomers.Location = New System.Drawing.Point(30, 26)
        Me.dgCustomers.Name = "dgCustomers"
        Me.dgCustomers.Size = New System.Drawing.Size(471, 358)
        Me.dgCustomers.TabIndex = 0
        '
        'CompanyName
        '
        Me.CompanyName.FillWeight = 300.0!
        Me.CompanyName.HeaderText = "Customer Name"
        Me.CompanyName.Name = "CompanyName"
        Me.CompanyName.ReadOnly = True
        Me.CompanyName.Width = 300
        '
        'CustomerId
        '
        Me.CustomerId.HeaderText = "Customerid"
        Me.CustomerId.Name = "CustomerId"
        Me.CustomerId.ReadOnly = True
        Me.CustomerId.Visible = False
        '
        'Consultantid
        '
        Me.Consultantid.HeaderText = "Consultantid"
        Me.Consultantid.Name = "Consultantid"
        Me.Consultantid.ReadOnly = True
        Me.Consultantid.Visible = False
        '
        'isConsult
        '
        Me.isConsult.HeaderText = "Is Consultant"
        Me.isConsult.Name = "isConsult"
        Me.isConsult.ReadOnly = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.LastTime})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 428)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(532, 22)
        Me.StatusStrip1.TabIndex = 4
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
        'LastTime
        '
        Me.LastTime.Name = "LastTime"
        Me.LastTime.Size = New System.Drawing.Size(67, 17)
        Me.LastTime.Text = "ss.LastTime"
        Me.LastTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(231, 402)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'frmConsultantMaint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(532, 450)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.dgCustomers)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConsultantMaint"
        Me.Text = "Consultant Maintenance Form"
        CType(Me.dgCustomers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgCustomers As DataGridView
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents Statusbar As ToolStripStatusLabel
    Friend WithEvents LastTime As ToolStripStatusLabel
    Friend WithEvents CompanyName As DataGridViewTextBoxColumn
    Friend WithEvents CustomerId As DataGridViewTextBoxColumn
    Friend WithEvents Consultantid As DataGridViewTextBoxColumn
    Friend WithEvents isConsult As DataGridViewCheckBoxColumn
    Friend WithEvents cmdClose As Button
End Class
