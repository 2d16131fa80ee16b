' Maintains the list of server connections in tblServers and lets the user add, update, delete and
' test them. BuildServers reads every row into the grid, and double-clicking a row copies its
' cells into the edit boxes and switches the buttons into edit mode. Add, Update and Delete each
' write through ExecuteNonQuerySql_inVistaDB, then call btnCancel_Click to clear the boxes and
' buildform to reload the grid. The server-type combo box must be filled by BuildDropDowns before
' any row is loaded, because rows select into it by value.
Option Explicit On

Public Class frmServers
    ''' <summary>
    ''' Set on double-click from the selected row's database and server cells.
    ''' </summary>
    Dim strOrigdb As String = ""
    Dim strOrigServer As String = ""
    Dim strServerType As String = ""
    Private Sub frmServers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strTitle As String = My.Application.Info.ProductName.ToString

        Me.CenterToScreen()
        Me.BackColor = Color.White

        ' DropDownList stops free typing, so SelectedValue is always one of the values that
        ' BuildDropDowns supplies.
        cboServerType.DropDownStyle = ComboBoxStyle.DropDownList
        BuildDropDowns()
        UpdateStatus("Double Click to update existing Location", "")

        Call buildform()

    End Sub

    Sub buildform()
        ' Columns are cleared as well as rows, because BuildServers adds its columns again on each
        ' load and would otherwise add them twice.
        dgServers.Rows.Clear()
        dgServers.Columns.Clear()
        ' 1433 is the default port that a new entry starts with. btnCancel_Click resets the box to
        ' the same value.
        txtPort.Text = "1433"

        Try
            BuildServers()
            btnCancel.Enabled = False
            txtServer.Enabled = True
            Me.CenterToParent()
        Catch ex As Exception
            writeOutToLog(ex, False)
            MsgBox("Error On Save: " & ex.Message, MsgBoxStyle.Critical)
        End Try


    End Sub
    Private Sub BuildServers()
        Dim dtServers As DataTable
        Dim objRow As Data.DataRow
        Dim iRow As Integer = 0

        '****************************************'
        'BUILD list of Authorized Servers'
        'Needed to limit Servers that can have data uploaded to, as we didn't want to limit upload capbilities of other servers'
        'most the time
        '**************************************
        Try
            dtServers = getDatabaseRecords("Select * from tblServers", My.Settings.dsInformationWarehouse)
            ' When the table is empty, no columns are added and the grid stays blank.
            If dtServers.Rows.Count > 0 Then
                ' The order of these columns fixes the cell indexes 0 to 6 that
                ' dgServers_DoubleClick reads. Inserting a column here shifts every one of those
                ' indexes.
                dgServers.Columns.Add("DSNName", "DSNName")
                dgServers.Columns.Add("Server", "ServerName")

                dgServers.Columns.Add("ServerType", "ServerType")
                dgServers.Columns.Add("Port", "Port")
                dgServers.Columns.Add("Database", "DefaultDatabase")
                dgServers.Columns.Add("UserName", "UserName")
                dgServers.Columns.Add("isTrusted", "isTrusted")

                ' iRow follows the row that Rows.Add has just appended. The grid was cleared
                ' first, so the first record goes to row 0, the second to row 1, and so on.
                For Each objRow In dtServers.Rows
                    dgServers.Rows.Add()
                    dgServers.Rows(iRow).Cells("DSNName").Value = objRow("DSNName").ToString
                    dgServers.Rows(iRow).Cells("Server").Value = objRow("ServerName").ToString
                    dgServers.Rows(iRow).Cells("ServerType").Value = objRow("ServerType").ToString
                    dgServers.Rows(iRow).Cells("Port").Value = objRow("Port").ToString
                    dgServers.Rows(iRow).Cells("Database").Value = objRow("DefaultDatabase").ToString
                    dgServers.Rows(iRow).Cells("username").Value = objRow("username").ToString
                    dgServers.Rows(iRow).Cells("isTrusted").Value = objRow("isTrusted").ToString
                    iRow = iRow + 1
                Next
                dgServers.AutoResizeColumns()
                dgServers.RowHeadersVisible = False
            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

    Private Sub dgServers_DoubleClick(sender As Object, e As EventArgs) Handles dgServers.DoubleClick
        If dgServers.CurrentRow Is Nothing Then Exit Sub
        ' Cells are read by position, in the order they were added in BuildServers: 0 is DSNName,
        ' 1 is Server, 2 is ServerType, 3 is Port, 4 is Database, 5 is UserName and 6 is
        ' isTrusted.
        txtDSNName.Text = dgServers.Rows(dgServers.CurrentRow.Index).Cells(0).Value.ToString
        txtServer.Text = dgServers.Rows(dgServers.CurrentRow.Index).Cells(1).Value.ToString
        cboServerType.SelectedValue = dgServers.Rows(dgServers.CurrentRow.Index).Cells(2).Value.ToString
        txtPort.Text = dgServers.Rows(dgServers.CurrentRow.Index).Cells(3).Value.ToString
        txtDB.Text = dgServers.Rows(dgServers.CurrentRow.Index).Cells(4).Value.ToString
        txtUserName.Text = dgServers.Rows(dgServers.CurrentRow.Index).Cells(5).Value.ToString

        ' The cell holds text, so only the exact string "True" checks the box. For example, a
        ' stored true becomes "True" through ToString and checks it, while "False" or an empty
        ' cell leaves it unchecked.
        ckTrusted.Checked = (dgServers.Rows(dgServers.CurrentRow.Index).Cells(6).Value.ToString = "True")
        strOrigdb = dgServers.Rows(dgServers.CurrentRow.Index).Cells(4).Value.ToString
        strOrigServer = dgServers.Rows(dgServers.CurrentRow.Index).Cells(1).Value.ToString

        btnDelete.Enabled = True
        btnAdd.Enabled = False
        btnUpdate.Enabled = True
        btnCancel.Enabled = True
        ' The DSN name is the key that update and delete match on, so it is locked while a row is
        ' being edited.
        txtDSNName.Enabled = False


    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        txtDSNName.Text = ""
        txtServer.Text = ""
        txtPort.Text = "1433"
        txtDB.Text = ""
        txtUserName.Text = ""
        txtPassword1.Text = ""
        ' Unchecking ckShow raises its CheckedChanged handler, which masks the password again. If
        ' the box was already unchecked, no event fires.
        ckShow.Checked = False

        btnAdd.Enabled = True
        btnDelete.Enabled = False
        btnUpdate.Enabled = False
        btnCancel.Enabled = False
        txtDSNName.Enabled = True
        ckTrusted.Checked = False
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        If txtDSNName.Text.Trim = "" Then
            UpdateStatus("DSN Name to delete cannot be blank")
            txtServer.Focus()
            Exit Sub
        End If
        '*************************************************************************************
        'Prompt to verify Delete
        '************************************************************************************
        If MsgBox("DSN NAme will be permantly Deleted. Continue Anyway?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, Application.ProductName) = MsgBoxResult.No Then
            UpdateStatus("Delete Cancelled")
            Exit Sub
        End If

        Dim strSQL = "delete from tblServers where dsnName = '" & ic(txtDSNName.Text.Trim) & "'"

        Try
            ' Any nonzero return from ExecuteNonQuerySql_inVistaDB counts as failure. The form is
            ' then left as it was so that the user can retry.
            If ExecuteNonQuerySql_inVistaDB(strSQL, My.Settings.dsInformationWarehouse) <> 0 Then
                UpdateStatus("Error: " & Err.Description & vbNewLine & "Unable to Delete Server Entered.")
                Exit Sub
            End If
            ' Clearing the boxes comes before the reload. buildform then disables Cancel, and the
            ' line below disables Delete again after the reset.
            btnCancel_Click(sender, e)
            buildform()

            btnDelete.Enabled = False
            UpdateStatus("Record Deleted.")

        Catch ex As Exception
            writeOutToLog(ex, True, "Error: Unable to Delete Selected Record: " & ic(txtServer.Text.Trim))

        End Try

    End Sub


    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        '*************************************************************************************
        'DSN Name can't be blank 
        'DSNName can't be more than 50 characters
        'Server name can't be blank 
        'Server name can't be more than 255 characters
        'Database name can't be more than 255 characters

        'if update and name does not exist, add the name
        '************************************************************************************
        If txtDSNName.Text.Trim = "" Then
            UpdateStatus("DSN Name cannot be blank", "red")
            txtDSNName.Focus()
            Exit Sub
        End If
        If txtDSNName.Text.Length > 50 Then
            UpdateStatus("DSN Name cannot be more than 50 characters", "Red")
            txtDSNName.Focus()
            Exit Sub
        End If

        If txtServer.Text.Trim = "" Then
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

        Try


            Dim strSQL = "Select * from tblServers where dsnName = '" & ic(txtDSNName.Text) & "'"
            Dim dtMetrics = getDatabaseRecords(strSQL, My.Settings.dsInformationWarehouse)

            ' Any existing row with the same DSN name stops the insert, so each DSN name appears
            ' only once in the table.
            If dtMetrics.Rows.Count > 0 Then
                UpdateStatus("Database Name Already Exists on this Server", "Red")
                Exit Sub
            End If

            strSQL = "insert into tblServers (DSNName, serverName, port, defaultdatabase,username, ServerType, istrusted) values('" & ic(txtDSNName.Text.Trim) & "','" & ic(txtServer.Text.Trim) &
                "','" & ic(txtPort.Text) &
                "','" & ic(txtDB.Text.Trim) & "','" &
                  ic(txtUserName.Text) & "','" & cboServerType.SelectedValue & "','" & ckTrusted.Checked & "')"

            If ExecuteNonQuerySql_inVistaDB(strSQL, My.Settings.dsInformationWarehouse) <> 0 Then
                writeOutToLog(strSQL, True, "Error: " & Err.Description & "Unable to saves Values Entered.")
                Exit Sub
            End If
            btnCancel_Click(sender, e)
            buildform()
            UpdateStatus("Record Added.")

        Catch ex As Exception
            MsgBox("Error: " & Err.Description & vbNewLine & "Unable to save Values Entered.", MsgBoxStyle.Critical, Nothing)
        End Try

    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        Try

            ' Every column except the DSN name is rewritten from the boxes, and the row is matched
            ' by the DSN name that was locked on double-click. If no row matches, only the return
            ' code shows the result.
            If ExecuteNonQuerySql_inVistaDB("update tblServers set servername = '" & ic(txtServer.Text.Trim) & "', port = '" &
                                         ic(txtPort.Text.Trim) & "', defaultdatabase = '" & ic(txtDB.Text.Trim) & "',  username='" & ic(txtUserName.Text.Trim) & "', servertype='" & cboServerType.SelectedValue & "', isTrusted = " & ckTrusted.Checked & " where dsnName  = '" & ic(txtDSNName.Text) & "'", My.Settings.dsInformationWarehouse) <> 0 Then
                UpdateStatus("Error: Unable to Update Server Entered.", "Red")
                Exit Sub
            End If


            btnCancel_Click(sender, e)
            buildform()
            ' btnCancel_Click has already disabled these buttons. They are set again here after
            ' the reload.
            btnDelete.Enabled = False
            btnUpdate.Enabled = False
            UpdateStatus("Record Updated.")
        Catch ex As Exception
            UpdateStatus("Error: Unable to Update Server Entered.")
            writeOutToLog(ex, True, "Error: " & Err.Description & vbNewLine & "Unable to Update Server Entered.")
        End Try

    End Sub
    Public Sub UpdateStatus(ByVal strNewStatus As String, Optional ByVal strcolor As String = "")

        ' An empty color means black text. Any other name is passed to getColor, so callers use
        ' words such as "Red" or "red".
        If strcolor = "" Then
            statusbar.ForeColor = Color.Black
        Else
            statusbar.ForeColor = getColor(strcolor)
        End If

        statusbar.Text = strNewStatus
        ' The time shows when the message was written, so a repeated identical message can still
        ' be seen as new.
        LastTime.Text = Now.ToShortTimeString

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
        MyBase.Dispose()
    End Sub

    Private Sub ckShow_CheckedChanged(sender As Object, e As EventArgs) Handles ckShow.CheckedChanged
        If ckShow.Checked Then
            txtPassword1.PasswordChar = ""
        Else
            txtPassword1.PasswordChar = "*"
        End If
    End Sub

    Private Sub btnTest_Click(sender As Object, e As EventArgs) Handles btnTest.Click

        Dim azure = False
        Dim trusted = False

        ' "AZURE" is the Value column of the second entry that BuildDropDowns adds. Any other
        ' selection is treated as SQL Server.
        If cboServerType.SelectedValue = "AZURE" Then
            azure = True
        End If
        If ckTrusted.Checked Then
            trusted = True
        End If

        ' The connection is built from the boxes as they currently stand, and this is the only
        ' place where the password is read. An entry can therefore be tested before it is saved.
        Dim strConnection = BuildDSN(txtServer.Text, txtPort.Text, txtDB.Text, txtUserName.Text, txtPassword1.Text, azure, trusted)

        ' The check runs on the UI thread, so the wait cursor is the only feedback until
        ' verifySQLConnection returns. A nonzero result is reported as a failure.
        Cursor = Cursors.WaitCursor
        If verifySQLConnection(strConnection) <> 0 Then
            UpdateStatus("Unable to Connect to Verify Server Information", "Red")
        Else
            UpdateStatus("Connection Successful!")
        End If
        Cursor = Cursors.Arrow
    End Sub

    Public Sub BuildDropDowns()

        ' we need to build the connection combo box table and assign it to the combo box
        Dim dt As DataTable
        dt = New DataTable

        ' Text is what the user sees, and Value is what is stored in tblServers.ServerType and
        ' compared in btnTest_Click.
        dt.Columns.Add("Text", GetType(String))

        dt.Columns.Add("Value", GetType(String))

        dt.Rows.Add("From SQL Server", "SQL")

        dt.Rows.Add("From AZURE", "AZURE")

        cboServerType.DataSource = dt
        cboServerType.DisplayMember = "Text"
        cboServerType.ValueMember = "Value"
        ' Index 0 selects SQL Server as the default for new entries.
        cboServerType.SelectedIndex = 0

    End Sub

    Private Sub dgServers_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgServers.CellContentClick

    End Sub

    Private Sub ckPassword_CheckedChanged(sender As Object, e As EventArgs) Handles ckPassword.CheckedChanged
        ' Does the same as ckShow_CheckedChanged: either check box can unmask the same password
        ' box.
        If ckPassword.Checked Then
            txtPassword1.PasswordChar = ""
        Else
            txtPassword1.PasswordChar = "*"
        End If
    End Sub
End Class
