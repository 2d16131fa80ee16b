''' <summary>
''' Error and warning dialog opened by writeOutToLog and showWarning: a heading, the message in
''' plain words, the technical details below, and an image the caller sets for errors or warnings.
''' </summary>
Public Class ErrorMessage

    Private Sub ErrorMessage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        Me.BackColor = Color.White

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
