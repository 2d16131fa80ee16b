Imports System.Xml
Imports ObraLio.modDBFunctions

Public Class frmCYTEZAModel
    ''' <summary>
    ''' Set when a tree node is opened for editing by double-click and cleared by btnClear_Click or
    ''' a successful node save; while it is set, btnSaveNode_Click replaces the row with the same
    ''' key instead of rejecting that key as a duplicate.
    ''' </summary>
    Dim isUpdating As Boolean = False
    ''' <summary>
    ''' Set by node saves and tree removals; together with isModelSaved, okToExit uses it to decide
    ''' whether to warn about unsaved changes on exit. initForm clears it, and loading a model does
    ''' not set it.
    ''' </summary>
    Dim isNewVersion As Boolean = False
    ''' <summary>
    ''' Cleared by any change to the model and set only after a repository save or a file save
    ''' finishes without error.
    ''' </summary>
    Dim isModelSaved As Boolean = False
    Dim strOrigDir As String = ""
    Dim CYTEZAMgmt As CYTEZAManagement
    Dim strCYTEZADir As String
    ''' <summary>
    ''' Per-user roaming folder passed to GetSysParm when the temp directory setting is looked up
    ''' for dbToUse.
    ''' </summary>
    Public strRoamPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\DesktopToolkit"
    ''' <summary>
    ''' Connection string for this form's private temp database. The file name is the current time
    ''' with every "/", space and ":" turned into "0", so it holds no path separators or colons and
    ''' each form instance gets its own file. It is built as a field initializer, before the
    ''' constructor body and Load run, and the Closing handler deletes the file.
    ''' </summary>
    Dim dbToUse As String = "Data Source=" & modDBFunctions.GetSysParm("TempDirectory", modStandardFunctions.getActiveGuid, strRoamPath, False) & "\" & Replace(Replace(Replace(Now.ToString, "/", "0"), " ", "0"), ":", "0") & ".dat"
    Dim lIsModuleLicensed As Boolean = False
    ''' <summary>
    ''' Set to True by the file-load paths and reset to False by initForm.
    ''' </summary>
    Dim isModelFromFile As Boolean = True
    Dim strCYTEZARepositoryConnectionString As String = ""
    Dim dragedItemText As String
    Dim dragedItemListid As String
    ''' <summary>
    ''' Public so other code can set the node a drag started from; tvMapping_DragDrop ignores a drop
    ''' whose target text matches this node's text.
    ''' </summary>
    Public draggedFrom As TreeNode
    ''' <summary>
    ''' Partner settings from the constructor. They choose file versus repository storage
    ''' (CYTEZAOnly), export visibility (Partnerid) and the repository connection string.
    ''' </summary>
    Dim lpartnersettings As PartnerSettings
    Dim isModelLoaded As Boolean = False

    ''' <summary>
    ''' The caller decides licensing. Enabling btnSave here lasts only until Load runs initForm,
    ''' which disables the button again until a model is loaded or edited.
    ''' </summary>
    Public Sub New(isModuleLicensed As Boolean, PPartnersettings As PartnerSettings)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        lIsModuleLicensed = isModuleLicensed
        Me.btnSave.Enabled = lIsModuleLicensed
        lpartnersettings = PPartnersettings
    End Sub
    ''' <summary>
    ''' Startup order matters here. The CYTEZA directory must exist, the temp database must be
    ''' created before CYTEZAManagement is built on it, and initForm, which deletes from
    ''' CYTEZARollupDef, can only run once that table exists.
    ''' </summary>
    Private Sub frmCYTEZAModel_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Dim strAppTitle As String = My.Application.Info.ProductName.ToString
        CenterToScreen()
        BackColor = Color.White

        ' Machine-level setting, falling back to a CYTEZA folder under My Documents. The same
        ' folder is the default export directory and the starting folder of the rdef open dialog.
        strCYTEZADir = GetSysParm("CYTEZA File-Directory", "MACHINE", IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "CYTEZA"), True)

        ' On failure the handler returns early, so the temp database and CYTEZAMgmt are never
        ' created, and later menu actions that use them will hit errors.
        If CreateDirectoryIfNotExists(strCYTEZADir, True) <> 0 Then
            writeOutToLog("Unable to create directory: " & strCYTEZADir)
            Return
        End If

        ' Export folder remembered per machine by btnFileName_Click, defaulting to the CYTEZA
        ' directory.
        Me.lblExportDir.Text = GetSysParm("RdefExportFileSaveDir", "MACHINE", strCYTEZADir, False)
        writeOutToLog("Creating Temp db: " & dbToUse)
        CreateTempDataBase(dbToUse)
        CYTEZAMgmt = New CYTEZAManagement(lpartnersettings, dbToUse)
        ' Every repository call in this form (load, save, delete, name check) uses this connection
        ' string.
        strCYTEZARepositoryConnectionString = lpartnersettings.cytezaRepositoryConnectionString
        initForm()

        If License.isPartner(License.MachineGUID) Then
            DeleteModelRdefsToolStripMenuItem.Visible = True
        End If
        ' DropDownList style means users can pick only entries already in the lists. New rollup
        ' names must first go in through btnAddRollups_Click, and initializeRollupDropDowns adds a
        ' blank entry to the rollup lists so that "none" can be chosen.
        Me.cboRollup1.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboRollup2.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboRollup3.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboAlternateMapping.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboModelFilter.DropDownStyle = ComboBoxStyle.DropDownList
        ' CYTEZA-only setups hide this menu entry and load through the rdef/CSV menu items
        ' instead.
        If lpartnersettings.CYTEZAOnly Then
            LoadFileToolStripMenuItem.Visible = False
        End If

        ' Placeholder name that btnSave_Click rejects, so a model cannot be saved under it. It is
        ' set after initForm has blanked the box.
        txtModelName.Text = "myModelDefinition"
        UpdateStatus("Load an existing rdef file or add a new node to start a new model")

    End Sub
    ''' <summary>
    ''' Resets the form to an empty model. It wipes every row of the local CYTEZARollupDef table,
    ''' clears the inputs and drop-downs, and resets the flags and button states. Each load path
    ''' calls it first so that rows from a previous model do not mix with the incoming ones.
    ''' </summary>
    Private Sub initForm()

        Try
            ' Only the rollup rows are deleted. CYTEZAModelData keeps its row until
            ' UpdateCYTEZAModelData or saveModelToFile rewrites it.
            ExecuteSqlinTempDB("Delete from CYTEZARollupDef", dbToUse)
            Me.txtModelName.Text = ""
            Me.lblModelVersion.Text = 1
            Me.lblModelType.Text = "Standard"


            Me.txtRowPk.Text = ""
            Me.txtDescription.Text = ""
            Me.cboModelFilter.Text = ""
            Me.txtStandardRollup1.Text = ""
            Me.txtStandardRollup2.Text = ""
            Me.txtStandardRollup3.Text = ""

            ' A bound DataSource must be cleared before Items.Clear and Items.Add can be used;
            ' WinForms does not allow changing Items while a list is data-bound.
            Me.cboRollup1.DataSource = Nothing
            Me.cboRollup2.DataSource = Nothing
            Me.cboRollup3.DataSource = Nothing
            Me.cboAlternateMapping.DataSource = Nothing


            Me.cboRollup1.Items.Clear()
            Me.cboRollup2.Items.Clear()
            Me.cboRollup3.Items.Clear()
            Me.cboAlternateMapping.Items.Clear()
            Me.cboModelFilter.Items.Clear()

            ' The two standard filters are always offered, even for an empty model.
            Me.cboModelFilter.Items.Add("Income Statement")
            Me.cboModelFilter.Items.Add("Balance Sheet")

            Me.cboModelFilter.SelectedIndex = 0 'Income statement

            isNewVersion = False
            isModelLoaded = False
            ' Save stays disabled until a node is saved, a model is loaded or New Model is chosen.
            Me.btnSave.Enabled = False
            Me.btnSave.Text = "Save"
            Me.txtRowPk.Enabled = True
            Me.gbDetails.Enabled = True
            Me.gbRollup.Enabled = True
            Me.btnSave.Visible = True
            Me.btnDelete.Visible = False
            Me.lblExportDir.Visible = True
            isModelFromFile = False ' Start assuming the model is NOT from rDef file

            chkVersion.Checked = False

            ' Partner 1 gets the Export button, disabled until there is data. CYTEZA-only setups
            ' reuse the group only to show the save folder. Everyone else has no export UI.
            If lpartnersettings.Partnerid = 1 Then
                gbExport.Visible = True
                btnExport.Visible = True
                btnExport.Enabled = False
            Else
                If lpartnersettings.CYTEZAOnly Then
                    gbExport.Visible = True
                    btnExport.Visible = False
                    gbExport.Text = "Save File To"
                Else
                    gbExport.Visible = False
                End If
            End If
            tvMapping.Nodes.Clear()
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' An empty colour keeps the text black; any other value is resolved through getColor, so
    ''' callers pass names such as "Red". Every call also stamps the current short time next to the
    ''' message.
    ''' </summary>
    Public Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = getColor(strcolor)
        End If

        Statusbar.Text = strNewStatus

        LastTime.Text = Now.ToShortTimeString

    End Sub
    ''' <summary>
    ''' Clears the detail inputs and leaves edit mode. Re-enabling the key box lets the next save
    ''' insert a new node instead of replacing the one that was being edited.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClearDetails.Click


        txtRowPk.Text = ""
        txtDescription.Text = ""
        cboModelFilter.Text = ""
        cboRollup1.Text = ""
        cboRollup2.Text = ""
        cboRollup3.Text = ""
        cboAlternateMapping.Text = ""
        isUpdating = False
        txtRowPk.Enabled = True
        txtRowPk.Focus()

    End Sub
    ''' <summary>
    ''' Checks run in order and stop at the first failure. The key "0" is refused because
    ''' checkForZeroRecord keeps that key for the unmapped-accounts row. The rollup checks enforce a
    ''' chain: level 2 needs level 1, and level 3 needs level 2. For example, filling only Rollup 3
    ''' fails on the Rollup 2 check.
    ''' </summary>
    Private Sub btnSaveNode_Click(sender As Object, e As EventArgs) Handles btnSaveNode.Click ' Insert or update value in database
        Dim strSql As String = ""
        If Me.txtModelName.Text.Trim = "" Then
            UpdateStatus("Model name cannot be blank", "Red")
            Me.txtModelName.Focus()
            Return
        End If

        If Me.txtRowPk.Text.Trim = "" Then
            UpdateStatus("Row Primary Key cannot be blank", "Red")
            Return
        End If

        If Me.txtRowPk.Text = "0" Then
            UpdateStatus("Invalid option: 0 is reserved for non-mapped accounts", "Red")
            Return
        End If

        If Me.txtDescription.Text = "" Then
            UpdateStatus("Description Field cannot be blank", "Red")
            Return
        End If

        If Me.cboModelFilter.Text = "" Then
            UpdateStatus("Model Filter Cannot Be blank", "Red")
            Return
        End If

        If Trim(Me.cboRollup2.Text) <> "" And Trim(Me.cboRollup1.Text) = "" Then
            UpdateStatus("Standard Rollup 1 cannot be blank", "Red")
            Return
        End If

        If Trim(Me.cboRollup3.Text) <> "" And Trim(Me.cboRollup2.Text) = "" Then
            UpdateStatus("Standard Rollup 2 cannot be blank", "Red")
            Return
        End If

        Try

            ' In edit mode the old row is deleted and then reinserted below, because txtRowPk is
            ' locked while editing. Outside edit mode an existing key is refused, so no two rows
            ' share a StandardPk.
            If isUpdating Then
                strSql = "Delete from CYTEZARollupDef where StandardPk = '" & ic(Me.txtRowPk.Text) & "'"
                ExecuteSqlinTempDB(strSql, dbToUse)
            Else
                strSql = "Select * from CYTEZARollupDef where StandardPk = '" & ic(Me.txtRowPk.Text) & "'"
                If getDatabaseRecords(strSql, dbToUse).Rows.Count > 0 Then
                    UpdateStatus("Source Primary Key already exists", "Red")
                    Return
                End If
            End If
            ' ModelVersion and ActiveFlag are not supplied here, so new rows get whatever the
            ' table defines for them. The model name comes from the current text box, so one table
            ' can end up holding rows under different names.
            strSql = "insert into CYTEZARollupDef (modelName,StandardPk, StandardName, ModelFilter, AlternateMapping, [Standard-Rollup-1], [Standard-Rollup-2], [Standard-Rollup-3]) " & _
            " values('" & ic(txtModelName.Text) & "','" & ic(txtRowPk.Text) & "','" & ic(txtDescription.Text) & "','" & ic(cboModelFilter.Text) & "','" & ic(cboAlternateMapping.Text) & "','" & ic(cboRollup1.Text) & "','" & ic(cboRollup2.Text) & "','" & ic(cboRollup3.Text) & "')"
            ExecuteSqlinTempDB(strSql, dbToUse)
            UpdateStatus("Record Added")
            isUpdating = False
            ' The tree is rebuilt from the table after each change rather than edited in place, so
            ' what is shown always matches the stored rows.
            ReloadMappingTree()
            isModelSaved = False 'Model changed since last save.
            ' Marks unsaved work so that okToExit will warn before closing.
            isNewVersion = True
            If btnExport.Visible Then
                btnExport.Enabled = True
            End If

            btnSave.Enabled = True
        Catch ex As Exception
            writeOutToLog(ex, True, strSql)
        End Try


    End Sub
    ''' <summary>
    ''' Maps each row of the view's result into a vCYTEZARollupDefUser. The parameter is untyped, so
    ''' the rows are read late-bound by column name, and the four columns RowPkParent, Rowpk,
    ''' Description and Level must be present. An empty table gives an empty list.
    ''' </summary>
    Public Shared Function GetListforModelMappings(dtAHAquery) As List(Of vCYTEZARollupDefUser)
        Dim oRollupDefUsers As List(Of vCYTEZARollupDefUser) = New List(Of vCYTEZARollupDefUser)
        For Each dr In dtAHAquery.Rows

            oRollupDefUsers.Add(New vCYTEZARollupDefUser() With {
                                .RowPkParent = dr("RowPkParent").ToString,
                                .Rowpk = dr("Rowpk").ToString(),
                                .Description = dr("Description").ToString(),
                                .Level = dr("Level").ToString()})
        Next
        Return oRollupDefUsers
    End Function
    ''' <summary>
    ''' Rebuilds tvMapping from v_CYTEZARollupDef_Model. Rows with an empty RowPkParent become
    ''' top-level nodes keyed by Rowpk but with no Tag. Their descendants are attached recursively
    ''' by loadMappingChildren and carry Rowpk in Tag, which the edit, remove and ranking code
    ''' reads.
    ''' </summary>
    Public Sub ReloadMappingTree()
        Me.Refresh()
        tvMapping.Nodes.Clear()
        Me.Cursor = Cursors.WaitCursor
        Try
            tvMapping.Nodes.Clear()

            ' BeginUpdate stops repaints while nodes are added. The Catch also calls EndUpdate so
            ' the tree is not left frozen after an error.
            tvMapping.BeginUpdate()
            Dim oRollupDefs As List(Of vCYTEZARollupDefUser) = GetListforModelMappings(getDatabaseRecords("Select * from v_CYTEZARollupDef_Model", dbToUse))
            For Each o In oRollupDefs
                If o.RowPkParent = "" Then
                    tvMapping.Nodes.Add(o.Rowpk, o.Description)
                End If
                ' This runs for every row, not only roots. For a non-root row, the key lookup
                ' finds no top-level node and returns Nothing, so loadMappingChildren builds that
                ' row's children under a new node that is never shown. Only children reached from
                ' top-level nodes appear in the tree.
                loadMappingChildren(oRollupDefs, tvMapping.Nodes.Item(o.Rowpk), o.Rowpk)
            Next
            tvMapping.EndUpdate()
            tvMapping.ExpandAll()
            tvMapping.Refresh()
            If tvMapping.Nodes.Count > 0 Then
                tvMapping.Nodes.Item(0).EnsureVisible()
            End If
            Me.Cursor = Cursors.Arrow
            ' The same message appears after node saves and removals, not only after file loads.
            UpdateStatus("Source File Loaded")

        Catch ex As Exception
            tvMapping.EndUpdate()
            Me.Cursor = Cursors.Arrow
            writeOutToLog(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Depth-first. For every row whose parent key equals strRowpk, it builds a node, fills that
    ''' node's own subtree by recursion, and then appends it to root. Children keep the order in
    ''' which they appear in the list. A Nothing root is replaced by a new, unattached node.
    ''' </summary>
    Private Sub loadMappingChildren(ovCYTEZARollupDefUser As IEnumerable(Of vCYTEZARollupDefUser), ByRef root As TreeNode, strRowpk As String)
        Try
            If root Is Nothing Then root = New TreeNode()


            For Each v In ovCYTEZARollupDefUser
                If v.RowPkParent = strRowpk Then
                    Dim newNode As New TreeNode() With {
                        .Text = v.Description,
                        .Tag = v.Rowpk
                    }
                    loadMappingChildren(ovCYTEZARollupDefUser, newNode, v.Rowpk)
                    root.Nodes.Add(newNode)

                End If
            Next
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Clears only the text boxes used to type new list entries; the drop-downs and the table are
    ''' not touched.
    ''' </summary>
    Private Sub btnClearRollup_Click(sender As Object, e As EventArgs) Handles btnClearRollup.Click
        Me.txtStandardRollup1.Text = ""
        Me.txtStandardRollup2.Text = ""
        Me.txtStandardRollup3.Text = ""
        Me.txtModelFilter.Text = ""
        Me.txtAlternateMapping.Text = ""
    End Sub

    ''' <summary>
    ''' Adds typed values to the drop-down lists only, without checking for duplicates. The database
    ''' changes only when a node that uses a value is saved; values that no node uses are gone after
    ''' the next initializeRollupDropDowns.
    ''' </summary>
    Private Sub btnAddRollups_Click(sender As Object, e As EventArgs) Handles btnAddRollups.Click
        Try
            If Me.txtModelFilter.Text.Trim <> "" Then
                Me.cboModelFilter.Items.Add(Me.txtModelFilter.Text)
            End If


            If Me.txtStandardRollup1.Text.Trim <> "" Then
                Me.cboRollup1.Items.Add(Me.txtStandardRollup1.Text)
            End If

            If Me.txtStandardRollup2.Text.Trim <> "" Then
                Me.cboRollup2.Items.Add(Me.txtStandardRollup2.Text)
            End If

            If Me.txtStandardRollup3.Text.Trim <> "" Then
                Me.cboRollup3.Items.Add(Me.txtStandardRollup3.Text)
            End If

            If txtAlternateMapping.Text.Trim <> "" Then
                cboAlternateMapping.Items.Add(txtAlternateMapping.Text)
            End If

            ' Reuses the clear handler to empty the entry boxes after their values have been
            ' added.
            btnClearRollup_Click(sender, e)
            UpdateStatus("Updates saved")
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try


    End Sub
    ''' <summary>
    ''' Refills every drop-down from the distinct non-empty values already stored in
    ''' CYTEZARollupDef, sorted by name. The three rollup lists and the alternate-mapping list each
    ''' start with a blank entry, which is the only way to pick "none" in DropDownList mode.
    ''' </summary>
    Private Sub initializeRollupDropDowns()
        Dim ods As New DataTable
        Dim strSql As String
        Try
            ' Rollup one
            strSql = "Select distinct [Standard-Rollup-1] as RollupName from CYTEZARollupDef where [Standard-Rollup-1] <> '' order by [Standard-Rollup-1]"
            ods = getDatabaseRecords(strSql, dbToUse)
            Me.cboRollup1.Items.Clear()
            Me.cboRollup1.Items.Add("")
            For Each v In ods.Rows
                Me.cboRollup1.Items.Add(v("RollupName").ToString)
            Next
            cboRollup1.SelectedValue = -1 'none

            ' Rollup two
            strSql = "Select distinct [Standard-Rollup-2] as RollupName from CYTEZARollupDef where [Standard-Rollup-2] <> '' order by [Standard-Rollup-2]"
            ods = getDatabaseRecords(strSql, dbToUse)
            Me.cboRollup2.Items.Clear()
            Me.cboRollup2.Items.Add("")
            For Each v In ods.Rows
                Me.cboRollup2.Items.Add(v("RollupName").ToString)
            Next
            cboRollup2.SelectedValue = -1 ' none


            'Rollup three
            strSql = "Select distinct [Standard-Rollup-3] as RollupName from CYTEZARollupDef where [Standard-Rollup-3] <> '' order by [Standard-Rollup-3]"
            ods = getDatabaseRecords(strSql, dbToUse)
            Me.cboRollup3.Items.Clear()
            Me.cboRollup3.Items.Add("")
            For Each v In ods.Rows
                Me.cboRollup3.Items.Add(v("RollupName").ToString)
            Next
            cboRollup3.SelectedValue = -1 '   none

            cboAlternateMapping.Items.Clear()
            cboAlternateMapping.Items.Add("")

            ods = getDatabaseRecords("Select distinct AlternateMapping as RollupName from CYTEZARollupDef where AlternateMapping <> '' order by AlternateMapping", dbToUse)


            For Each v In ods.Rows
                Me.cboAlternateMapping.Items.Add(v("RollupName").ToString)
            Next
            cboAlternateMapping.SelectedValue = -1 ' none

            'Model filter
            Dim IncomeStExists As Boolean = False
            Dim BalanceSheetExists As Boolean = False
            Me.cboModelFilter.Items.Clear()
            ods = getDatabaseRecords("Select distinct modelfilter as RollupName from CYTEZARollupDef where modelfilter <> '' order by modelfilter", dbToUse)
            For Each v In ods.Rows
                Me.cboModelFilter.Items.Add(v("RollupName").ToString)
                If v("RollupName").ToString = "Income Statement" Then IncomeStExists = True
                If v("RollupName").ToString = "Balance Sheet" Then BalanceSheetExists = True
            Next
            If IncomeStExists = False Then Me.cboModelFilter.Items.Add("Income Statement")
            If BalanceSheetExists = False Then Me.cboModelFilter.Items.Add("Balance Sheet")

            cboModelFilter.SelectedValue = -1 'none

        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Removes the node on a right-click. The action applies to tvMapping.SelectedNode, not
    ''' necessarily the node under the pointer. Top-level nodes have no Parent and no Tag, so they
    ''' cannot be removed this way.
    ''' </summary>
    Private Sub tvMapping_MouseClick(sender As Object, e As MouseEventArgs) Handles tvMapping.MouseClick
        If e.Button = MouseButtons.Right Then
            ' Check to see if a node is selected
            If Not tvMapping.SelectedNode Is Nothing Then
                If Not tvMapping.SelectedNode.Parent Is Nothing Then

                    If MessageBox.Show("Remove: " & tvMapping.SelectedNode.Text & " from Mapping?", Application.ProductName, MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
                        Try
                            'Delete it from the local tables
                            ExecuteSqlinTempDB("Delete from CYTEZARollupDef where standardpk = '" & ic(CStr(tvMapping.SelectedNode.Tag)) & "'", dbToUse)
                            isModelSaved = False 'Model has changed since last save
                            isNewVersion = True
                            ReloadMappingTree()
                        Catch ex As Exception
                            writeOutToLog(ex, True)
                        End Try

                    End If

                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Checks the model name first: it must not be blank, contain "~" or be the Load placeholder.
    ''' Then CYTEZAOnly decides between writing an rdef file and pushing to the SQL repository.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        If Me.txtModelName.Text.Trim = "" Then
            UpdateStatus("Model Name cannot be blank", "red")
            Return
        End If
        If InStr(Me.txtModelName.Text, "~") Then
            UpdateStatus("~ In Model Name Is an invalid character", "red")
            Return
        End If

        If Me.txtModelName.Text = "myModelDefinition" Then
            UpdateStatus("Please enter a valid Model Name", "Red")
            Return
        End If

        If Me.txtRowPk.Text = "0" Then
            UpdateStatus("0 is a reserved value and cannot be used here", "Red")
            Return
        End If

        Try
            If lpartnersettings.CYTEZAOnly Then
                saveModelToFile()
            Else
                SaveModelToSQLRepository()
            End If

        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Pushes the local model to the repository. It picks the version (bumped only if chkVersion is
    ''' checked and the user confirms), ensures the reserved "0" row exists, replaces the server
    ''' rows for that model name and version, and then rewrites the local CYTEZAModelData row.
    ''' </summary>
    Public Sub SaveModelToSQLRepository()

        Dim iversion As Integer
        Dim sourceFile As String = ""

        Try
            If chkVersion.Checked Then
                If MsgBox("This will update the model version. - Continue? ", vbQuestion + vbYesNo + vbDefaultButton2, Application.ProductName) = vbYes Then
                    ' The label text is converted to a number before adding, so a label of "3"
                    ' gives version 4.
                    iversion = CInt(lblModelVersion.Text + 1)
                Else
                    UpdateStatus("Saved Cancelled")
                    Return
                End If
            Else
                iversion = CInt(lblModelVersion.Text)

            End If

            ' Runs before the rows are read so that the reserved unmapped-accounts row is pushed
            ' with the rest.
            checkForZeroRecord(iversion)
            sourceFile = ""
            Dim oAHArollupDef As DataTable = getDatabaseRecords("Select * from cytezaRollupDef", dbToUse)
            If oAHArollupDef.Rows.Count = 0 Then
                UpdateStatus("No Model found To Push To server", "Red")
                Return
            Else
                ' The repository model name is taken from the first local row, not from the text
                ' box; all pushed rows are assumed to share it.
                sourceFile = oAHArollupDef.Rows(0).Item("Modelname").ToString
            End If

            ' Deleting first makes the save a full replace of that name and version. Other
            ' versions of the same model stay on the server.
            ExecuteNonQuerySql_inMSSQL("Delete from rollupdef where modelname = '" & ic(sourceFile) & "' and modelversion = '" & iversion & "'", strCYTEZARepositoryConnectionString, True)
            For Each r In oAHArollupDef.Rows
                ' The local AlternateMapping column is stored in the server's DatalinkAccount
                ' column.
                ExecuteNonQuerySql_inMSSQL("Insert into rollupdef ([ModelName] ,[ModelVersion] ,[Standardpk] ,[StandardName] ,[Modelfilter],[DatalinkAccount] ,[StandardRollup1] ,[StandardRollup2] ,[StandardRollup3] ,[Active]) " &
                                        "Values('" & ic(r("ModelName").ToString) & "'," & iversion & ",'" & ic((r("standardpk").ToString)) & "','" & ic(r("StandardName").ToString) & "','" & ic(r("Modelfilter").ToString) & "','" & ic(r("Alternatemapping").ToString) & "','" & ic(r("standard-rollup-1").ToString) & "','" & ic(r("standard-rollup-2").ToString) & "','" & ic(r("standard-rollup-3").ToString) & "','" & r("ActiveFlag") & "')", strCYTEZARepositoryConnectionString, True)
            Next

            lblModelVersion.Text = iversion
            ' Keeps the local model data row in step with the version just pushed, so a later
            ' export carries the same version.
            UpdateCYTEZAModelData(sourceFile, lblModelVersion.Text)

            isModelSaved = True 'No more mods 
            btnSave.Enabled = False
            If lpartnersettings.Partnerid = 1 Then
                gbExport.Visible = True
                btnExport.Visible = True
                btnExport.Enabled = True
            End If

            UpdateStatus("Model saved to repository")
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try


    End Sub
    ''' <summary>
    ''' Resets the form and then loads either an rdef file or a repository model, depending on
    ''' CYTEZAOnly.
    ''' </summary>
    Private Sub LoadFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoadFileToolStripMenuItem.Click

        initForm()
        If lpartnersettings.CYTEZAOnly Then
            LoadRdeftoLocalTables()
        Else
            LoadModelfromSQLRespository()
        End If

    End Sub
    ''' <summary>
    ''' Loads a repository model into the temp database. A single model is taken directly; with
    ''' several, frmSelectValue lets the user pick one. CYTEZAMgmt copies the rows and builds the
    ''' local model, and the version and source type are then read back from cytezaModeldata.
    ''' </summary>
    Public Sub LoadModelfromSQLRespository()
        Dim strQuery As String = ""
        Dim strmodelName As String = ""
        Try

            strQuery = "select distinct ModelName from rollupdef order by ModelName"
            Dim dt As DataTable = getDatabaseRecordsSQL(strCYTEZARepositoryConnectionString, strQuery)
            If dt.Rows.Count = 0 Then
                UpdateStatus("No Model Found...", "Red")
                Return
            End If

            If dt.Rows.Count = 1 Then
                strmodelName = dt.Rows(0)("ModelName").ToString
            Else
                'More than one model in repository
                Dim odialog As New frmSelectValue(dt, "RollupDef")
                odialog.ShowDialog()
                strmodelName = odialog.strSelectedModel
                odialog.Dispose()
            End If

            If strmodelName = "" Then
                UpdateStatus("No Model Selected...", "Red")
                Return
            End If

            Me.Cursor = Cursors.WaitCursor

            ' A non-zero result from loadRollUpDefFromServer means failure.
            If CStr(CYTEZAMgmt.loadRollUpDefFromServer(strCYTEZARepositoryConnectionString, strmodelName)) <> 0 Then
                UpdateStatus("Sorry we had an issue loading Model data from repository", "Red")
                Me.Cursor = Cursors.Arrow
                Return
            End If

            ' LoadCYTEZAModel returns an empty string on success and error text otherwise.
            If CYTEZAMgmt.LoadCYTEZAModel(True, Nothing) <> "" Then
                UpdateStatus("Sorry we had an issue loading Model data from Local repository", "Red")
                Me.Cursor = Cursors.Arrow
                Return
            End If

            strQuery = "select * from cytezaModeldata"

            Dim dtModel As DataTable = getDatabaseRecords(strQuery, dbToUse)
            If dtModel.Rows.Count = 0 Then
                UpdateStatus("Sorry we had an issue determining Model Version", "Red")
                Me.Cursor = Cursors.Arrow
                Return
            Else
                ' Version and type come from the first model data row only.
                Me.lblModelVersion.Text = dtModel.Rows(0)("ModelVersion").ToString
                Me.lblModelType.Text = dtModel.Rows(0)("Sourcetype").ToString
                Me.txtModelName.Text = CYTEZAMgmt.getModelName()
                initializeRollupDropDowns()
                ReloadMappingTree()
                btnSave.Enabled = True
                btnSave.Text = "Save to Repository"
                isModelSaved = False
                isModelLoaded = True
                If btnExport.Visible Then
                    btnExport.Enabled = True
                End If

                Me.Cursor = Cursors.Arrow
                UpdateStatus("File Loaded")


            End If

        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            writeOutToLog(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True (exit allowed) unless changes were made since the last save. In that case it
    ''' returns the user's answer to the prompt, which defaults to No.
    ''' </summary>
    Private Function okToExit()
        If isNewVersion And Not isModelSaved Then
            If MsgBox("Model has not been saved. Exit Anyway?", vbDefaultButton2 + vbYesNo + vbQuestion, Application.ProductName) = vbYes Then
                Return True
            End If
            Return False
        End If
        Return True
    End Function
    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        If Not okToExit() Then Return
        Me.Close()
    End Sub
    ''' <summary>
    ''' Starts a blank model: the table and form are reset, then the drop-downs are refilled (the
    ''' rollup lists now hold only their blank entries), and Save is enabled straight away.
    ''' </summary>
    Private Sub NewModelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewModelToolStripMenuItem.Click


        Try
            initForm()
            initializeRollupDropDowns()
            btnSave.Enabled = True
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Copies the stored row for a child node into the detail inputs and switches to edit mode with
    ''' the key locked. Top-level nodes are ignored because they have no Parent and no Tag. The loop
    ''' runs at most once, since keys are unique.
    ''' </summary>
    Private Sub tvMapping_DoubleClick(sender As Object, e As EventArgs) Handles tvMapping.DoubleClick
        Dim ods As System.Data.DataTable
        Try
            If Not tvMapping.SelectedNode Is Nothing Then
                If Not tvMapping.SelectedNode.Parent Is Nothing Then
                    ods = getDatabaseRecords("Select * from CYTEZARollupDef where standardpk = '" & ic(CStr(tvMapping.SelectedNode.Tag)) & "'", dbToUse)
                    For Each r In ods.Rows
                        Me.txtRowPk.Text = r("standardpk").ToString
                        Me.txtDescription.Text = r("StandardName").ToString
                        Me.cboModelFilter.Text = r("ModelFilter").ToString
                        Me.cboAlternateMapping.Text = r("AlternateMapping").ToString
                        Me.cboRollup1.Text = r("Standard-Rollup-1").ToString
                        Me.cboRollup2.Text = r("Standard-Rollup-2").ToString
                        Me.cboRollup3.Text = r("Standard-Rollup-3").ToString
                        isUpdating = True
                        Me.txtRowPk.Enabled = False
                    Next
                End If
            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Closing can be cancelled through okToExit. Once allowed, the temp database file behind
    ''' dbToUse is deleted, so nothing remains from this session.
    ''' </summary>
    Private Sub frmCYTEZAModel_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If Not okToExit() Then
                e.Cancel = True
                Return
            End If
            If IO.File.Exists(getTmpDBPath(dbToUse)) Then
                IO.File.Delete(getTmpDBPath(dbToUse)) 'Remove the temporary file
            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Unlocks the key while any edit mode stays on. Saving under a new key then deletes any row
    ''' with that new key and inserts the copy, and the original row is kept.
    ''' </summary>
    Private Sub btnClone_Click(sender As Object, e As EventArgs) Handles btnClone.Click
        txtRowPk.Enabled = True
        isModelSaved = False
    End Sub


    Private Sub FromRdefFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FromRdefFileToolStripMenuItem.Click
        isModelFromFile = True
        LoadRdeftoLocalTables()

    End Sub
    ''' <summary>
    ''' Loads an rdef file chosen by the user into the temp tables through CYTEZAMgmt. It then takes
    ''' the model type, name and version from CYTEZAMgmt, refills the drop-downs and tree, and sets
    ''' the Save button text for the storage mode.
    ''' </summary>
    Public Sub LoadRdeftoLocalTables()
        Dim strError As String = ""
        Try
            OpenFileDialog1.InitialDirectory = strCYTEZADir
            OpenFileDialog1.Filter = "RDEF Files|*.rdef"

            If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim sfileName As String = OpenFileDialog1.FileName
                ' The dialog's default FileName is its own control name, so this value means no
                ' real file was chosen.
                If sfileName = "OpenFileDialog1" Then Return

                Me.Cursor = Cursors.WaitCursor
                ' Clears the existing rows before loading so that the file's rows are not mixed
                ' with them.
                initForm()
                If CYTEZAMgmt.loadFiletoLocalDb(sfileName, "RDEF") <> "" Then
                    UpdateStatus("Sorry we had an issue loading the xml file to local tables", "Red")
                    Return
                End If
                Me.lblModelType.Text = CYTEZAMgmt.sModelType
                If strError <> "" Then
                    UpdateStatus(strError, "Red")
                    Return
                End If

                Me.txtModelName.Text = CYTEZAMgmt.getModelName()
                Me.lblModelVersion.Text = CYTEZAMgmt.iModelVersion

                initializeRollupDropDowns()
                ReloadMappingTree()
                isModelFromFile = True
                btnSave.Enabled = True
                Me.Cursor = Cursors.Arrow
                If lpartnersettings.CYTEZAOnly Then
                    btnSave.Text = "Save to File"
                Else
                    btnSave.Text = "Save to Repository"
                End If


                If btnExport.Visible Then
                    btnExport.Enabled = True
                End If

                UpdateStatus("File Loaded")

            End If


        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            writeOutToLog(ex, True)
        End Try
    End Sub




    ''' <summary>
    ''' Builds a model from a CSV file. The model name is the file name without ".csv", and the
    ''' version starts at 1 when CYTEZAMgmt has none. In repository mode an existing server model
    ''' with that name is refused. The model data row is then written and the form refreshed.
    ''' </summary>
    Private Sub FromCSVFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FromCSVFileToolStripMenuItem.Click
        Dim fileName As String = ""

        Try
            OpenFileDialog1.Filter = "CSV Files|*.csv"
            If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                fileName = OpenFileDialog1.FileName
                If fileName = "OpenFileDialog1" Then Return
            End If
            ' Also covers a cancelled dialog, which leaves fileName empty.
            If fileName = "" Then Return

            ' Takes everything before the first ".csv" (case-insensitive): for "Budget.csv" InStr
            ' gives 7, so Mid keeps the first 6 characters, "Budget".
            Dim strmodelName As String = Mid(System.IO.Path.GetFileName(fileName), 1, InStr(System.IO.Path.GetFileName(fileName), ".csv", CompareMethod.Text) - 1)

            If Not loadCSVFileforRDEF(fileName, strmodelName) Then
                Return
            End If
            Me.txtModelName.Text = strmodelName

            If CYTEZAMgmt.iModelVersion = 0 Then
                Me.lblModelVersion.Text = 1
            Else
                Me.lblModelVersion.Text = CYTEZAMgmt.iModelVersion
            End If

            If Not lpartnersettings.CYTEZAOnly Then
                ' verifyModelName returns -1 when the name exists or the check fails, so either
                ' case blocks the import.
                If verifyModelName(Me.txtModelName.Text) <> 0 Then
                    UpdateStatus("Model Name already Exists on Partner Server", "Red")
                    Me.Cursor = Cursors.Arrow
                    Return
                End If
            End If

            UpdateCYTEZAModelData(strmodelName, Me.lblModelVersion.Text)
            initializeRollupDropDowns()
            ReloadMappingTree()
            isModelFromFile = True
            If lpartnersettings.CYTEZAOnly Then
                btnSave.Text = "Save to File"
            Else
                btnSave.Text = "Save to Repository"
            End If

            If btnExport.Visible Then
                btnExport.Enabled = True
            End If

            btnSave.Enabled = True
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces all local rows with the CSV rows. Each line must have exactly 8 fields; a line
    ''' whose first field is "StandardPk" (any case) is taken as a header and skipped. Rows that
    ''' fail a check are reported and not inserted, and loading carries on. Afterwards, cross-level
    ''' name clashes are checked. Any error opens frmShowLoadErrors and returns False; the rows
    ''' already inserted stay in the table.
    ''' </summary>
    Function loadCSVFileforRDEF(fName As String, strmodelName As String) As Boolean
        Dim iflag As Boolean = False
        Dim iErrorCount As Boolean = False
        Dim strSql As String
        Try

            Dim ods As System.Data.DataTable
            Dim odsError As New DataTable
            odsError.Columns.Add("RowPk", GetType(String))
            odsError.Columns.Add("Description", GetType(String))
            odsError.Columns.Add("itemError", GetType(String))
            odsError.Columns.Add("errorMsg", GetType(String))


            strSql = "Delete from cytezaRollupDef"
            ExecuteSqlinTempDB(strSql, dbToUse)
            ' icount is the field position within a row. irowCounter counts every CSV line, header
            ' included, and is what the "Line n" labels in the error report show.
            Dim icount As Integer = 1
            Dim irowCounter As Integer = 1
            Using parser As New _
                    Microsoft.VisualBasic.FileIO.TextFieldParser(fName)

                With parser

                    .TextFieldType = FileIO.FieldType.Delimited
                    .SetDelimiters(",")
                    While Not parser.EndOfData

                        Try
                            Dim currentRow As String() = parser.ReadFields()
                            If currentRow.Length <> 8 Then
                                UpdateStatus("Invalid File Format - File should contain 8 columns", "Red")
                                showWarning("Invalid CSV File", "File should consist of 8 columns with the following format  " & vbCrLf & vbCrLf & "StandardPk, StandardName," & vbTab & "ModelFilter, AlternateMapping, " & vbTab & "StandardRollup1, StandardRollup2 ,StandardRollup3, Active")

                                Return False
                            End If
                            Dim stdPk As String = ""
                            Dim Sname As String = ""
                            Dim smodelFilter As String = ""
                            Dim salternateMapping As String = ""
                            Dim sstdRollup1 As String = ""
                            Dim sstdRollup2 As String = ""
                            Dim sstdRollup3 As String = ""
                            Dim sActiveFlag As String = ""
                            icount = 1
                            For Each field As String In currentRow
                                Select Case icount
                                    Case 1
                                        stdPk = field

                                        ' Only the header test decides whether a row is processed;
                                        ' iErrorCount is reset on every row.
                                        If UCase(stdPk) = "STANDARDPK" Then
                                            iErrorCount = True
                                        Else
                                            iErrorCount = False
                                        End If
                                    Case 2
                                        Sname = field
                                    Case 3
                                        smodelFilter = field
                                    Case 4
                                        salternateMapping = field
                                    Case 5
                                        sstdRollup1 = field
                                    Case 6
                                        sstdRollup2 = field
                                    Case 7
                                        sstdRollup3 = field
                                    Case 8
                                        If field = "" Then
                                            ' A blank Active field defaults to True; the Boolean
                                            ' is stored in the string as "True".
                                            sActiveFlag = True
                                        Else
                                            sActiveFlag = field
                                        End If


                                    Case Else
                                        UpdateStatus("Invalid File Format")
                                        Return False
                                End Select
                                icount = icount + 1
                            Next

                            If Not iErrorCount Then

                                ' Every CSV row is inserted at version 1, so a repeated key within
                                ' the file is caught here as a duplicate.
                                strSql = "Select * from cytezaRollupDef where standardpk = '" & ic(stdPk) & "' And Modelname = '" & ic(strmodelName) & "' and modelversion = 1"
                                ods = getDatabaseRecords(strSql, dbToUse)
                                If ods.Rows.Count <> 0 Then
                                    'Already here
                                    iflag = True
                                    odsError.Rows.Add("Line " & irowCounter & " - " & ic(stdPk), ic(Sname), "", "Looks like a duplicate record")


                                End If
                                Dim bActive As Boolean
                                ' Accepts True or False text or any number. For example, "1"
                                ' passes as numeric, while "yes" is reported.
                                If Not Boolean.TryParse(sActiveFlag, bActive) And Not IsNumeric(sActiveFlag) Then
                                    iflag = True
                                    odsError.Rows.Add("Line " & irowCounter & " - " & ic(stdPk), ic(Sname), sActiveFlag, "Invalid value for Active Field")
                                End If

                                ' Only these three filters are accepted, compared
                                ' case-insensitively; any other value, including blank, is
                                ' reported.
                                If UCase(smodelFilter) <> "BALANCE SHEET" And UCase(smodelFilter) <> "INCOME STATEMENT" And UCase(smodelFilter) <> "NONE" Then
                                    iflag = True
                                    odsError.Rows.Add("Line " & irowCounter & " - " & ic(stdPk), ic(Sname), smodelFilter, "Invalid Model Filter Entered")
                                End If

                                If Not iflag Then
                                    strSql = "Insert into cytezaRollupDef (Modelname, modelversion, standardpk, standardname, modelfilter, " & _
                                  " alternateMapping, [standard-rollup-1], " & _
                                  " [standard-rollup-2], [standard-rollup-3], activeflag) " & _
                                  " values('" & ic(strmodelName) & "',1,'" & ic(stdPk) & "','" & ic(Sname) & "','" & ic(smodelFilter) & "','" & ic(salternateMapping) & "','" & ic(sstdRollup1) & "','" & ic(sstdRollup2) & "','" & ic(sstdRollup3) & "','" & sActiveFlag & "')"
                                    ExecuteSqlinTempDB(strSql, dbToUse)
                                End If
                                ' Resetting the flag keeps one bad row from blocking inserts of
                                ' the rows after it.
                                iflag = False
                            End If
                            irowCounter = irowCounter + 1
                        Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                            writeOutToLog(ex, True, strSql)

                            Return False
                        End Try
                    End While
                    'Now check for some repititions
                    'Check for Rollup1 values in Rollup2 

                    strSql = "Select * from cytezaRollupDef where [standard-rollup-2] in (Select distinct [standard-rollup-1] from CYTEZARollupDef where [standard-rollup-1] <> '')"

                    ods = getDatabaseRecords(strSql, dbToUse)
                    If ods.Rows.Count > 0 Then
                        For Each v In ods.Rows
                            odsError.Rows.Add(v("standardpk").ToString, v("StandardName").ToString, v("standard-rollup-2").ToString, "Level 2 Rollup name duplicated be in Level 1")

                        Next
                    End If

                    strSql = "Select * from cytezaRollupDef where [standard-rollup-3] in (Select distinct [standard-rollup-2] from CYTEZARollupDef where [standard-rollup-2] <> '')"

                    ods = getDatabaseRecords(strSql, dbToUse)
                    If ods.Rows.Count > 0 Then
                        For Each v In ods.Rows
                            odsError.Rows.Add(v("standardpk").ToString, v("StandardName").ToString, v("standard-rollup-3").ToString, "Level 3 Rollup name duplicated be in Level 2")

                        Next
                    End If

                    strSql = "Select * from cytezaRollupDef where [standard-rollup-3] in (Select distinct [standard-rollup-1] from CYTEZARollupDef where [standard-rollup-1] <> '')"

                    ods = getDatabaseRecords(strSql, dbToUse)
                    If ods.Rows.Count > 0 Then
                        For Each v In ods.Rows
                            odsError.Rows.Add(v("standardpk").ToString, v("StandardName").ToString, v("standard-rollup-3").ToString, "Level 3 Rollup name duplicated be in Level 1")

                        Next
                    End If

                    If odsError.Rows.Count > 0 Then
                        Dim oform As New frmShowLoadErrors(odsError)
                        oform.ShowDialog()
                        oform.Dispose()
                        Return False
                    End If


                End With
                Return True
            End Using
        Catch ex As Exception
            writeOutToLog(ex, True, strSql)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Keeps CYTEZAModelData at a single row. The source file is always the model name plus ".rdef"
    ''' and the type is always Standard.
    ''' </summary>
    Public Sub UpdateCYTEZAModelData(strmodelName As String, StrModelVersion As String)
        Try

            ExecuteNonQuerySql_inVistaDB("Delete from CYTEZAModelData", dbToUse)
            ExecuteNonQuerySql_inVistaDB("Insert into CYTEZAModelData (ModelName, ModelVersion, SourceFile, SourceType) values('" & ic(strmodelName) & "','" & ic(StrModelVersion) & "','" & ic(strmodelName) & ".rdef','Standard')", dbToUse)
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Returns -1 if the repository already has rows for the name, and 0 if it has none. A failed
    ''' query also returns -1, so callers treat it as "exists".
    ''' </summary>
    Function verifyModelName(mName As String)
        Try
            Dim strquery As String = "Select count(*) as cnt from RollupDef where modelName = '" & ic(mName) & "'"
            If CType(getDatabaseRecordsSQL(strCYTEZARepositoryConnectionString, strquery).Rows(0)("cnt").ToString, Integer) > 0 Then Return -1
            Return 0 'Model not found
        Catch ex As Exception
            writeOutToLog(ex, True)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Exports to the chosen folder using the model name as typed; saveModelToFile, by contrast,
    ''' replaces slashes in the name first.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Try
            savedatatoXMLFile(lblExportDir.Text & "\" & txtModelName.Text & ".rdef")
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the local model as an indented UTF-8 rdef document: the model data elements first,
    ''' then one element per rollup row. Errors are logged and rethrown so that the calling save or
    ''' export does not report success.
    ''' </summary>
    Private Sub savedatatoXMLFile(strFName As String)

        Try
            Using writer As New XmlTextWriter(strFName, System.Text.Encoding.UTF8)
            writer.WriteStartDocument(True)
            writer.Formatting = Formatting.Indented
            writer.Indentation = 2

            ' Write the Root Element. 
            writer.WriteStartElement("_x002E_vdb4 xmlns=""VistaDB""")

            CreateNodeCYTEZAModelData(writer)

            createNodeCYTEZARollupDef(writer)

            writer.WriteEndDocument()
            writer.Close()
            End Using
            ' Rereads and rewrites the finished file so that only the closing root tag loses the
            ' attribute text; the opening tag keeps it.
            My.Computer.FileSystem.WriteAllText(strFName, My.Computer.FileSystem.ReadAllText(strFName).Replace("/_x002E_vdb4 xmlns=""VistaDB""", "/_x002E_vdb4"), False)

            UpdateStatus(strFName & " Saved to Disk...")
        Catch ex As Exception
            writeOutToLog(ex, False)
            Throw
        End Try


    End Sub
    ''' <summary>
    ''' Writes one CYTEZAModelData element per model data row, with its four fields as child
    ''' elements; an empty table writes nothing. Errors are logged and rethrown to
    ''' savedatatoXMLFile.
    ''' </summary>
    Private Sub CreateNodeCYTEZAModelData(ByVal writer As XmlTextWriter)
        Try
            Dim strsql As String
            strsql = "Select * from CYTEZAModelData"
            Dim dt As DataTable = getDatabaseRecords(strsql, dbToUse)
            If dt.Rows.Count > 0 Then

                For Each r In dt.Rows
                    writer.WriteStartElement("CYTEZAModelData")
                    writer.WriteStartElement("ModelName")
                    writer.WriteString(r("ModelName").ToString)
                    writer.WriteEndElement()
                    writer.WriteStartElement("ModelVersion")
                    writer.WriteString(r("ModelVersion").ToString)
                    writer.WriteEndElement()
                    writer.WriteStartElement("SourceFile")
                    writer.WriteString(r("SourceFile").ToString)
                    writer.WriteEndElement()
                    writer.WriteStartElement("SourceType")
                    writer.WriteString(r("SourceType").ToString)
                    writer.WriteEndElement()
                    writer.WriteEndElement()
                Next
            End If


        Catch ex As Exception
            writeOutToLog(ex, True)
            Throw ex
        End Try



    End Sub
    ''' <summary>
    ''' Writes one CYTEZARollupDef element per local row, with fields in a fixed order. ActiveFlag
    ''' is written as 1 only when the stored text is "True" in any case; any other stored value,
    ''' including "1", is written as 0.
    ''' </summary>
    Private Sub createNodeCYTEZARollupDef(ByVal writer As XmlTextWriter)
        Try
            Dim strsql As String
            strsql = "Select * from CYTEZARollupDef"
            Dim dt As DataTable = getDatabaseRecords(strsql, dbToUse)
            Dim ltrue As Integer
            If dt.Rows.Count > 0 Then
                For Each r In dt.Rows
                    writer.WriteStartElement("CYTEZARollupDef")
                    writer.WriteStartElement("ModelName")
                    writer.WriteString(r("ModelName").ToString)
                    writer.WriteEndElement()
                    writer.WriteStartElement("ModelVersion")
                    writer.WriteString(r("ModelVersion").ToString)
                    writer.WriteEndElement()
                    writer.WriteStartElement("StandardPk")
                    writer.WriteString(r("StandardPk").ToString)
                    writer.WriteEndElement()
                    writer.WriteStartElement("StandardName")
                    writer.WriteString(r("StandardName").ToString)
                    writer.WriteEndElement()
                    writer.WriteStartElement("ModelFilter")
                    writer.WriteString(r("ModelFilter").ToString)
                    writer.WriteEndElement()
                    writer.WriteStartElement("AlternateMapping")
                    writer.WriteString(r("AlternateMapping").ToString)
                    writer.WriteEndElement()
                    writer.WriteStartElement("Standard-Rollup-1")
                    writer.WriteString(r("Standard-Rollup-1").ToString)
                    writer.WriteEndElement()
                    writer.WriteStartElement("Standard-Rollup-2")
                    writer.WriteString(r("Standard-Rollup-2").ToString)
                    writer.WriteEndElement()
                    writer.WriteStartElement("Standard-Rollup-3")
                    writer.WriteString(r("Standard-Rollup-3").ToString)
                    writer.WriteEndElement()
                    If UCase(r("ActiveFlag").ToString) = "TRUE" Then ltrue = 1 Else ltrue = 0
                    writer.WriteStartElement("ActiveFlag")
                    writer.WriteString(ltrue)
                    writer.WriteEndElement()
                    writer.WriteEndElement()
                Next
            End If


        Catch ex As Exception
            writeOutToLog(ex, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' The chosen folder is saved as a machine setting, which Load reads back as the export
    ''' directory next time.
    ''' </summary>
    Private Sub btnFileName_Click(sender As Object, e As EventArgs) Handles btnExpDir.Click

        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim lodir As New IO.DirectoryInfo(FolderBrowserDialog1.SelectedPath)

            Me.lblExportDir.Text = FolderBrowserDialog1.SelectedPath
            UpdateSysParms("MACHINE", "RdefExportFileSaveDir", Me.lblExportDir.Text, "")
        End If

    End Sub
    ''' <summary>
    ''' Saves the model as an rdef file named after the model, with "\" and "/" replaced by "_", in
    ''' the export folder. If the version box is checked, it bumps the version in all three local
    ''' tables; otherwise it rewrites the model data row. It then ensures the reserved "0" row
    ''' exists before writing the XML.
    ''' </summary>
    Private Sub saveModelToFile()
        Dim strQuery As String
        Try
            Dim strFname As String = txtModelName.Text & ".rdef"
            Dim iversion As Integer
            strFname = Replace(strFname, "\", "_")
            strFname = Replace(strFname, "/", "_")
            Dim strPath As String = lblExportDir.Text & "\" & strFname

            ' When checkifFileExists returns False, the user is asked whether to overwrite;
            ' answering No abandons the save without changing anything.
            If Not checkifFileExists(strPath) Then
                If MsgBox("The File : " & strPath & " already exists - overwrite it?", vbQuestion + vbYesNo, Application.ProductName) = vbYes Then
                    IO.File.Delete(strPath)
                Else
                    Return
                End If
            End If

            If Me.chkVersion.Checked Then
                ' For example, version 2 becomes 3, and every local row is updated to 3 so that
                ' the file is consistent.
                iversion = CInt(Me.lblModelVersion.Text) + 1
                Me.lblModelVersion.Text = iversion

                'Need to update the version in the file as well
                strQuery = "Update cytezaMappingData set modelVersion = " & iversion
                ExecuteNonQuerySql_inVistaDB(strQuery, dbToUse)
                strQuery = "Update cytezaModelData set modelVersion = " & iversion
                ExecuteNonQuerySql_inVistaDB(strQuery, dbToUse)
                strQuery = "Update cytezaRollupDef set modelVersion = " & iversion
                ExecuteNonQuerySql_inVistaDB(strQuery, dbToUse)

            Else
                iversion = CInt(Me.lblModelVersion.Text)
                ExecuteNonQuerySql_inVistaDB("delete from cytezaModelData", dbToUse)
                strQuery = "Insert into cytezaModelData (ModelName, ModelVersion, sourcefile, sourcetype) values('" & ic(Me.txtModelName.Text) & "'," & iversion & ",'" & ic(strFname) & "','Standard')"
                ExecuteNonQuerySql_inVistaDB(strQuery, dbToUse)
            End If

            checkForZeroRecord(iversion)
            savedatatoXMLFile(strPath)
            isModelSaved = True 'No more mods 
            chkVersion.Checked = False

        Catch ex As Exception
            writeOutToLog(ex, True, strQuery)
        End Try
    End Sub

    ''' <summary>
    ''' Every saved model must have a row with key "0": an Unmapped row with filter None and rollup
    ''' 1 "Unmapped Accounts". That is why key "0" is refused for user nodes. The row is added only
    ''' if it is missing, using the current model name and the given version.
    ''' </summary>
    Public Sub checkForZeroRecord(iversion As Integer)
        'Check for Zero record
        Dim strSql As String
        Try
            strSql = "Select * from cytezaRollupDef where standardpk = '0'"
            If getDatabaseRecords(strSql, dbToUse).Rows.Count = 0 Then
                strSql = "Insert into cytezaRollupDef (ModelName, ModelVersion, modelFilter, standardpk,StandardName,[standard-rollup-1] ) values('" & ic(Me.txtModelName.Text) & "','" & iversion & "','None','0','Unmapped','Unmapped Accounts')"
                ExecuteNonQuerySql_inVistaDB(strSql, dbToUse)
            End If
        Catch ex As Exception
            writeOutToLog(ex, True, strSql)
        End Try


    End Sub

    ''' <summary>
    ''' After confirmation, deletes every version of the named model from the repository and then
    ''' resets the form; the local rows are cleared by initForm.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim strMName As String = txtModelName.Text
        Try
            If MsgBox("This model and all previous version will be deleted, okay to continue?", vbQuestion + vbYesNo + vbDefaultButton2, Application.ProductName) = MsgBoxResult.Yes Then
                ExecuteNonQuerySql_inMSSQL("Delete from rollupdef where modelName = '" & ic(txtModelName.Text) & "'", strCYTEZARepositoryConnectionString, True)
                initForm()
                UpdateStatus("Model: '" & strMName & "' Deleted")
            End If


        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

#Region "Treeview Drag/Drop handlers"

    'Drag and Drop handler.......
    Private Sub tvMapping_DragEnter(sender As Object, e As DragEventArgs) Handles tvMapping.DragEnter
        ' Accepts whatever effect the source allows, so the move branch in DragDrop runs only when
        ' the source allows a move.
        e.Effect = e.AllowedEffect
    End Sub

    ''' <summary>
    ''' Moves a dragged node under the node at the drop point, placing it first among the target's
    ''' children. Drops outside any node, or onto a node whose text matches draggedFrom, are
    ''' ignored. Only the tree changes here; the table rows are not updated, so the next
    ''' ReloadMappingTree rebuilds the tree from the stored parent keys.
    ''' </summary>
    Private Sub tvMapping_DragDrop(sender As Object, e As DragEventArgs) Handles tvMapping.DragDrop

        Try

            Dim p As System.Drawing.Point = Me.tvMapping.PointToClient(New Point(e.X, e.Y))
            Dim targetNode As TreeNode = Me.tvMapping.GetNodeAt(p)

            If targetNode Is Nothing Then Return ' Not dropped into a node
            Dim draggedNode As New TreeNode
            ' In Visual Basic a Nothing string compares equal to "", so the node is taken from the
            ' drag data until dragedItemText holds text.
            If dragedItemText = "" Then
                draggedNode = CType(e.Data.GetData(GetType(TreeNode)), TreeNode)
            Else
                draggedNode.Text = Trim(dragedItemText)

            End If

            dragedItemListid = draggedNode.Tag
            Dim dParentName As String = ""


            If Not draggedNode.Parent Is Nothing Then
                dParentName = draggedNode.Parent.Text
            End If


            If Not draggedFrom Is Nothing Then
                If draggedFrom.Text = targetNode.Text Then Return
            End If

            If Not e Is Nothing Then
                If e.Effect = DragDropEffects.Move Then
                    ' Remove the node from its current 
                    ' location and add it to the node at the drop location.
                    draggedNode.Remove()
                    targetNode.Nodes.Insert(0, draggedNode)
                End If
            Else
                'Possible from cloning.
                Dim dodedrag As TreeNode = CType(draggedNode.Clone, TreeNode)
                targetNode.Nodes.Add(dodedrag)
            End If


            Me.tvMapping.ExpandAll()

        Catch ex As Exception
            writeOutToLog(ex, True)
            Me.Cursor = Cursors.Arrow
        End Try

    End Sub

    Private Sub tvMapping_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvMapping.ItemDrag

    End Sub
    'Recursively assigns ranks to the model
    Private Sub RankObject(ByVal rank As String, ByVal tNode As TreeNode)
        Dim partID As Integer = 1
        If rank = "" Then rank = "0"
        Dim oListofTreeNodes As TreeNodeCollection = tNode.Nodes
        For Each tn2 As TreeNode In oListofTreeNodes
            Dim newRank As String =
             If(String.IsNullOrEmpty(rank), partID.ToString(), rank + "." + partID.ToString())
            ExecuteNonQuerySql_inVistaDB("Update CYTEZARollupDef set ranking = '" & newRank & "' where standardPk = '" & ic(CStr(tn2.Tag)) & "'", dbToUse)

            RankObject(newRank, tn2)
            partID += 1
        Next
    End Sub
    'Sets the ranking of the TreeView
    Public Sub doRanking()
        Dim rankVal As String = ""
        Dim tnc As TreeNodeCollection = tvMapping.Nodes
        For Each tn As TreeNode In tnc
            RankObject(rankVal, tn)
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Lets through only the digits 0 to 9 and Backspace; any other key is marked handled and never
    ''' reaches the box.
    ''' </summary>
    Private Sub txtModelVersion_KeyPress(sender As Object, e As KeyPressEventArgs)
        If Asc(e.KeyChar) <> Keys.Back Then
            If Asc(e.KeyChar) < Asc("0") Or Asc(e.KeyChar) > Asc("9") Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The menu entry is shown only on partner machines; it opens the delete dialog with this
    ''' form's licence flag and partner settings.
    ''' </summary>
    Private Sub DeleteModelRdefsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteModelRdefsToolStripMenuItem.Click
        Dim odf As New frmCYTEZADeleteModelRdefs(lIsModuleLicensed, lpartnersettings)
        odf.ShowDialog()
        odf.Dispose()
    End Sub
End Class
