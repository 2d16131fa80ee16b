''' <summary>
''' Lets the user assign licenses to a consultant and remove them, keeping each assignment as a row
''' in tblConsultants keyed by consultant id, partner id and license GUID. On load it fills the
''' consultant combo box, then two grids: licenses of the current partner not yet linked to the
''' selected consultant, and licenses already linked to that consultant. Each add or delete handler
''' runs SQL for the checked rows, or for all rows after confirmation, through
''' License.ExecuteNonQuerySql_dtUsage and then rebuilds both grids, so a license moves from one
''' grid to the other. Both grid builders stop early when no consultant is selected.
''' </summary>
Public Class frmConsultantLicenses

    ''' <summary>
    ''' Set when the form is constructed, so it is read from whatever License object exists before
    ''' the Load handler replaces it with a new LicenseManagement. The options query, every insert
    ''' and every delete use this partner id.
    ''' </summary>
    Dim iPartnerId As Integer = License.getPartnerId(License.MachineGUID)
    Private Sub frmConsultantMaint_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim PgmName = My.Application.Info.ProductName.ToString
        Me.CenterToScreen()
        BackColor = Color.White
        lblModeText.Text = MyMainForm.lblDevMode.Text
        dgLicenseOptions.RowHeadersVisible = False
        dglicenseCompany.RowHeadersVisible = False
        dgLicenseOptions.AllowUserToAddRows = False
        dglicenseCompany.AllowUserToAddRows = False
        ' Replaced before the builders below run, since all three query through
        ' License.getDtUsageData.
        License = New LicenseManagement
        ' The combo must be filled first, because both grid builders read
        ' cboConsultant.SelectedValue and show nothing when it is empty.
        BuildConsultantDropDown()
        buildLicenseOptions()
        buildLicenseCompanies()
        UpdateStatus("Select Rows to move by entering checks marks", "")
    End Sub

    Private Sub BuildConsultantDropDown()

        Try
            ' Lists only customers with a nonzero consultantid that were assigned by the
            ' customer's partner. Distinct drops repeated name and id pairs.
            Dim dcm_Tbl As DataTable = License.getDtUsageData("Select distinct companyName, c.consultantid from tblCustomers c where consultantid <> 0 and assignedbypartnerid = " & License.getCustomersPartnerId() & " order by CompanyName", "")

            ' Cleared first so that, when the query returns no rows, the combo has no source and
            ' SelectedValue is Nothing. The grid builders treat that as nothing to show.
            cboConsultant.DataSource = Nothing
            If dcm_Tbl.Rows.Count > 0 Then
                cboConsultant.DataSource = dcm_Tbl
                cboConsultant.ValueMember = "consultantid"
                cboConsultant.DisplayMember = "CompanyName"
                ' Setting the index in code does not raise SelectionChangeCommitted, so every
                ' caller rebuilds the grids itself afterwards.
                cboConsultant.SelectedIndex = 0
            End If

        Catch ex2 As Exception
            writeOutToLog(ex2, True, "Error loading tblCustomers")
        End Try
    End Sub
    Private Sub buildLicenseOptions()
        Dim RowNumber = 0
        Dim strSQl As String
        Try
            ' Cleared before the early exit so an old list never stays on screen when no
            ' consultant is selected.
            dgLicenseOptions.Rows.Clear()

            If cboConsultant.SelectedValue Is Nothing Then
                Exit Sub
            End If

            'this builds datasource for consultant
            strSQl = "  Select distinct tblCustomers.CompanyName as CustomerName,
                        QBCompanyName_machinename as Companyname, licenseGuid , case moduleid
                        when '15' then 'QuickBooks Online'
                        when '16' then 'CSV Update'
                        when '17' then 'Cyteza Mapping'
                        when '2' then 'QuickBooks Desktop'

                        else' invalid'
                        end as Licensetype,
						guidtype,
						moduleid
                        from tblCustomerLicenses
                        left outer join tblCustomers on tblCustomerLicenses.Customerid = tblCustomers.Customerid
                        where moduleid in ('15','16','17','2') and guidtype <> 'C' and moduleid not in ('PartnerMgt','C') and tblCustomerLicenses.partnerid = " & iPartnerId & " and licenseGuid
                        not in (Select licenseGuid from tblConsultants where consultantid = " & cboConsultant.SelectedValue & " " & " and tblCustomerLicenses.partnerid = " & iPartnerId & " )
                        order by tblCustomers.CompanyName, Licensetype"

            ' The query above returns this partner's licenses whose GUID is not yet in
            ' tblConsultants for the selected consultant, skipping guidtype 'C'. The CASE turns
            ' the module id into the text shown as Licensetype. The left join keeps licenses with
            ' no matching customer, and their CustomerName comes back as DBNull, which ToString
            ' shows as empty text.
            Dim dcm_Tbl As DataTable = License.getDtUsageData(strSQl, "")

            If dcm_Tbl Is Nothing Then
                Exit Sub
            End If

            If dcm_Tbl.Rows.Count > 0 Then

                ' Rows.Add appends to the grid cleared above, so RowNumber always equals the index
                ' of the row just added. For example, the third data row lands in grid row 2.
                For Each drcheck In dcm_Tbl.Rows()
                    dgLicenseOptions.Rows.Add()

                    dgLicenseOptions.Rows(RowNumber).Cells("CustomerName").Value = drcheck("CustomerName").ToString
                    dgLicenseOptions.Rows(RowNumber).Cells("CompanyName").Value = drcheck("CompanyName").ToString
                    dgLicenseOptions.Rows(RowNumber).Cells("Licensetype").Value = drcheck("Licensetype").ToString
                    dgLicenseOptions.Rows(RowNumber).Cells("licenseGuid").Value = drcheck("licenseGuid").ToString
                    RowNumber = RowNumber + 1
                Next

            End If
        Catch ex2 As Exception

            writeOutToLog(ex2, True, "Error in buildLicenseOptions")
        End Try


    End Sub

    Private Sub buildLicenseCompanies()
        Dim RowNumber = 0
        Dim strSQl As String

        dglicenseCompany.Rows.Clear()
        If cboConsultant.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' Unlike the options query, this one filters only by the selected consultant and not by
        ' partner.
        strSQl = "Select distinct  tblCustomers.CompanyName as CustomerName, QBCompanyName_machinename as CompanyName, licenseGuid ,
                    case moduleid
                        when '17' then 'Cyteza Mapping'
                        when '2' then 'QuickBooks Desktop'
                        when '15' then 'QuickBooks Online'
                        else' invalid'
                        end as Licensetype
                    from tblCustomerLicenses 
                    left outer join tblCustomers on tblCustomerLicenses.Customerid = tblCustomers.Customerid                    
                    where moduleid in ('15','16','17','2') and licenseGuid in (Select licenseGuid from tblConsultants where consultantid = " & cboConsultant.SelectedValue & ") 
                    order by tblCustomers.CompanyName, QBCompanyName_machinename"

        Try
            Dim dcm_Tbl As DataTable = License.getDtUsageData(strSQl, "")

            If dcm_Tbl.Rows.Count > 0 Then

                If dcm_Tbl.Rows.Count > 0 Then

                    ' Fills the four lc columns with the same index-tracking scheme as
                    ' buildLicenseOptions.
                    For Each drcheck In dcm_Tbl.Rows()
                        dglicenseCompany.Rows.Add()

                        dglicenseCompany.Rows(RowNumber).Cells("lcCustomerName").Value = drcheck("CustomerName").ToString
                        dglicenseCompany.Rows(RowNumber).Cells("lcCompanyName").Value = drcheck("CompanyName").ToString
                        dglicenseCompany.Rows(RowNumber).Cells("lcLicensetype").Value = drcheck("Licensetype").ToString
                        dglicenseCompany.Rows(RowNumber).Cells("lclicenseGuid").Value = drcheck("licenseGuid").ToString
                        RowNumber = RowNumber + 1
                    Next
                End If
            End If
        Catch ex2 As Exception
            writeOutToLog(ex2, True, "Error in buildLicenseCompanies")
        End Try

    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim strAddSql As String
        Dim RowNumber = 0

        Try
            ' Rows are addressed through RowNumber, which advances once per enumerated row, so it
            ' matches each row's index.
            For Each dr As Object In dgLicenseOptions.Rows

                ' Only rows whose chkAdd cell holds True are inserted.
                If dgLicenseOptions.Rows(RowNumber).Cells("chkAdd").Value = True Then

                    ' Doubling single quotes keeps the GUID inside its SQL string literal. The
                    ' consultant id and partner id go in unquoted, as numbers.
                    strAddSql = "insert into tblConsultants (Consultantid,partnerid, licenseGuid) values(" & Me.cboConsultant.SelectedValue & "," & iPartnerId & ",'" & Replace(CStr(dgLicenseOptions.Rows(RowNumber).Cells("LicenseGuid").Value), "'", "''") & "')"
                    If IsTesting Then
                        writeOutToLog("frmConsultantMain_btnAdd_Click : " & strAddSql)
                    End If

                    ' If this call throws, the Catch ends the loop and the checked rows after it
                    ' are not attempted.
                    License.ExecuteNonQuerySql_dtUsage(strAddSql)

                End If
                RowNumber = RowNumber + 1

            Next

        Catch ex2 As Exception
            writeOutToLog(ex2, True, "Error In btnAdd_Click")
        End Try

        ' Rebuilt outside the Try so the grids show whatever was written, even after an error.
        ' Inserted licenses drop out of the options grid and appear in the assigned grid.
        buildLicenseOptions()
        buildLicenseCompanies()

    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim strDelSql As String
        Dim RowNumber As Integer = 0
        Try

            For Each dr As Object In dglicenseCompany.Rows

                ' Same index tracking as btnAdd_Click, here reading the chkDel column of the
                ' assigned grid.
                If dglicenseCompany.Rows(RowNumber).Cells("chkDel").Value = True Then

                    ' The delete must match consultant, this form's partner id and the GUID
                    ' together. The GUID is quote-escaped as in the insert.
                    strDelSql = "Delete from tblConsultants  where Consultantid = " & Me.cboConsultant.SelectedValue & " And partnerid = " & iPartnerId & " and licenseguid = '" & Replace(CStr(dglicenseCompany.Rows(RowNumber).Cells("lcLicenseGuid").Value), "'", "''") & "'"
                    If IsTesting Then
                        writeOutToLog("frmConsultantMain_btnDelete_Click : " & strDelSql)
                    End If
                    License.ExecuteNonQuerySql_dtUsage(strDelSql)
                End If
                RowNumber = RowNumber + 1

            Next

        Catch ex As Exception
            writeOutToLog(ex, True, "Error In btnDelete_Click")

        End Try
        buildLicenseOptions()
        buildLicenseCompanies()
    End Sub

    ''' <summary>
    ''' An empty color string gives black text, and any other value is passed to getColor. The short
    ''' time of the update is written to LastTime.
    ''' </summary>
    Public Sub UpdateStatus(ByVal strNewStatus As String, Optional ByVal strcolor As String = "")
        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = getColor(strcolor)
        End If

        Statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub

    Private Sub btnAddDel_Click(sender As Object, e As EventArgs) Handles btnAddDel.Click
        ' Shown modally, so the rebuild below runs only after the maintenance form closes and is
        ' disposed.
        Dim frm = New frmConsultantMaint

        frm.ShowDialog()
        frm.Dispose()
        ' The combo is refilled before the grids because they depend on its selection, which this
        ' resets to the first consultant.
        BuildConsultantDropDown()
        buildLicenseOptions()
        buildLicenseCompanies()

    End Sub
    ''' <summary>
    ''' Raised only by a user's choice, not by the selection set in BuildConsultantDropDown. So this
    ''' is where picking a consultant refreshes both grids.
    ''' </summary>
    Private Sub cboConsultant_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboConsultant.SelectionChangeCommitted
        buildLicenseOptions()
        buildLicenseCompanies()
    End Sub

    Private Sub btnAddAll_Click(sender As Object, e As EventArgs) Handles btnAddAll.Click
        Dim strAddSql As String
        Dim RowNumber = 0

        Try
            ' vbDefaultButton2 makes No the default button, so pressing Enter cancels the bulk
            ' insert.
            If MsgBox("Add all Customers to Consultants List? ", vbQuestion + vbYesNo +
                          vbDefaultButton2, Application.ProductName) = vbYes Then

                ' Every row of the options grid is inserted, whatever its check box holds.
                For Each dr As Object In dgLicenseOptions.Rows

                    strAddSql = "insert into tblConsultants (Consultantid,partnerid, licenseGuid) values(" & Me.cboConsultant.SelectedValue & "," & iPartnerId & ",'" & Replace(CStr(dgLicenseOptions.Rows(RowNumber).Cells("LicenseGuid").Value), "'", "''") & "')"
                    If IsTesting Then
                        writeOutToLog("frmConsultantMain_btnAdd_Click : " & strAddSql)
                    End If

                    License.ExecuteNonQuerySql_dtUsage(strAddSql)
                    RowNumber = RowNumber + 1
                Next
            End If
        Catch ex2 As Exception
            writeOutToLog(ex2, True, "Error In btnAddAll_Click")
        End Try

        buildLicenseOptions()
        buildLicenseCompanies()
    End Sub

    Private Sub BtnDelAll_Click(sender As Object, e As EventArgs) Handles BtnDelAll.Click
        Dim strDelSql As String
        Dim RowNumber As Integer = 0
        Try

            If MsgBox("Delete all Customers from Consultants List? ", vbQuestion + vbYesNo +
                          vbDefaultButton2, Application.ProductName) = vbYes Then

                ' Every row of the assigned grid is deleted, whatever its chkDel box holds. The
                ' grid is rebuilt only after the loop, so indexing by RowNumber stays valid while
                ' deleting.
                For Each dr As Object In dglicenseCompany.Rows

                    strDelSql = "Delete from tblConsultants  where Consultantid = " & Me.cboConsultant.SelectedValue & " And partnerid = " & iPartnerId & " and licenseguid = '" & Replace(CStr(dglicenseCompany.Rows(RowNumber).Cells("lcLicenseGuid").Value), "'", "''") & "'"
                    If IsTesting Then
                        writeOutToLog("frmConsultantMain_btnDelALL_Click : " & strDelSql)
                    End If
                    License.ExecuteNonQuerySql_dtUsage(strDelSql)
                    RowNumber = RowNumber + 1
                Next
            End If
        Catch ex As Exception
            writeOutToLog(ex, True, "Error In btnAdd_Click")

        End Try
        ' Rebuilt after confirmation or refusal alike, so a No answer simply reloads the same
        ' lists.
        buildLicenseOptions()
        buildLicenseCompanies()
    End Sub
End Class
