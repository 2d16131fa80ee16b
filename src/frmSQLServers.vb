''' <summary>
''' A Windows form for listing, adding, editing, deleting and testing SQL server connection entries
''' kept in the SQLServers table, reached through License.strLicenseServerdsn. On load it takes the
''' partner id from the main form's License, fills the destination combo, and calls buildform, which
''' clears the grid and refills it through BuildServers. Double-clicking a grid row copies it into
''' the edit fields and saves its partner id, DSN name, server type and OEM type in the *_Orig
''' fields. Update and Delete build their WHERE clause from those saved values, so they depend on a
''' prior double-click. After a successful Add, Update or Delete, btnCancel_Click resets the fields
''' and buttons, and buildform reloads the grid.
''' </summary>
Public Class frmSQLServers
    Inherits System.Windows.Forms.Form
    Dim strOrigdb As String = ""
    Dim strOrigServer As String = ""
    Dim strServerType As String = ""
    ''' <summary>
    ''' Together with strdsnname_orig, strServerType_Orig and strOemType_Orig, this holds the key of
    ''' the row picked by double-click. Update and Delete match on these four values rather than on
    ''' the possibly edited fields, and btnCancel_Click sets them back to empty.
    ''' </summary>
    Dim strPartnerid_Orig As String = ""
    Dim strdsnname_orig As String = ""
    Dim strServerType_Orig As String = ""
    Dim strOemType_Orig As String = ""

    Dim strServer_Orig As String = ""
    Dim strPort_Orig As String = ""
    Dim strdb_orig As String = ""
    Dim strUserName_Orig As String = ""
    ''' <summary>
    ''' Set on load from License.getPartnerId. A value of 1 makes BuildServers list every partner's
    ''' rows. Any other value lists only that partner's rows, unless iNewPartnerId overrides it.
    ''' </summary>
    Dim partnerid As Integer = 0
    ''' <summary>
    ''' Passed to the constructor. When nonzero, it replaces partnerid both in the grid query and as
    ''' the partner id of newly added rows.
    ''' </summary>
    Dim iNewPartnerId As Integer = 0
    Public License As LicenseManagement
    Public Security As SecurityManagement
    ''' <summary>
    ''' Holds the decrypted password shown after a double-click. btnUpdate_Click compares against it
    ''' so the confirmation box is only checked when the password was changed.
    ''' </summary>
    Dim origpWord As String = ""

    ''' <summary>
    ''' The optional partner id defaults to 0, which means the license's own partner is used.
    ''' </summary>
    Public Sub New(Optional ByVal _pNewPartnerId As Integer = 0)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        iNewPartnerId = _pNewPartnerId

    End Sub
    Private Sub frmSQLServers_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Dim strAppTitle As String = My.Application.Info.ProductName.ToString
        CenterToScreen()
        BackColor = System.Drawing.Color.White

        ' License has to be set before getPartnerId and buildform, because every query on this
        ' form goes through License.strLicenseServerdsn.
        License = My.Forms.MyMainForm.License


        partnerid = License.getPartnerId(License.MachineGUID)
        cboServerType.DropDownStyle = ComboBoxStyle.DropDownList
        cboServerDestination.DropDownStyle = ComboBoxStyle.DropDownList
        cboOemType.DropDownStyle = ComboBoxStyle.DropDownList
        ' This fills cboServerDestination with the SQL/AZURE choices before the grid exists, so a
        ' double-click can select a destination by value.
        BuildServerDestinations()
        cboServerType.SelectedValue = 1
        cboOemType.SelectedValue = 1

        ' buildform runs after this status message, and buildform itself does not change the
        ' status bar.
        UpdateStatus("Double Click to update existing Location")
        buildform()

    End Sub
    ''' <summary>
    ''' Clears both the rows and the columns, because BuildServers adds its columns again on every
    ''' call. Resets the port to 1433, the standard SQL Server port, and blanks both type combos
    ''' before reloading.
    ''' </summary>
    Public Sub buildform()
        dgServers.Rows.Clear()
        dgServers.Columns.Clear()
        txtPort.Text = "1433"
        cboOemType.Text = ""
        cboServerType.Text = ""

        Try
            BuildServers()

            ' No row is being edited after a reload, so Cancel has nothing to undo.
            btnCancel.Enabled = False

            txtServer.Enabled = True
            btnTest.Visible = True
            gbPassword.Visible = True
            CenterToParent()
        Catch ex As Exception
            writeOutToLog(ex, False)
            MsgBox("Error On Save: " & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' The query depends on the partner. For example, iNewPartnerId = 5 lists partners 5 and 1.
    ''' With no override, partnerid = 1 lists all rows, and partnerid = 7 lists only partner 7. Rows
    ''' are sorted by partnerid, servertype and DSNName. Errors are logged here and not passed to
    ''' buildform.
    ''' </summary>
    Private Sub BuildServers()

        Dim strSQL As String = ""
        Dim dt As DataTable

        Try

            If iNewPartnerId <> 0 Then
                strSQL = "Select * from SQLServers where partnerid in (" & iNewPartnerId & ",1) order by partnerid, servertype, DSNName"
            Else
                If partnerid = 1 Then
                    strSQL = "Select * from SQLServers order by partnerid, servertype, DSNName  "
                Else
                    strSQL = "Select * from SQLServers where partnerid = " & partnerid & " order by partnerid,servertype, DSNName"
                End If
            End If

            dt = getDatabaseRecordsSQL(License.strLicenseServerdsn, strSQL)
            ' Columns are created only when rows came back. On an empty result the grid has no
            ' columns at all. In each Columns.Add call, the first argument is the name used by the
            ' Cells lookups and the second is the header text.
            If dt.Rows.Count > 0 Then
                dgServers.Columns.Add("PartnerId", "partnerid")
                dgServers.Columns.Add("DSNName", "DSNName")
                dgServers.Columns.Add("Database", "DefaultDatabase")
                dgServers.Columns.Add("ServerType", "ServerType")
                dgServers.Columns.Add("OEMType", "OEMType")
                dgServers.Columns.Add("Server", "ServerName")
                dgServers.Columns.Add("ServerDestination", "ServerDestination")
                dgServers.Columns.Add("Port", "Port")
                dgServers.Columns.Add("UserName", "UserName")
                dgServers.Columns.Add("Password", "pword")
                dgServers.Columns.Add("istrusted", "istrusted")
                ' i follows the index of the row just added. This works because buildform emptied
                ' the grid first, so the first added row is 0, the next is 1, and so on.
                Dim i As Integer = 0
                For Each row As DataRow In dt.Rows


                    dgServers.Rows.Add()
                    dgServers.Rows(i).Cells("DSNName").Value = row("DSNName").ToString
                    dgServers.Rows(i).Cells("ServerType").Value = row("ServerType").ToString
                    dgServers.Rows(i).Cells("OEMType").Value = row("OEMType").ToString
                    dgServers.Rows(i).Cells("Server").Value = row("ServerName").ToString
                    dgServers.Rows(i).Cells("ServerDestination").Value = row("ServerDestination").ToString
                    dgServers.Rows(i).Cells("Port").Value = row("Port").ToString
                    dgServers.Rows(i).Cells("Database").Value = row("DefaultDatabase").ToString

                    ' "username" finds the "UserName" column because grid column names and DataRow
                    ' column names are both matched without regard to case.
                    dgServers.Rows(i).Cells("username").Value = row("username").ToString
                    ' The Password cell holds the stored encrypted text as read. It is decrypted
                    ' only when a row is double-clicked, and the column is hidden below.
                    dgServers.Rows(i).Cells("Password").Value = row("pword").ToString
                    dgServers.Rows(i).Cells("istrusted").Value = row("istrusted").ToString
                    dgServers.Rows(i).Cells("PartnerId").Value = row("PartnerId").ToString
                    If strServerType = "PARTNER" And row("pword").ToString <> "" Then
                        Security = New SecurityManagement()
                        Security.DecryptData(row("pword").ToString)
                    End If
                    i += 1
                Next

                ' Keeps the encrypted password out of view while still available to the
                ' double-click handler.
                dgServers.Columns("Password").Visible = False

                dgServers.Columns("ServerType").Width = 50
                ' Only the header text changes. Code keeps addressing the cells by the column
                ' names "ServerType", "OEMType" and "Port".
                dgServers.Columns("ServerType").HeaderText = "Mode"
                dgServers.Columns("OEMType").Width = 50
                dgServers.Columns("OEMType").HeaderText = "Type"

                dgServers.Columns("Port").Width = 50
                dgServers.Columns("Port").HeaderText = "Port"
                dgServers.AutoResizeColumns()
            End If

        Catch ex As Exception
            writeOutToLog(ex, True)

        End Try

    End Sub
    ''' <summary>
    ''' Loads the current grid row into the editor and switches the buttons to edit mode: Add off,
    ''' and Update, Delete and Cancel on.
    ''' </summary>
    Private Sub dgServers_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgServers.DoubleClick

        Try
            txtDSNName.Text = dgServers.Rows(dgServers.CurrentRow.Index).Cells("DSNName").Value.ToString
            cboServerType.Text = dgServers.Rows(dgServers.CurrentRow.Index).Cells("ServerType").Value.ToString.Trim
            cboOemType.Text = dgServers.Rows(dgServers.CurrentRow.Index).Cells("OEMType").Value.ToString.Trim

            txtServer.Text = dgServers.Rows(dgServers.CurrentRow.Index).Cells("Server").Value.ToString
            txtPort.Text = dgServers.Rows(dgServers.CurrentRow.Index).Cells("Port").Value.ToString
            txtDB.Text = dgServers.Rows(dgServers.CurrentRow.Index).Cells("Database").Value.ToString

            txtUserName.Text = dgServers.Rows(dgServers.CurrentRow.Index).Cells("username").Value.ToString
            ' Selects by value, so the stored text has to be "SQL" or "AZURE", the values from
            ' BuildServerDestinations, to change the selection.
            cboServerDestination.SelectedValue = dgServers.Rows(dgServers.CurrentRow.Index).Cells("ServerDestination").Value.ToString
            ' The cell holds text, for example "True" from a bit column, and VB converts it to
            ' Boolean. An empty value fails the conversion and jumps to the Catch, leaving the
            ' remaining fields and the saved original key unset.
            ckTrusted.Checked = dgServers.Rows(dgServers.CurrentRow.Index).Cells("istrusted").Value
            ' Trusted rows are saved with an empty password, so they come back with blank password
            ' fields. Otherwise the decrypted password is shown and kept in origpWord.
            If dgServers.Rows(dgServers.CurrentRow.Index).Cells("Password").Value.ToString <> "" Then
                Security = New SecurityManagement()
                txtPassword1.Text = Security.DecryptData(dgServers.Rows(dgServers.CurrentRow.Index).Cells("Password").Value.ToString)
                origpWord = txtPassword1.Text
            Else
                txtPassword1.Text = ""
                origpWord = ""
            End If

            ' Saves the row's key as loaded, before any edits, so Update and Delete still find the
            ' row after the user changes server type or OEM type.
            strPartnerid_Orig = dgServers.Rows(dgServers.CurrentRow.Index).Cells("PartnerId").Value.ToString
            strdsnname_orig = txtDSNName.Text.Trim
            strServerType_Orig = cboServerType.Text.Trim
            strOemType_Orig = cboOemType.Text.Trim

            strServer_Orig = txtServer.Text.Trim
            strPort_Orig = txtPort.Text.Trim
            strdb_orig = txtDB.Text.Trim
            strUserName_Orig = txtUserName.Text.Trim()
            strOrigdb = dgServers.Rows(dgServers.CurrentRow.Index).Cells("Database").Value.ToString
            strOrigServer = dgServers.Rows(dgServers.CurrentRow.Index).Cells("Server").Value.ToString
            btnDelete.Enabled = True
            btnAdd.Enabled = False
            btnUpdate.Enabled = True
            btnCancel.Enabled = True

            ' Locked because the update statement never writes DSNName, so editing it would have
            ' no effect.
            txtDSNName.Enabled = False

        Catch ex As Exception
            writeOutToLog(ex, True)

        End Try


    End Sub
    ''' <summary>
    ''' Returns the form to add mode. It is also called after each successful Add, Update and
    ''' Delete. It does not touch origpWord, strOrigdb or strOrigServer, which the next double-click
    ''' overwrites.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        txtDSNName.Text = ""
        txtServer.Text = ""
        txtPort.Text = "1433"
        txtDB.Text = ""
        txtUserName.Text = ""
        txtPassword1.Text = ""
        txtPassword2.Text = ""
        ckShow.Checked = False
        btnAdd.Enabled = True
        btnDelete.Enabled = False
        btnUpdate.Enabled = False
        btnCancel.Enabled = False
        txtDSNName.Enabled = True

        ckTrusted.Checked = False
        strPartnerid_Orig = ""
        strdsnname_orig = ""
        strServerType_Orig = ""
        strOemType_Orig = ""
        strServer_Orig = ""
        strPort_Orig = ""
        strdb_orig = ""
        strUserName_Orig = ""
        cboOemType.Text = ""
        cboServerType.Text = ""

    End Sub
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click


        Dim strSQL As String = ""
        ' Only the server box is checked. The row actually deleted is chosen by the saved original
        ' key, not by the text boxes.
        If txtServer.Text.Trim = "" Then
            UpdateStatus("Server to delete cannot be blank")
            txtServer.Focus()
            Exit Sub
        End If
        ' DefaultButton2 makes No the default button, so pressing Enter cancels the delete.
        If MsgBox("DSN NAme will be permantly Deleted. Continue Anyway?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            UpdateStatus("Delete Cancelled")
            Exit Sub
        End If
        ' Deletes every row matching the saved partner id, DSN name, server type and OEM type.
        ' This is the same four-part key that btnAdd_Click keeps unique.
        strSQL = "delete from SQLServers where partnerid = " & strPartnerid_Orig & " and dsnname = '" & ic(strdsnname_orig) & "' and ServerType = '" & ic(strServerType_Orig) & "' and oemtype = '" & ic(strOemType_Orig) & "'"
        Try

            ' The helper's nonzero return is treated as failure and zero as success. On failure
            ' the form keeps the current fields so the user can retry.
            If ExecuteNonQuerySql_inMSSQL(strSQL, License.strLicenseServerdsn, True) <> 0 Then
                UpdateStatus("Error: " & Err.Description() & vbCrLf & "Unable to Delete Server Entered.")
                Exit Sub
            Else
                ' Resets the fields, then reloads the grid so the deleted row disappears.
                btnCancel_Click(sender, e)
                buildform()
                btnDelete.Enabled = False

                UpdateStatus("Record Deleted.")
            End If

        Catch ex As Exception
            writeOutToLog(ex, True, "Error: Unable to Delete Selected Record: " & ic(txtServer.Text.Trim))
        End Try

    End Sub
    ''' <summary>
    ''' Checks run in order, and the first failure shows a red status, focuses the field and stops.
    ''' Then a duplicate check runs, the password is encrypted, and the row is inserted.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        Dim strSQL As String = ""
        Dim iTrusted As Integer = 0

        If ic(txtDSNName.Text.Trim) = "" Then
            UpdateStatus("DSN Name cannot be blank", "red")
            txtDSNName.Focus()
            Exit Sub
        End If
        ' Length limits apply to the untrimmed text: 50 for the DSN name, 255 for the server, 25
        ' for the port and 255 for the database.
        If txtDSNName.Text.Length > 50 Then
            UpdateStatus("Oem Name cannot be more than 50 characters", "Red")
            txtDSNName.Focus()
            Exit Sub
        End If

        If ic(txtServer.Text.Trim) = "" Then
            UpdateStatus("Server Name to add cannot be blank", "Red")
            txtServer.Focus()
            Exit Sub
        End If
        If txtServer.Text.Length > 255 Then
            UpdateStatus("Server Name to add cannot be cannot be more then 255 characters", "red")
            txtServer.Focus()
            Exit Sub
        End If
        If txtPort.Text.Length > 25 Then
            UpdateStatus("Port length cannot be more then 25", "Red")
            txtPort.Focus()

            Exit Sub
        End If
        If txtDB.Text.Length > 255 Then
            UpdateStatus("Database length cannot be more then 255", "Red")
            txtDB.Focus()

            Exit Sub
        End If

        If ic(cboServerType.Text) = "" Then
            UpdateStatus("Server Type Required", "Red")
            cboServerType.Focus()
            Exit Sub
        End If
        If ic(cboOemType.Text) = "" Then
            UpdateStatus("OEM Type Required", "Red")
            cboOemType.Focus()
            Exit Sub
        End If

        If ckTrusted.Checked Then
            iTrusted = 1
        End If

        ' A password and a matching confirmation are required only for non-trusted entries.
        ' Trusted entries skip both checks.
        If ckTrusted.Checked = False Then
            If ic(txtPassword1.Text.Trim) = "" Then
                UpdateStatus("Passwords cannot be blank", "Red")
                txtPassword1.Focus()
                Exit Sub
            End If
            If ic(txtPassword1.Text) <> ic(txtPassword2.Text) Then
                UpdateStatus("Passwords do not match", "Red")
                txtPassword1.Focus()
                Exit Sub
            End If
        End If

        Try
            Dim iPartnerId As Integer
            ' A new row goes to the constructor's partner if one was given, otherwise to the
            ' license's partner. This matches the rows BuildServers shows.
            If iNewPartnerId = 0 Then
                iPartnerId = partnerid
            Else
                iPartnerId = iNewPartnerId
            End If
            ' Rejects a row that would share DSN name, partner, server type and OEM type with an
            ' existing one, because Update and Delete identify rows by that key.
            strSQL = "Select * from SQLServers where DSNName = '" & ic(txtDSNName.Text.Trim) & "' and partnerid = " & iPartnerId & " and servertype = '" & cboServerType.Text & "' and oemtype = '" & cboOemType.Text & "'"
            Dim dt As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, strSQL)
            If dt.Rows.Count > 0 Then
                UpdateStatus("DSN Name and types already Exists for this Partner", "Red")
                Exit Sub
            End If

            Security = New SecurityManagement()
            Dim encrtPword As String = ""
            ' Trusted connections store an empty password, which the double-click handler reads as
            ' "no password".
            If ckTrusted.Checked Then
                encrtPword = ""
            Else
                encrtPword = Security.EncryptData(txtPassword1.Text)
            End If

            ' istrusted is written as 0 or 1. serverdestination takes the combo's value ("SQL" or
            ' "AZURE"), not its display text.
            strSQL = "insert into SQLServers (DSNName, serverName, port, defaultdatabase, servertype, oemtype, username,pword,partnerid, serverdestination, istrusted) values(" &
                        "'" & ic(txtDSNName.Text.Trim) & "'," &
                        "'" & ic(txtServer.Text.Trim) & "'," &
                        "'" & ic(txtPort.Text) & "'," &
                        "'" & ic(txtDB.Text.Trim) & "'," &
                        "'" & cboServerType.Text & "'," &
                        "'" & cboOemType.Text & "'," &
                        "'" & ic(txtUserName.Text) & "'," &
                        "'" & ic(encrtPword) & "'," &
                        iPartnerId & ",'" & cboServerDestination.SelectedValue & "'," & iTrusted & ")"

            ' On failure the SQL is logged and the entered values stay on screen.
            If ExecuteNonQuerySql_inMSSQL(strSQL, License.strLicenseServerdsn, True) <> 0 Then
                writeOutToLog(strSQL, True, "Error: " & Err.Description() & "Unable to saves Values Entered.")
                Exit Sub
            Else
                btnCancel_Click(sender, e)
                buildform()
                UpdateStatus("Record Added.")
            End If


        Catch ex As Exception
            MsgBox("Error: " & Err.Description() & vbCrLf & "Unable to save Values Entered.", MsgBoxStyle.Critical)

        End Try
    End Sub
    ''' <summary>
    ''' Writes every editable column back to the row picked by double-click. The password is always
    ''' re-encrypted, and trusted entries store an empty password.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Dim strSQL As String = ""
        Dim strEncryptPword As String = ""
        Dim iTrusted As Integer = 0
        Try
            If ckTrusted.Checked = False Then
                If ic(txtPassword1.Text.Trim) = "" Then
                    UpdateStatus("Passwords cannot be blank", "Red")
                    txtPassword1.Focus()
                    Exit Sub
                End If
                ' Confirmation is checked only when the password differs from the one loaded. For
                ' example, if the user changes only the port and leaves the second box empty, the
                ' update still goes through.
                If origpWord <> txtPassword1.Text Then
                    If ic(txtPassword1.Text) <> ic(txtPassword2.Text) Then
                        UpdateStatus("Passwords do not match", "Red")
                        txtPassword1.Focus()
                        Exit Sub
                    End If
                End If

                Security = New SecurityManagement()
                strEncryptPword = Security.EncryptData(txtPassword1.Text)
                iTrusted = 0
            Else
                iTrusted = 1
            End If

            ' DSNName and partnerid are not in the SET list, so they never change. Server type and
            ' OEM type can change, because the WHERE clause uses the saved originals.
            strSQL = "update SQLServers set servername = '" & ic(txtServer.Text.Trim) & "', " &
                                            "port = '" & ic(txtPort.Text.Trim) & "', " &
                                            "defaultdatabase = '" & ic(txtDB.Text.Trim) & "', " &
                                            " username='" & ic(txtUserName.Text.Trim) & "', " &
                                            "Pword = '" & ic(strEncryptPword) & "', " &
                                             "servertype  ='" & ic(cboServerType.Text.Trim) & "', " &
                                             "oemtype  = '" & ic(cboOemType.Text.Trim) & "', " &
                                             "serverdestination = '" & ic(CStr(cboServerDestination.SelectedValue)) & "', " &
                                             "istrusted = " & iTrusted & " " &
                                             "where partnerid = " & strPartnerid_Orig & " and dsnname = '" & ic(strdsnname_orig) & "' and ServerType = '" & ic(strServerType_Orig) & "' and oemtype = '" & ic(strOemType_Orig) & "'"

            If ExecuteNonQuerySql_inMSSQL(strSQL, License.strLicenseServerdsn, True) <> 0 Then
                UpdateStatus("Sorry we seem to be having an issue updating your server changes", "")
                Exit Sub
            End If
            ' Resets to add mode and reloads the grid so the changed values show.
            btnCancel_Click(sender, e)
            buildform()
            btnDelete.Enabled = False
            btnUpdate.Enabled = False
            UpdateStatus("Record Updated.")
        Catch ex As Exception
            UpdateStatus("Error: Unable to Update Server Entered.")
            writeOutToLog(ex, True, "Error: " & Err.Description() & vbCrLf & "Unable to Update Server Entered.")

        End Try

    End Sub
    ''' <summary>
    ''' An empty colour shows the message in black. Any other value is passed to getColor, for
    ''' example "Red". Each message also stamps the current short time into LastTime.
    ''' </summary>
    Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            statusbar.ForeColor = Color.Black
        Else

            statusbar.ForeColor = getColor(strcolor)
        End If
        statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        ' Closes the form, then releases its resources.
        Me.Close()
        Dispose()
    End Sub
    Private Sub ckShow_CheckedChanged(sender As Object, e As EventArgs) Handles ckShow.CheckedChanged
        If ckShow.Checked = True Then
            ' Setting PasswordChar to Nothing shows the typed characters instead of masking them.
            txtPassword1.PasswordChar = Nothing
            txtPassword2.PasswordChar = Nothing
        Else
            txtPassword1.PasswordChar = "*"
            txtPassword2.PasswordChar = "*"
        End If

    End Sub
    ''' <summary>
    ''' Tests the values as typed, not as stored, including the plain password from the first box.
    ''' It does nothing when the DSN name is blank.
    ''' </summary>
    Private Sub btnTest_Click(sender As Object, e As EventArgs) Handles btnTest.Click
        Dim b_USeAzure As Boolean = False
        Dim bTrusted As Boolean = False
        If txtDSNName.Text <> "" Then
            ' The "AZURE" destination value turns on the Azure option when the connection string
            ' is built.
            If cboServerDestination.SelectedValue = "AZURE" Then b_USeAzure = True
            If ckTrusted.Checked Then bTrusted = True

            Dim strDSX As String = BuildDSN(txtServer.Text, txtPort.Text, txtDB.Text, txtUserName.Text, txtPassword1.Text, b_USeAzure, bTrusted)
            ' Shows a wait cursor while the connection attempt blocks the UI thread.
            Cursor = Cursors.WaitCursor
            ' A nonzero result from verifySQLConnection counts as failure, and zero counts as
            ' success.
            If verifySQLConnection(strDSX) <> 0 Then
                UpdateStatus("Unable to Connect to Verify Server Information", "Red")
            Else
                UpdateStatus("Connection Successful!")
            End If
            Cursor = Cursors.Arrow
        End If
    End Sub
    ''' <summary>
    ''' Each row pairs the display text with a stored value. The value ("SQL" or "AZURE") is what
    ''' Add and Update save, what a double-click selects by, and what btnTest_Click checks.
    ''' </summary>
    Sub BuildServerDestinations()
        Try
            Dim dtServerDestinations As New DataTable()
            dtServerDestinations.Columns.Add("Text", GetType(String))
            dtServerDestinations.Columns.Add("Value", GetType(String))

            dtServerDestinations.Rows.Add("From SQL Server", "SQL")
            dtServerDestinations.Rows.Add("From AZURE", "AZURE")

            cboServerDestination.DataSource = dtServerDestinations
            cboServerDestination.DisplayMember = "Text"
            cboServerDestination.ValueMember = "Value"
            ' Index 0 makes "From SQL Server" the default destination.
            cboServerDestination.SelectedIndex = 0
        Catch ex As Exception
            writeOutToLog(ex, True, "Error building Server types")
        End Try
    End Sub

    Private Sub dgServers_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgServers.CellContentClick

    End Sub

End Class
