' Lets a user define a data source, meaning a source name, an ODBC DSN, a source SQL and a
' source-PK SQL, check both queries against the DSN, and save the definition. Behaviour splits on
' lpartnerSettings.CYTEZAOnly. In that mode queries go straight to the ODBC DSN, and a save goes
' into the temp database and is then written out as a .SRC file by CYTEZAMgmt. Otherwise queries
' run against StrSRCReposity, which is resolved when a DSN is picked, and definitions live in
' tblSourceSQL of the partner repository. Load must finish first, because it builds the temp
' database, CYTEZAMgmt, the partner id and the DSN list. isSaved drives the exit prompt, and the
' temp database file is removed on closing.
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Win32

Public Class FrmCYTEZASource
    ''' <summary>
    ''' Copy of the file-name box as Load sets it in CYTEZAOnly mode.
    ''' </summary>
    Dim strOrigDir As String = ""
    ''' <summary>
    ''' Built in Load on the same temp database as dbToUse, then used by btnSave_Click and
    ''' LoadAnExistingSourceFromTextFile.
    ''' </summary>
    Public CYTEZAMgmt As CYTEZAManagement
    ''' <summary>
    ''' Starts True so an untouched form closes without a prompt. Fetching sample data or a user DSN
    ''' pick sets it False, and a successful save sets it True again.
    ''' </summary>
    Dim isSaved As Boolean = True
    ''' <summary>
    ''' Set True only as the last step of Load, so cbODBCName_SelectedIndexChanged resolves no
    ''' connection string before the form is set up.
    ''' </summary>
    Dim isLoaded As Boolean = False
    ''' <summary>
    ''' Taken from My.Settings.DevMachine. It filters the SQLServers query in BuildDSNS and is
    ''' passed upper-cased to getConnectionString.
    ''' </summary>
    Dim strServerType As String = ""
    ''' <summary>
    ''' Partner id from the license. The value 1 makes BuildDSNS list DSNs without a partner filter.
    ''' </summary>
    Dim strpartnerid As String = ""
    ''' <summary>
    ''' Partner repository connection string. In non-CYTEZAOnly mode every tblSourceSQL read and
    ''' write goes through it.
    ''' </summary>
    Dim strCYTEZARepository As String = ""
    ''' <summary>
    ''' Connection string for the chosen DSN. It stays empty until a DSN is selected after Load in
    ''' non-CYTEZAOnly mode.
    ''' </summary>
    Dim StrSRCReposity As String = ""
    Dim strPartnerRepository As String = ""
    ''' <summary>
    ''' A full "Data Source=..." string, not a bare path. The same value is passed to the
    ''' temp-database helpers and to CYTEZAManagement.
    ''' </summary>
    Dim dbToUse As String
    Dim lpartnerSettings As PartnerSettings
    Dim strCYTEZADir As String

    ''' <summary>
    ''' Builds the temp database name from the TempDirectory parameter plus the current time with
    ''' "/", " " and ":" replaced by "0". A time part of "10:05:09" becomes "10005009", for example,
    ''' and ".dat" is appended. Load creates the database, so the name must exist before the form
    ''' loads.
    ''' </summary>
    Sub New(ByVal pPartnerSettings As PartnerSettings)
        dbToUse = "Data Source=" & GetSysParm("TempDirectory", getActiveGuid(), "", False) & "\" & Replace(Replace(Replace(Now.ToString(), "/", "0"), " ", "0"), ":", "0") & ".dat"
        InitializeComponent()
        strServerType = My.Settings.DevMachine
        lpartnerSettings = pPartnerSettings
        strCYTEZARepository = lpartnerSettings.cytezaRepositoryConnectionString
    End Sub

    ''' <summary>
    ''' If the CYTEZA directory cannot be created, Load returns early and isLoaded stays False.
    ''' cbODBCName_SelectedIndexChanged then never sets StrSRCReposity.
    ''' </summary>
    Private Sub FrmNewCYTEZASource_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim l_WindowTitle As String = My.Application.Info.ProductName.ToString
        Me.CenterToScreen()
        Me.BackColor = Color.White
        writeOutToLog("Creating Temp db: " & dbToUse)
        ' The temp database is created before CYTEZAManagement is given the same dbToUse.
        CreateTempDataBase(dbToUse)
        CYTEZAMgmt = New CYTEZAManagement(lpartnerSettings, dbToUse)
        ' The field strCYTEZADir falls back to CYTEZA in the Documents folder and is the start folder for the open dialog.
        ' The local declared further down shadows it.
        strCYTEZADir = GetSysParm("CYTEZA File-Directory", "MACHINE", IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "CYTEZA"), False)
        If CreateDirectoryIfNotExists(strCYTEZADir, True) <> 0 Then
            writeOutToLog("Unable to create directory: " & strCYTEZADir)
            Return
        End If
        ' DropDownList limits the box to the listed DSNs, which come from the license server and,
        ' in CYTEZAOnly mode, from the registry.
        cbODBCName.DropDownStyle = ComboBoxStyle.DropDownList

        ' License must be set before BuildDSNS, which reads License.strLicenseServerdsn.
        License = New LicenseManagement
        strpartnerid = License.getPartnerId(License.MachineGUID)

        ' BuildDSNS clears the list and fills it from the license server. In CYTEZAOnly mode
        ' DsnLookup then adds the local DSNs without clearing, so both sets appear.
        Call BuildDSNS("SRC", strpartnerid)

        ' The file-name box is shown only in CYTEZAOnly mode because only that mode saves to a
        ' .SRC file.
        If lpartnerSettings.CYTEZAOnly Then
            lblFilename.Visible = True
            txtFileName.Visible = True
            DsnLookup()
            Dim strCYTEZADir As String = ""
            ' The default here is "", unlike the field's Documents fallback, so an unset parameter
            ' leads to the temp-path branch below.
            strCYTEZADir = GetSysParm("CYTEZA File-Directory", "MACHINE", "", False)

            If Len(strCYTEZADir) > 0 Then
                ' A trailing "\" is kept on the folder because btnSave_Click appends the source
                ' name directly. For example, "c:\CYTEZA" becomes "c:\CYTEZA\", and a source named
                ' Ledger saves as "c:\CYTEZA\Ledger.SRC".
                If Mid(strCYTEZADir, Len(strCYTEZADir)) <> "\" Then
                    txtFileName.Text = strCYTEZADir & "\"
                Else
                    txtFileName.Text = strCYTEZADir
                End If
            Else
                ' This fallback already contains ".src", so btnSave_Click uses it as the full file
                ' name rather than as a folder. GetTempPath ends with a separator, so the result
                ' is a direct file under the temp folder.
                txtFileName.Text = System.IO.Path.GetTempPath & "MySourcedata.src"
            End If

            strOrigDir = txtFileName.Text
        Else
            lblFilename.Visible = False
            txtFileName.Visible = False

        End If
        ' Row headers are hidden so the grid shows only the data columns.
        dgSampleData.RowHeadersVisible = False
        isLoaded = True
        UpdateStatus("Enter Data Items Then hit Get Data to Verify")
    End Sub
    ''' <summary>
    ''' Collects DSN names from the subkeys of HKLM\Software\ODBC\ODBC.INI. Each parent key is
    ''' closed once its child is opened, and a missing key at any level adds nothing. Entries are
    ''' appended to the combo without clearing it and without removing names already listed.
    ''' </summary>
    Private Sub DsnLookup()
        Dim dsnList As New List(Of String)()
        Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software")
        If regKey IsNot Nothing Then
            Dim parentKey As RegistryKey = regKey
            regKey = regKey.OpenSubKey("ODBC")
            parentKey.Close()
            If regKey IsNot Nothing Then
                parentKey = regKey
                regKey = regKey.OpenSubKey("ODBC.INI")
                parentKey.Close()
                If regKey IsNot Nothing Then
                    For Each dsn In regKey.GetSubKeyNames()
                        ' "ODBC Data Sources" is the index subkey, not a DSN. UCase makes the
                        ' check ignore case.
                        If UCase(dsn) <> "ODBC DATA SOURCES" Then
                            dsnList.Add(dsn)
                        End If
                    Next
                    regKey.Close()
                End If
            End If
        End If

        For Each dsn In dsnList
            cbODBCName.Items.Add(dsn)
        Next
    End Sub

    ''' <summary>
    ''' Both the source name and a DSN are required before querying. isSaved becomes False even when
    ''' the query then fails, because getSampleData reports errors itself and returns normally.
    ''' </summary>
    Private Sub btnGetFieldName_Click(sender As System.Object, e As System.EventArgs) Handles btnGetFieldName.Click
        If txtSQLSourceName.Text = "" Then
            UpdateStatus("Please Select/Enter a Source Name", "Red")
            Exit Sub
        End If

        If cbODBCName.Text = "" Then
            UpdateStatus("Please Select an ODBC Name", "Red")
            Exit Sub
        End If

        Call getSampleData()
        isSaved = False
    End Sub

    ''' <summary>
    ''' Runs the source SQL and requires eight named columns. It then rebuilds the grid with nine
    ''' columns, where Balance is optional, shows at most 101 rows and insists that some row has a
    ''' blank RowPkParent, which marks a top-level node. Every failure goes to the status bar or a
    ''' dialog rather than being thrown.
    ''' </summary>
    Private Sub getSampleData()
        Dim tbl As Data.DataTable
        Dim ctr As Integer = 0
        Dim lodbcDSN As String = ""
        Dim gotTopOfHierarchy As Boolean = False
        Dim isValid = True
        Try
            UpdateStatus("Starting...")
            'To be sure we have the proper DSN select the current one selected in the Dropdown.
            Me.Cursor = Cursors.WaitCursor
            dgSampleData.Rows.Clear()
            ' The DSN is read from the combo text at the moment of the call.
            lodbcDSN = cbODBCName.Text
            Me.Cursor = Cursors.WaitCursor
            If lpartnerSettings.CYTEZAOnly Then
                ' In CYTEZAOnly mode the DSN is used directly through ODBC with a trusted connection.
                ' Otherwise the query runs against StrSRCReposity, which only
                ' cbODBCName_SelectedIndexChanged sets.
                tbl = getDatabaseRecords(txtSourceSql.Text, "DSN=" & lodbcDSN & "; Trusted_Connection=Yes;", "")
            Else
                If verifySQLConnection(StrSRCReposity) <> 0 Then
                    Dim helpForm As New frmHelp
                    helpForm.lblFieldName.Text = "Unable to run SQL"
                    helpForm.pcBlank.Text = "Possible reasons: " & vbCrLf & vbCrLf &
                            "DSN definition not set up correctly" & vbCrLf &
                            "DSN Server currently unavailable." & vbCrLf & vbCrLf &
                            "Please try back later or contact your partner if problem persists"
                    helpForm.pcBlank.Visible = True
                    helpForm.ShowDialog()
                    helpForm.Dispose()
                    Me.Cursor = Cursors.Arrow
                    Exit Sub
                End If
                tbl = getDatabaseRecordsSQL(StrSRCReposity, txtSourceSql.Text)
            End If
            Me.Cursor = Cursors.Arrow
            Dim lstrError As String = "Field(s) Missing: "
            ' DataTable column lookups ignore case when the name is unambiguous, so the
            ' "Accounttype" check here and the "AccountType" read below match the same column.
            If Not tbl.Columns.Contains("SourcePk") Then
                lstrError = lstrError & "SourcePk "
                isValid = False
            End If
            If Not tbl.Columns.Contains("RowPk") Then
                lstrError = lstrError & "RowPk "
                isValid = False
            End If
            If Not tbl.Columns.Contains("Description") Then
                lstrError = lstrError & "Description "
                isValid = False
            End If
            If Not tbl.Columns.Contains("RowPkParent") Then
                lstrError = lstrError & "RowPkParent "
                isValid = False
            End If
            If Not tbl.Columns.Contains("ModelFilter") Then
                lstrError = lstrError & "ModelFilter "
                isValid = False
            End If
            If Not tbl.Columns.Contains("AccountNbr") Then
                lstrError = lstrError & "AccountNbr "
                isValid = False
            End If
            If Not tbl.Columns.Contains("Accounttype") Then
                lstrError = lstrError & "Accounttype "
                isValid = False
            End If
            If Not tbl.Columns.Contains("Active") Then
                lstrError = lstrError & "Active "
                isValid = False
            End If
            ' All missing names are reported at once. If RowPk and Active are absent, the label
            ' reads "Field(s) Missing: RowPk Active ".
            If Not isValid Then
                Me.Cursor = Cursors.Arrow
                Dim formerrorMessage As New ErrorMessage
                formerrorMessage.Text = "Warning Message"
                formerrorMessage.lblErrorinEnglish.Text = lstrError
                formerrorMessage.imgErrortype.Image = My.Resources.imgWarning
                formerrorMessage.lblHeader.Text = "SOURCE SQL is invalid"
                formerrorMessage.txtErrorMessage.Text = "Returned result set MUST include the following fields: " & vbCrLf & vbCrLf & "SourcePk, RowPk, Description, RowPkParent, ModelFilter, AccountNbr, Accounttype,Active  "
                formerrorMessage.ShowDialog()
                formerrorMessage.Dispose()
                Exit Sub
            End If

            ' Columns are rebuilt on every call because btnVerifyPkSql_Click puts a different
            ' column set into the same grid.
            dgSampleData.Columns.Clear()
            dgSampleData.Rows.Clear()
            Dim numRows As Integer = 0
            If tbl.Rows.Count > 0 Then
                Dim dataGridViewColumn As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
                dataGridViewColumn.HeaderText = "SourcePk"
                dataGridViewColumn.Name = "SourcePk"
                Dim dataGridViewColumn2 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
                dataGridViewColumn2.HeaderText = "RowPk"
                dataGridViewColumn2.Name = "RowPk"
                Dim dataGridViewColumn3 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
                dataGridViewColumn3.HeaderText = "Description"
                dataGridViewColumn3.Name = "Description"
                Dim dataGridViewColumn4 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
                dataGridViewColumn4.HeaderText = "RowPkParent"
                dataGridViewColumn4.Name = "RowPkParent"
                Dim dataGridViewColumn5 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
                dataGridViewColumn5.HeaderText = "ModelFilter"
                dataGridViewColumn5.Name = "ModelFilter"
                Dim dataGridViewColumn6 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
                dataGridViewColumn6.HeaderText = "AccountNbr"
                dataGridViewColumn6.Name = "AccountNbr"
                Dim dataGridViewColumn7 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
                dataGridViewColumn7.HeaderText = "AccountType"
                dataGridViewColumn7.Name = "AccountType"
                Dim dataGridViewColumn8 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
                dataGridViewColumn8.HeaderText = "Balance"
                dataGridViewColumn8.Name = "Balance"
                Dim dataGridViewColumn9 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
                dataGridViewColumn9.HeaderText = "Active"
                dataGridViewColumn9.Name = "Active"
                dgSampleData.Columns.AddRange(New DataGridViewColumn() {dataGridViewColumn, dataGridViewColumn2, dataGridViewColumn3, dataGridViewColumn4, dataGridViewColumn5, dataGridViewColumn6, dataGridViewColumn7, dataGridViewColumn8, dataGridViewColumn9})
                Dim intMaxColumn As Integer = tbl.Columns.Count
                For Each mRow In tbl.Rows
                    ' numRows runs from 0 to 100 here, so up to 101 rows are shown. Later rows are
                    ' not shown and are only scanned until a top-level row has been seen.
                    If numRows <= 100 Then
                        dgSampleData.Rows.Add()
                        dgSampleData.Rows(numRows).Cells("SourcePk").Value = mRow("SourcePk").ToString()
                        dgSampleData.Rows(numRows).Cells("RowPk").Value = mRow("RowPk").ToString()
                        dgSampleData.Rows(numRows).Cells("Description").Value = mRow("Description").ToString()
                        dgSampleData.Rows(numRows).Cells("RowPkParent").Value = mRow("RowPkParent").ToString()
                        dgSampleData.Rows(numRows).Cells("ModelFilter").Value = mRow("ModelFilter").ToString()
                        dgSampleData.Rows(numRows).Cells("AccountNbr").Value = mRow("AccountNbr").ToString()
                        dgSampleData.Rows(numRows).Cells("AccountType").Value = mRow("AccountType").ToString()
                        dgSampleData.Rows(numRows).Cells("Active").Value = mRow("Active").ToString()
                        ' A missing Balance column shows "0.0" on every row instead of failing.
                        If tbl.Columns("Balance") Is Nothing Then
                            dgSampleData.Rows(numRows).Cells("Balance").Value = "0.0"
                        Else
                            dgSampleData.Rows(numRows).Cells("Balance").Value = mRow("Balance").ToString()
                        End If
                        numRows = 1 + numRows
                        ' A DBNull parent also gives "" from ToString, so null parents count as
                        ' top-level.
                        If mRow("RowPkParent").ToString() = "" Then
                            gotTopOfHierarchy = True
                        End If
                    Else
                        ' If a top-level row was already among the shown rows, the loop stops at
                        ' the first row past the cap.
                        If gotTopOfHierarchy Then
                            Exit For
                        Else
                            If mRow("RowPkParent").ToString() = "" Then
                                gotTopOfHierarchy = True
                            End If
                        End If
                    End If
                Next
            Else
                Me.Cursor = Cursors.Arrow
                ' With no rows the grid keeps the new columns but is empty.
                UpdateStatus("No Records found for Sql as Written ...")
                Exit Sub
            End If
            ' Without a top-level row the sample rows stay visible, but the status turns red.
            If Not gotTopOfHierarchy Then
                Me.Cursor = Cursors.Arrow
                UpdateStatus("No nodes found for the top of the hierarchy. Make sure top level nodes have a blank parentid.", "Red")
                Exit Sub
            End If
            Me.Cursor = Cursors.Arrow
            UpdateStatus("Showing Sample Data...")

        Catch ex As Exception
            ' Connection and SQL errors both end here, and the exception text is added to the
            ' status.
            Me.Cursor = Cursors.Arrow
            UpdateStatus("Data cannot be found, Verify sql statement is valid and/or the correct ODBC is selected" & vbCrLf & ex.Message, "Red")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' An empty colour means black. Any other colour name goes through getColor. Every update also
    ''' stamps the current short time.
    ''' </summary>
    Public Sub UpdateStatus(ByVal strNewStatus As String, Optional ByVal strcolor As String = "")
        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = (getColor(strcolor))
        End If
        Statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString()
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        Dim pTable As New Data.DataTable
        Dim strCompanyName As String
        ' ElseIf is used so that a blank name stops the save even without an Exit Sub.
        If txtSQLSourceName.Text = "" Then
            UpdateStatus("File Name cannot be blank", "Red")
        ElseIf cbODBCName.Text = "Pick an existing DSN" Or cbODBCName.Text = "" Then
            UpdateStatus("You must select a valid DSN", "Red")
            Exit Sub
        Else
            Try
                Dim strSQL As String

                If lpartnerSettings.CYTEZAOnly Then
                    'Insert the data into the temp database
                    'Delete the record if it already exists.
                    strSQL = "Delete from CYTEZADataSource"
                    ExecuteSqlinTempDB(strSQL, dbToUse)
                    ' sourceType is fixed to "UserDefined" for every definition saved here.
                    strSQL = "Insert into CYTEZADataSource (SQLSourceName,dsnName,SourceSql, sourcepksql, sourceType) values('" & ic(txtSQLSourceName.Text) & "','" & ic(cbODBCName.Text) & "','" & ic(txtSourceSql.Text) & "','" & ic(txtSourcePkSql.Text) & "','" & "UserDefined" & "')"
                    ExecuteSqlinTempDB(strSQL, dbToUse)
                    Dim SourceFileName As String = ""

                    ' Any occurrence of ".SRC" in the box, in any case, makes the text the full
                    ' file name. "c:\data\Old.src" is therefore used as is, whatever the source
                    ' name. Otherwise the text is a folder prefix.
                    If InStr(1, UCase(txtFileName.Text), ".SRC", CompareMethod.Binary) <> 0 Then
                        SourceFileName = txtFileName.Text
                    Else
                        SourceFileName = txtFileName.Text & txtSQLSourceName.Text & ".SRC"
                    End If
                    ' Declining the overwrite leaves the existing file, the status and isSaved
                    ' unchanged. Accepting deletes the file before it is rewritten.
                    If File.Exists(SourceFileName) Then
                        If MsgBox("The File : " & txtFileName.Text & " already exists - overwrite it?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, Application.ProductName) = MsgBoxResult.Yes Then
                            File.Delete(SourceFileName)
                        Else
                            Exit Sub
                        End If
                    End If
                    CYTEZAMgmt.WriteOutCYTEZAFile(SourceFileName, True, False, False, False)
                Else
                    ' Deleting by sqlsourcename and then inserting replaces any earlier definition
                    ' of the same name with the new one.
                    ExecuteNonQuerySql_inMSSQL("Delete from tblSourceSQL where sqlsourcename = '" & ic(txtSQLSourceName.Text) & "'", strCYTEZARepository, True)
                    ExecuteNonQuerySql_inMSSQL("Insert into tblSourceSQL(SqlSourceName,DsnName,SourceSQLStatement,SourcePKSqlStatement) values('" & ic(txtSQLSourceName.Text) & "','" & ic(cbODBCName.Text) & "','" & ic(txtSourceSql.Text) & "','" & ic(txtSourcePkSql.Text) & "')", strCYTEZARepository, True)

                End If
                ' Reached only when every save step completed without an exception.
                UpdateStatus("Data Source Saved")
                isSaved = True

            Catch ex As Exception
                Me.Cursor = Cursors.Arrow
                UpdateStatus("Unable to Save Source Data" & vbCrLf & ex.Message, "Red")
                Exit Sub
            End Try
        End If
    End Sub

    Private Sub LoadAnExistingFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadAnExistingFileToolStripMenuItem.Click
        ' In CYTEZAOnly mode definitions come from local .src files. Otherwise they come from the
        ' partner repository.
        If lpartnerSettings.CYTEZAOnly Then
            LoadAnExistingSourceFromTextFile()
        Else
            LoadExistingSourceFromSQL()
        End If

    End Sub
    ''' <summary>
    ''' Clears the form and lists every repository source except 'COA'. The user picks one in
    ''' frmSelectValue, and that definition is then re-read by name.
    ''' </summary>
    Sub LoadExistingSourceFromSQL()
        Dim strSelect As String = ""
        Dim strSQL As String = ""
        Dim dt As Data.DataTable
        Try
            Call initForm()
            strSQL = "Select * from tblSourceSQL where SQLSourceName <> 'COA'"
            dt = getDatabaseRecordsSQL(strCYTEZARepository, strSQL)

            ' An empty repository list stops the load before the picker opens.
            If dt.Rows.Count = 0 Then
                UpdateStatus("Partner has not defined any Sources", "Red")
                Exit Sub
            End If
            Dim frmValueSelected As New frmSelectValue(dt, "USERDEFINED")
            frmValueSelected.ShowDialog()
            strSelect = frmValueSelected.strSelectedSqlSourceName
            frmValueSelected.Dispose()
            ' An empty selection, as when the picker is closed without a choice, leaves the
            ' cleared form as it is.
            If strSelect <> "" Then
                strSQL = "select * from tblSourceSQL where sqlsourcename = '" & ic(strSelect) & "'"
                dt = getDatabaseRecordsSQL(strCYTEZARepository, strSQL)
                ' Exactly one row must match. No match, or duplicate names, gives an error instead
                ' of loading the first row.
                If dt.Rows.Count = 1 Then
                    txtSQLSourceName.Text = dt.Rows(0)("SQLSourceName").ToString()
                    txtSourceSql.Text = dt.Rows(0)("SourceSqlStatement").ToString()
                    txtSourcePkSql.Text = dt.Rows(0)("SourcePkSqlStatement").ToString()
                    cbODBCName.Text = dt.Rows(0)("DSNName").ToString()
                    strSelect = dt.Rows(0)("DSNName").ToString()
                Else
                    UpdateStatus("Unable to retrieve data from Partner CYTEZA Repository", "Red")
                End If
            End If
        Catch ex As Exception
            ' Errors are only logged. The status bar is not updated on this path.
            writeOutToLog(ex, True, "Error Retrieving Partner CYTEZA Repository")
        End Try
    End Sub

    Private Sub CreateANewSourceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateANewSourceToolStripMenuItem.Click
        ' initForm clears the inputs, grid rows and status, but leaves isSaved as it is.
        Call initForm()
        UpdateStatus("Fill in ALL Fields and verify before saving")
    End Sub



    ''' <summary>
    ''' Only this menu item asks about unsaved work. The Closing handler below does not ask.
    ''' </summary>
    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        If okToExit() Then
            Me.Close()
        End If
    End Sub

    Private Function okToExit()
        If Not isSaved Then
            ' DefaultButton2 makes "No" the default, so pressing Enter keeps the form open.
            If MsgBox("Souce Definition has not been saved. Exit Anyway?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, Application.ProductName) = MsgBoxResult.Yes Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' SelectionChangeCommitted fires only on a user pick, so code that sets the DSN while loading
    ''' a definition does not mark the form unsaved.
    ''' </summary>
    Private Sub cbODBCName_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbODBCName.SelectionChangeCommitted
        isSaved = False
    End Sub

    ''' <summary>
    ''' Runs on every close, whatever the path, and removes the temp database file whose path
    ''' getTmpDBPath derives from dbToUse.
    ''' </summary>
    Private Sub FrmCYTEZASource_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If File.Exists(getTmpDBPath(dbToUse)) Then
            File.Delete(getTmpDBPath(dbToUse))
        End If
    End Sub

    ''' <summary>
    ''' Verifies the source-PK SQL, which must return PCCustomerID, sourcepk and CompanyName. In
    ''' non-CYTEZAOnly mode it checks the connection and runs the query in the first Try, then
    ''' checks the columns and fills the grid in the second. Unlike getSampleData, it has no row
    ''' cap.
    ''' </summary>
    Private Sub btnVerifyPkSql_Click(sender As Object, e As EventArgs) Handles btnVerifyPkSql.Click
        Dim tbl As DataTable
        Dim isValid As Boolean = True
        If txtSourcePkSql.Text = "" Then
            UpdateStatus("SQL Statement is blank - Nothing to verify", "Red")
            Exit Sub
        End If

        If cbODBCName.Text = "" Then
            UpdateStatus("Please Select an ODBC Name", "Red")
            Exit Sub
        End If
        Try
            ' The CYTEZAOnly path only checks that at least one row comes back. It neither checks
            ' columns nor fills the grid, and it returns before the second Try.
            If lpartnerSettings.CYTEZAOnly Then
                ' The PK SQL uses the same trusted ODBC DSN string as the sample data query.
                tbl = getDatabaseRecords(txtSourcePkSql.Text, "DSN=" & cbODBCName.Text & "; Trusted_Connection=Yes;", "")
                If tbl.Rows.Count >= 1 Then
                    UpdateStatus("SQL Statement for PK Validated")
                Else
                    UpdateStatus("SQL Statement for PK is not a Valid Statement", "Red")
                End If
                Exit Sub
            Else
                Me.Cursor = Cursors.WaitCursor
                ' A non-zero result from verifySQLConnection stops the check before the query
                ' runs.
                If verifySQLConnection(StrSRCReposity) <> 0 Then
                    Dim helpForm As New frmHelp
                    helpForm.lblFieldName.Text = "Unable to run SQL"
                    helpForm.pcBlank.Text = "Possible reasons: " & vbCrLf & vbCrLf &
            "DSN definition not set up correctly" & vbCrLf &
            "DSN Server currently unavailable." & vbCrLf & vbCrLf &
            "Please try back later or contact your partner if problem persists"
                    helpForm.pcBlank.Visible = True
                    helpForm.ShowDialog()
                    helpForm.Dispose()
                    Me.Cursor = Cursors.Arrow
                    Exit Sub
                End If

                tbl = getDatabaseRecordsSQL(StrSRCReposity, txtSourcePkSql.Text)

                Me.Cursor = Cursors.Arrow

            End If
        Catch ex As Exception
            ' The inner exception's message is preferred when present because it usually carries
            ' the database error text.
            MsgBox("Oops, that SQL statement failed. Hopefully this helps:" & vbCrLf & vbCrLf & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message).ToString(), MsgBoxStyle.SystemModal, "SQL Syntax error")
            Exit Sub
        End Try
        Try
            ' The grid is cleared before the column check, so a failed check leaves it empty.
            dgSampleData.Columns.Clear()
            dgSampleData.Rows.Clear()

            Dim lstrError As String = "Field(s) Missing: "
            If Not tbl.Columns.Contains("PCCustomerID") Then
                lstrError = lstrError & " PCCustomerID "
                isValid = False
            End If
            If Not tbl.Columns.Contains("sourcepk") Then
                lstrError = lstrError & " sourcepk "
                isValid = False
            End If
            If Not tbl.Columns.Contains("CompanyName") Then
                lstrError = lstrError & " CompanyName "
                isValid = False
            End If
            If Not isValid Then
                Me.Cursor = Cursors.Arrow
                Dim formerrorMessage As New ErrorMessage
                formerrorMessage.Text = "Warning Message"
                formerrorMessage.lblErrorinEnglish.Text = lstrError
                formerrorMessage.imgErrortype.Image = My.Resources.imgWarning
                formerrorMessage.lblHeader.Text = "SOURCE PK SQL is invalid"
                formerrorMessage.txtErrorMessage.Text = "Returned result set MUST include the following fields: " & vbCrLf & vbCrLf & "PCCustomerID, SourcePk, CompanyName  "
                formerrorMessage.ShowDialog()
                formerrorMessage.Dispose()
                Exit Sub
            End If
            ' Zero rows is reported only after the column check has passed, because the columns
            ' are known even for an empty result.
            If tbl.Rows.Count = 0 Then
                UpdateStatus("No Records Found - Unable to Validate SQL Statement", "Red")
                Exit Sub
            End If
            Dim ctr As Integer = 0
            Dim dataGridViewColumn As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            dataGridViewColumn.HeaderText = "Cust ID"
            dataGridViewColumn.Name = "PCCustomerID"
            Dim dataGridViewColumn2 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            dataGridViewColumn2.HeaderText = "SourcePk"
            dataGridViewColumn2.Name = "sourcepk"
            dataGridViewColumn2.Width = 300
            Dim dataGridViewColumn3 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            dataGridViewColumn3.HeaderText = "CompanyName"
            dataGridViewColumn3.Name = "CompanyName"
            dataGridViewColumn3.Width = 300
            dgSampleData.Columns.AddRange(New DataGridViewColumn() {dataGridViewColumn, dataGridViewColumn2, dataGridViewColumn3})
            Dim intMaxColumn As Integer = tbl.Columns.Count
            ' Every returned row is added, with ctr indexing the row just added.
            For Each mRow In tbl.Rows
                dgSampleData.Rows.Add()
                dgSampleData.Rows(ctr).Cells("PCCustomerID").Value = mRow("PCCustomerID").ToString()
                dgSampleData.Rows(ctr).Cells("sourcepk").Value = mRow("sourcepk").ToString()
                dgSampleData.Rows(ctr).Cells("CompanyName").Value = mRow("CompanyName").ToString()
                ctr = 1 + ctr
            Next
            UpdateStatus("SQL Statement for PK Validated")
        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            ' Grid errors are logged only, and the status keeps its previous text.
            writeOutToLog(ex, True)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Checks a table for SourcePk and CompanyName. If either is missing it shows a warning dialog
    ''' and returns False, and otherwise it returns True.
    ''' </summary>
    Function CompanydtHasRequiredfields(ByVal tbl As DataTable) As Boolean

        Dim lstrError As String = ""
        Dim isValid As Boolean = True
        If Not tbl.Columns.Contains("SourcePk") Then
            lstrError = lstrError & "SourcePk "
            isValid = False
        End If
        If Not tbl.Columns.Contains("CompanyName") Then
            lstrError = lstrError & "RowPk "
            isValid = False
        End If

        If Not isValid Then
            Me.Cursor = Cursors.Arrow
            Dim formerrorMessage As New ErrorMessage
            formerrorMessage.Text = "Warning Message"
            formerrorMessage.lblErrorinEnglish.Text = lstrError
            formerrorMessage.imgErrortype.Image = My.Resources.imgWarning
            formerrorMessage.lblHeader.Text = "SOURCE SQL is invalid"
            formerrorMessage.txtErrorMessage.Text = "Returned result set MUST include the following fields: " & vbCrLf & vbCrLf & "SourcePk, RowPk, Description, RowPkParent, ModelFilter, AccountNbr, Accounttype,Active  "
            formerrorMessage.ShowDialog()
            formerrorMessage.Dispose()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Fills the DSN combo from the SQLServers table on the license server, for the given oemType,
    ''' this server type and ShowAsDestination = 1, sorted by name. Partner id 1 skips the partner
    ''' filter.
    ''' </summary>
    Private Sub BuildDSNS(ByVal _Oemtype As String, _partnerid As String)
        Dim str As String = ""
        Try
            ' _partnerid is a string compared to a number, so a non-numeric id throws here. The
            ' exception is logged and the list stays unchanged.
            If _partnerid = 1 Then
                str = "Select distinct dsnname from SQLServers where oemType = '" & _Oemtype & "' and serverType = '" & strServerType & "' and ShowAsDestination = 1 order by DSNName  "
            Else
                str = "Select distinct dsnname from SQLServers where oemType = '" & _Oemtype & "' and serverType = '" & strServerType & "' and partnerid = " & _partnerid & " and ShowAsDestination = 1 order by DSNName"
            End If

            ' The query runs before Clear, so a failed query keeps whatever items were listed
            ' before.
            Dim pTable As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, str)
            cbODBCName.Items.Clear()
            For Each mRow As DataRow In pTable.Rows
                cbODBCName.Items.Add(mRow("DSNName").ToString)
            Next
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

    Private Sub cbODBCName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbODBCName.SelectedIndexChanged
        If isLoaded Then
            If Not lpartnerSettings.CYTEZAOnly Then
                ' The DSN name and server type are upper-cased before lookup. In CYTEZAOnly mode the
                ' name is used directly as an ODBC DSN instead.
                Me.StrSRCReposity = getConnectionString(UCase(cbODBCName.Text.ToString), UCase(strServerType), strpartnerid, "SRC", "", "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the form, lets the user pick a .src file, empties the temp table and loads the file
    ''' into it through CYTEZAMgmt. It then reads the single stored definition back into the form.
    ''' The definition is applied only if its DSN is already in the combo list.
    ''' </summary>
    Sub LoadAnExistingSourceFromTextFile()
        Dim strSQL As String
        Dim pTable As Data.DataTable
        Dim fileSelected As String = ""
        Try
            Call initForm()
            OpenFileDialog1.InitialDirectory = strCYTEZADir
            OpenFileDialog1.Filter = "SRC Files|*.src"
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                fileSelected = OpenFileDialog1.FileName
                If fileSelected = "OpenFileDialog1" Then
                    Exit Sub
                End If
                Me.Cursor = Cursors.WaitCursor
                strSQL = "Delete from CYTEZADataSource"
                ExecuteSqlinTempDB(strSQL, dbToUse)
                ' A non-empty return from loadFiletoLocalDb is treated as an error message.
                If CYTEZAMgmt.loadFiletoLocalDb(fileSelected, "") <> "" Then
                    UpdateStatus("Sorry we had an issue loading the xml file to local tables", "Red")
                    Exit Sub
                Else
                    strSQL = "Select * from CYTEZADataSource"
                    pTable = getDatabaseRecords(strSQL, dbToUse)
                    ' Zero rows or more than one row both count as not found, because one file
                    ' holds one definition.
                    If pTable.Rows.Count <> 1 Then
                        UpdateStatus("CYTEZADatasource Not found", "Red")
                        writeOutToLog("CYTEZADatasource Not found")
                        Me.Cursor = Cursors.Arrow
                        Exit Sub
                    End If
                    ' An unlisted DSN leaves the fields as initForm cleared them.
                    If cbODBCName.Items.Contains(pTable.Rows(0)("dsnName").ToString) Then
                        txtSQLSourceName.Text = pTable.Rows(0)("SqlSourceName").ToString
                        cbODBCName.SelectedItem = pTable.Rows(0)("dsnName").ToString
                        txtSourceSql.Text = pTable.Rows(0)("SourceSQL").ToString
                        txtSourcePkSql.Text = pTable.Rows(0)("SourcePkSql").ToString
                    Else
                        UpdateStatus("Datasource Name " & pTable.Rows(0)("dsnName").ToString & " Not found on this machine", "Red")
                        Me.Cursor = Cursors.Arrow
                        Exit Sub
                    End If

                    Me.Cursor = Cursors.Arrow
                    ' Setting the box to the chosen file means a later save targets the same file.
                    ' It contains ".src", so btnSave_Click uses it as is and asks before
                    ' overwriting.
                    txtFileName.Text = fileSelected
                End If
            End If

        Catch ex As Exception
            writeOutToLog(ex, True, "Error Retieving records running: " & strSQL)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the inputs, the grid rows and the status. Grid columns, the file-name box and isSaved
    ''' are left as they are.
    ''' </summary>
    Sub initForm()
        Try
            txtSQLSourceName.Text = ""
            txtSourceSql.Text = ""
            txtSourcePkSql.Text = ""
            cbODBCName.Text = ""
            dgSampleData.Rows.Clear()
            UpdateStatus("")
        Catch ex As Exception
            writeOutToLog(ex, True)

        End Try
    End Sub


End Class
