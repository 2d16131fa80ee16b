''' <summary>
''' Marks this computer's licence row (GUIDType C) as being transferred, so frmLicenseReg can import
''' it on another computer. btransferred tells the caller to close the application.
''' </summary>
Public Class frmLicenseTransfer
    Public btransferred As Boolean = False

    Private Sub frmLicenseTransfer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        Me.BackColor = Color.White
        lblLicense.Text = "License: " & License.MachineGUID
    End Sub

    Private Sub btnTransfer_Click(sender As Object, e As EventArgs) Handles btnTransfer.Click
        Try
            Dim iRows As Integer = ExecuteNonQuery(License.strLicenseServerdsn, "Update tblCustomerLicenses set isBeingTransferred = 1 where LicenseGuid = @guid and GUIDType = 'C'",
                                                   New List(Of SqlClient.SqlParameter) From {New SqlClient.SqlParameter("@guid", License.MachineGUID)})
            If iRows = 1 Then
                btransferred = True
                writeOutToLog("License marked for transfer: " & License.MachineGUID)
                Me.Close()
            Else
                MsgBox("This computer's license was not found on the license server.", MsgBoxStyle.Exclamation)
            End If
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in frmLicenseTransfer btnTransfer_Click")
        End Try
    End Sub
End Class
