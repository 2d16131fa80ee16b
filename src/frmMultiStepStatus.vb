''' <summary>
''' Progress window for jobs run in steps: a grid of steps with their status, a progress bar with
''' a record counter for the step running, and a Cancel button that long loops poll through
''' getIsCanceled.
''' </summary>
Public Class frmMultiStepStatus
    ''' <summary>
    ''' While True, closing the window with a step not yet Complete asks first. Callers set it False
    ''' before closing the window themselves after an error.
    ''' </summary>
    Public bCheckForCloseMsg As Boolean = True
    Private bIsCanceled As Boolean = False

    Private Sub frmMultiStepStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        Me.BackColor = Color.White

    End Sub

    Public Sub AddStep(ByVal strStep As String)
        dgSteps.Rows.Add(strStep, "")
    End Sub

    ''' <summary>
    ''' Sets the status of every step added under this name, compared without regard to case. A name
    ''' never added changes nothing. Without a status the step is marked Complete.
    ''' </summary>
    Public Sub UpdateStepstatus(ByVal strStep As String, Optional ByVal strStatus As String = "Complete")
        For Each r As DataGridViewRow In dgSteps.Rows
            If String.Equals(CStr(r.Cells("StepName").Value), strStep, StringComparison.OrdinalIgnoreCase) Then
                r.Cells("StepStatus").Value = strStatus
            End If
        Next
    End Sub

    Public Function getIsCanceled() As Boolean
        Return bIsCanceled
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        bIsCanceled = True
    End Sub

    Private Sub frmMultiStepStatus_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not bCheckForCloseMsg OrElse e.CloseReason <> CloseReason.UserClosing Then Exit Sub

        For Each r As DataGridViewRow In dgSteps.Rows
            If Not String.Equals(CStr(r.Cells("StepStatus").Value), "Complete", StringComparison.OrdinalIgnoreCase) Then
                ' Closing while a step is unfinished cancels the job; answering No keeps the window.
                If MsgBox("The process has not finished. Do you want to cancel it?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.Text) = MsgBoxResult.Yes Then
                    bIsCanceled = True
                Else
                    e.Cancel = True
                End If
                Exit Sub
            End If
        Next
    End Sub
End Class
