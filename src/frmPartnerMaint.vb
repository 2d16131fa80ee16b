''' <summary>
''' A maintenance form for one partner's activation codes. It resolves the partner from the customer
''' id given to the constructor. It then fills an upper grid with one row per module, showing counts
''' of remaining, assigned and activated codes, and a lower grid with the codes of the selected
''' module. The clicked column of the upper grid sets strFilter, which chooses the lower list, and
''' the selected row sets strCurrentModId; buildActgrid reads both, so the summary grid is always
''' rebuilt first. Double-clicking a code opens an activate or deactivate dialog, and a reported
''' change rebuilds both grids. Partner id 1 also gets a dropdown to switch partners.
''' </summary>
Public Class frmPartnerMaint
    ''' <summary>
    ''' Created in the Load handler, and every query in the form runs through it, so no grid or
    ''' lookup method can run before Load.
    ''' </summary>
    Public License As LicenseManagement
    ''' <summary>
    ''' Used only to look up the partner on load.
    ''' </summary>
    Dim CustId As Integer
    ''' <summary>
    ''' Kept as text, as read from tblCustomers or the partner dropdown; each query converts it back
    ''' with CInt.
    ''' </summary>
    Dim PartnerId As String = ""
    ''' <summary>
    ''' Set False before a summary rebuild and True once it is filled, so selection changes raised
    ''' while rows are cleared and added do not reload the code grid.
    ''' </summary>
    Dim bGridComplete As Boolean = False
    ''' <summary>
    ''' Chooses the code list: "AV" available, "AS" assigned, "AC" activated. buildActgrid
    ''' recomputes it on every call from the current summary column.
    ''' </summary>
    Dim strFilter As String = "AV"
    ''' <summary>
    ''' Module id of the current summary row; all three code-list queries filter on it.
    ''' </summary>
    Dim strCurrentModId As String = ""
    ''' <summary>
    ''' Held only to pass on to the pool activations dialog.
    ''' </summary>
    Dim lpartnersettings As PartnerSettings
    ''' <summary>
    ''' Whether the current module allows pooling; decides if the activate dialog offers a pool
    ''' return.
    ''' </summary>
    Dim isPoolable As Boolean = False

    Public Sub New(pPartnerSettings As PartnerSettings, pCustId As String)

        ' This call is required by the designer.
        InitializeComponent()
        ' CInt throws on non-numeric text, so a bad customer id fails here, before the form loads.
        CustId = CInt(pCustId)
        lpartnersettings = pPartnerSettings
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Order matters: the license manager must exist before any query, the partner must be known
    ''' before the grids, and the summary grid must be built before the code grid. Any exception is
    ''' logged and the form still opens with whatever was built.
    ''' </summary>
    Private Sub frmPartnerMaint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            lblModeText.Text = My.Settings.DevMachine
            License = New LicenseManagement

            lblId.Text = CustId.ToString
            ' Only a default; the partner lookup below replaces it.
            Dim PartnerName As String = My.Application.Info.ProductName.ToString()

            Me.CenterToScreen()
            Me.BackColor = Color.White
            dgLicenseGuid.RowHeadersVisible = False
            dgActivations.RowHeadersVisible = False

            cboPartners.DropDownStyle = ComboBoxStyle.DropDownList
            ' getPartnerInfo returns "id|name". If it fails it returns an empty string, Split
            ' gives one element, and reading strCmp(1) throws into the Catch below.
            Dim strCmp As String() = getPartnerInfo(CustId).Split("|"c)
            PartnerId = strCmp(0)
            PartnerName = strCmp(1)

            ' Partner 1 acts as administrator and can browse other partners' licenses.
            If PartnerId = 1 Then
                ' populate the dropdown if they are admin
                Dim strSql As String = "Select PartnerID, CompanyName from tblCustomers where partnerId is not null order by CompanyName"
                ' Lists every customer that is a partner, ordered by company name.
                Dim dt As DataTable = License.getDtUsageData(strSql, "")
                cboPartners.Items.Clear()
                For Each row As DataRow In dt.Rows
                    ' The dropdown is bound to the whole table, with partner id as the value, and
                    ' starts on partner 1, the administrator's own entry.
                    cboPartners.DataSource = dt
                    cboPartners.ValueMember = "PartnerID"
                    cboPartners.DisplayMember = "CompanyName"
                    cboPartners.SelectedValue = 1
                Next

                cboPartners.Visible = True

            End If


            'Load the First DataGrid
            lblId.Text = PartnerId
            lblName.Text = PartnerName
            ' Cleared so selection events raised while the summary grid fills are ignored;
            ' buildGUIDgrid sets it back.
            bGridComplete = False
            ' Must come first: buildActgrid reads the summary grid's current cell and
            ' strCurrentModId.
            buildGUIDgrid(PartnerId)

            buildActgrid(PartnerId)

        Catch ex As Exception
            writeOutToLog(ex, True, "Error in buildGUIDgrid")
        End Try

        ' Runs even after a failed load, since it sits outside the Try.
        UpdateStatus("Double click on an Activation Code to begin process")

    End Sub

    ''' <summary>
    ''' Rebuilds the per-module summary for a partner, selects the first row and records that row's
    ''' module as the current one.
    ''' </summary>
    Private Sub buildGUIDgrid(strID As String)
        Dim strSQL As String = ""
        Dim dt As DataTable
        Dim i As Integer = 0

        dgLicenseGuid.Rows.Clear()

        Try


            ' One query gives, per module licensed to the partner except 'POOL', three counts from
            ' grouped subqueries joined on module id: codes with no customer (remaining), codes
            ' with a customer, no license guid and no deactivation (assigned), and codes with a
            ' customer, an activation date and no deactivation (activated). Coalesce turns a
            ' missing subquery row into 0, so a module with 3 free codes and nothing else shows 3,
            ' 0, 0.
            strSQL = "select  pl.moduleid, m.modulename, coalesce(r.actrem,0) as actRem, coalesce(assigned.assignedCnt,0) as assignCnt, coalesce(activated.activatedCnt,0) as activatedCnt, m.ispoolable from [tblPartnerLicenses] pl   " &
                    "Left Join tblmodulenames m on m.moduleid = pl.moduleid  " &
                    " Left Join(select  pl.moduleid, count(ActivationCode) as  ActRem  from [tblPartnerLicenses] pl   " &
                    "where pl.customerid Is null And pl.partnerid = " & CInt(strID) & "  group by  pl.moduleid) as r on r.ModuleID = pl.ModuleID " &
                    vbTab & "Left Join(Select pl.moduleid, count(ActivationCode) as  activatedCnt  from [tblPartnerLicenses] pl     " &
                    "left join tblCustomerLicenses cl on pl.LicenseGuid = cl.LicenseGuid and pl.ModuleID = cl.ModuleID and pl.CustomerID = cl.Customerid     " &
                    "where (pl.CustomerID Is Not null and pl.customerid <> 0) And activationdate Is Not null And pl.DeactivationDate Is Null And pl.partnerid = " & CInt(strID) & "  group by  pl.moduleid) as activated on activated.ModuleID = pl.ModuleID " &
                    vbTab & "Left Join(Select pl.moduleid, count(ActivationCode) as  assignedCnt  from [tblPartnerLicenses] pl   " &
                    " where pl.CustomerID Is Not null And pl.LicenseGuid Is null And pl.DeactivationDate Is Null And pl.partnerid = " & CInt(strID) & "  group by  pl.moduleid) as assigned on assigned.ModuleID = pl.ModuleID   " &
                    " where upper(pl.moduleid) <> 'POOL' and pl.partnerid = " & CInt(strID) & " group by pl.moduleid, m.modulename, r.actrem, Activated.activatedCnt, assigned.assignedCnt,m.ispoolable  order by m.modulename "

            ' With testing on, the full SQL text is logged before it runs.
            If IsTesting Then
                writeOutToLog("frmPartnerMaint_buildGUIDgrid : " & strSQL)
            End If

            dt = License.getDtUsageData(strSQL, "")
            dgLicenseGuid.Rows.Clear()

            If dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    ' Rows are added one at a time; i follows the index of the row just added.
                    dgLicenseGuid.Rows.Add()
                    dgLicenseGuid.Rows(i).Cells("moduleId").Value = row("moduleId").ToString
                    dgLicenseGuid.Rows(i).Cells("ModuleName").Value = row("ModuleName").ToString
                    dgLicenseGuid.Rows(i).Cells("ActivationsRemaining").Value = row("ActRem").ToString
                    dgLicenseGuid.Rows(i).Cells("Assigned").Value = row("assignCnt").ToString
                    dgLicenseGuid.Rows(i).Cells("Activated").Value = row("activatedCnt").ToString
                    dgLicenseGuid.Rows(i).Cells("Poolable").Value = row("isPoolable").ToString

                    i += 1
                Next
                ' This raises SelectionChanged, but bGridComplete is still False, so that handler
                ' does not reload the code grid from here.
                dgLicenseGuid.Rows(0).Selected = True
            End If


            ' Set before reading the current row, so later selection changes reload the code grid.
            bGridComplete = True
            ' With no rows there is no current row, so this throws and the exception is logged,
            ' leaving strCurrentModId as it was.
            If dgLicenseGuid.CurrentRow.Cells("moduleId").Value.ToString IsNot Nothing Then
                strCurrentModId = dgLicenseGuid.CurrentRow.Cells("moduleId").Value.ToString
            End If


        Catch ex As Exception
            writeOutToLog(ex, True, "Error in buildGUIDgrid")
        End Try


    End Sub

    ''' <summary>
    ''' Loads the code list for the current module and partner, choosing the list from the summary
    ''' grid's current column.
    ''' </summary>
    Private Sub buildActgrid(strID As String)

        Dim strSQL As String = ""
        Dim dt As DataTable
        Dim i As Integer = 0

        Dim strColumn = ""
        ' With no modules there is nothing to filter on, so the code list is just emptied.
        If dgLicenseGuid.Rows.Count = 0 Then
            dgActivations.Rows.Clear()
            Exit Sub
        End If
        ' Example: a click in the Assigned column gives "AS", in Activated gives "AC", and in any
        ' other column, module name or remaining included, gives "AV".
        strColumn = dgLicenseGuid.CurrentCell.OwningColumn.Name
        Select Case strColumn
            Case "Assigned"
                strFilter = "AS"
            Case "Activated"
                strFilter = "AC"
            Case Else
                strFilter = "AV"
        End Select

        Try

            ' The layout is reset to the available-list form each time; the AS and AC cases then
            ' show the columns they need.
            dgActivations.Columns("LicensedGUID").Visible = False
            dgActivations.Columns("LicensedName").Visible = False
            dgActivations.Columns("Notes").Visible = False
            dgActivations.Columns("CompanyName").ReadOnly = False
            Select Case strFilter


                Case "AV"
                    Dim strGUID As String = dgLicenseGuid.SelectedRows.ToString
                    ' Available codes: no customer, no license guid and not deactivated. ic is
                    ' applied to the module id before it goes inside the quotes.
                    strSQL = " select pl.ActivationCode,  c.companyname  , pl.LicenseGuid, cl.QBCompanyName_machinename, pl.notes " &
                      "From [tblPartnerLicenses] pl Left Join tblcustomerLicenses cl on  pl.LicenseGuid = cl.LicenseGuid left join tblCustomers c on c.customerid = pl.customerid " &
                       "where pl.CustomerID is null and pl.LicenseGuid Is null and pl.DeactivationDate is Null and pl.partnerId = " & CInt(strID) & " And pl.moduleid = '" & ic(strCurrentModId) & "'"

                ' Assigned codes: a customer is set but no license guid yet. A code with no
                ' matching customer row shows as 'New Customer', and the notes become visible.
                Case "AS"
                    dgActivations.Columns("CompanyName").ReadOnly = True
                    dgActivations.Columns("Notes").Visible = True
                    strSQL = " select pl.ActivationCode, case when c.companyname is null then 'New Customer' else c.companyname end as Companyname , pl.LicenseGuid, cl.QBCompanyName_machinename, pl.notes " &
                    "From [tblPartnerLicenses] pl Left Join tblcustomerLicenses cl on  pl.LicenseGuid = cl.LicenseGuid left join tblCustomers c on c.customerid = pl.customerid " &
                    "where pl.CustomerID is not null and pl.LicenseGuid Is null and pl.DeactivationDate is Null  And pl.partnerId = " & CInt(strID) & " And pl.ModuleID = '" & ic(strCurrentModId) & "'"
                Case "AC"
                    dgActivations.Columns("CompanyName").ReadOnly = True
                    dgActivations.Columns("LicensedGUID").Visible = True
                    dgActivations.Columns("LicensedName").Visible = True
                    ' Activated codes: also need an activation date, and customer licenses are
                    ' joined on guid and module. The GuidType <> 'C' test drops those rows and,
                    ' since a comparison with null is never true, any code with no customer
                    ' license row. Grouping folds duplicate join rows into one per code.
                    strSQL = "select pl.ActivationCode, case when c.companyname is null then 'New Customer' else c.companyname end as Companyname , pl.LicenseGuid, cl.QBCompanyName_machinename, pl.notes " &
                      "From [tblPartnerLicenses] pl left Join tblcustomerLicenses cl on pl.LicenseGuid = cl.LicenseGuid and cl.moduleid = pl.moduleid left join tblCustomers c on c.customerid = pl.customerid " &
                       "where pl.CustomerID Is Not null and activationdate is not null and pl.DeactivationDate is Null And pl.moduleid = '" & ic(strCurrentModId) & "' and cl.GuidType <> 'C' and  pl.partnerId = " & CInt(strID) & " " &
                            "group by pl.ActivationCode, c.companyname, pl.LicenseGuid, cl.QBCompanyName_machinename, pl.notes"

            End Select

            If IsTesting Then
                writeOutToLog("frmPartnerMaint_buildGUIDgrid : " & strSQL)
            End If

            dt = License.getDtUsageData(strSQL, "")
            ' Cleared only after the query returns, so a failing query leaves the previous list
            ' showing.
            dgActivations.Rows.Clear()

            If dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    dgActivations.Rows.Add()
                    ' All five cells are filled, hidden ones included, so the double-click handler
                    ' can read any of them whatever the filter.
                    dgActivations.Rows(i).Cells("ActivationCode").Value = row("ActivationCode").ToString
                    dgActivations.Rows(i).Cells("Companyname").Value = row("Companyname").ToString
                    dgActivations.Rows(i).Cells("LicensedGUID").Value = row("LicenseGuid").ToString
                    dgActivations.Rows(i).Cells("LicensedName").Value = row("QBCompanyName_machinename").ToString
                    dgActivations.Rows(i).Cells("Notes").Value = row("notes").ToString
                    i += 1
                Next
            End If

        Catch ex As Exception
            writeOutToLog(ex, True, "Error in buildGUIDgrid")
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns "partnerid|companyname" for the customer. No matching row gives "|", an exception
    ''' gives "", and if several rows matched the last one wins.
    ''' </summary>
    Private Function getPartnerInfo(iCustID As Integer) As String
        Dim strCust As String = ""
        Dim PartnerName As String = ""
        Dim strSql As String = ""
        Dim strReturn = ""
        Dim lPartnerID As String = ""
        Dim lCompanyName As String = ""

        Try
            strSql = "select partnerid, companyName from tblCustomers where CustomerId = " & iCustID
            If IsTesting Then
                writeOutToLog("frmPartnerMaint_getPartnerName : " & strSql)
            End If

            Dim dt As DataTable = License.getDtUsageData(strSql, "")
            ' Also empties the summary grid; the Load handler rebuilds it afterwards.
            dgLicenseGuid.Rows.Clear()

            For Each row As DataRow In dt.Rows
                lPartnerID = row("partnerid").ToString
                lCompanyName = row("companyname").ToString
            Next

            strReturn = lPartnerID & "|" & lCompanyName

        Catch ex As Exception
            writeOutToLog(ex, True, "Error in getPartnerName")
        End Try

        Return strReturn

    End Function

    ''' <summary>
    ''' Counts license rows for a customer that have no license guid; the query text is built only
    ''' when strFilter is "AV", and any exception returns 0.
    ''' </summary>
    Private Function getLicenseCount(IcustId As Integer) As Integer
        Dim lReturn As Integer = 0
        Dim strSQL As String = ""
        Dim dt As DataTable

        Try

            Select Case strFilter
                Case "AV"
                    strSQL = "select count(*) as lCnt from tblPartnerLicenses where CustomerId = " & IcustId & " and licenseGUID is NULL"
                Case "AS"
                Case "AC"
            End Select

            If IsTesting Then
                writeOutToLog("frmPartnerMaint_getLicenseCount : " & strSQL)
            End If

            dt = License.getDtUsageData(strSQL, "")
            ' Also empties the summary grid as a side effect.
            dgLicenseGuid.Rows.Clear()

            For Each row As DataRow In dt.Rows
                ' The count from the last row read is returned.
                lReturn = row("lCnt")
            Next

        Catch ex As Exception
            writeOutToLog(ex, True, "Error in getLicenseCount")
        End Try
        Return lReturn
    End Function

    ''' <summary>
    ''' Both module values come from the summary grid's current row, so that grid needs a selected
    ''' row. After a dialog reports a change, both grids are rebuilt, summary first, so the code
    ''' list uses fresh counts and module.
    ''' </summary>
    Private Sub dgActivations_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgActivations.CellDoubleClick

        Dim strModId As String = dgLicenseGuid.CurrentRow.Cells("moduleId").Value.ToString
        Dim strModName As String = dgLicenseGuid.CurrentRow.Cells("ModuleName").Value.ToString
        Dim strActCode = ""

        If strFilter = "AV" Then
            If dgActivations.Rows.Count > 0 Then
                strActCode = dgActivations.CurrentRow.Cells("ActivationCode").Value.ToString

                Dim frm As New frmPartnerActivate(PartnerId, ic(strModId), ic(strModName), strActCode)
                ' Pool return is offered only for a code with no company when the current module
                ' is poolable.
                If dgActivations.CurrentRow.Cells("Companyname").Value.ToString = "" And isPoolable = True Then
                    frm.BtnPoolReturn.Visible = True
                Else
                    frm.BtnPoolReturn.Visible = False
                End If

                ' ShowDialog blocks until the dialog closes, so isAssigned is read only after the
                ' user is done.
                frm.ShowDialog()

                If frm.isAssigned Then
                    bGridComplete = False
                    buildGUIDgrid(PartnerId)
                    buildActgrid(PartnerId)
                End If
                frm.Dispose()

            End If
        ElseIf strFilter = "AS" Then
            ' The assigned case reuses the deactivate dialog as an un-assign form: deactivate
            ' hidden, pool return shown, caption changed.
            strActCode = dgActivations.CurrentRow.Cells("ActivationCode").Value.ToString

            Dim frmAss As New frmPartnerDeactivate(ic(strActCode))

            frmAss.btnDeactivate.Visible = False
            Dim msg As String = "Are you sure you want to un-assign this code?"
            frmAss.Text = "Activation Information Form"

            frmAss.btnPoolReturn.Visible = True

            frmAss.ShowDialog()
            If frmAss.isDeactivate Then
                bGridComplete = False
                buildGUIDgrid(PartnerId)
                buildActgrid(PartnerId)
            End If
            frmAss.Dispose()
        ElseIf strFilter = "AC" Then

            If dgActivations.Rows.Count > 0 Then
                strActCode = dgActivations.CurrentRow.Cells("ActivationCode").Value.ToString

                ' The licensed name column is made visible only in the "AC" layout of
                ' buildActgrid.
                If dgActivations.CurrentRow.Cells("LicensedName").Visible Then

                    Dim frmDeac As New frmPartnerDeactivate(ic(strActCode))

                    Dim msg As String = "Are you sure you want to deactivate this code?"
                    frmDeac.ShowDialog()
                    If frmDeac.isDeactivate Then
                        bGridComplete = False
                        buildGUIDgrid(PartnerId)
                        buildActgrid(PartnerId)
                    End If
                    frmDeac.Dispose()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloading first recomputes strFilter from the current column, so the hint below matches the
    ''' list now shown.
    ''' </summary>
    Private Sub cboFilter_SelectionChangeCommitted(sender As Object, e As System.EventArgs)

        buildActgrid(PartnerId)
        Select Case strFilter
            Case "AV"
                UpdateStatus("Assign Codes by entering an Assinged To name")
            Case "AS"
                UpdateStatus("These codes have been assigned but not yet Activated by Customer")
        End Select
        Select Case strFilter
            Case "AC"
                UpdateStatus("Double click on a row to Deactivate a Licensed Code")

        End Select
    End Sub

    ''' <summary>
    ''' An empty color name gives black text; any other name goes through getColor. The time label
    ''' shows when the status last changed.
    ''' </summary>
    Public Sub UpdateStatus(ByVal strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            statusbar.ForeColor = System.Drawing.Color.Black
        Else
            statusbar.ForeColor = getColor(strcolor)
        End If

        statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub

    Private Sub btnClose_Click_1(sender As Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' For the current code, a non-blank trimmed AssignedTo value is stored as its assigned-to
    ''' name, with ic applied to both quoted values. The status says "Items saved!" only if an
    ''' update ran. The grids are rebuilt afterwards, even after an error.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim lSql As String = ""
        Dim bUpdated As Boolean = False

        Try
            If dgActivations.RowCount > 0 Then
                For i As Integer = 0 To dgActivations.RowCount - 1

                    If Trim(dgActivations.CurrentRow.Cells("AssignedTo").Value.ToString) <> "" Then
                        lSql = "update tblPartnerLicenses set assignedtoname = '" & ic(Trim(dgActivations.CurrentRow.Cells("AssignedTo").Value.ToString)) & "' where activationCode = '" & ic(dgActivations.CurrentRow.Cells("ActivationCode").Value.ToString) & "'"
                        If IsTesting Then
                            writeOutToLog("frmPartnerMaint_btnSave_Click : " & lSql)
                        End If
                        License.ExecuteNonQuerySql_dtUsage(lSql)
                        bUpdated = True
                    End If
                Next
                If bUpdated = True Then
                    UpdateStatus("Items saved!")
                End If
            Else
                UpdateStatus("Nothing to Save")
            End If
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in frmPartnerMaint_btnSave_Click " & lSql)
        End Try


        bGridComplete = False
        buildGUIDgrid(PartnerId)
        buildActgrid(PartnerId)
    End Sub

    Private Sub cboPartners_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPartners.SelectionChangeCommitted
        Try
            ' The new partner is stored in PartnerId so that later rebuilds and the dialogs use
            ' it.
            Dim lstring As String = CStr(Me.cboPartners.SelectedValue)
            PartnerId = lstring
            lblId.Text = lstring
            bGridComplete = False
            buildGUIDgrid(lstring)

            buildActgrid(lstring)
        Catch ex As Exception
            writeOutToLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The guarded section runs only after a full grid build, and not while the form is being
    ''' disposed (Mono clears the grid's rows then). It records the current module and whether it
    ''' can be pooled, then reloads the codes.
    ''' </summary>
    Private Sub dgLicenseGuid_SelectionChanged(sender As Object, e As System.EventArgs) Handles dgLicenseGuid.SelectionChanged

        Try
            If bGridComplete AndAlso Not Disposing Then
                If dgLicenseGuid.CurrentRow.Cells("moduleId").Value IsNot Nothing Then
                    strCurrentModId = dgLicenseGuid.CurrentRow.Cells("moduleId").Value.ToString


                    ' An empty poolable cell, as from a null isPoolable value, counts as not
                    ' poolable; otherwise Convert.ToBoolean parses the text, such as "True".
                    If dgLicenseGuid.CurrentRow.Cells("poolable").Value.ToString = "" Then
                        isPoolable = False
                    Else
                        isPoolable = Convert.ToBoolean(dgLicenseGuid.CurrentRow.Cells("poolable").Value)
                    End If
                End If

                ' Reloads even when the module id cell is empty, using the module recorded
                ' earlier.
                buildActgrid(PartnerId)
            End If

        Catch ex As Exception
            writeOutToLog(ex)
        End Try

    End Sub

    Private Sub PoolActivationsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PoolActivationsToolStripMenuItem.Click
        ' Blocks until the dialog closes, then rebuilds both grids whatever happened, since
        ' issuing pool activations may change the counts.
        Dim frmIssueActivationsForm = New frmIssuePoolActivations(lpartnersettings, CInt(PartnerId))
        frmIssueActivationsForm.ShowDialog()
        frmIssueActivationsForm.Dispose()

        buildGUIDgrid(PartnerId)
        buildActgrid(PartnerId)

    End Sub


End Class
