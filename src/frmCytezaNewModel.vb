''' <summary>
''' Shows a centred white notice window that closes on a click on the form, its picture, either
''' label or the close button, while the link opens a help page in the default browser. The checkbox
''' mirrors the machine-level HideNewModel setting: GetSysParm loads it when the form opens, and
''' UpdateSysParms writes it back on every change.
''' </summary>
Public Class frmCytezaNewModel
    Private Sub frmCytezaNewModel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strProduct As String = My.Application.Info.ProductName.ToString
        Me.CenterToScreen()
        Me.BackColor = System.Drawing.Color.White
        ' Setting Checked here raises CheckedChanged only when the stored value is true, so
        ' UpdateSysParms then rewrites that same value during load.
        chkShowform.Checked = GetSysParm("HideNewModel", "MACHINE", False, False).ToString
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    Private Sub frmCytezaNewModel_Clickonform(sender As Object, e As EventArgs) Handles MyBase.Click
        Me.Close()
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Me.Close()
    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click
        Me.Close()
    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Process.Start("https://www.helpvideos.example/cyteza-help-videos.html")
    End Sub

    Private Sub chkShowform_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowform.CheckedChanged
        ' The argument order differs from the read in the load handler: GetSysParm takes key then
        ' scope, while UpdateSysParms takes scope then key.
        UpdateSysParms("MACHINE", "HideNewModel", Me.chkShowform.Checked, "")
    End Sub
End Class
