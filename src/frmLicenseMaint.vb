''' <summary>
''' Lets an operator view and change which modules are licensed to each of a customer's license
''' GUIDs. The customer drop-down drives the GUID grid. The grid's current row and the category
''' combo then drive two list boxes: modules not yet on that GUID, and modules already on it. Every
''' handler reruns the builders in that order, because each one reads the control the previous one
''' filled. Adding writes rows to tblCustomerLicenses and tblPartnerLicenses. Deleting removes the
''' customer row and stamps a deactivation date on the matching partner row.
''' </summary>
Public Class frmLicenseMaint
    ''' <summary>
    ''' Created in Load; every query on the form goes through it, so no builder may run before Load
    ''' assigns it.
    ''' </summary>
    Public License As LicenseManagement
    ''' <summary>
    ''' Cached from the grid's current row and overwritten by the builders and the Add and Delete
    ''' handlers, so it is only current right after one of them runs.
    ''' </summary>
    Dim selectedGUID As String = ""
    Dim selectedType As String = ""

    Private Sub frmLicenseMaint_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Name As String = My.Application.Info.ProductName.ToString()
        Me.CenterToScreen()
        Me.BackColor = Color.White
        dgCompany.RowHeadersVisible = False

        ' Must exist before the builders below, since each one queries through it.
        License = New LicenseManagement
        ' Order matters: the combo must be bound before the grid can read its SelectedValue, and
        ' the categories must be bound before buildLicenseOptions reads cboCategory.SelectedValue.
        BuildCompanyDropDown()
        BuildCustomerLicenses()
        buildcategorys()
        buildLicenseOptions()
        buildLicenseCompany()


    End Sub

    Private Sub buildcategorys()

        ' The single-letter Value is compared with m.category in buildLicenseOptions, and "O"
        ' switches that query to OEM modules.
        Dim categoryDict As New DataTable
        categoryDict.Columns.Add("Text", GetType(String))
        categoryDict.Columns.Add("Value", GetType(String))
        categoryDict.Rows.Add("Integration", "I")
        categoryDict.Rows.Add("Reports", "R")
        categoryDict.Rows.Add("OEM", "O")
        categoryDict.Rows.Add("Partner", "P")

        Me.cboCategory.DataSource = categoryDict
        Me.cboCategory.DisplayMember = "Text"
        Me.cboCategory.ValueMember = "Value"
        Me.cboCategory.SelectedIndex = 0

        ' Shows the DevMachine setting in the mode label.
        lblModeText.Text = My.Settings.DevMachine

    End Sub

    Private Sub BuildCompanyDropDown()
        Try
            ' The inner join limits the list to customers that have at least one license row;
            ' distinct collapses their many rows to one entry each.
            Dim sql As String = "Select distinct c.companyName, c.Customerid from tblCustomers c inner join [tblCustomerLicenses] l on l.Customerid = c.Customerid order by CompanyName"

            Dim dt As DataTable = License.getDtUsageData(sql, "")
            ' With no rows the combo stays unbound, so SelectedValue is Nothing and
            ' BuildCustomerLicenses does nothing.
            If dt.Rows.Count > 0 Then
                Me.cboCompany.DataSource = dt
                Me.cboCompany.ValueMember = "CustomerId"
                Me.cboCompany.DisplayMember = "CompanyName"
                Me.cboCompany.SelectedIndex = 0
            End If
        Catch ex As Exception
            writeOutToLog(ex, True, "Error loading tblCustomers")
        End Try

    End Sub

    Private Sub BuildCustomerLicenses()

        If cboCompany.SelectedValue IsNot Nothing AndAlso Not cboCompany.SelectedValue.ToString = Nothing Then
            Try
                ' Cleared first so that the counter i below matches the index of each newly added
                ' row.
                dgCompany.Rows.Clear()
                Dim i As Integer
                ' Only GUIDs of type C or F are listed for the chosen customer.
                Dim sql As String = "Select distinct QBCompanyName_machinename, licenseGuid, guidtype from tblCustomerLicenses where guidtype in ('C','F') and customerid = '" + ic(cboCompany.SelectedValue.ToString()) + "'"

                Dim dt As DataTable = License.getDtUsageData(sql, "")
                If dt.Rows.Count > 0 Then
                    For Each row In dt.Rows
                        dgCompany.Rows.Add()
                        dgCompany.Rows.Item(i).Cells("QBCompanyName_machinename").Value = row("QBCompanyName_machinename")
                        dgCompany.Rows.Item(i).Cells("LicenseGuid").Value = row("LicenseGuid")
                        dgCompany.Rows.Item(i).Cells("GuidType").Value = row("GuidType")
                        i = i + 1
                    Next
                End If
            Catch ex As Exception
                writeOutToLog(ex, True, "Error loading tblCustomers")
            End Try
        End If

    End Sub

    Private Sub buildLicenseOptions()
        Dim spot As String = ""
        Dim sql As String

        Try
            ' With no grid rows, spot stays empty and the type defaults to "C".
            If dgCompany.RowCount > 0 Then
                selectedType = CType(dgCompany.CurrentRow.Cells("GUIDType").Value, String)
                spot = "and l.licenseGUID = '" & ic(Convert.ToString(dgCompany.CurrentRow.Cells("LicenseGUID").Value)) & "' "
            Else
                selectedType = "C"
                spot = ""
            End If

            ' spot sits in the join's ON clause, so "l.licenseGUID is null" keeps only modules
            ' with no license row for that GUID. For example, if module 5 is already on the GUID
            ' it joins, gets a non-null GUID and drops out. Category O lists OEM modules whatever
            ' the type. Type C lists non-OEM modules of the category. Any other type also requires
            ' licensebyfile = 1.
            If cboCategory.SelectedValue.ToString = "O" Then
                sql = "select * from tblModuleNames m left join tblCustomerLicenses l on m.ModuleID = l.moduleID " & spot & "  where l.licenseGUID is null  and OemModule = 1 order by ModuleName"
            ElseIf selectedType = "C" Then
                sql = "select * from tblModuleNames m left join tblCustomerLicenses l on m.ModuleID = l.moduleID " & spot & "  where l.licenseGUID is null and m.category = '" & cboCategory.SelectedValue.ToString() & "' and OemModule = 0   order by ModuleName"      ' -- for company license level
            Else
                sql = "select * from tblModuleNames m left join tblCustomerLicenses l on m.ModuleID = l.moduleID " & spot & "  where l.licenseGUID is null and m.category = '" & cboCategory.SelectedValue.ToString() & "' and m.licensebyfile = 1 and OemModule = 0 order by ModuleName"
            End If

            ' The list is unbound before Items.Clear, because a list box's Items cannot be changed
            ' while a DataSource is set.
            Me.lbLicenseOptions.DataSource = Nothing
            Me.lbLicenseOptions.Items.Clear()

            Dim dt As DataTable = License.getDtUsageData(sql, "")
            If dt.Rows.Count > 0 Then
                Me.lbLicenseOptions.DataSource = dt
                Me.lbLicenseOptions.ValueMember = "Moduleid"
                Me.lbLicenseOptions.DisplayMember = "ModuleName"
            End If

            ' No module is preselected, so Add only acts on what the user picks.
            Me.lbLicenseOptions.SelectedIndex = -1
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in buildLicenseOptions")
        End Try

    End Sub

    Private Sub buildLicenseCompany()
        Me.lbLicenseCompany.DataSource = Nothing
        Me.lbLicenseCompany.Items.Clear()

        ' Nothing for an Integer is 0, so this test means the grid has at least one row.
        If Not dgCompany.RowCount = Nothing Then
            selectedGUID = CType(dgCompany.CurrentRow.Cells("LicenseGUID").Value, String)

            ' Putting the GUID in the inner join's ON clause returns only the modules licensed to
            ' that GUID.
            Dim sql As String = "select * from tblModuleNames m inner join tblCustomerLicenses l on m.ModuleID = l.moduleID and l.licenseGUID = '" & ic(selectedGUID) & "'   order by ModuleName"
            Try
                Dim dt As DataTable = License.getDtUsageData(sql, "")
                If dt.Rows.Count > 0 Then
                    For Each row In dt.Rows
                        Me.lbLicenseCompany.DataSource = dt
                        Me.lbLicenseCompany.ValueMember = "Moduleid"
                        Me.lbLicenseCompany.DisplayMember = "ModuleName"
                    Next
                End If

                Me.lbLicenseCompany.SelectedIndex = -1

            Catch ex As Exception
                writeOutToLog(ex, True, "Error in buildLicenseCompany")
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Clicking a row changes CurrentRow, so both module lists are rebuilt for the new GUID.
    ''' </summary>
    Private Sub dgCompany_Click(sender As Object, e As EventArgs) Handles dgCompany.Click
        'license GUID is the important thing here
        buildLicenseOptions()
        buildLicenseCompany()

    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim sql As String
        Dim partner As Integer = 0

        ' Read outside the Try, so a failure to convert the combo value is not caught by the
        ' handler's own Catch.
        Dim customerid As Integer = CType(Me.cboCompany.SelectedValue.ToString(), Integer)
        Dim companyName As String
        Try
            selectedGUID = dgCompany.CurrentRow.Cells("LicenseGUID").Value.ToString()
            selectedType = dgCompany.CurrentRow.Cells("GUIDType").Value.ToString()
            companyName = dgCompany.CurrentRow.Cells("QBCompanyName_machinename").Value.ToString()
            ' Company-level GUIDs shown as "C" are written as type "M" in the new rows.
            If selectedType = "C" Then selectedType = "M"

            ' The licence belongs to the selected customer's partner (a partner's own id), else to
            ' the admin machine's partner.
            partner = CInt(ExecuteSqlScalar(License.strLicenseServerdsn, "Select coalesce(partnerid, AssignedByPartnerID, @admin) from tblCustomers where customerid = @custid",
                                            New List(Of SqlClient.SqlParameter) From {New SqlClient.SqlParameter("@custid", customerid),
                                                New SqlClient.SqlParameter("@admin", License.getPartnerId(License.MachineGUID))}))

            ' Each selected module gets two inserts. An exception part way through leaves the
            ' earlier modules written and skips the rest, then logs it.
            For Each item As Object In Me.lbLicenseOptions.SelectedItems
                sql = "insert into tblCustomerlicenses (LicenseGuid,QBCompanyName_machinename,moduleID,GUIDType,Customerid,PartnerId)values('" & ic(selectedGUID) & "','" & ic(companyName) & "','" & ic(item("Moduleid").ToString()) & "','" & ic(selectedType) & "'," & customerid & "," & partner & ")"
                If GlobalVars.IsTesting Then writeOutToLog("frmLicenseMain_btnAdd_Click : " + sql)
                License.ExecuteNonQuerySql_dtUsage(sql)

                ' The partner row gets a fresh activation code from newid(), today's date as the
                ' activation date, and no deactivation date.
                sql = "insert into tblPartnerLicenses (partnerid,activationcode,moduleid,guidtype,customerid,licenseGuid,activationdate, deactivationdate,notes) values(" & partner & ", newid() ,'" & ic(item("Moduleid").ToString()) & "','" & ic(selectedType) & "'," & customerid & ",'" & ic(selectedGUID) & "', convert(Date,GETDATE()), null, 'Admin Generated')"
                License.ExecuteNonQuerySql_dtUsage(sql)
            Next
        Catch ex As Exception
            writeOutToLog(ex, True, "Error In btnAdd_Click")
        End Try

        ' Rebuilt even after a failure, so the lists show whatever was actually written.
        buildLicenseOptions()
        buildLicenseCompany()

    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim sql As String
        ' Parsed before the Try, as in btnAdd_Click.
        Dim customerid As Integer = CType(Me.cboCompany.SelectedValue.ToString(), Integer)

        Try
            selectedGUID = dgCompany.CurrentRow.Cells("LicenseGUID").Value
            selectedType = dgCompany.CurrentRow.Cells("GUIDType").Value

            ' Only modules selected in the assigned list are removed from the current grid row's
            ' GUID.
            For Each item As Object In Me.lbLicenseCompany.SelectedItems
                sql = "delete from tblCustomerlicenses where LicenseGUID = '" & ic(selectedGUID) & "' and moduleid = '" & ic(item("Moduleid").ToString()) & "'"
                If GlobalVars.IsTesting Then writeOutToLog("frmLicenseMain_btnDelete_Click : " + sql)
                License.ExecuteNonQuerySql_dtUsage(sql)

                ' The partner row is kept. Only rows still open (deactivationdate is null) are
                ' closed, so deleting again does not move an earlier deactivation date.
                sql = "update tblPartnerLicenses set deactivationdate = convert(Date,GETDATE()) where LicenseGuid = '" & ic(selectedGUID) & "' and moduleid = '" & ic(item("Moduleid").ToString()) & "' and customerid = " & customerid & " and deactivationdate is null"
                License.ExecuteNonQuerySql_dtUsage(sql)
            Next

        Catch ex As Exception
            writeOutToLog(ex, True, "Error in btnDelete_Click")
        End Try

        buildLicenseOptions()
        buildLicenseCompany()

    End Sub

    ''' <summary>
    ''' A new category changes which unassigned modules qualify; the assigned list is rebuilt as
    ''' well.
    ''' </summary>
    Private Sub cboCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCategory.SelectedIndexChanged
        buildLicenseOptions()
        buildLicenseCompany()
    End Sub


    ''' <summary>
    ''' SelectionChangeCommitted fires on user choice and not on the binding in
    ''' BuildCompanyDropDown. The grid is rebuilt first so the lists read the new customer's current
    ''' row.
    ''' </summary>
    Private Sub cboCompany_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboCompany.SelectionChangeCommitted
        BuildCustomerLicenses()
        buildLicenseOptions()
        buildLicenseCompany()
    End Sub

    Private Sub btAdd_Click(sender As Object, e As EventArgs) Handles btAdd.Click
        'get current values try adding the file
        Dim addQBFile As New frmQBMaintAdd(cboCompany.SelectedValue.ToString, cboCompany.Text)
        ' The dialog is modal, so the rebuild below runs after it closes and picks up any file row
        ' it added. It is disposed explicitly because a form shown with ShowDialog is not disposed
        ' on close.
        addQBFile.ShowDialog()
        addQBFile.Dispose()
        BuildCustomerLicenses()
        buildLicenseOptions()
        buildLicenseCompany()

    End Sub

    Private Sub cboCompany_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCompany.SelectedIndexChanged
    End Sub
End Class
