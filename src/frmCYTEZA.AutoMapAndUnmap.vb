' Saves the working CYTEZA mapping model to a file, and maps or unmaps source accounts against
' rollup definitions for the frmCYTEZA form. The mapping state lives in temp-database tables such
' as CYTEZAMappingData, CYTEZARollupDef and tblAccounts. AutoMap and Unmap change those tables
' with SQL updates, then reload them into memory and into the two tree views, always in the order
' mapping data, rollups, rollup tree, source tree. The new-model handler empties every CYTEZA
' table and resets the controls. Choosing a rollup definition loads a model either from a file
' (CYTEZA-only settings) or from the repository, and isModelSave records whether the loaded model
' has unsaved work.
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime
Imports ObraLio.frmMainMDI

Partial Public Class frmCYTEZA
    Inherits System.Windows.Forms.Form

    Public Sub SaveCytezaModeltoFile()


        'Check if exists and double check with user if they want to overwrite!
        Dim frmStatus As New frmMultiStepStatus
        ' The folder is stored before any check runs, so the last choice is kept even when the
        ' save is then refused for a blank folder, blank name or missing license.
        UpdateSysParms("MACHINE", "CYTEZA File-Directory", txtReadModelsFrom.Text, "")
        If txtReadModelsFrom.Text = "" Then
            UpdateStatus("Please Select a folder destination to save files.", "Red")
            Exit Sub
        End If
        If txtMappingFile.Text = "" Then
            UpdateStatus("File name cannot be blank.", "Red")
            Exit Sub
        End If
        If Not isModuleLicensed Then
            MsgBox("Demo mode does not allow saving a model mapping")
            Exit Sub
        End If
        Try

            Dim strModelFile As String
            ' Any dot keeps the name exactly as typed. "Q1.final" is saved without ".cyteza", while
            ' "Q1" becomes "Q1.cyteza".
            If InStr(txtMappingFile.Text, ".") > 0 Then
                strModelFile = txtMappingFile.Text
            Else
                strModelFile = txtMappingFile.Text & ".cyteza"
            End If
            'remove invalid characters from file name
            strModelFile = Replace(strModelFile, "\", "_")
            strModelFile = Replace(strModelFile, "/", "_")

            'Check if file folder location exists
            Dim strFileLocation As String = ""
            ' The full path joins the folder and the cleaned name with a backslash. For example,
            ' folder "Models" and typed name "A/B" give "Models\A_B.cyteza".
            strFileLocation = txtReadModelsFrom.Text + "\" + strModelFile
            ' Any non-zero return counts as failure and stops the save before an existing file is
            ' touched.
            If CreateDirectoryIfNotExists(txtReadModelsFrom.Text, True) <> 0 Then
                UpdateStatus("Unable to create directory to save file", "Red")
                Exit Sub
            End If

            ' The prompt shows the name as typed, not the adjusted one. On Yes, the old file is
            ' deleted here, before WriteOutCYTEZAFile runs. On No, the save ends with nothing
            ' written.
            If File.Exists(strFileLocation) Then
                If MsgBox("The File : " & txtMappingFile.Text & " already exists - overwrite it?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm overwrite") = MsgBoxResult.Yes Then
                    File.Delete(strFileLocation)
                Else
                    Exit Sub
                End If
            End If
            writeOutToLog("Saved CYTEZA File Location: " & strFileLocation)
            ' A fresh CYTEZAManagement replaces the shared field on each save, and later callers on
            ' this form use this instance.
            CYTEZAMgmt = New CYTEZAManagement(lPartnerSettings, "default")
            CYTEZAMgmt.WriteOutCYTEZAFile(strFileLocation, True, True, True, True)
            UpdateStatus("File " & txtMappingFile.Text & " saved", "")
            If lPartnerSettings.CYTEZAOnly Then
                ' The transformation file is written only for CYTEZA-only settings. It goes to the
                ' same folder and is based on the same model file name.
                writeOutTransformationFile(txtReadModelsFrom.Text, strModelFile)
            End If
            frmStatus.Close()
            frmStatus.Dispose()
            ' Only reached when no step above threw, so the model is marked saved only after the
            ' file calls returned.
            isModelSave = True
        Catch ex As Exception
            ' The exception is logged and not rethrown, so callers see no error and isModelSave
            ' keeps its earlier value.
            writeOutToLog(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the current mappings through resetAll, then writes a rollup standardpk into
    ''' CYTEZAMappingData for each matching account, keyed by rowpk = AccountListID. Accounts of
    ''' type "TOH" are always skipped. strMapBy picks the rule. Any value other than the four cases
    ''' only resets and reloads.
    ''' </summary>
    Private Sub AutoMap(strMapBy As String)
        'Read in all the rollup definitions, 
        Dim dtAcct As DataTable
        Dim strFilter As String = ""
        Try
            ' DefaultButton2 makes No the default answer. On No nothing is changed or reloaded.
            If MsgBox("This will reset any work previously completed for this " & cboFilter.Text & " and match account numbers on right to those on left. Continue? ", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, Application.ProductName) = MsgBoxResult.Yes Then
                'reset all to zero so values can be re-matched
                If Not resetAll() Then
                    UpdateStatus("Issue Occurred while resetting values, unable to complete process at this time", "Red")
                    Exit Sub
                End If

                ' "NONE" in any letter case means no model filter. For example, cboFilter "Retail"
                ' and cboSourceFilter "Bank" give "where modelfilter = 'Retail' and accountType =
                ' 'Bank'", with single quotes doubled so they stay inside the SQL literals.
                If UCase(cboFilter.Text) = "NONE" Then
                    strFilter = ""
                Else
                    strFilter = "where modelfilter = '" & Replace(cboFilter.Text, "'", "''") & "'"
                End If
                If cboSourceFilter.Text <> "No Filter" Then
                    If strFilter <> "" Then
                        strFilter = "where modelfilter = '" & Replace(cboFilter.Text, "'", "''") & "' and accountType = '" & Replace(cboSourceFilter.Text, "'", "''") & "'"
                    Else
                        strFilter = "where accountType = '" & Replace(cboSourceFilter.Text, "'", "''") & "'"
                    End If
                End If
                Cursor = Cursors.WaitCursor

                Select Case strMapBy
                    Case "AcctNumber"
                        ' The join keeps only non-blank account numbers that equal some rollup
                        ' standardpk. Each such account is then mapped to its own account number.
                        dtAcct = getDatabaseRecords("Select AccountListID, accountnumber, accountType  from tblAccounts a inner Join CYTEZARollupDef r on a.accountNumber = r.standardpk  and a.accountNumber <> '' " & strFilter, My.Settings.dsTmpFile)
                        For Each dRow In dtAcct.Rows
                            If dRow("accountType") <> "TOH" Then
                                ExecuteSqlinTempDB("Update CYTEZAMappingdata set standardpk = '" & Replace(dRow("accountnumber").ToString, "'", "''") & "' where rowpk = '" & Replace(dRow("accountlistid").ToString, "'", "''") & "'", "default")
                            End If
                        Next
                    Case "Category"
                        Dim dtRollupAcct As DataTable = getDatabaseRecords("Select * from CYTEZARollupdef", My.Settings.dsTmpFile)
                        ' The SQL join narrows accounts to types that name some rollup. The inner
                        ' loop then compares trimmed, upper-cased type and standardName. When
                        ' several rollups match one account, each match updates the row, so the
                        ' last rollup in table order wins.
                        dtAcct = getDatabaseRecords("Select AccountListID,  accountType  from tblAccounts a inner Join CYTEZARollupDef r on a.accountType = r.standardname  " & strFilter, My.Settings.dsTmpFile)
                        'match accounttype to category
                        For Each dRow In dtAcct.Rows
                            For Each dRowR In dtRollupAcct.Rows
                                If dRow("accountType") <> "TOH" AndAlso Trim(UCase(dRow("accountType").ToString)) = Trim(UCase(dRowR("standardName").ToString)) Then
                                    ExecuteSqlinTempDB("Update CYTEZAMappingdata set standardpk = '" & Replace(dRowR("standardpk").ToString, "'", "''") & "' where rowpk = '" & Replace(dRow("accountlistid").ToString, "'", "''") & "'", "default")
                                End If
                            Next
                        Next
                    Case "TaxLine"
                        Dim dtRollupAcct As DataTable = getDatabaseRecords("Select * from CYTEZARollupdef", My.Settings.dsTmpFile)
                        ' Unlike the two cases above, this query does not append strFilter, so
                        ' every account is compared, whatever cboFilter and cboSourceFilter say.
                        dtAcct = getDatabaseRecords("Select AccountListID,  accountType, TaxLineInfoRetTaxLineName  from tblAccounts  ", My.Settings.dsTmpFile)
                        For Each dRow In dtAcct.Rows
                            For Each dRowR In dtRollupAcct.Rows
                                ' An account with no tax line is left unmapped, even where a
                                ' rollup's AlternateMapping is also blank.
                                If dRow("accountType") <> "TOH" AndAlso Trim(dRow("TaxLineInfoRetTaxLineName").ToString) <> "" AndAlso Trim(UCase(dRow("TaxLineInfoRetTaxLineName").ToString)) = Trim(UCase(dRowR("AlternateMapping").ToString)) Then
                                    ' A match is a non-blank tax line name equal, ignoring case
                                    ' and outer spaces, to the rollup's AlternateMapping. If
                                    ' several rollups match, the last one's standardpk remains.
                                    ExecuteSqlinTempDB("Update CYTEZAMappingdata set standardpk = '" & Replace(dRowR("standardpk").ToString, "'", "''") & "' where rowpk = '" & Replace(dRow("accountlistid").ToString, "'", "''") & "'", "default")
                                End If
                            Next
                        Next
                    Case "AlternateParent"
                        Dim dtRollupAcct As DataTable = getDatabaseRecords("Select * from CYTEZARollupdef", My.Settings.dsTmpFile)
                        ' acctnumberofparent is the parent's account number. When there is no
                        ' parent row, the self-join c supplies the account's own number. For
                        ' example, account 6100 under parent 6000 gives "6000", and top-level 6000
                        ' also gives "6000". This query is not limited by strFilter either.
                        Dim dtTestoParent As DataTable = getDatabaseRecords("select
                                     a.ActiveFileGUID
                                    , a.accountlistid
                                    , a.AccountName
                                    , a.AccountNumber
                                    , coalesce(b.AccountNumber, c.AccountNumber) as acctnumberofparent
                                    , b.accountnumber  as baccountnumber
                                    , a.accountType
                                    from
                                    tblAccounts a
                                    left outer join  tblAccounts b
                                      on a.parentreflistid = b.accountlistid and
                                         a.Activefileguid = b.Activefileguid
                                     /* pull in parents */ 
                                     left outer join  tblAccounts c
                                      on a.accountlistid = c.accountlistid and
                                         a.Activefileguid = c.Activefileguid
 ", My.Settings.dsTmpFile)
                        For Each dRow In dtTestoParent.Rows
                            For Each dRowR In dtRollupAcct.Rows
                                If dRow("accountType") <> "TOH" AndAlso Trim(dRow("acctnumberofparent").ToString) <> "" AndAlso Trim(UCase(dRow("acctnumberofparent").ToString)) = Trim(UCase(dRowR("AlternateMapping").ToString)) Then
                                    ExecuteSqlinTempDB("Update CYTEZAMappingdata set standardpk = '" & Replace(dRowR("standardpk").ToString, "'", "''") & "' where rowpk = '" & Replace(dRow("accountlistid").ToString, "'", "''") & "'", "default")
                                End If
                            Next
                        Next
                End Select
                ' Memory, then both trees, are rebuilt from the updated tables so the display
                ' matches what the SQL wrote.
                LoadCYTEZAMappingToMemory(True)
                LoadCYTEZARollupsToMemory()
                ReloadRollupTree(Nothing)
                ReloadSourceTree()
                Cursor = Cursors.Arrow
            End If
            ' Shown also when the user answered No.
            UpdateStatus("Automatch Completed...", "")
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Sets standardpk to '0' for mapping rows whose current standardpk matches a rollup
    ''' definition, limited to the selected model filter unless it is "NONE". Returns False only
    ''' when ExecuteSqlinTempDB throws, after logging the exception.
    ''' </summary>
    Private Function resetAll() As Boolean
        Dim strFilter As String = ""
        If UCase(cboFilter.Text) = "NONE" Then
            strFilter = ""
        Else
            strFilter = "where modelfilter = '" & Replace(cboFilter.Text, "'", "''") & "'"
        End If
        Dim strSQL As String = "Update CYTEZAMappingData set Standardpk = '0'" &
            "From CYTEZAMappingData m inner " &
            "join cytezaRollupDef r on r.standardpk = m.standardpk " & strFilter
        Try
            ExecuteSqlinTempDB(strSQL, "default")
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in mnuUnmap_Click: " & ex.Message)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Asks for confirmation, then clears mappings through resetAll and rebuilds memory and both
    ''' trees in the same order AutoMap uses. Nothing changes on No. The catch restores the arrow
    ''' cursor, since the wait cursor is set first.
    ''' </summary>
    Private Sub Unmap()
        If MsgBox("This will reset any work previously completed for this " & cboFilter.Text & " - Continue? ", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, Application.ProductName) = MsgBoxResult.Yes Then

            Try
                Cursor = Cursors.WaitCursor
                resetAll()
                LoadCYTEZAMappingToMemory(True)
                LoadCYTEZARollupsToMemory()
                ReloadRollupTree(Nothing)
                ReloadSourceTree()
                Cursor = Cursors.Arrow
                UpdateStatus("Mapping Items reset", "")
            Catch ex As Exception
                Cursor = Cursors.Arrow
                writeOutToLog(ex, True, "Error in mnuUnmap_Click: " & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Empties both trees on screen only. The temp-database tables keep their rows.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        tvDataSource.Nodes.Clear()
        tvMapping.Nodes.Clear()
        UpdateStatus("Select a file to be loaded", "")

    End Sub

    Private Sub ckInactive_CheckStateChanged(sender As Object, e As EventArgs) Handles ckInactive.CheckStateChanged
        ' fLoaded gates the reload, so the checkbox changes nothing before the form has finished
        ' loading.
        If fLoaded Then ReloadSourceTree()
    End Sub

    Private Sub tvMapping_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvMapping.AfterSelect
        ' The selected node shows the imageSave icon, and PrevNodeSelected keeps a reference to it
        ' for later use on this form.
        e.Node.SelectedImageIndex = imageSave
        PrevNodeSelected = tvMapping.SelectedNode
    End Sub

    ''' <summary>
    ''' Starts a blank model. Each working table and its _save copy are emptied first, then filters,
    ''' labels, combos, buttons and menus go back to their unloaded state.
    ''' </summary>
    Public Sub NewModelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuNewModel.Click
        Dim ahaonly As Boolean = True
        tvDataSource.Nodes.Clear()
        tvMapping.Nodes.Clear()
        Try
            'Delete ALL TABLES
            ExecuteSqlinTempDB("Delete from CYTEZADataSource", "default")
            ExecuteSqlinTempDB("Delete from CYTEZADataSource_save", "default")
            ExecuteSqlinTempDB("Delete from CYTEZAMappingData", "default")
            ExecuteSqlinTempDB("Delete from CYTEZAMappingData_Save", "default")
            ExecuteSqlinTempDB("Delete from CYTEZAMappingSource", "default")
            ExecuteSqlinTempDB("Delete from CYTEZAMappingSource_save", "default")
            ExecuteSqlinTempDB("Delete from CYTEZAModelData", "default")
            ExecuteSqlinTempDB("Delete from CYTEZAModelData_save", "default")
            ExecuteSqlinTempDB("Delete from CYTEZARollupDef", "default")
            ExecuteSqlinTempDB("Delete from CYTEZARollupDef_Save", "default")
            lblMappingSource.Text = "Select a Source to map"
            lblRollupDef.Text = "Select a Rollup Definition"
            lblRollupDefName.Visible = False
            lblMappingSourceName.Visible = False
            cboFilter.DataSource = Nothing
            cboFilter.Items.Clear()
            ckInactive.Enabled = False
            ckZeroBal.Enabled = False
            ckCollapseRollup.Enabled = False
            cboSourceFilter.Enabled = False
            ' The cached filter table and the filter baselines are cleared, so the next loaded
            ' model builds its own.
            dtCytezaFilters = Nothing
            lblDemo.Visible = False
            cboRollupDef.Visible = True
            cboRollupDef.Text = ""
            cboSource.Visible = True
            cboSource.Text = ""
            OrigFilter = ""
            strModelName = ""
            ' A blank model counts as saved, so there is no unsaved work to warn about.
            isModelSave = True
            btnSaveMappingFile.Enabled = False
            FindToolStripMenuItem.Enabled = False
            isModelFromRepository = False
            isModelFromFile = False
            cboSourceFilter.Visible = True
            lblCategory.Visible = True
            BtnMultiCancel.Enabled = False
            btnMultiSelect.Enabled = False
            tvDataSource.CheckBoxes = False
            btnMultiSelect.Text = "Multi Select"
            mnuAutoMap.Enabled = False
            mnuUnmap.Enabled = False
            UpdateCYTEZAModelToolStripMenuItem1.Visible = False
            ckCollapseRollup.Enabled = False
            ckCollapseSource.Enabled = False
            ' True selects the CYTEZA layout and False selects the PC layout.
            Select Case lPartnerSettings.CYTEZAOnly
                Case ahaonly
                    toggletoptions("CYTEZA")
                Case False
                    toggletoptions("PC")
                Case Else
                    toggletoptions("PC")
                    writeOutToLog("ahaonly setting not available", False)
            End Select

            ' The in-memory mapping collection is dropped together with the tables it was loaded
            ' from.
            ovCYTEZAMappings = Nothing
            UpdateStatus("Select a File to Load", "")
        Catch ex As Exception
            writeOutToLog(ex, True, "")
        End Try
    End Sub
    ''' <summary>
    ''' Loads the chosen rollup definition and rebuilds the filters, rollups in memory and the
    ''' rollup tree. CYTEZA-only settings read a model file. Otherwise the model comes from the
    ''' repository. Either way isModelSave becomes False, marking the fresh load as unsaved.
    ''' </summary>
    Private Sub cboRollupDef_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboRollupDef.SelectionChangeCommitted
        Try

            If lPartnerSettings.CYTEZAOnly Then
                ' A non-empty return string means the load failed, and the handler stops before
                ' any control is hidden.
                If loadFileSelected(cboRollupDef.SelectedValue, True, "") <> "" Then
                    Exit Sub
                End If
                lblRollupDefName.Visible = False
                cboRollupDef.Visible = False
                buildFilterOptions()
                LoadCYTEZARollupsToMemory()
                ReloadRollupTree(Nothing)
                ' The model name is written into the mapping data before it is read back for the
                ' file name. For example, model "ModelA" with source "Books" gives
                ' "ModelA-Books.cyteza".
                CYTEZAMgmt.updateMappingdataModelName()
                txtMappingFile.Text = CYTEZAMgmt.getModelName() + "-" + CYTEZAMgmt.getDataSourceSourceName() + ".cyteza"
                isModelSave = False


            Else
                ' Any non-zero return counts as failure, and the form keeps its current state.
                If CYTEZAMgmt.loadRollUpDefFromServer(strCYTEZARepositorydsn, cboRollupDef.SelectedValue) <> 0 Then
                    UpdateStatus("Sorry we had an issue loading Model data from repository", "Red")
                    Exit Sub
                End If
                Dim dtmp As DataTable = getDatabaseRecords("Select * from cytezaModeldata", My.Settings.dsTmpFile)
                ' The version is taken only when exactly one model row exists. With none or
                ' several rows, strModelVersion keeps its earlier value.
                If dtmp.Rows.Count = 1 Then
                    strModelVersion = dtmp.Rows(0).Item("ModelVersion").ToString
                End If
                buildFilterOptions()
                LoadCYTEZARollupsToMemory()
                ReloadRollupTree(Nothing)
                ' strModelName is set before setRollupName, which follows, so it has the chosen
                ' name available.
                strModelName = cboRollupDef.SelectedValue
                setRollupName()
                lblRollupDefName.Visible = True
                cboRollupDef.Visible = False
                isModelSave = False
            End If


            Cursor = Cursors.Arrow

        Catch ex As Exception
            Cursor = Cursors.Arrow
            writeOutToLog(ex, True, "")
        End Try
    End Sub
End Class
