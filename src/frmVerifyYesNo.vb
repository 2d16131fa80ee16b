''' <summary>
''' Confirmation dialog whose bVerified field, read after it closes, is True only when YES was
''' typed.
''' </summary>
Public Class frmVerifyYesNo
    Public bVerified As Boolean = False

    Private Sub frmVerifyYesNo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        Me.BackColor = Color.White

    End Sub

    Private Sub btnConfirm_Click(sender As Object, e As EventArgs) Handles btnConfirm.Click
        ' UCase accepts any letter case, but surrounding spaces still fail the match.
        If UCase(Me.txtVerify.Text) = "YES" Then
            Me.bVerified = True
        End If
        Me.Close()
    End Sub

End Class
