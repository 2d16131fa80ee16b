''' <summary>
''' Simple progress window: what is loading, a progress bar with a record counter, and a Cancel
''' button that loops poll through getIsCanceled.
''' </summary>
Public Class frmStatus
    Private bIsCanceled As Boolean = False

    Private Sub frmStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        Me.BackColor = Color.White

    End Sub

    Public Function getIsCanceled() As Boolean
        Return bIsCanceled
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        bIsCanceled = True
    End Sub
End Class
