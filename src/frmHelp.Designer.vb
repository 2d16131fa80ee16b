<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHelp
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHelp))
        Me.pclogo = New System.Windows.Forms.PictureBox()
        Me.lblFieldName = New System.Windows.Forms.Label()
        Me.btnReview = New System.Windows.Forms.Button()
        Me.pcBlank = New System.Windows.Forms.RichTextBox()
        CType(Me.pclogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pclogo
        '
        Me.pclogo.Image = CType(resources.GetObject("pclogo.Image"), System.Drawing.Image)
        Me.pclogo.Location = New System.Drawing.Point(363, -2)
        Me.pclogo.Name = "pclogo"
        Me.pclogo.Size = New System.Drawing.Size(100, 50)
        Me.pclogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pclogo.TabIndex = 1
        Me.pclogo.TabStop = False
        Me.pclogo.Visible = False
        '
        'lblFieldName
        '
        Me.lblFieldName.AutoSize = True
        Me.lblFieldName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFieldName.Location = New System.Drawing.Point(12, 58)
        Me.lblFieldName.Name = "lblFieldName"
        Me.lblFieldName.Size = New System.Drawing.Size(84, 16)
        Me.lblFieldName.TabIndex = 2
        Me.lblFieldName.Text = "FieldName"
        '
        'btnReview
        '
        Me.btnReview.Location = New System.Drawing.Point(12, 12)
        Me.btnReview.Name = "btnReview"
        Me.btnReview.Size = New System.Drawing.Size(125, 23)
        Me.btnReview.TabIndex = 9
        Me.btnReview.Text = "Review Log File"
        Me.btnReview.UseVisualStyleBackColor = True
        '
        'pcBlank
        '
        Me.pcBlank.Location = New System.Drawing.Point(12, 89)
        Me.pcBlank.Name = "pcBlank"
        Me.pcBlank.Size = New System.Drawing.Size(481, 379)
        Me.pcBlank.TabIndex = 11
        Me.pcBlank.Text = ""
        Me.pcBlank.Visible = False
        '
        'frmHelp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(505, 480)
        Me.Controls.Add(Me.pcBlank)
        Me.Controls.Add(Me.btnReview)
        Me.Controls.Add(Me.lblFieldName)
        Me.Controls.Add(Me.pclogo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmHelp"
        Me.Text = "Help"
        CType(Me.pclogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pclogo As PictureBox
    Friend WithEvents lblFieldName As Label
    Friend WithEvents btnReview As Button
    Friend WithEvents pcBlank As RichTextBox
End Class
