<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQBOActivate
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQBOActivate))
    Me.cmdConnect_to_QBO = New System.Windows.Forms.Button()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.PictureBox1 = New System.Windows.Forms.PictureBox()
    Me.Label2 = New System.Windows.Forms.Label()
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'cmdConnect_to_QBO
    '
    Me.cmdConnect_to_QBO.Location = New System.Drawing.Point(493, 288)
    Me.cmdConnect_to_QBO.Name = "cmdConnect_to_QBO"
    Me.cmdConnect_to_QBO.Size = New System.Drawing.Size(149, 44)
    Me.cmdConnect_to_QBO.TabIndex = 1
    Me.cmdConnect_to_QBO.Text = "Authorize Now"
    Me.cmdConnect_to_QBO.UseVisualStyleBackColor = True
    '
    'Label1
    '
    Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(415, 168)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(326, 115)
    Me.Label1.TabIndex = 2
    Me.Label1.Text = "To complete activation you will need to login to your QuickBooks Online account a" &
    "nd grant permission for us to access your file.  To get started, press the author" &
    "ize now button"
    '
    'PictureBox1
    '
    Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
    Me.PictureBox1.Location = New System.Drawing.Point(13, 16)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(377, 377)
    Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
    Me.PictureBox1.TabIndex = 15
    Me.PictureBox1.TabStop = False
    '
    'Label2
    '
    Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold)
    Me.Label2.Location = New System.Drawing.Point(415, 55)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(313, 95)
    Me.Label2.TabIndex = 16
    Me.Label2.Text = "QuickBooks Online Company activation"
    Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'frmQBOActivate
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.White
    Me.ClientSize = New System.Drawing.Size(763, 413)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.PictureBox1)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.cmdConnect_to_QBO)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "frmQBOActivate"
    Me.Text = "Authorize New Company file"
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents cmdConnect_to_QBO As System.Windows.Forms.Button
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents PictureBox1 As PictureBox
  Friend WithEvents Label2 As Label
End Class
