<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAccountDups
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAccountDups))
        Me.dgDups = New System.Windows.Forms.DataGridView()
        Me.AccountName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParentRefFullName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AccountType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Descr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AccountListId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DupIssue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AccountNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.lblDuptype = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ckAccountNumberSettings = New System.Windows.Forms.CheckBox()
        CType(Me.dgDups, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgDups
        '
        Me.dgDups.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgDups.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.AccountName, Me.ParentRefFullName, Me.AccountType, Me.Descr, Me.AccountListId, Me.DupIssue, Me.AccountNum})
        Me.dgDups.Location = New System.Drawing.Point(12, 94)
        Me.dgDups.Name = "dgDups"
        Me.dgDups.Size = New System.Drawing.Size(924, 290)
        Me.dgDups.TabIndex = 0
        '
        'AccountName
        '
        Me.AccountName.HeaderText = "Account Name"
        Me.AccountName.Name = "AccountName"
        Me.AccountName.Width = 175
        '
        'ParentRefFullName
        '
        Me.ParentRefFullName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ParentRefFullName.HeaderText = "Parent Name"
        Me.ParentRefFullName.Name = "ParentRefFullName"
        '
        'AccountType
        '
        Me.AccountType.HeaderText = "Account Type"
        Me.AccountType.Name = "AccountType"
        '
        'Descr
        '
        Me.Descr.HeaderText = "Description"
        Me.Descr.Name = "Descr"
        Me.Descr.Width = 200
        '
        'AccountListId
        '
        Me.AccountListId.HeaderText = "AccountListId"
        Me.AccountListId.Name = "AccountListId"
        Me.AccountListId.Width = 125
        '
        'DupIssue
        '
        Me.DupIssue.HeaderText = "Issue"
        Me.DupIssue.Name = "DupIssue"
        Me.DupIssue.Visible = False
        '
        'AccountNum
        '
        Me.AccountNum.HeaderText = "Account Num"
        Me.AccountNum.Name = "AccountNum"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(421, 455)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.ForeColor = System.Drawing.Color.Black
        Me.TextBox1.Location = New System.Drawing.Point(12, 401)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(924, 48)
        Me.TextBox1.TabIndex = 3
        Me.TextBox1.Text = resources.GetString("TextBox1.Text")
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2.ForeColor = System.Drawing.Color.Red
        Me.TextBox2.Location = New System.Drawing.Point(12, 11)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(716, 66)
        Me.TextBox2.TabIndex = 4
        Me.TextBox2.Text = "Oops. We found an issue in your chart of accounts that is going to prevent us fro" &
    "m continuing until it is resolved.  Please edit your chart of accounts and run t" &
    "his again to see if it is corrected"
        '
        'lblDuptype
        '
        Me.lblDuptype.AutoSize = True
        Me.lblDuptype.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDuptype.ForeColor = System.Drawing.Color.Red
        Me.lblDuptype.Location = New System.Drawing.Point(859, 11)
        Me.lblDuptype.Name = "lblDuptype"
        Me.lblDuptype.Size = New System.Drawing.Size(45, 15)
        Me.lblDuptype.TabIndex = 5
        Me.lblDuptype.Text = "Label1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(738, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 15)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Report Type setting:"
        '
        'ckAccountNumberSettings
        '
        Me.ckAccountNumberSettings.AutoSize = True
        Me.ckAccountNumberSettings.Enabled = False
        Me.ckAccountNumberSettings.Location = New System.Drawing.Point(741, 45)
        Me.ckAccountNumberSettings.Name = "ckAccountNumberSettings"
        Me.ckAccountNumberSettings.Size = New System.Drawing.Size(152, 17)
        Me.ckAccountNumberSettings.TabIndex = 7
        Me.ckAccountNumberSettings.Text = "Is Using Account Numbers"
        Me.ckAccountNumberSettings.UseVisualStyleBackColor = True
        '
        'frmAccountDups
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(970, 490)
        Me.Controls.Add(Me.ckAccountNumberSettings)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblDuptype)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.dgDups)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAccountDups"
        Me.Text = "Duplicate Account Names Found"
        CType(Me.dgDups, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgDups As DataGridView
    Friend WithEvents btnClose As Button
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents AccountName As DataGridViewTextBoxColumn
    Friend WithEvents ParentRefFullName As DataGridViewTextBoxColumn
    Friend WithEvents AccountType As DataGridViewTextBoxColumn
    Friend WithEvents Descr As DataGridViewTextBoxColumn
    Friend WithEvents AccountListId As DataGridViewTextBoxColumn
    Friend WithEvents DupIssue As DataGridViewTextBoxColumn
    Friend WithEvents AccountNum As DataGridViewTextBoxColumn
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents lblDuptype As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents ckAccountNumberSettings As CheckBox
End Class
