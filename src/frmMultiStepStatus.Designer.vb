<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMultiStepStatus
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
        Me.lblDataType = New System.Windows.Forms.Label()
        Me.MyProgressBar = New System.Windows.Forms.ProgressBar()
        Me.CurrentRecordNumber = New System.Windows.Forms.Label()
        Me.lblOF = New System.Windows.Forms.Label()
        Me.lblMaximumRecord = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.dgSteps = New System.Windows.Forms.DataGridView()
        Me.StepName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StepStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgSteps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgSteps
        '
        Me.dgSteps.AllowUserToAddRows = False
        Me.dgSteps.AllowUserToDeleteRows = False
        Me.dgSteps.AllowUserToResizeRows = False
        Me.dgSteps.BackgroundColor = System.Drawing.Color.White
        Me.dgSteps.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgSteps.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.StepName, Me.StepStatus})
        Me.dgSteps.Location = New System.Drawing.Point(12, 12)
        Me.dgSteps.Name = "dgSteps"
        Me.dgSteps.ReadOnly = True
        Me.dgSteps.RowHeadersVisible = False
        Me.dgSteps.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgSteps.Size = New System.Drawing.Size(460, 180)
        Me.dgSteps.TabIndex = 0
        '
        'StepName
        '
        Me.StepName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.StepName.HeaderText = "Step"
        Me.StepName.Name = "StepName"
        Me.StepName.ReadOnly = True
        Me.StepName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'StepStatus
        '
        Me.StepStatus.HeaderText = "Status"
        Me.StepStatus.Name = "StepStatus"
        Me.StepStatus.ReadOnly = True
        Me.StepStatus.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.StepStatus.Width = 110
        '
        'lblDataType
        '
        Me.lblDataType.Location = New System.Drawing.Point(12, 202)
        Me.lblDataType.Name = "lblDataType"
        Me.lblDataType.Size = New System.Drawing.Size(460, 18)
        Me.lblDataType.TabIndex = 1
        '
        'MyProgressBar
        '
        Me.MyProgressBar.Location = New System.Drawing.Point(12, 224)
        Me.MyProgressBar.Name = "MyProgressBar"
        Me.MyProgressBar.Size = New System.Drawing.Size(460, 20)
        Me.MyProgressBar.TabIndex = 2
        '
        'CurrentRecordNumber
        '
        Me.CurrentRecordNumber.Location = New System.Drawing.Point(12, 252)
        Me.CurrentRecordNumber.Name = "CurrentRecordNumber"
        Me.CurrentRecordNumber.Size = New System.Drawing.Size(70, 18)
        Me.CurrentRecordNumber.TabIndex = 3
        Me.CurrentRecordNumber.Text = "0"
        Me.CurrentRecordNumber.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblOF
        '
        Me.lblOF.Location = New System.Drawing.Point(86, 252)
        Me.lblOF.Name = "lblOF"
        Me.lblOF.Size = New System.Drawing.Size(22, 18)
        Me.lblOF.TabIndex = 4
        Me.lblOF.Text = "of"
        Me.lblOF.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblOF.Visible = False
        '
        'lblMaximumRecord
        '
        Me.lblMaximumRecord.Location = New System.Drawing.Point(112, 252)
        Me.lblMaximumRecord.Name = "lblMaximumRecord"
        Me.lblMaximumRecord.Size = New System.Drawing.Size(70, 18)
        Me.lblMaximumRecord.TabIndex = 5
        Me.lblMaximumRecord.Text = "0"
        Me.lblMaximumRecord.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblMaximumRecord.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(397, 250)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmMultiStepStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 285)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblMaximumRecord)
        Me.Controls.Add(Me.lblOF)
        Me.Controls.Add(Me.CurrentRecordNumber)
        Me.Controls.Add(Me.MyProgressBar)
        Me.Controls.Add(Me.lblDataType)
        Me.Controls.Add(Me.dgSteps)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMultiStepStatus"
        Me.Text = "Progress"
        CType(Me.dgSteps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblDataType As System.Windows.Forms.Label
    Friend WithEvents MyProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents CurrentRecordNumber As System.Windows.Forms.Label
    Friend WithEvents lblOF As System.Windows.Forms.Label
    Friend WithEvents lblMaximumRecord As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents dgSteps As System.Windows.Forms.DataGridView
    Friend WithEvents StepName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StepStatus As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
