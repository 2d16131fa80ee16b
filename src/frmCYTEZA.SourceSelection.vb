' Loads a chosen data source into the local temp tables and keeps the mapping form's labels and
' menus in step with what was loaded. The source-combo handler fills CYTEZADataSource, and for the
' accounts source also tblaccounts, through CYTEZAMgmt while a multi-step status window reports
' progress. It then runs one shared tail that builds mapping data and redraws the source tree.
' showRollupFileInUse and showMappingFileInUse read the single-row model and data-source tables
' back to label the form, and they enable saving and mapping depending on checkifModelExists and
' the isModelFromFile and isModelFromRepository flags set during selection. The other handlers
' guard closing with isModelSave, search the tree and route opening a stored model by partner
' settings.
Partial Public Class frmCYTEZA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per committed choice in cboSource, branching on the item text. A branch that fails
    ''' returns early and skips the shared tail after End Select. A branch that succeeds falls
    ''' through to that tail, which builds mapping data, loads it to memory, redraws the tree and
    ''' finally marks the model unsaved.
    ''' </summary>
    Private Sub cboSource_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboSource.SelectionChangeCommitted
        Dim strResult As String = ""
        Dim strSql As String = ""
        Dim frmMultiStepStatus1 As New frmMultiStepStatus
        Try
            ' The step names registered here are the keys later passed to UpdateStepstatus, so the
            ' two spellings must match exactly.
            frmMultiStepStatus1.AddStep("Loading data To local temp")
            ' The accounts-table step is registered only for this source, because only that branch
            ' reports on it.
            If cboSource.SelectedItem = "QQube Accounts" Then
                frmMultiStepStatus1.AddStep("Creating Accounts Table")
            End If
            frmMultiStepStatus1.AddStep("Building Mapping Data")
            frmMultiStepStatus1.AddStep("Generating Tree view")
            frmMultiStepStatus1.btnCancel.Visible = False

            ' Matching is on the exact item text, so renaming a combo entry without changing its
            ' Case silently selects no branch. In that situation the shared tail still runs.
            Select Case cboSource.SelectedItem
                Case "QQube Accounts"
                    ' The connection is checked before any temp table is touched, so a failed
                    ' check leaves the earlier load intact.
                    If Not CheckForValidDBConnection("QQUBE", Nothing) Then
                        Dim helpForm As New frmHelp
                        helpForm.lblFieldName.Text = "Unable to connect to QQUBE which is required for this version"
                        helpForm.ShowDialog()
                        helpForm.Dispose()
                        Return
                    End If
                    toggletoptions("CYTEZA")
                    ' isModelFromFile later decides whether showRollupFileInUse and
                    ' showMappingFileInUse show UpdateCYTEZAModelToolStripMenuItem1.
                    isModelFromFile = True
                    'Check if QQUBE_old or qQUBE_10
                    strSql = "SELECT * from syscolumn join systable on systable.table_id = syscolumn.table_id where table_name = 'vl_Account' and column_name = 'LinkForAccountID'"
                    Dim tblACs As DataTable = getDatabaseRecords(strSql, "DSN=QQubeFinancials", "")
                    Dim strsqlSourceName As String = ""
                    ' The catalog query finds the LinkForAccountID column of vl_Account. Exactly
                    ' one match picks "QQUBECOA_OLD", while zero or several matches pick
                    ' "QQUBECOA_10".
                    If tblACs.Rows.Count = 1 Then
                        strsqlSourceName = "QQUBECOA_OLD"
                    Else
                        strsqlSourceName = "QQUBECOA_10"
                    End If
                    writeOutToLog("Opening QQUBE using :" & strsqlSourceName)
                    Dim strDsnName As String = ""
                    ' CYTEZADataSource is emptied so it holds at most the one row inserted below;
                    ' later reads of it require exactly one row.
                    ExecuteNonQuerySql_inVistaDB("Delete from CYTEZADataSource", My.Settings.dsTmpFile)
                    strSql = "Select * from tblSourceSql where SqlSourceName = '" & strsqlSourceName & "'"
                    Dim tblM As DataTable = getDatabaseRecords(strSql, My.Settings.dsTmpFile)
                    ' The source row is copied only when exactly one tblSourceSql entry matches;
                    ' otherwise CYTEZADataSource stays empty and strDsnName stays "".
                    If tblM.Rows.Count = 1 Then
                        strSql = "Insert into CYTEZADataSource(SQLSourceName,DSNNAME, SourceSql,SourcePkSql, SourceType) " &
                            "values('" &
                            ic(tblM.Rows(0)("SqlSourceName").ToString) & "','" & ic(tblM.Rows(0)("dsnname").ToString) & "','" &
                            ic(tblM.Rows(0)("sourceSqlStatement").ToString) & "','" & ic(tblM.Rows(0)("sourcePKSql").ToString) & "','" & ic(tblM.Rows(0)("sourceType").ToString) & "')"
                        Dim txCommand As String = tblM.Rows(0)("SourceSqlStatement").ToString
                        strDsnName = tblM.Rows(0)("DSNName").ToString
                        ' A non-zero return from the insert is treated as failure, and the status
                        ' window is disposed before it was ever shown.
                        If ExecuteNonQuerySql_inVistaDB(strSql, My.Settings.dsTmpFile) <> 0 Then
                            frmMultiStepStatus1.Dispose()
                            Return
                        End If
                    End If

                    frmMultiStepStatus1.Show()
                    Me.Cursor = Cursors.WaitCursor
                    ' A new manager replaces any earlier one, so model state from a previous
                    ' selection is not carried over.
                    CYTEZAMgmt = New CYTEZAManagement(lPartnerSettings, "default")
                    frmMultiStepStatus1.UpdateStepstatus("Loading data To local temp", "Running")
                    frmMultiStepStatus1.Refresh()
                    ' LoadCYTEZAModel reports success with an empty string; any other text is
                    ' shown in red as the reason for stopping.
                    strResult = CYTEZAMgmt.LoadCYTEZAModel(False, frmMultiStepStatus1)
                    If strResult <> "" Then
                        UpdateStatus(strResult, "Red")
                        Me.Cursor = Cursors.Arrow
                        frmMultiStepStatus1.Dispose()
                        Return
                    End If
                    Dim strSqlWhere As String = CYTEZAMgmt.strSourceSqlWhere
                    'if qqube read in accounts to replace qqubeaccountsmapping generated by default in above call
                    frmMultiStepStatus1.UpdateStepstatus("Loading data To local temp", "Complete")
                    frmMultiStepStatus1.Refresh()

                    frmMultiStepStatus1.UpdateStepstatus("Creating Accounts Table", "Running...")
                    frmMultiStepStatus1.Refresh()
                    ' strSourceSqlWhere is set by LoadCYTEZAModel, so it is read only after that
                    ' call; it runs against the DSN taken from the tblSourceSql row.
                    Dim rstAccounts As DataTable = getDatabaseRecords(strSqlWhere, "DSN=" & strDsnName & "", "")
                    ' An empty result stops here, before tblaccounts is cleared, so the accounts
                    ' from the previous load remain in place.
                    If rstAccounts.Rows.Count = 0 Then
                        UpdateStatus("There are No records Found For Sql Provided", "")
                        Me.Cursor = Cursors.Arrow
                        frmMultiStepStatus1.Dispose()
                        Return
                    End If
                    Dim intCtr As Integer = 0
                    frmMultiStepStatus1.MyProgressBar.Minimum = 0
                    frmMultiStepStatus1.CurrentRecordNumber.Text = 0
                    ' The bounds are zero-based. For example, 50 rows give Maximum 49 and a label
                    ' of 49, and each row then advances the bar by one step.
                    frmMultiStepStatus1.MyProgressBar.Maximum = rstAccounts.Rows.Count - 1
                    frmMultiStepStatus1.lblMaximumRecord.Text = rstAccounts.Rows.Count - 1
                    frmMultiStepStatus1.MyProgressBar.Value = 0
                    frmMultiStepStatus1.MyProgressBar.Step = 1
                    frmMultiStepStatus1.Refresh()
                    ' tblaccounts is emptied first so that it holds only the rows read in this
                    ' run.
                    ExecuteSqlinTempDB("Delete from tblaccounts", "default")
                    For Each rstrow In rstAccounts.Rows
                        Dim blnActive As Boolean
                        ' Only the exact text "Active" counts as active; "active", "Inactive" or
                        ' an empty value all give False.
                        If rstrow("isActive").ToString = "Active" Then
                            blnActive = True
                        Else
                            blnActive = False
                        End If
                        ' Every text column is trimmed and passed through ic. blnActive is
                        ' concatenated as True or False, and Balance goes in as quoted text
                        ' without trimming.
                        strSql = "Insert into tblAccounts (AccountListId, ActiveFileGuid, AccountNumber, AccountName, accountType, TaxLineInfoRetTaxLineName, active, balance) " &
                                " Values('" &
                                ic(Trim(rstrow("RowPk").ToString())) & "','" &
                                ic(Trim(rstrow("SourcePk").ToString())) & "','" &
                                ic(Trim(rstrow("AccountNumber").ToString())) & "','" &
                                ic(Trim(rstrow("Description").ToString())) & "','" &
                                ic(Trim(rstrow("Accounttype").ToString())) & "','" &
                                ic(Trim(rstrow("TaxLine").ToString())) & "'," &
                                blnActive & ",'" &
                                rstrow("Balance").ToString() & "')"
                        ExecuteSqlinTempDB(strSql, "default")
                        intCtr += 1
                        frmMultiStepStatus1.MyProgressBar.PerformStep()
                        frmMultiStepStatus1.CurrentRecordNumber.Text = intCtr
                        frmMultiStepStatus1.Refresh()
                        ' DoEvents lets the status window repaint and its controls respond during
                        ' a long insert loop.
                        System.Windows.Forms.Application.DoEvents()
                        If frmMultiStepStatus1.getIsCanceled Then Exit Sub
                    Next
                    frmMultiStepStatus1.UpdateStepstatus("Creating Accounts Table", "Complete")
                    frmMultiStepStatus1.CurrentRecordNumber.Text = intCtr - 1
                    frmMultiStepStatus1.Refresh()
                    Me.Cursor = Cursors.Arrow
                    If strResult <> "" Then
                        UpdateStatus(strResult, "Red")
                        Return
                    End If
                    lblMappingSourceName.Visible = False
                    ' The folder saved here as the machine parameter "CYTEZA File-Directory" is
                    ' the one the file branch reads as the open dialog's starting folder.
                    UpdateSysParms("MACHINE", "CYTEZA File-Directory", txtReadModelsFrom.Text, "")
                Case "QQube Companies"
                    If Not CheckForValidDBConnection("QQUBE", Nothing) Then
                        Dim helpForm As New frmHelp
                        helpForm.lblFieldName.Text = "Unable to connect to QQUBE which is required for this version"
                        helpForm.ShowDialog()
                        helpForm.Dispose()
                        Return
                    End If
                    toggletoptions("CYTEZA")
                    isModelFromFile = True
                    ExecuteNonQuerySql_inVistaDB("Delete from CYTEZADataSource", My.Settings.dsTmpFile)
                    ' The companies source uses one fixed tblSourceSql entry rather than choosing
                    ' by catalog version, and it has no accounts-table step.
                    strSql = "Select * from tblSourceSql where SqlSourceName = 'QQUBE-CompanyMapping'"
                    writeOutToLog("Opening QQUBE using :" & strSql)
                    Dim QQTable As DataTable = getDatabaseRecords(strSql, My.Settings.dsTmpFile)
                    If QQTable.Rows.Count = 1 Then
                        strSql = "Insert into CYTEZADataSource(SQLSourceName,DSNNAME, SourceSql,SourcePkSql, SourceType) " &
                            "values('" &
                            ic(QQTable.Rows(0)("SqlSourceName").ToString) & "','" & ic(QQTable.Rows(0)("dsnname").ToString) & "','" &
                            ic(QQTable.Rows(0)("sourceSqlStatement").ToString) & "','" & ic(QQTable.Rows(0)("sourcePKSql").ToString) & "','" & ic(QQTable.Rows(0)("sourceType").ToString) & "')"
                    End If


                    If ExecuteNonQuerySql_inVistaDB(strSql, My.Settings.dsTmpFile) <> 0 Then
                        frmMultiStepStatus1.Dispose()
                        Return
                    End If
                    frmMultiStepStatus1.Show()
                    Me.Cursor = Cursors.WaitCursor
                    CYTEZAMgmt = New CYTEZAManagement(lPartnerSettings, "default")
                    ' The source filter and its label are hidden for this source.
                    cboSourceFilter.Visible = False
                    lblCategory.Visible = False
                    frmMultiStepStatus1.Show()

                    frmMultiStepStatus1.UpdateStepstatus("Loading data To local temp", "Running...")
                    strResult = CYTEZAMgmt.LoadCYTEZAModel(False, frmMultiStepStatus1)
                    frmMultiStepStatus1.UpdateStepstatus("Loading data To local temp", "Complete")
                    frmMultiStepStatus1.Refresh()
                    Me.Cursor = Cursors.Arrow
                    If strResult <> "" Then
                        UpdateStatus(strResult, "Red")
                        frmMultiStepStatus1.Dispose()
                        Return
                    End If
                    lblMappingSourceName.Visible = False
                    UpdateSysParms("MACHINE", "CYTEZA File-Directory", txtReadModelsFrom.Text, "")
                ' A file load needs no database connection; the .src file itself becomes the
                ' source.
                Case "From a file"
                    ' CYTEZAOnly partners get the CYTEZA options even for a file source.
                    If lPartnerSettings.CYTEZAOnly Then
                        toggletoptions("CYTEZA")
                    Else
                        toggletoptions("File")
                    End If
                    isModelFromFile = True
                    OpenFileDialog1.Filter = "SRC Files|*.src"
                    ' The starting folder comes from the machine parameter that the other branches
                    ' store after a successful load.
                    OpenFileDialog1.InitialDirectory = GetSysParm("CYTEZA File-Directory", "MACHINE", "", False)
                    Dim strfile As String = ""
                    If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                        strfile = OpenFileDialog1.FileName
                        Me.Cursor = Cursors.WaitCursor
                        CYTEZAMgmt = New CYTEZAManagement(lPartnerSettings, "default")
                        frmMultiStepStatus1.Show()
                        frmMultiStepStatus1.UpdateStepstatus("Loading data To local temp", "Running")
                        frmMultiStepStatus1.Refresh()
                        ' The .src file must be in the local tables before LoadCYTEZAModel reads the
                        ' model from them.
                        Dim strResultCYTEZA1 As String = CYTEZAMgmt.loadFiletoLocalDb(strfile, "")
                        ' A failure here shows a fixed message rather than the returned text, and
                        ' it stops before the model is read.
                        If strResultCYTEZA1 <> "" Then
                            UpdateStatus("Sorry we had an issue loading the xml file to local tables", "Red")
                            Me.Cursor = Cursors.Arrow
                            frmMultiStepStatus1.Dispose()
                            Return
                        End If
                        strResult = CYTEZAMgmt.LoadCYTEZAModel(False, frmMultiStepStatus1)
                        If strResult <> "" Then
                            UpdateStatus("Sorry we had an issue loading Model data from Local repository", "Red")
                            Me.Cursor = Cursors.Arrow
                            frmMultiStepStatus1.Dispose()
                            Return
                        End If
                        frmMultiStepStatus1.UpdateStepstatus("Loading data To local temp", "Complete")
                        frmMultiStepStatus1.Refresh()

                        Me.Cursor = Cursors.Arrow
                        If strResult <> "" Then
                            UpdateStatus(strResult, "Red")
                            frmMultiStepStatus1.Dispose()
                            Return
                        End If
                        ' Mid after InStrRev keeps only the text after the last backslash. For
                        ' example, "C:\Models\Retail.src" gives "Retail.src".
                        txtMappingFile.Text = Mid(strfile, InStrRev(strfile, "\") + 1)
                        ' Name suggested for saving. For example, model "Retail" with source
                        ' "QQUBECOA_10" gives "Retail-QQUBECOA_10.cyteza".
                        txtMappingFile.Text = CYTEZAMgmt.getModelName & "-" & CYTEZAMgmt.getDataSourceSourceName & ".cyteza"
                        Dim rstCYTEZA As DataTable = getDatabaseRecords("Select sqlsourcename from cytezaDatasource", My.Settings.dsTmpFile)
                        ' The source label is shown only when CYTEZADataSource holds exactly one
                        ' row.
                        If rstCYTEZA.Rows.Count = 1 Then
                            lblMappingSourceName.Text = rstCYTEZA.Rows(0)("sqlsourcename").ToString
                            lblMappingSourceName.Visible = True
                        End If
                        UpdateSysParms("MACHINE", "CYTEZA File-Directory", txtReadModelsFrom.Text, "")
                    Else
                        ' When the dialog is dismissed, the combo is shown again and cleared so a
                        ' source can be picked anew, and the shared tail is skipped.
                        If strfile = "OpenFileDialog1" Or strfile = "" Then
                            cboSource.Visible = True
                            lblMappingSourceName.Visible = False
                            lblMappingSourceName.Text = ""
                            cboSource.SelectedItem = -1
                            cboSource.SelectedText = ""
                            cboSource.Text = ""
                            frmMultiStepStatus1.Dispose()
                            UpdateStatus("No File Selected", "")
                            Return
                        End If
                    End If
                ' The import dialog is reduced to its local book-file option by checking that
                ' radio button and hiding the partner and file controls.
                Case "From local QuickBooks file"
                    toggletoptions("QB")
                    Dim cboSourceFrm As New FrmCYTEZAImport(lPartnerSettings)
                    cboSourceFrm.rbQBooks.Checked = True
                    cboSourceFrm.rbPartner.Visible = False
                    cboSourceFrm.cboPartnerDatabase.Visible = False
                    cboSourceFrm.rbFile.Visible = False
                    cboSourceFrm.txtFileLocation.Visible = False
                    cboSourceFrm.btnDevice.Visible = False
                    cboSourceFrm.ShowDialog()
                    ' Cancelling disposes both forms and skips the shared tail; otherwise the
                    ' import form is disposed and the tail runs.
                    If cboSourceFrm.isCanceled Then
                        UpdateStatus("Load canceled by user", "")
                        cboSourceFrm.Dispose()
                        frmMultiStepStatus1.Dispose()
                        Return
                    End If
                    cboSourceFrm.Dispose()
                    ' isModelFromRepository being False sends checkifModelExists results through
                    ' the non-repository checks, where only -2 and -99 block saving.
                    isModelFromRepository = False
                Case "From a Partner site"
                    toggletoptions("PC")
                    ' Without a module licence the handler exits right after switching options and
                    ' before showing the import dialog.
                    If Not isModuleLicensed Then
                        MsgBox("This Function Is Not available In demo mode")
                        Exit Sub

                    End If
                    Dim cboSourceFrm As New FrmCYTEZAImport(lPartnerSettings)
                    cboSourceFrm.rbQBooks.Visible = False
                    cboSourceFrm.cbQBooks.Visible = False
                    cboSourceFrm.rbPartner.Checked = True
                    cboSourceFrm.rbFile.Visible = False
                    cboSourceFrm.btnDevice.Visible = False
                    cboSourceFrm.txtFileLocation.Visible = False
                    cboSourceFrm.ShowDialog()
                    If cboSourceFrm.isCanceled Then
                        UpdateStatus("Load canceled by user", "")
                        cboSourceFrm.Dispose()
                        frmMultiStepStatus1.Dispose()
                        Return
                    End If
                    ' errFound from the import dialog stops the load in the same way as a cancel,
                    ' but without a status message.
                    If cboSourceFrm.errFound Then
                        cboSourceFrm.Dispose()
                        frmMultiStepStatus1.Dispose()
                        Return
                    End If

                    ' A "Pending" licGuid is remembered in strActivationStatus, so
                    ' showMappingFileInUse can show the pending label again later.
                    If cboSourceFrm.myLicActivate.licGuid = "Pending" Then
                        strActivationStatus = "Pending"
                        lblDemo.Text = "Activation Pending"
                        lblDemo.Visible = True
                    End If
                    ' The licence values are copied into form-level fields before the import form
                    ' is disposed. showMappingFileInUse later overwrites strLicGuid from the
                    ' Sourcepk column.
                    strLicGuid = cboSourceFrm.myLicActivate.licGuid
                    strModuleId = cboSourceFrm.myLicActivate.Moduleid
                    strActivationCode = cboSourceFrm.myLicActivate.ActivationCode
                    strCustomerid = cboSourceFrm.myLicActivate.CustomerId
                    strGuidType = cboSourceFrm.myLicActivate.GuidType
                    cboSourceFrm.Dispose()

                    ' This branch labels the source from the sourcename column, whereas the file
                    ' branch uses sqlsourcename.
                    Dim rstahadef As DataTable = getDatabaseRecords("Select sourcename from cytezaDatasource", My.Settings.dsTmpFile)
                    If rstahadef.Rows.Count = 1 Then
                        lblMappingSourceName.Text = rstahadef.Rows(0)("sourcename").ToString
                        lblMappingSourceName.Visible = True
                    End If
                    isModelFromRepository = False
            End Select
            ' Hiding cboSource is one of the conditions the display routines test before they
            ' enable saving and mapping.
            cboSource.Visible = False

            frmMultiStepStatus1.UpdateStepstatus("Building Mapping Data", "Running...")
            frmMultiStepStatus1.Refresh()
            Me.Cursor = Cursors.WaitCursor

            'load mapping data for missing codes  put here as this is when cbosource method occurs too
            CYTEZAMgmt.BuildMappingData()
            ' The status window is passed in so this check can report its own progress within the
            ' current step.
            CYTEZAMgmt.checkForOrphanedandNewMappings(frmMultiStepStatus1)
            frmMultiStepStatus1.UpdateStepstatus("Building Mapping Data", "Complete")

            frmMultiStepStatus1.UpdateStepstatus("Generating Tree view", "Running...")
            frmMultiStepStatus1.lblDataType.Text = "Generating Tree view..."
            frmMultiStepStatus1.Refresh()
            ' The mapping is loaded into memory before the model name is written into the mapping
            ' data and before the tree is rebuilt from it.
            LoadCYTEZAMappingToMemory(True)
            CYTEZAMgmt.updateMappingdataModelName()

            ReloadSourceTree()
            frmMultiStepStatus1.UpdateStepstatus("Generating Tree view", "Complete")
            frmMultiStepStatus1.Refresh()

            frmMultiStepStatus1.Dispose()
            Me.Cursor = Cursors.Arrow
            ' Any successful load leaves the model marked unsaved, so okToExit will ask before the
            ' form closes.
            isModelSave = False
        Catch ex As Exception
            ' On any exception the cursor is restored, the status window is closed and the error
            ' is logged. Whatever temp tables were already changed stay changed.
            Me.Cursor = Cursors.Arrow
            frmMultiStepStatus1.Dispose()
            writeOutToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' A saved model returns True without asking. For an unsaved model, No returns False, and Yes
    ''' closes the form directly from here.
    ''' </summary>
    Private Function okToExit()
        Dim blnReply As MsgBoxResult
        If isModelSave = False Then
            blnReply = MsgBox("Model has Not been saved. Exit Anyway?", vbYesNo + 32 + vbDefaultButton2, Application.ProductName)
            If blnReply = vbYes Then
                Me.Close()
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The form closes only when okToExit returns True.
    ''' </summary>
    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuClose.Click
        If okToExit() Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Shows the reporting model in use from the single CYTEZAModelData row and sets which rollup,
    ''' save and mapping options are enabled.
    ''' </summary>
    Private Sub showRollupFileInUse()
        Try

            ' The model row's version is shown beside the file name.
            Dim rstCYTEZA As DataTable = getDatabaseRecords("Select SourceFile, sourcetype, modelversion from CYTEZAModelData", My.Settings.dsTmpFile)
            If rstCYTEZA.Rows.Count = 1 Then
                ' ".rdef" is appended only when the name lacks it. For example, "Retail" at
                ' version 3 shows "Retail.rdef - Version: 3", and "Retail.rdef" shows the same
                ' text.
                If InStr(rstCYTEZA.Rows(0)("SourceFile").ToString, ".rdef") = 0 Then
                    lblRollupDefName.Text = rstCYTEZA.Rows(0)("SourceFile").ToString & ".rdef - Version: " & rstCYTEZA.Rows(0)("modelversion").ToString
                Else
                    lblRollupDefName.Text = rstCYTEZA.Rows(0)("SourceFile").ToString & " - Version: " & rstCYTEZA.Rows(0)("modelversion").ToString
                End If
            Else
                ' Zero or several CYTEZAModelData rows leave every option as it was.
                writeOutToLog("Error returning data from CYTEZAModelData in showRollupFileInUse")
                UpdateStatus("Unable to read Model Data as needed, Contact support", "")
                Exit Sub
            End If
            ' Once lblRollupDefName is visible, later calls only refresh its text and leave every
            ' option as it was.
            If lblRollupDefName.Visible Then Exit Sub
            If lPartnerSettings.CYTEZAOnly Then
                cboRollupDef.Visible = False
                lblRollupDefName.Visible = True
                lblRollupDef.Text = "Selected Reporting Model "
            Else
                ckCollapseRollup.Enabled = True ' as now always has rollups
                cboRollupDef.Visible = False
                lblRollupDefName.Visible = True
                lblRollupDef.Text = "Selected Reporting Model "
                Dim intModelexists As Integer = 0
                ' Saving and mapping are enabled only after both selectors are hidden, meaning a
                ' source and a model have both been chosen.
                If Not cboSource.Visible And Not cboRollupDef.Visible Then
                    btnSaveMappingFile.Enabled = True
                    intModelexists = checkifModelExists()
                    If intModelexists <> 0 Then
                        ' For a repository model, -1, -3 and -99 block enabling, while -2 falls
                        ' through to enabling. For a non-repository model, -2 also disables the
                        ' save button and -99 blocks, while -1 and -3 fall through.
                        If isModelFromRepository Then
                            If intModelexists = -1 Then
                                UpdateStatus("Unable To determine Current Model", "Red")
                                Return
                            ElseIf intModelexists = -3 Then
                                UpdateStatus("System Error. Unable to reach Partners Repository - cannot verify if Model already exists", "Red")
                                Return
                            ElseIf intModelexists = -99 Then
                                UpdateStatus("System Error. Contact Support", "Red")
                                Return
                            End If
                        Else
                            If intModelexists = -2 Then
                                UpdateStatus("Unable To Save To Repository - Model Already Exists", "Red")
                                btnSaveMappingFile.Enabled = False
                                Return
                            ElseIf intModelexists = -99 Then
                                UpdateStatus("System Error. Contact Support", "Red")
                                Return
                            End If
                        End If
                    End If
                    btnSaveMappingFile.Enabled = True
                    mnuAutoMap.Enabled = True
                    mnuUnmap.Enabled = True
                Else
                    mnuAutoMap.Enabled = False
                    mnuUnmap.Enabled = False
                End If
            End If
            FindToolStripMenuItem.Enabled = True

            ckCollapseRollup.Enabled = True
            ' This repeats the enabling for the CYTEZAOnly path, which skips the block above. It
            ' also turns on multi-select, and it shows the model-update item for file-based
            ' models.
            If Not cboSource.Visible And Not cboRollupDef.Visible Then
                btnSaveMappingFile.Enabled = True
                mnuAutoMap.Enabled = True
                mnuUnmap.Enabled = True
                btnMultiSelect.Enabled = True
                If isModelFromFile Then
                    UpdateCYTEZAModelToolStripMenuItem1.Visible = True
                End If
            End If
        Catch ex As Exception
            writeOutToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the data source from the single CYTEZADataSource row; its Sourcepk is kept in strLicGuid
    ''' and its source type in myCYTEZAPointer, which decides the transformation after a save.
    ''' </summary>
    Private Sub showMappingFileInUse()
        Try
            Dim rstCYTEZA As DataTable = getDatabaseRecords("Select SourceSql,sourcetype,sourcename, Sourcepk from CYTEZADataSource", My.Settings.dsTmpFile)
            ' The query needs exactly one data-source row; zero or several rows stop before any
            ' label or option changes.
            If rstCYTEZA.Rows.Count <> 1 Then
                UpdateStatus("Unable To determine Source data from CYTEZADatasource", "Red")
                Exit Sub
            End If
            ' The loop runs once, given the single-row check above.
            For Each rstAHArow In rstCYTEZA.Rows
                lblMappingSourceName.Text = rstAHArow("sourcename").ToString
                strLicGuid = rstAHArow("Sourcepk").ToString
                myCYTEZAPointer.SourceType = rstAHArow("sourcetype").ToString
            Next

            ckInactive.Enabled = True
            ckZeroBal.Enabled = True
            cboSourceFilter.Enabled = True
            cboSource.Visible = False
            lblMappingSourceName.Visible = True
            lblMappingSource.Text = "Selected Data Source"
            ckCollapseSource.Enabled = True
            Dim intModelexists As Integer = 0
            ' The existence check follows the same code rules as showRollupFileInUse, except that
            ' multi-select and the model-update item are set here in the same block.
            If Not cboSource.Visible And Not cboRollupDef.Visible Then
                btnSaveMappingFile.Enabled = True
                intModelexists = checkifModelExists()
                If intModelexists <> 0 Then
                    If isModelFromRepository Then
                        If intModelexists = -1 Then
                            UpdateStatus("Unable To determine Current Model", "Red")
                            Return
                        ElseIf intModelexists = -3 Then
                            UpdateStatus("System Error. Unable to reach Partners Repository - cannot verify if Model already exists", "Red")
                            Return
                        ElseIf intModelexists = -99 Then
                            UpdateStatus("System Error. Contact Support", "Red")
                            Return
                        End If
                    Else
                        If intModelexists = -2 Then
                            UpdateStatus("Unable To Save To Repository - Model Already Exists", "Red")
                            btnSaveMappingFile.Enabled = False
                            Return
                        ElseIf intModelexists = -99 Then
                            UpdateStatus("System Error. Contact Support", "Red")
                            Return
                        End If
                    End If
                End If
                btnSaveMappingFile.Enabled = True
                mnuAutoMap.Enabled = True
                mnuUnmap.Enabled = True
                btnMultiSelect.Enabled = True
                If isModelFromFile Then
                    UpdateCYTEZAModelToolStripMenuItem1.Visible = True
                End If
            Else
                mnuAutoMap.Enabled = False
                mnuUnmap.Enabled = False
            End If
            ' The pending flag set during a partner-site load is shown again here, since the label
            ' may have been reset in the meantime.
            If strActivationStatus = "Pending" Then
                lblDemo.Text = "Activation Pending"
                lblDemo.Visible = True
            End If
        Catch ex As Exception
            writeOutToLog(ex, True, "")
        End Try
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsToolStripMenuItem.Click
        ' The options dialog is modal and is disposed as soon as it closes.
        Dim frmOptionsForm As New FrmOptions(lPartnerSettings)
        frmOptionsForm.ShowDialog()
        frmOptionsForm.Dispose()
    End Sub
    ''' <summary>
    ''' Walks every descendant depth-first but never colours tNode itself. Matching ignores case
    ''' through UCase. An empty search string matches every node, so the whole tree turns sky blue.
    ''' </summary>
    Private Sub FindTextinTree(ByVal tNode As TreeNode, ByVal strSearchstring As String)
        Try
            For Each childNode As TreeNode In tNode.Nodes
                If UCase(childNode.Text).Contains(UCase(strSearchstring)) Then
                    childNode.BackColor = Color.SkyBlue
                Else
                    childNode.BackColor = Color.White
                End If
                FindTextinTree(childNode, strSearchstring)
            Next
        Catch ex As Exception
            ' A failure is logged and stops the walk, leaving any nodes not yet visited with their
            ' previous colours.
            writeOutToLog(ex, False, "Error in FindTextinTree")
        End Try
    End Sub
    ''' <summary>
    ''' Nothing happens when Partnerid is 1. CYTEZAOnly partners open the model from a file; others
    ''' open it from the SQL repository.
    ''' </summary>
    Public Sub OpenExistingModelFromCloudToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuOpenExistingModelFromCloud.Click
        ' The options are switched before opening so the form is configured for the kind of model
        ' being loaded.
        If lPartnerSettings.Partnerid <> 1 Then
            If lPartnerSettings.CYTEZAOnly Then
                toggletoptions("CYTEZA")
                OpenModelfromFile(sender, e)
            Else
                toggletoptions("PC")
                OpenModelFromSQLrepository(sender, e)
            End If
        End If
    End Sub
End Class
