''' <summary>
''' Asks for a password. strpwrd holds the typed text only after OK and stays empty on Cancel or
''' close, so the caller can check it afterwards.
''' </summary>
Public Class frmPassword
    Public strpwrd As String = ""

    Private Sub frmPassword_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        Me.BackColor = Color.White
        Me.AcceptButton = btnOk
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        strpwrd = txtPwrd.Text
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
