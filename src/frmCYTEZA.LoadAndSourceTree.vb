' Sets up the CYTEZA mapping form, loads a reporting model into the local working tables, and
' draws the still-unmapped source accounts as a tree. The constructor applies licensing, partner
' settings and menu visibility, and Load reads the model folder, builds rollup definitions and
' source options, and closes the form when no partner id is known. UpdateModel snapshots the
' working tables into their _Save copies, then loads a model from an .rdef file or from the
' repository, chosen by isModelFromFile. It rebuilds the mapping data, restores earlier StandardPk
' assignments from the snapshot, and refreshes the in-memory lists and both trees.
' ReloadSourceTree reads the in-memory ovCYTEZAMappings list, which GetListforMappings-style rows
' describe, and shows only unmapped items that pass the filter combos and the inactive checkbox.
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports System.Deployment
Imports System.Security.Permissions
Imports System.Drawing.Printing
Imports System.IO
Imports System.Xml
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports VistaDB.Provider


Partial Public Class frmCYTEZA
    Inherits System.Windows.Forms.Form

    Dim bhasloaded As Boolean = False
    Dim AHAmappingPath, AHAsourcePath As String
    ''' <summary>
    ''' Supplies ModelName when UpdateModel loads from the repository instead of a file.
    ''' </summary>
    Dim myCYTEZAPointer As New CYTEZAPointer
    ''' <summary>
    ''' Becomes True only at the end of a Load that got past the partner-id check without an
    ''' exception.
    ''' </summary>
    Dim fLoaded As Boolean = False
    ''' <summary>
    ''' Cleared by UpdateModel once new model data has been merged, marking the mappings as unsaved.
    ''' </summary>
    Dim isModelSave As Boolean = True
    Dim isModuleLicensed As Boolean = False
    Friend strActivationStatus As String = ""
    Dim isModelFromRepository As Boolean = False
    ''' <summary>
    ''' Chooses the UpdateModel path: True opens a .rdef file dialog, False loads the model named by
    ''' myCYTEZAPointer from the repository.
    ''' </summary>
    Dim isModelFromFile As Boolean = True
    Dim OrigFilter As String = ""
    Friend strresultServerType As String = "", strDsn As String = "", iPartnerId As Integer = 0, iConsultantid As Integer = 0
    Friend strCustomerid As String = "", strLicGuid As String = "", strModuleId As String = "", strActivationCode As String = "", strGuidType As String = ""
    Dim strModelName As String = "", strModelVersion As String = ""
    ''' <summary>
    ''' dtCYTEZA acts as a gate for ReloadSourceTree, which draws nothing while it is Nothing or has
    ''' no rows.
    ''' </summary>
    Dim dtCYTEZARollup As DataTable = Nothing, dtCYTEZA As DataTable = Nothing, dtCytezaFilters As DataTable = Nothing
    Dim bFromSource As Boolean = False
    Dim strDsnName As String = ""
    Dim isUpdateable As Boolean = False
    Dim isModel As Boolean = False

    ''' <summary>
    ''' Partner settings built here feed the repository connection string, the form caption and the
    ''' CYTEZA-only option toggle before the form is shown.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions, ByVal lbIsOEM As Boolean, ByVal licensestatus As String, ByVal dsn As String, ByVal strServerType As String, ByVal strPartnerId As Integer, ByVal strGLXRepo As String, ByVal strCYTEZARepo As String)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        mQBFunctions = lQBFunctions
        ' Only the exact lowercase string "licensed" counts as licensed, and any other status
        ' shows the demo label.
        If licensestatus = "licensed" Then
            isModuleLicensed = True
            ' A licensed copy running in trial mode still shows the demo label.
            If MyMainForm.isTrialMode = True Then
                lblDemo.Visible = True
            Else
                lblDemo.Visible = False
            End If
        Else
            isModuleLicensed = False
            lblDemo.Visible = True
        End If

        iPartnerId = strPartnerId
        ' Partner settings are looked up on the license server by partner id, and the repository
        ' connection string is taken from them.
        lPartnerSettings = New PartnerSettings(modSQLFunctions.License.strLicenseServerdsn.ToString, iPartnerId)
        strCYTEZARepositorydsn = lPartnerSettings.cytezaRepositoryConnectionString
        ' Open Mapper may open the cloud model before the form is shown (and loaded)
        CYTEZAMgmt = New CYTEZAManagement(lPartnerSettings, "default")
        Me.Text = lPartnerSettings.cytezaFormHeader

        iConsultantid = MyMainForm.iConsultantId   'This is the typical form
        strDsn = dsn      'This is the active dsn
        strresultServerType = strServerType
        HelpToolStripMenuItem.Visible = True

        ' Trial mode hides opening models from the cloud repository.
        If MyMainForm.isTrialMode Then
            mnuOpenExistingModelFromCloud.Visible = False
        End If
        strresultServerType = strServerType
        ' "CYTEZA" applies when CYTEZAOnly is True; any other value falls back to the "PC" options.
        Select Case lPartnerSettings.CYTEZAOnly
            Case True
                toggletoptions("CYTEZA")
            Case False
                toggletoptions("PC")
            Case Else
                toggletoptions("PC")
                writeOutToLog("ahaonly setting not available", False)
        End Select

    End Sub

    Private Sub frmCYTEZA_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strTitle As String
        strTitle = My.Application.Info.ProductName.ToString
        Me.CenterToScreen()
        Me.BackColor = Color.White
        Try
            cboFilter.DropDownStyle = ComboBoxStyle.DropDownList
            cboSourceFilter.DropDownStyle = ComboBoxStyle.DropDownList
            ' Selects the first source filter entry, which needs the combo to already hold items,
            ' otherwise the Catch closes the form.
            cboSourceFilter.SelectedIndex = 0
            lblCloud.Text = lPartnerSettings.cytezaRepositorydsn    'This is the name of the data source that is currently open
            lblMode.Visible = True
            lblMode.Text = "Mode:" + UCase(strresultServerType)

            ' Falls back to a CYTEZA folder under My Documents when no stored directory exists,
            ' and this path becomes the start folder of the .rdef file dialog.
            strCYTEZAPath = GetSysParm("CYTEZA File-Directory", "MACHINE", IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "CYTEZA"), False)
            txtReadModelsFrom.Text = strCYTEZAPath
            Dim strSamplePath As String = strCYTEZAPath + "\Samples"
            If lPartnerSettings.CYTEZAOnly Then
                ' Sample files are prepared only for CYTEZA-only partners, and a failure is just
                ' reported in the status line.
                If Not inializeSampleFiles(strSamplePath, txtReadModelsFrom.Text) Then
                    UpdateStatus("Unable to create sample files", "")
                End If
            End If
            ' A fresh CYTEZAManagement replaces the one created in the constructor before the
            ' rollup definitions and source options are built.
            CYTEZAMgmt = New CYTEZAManagement(lPartnerSettings, "default")
            BuildRollupDefs()
            buildSourceOptions(iPartnerId)
            ' With partner id 0 the form warns, closes and exits, so the menu setup below and
            ' fLoaded = True are skipped.
            If iPartnerId = 0 Then
                writeOutToLog("Partner Id = 0", False)
                lblMode.Visible = False
                Dim frm As New ErrorMessage
                frm.Text = "Warning Message"
                Dim imgicon As Image
                imgicon = My.Resources.Resources.imgWarning
                frm.imgErrortype.Image = imgicon
                frm.lblHeader.Text = "Unable to Determine Partner Id for the machine License: " & License.MachineGUID & "  Please Contact Support"
                frm.txtErrorMessage.Text = "Partner Id = 0"
                frm.ShowDialog()
                frm.Dispose()
                UpdateStatus("", "")
                Me.Close()
                Exit Sub
            End If
            ' Partner 1 gets the file, repository and delete menus, while other partners get only
            ' delete, and only when the machine is registered as a partner.
            Select Case lPartnerSettings.Partnerid
                Case 1
                    FromFileToolStripMenuItem.Visible = True
                    FromRepositoryToolStripMenuItem.Visible = True
                    DeleteReportingModelToolStripMenuItem.Visible = True
                Case Else

                    If License.isPartner(License.MachineGUID) Then
                        DeleteReportingModelToolStripMenuItem.Visible = True
                    End If
            End Select
            UpdateCYTEZAModelToolStripMenuItem1.Visible = False
            UpdateStatus("Select a model and Data Source to be loaded", "")
            fLoaded = True
            btnSaveMappingFile.Enabled = False

        Catch ex As Exception
            writeOutToLog(ex, True, "cyteza form load failure")
            Me.Close()
        End Try

    End Sub

    Private Sub UpdateModel()
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Each live table is copied to its _Save twin before anything is loaded. The restore
            ' of StandardPk further down reads from CYTEZAMappingData_Save, so this snapshot must
            ' come first.
            ExecuteSqlinTempDB("Delete from CYTEZARollupDef_Save", "default")
            ExecuteSqlinTempDB("insert into CYTEZARollupDef_Save select * from CYTEZARollupDef", "default")
            ExecuteSqlinTempDB("Delete from CYTEZAMappingData_Save", "default")
            ExecuteSqlinTempDB("insert into CYTEZAMappingData_Save select * from CYTEZAMappingdata", "default")
            ExecuteSqlinTempDB("Delete from CYTEZAMappingSource_Save", "default")
            ExecuteSqlinTempDB("insert into CYTEZAMappingSource_Save select * from CYTEZAMappingSource", "default")
            ExecuteSqlinTempDB("Delete from CYTEZADataSource_Save", "default")
            ExecuteSqlinTempDB("insert into CYTEZADataSource_Save select * from CYTEZADataSource", "default")
            ExecuteSqlinTempDB("Delete from CYTEZAModelData_Save", "default")
            ExecuteSqlinTempDB("insert into CYTEZAModelData_Save select * from CYTEZAModelData", "default")
            ' lRows is set only by the repository branch, so the check below can fail only for
            ' repository loads.
            Dim lRows As Integer = 0
            Dim strFileName As String = ""
            If isModelFromFile Then
                OpenFileDialog1.Filter = "RDEF Files|*.rdef"

                OpenFileDialog1.InitialDirectory = txtReadModelsFrom.Text
                If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                    strFileName = OpenFileDialog1.FileName
                End If
                ' A cancelled dialog leaves the name empty and ends the update, but the _Save
                ' tables have already been overwritten by the snapshot above.
                If strFileName = "OpenFileDialog1" Or strFileName = "" Then Exit Sub
                ' An empty return means the file was loaded into the local tables, and any other
                ' text is treated as failure.
                If CYTEZAMgmt.loadFiletoLocalDb(strFileName, "") <> "" Then
                    UpdateStatus("Sorry we had an issue loading the xml file to local tables", "Red")
                    Exit Sub
                End If
            Else
                ' A non-zero count from the repository load is treated as an error by the check
                ' below.
                lRows = CYTEZAMgmt.loadRollUpDefFromServer(strCYTEZARepositorydsn, myCYTEZAPointer.ModelName)
                strFileName = ""
            End If
            If lRows <> 0 Then
                UpdateStatus("Sorry we had an issue loading Model data from repository", "Red")
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            Dim strReturn As String = ""
            ' An empty string signals success here as well, and any error text is appended to the
            ' status message.
            strReturn = CYTEZAMgmt.LoadCYTEZAModel(True, Nothing)
            If strReturn <> "" Then
                UpdateStatus("Sorry we had an issue loading Model data from Local repository" + strReturn, "Red")
                Exit Sub
            End If

            CYTEZAMgmt.BuildMappingData()

            CYTEZAMgmt.checkForOrphanedandNewMappings(Nothing)
            ' Copies each row's earlier StandardPk back from the snapshot by matching RowPk, so
            ' mappings made before the update survive it, while rows with new RowPks keep what
            ' BuildMappingData set.
            ExecuteSqlinTempDB(" update a set a.standardpk = b.standardpk from CYTEZAMappingData a  inner join CYTEZAMappingData_Save b on a.rowpk = b.rowpk", "default")

            CYTEZAMgmt.updateMappingdataModelName()   'Cross Check Model Names.  Set mismatched mappings model ID to zero
            ' Any mapping pointing at a StandardPk the new model no longer defines is reset to
            ' '0'. For example, a row mapped to a rollup that was dropped becomes unmapped and
            ' shows up again in the source tree.
            ExecuteSqlinTempDB("update CYTEZAMappingData set standardpk = '0' where StandardPk <> '0' and standardpk not in  (Select distinct standardpk from CYTEZARollupdef)", "default")

            ' The in-memory mapping and rollup lists are reloaded before both trees are rebuilt
            ' from them.
            LoadCYTEZAMappingToMemory(True)
            LoadCYTEZARollupsToMemory()
            ReloadRollupTree(Nothing)
            ReloadSourceTree()
            isModelSave = False
            Me.Cursor = Cursors.Arrow
            UpdateStatus("Model Updates Added.", "")
        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            writeOutToLog(ex, True, "")
        End Try

    End Sub

    Public Shared Function GetListforMappings(dtAHAquery As DataTable) As List(Of vCYTEZAMappings)
        Try
            Dim list As New List(Of vCYTEZAMappings)
            For Each item As Object In dtAHAquery.Rows
                ' Columns are read by name, and CDec and CBool throw on nulls or unparseable text,
                ' isOrphaned being parsed from its string form. Any error is logged and the caller
                ' receives a generic exception without the original detail.
                Dim _CYTEZAMappings = New vCYTEZAMappings With {
                       .RowPkParent = item("RowPkParent").ToString,
                       .Sourcepk = item("Sourcepk").ToString,
                       .Rowpk = item("Rowpk").ToString,
                       .Standardpk = item("StandardPk").ToString,
                       .Description = item("description").ToString,
                       .AcctType = item("accounttype").ToString,
                       .AcctBalance = CDec(item("accountbalance")),
                       .ActiveFlag = CBool(item("ActiveFlag")),
                       .StandardName = item("standardName").ToString,
                       .ModelFilter = item("ModelFilter").ToString,
                       .isOrphaned = CBool(item("isOrphaned").ToString)
                       }
                list.Add(_CYTEZAMappings)
            Next
            Return list
        Catch ex As Exception
            writeOutToLog(ex, True, "Error loading Mappings to Memory")
            Throw New System.Exception
        End Try
    End Function

    Public Sub ReloadSourceTree()
        ' Nothing is drawn until source data has been loaded.
        If dtCYTEZA Is Nothing Then Exit Sub
        UpdateStatus("Building Data Source Tree", "")
        lblSource.Visible = False
        Refresh()
        tvDataSource.Nodes.Clear()
        Me.Cursor = Cursors.WaitCursor
        Dim TN As TreeNode
        Try

            tvDataSource.Nodes.Clear()

            If dtCYTEZA.Rows.Count = 0 Then
                UpdateStatus("No Source Records Found for Filter Selected", "Red")
                Me.Cursor = Cursors.Arrow
                Exit Sub
            End If

            If ovCYTEZAMappings Is Nothing Then
                Me.Cursor = Cursors.Arrow
                Exit Sub
            End If
            For Each item As vCYTEZAMappings In ovCYTEZAMappings
                ' Only unmapped items (StandardPk "0") are shown, and they must match the model
                ' filter unless the filter reads "None" in any letter case.
                If item.Standardpk = "0" And (item.ModelFilter = cboFilter.Text Or UCase(cboFilter.Text) = "NONE") Then

                    ' Root nodes are items without a parent or flagged orphaned. Inactive items
                    ' appear only when ckInactive is checked, and with a source filter set, TOH
                    ' items pass whatever type is selected.
                    If (item.RowPkParent = "" Or item.isOrphaned) AndAlso (Me.ckInactive.Checked Or Not ckInactive.Checked And item.ActiveFlag) AndAlso (cboSourceFilter.Text = "No Filter" Or (UCase(item.AcctType) = "TOH" Or item.AcctType = cboSourceFilter.Text)) Then


                        TN = Makenode(item.Rowpk, item.Description, item.AcctType, CStr(item.AcctBalance), "", "")
                        ' Inactive items are shaded grey so they stand out from active ones.
                        If Not item.ActiveFlag Then TN.BackColor = Color.LightGray

                        Me.tvDataSource.Nodes.Add(TN)
                    End If
                    ' Children are loaded under the node found by its Rowpk key, and this call
                    ' runs even when the item was not added as a root, in which case the key
                    ' lookup yields Nothing.
                    loadSourceChildren(ovCYTEZAMappings, tvDataSource.Nodes(item.Rowpk), item.Rowpk)

                End If
            Next

            tvDataSource.ExpandAll()
            tvDataSource.Refresh()
            ' After ExpandAll the view is scrolled back to the first root.
            If tvDataSource.Nodes.Count > 0 Then
                tvDataSource.Nodes(0).EnsureVisible()
            End If
            Me.Cursor = Cursors.Arrow
            UpdateStatus("Source File Loaded", "")
            showMappingFileInUse()
        Catch ex As Exception
            ' The original error is logged, and callers receive a new exception with a fixed
            ' message that they must handle.
            writeOutToLog(ex, True)
            Throw New System.Exception("Error in ReloadSourceTree")
        End Try

    End Sub

End Class
