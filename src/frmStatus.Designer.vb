<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmStatus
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblMaximumRecord = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDataType
        '
        Me.lblDataType.Location = New System.Drawing.Point(12, 12)
        Me.lblDataType.Name = "lblDataType"
        Me.lblDataType.Size = New System.Drawing.Size(360, 18)
        Me.lblDataType.TabIndex = 0
        '
        'MyProgressBar
        '
        Me.MyProgressBar.Location = New System.Drawing.Point(12, 36)
        Me.MyProgressBar.Name = "MyProgressBar"
        Me.MyProgressBar.Size = New System.Drawing.Size(360, 20)
        Me.MyProgressBar.TabIndex = 1
        '
        'CurrentRecordNumber
        '
        Me.CurrentRecordNumber.Location = New System.Drawing.Point(12, 64)
        Me.CurrentRecordNumber.Name = "CurrentRecordNumber"
        Me.CurrentRecordNumber.Size = New System.Drawing.Size(70, 18)
        Me.CurrentRecordNumber.TabIndex = 2
        Me.CurrentRecordNumber.Text = "0"
        Me.CurrentRecordNumber.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(86, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(22, 18)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "of"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMaximumRecord
        '
        Me.lblMaximumRecord.Location = New System.Drawing.Point(112, 64)
        Me.lblMaximumRecord.Name = "lblMaximumRecord"
        Me.lblMaximumRecord.Size = New System.Drawing.Size(70, 18)
        Me.lblMaximumRecord.TabIndex = 4
        Me.lblMaximumRecord.Text = "0"
        Me.lblMaximumRecord.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(297, 62)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 97)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblMaximumRecord)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CurrentRecordNumber)
        Me.Controls.Add(Me.MyProgressBar)
        Me.Controls.Add(Me.lblDataType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStatus"
        Me.Text = "Status"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblDataType As System.Windows.Forms.Label
    Friend WithEvents MyProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents CurrentRecordNumber As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblMaximumRecord As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
