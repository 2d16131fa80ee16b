Option Explicit On
''' <summary>
''' Form that shows one partner license, found by its activation code, and lets the user delete it,
''' return the code to the pool, or move it to another customer; isDeactivate tells the opener
''' whether a change was saved.
''' </summary>
Public Class frmPartnerDeactivate
    Public License As LicenseManagement
    ''' <summary>
    ''' Set only by the constructor and used as the key for every tblPartnerLicenses query on this
    ''' form.
    ''' </summary>
    Dim actCode As String
    ''' <summary>
    ''' Filled by Load along with iPartnerId and strGuidType; the deactivate handler reuses all
    ''' three to insert a fresh inventory row for the same partner, module and guid type.
    ''' </summary>
    Dim modId As String
    Dim iPartnerId As Integer = 0
    Dim strGuidType As String = ""
    ''' <summary>
    ''' Becomes True after a successful deactivation or pool return, so the opener can tell the
    ''' license changed.
    ''' </summary>
    Public isDeactivate As Boolean = False
    Public Sub New(ByVal pActCode As String)
        InitializeComponent()
        actCode = pActCode
    End Sub
    Private Sub frmPartnerDeactivate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        BackColor = Color.White

        ' License is created here, so the button handlers depend on Load having run first.
        License = New LicenseManagement

        ' Single quotes in the activation code are doubled so the code stays inside one SQL string
        ' literal.
        Dim SqlCmd As String = "Select l.*, n.modulename, c.Companyname , cl.QBcompanyName_machinename  " & _
        " from tblPartnerLicenses l   " & _
        " Left join tblModuleNames n on n.ModuleID = l.ModuleID " & _
        " left join tblCustomers c on c.Customerid = l.CustomerID " & _
        " left join tblCustomerLicenses cl on cl.LicenseGuid = l.LicenseGuid " & _
        "	 where activationcode = '" & Replace(actCode, "'", "''") & "'"
        Dim dt As DataTable = License.getDtUsageData(SqlCmd, "")

        ' With several matching rows the labels and fields keep the last row's values; with none
        ' they keep their designer text and iPartnerId stays 0.
        For Each dr In dt.Rows
            lblCompanyName.Text = dr("companyname").ToString
            lblLicenseGuid.Text = dr("LicenseGuid").ToString
            lblQBFileName.Text = dr("QBcompanyName_machinename").ToString
            ' A null activationdate turns into "" through ToString, so it is shown as not yet
            ' activated.
            If dr("activationdate").ToString = "" Then
                lblActivationDate.Text = "Not Yet Activated by Customer"
            Else
                lblActivationDate.Text = dr("activationdate").ToString
            End If
            lblAssignedtoModule.Text = dr("modulename").ToString
            modId = dr("moduleId").ToString
            txtNote.Text = dr("Notes").ToString
            ' CInt fails here when partnerid is null, because ToString gives "".
            iPartnerId = CInt(dr("partnerid").ToString)
            strGuidType = dr("GuidType").ToString
        Next
        txtActivationCode.Text = actCode

        ' When the Deactivate button is hidden it is also disabled and the status line is cleared.
        If btnDeactivate.Visible Then
            UpdateStatus("Hit the Deactivate button to delete this license")
        Else
            btnDeactivate.Enabled = False
            UpdateStatus("")
        End If
        ' The customer list is loaded after the license fields.
        setupCombobox()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' An empty color gives black text; otherwise the color name is passed to getColor, e.g.
    ''' Color.Red.Name gives "Red". The time of the update is stamped as well.
    ''' </summary>
    Sub UpdateStatus(ByVal strNewStatus As String, Optional ByVal strcolor As String = "")
        If strcolor = "" Then
            statusbar.ForeColor = Color.Black
        Else
            statusbar.ForeColor = getColor(strcolor)
        End If
        statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub

    Private Sub btnDeactivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeactivate.Click
        Dim strSqlCmd As String
        Dim iCustomerId As Integer = 0

        ' DefaultButton2 makes No the default, so pressing Enter does not delete.
        Dim iret As MsgBoxResult = MsgBox("License will be permanatly deleted. Are you sure you want to continue?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, Application.ProductName)
        If iret = MsgBoxResult.Yes Then
            Try
                Dim dtPartnerLicense As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, "Select customerid from tblPartnerLicenses where activationCode = '" & Replace(actCode, "'", "''") & "'")
                ' Exactly one row must match; with zero or duplicate rows nothing is changed.
                If dtPartnerLicense.Rows.Count <> 1 Then
                    UpdateStatus("Unable to determine customer", Color.Red.Name)
                    Exit Sub
                End If
                iCustomerId = dtPartnerLicense.Rows(0).Item("Customerid").ToString
                'mark the account as deactivated
                strSqlCmd = "Update tblPartnerLicenses set DeactivationDate = '" & Date.Today & "' where activationCode = '" & Replace(actCode, "'", "''") & "'"
                If GlobalVars.IsTesting Then writeOutToLog("frmPartnerDeactivate_btnDeactivate_Click : " & strSqlCmd)

                ' Steps run in order: mark the deactivation date, delete the customer license row,
                ' remove a lone Computer row, then add an inventory row. They are not wrapped in
                ' one transaction, so an exception part way leaves the earlier steps applied and
                ' isDeactivate False.
                License.ExecuteNonQuerySql_dtUsage(strSqlCmd)
                'delete the record associated with a customer
                strSqlCmd = "Delete from tblCustomerLicenses where LicenseGuid = '" & Replace(lblLicenseGuid.Text, "'", "''") & "' and ModuleID = '" & Replace(modId, "'", "''") & "'"
                If GlobalVars.IsTesting Then writeOutToLog("frmPartnerDeactivate_btnDeactivate_Click : " & strSqlCmd)

                License.ExecuteNonQuerySql_dtUsage(strSqlCmd)

                'if the customer is deleted and there are no modules left then delete the computer record too
                strSqlCmd = "Select * from tblCustomerLicenses where customerid = '" & iCustomerId & "'"

                dtPartnerLicense = getDatabaseRecordsSQL(License.strLicenseServerdsn, strSqlCmd)
                ' If the customer's only remaining row has module "Computer" (case ignored), it is
                ' removed too; e.g. with rows for module X and Computer, deleting X leaves just
                ' Computer, which is then deleted.
                If dtPartnerLicense.Rows.Count = 1 AndAlso UCase(dtPartnerLicense.Rows(0).Item("Moduleid").ToString) = UCase("Computer") Then
                    strSqlCmd = "Delete from tblCustomerLicenses where customerid = '" & iCustomerId & "'"
                    License.ExecuteNonQuerySql_dtUsage(strSqlCmd)
                End If

                'return the license to inventory
                strSqlCmd = "insert into tblPartnerLicenses (PartnerId,ModuleId,GuidType) values (" & iPartnerId & ",'" & Replace(modId, "'", "''") & "','" & Replace(strGuidType, "'", "''") & "')"
                If GlobalVars.IsTesting Then writeOutToLog("frmPartnerDeactivate_btnDeactivate_Click : " & strSqlCmd)
                License.ExecuteNonQuerySql_dtUsage(strSqlCmd)


                isDeactivate = True
                UpdateStatus("Record Deactivated!")
            Catch ex As Exception
                writeOutToLog(ex, True, "Unable to Deactivate record - Contact support")
            End Try
        End If
    End Sub

    Private Sub btnPoolReturn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPoolReturn.Click

        Dim iret As MsgBoxResult = MsgBox("Return Code to Activation Pool?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, Application.ProductName)
        If iret = MsgBoxResult.Yes Then
            Try
                ' Unlike deactivation, this keeps the row and its activation code and only clears
                ' the customer, guid and notes, so the same code can be assigned again.
                Dim strSqlCmd = "Update tblPartnerLicenses set Customerid = null, licenseGuid = null, notes = null where activationCode = '" & Replace(actCode, "'", "''") & "'"
                If GlobalVars.IsTesting Then writeOutToLog("frmPartnerDeactivate_btnDeactivate_Click : " & strSqlCmd)
                License.ExecuteNonQuerySql_dtUsage(strSqlCmd)
                isDeactivate = True

                UpdateStatus("Record Returned to Pool!")
            Catch ex As Exception
                writeOutToLog(ex, True, "Unable to Return Code to Activation Pool - Contact support")
            End Try
        End If
    End Sub
    Private Sub cmdChangeCustomer_Click(sender As Object, e As EventArgs) Handles cmdChangeCustomer.Click
        ' Both updates share this filter, which compares LicenseGuid as text with the trimmed
        ' label value.
        Dim strSortCmd = " where convert(nvarchar(36), LicenseGuid) = '" & ic(Trim(lblLicenseGuid.Text)) & "'"
        Dim sqlCmd As String = "Update dbo.tblCustomerLicenses  set  Customerid = " & cboCustomerList.SelectedValue.ToString & strSortCmd
        ' A True result from runSQLCommand is treated as failure, and the billing update is then
        ' skipped.
        If runSQLCommand(License.strLicenseServerdsn, sqlCmd, 0) = True Then
            writeOutToLog("Unexpected error running " & sqlCmd)
            Exit Sub
        End If
        'update billing table
        sqlCmd = "Update tblPartnerLicenses set CustomerID = " & cboCustomerList.SelectedValue.ToString & strSortCmd
        If runSQLCommand(License.strLicenseServerdsn, sqlCmd, 0) = True Then
            writeOutToLog("Unexpected error running " & sqlCmd)
        End If

    End Sub

    Sub setupCombobox()

        ' Only customers whose AssignedByPartnerID equals the partner id from License are listed,
        ' sorted by name.
        Dim SqlQry As String = "select  Customerid, CompanyName from tblcustomers where AssignedByPartnerID = " & License.getCustomersPartnerId() & " order by CompanyName"
        Dim dtComboList As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, SqlQry)

        ' An editable drop-down with SuggestAppend over the list items lets the user type part of
        ' a company name to find it.
        cboCustomerList.DropDownStyle = ComboBoxStyle.DropDown
        cboCustomerList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        cboCustomerList.AutoCompleteSource = AutoCompleteSource.ListItems

        ' ValueMember makes SelectedValue return Customerid, which the change-customer handler
        ' writes into both tables.
        cboCustomerList.ValueMember = "Customerid"
        cboCustomerList.DisplayMember = "CompanyName"
        cboCustomerList.DataSource = dtComboList


    End Sub


End Class
