<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompanySelect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCompanySelect))
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.dgSelect = New System.Windows.Forms.DataGridView()
        Me.CompanyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CustomerId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Location = New System.Drawing.Point(29, 24)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(129, 13)
        Me.lblSelect.TabIndex = 2
        Me.lblSelect.Text = "Please select if this is You"
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(97, 171)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(75, 23)
        Me.btnSelect.TabIndex = 3
        Me.btnSelect.Text = "Select"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'dgSelect
        '
        Me.dgSelect.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgSelect.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CompanyName, Me.CustomerId})
        Me.dgSelect.Location = New System.Drawing.Point(32, 41)
        Me.dgSelect.Name = "dgSelect"
        Me.dgSelect.Size = New System.Drawing.Size(200, 124)
        Me.dgSelect.TabIndex = 4
        '
        'CompanyName
        '
        Me.CompanyName.HeaderText = "CompanyName"
        Me.CompanyName.Name = "CompanyName"
        '
        'CustomerId
        '
        Me.CustomerId.HeaderText = "CustomerId"
        Me.CustomerId.Name = "CustomerId"
        '
        'frmCompanySelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(265, 227)
        Me.Controls.Add(Me.dgSelect)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.lblSelect)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCompanySelect"
        CType(Me.dgSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblSelect As Label
    Friend WithEvents btnSelect As Button
    Friend WithEvents dgSelect As DataGridView
    Friend WithEvents CompanyName As DataGridViewTextBoxColumn
    Friend WithEvents CustomerId As DataGridViewTextBoxColumn
End Class
