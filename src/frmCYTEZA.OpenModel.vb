' Opens a mapping model into this form and lets the user move source accounts under mapping nodes.
' A model comes either from the SQL repository, through a picker when several rows match, or from
' a .cyteza file that is backed up first. Both paths start with NewModelToolStripMenuItem_Click,
' show progress in a frmMultiStepStatus, and treat any non-empty string from a CYTEZAMgmt call as
' an error message. Both paths then load the rollup and mapping rows into dtCYTEZARollup and
' dtCYTEZA, with their ovCYTEZA* lists, before the trees are rebuilt. Moves made by drag or
' multi-select write Standardpk to the temp database and to dtCYTEZA, then rebuild
' ovCYTEZAMappings from that table.
Imports System.IO
Imports System.Data.Sql
Imports System.ComponentModel

Imports System.Data.SqlClient
Imports MBLicensing
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.CompilerServices

Imports EO.WebBrowser.DOM

Partial Public Class frmCYTEZA
    Inherits System.Windows.Forms.Form

#Region "Toolbar Menu Events"

    ''' <summary>
    ''' Repository open: resets the form, lists the models the user may see, settles on one pointer,
    ''' loads it through CYTEZAMgmt, then compares saved versions to warn about model changes. Each
    ''' early exit disposes or closes the status window and restores the cursor.
    ''' </summary>
    Sub OpenModelFromSQLrepository(sender As Object, e As EventArgs)
        Dim strSQL As String
        Dim dt As DataTable
        Dim strReturn As String = ""
        ' Created before the Try so that every exit path and the Catch can dispose it.
        mahaMultistepStatus = New frmMultiStepStatus

        Try
            ' Runs the New Model handler first, so the repository model is loaded after that
            ' handler's reset.
            NewModelToolStripMenuItem_Click(sender, e)
            isModelFromRepository = True
            ' if we have more than one model from the database ' ask the users which one they want to open. 
            Dim strGUIDConditional As String = ""
            ' Partner machines get no restriction. Other machines get text from
            ' GetAuthorizedGUIDS, which is spliced between the FROM and GROUP BY clauses below, so
            ' it must be either empty or a complete WHERE clause.
            If License.isPartner(License.MachineGUID) Then
                strGUIDConditional = ""
            Else
                strGUIDConditional = GetAuthorizedGUIDS(iConsultantid, "SERVER")
            End If
            ' Grouping by every column except modelversion gives one row for each model and source
            ' combination, carrying its highest version. For example, versions 3 and 5 of the same
            ' model and source appear as a single row with 5.
            strSQL = "Select modelname, max(modelversion) As modelversion, modelSourceType, sourceName, sourcetype, sqlsourceName, sourcepk FROM [dbo].[ahapointers] " +
                     strGUIDConditional + " group by modelname,  modelSourceType, sourceName, sourcetype, sqlsourceName, sourcepk order by sourcename"

            dt = getDatabaseRecordsSQL(strCYTEZARepositorydsn, strSQL)
            ' One row opens directly and zero rows stop with a status message. Two or more rows go
            ' to frmSelectValue, whose selected fields fill the same pointer properties.
            If dt.Rows.Count = 1 Then
                'open the first one 
                myCYTEZAPointer.ModelName = dt.Rows(0)("modelname").ToString.Trim
                myCYTEZAPointer.SourceName = dt.Rows(0)("sourcename").ToString.Trim
                myCYTEZAPointer.Sourcepk = dt.Rows(0)("sourcepk").ToString.Trim
                myCYTEZAPointer.SQLSourceName = dt.Rows(0)("SqlSourceName").ToString.Trim
                myCYTEZAPointer.ModelVersion = dt.Rows(0)("modelversion").ToString.Trim
                myCYTEZAPointer.SourceType = dt.Rows(0)("sourcetype").ToString.Trim
                myCYTEZAPointer.ModelSourceType = dt.Rows(0)("Modelsourcetype").ToString.Trim
            ElseIf dt.Rows.Count = 0 Then
                UpdateStatus("No models available", "red")
                If mahaMultistepStatus IsNot Nothing Then mahaMultistepStatus.Dispose()
                Exit Sub
            Else 'select which model to use 
                Dim frmSelect As New frmSelectValue(dt, "MODEL")
                frmSelect.ShowDialog()
                myCYTEZAPointer.ModelName = frmSelect.strSelectedModel.Trim
                myCYTEZAPointer.SourceName = frmSelect.strSelectedSourceName.Trim
                myCYTEZAPointer.Sourcepk = frmSelect.strSelectedSourcepk.Trim
                myCYTEZAPointer.SQLSourceName = frmSelect.strSelectedSqlSourceName.Trim
                myCYTEZAPointer.ModelVersion = frmSelect.iSelectedModelVersion
                myCYTEZAPointer.SourceType = frmSelect.strSelectedSourceType.Trim
                myCYTEZAPointer.ModelSourceType = frmSelect.strSelectedModelSourceType.Trim
                frmSelect.Dispose()
            End If
            'Exit this Routine if no model has been picked.  
            If myCYTEZAPointer.SourceName = "" Then
                ' An empty SourceName, from the row or from the picker, means there is nothing to
                ' open, so the routine stops before any loading.
                If mahaMultistepStatus IsNot Nothing Then mahaMultistepStatus.Dispose()
                Exit Sub
            End If
            ' These step names are the keys later passed to UpdateStepstatus, so a renamed step
            ' must change in both places. Which extra steps are added depends on SourceType being
            ' "COA" or "SRC".
            mahaMultistepStatus.AddStep("Sync Rollup Definition")
            mahaMultistepStatus.AddStep("Sync Mapping Data")
            mahaMultistepStatus.AddStep("Sync Data Source")
            If myCYTEZAPointer.SourceType = "COA" Then
                mahaMultistepStatus.AddStep("Building Model")
            ElseIf myCYTEZAPointer.SourceType = "SRC" Then
                mahaMultistepStatus.AddStep("Getting Source Data from Partner Database")
                mahaMultistepStatus.AddStep("Loading Data To be Processed")
                mahaMultistepStatus.AddStep("Building Source Data Tree")
            End If

            mahaMultistepStatus.Show()
            Me.Cursor = Cursors.WaitCursor

            ' Loads the chosen pointer from the repository, with progress reported on the status
            ' window. A non-empty return is shown to the user as the error.
            strReturn = CYTEZAMgmt.loadCYTEZAModelFromCloud(myCYTEZAPointer, iPartnerId, strCYTEZARepositorydsn, mahaMultistepStatus)
            If strReturn <> "" Then
                UpdateStatus(strReturn, "Red")
                Me.Cursor = Cursors.Arrow
                mahaMultistepStatus.Close()
                Exit Sub
            End If
            mahaMultistepStatus.UpdateStepstatus("Loading Data To be Processed", "Complete")
            ' Loads the mapping source for the pointer's source type, SQL source name and key,
            ' using both the CYTEZA repository and the partner repository connection strings.
            strReturn = CYTEZAMgmt.LoadahaMappingSource(myCYTEZAPointer.SourceType, myCYTEZAPointer.SQLSourceName, myCYTEZAPointer.Sourcepk, mahaMultistepStatus, strCYTEZARepositorydsn, lPartnerSettings.glxRepositoryConnectionString, strresultServerType, "No")
            If strReturn <> "" Then
                writeOutToLog("Error While running loadCYTEZAModelFromCloud " & strReturn)
                UpdateStatus(strReturn, "Red")
                mahaMultistepStatus.Close()
                Me.Cursor = Cursors.Arrow
                Exit Sub
            End If
            mahaMultistepStatus.UpdateStepstatus("Building Source Data Tree", "Complete")
            Me.Cursor = Cursors.WaitCursor

            buildFilterOptions()

            UpdateModel()
            ' Stored in the form-level name and version fields. The version may be raised below if
            ' the rollup definition is newer.
            strModelName = myCYTEZAPointer.ModelName
            strModelVersion = myCYTEZAPointer.ModelVersion

            ' The two tables are joined with no condition and only row 0 is read. The rollup
            ' definition version is compared with the saved model version.
            strSQL = "Select md.modelversion As RDEFVersion, mds.modelversion As modelVersion from CYTEZAModelData md, CYTEZAModelData_Save mds"

            dt = getDatabaseRecords(strSQL, My.Settings.dsTmpFile)

            ' Example: RDEFVersion 5 against a saved modelVersion 4 sets strModelVersion to 5 and
            ' shows the save reminder. If the values are equal, or the definition is older, only
            ' showRollupFileInUse runs.
            If dt.Rows(0)("RDEFVersion") > dt.Rows(0)("modelVersion") Then
                strModelVersion = dt.Rows(0)("RDEFVersion")
                showRollupFileInUse()
                MsgBox("A Model Change has been detected. Make sure To Save Mapping Data To Update Repository", MsgBoxStyle.Information, Application.ProductName)
            Else
                showRollupFileInUse()
            End If

            If myCYTEZAPointer.SourceType = "COA" Then
                mahaMultistepStatus.UpdateStepstatus("Building Model", "Complete")
            End If
            mahaMultistepStatus.Refresh()


            mahaMultistepStatus.Close()

            ' Scrolls the mapping tree to its first node. The check skips this when the tree is
            ' empty.
            If tvMapping.Nodes.Count > 0 Then tvMapping.Nodes(0).EnsureVisible()
            btnMultiSelect.Enabled = True
            strActivationStatus = ""
            lblDemo.Text = ""
            ' A freshly opened model counts as unsaved-clean, so this flag is cleared on success.
            isModelSave = False
            Me.Cursor = Cursors.Arrow

        Catch ex As Exception
            ' strSQL holds whichever query was built last, so the log shows the query that was in
            ' flight when the exception happened.
            Me.Cursor = Cursors.Arrow
            If mahaMultistepStatus IsNot Nothing Then mahaMultistepStatus.Dispose()
            writeOutToLog(ex, True, strSQL)
        End Try
    End Sub

    ''' <summary>
    ''' File open: picks a .cyteza file, backs it up, resets the form, creates a new
    ''' CYTEZAManagement, loads the file into local tables, and rebuilds memory and both trees.
    ''' </summary>
    Sub OpenModelfromFile(sender As Object, e As EventArgs)
        Dim strReturn As String = ""

        'this is being called from the tool strip 
        Dim MultiStepStatus As New frmMultiStepStatus


        Try
            OpenFileDialog1.Filter = "CYTEZA Files|*.cyteza"
            ' Starts in the directory shown in txtReadModelsFrom. That value is saved as a machine
            ' parameter at the end of a successful open.
            OpenFileDialog1.InitialDirectory = txtReadModelsFrom.Text

            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim strFile As String = OpenFileDialog1.FileName
                ' Stops if the dialog still reports its default control name instead of a chosen
                ' file.
                If strFile = "OpenFileDialog1" Then Exit Sub
                ' This strips the directory, for example "C:\Models\acme.cyteza" becomes "acme.cyteza".
                Dim strTmp = Path.GetFileName(strFile)


                Dim destDir As String = strCYTEZAPath & "\Backups"
                ' The stamp is two-digit month, day and year, an underscore, then hour, minute and
                ' second. The backup is the file name, an underscore and this stamp, stored in the
                ' Backups folder under strCYTEZAPath.
                Dim currDate As String = Format(Now, "MMddyy_HHmmss").ToString
                Dim destfile As String = destDir & "\" & strTmp & "_" & currDate

                ' A True result from createFileBackup leads to the "Unable to Create a Backup"
                ' prompt. The default button is No, so pressing Enter aborts the open.
                If createFileBackup(destDir, strFile, destfile) Then
                    If MsgBox("Unable to Create a Backup of your CYTEZA File. OK to Continue?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "PC Desktop") = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If
                Me.Cursor = Cursors.WaitCursor
                ' Called only after the user has committed to the file, so a cancelled backup
                ' prompt leaves the current model untouched.
                NewModelToolStripMenuItem_Click(sender, e)
                isModelFromFile = True

                ' This is creating a new version of the modelmodul
                CYTEZAMgmt = New CYTEZAManagement(lPartnerSettings, "default")
                ' The new CYTEZAManagement built just above is bound to the "default" settings, so
                ' each file open works on a new instance.
                Me.Cursor = Cursors.WaitCursor
                MultiStepStatus.AddStep("Pulling data from Source")
                MultiStepStatus.AddStep("Building Mapping Data")
                MultiStepStatus.AddStep("Generating Tree view")
                ' This flow offers no cancel, so the button is hidden before the window is shown.
                MultiStepStatus.btnCancel.Visible = False
                MultiStepStatus.Show()

                MultiStepStatus.UpdateStepstatus("Pulling data from Source", "Running")

                ' Copies the file's contents into local tables. Everything after this reads those
                ' tables, not the file itself.
                strReturn = CYTEZAMgmt.loadFiletoLocalDb(strFile, "CYTEZA")
                If strReturn <> "" Then
                    UpdateStatus("Sorry we had an issue loading the xml file to local tables", "Red")
                    MultiStepStatus.Dispose()
                    Me.Cursor = Cursors.Arrow
                    Exit Sub
                End If

                ' A non-empty return aborts the open, and the message is appended to the status
                ' text.
                strReturn = CYTEZAMgmt.LoadCYTEZAModel(False, MultiStepStatus)
                If strReturn <> "" Then
                    UpdateStatus("Sorry we had an issue loading Model data from Local repository - " & strReturn, "Red")
                    MultiStepStatus.Dispose()
                    Me.Cursor = Cursors.Arrow
                    Exit Sub
                End If
                MultiStepStatus.UpdateStepstatus("Pulling data from Source", "Complete")

                If strReturn <> "" Then
                    UpdateStatus(strReturn, "Red")
                    Exit Sub
                End If

                txtMappingFile.Text = Path.GetFileName(strFile)
                Me.Cursor = Cursors.WaitCursor

                ' Runs before the in-memory loads, so the rollup and mapping tables loaded next
                ' read the local tables after this check.
                CYTEZAMgmt.checkForOrphanedandNewMappings(MultiStepStatus)

                ' Rollups load first. The mapping load passes True, so it also rebuilds the filter
                ' options before reading v_CYTEZAMappings.
                LoadCYTEZARollupsToMemory()
                LoadCYTEZAMappingToMemory(True)
                MultiStepStatus.UpdateStepstatus("Building Mapping Data", "Complete")

                MultiStepStatus.UpdateStepstatus("Generating Tree view", "Running")
                MultiStepStatus.Refresh()
                ' Passes Nothing where the multi-select path passes the destination key
                ' strDestName.
                ReloadRollupTree(Nothing)
                ReloadSourceTree()

                MultiStepStatus.UpdateStepstatus("Generating Tree view", "Complete")
                MultiStepStatus.Refresh()

                If tvMapping IsNot Nothing AndAlso tvMapping.Nodes.Count > 0 Then tvMapping.Nodes(0).EnsureVisible()

                ' Saves the current read directory for this machine, so the next open dialog
                ' starts there.
                UpdateSysParms("MACHINE", "CYTEZA File-Directory", txtReadModelsFrom.Text, "")
                isModelSave = False
                MultiStepStatus.Dispose()
                Me.Cursor = Cursors.Arrow
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            ' The status window is disposed here as well, because an exception skips the Dispose
            ' calls in the Try.
            MultiStepStatus.Dispose()
            writeOutToLog(ex, True, ex.Message)

        End Try
    End Sub

#End Region
#Region "Model Bar Menu"

    ''' <summary>
    ''' Shows or hides the model-bar controls for a mode string. The source filter and category
    ''' label are shown in every mode. "QB" changes only lblRepository and returns, so the other
    ''' controls keep their previous visibility.
    ''' </summary>
    Public Sub toggletoptions(strmode As String)
        cboSourceFilter.Visible = True
        lblCategory.Visible = True
        Select Case strmode
            Case "QB"
                lblRepository.Visible = False
                Exit Sub

            Case "PC"
                lblRepository.Visible = True
                lblSaveMappings.Visible = False
                lblReadModels.Visible = False
                lblCloud.Visible = True
                lblMode.Visible = True
                txtMappingFile.Visible = False
                txtReadModelsFrom.Visible = False
                btnReadFilesFrom.Visible = False
                mnuOpenExistingModelFromCloud.Visible = True
                FindToolStripMenuItem.Visible = True
            Case "CYTEZA"
                lblSaveMappings.Visible = True
                lblReadModels.Visible = True
                lblCloud.Visible = False
                lblMode.Visible = False
                txtMappingFile.Visible = True
                txtReadModelsFrom.Visible = True
                btnReadFilesFrom.Visible = True
                lblRepository.Visible = False
                mnuCytezaToolStripMenuItem.Visible = True
                mnuOpenExistingModelFromCloud.Visible = True
            Case Else
                lblRepository.Visible = True
                lblSaveMappings.Visible = False
                lblReadModels.Visible = False
                lblCloud.Visible = True
                lblMode.Visible = False
                txtMappingFile.Visible = True
                txtReadModelsFrom.Visible = True
                btnReadFilesFrom.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Returns the rows of v_CYTEZAMappings from the temp database. If the query fails, the error
    ''' is logged and shown, and dt is returned unassigned, which LoadCYTEZAMappingToMemory treats
    ''' as failure.
    ''' </summary>
    Private Function getCytezaMappingData() As DataTable
        Dim dt As DataTable
        Try
            dt = getDatabaseRecords("Select * from v_CYTEZAMappings", My.Settings.dsTmpFile)
        Catch ex As Exception
            writeOutToLog(ex, False)
            MsgBox("Error In getCytezaMappingData: " & ex.Message, MsgBoxStyle.Critical)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' UNION merges the distinct modelFilter values of the rollup and mapping-source tables and
    ''' removes duplicates, sorted in descending order. A failure returns dt unassigned, as in
    ''' getCytezaMappingData.
    ''' </summary>
    Private Function getCytezaFilters() As DataTable
        Dim dt As DataTable
        Try
            dt = getDatabaseRecords("Select distinct modelFilter from CytezaRollupDef union Select distinct modelFilter from CYTEZAMappingSource order by modelFilter desc", My.Settings.dsTmpFile)
        Catch ex As Exception
            writeOutToLog(ex, False)
            MsgBox("Error in getCytezaFilters: " & ex.Message, MsgBoxStyle.Critical)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Refills cboSource. In CYTEZAOnly mode the list has the four local options; otherwise it has
    ''' the partner-site option.
    ''' </summary>
    Private Sub buildSourceOptions(ipartnerid As Integer)
        cboSource.Items.Clear()
        If lPartnerSettings.CYTEZAOnly Then
            cboSource.Items.Add("QQube Accounts")
            cboSource.Items.Add("QQube Companies")
            cboSource.Items.Add("From a file")
            cboSource.Items.Add("From local QuickBooks file")
        Else
            cboSource.Items.Add("From a Partner site")
        End If

        ' Partner ids 0 and 1 get the file and QQube options whatever CYTEZAOnly is set to.
        If (ipartnerid = 0 Or ipartnerid = 1) AndAlso Not lPartnerSettings.CYTEZAOnly Then
            cboSource.Items.Add("From a file")
            cboSource.Items.Add("QQube Accounts")
            cboSource.Items.Add("QQube Companies")
        End If

    End Sub

    Public Function checkifModelExists() As Integer
        'this function checks if an already uploaded version of the current model has already been saved 
        '     returns -1 - if the current model could not be read 
        '0 - if the model does not exist 
        '-2 if the model already exists in the repository 
        '-3 if there is no repository connection 
        '-99 if there is an unexpected exception 
        Dim strSQL As String = ""
        Dim dt As DataTable
        Dim strmodelname, strsourcename, strSourcepk As String
        strmodelname = ""
        strsourcename = ""
        strSourcepk = ""


        Try
            strSQL = "Select * from v_CYTEZACurrentModel"
            dt = getDatabaseRecords(strSQL, My.Settings.dsTmpFile)
            ' The current-model view must hold exactly one row to identify the model; anything
            ' else returns -1 before the repository is contacted.
            If dt.Rows.Count <> 1 Then Return -1
            strSourcepk = dt.Rows(0)("sourcepk").ToString
            strmodelname = dt.Rows(0)("Modelname").ToString
            strsourcename = dt.Rows(0)("SourceName").ToString
            If lPartnerSettings.cytezaRepositoryConnectionString IsNot Nothing Then
                ' Each value passes through ic before it is placed inside the quoted literals. Any
                ' MappingData row matching all three of model name, source key and source name
                ' counts as an existing model.
                strSQL = "Select * from [MappingData] where modelname = '" & ic(strmodelname) & "' and sourcepk = '" & ic(strSourcepk) & "' and SourceName = '" & ic(strsourcename) & "'"
                dt = getDatabaseRecordsSQL(lPartnerSettings.cytezaRepositoryConnectionString, strSQL)
                If dt.Rows.Count > 0 Then
                    Return -2
                End If
            Else
                Return -3
            End If

            Return 0
        Catch ex As Exception
            writeOutToLog("Error in checkifModelExists")
            writeOutToLog(ex, True, strSQL)
            Return -99

        End Try
    End Function

    ''' <summary>
    ''' Reloads dtCYTEZA from v_CYTEZAMappings and rebuilds ovCYTEZAMappings from it. Any failure is
    ''' logged and rethrown as a generic exception, so callers stop instead of working with stale
    ''' lists.
    ''' </summary>
    Private Sub LoadCYTEZAMappingToMemory(Optional bBuildFilters As Boolean = True)
        Try
            If bBuildFilters Then
                buildFilterOptions()
            End If

            If dtCYTEZA IsNot Nothing Then dtCYTEZA.Clear()
            dtCYTEZA = getCytezaMappingData()
            ' getCytezaMappingData returns Nothing after a failed query, and that case is turned
            ' into the exception handled below.
            If dtCYTEZA Is Nothing Then Throw New System.Exception("Error in LoadCYTEZAMappingToMemory")
            If ovCYTEZAMappings IsNot Nothing Then ovCYTEZAMappings.Clear()
            ovCYTEZAMappings = GetListforMappings(dtCYTEZA)

        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            writeOutToLog(ex, True, "")
            Throw New System.Exception("Error in LoadCYTEZAMappingToMemory")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Two-state button keyed on its own text. The first click turns on checkboxes in the source
    ''' tree. The second click moves every checked source node under the selected mapping node,
    ''' resets the button, and reloads rollups and both trees.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnMultiSelect.Click
        Try
            If btnMultiSelect.Text = "Multi Select" Then
                BtnMultiCancel.Enabled = True
                tvDataSource.CheckBoxes = True
                btnMultiSelect.Text = "Finalize Selected"
            Else
                Dim selectedmap As TreeNode
                selectedmap = tvMapping.SelectedNode
                ' Makes addNewNodesToMapping also update the moved row's rollup children.
                ' addNewNodesToMapping resets this flag after each node, so each call after the
                ' first sees it False.
                bFromSource = True
                If selectedmap Is Nothing Then
                    UpdateStatus("Please pick a destination where to move selected Accounts", "Red")
                    Exit Sub
                End If
                'First we get all the Source Nodes
                GetCheckedNodes(tvDataSource.Nodes, selectedmap)
                BtnMultiCancel.Enabled = False
                tvDataSource.CheckBoxes = False
                btnMultiSelect.Text = "Multi Select"


                LoadCYTEZARollupsToMemory()
                ' strDestName holds the destination key set by the last addNewNodesToMapping call.
                ReloadRollupTree(strDestName)
                ReloadSourceTree()

            End If
        Catch ex As Exception
            writeOutToLog(ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Walks the tree depth-first. Each checked node whose ImageIndex is not 0 is added to the
    ''' destination. Children are always visited, even under skipped or unchecked parents.
    ''' </summary>
    Sub GetCheckedNodes(nodes As TreeNodeCollection, destinationNode As TreeNode)
        Dim sTmp As String = ""

        Try
            For Each tN As TreeNode In nodes
                If tN IsNot Nothing Then
                    sTmp = tN.Text
                    If tN.Checked And tN.ImageIndex <> 0 Then
                        addNewNodesToMapping(destinationNode, Nothing, tN)
                    End If

                    If tN.Nodes.Count <> 0 Then GetCheckedNodes(tN.Nodes, destinationNode)
                End If
            Next
        Catch ex As Exception
            ' An exception stops the walk at this level. sTmp names the last node reached for the
            ' log.
            writeOutToLog(ex, False, "GetCheckedNoded: Could not move node: " & sTmp)
        End Try
    End Sub

    Private Sub cboSourceFilter_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboSourceFilter.SelectionChangeCommitted
        ReloadSourceTree()
    End Sub

    ''' <summary>
    ''' Colours a checked node DodgerBlue and an unchecked one white, and pushes the same state to
    ''' every descendant. Setting Checked on a child raises this event again for that child.
    ''' </summary>
    Private Sub tvDataSource_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvDataSource.AfterCheck
        Try
            If e.Node.Checked = True Then
                e.Node.BackColor = Color.DodgerBlue
                CheckAllChildNodes(e.Node, True)
            Else
                e.Node.BackColor = Color.White
                CheckAllChildNodes(e.Node, False)
            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

    Private Sub CheckAllChildNodes(treeNode As TreeNode, nodeChecked As Boolean)
        Try
            For Each node As TreeNode In treeNode.Nodes
                node.Checked = nodeChecked
                If node.Nodes.Count > 0 Then
                    ' If the current node has child nodes, call the CheckAllChildsNodes method recursively.
                    Me.CheckAllChildNodes(node, nodeChecked)
                End If
            Next
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Attaches one source node to a mapping node. Then sets that row's Standardpk in the temp
    ''' table CYTEZAMappingdata and in dtCYTEZA, and rebuilds ovCYTEZAMappings. Used for
    ''' drag-and-drop (e set) and for multi-select (multiNode set).
    ''' </summary>
    Private Sub addNewNodesToMapping(destinationNode As TreeNode, Optional e As DragEventArgs = Nothing, Optional multiNode As TreeNode = Nothing)
        If destinationNode Is Nothing Then Exit Sub

        Dim newNode As TreeNode
        Dim parent As String
        Dim index As Integer = 0
        Try
            newNode = New TreeNode

            ' A non-empty dragedItemText makes a new node with that text, whose Tag stays empty.
            ' Otherwise the node comes from the drag data or from multiNode.
            If dragedItemText = "" Then
                If multiNode Is Nothing Then
                    newNode = CType(e.Data.GetData(GetType(TreeNode)), TreeNode)
                Else
                    newNode = multiNode
                End If
            Else
                newNode.Text = Trim(dragedItemText)
            End If

            ' The node's Tag is the rowpk used in both updates below.
            dragedItemListid = newNode.Tag

            If newNode.Parent IsNot Nothing Then
                parent = newNode.Parent.Text
            End If

            If draggedFrom IsNot Nothing Then
                ' Dropping onto a node with the same text as the drag origin does nothing.
                If draggedFrom.Text = destinationNode.Text Then Exit Sub
            End If

            ' A drag with the Move effect takes the node out of its old tree. The multi-select
            ' path adds a clone, so the source tree keeps its node until it is reloaded.
            If e IsNot Nothing Then
                If e.Effect = DragDropEffects.Move Then
                    newNode.Remove()
                    destinationNode.Nodes.Add(newNode)
                End If
            Else
                Dim tmpNode As TreeNode = newNode.Clone()
                destinationNode.Nodes.Add(tmpNode)
            End If

            ' In Visual Basic a Tag of Nothing also equals "" here, so an untagged destination
            ' takes its parent's Name as the key. A tagged destination uses its Tag.
            If destinationNode.Tag = "" Then
                strDestName = destinationNode.Parent.Name
            Else
                strDestName = destinationNode.Tag
            End If
            strDestName = Trim(strDestName)

            showNodeSelected = tvMapping.SelectedNode
            strSelectedNode = destinationNode.Text
            Me.Cursor = Cursors.WaitCursor

            'need to update the Cyteza data and Memory here
            'update Database
            ExecuteSqlinTempDB("Update CYTEZAMappingdata set Standardpk = '" & ic(strDestName) & "' where rowpk = '" & ic(dragedItemListid) & "'", "default")

            ' update memory
            For Each row In dtCYTEZA.Rows
                If row("rowpk") = dragedItemListid Then
                    ' index counts the rows visited, so it addresses the same row that matched.
                    ' Only the first row with this rowpk is updated.
                    dtCYTEZA.Rows(index)("standardpk") = strDestName
                    Exit For
                End If
                index += 1
            Next
            'We need to update all the children to this node as well 
            If bFromSource Then updateRollupChildren(dtCYTEZA, strDestName, dragedItemListid)
            ' update CYTEZA objectVIew
            If ovCYTEZAMappings IsNot Nothing Then ovCYTEZAMappings.Clear()
            ' The list view is rebuilt from dtCYTEZA so that it shows the new Standardpk.
            ovCYTEZAMappings = GetListforMappings(dtCYTEZA)
            bFromSource = False
            Me.Cursor = Cursors.Default
            ' Clearing the drag fields makes the next call fall back to the drag data or to
            ' multiNode.
            dragedItemText = ""
            dragedItemListid = ""
            Me.Cursor = Cursors.Arrow
        Catch ex As Exception
            writeOutToLog(ex, True)
            Me.Cursor = Cursors.Arrow
        End Try

    End Sub

    ''' <summary>
    ''' Gives the selected node the image stored in imageSave by the NodeMouseClick handlers, so
    ''' selection does not change its icon.
    ''' </summary>
    Private Sub tvDataSource_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvDataSource.AfterSelect
        e.Node.SelectedImageIndex = imageSave
    End Sub

    Private Sub tvDataSource_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvDataSource.NodeMouseClick
        Try
            imageSave = e.Node.ImageIndex
            ' In multi-select mode, a click on a checked node also selects it.
            If e.Node.Checked Then tvDataSource.SelectedNode = e.Node
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Leaves multi-select mode without moving anything. Reloading the source tree drops the checks
    ''' and highlight colours.
    ''' </summary>
    Private Sub BtnMultiCancel_Click(sender As Object, e As EventArgs) Handles BtnMultiCancel.Click
        Try
            tvDataSource.CheckBoxes = False
            btnMultiSelect.Text = "Multi Select"
            BtnMultiCancel.Enabled = False
            tvDataSource.SelectedNode = Nothing
            ReloadSourceTree()
            tvMapping.SelectedNode = Nothing
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub

    Private Sub ckCollapseSource_CheckedChanged(sender As Object, e As EventArgs) Handles ckCollapseSource.CheckedChanged
        Try
            If ckCollapseSource.Checked Then
                tvDataSource.CollapseAll()
            Else
                tvDataSource.ExpandAll()
            End If
            ' Throws when the source tree is empty; the Catch logs it.
            tvDataSource.Nodes(0).EnsureVisible()
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub

    Private Sub tvMapping_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvMapping.NodeMouseClick
        Try
            ' Keys are compared without regard to case. For a standardpk node the selection is
            ' cleared and isUpdateable is set False; any other node stores its image and is marked
            ' updateable.
            If UCase(e.Node.SelectedImageKey) = "FALSE" And UCase(e.Node.StateImageKey) = "TRUE" Then 'Node mapped is a standardpK 
                tvMapping.SelectedNode = Nothing
                isUpdateable = False
            Else
                imageSave = e.Node.ImageIndex
                isUpdateable = True
            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Reloads dtCYTEZARollup from v_CYTEZARollupDef_Mapped and rebuilds ovCYTEZARollupMappings. A
    ''' Nothing table or any error is logged and rethrown as a generic exception.
    ''' </summary>
    Private Sub LoadCYTEZARollupsToMemory()
        Try
            If dtCYTEZARollup IsNot Nothing Then dtCYTEZARollup.Clear()
            dtCYTEZARollup = getCytezaRollupData()
            If dtCYTEZARollup Is Nothing Then Throw New System.Exception("Error in LoadCYTEZARollupsToMemory")
            If ovCYTEZARollupMappings IsNot Nothing Then ovCYTEZARollupMappings.Clear()
            ovCYTEZARollupMappings = GetListforRollups(dtCYTEZARollup)

        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            writeOutToLog(ex, True, "")
            Throw New System.Exception("Error in LoadCYTEZARollupsToMemory")
        End Try
    End Sub

    ''' <summary>
    ''' A failed query is logged and shown, and dt is returned unassigned, which
    ''' LoadCYTEZARollupsToMemory turns into an exception.
    ''' </summary>
    Private Function getCytezaRollupData() As DataTable
        Dim dt As DataTable
        Try
            dt = getDatabaseRecords("Select * from v_CYTEZARollupDef_Mapped  ", My.Settings.dsTmpFile)
        Catch ex As Exception
            writeOutToLog(ex, False)
            MsgBox("Error in getCytezaRollupData: " & ex.Message, MsgBoxStyle.Critical)
        End Try
        Return dt
    End Function


End Class
