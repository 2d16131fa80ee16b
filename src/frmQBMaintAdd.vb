' Lets the user attach a company-file GUID to one customer (id and name come from the constructor)
' under a module licensed by file. Load fills the module combo box, then a grid of file GUIDs seen
' on that customer's licensed machines that are not yet file licenses for the customer. Save
' inserts the selected grid row as a file license and rebuilds the grid. The License object is
' created in Load, so both build methods depend on Load running first.
Imports System.Data

Public Class frmQBMaintAdd
    Public License As LicenseManagement
    Dim strName As String
    Dim intId As Integer

    Sub New(ByVal pid As String, ByVal pName As String)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        strName = pName
        ' CInt throws here if pid is not numeric; intId is later concatenated into queries as a
        ' bare number.
        intId = CInt(pid)
    End Sub

    Private Sub frmLicenseMaintAdd_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Created here, before the build calls below, because both of them query through License.
        License = New LicenseManagement
        lblId.Text = intId.ToString
        lblName.Text = strName
        Dim strProductName As String = My.Application.Info.ProductName.ToString

        Me.CenterToScreen()
        Me.BackColor = Color.White
        dgLicenseGuid.RowHeadersVisible = False
        buildLicenseOptions()
        buildGUIDgrid(CStr(intId))
    End Sub

    Private Sub buildLicenseOptions()
        Try
            Dim strSQL As String = "select * from tblModuleNames  where licensebyfile = 1 order by ModuleName"

            ' DataSource is cleared first because Items.Clear cannot run while the combo box is
            ' bound.
            cbLicenses.DataSource = Nothing
            cbLicenses.Items.Clear()
            Dim dtUsage As DataTable = License.getDtUsageData(strSQL, "")
            If dtUsage.Rows.Count > 0 Then
                cbLicenses.DataSource = dtUsage
                ' Moduleid becomes SelectedValue, which btSave_Click writes as the ModuleID of the
                ' new license.
                cbLicenses.ValueMember = "Moduleid"
                cbLicenses.DisplayMember = "ModuleName"
            End If
            cbLicenses.SelectedIndex = 0
        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, True, "Error in buildLicenseOptions")
        End Try
    End Sub

    ''' <summary>
    ''' Machine licenses (GUIDType 'C') link the customer to tblaccess rows by machineGUID. The
    ''' WHERE on c.customerid keeps only rows where both joins matched. File GUIDs equal to
    ''' 'MACHINE', or already stored as 'F' licenses for this customer, are excluded.
    ''' </summary>
    Private Sub buildGUIDgrid(ByVal strID As String)
        Dim cntRows As Integer = 0
        Dim strSQL As String = ""
        Try
            strSQL = "select distinct a.activefileguid, a.companyname From tblaccess a " &
                    "Left outer join (Select * from tblcustomerlicenses where Guidtype = 'C' ) l On a.machineGUID = l.licenseGuid " &
                     "Left outer join tblcustomers c On l.customerid = c.customerid " &
                     "where c.customerid = " & strID & " and a.activefileguid <> 'MACHINE'  " &
                     "and a.ActiveFileGUID not in (select licenseGuid from tblcustomerlicenses where Guidtype = 'F' and customerid = " & strID & ") " &
                     " order  by a.companyname"

            If GlobalVars.IsTesting = True Then
                modStandardFunctions.writeOutToLog("frmQBMaintAdd_buildGUIDgrid : " & strSQL)
            End If

            Dim dt As DataTable = License.getDtUsageData(strSQL, "")
            ' Clearing before refilling keeps a rebuild after a save from duplicating rows.
            dgLicenseGuid.Rows.Clear()
            If dt.Rows.Count > 0 Then
                For Each dtr In dt.Rows
                    dgLicenseGuid.Rows.Add()
                    ' cntRows is the index of the row just added, which holds only because the
                    ' grid was emptied above.
                    dgLicenseGuid.Rows(cntRows).Cells("companyname").Value = dtr("companyname")
                    dgLicenseGuid.Rows(cntRows).Cells("activefileguid").Value = dtr("activefileguid")
                    cntRows += 1
                Next
            End If
        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, True, "Error in buildGUIDgrid")
        End Try

    End Sub

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        If dgLicenseGuid.RowCount <> 0 Then
            Dim strCoName As String
            Dim strSQL As String
            ' A blank or whitespace company name is stored as "Unknown".
            If Trim(dgLicenseGuid.CurrentRow.Cells("companyname").Value.ToString) = "" Then
                strCoName = "Unknown"
            Else
                strCoName = dgLicenseGuid.CurrentRow.Cells("companyname").Value.ToString
            End If
            Try
                ' GUIDType 'F' is the same type the grid query excludes, so the saved GUID drops
                ' out when the grid is rebuilt.
                strSQL = "insert into [tblCustomerLicenses] " &
                    "([LicenseGuid],[QBCompanyName_machinename],[GUIDType],[ModuleID],[Customerid]) " &
                    "values('" & modStandardFunctions.ic(dgLicenseGuid.CurrentRow.Cells("activefileguid").Value.ToString) & "','" & modStandardFunctions.ic(strCoName) & "','F','" &
                    cbLicenses.SelectedValue & "'," & intId & ")"
                If GlobalVars.IsTesting = True Then
                    modStandardFunctions.writeOutToLog("frmQBMaintAdd_btnAdd_Click : " & strSQL)
                End If
                License.ExecuteNonQuerySql_dtUsage(strSQL)

                ' Rebuilding removes the row just saved, so it cannot be added twice.
                buildGUIDgrid(CStr(intId))
            Catch ex As Exception
                modStandardFunctions.writeOutToLog(ex, True, "Error in btSave_Click")
            End Try

        End If

    End Sub


    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
