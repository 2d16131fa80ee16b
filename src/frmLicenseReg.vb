Imports System.ComponentModel

''' <summary>
''' Registration dialog: callers can read LicenseOK, licenseCustomerid and strGuid after it closes,
''' and bisAdmin must be set before Save is clicked.
''' </summary>
Public Class frmLicenseReg
    Public License As LicenseManagement
    Public LicenseOK As Boolean = False
    Public licenseCustomerid As Integer = 0
    Public bisAdmin As Boolean = False
    Public strGuid As String = ""
    Private Sub frmLicenseReg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i As String
        i = My.Application.Info.ProductName.ToString
        CenterToScreen()
        Me.BackColor = Color.White
        UpdateStatus("Enter License Number to Register. ")
    End Sub

    ''' <summary>
    ''' A blank color shows black text; any other value is resolved through getColor. Each call also
    ''' stamps the current time beside the message.
    ''' </summary>
    Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            StatusBar.ForeColor = Color.Black
        Else
            StatusBar.ForeColor = getColor(strcolor)
        End If

        StatusBar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' see if we get a valid license back.
        If txtLicense.Text = "" Then
            UpdateStatus("License Number Cannot be Blank...", "Red")
            Exit Sub
        End If

        License = New LicenseManagement
        Try
            ' The entered text is the lookup key: zero rows means invalid, two or more is
            ' ambiguous and leaves the form open.
            Dim tbl As DataTable = License.getLicenseGUID(txtLicense.Text)

            If tbl.Rows.Count = 0 Then
                UpdateStatus("Invalid License Entered...", "Red")
                Exit Sub
            Else
                If tbl.Rows.Count > 1 Then
                    UpdateStatus("Multiple Licenses Returned... Contact Support", "Red")
                Else
                    ' Non-admin users need the row's isBeingTransferred to read exactly "True"; a
                    ' null or false value stops registration here.
                    If bisAdmin = False Then
                        For Each r In tbl.Rows
                            If r("isBeingTransferred").ToString <> "True" Then
                                UpdateStatus("License must first be transferred...", "Red")
                                Exit Sub
                            End If
                        Next
                    End If

                    ' The GUID is saved to the local machine parameters first, then the transfer
                    ' flag is cleared on the license server, with quotes doubled in the SQL
                    ' literal.
                    UpdateSysParms("MACHINE", "MACHINEGUID", txtLicense.Text)
                    ExecuteNonQuerySql_inMSSQL("Update tblCustomerLicenses set isBeingTransferred = null where licenseGuid = '" & txtLicense.Text.Replace("'", "''") & "' and GUIDType = 'C'", License.strLicenseServerdsn, True)

                    LicenseOK = True
                    ' If Customerid is null, CInt throws and the Catch logs it, leaving the form
                    ' open.
                    licenseCustomerid = CInt(tbl.Rows(0)("Customerid"))
                    strGuid = txtLicense.Text
                    btnSave.Enabled = False
                    GlobalVars.restartMe = True
                    Me.Close()
                End If
            End If

        Catch ex As Exception
            ' Any failure is logged and the form stays open for another attempt.
            writeOutToLog(ex, True, "Error in btnSave_Click")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmLicenseReg_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        ' Closing without a successful Save leaves LicenseOK False, so no restart is requested.
        If LicenseOK Then
            GlobalVars.restartMe = True
        End If
    End Sub
End Class
