' Builds the rollup tree and handles the form's menus and buttons. ShowModelTree fetches rollup
' rows with getCytezaRollupData, turns them into CYTEZARollupMappings through GetListforRollups,
' and keeps both the table and the list in form fields. It then adds top-level entries to
' tvMapping and lets loadRollupChildren attach descendants recursively, filtered by cboFilter.
' Other handlers open dialogs, load a model file through a new CYTEZAManagement instance, copy
' sample files, and start AutoMap with a field name. writeOutTransformationFile writes mapping
' rows from a local view into a comma-separated file in a subfolder chosen by the data source
' name.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.IO.Compression
Partial Public Class frmCYTEZA
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Gives each row an id that counts from 0 in table order, so id is a position, not a key.
    ''' Every column is read by name, so the table must contain RowPkParent, Rowpk, Description,
    ''' Accttype, ModelFilter, isModel and isUpdateable. The method is Shared and can be called
    ''' without a form instance.
    ''' </summary>
    Public Shared Function GetListforRollups(dtCYTEZARollup As DataTable) As List(Of CYTEZARollupMappings)

        Dim ovCYTEZARollupPC As New List(Of CYTEZARollupMappings)
        Dim iCount As Integer = 0
        Try
            ' A table with no rows returns an empty list rather than Nothing.
            For Each row In dtCYTEZARollup.Rows
                ' The text fields go through ToString, which turns a DBNull into an empty string.
                ' A null RowPkParent therefore matches the empty-parent test in ShowModelTree and
                ' becomes a top-level node.
                Dim tmpBoard As CYTEZARollupMappings = New CYTEZARollupMappings With {
                    .id = iCount,
                    .rowPKParent = row("RowPkParent").ToString(),
                    .rowPk = row("Rowpk").ToString(),
                    .Description = (row("Description").ToString),
                    .AcctType = row("Accttype").ToString,
                    .ModelFilter = row("ModelFilter").ToString,
                    .isModel = row("isModel"),
                    .isUpdateable = row("isUpdateable")
                }

                ovCYTEZARollupPC.Add(tmpBoard)
                iCount = iCount + 1
            Next
            Return ovCYTEZARollupPC
        Catch ex As Exception
            writeOutToLog(ex, True, "Error Loading Rollups to memory")
        End Try


    End Function
    ''' <summary>
    ''' Scans the whole list on every call and attaches each entry whose parent key equals strRowpk
    ''' under root, recursing to build its subtree. Example: with A (parent ""), B (parent A) and C
    ''' (parent B), a call for "A" creates node B, recurses with "B" to put C under B, and then adds
    ''' B to A. Work grows with list size times node count.
    ''' </summary>
    Private Sub loadRollupChildren(ovCYTEZARollupPC As IEnumerable(Of CYTEZARollupMappings), ByRef root As TreeNode, strRowpk As String, strselectedNode As String)
        Try

            ' root is ByRef. When the caller passes Nothing, children still get built, but under a
            ' new node that the caller only sees if its argument can be written back.
            If root Is Nothing Then
                root = New TreeNode()
            End If

            Dim strDesc As String = ""
            Dim iImageIndex As Integer
            For Each tmpModelRollup As CYTEZARollupMappings In ovCYTEZARollupPC

                ' An entry matches when its ModelFilter equals the combo text exactly, or when the
                ' combo reads "none" in any letter case. An entry that fails the filter is skipped
                ' along with its whole subtree, because its children are only reached through its
                ' own recursion.
                If tmpModelRollup.ModelFilter = Me.cboFilter.Text Or UCase(Me.cboFilter.Text) = "NONE" Then
                    ' An empty Description falls back to the key, so every node shows some text.
                    If tmpModelRollup.Description <> "" Then
                        strDesc = tmpModelRollup.Description
                    Else
                        strDesc = tmpModelRollup.rowPk
                    End If

                    iImageIndex = GetAccoutTypeImage(tmpModelRollup.AcctType)
                    If tmpModelRollup.rowPKParent = strRowpk Then
                        ' Tag carries rowPk, which is the key other code can read back from a
                        ' node. The isUpdateable and isModel flags are stored in the
                        ' SelectedImageKey and StateImageKey properties rather than in their own
                        ' fields.
                        Dim tmp As TreeNode = New TreeNode() With {.Text = strDesc, .Tag = tmpModelRollup.rowPk, .ImageIndex = iImageIndex _
                                                                                    , .SelectedImageKey = tmpModelRollup.isUpdateable _
                                                                                    , .StateImageKey = tmpModelRollup.isModel}

                        ' The child's subtree is filled before the child is added to root.
                        Me.loadRollupChildren(ovCYTEZARollupPC, tmp, tmpModelRollup.rowPk, strselectedNode)
                        root.Nodes.Add(tmp)

                    End If
                End If

            Next

        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the rollup data and rebuilds tvMapping. The tree is cleared and BeginUpdate is
    ''' called before the data fetch, so the control is not redrawn while nodes are added.
    ''' </summary>
    Private Sub ShowModelTree()
        Try


            Me.tvMapping.Nodes.Clear()
            Me.tvMapping.BeginUpdate()


            ' The old table and list are cleared before the fields are replaced with new objects.
            If Not dtCYTEZARollup Is Nothing Then
                Me.dtCYTEZARollup.Clear()
            End If
            Me.dtCYTEZARollup = getCytezaRollupData()
            If Not ovCYTEZARollupMappings Is Nothing Then
                Me.ovCYTEZARollupMappings.Clear()
            End If
            Me.ovCYTEZARollupMappings = GetListforRollups(dtCYTEZARollup)


            ' loadRollupChildren runs for every mapping, not only top-level ones. Nodes(key) looks
            ' only at top-level nodes and returns Nothing for other keys, so for a nested key the
            ' children are built under a node that is not placed in tvMapping.
            For Each rollupdef As CYTEZARollupMappings In Me.ovCYTEZARollupMappings
                If rollupdef.rowPKParent = "" Then
                    ' The key and the text are both rowPk, so the line below can find this node by
                    ' key. Duplicate keys are allowed, and Nodes(key) returns the first match.
                    Me.tvMapping.Nodes.Add(rollupdef.rowPk, rollupdef.rowPk)
                End If

                Me.loadRollupChildren(Me.ovCYTEZARollupMappings, Me.tvMapping.Nodes(rollupdef.rowPk), rollupdef.rowPk, "")

            Next

            ' EndUpdate must pair with BeginUpdate. If an exception jumps to the catch block,
            ' EndUpdate is skipped.
            Me.tvMapping.EndUpdate()
            Me.tvMapping.ExpandAll()
            Me.tvMapping.Refresh()

            If Me.tvMapping.Nodes.Count > 0 Then
                Me.tvMapping.Nodes(0).EnsureVisible()

            End If
            Me.Cursor = Cursors.Arrow
            UpdateStatus("Source File Loaded", "")

        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Maps an account type to an image index in the tree's image list. For example, "Other Income"
    ''' gives 1, "Cost of Goods Sold" gives 3, and an empty or unlisted type gives 0.
    ''' </summary>
    Public Function GetAccoutTypeImage(Optional strAccttype As String = "") As Integer
        Dim iImageIndex As Integer = 0
        Select Case strAccttype
            Case "Income", "Other Income"
                iImageIndex = 1
            Case "Expense", "Other Expense"
                iImageIndex = 2
            Case "Cost of Goods Sold"
                iImageIndex = 3
            Case "Other"
                iImageIndex = 4
            Case Else
                iImageIndex = 0
        End Select

        Return iImageIndex
    End Function

    ''' <summary>
    ''' Blocks any selection change while the form's isUpdateable flag is False. Whether or not the
    ''' selection is blocked, the previously highlighted node's back colour is reset to white.
    ''' </summary>
    Private Sub tvMapping_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) Handles tvMapping.BeforeSelect
        If Not Me.isUpdateable Then
            e.Cancel = True
        End If

        If Not Me.PrevNodeSelected Is Nothing Then
            Me.PrevNodeSelected.BackColor = Color.White
        End If

    End Sub
    ''' <summary>
    ''' With strModelName "Std" and strModelVersion "2", the label reads "Std.rdef - Version: 2".
    ''' </summary>
    Private Sub setRollupName()
        Me.lblRollupDefName.Text = Me.strModelName & ".rdef - Version: " & strModelVersion

    End Sub
    ''' <summary>
    ''' Collapsing keeps only the first top-level node open. With an empty tree, Nodes(0) throws and
    ''' the error is only logged.
    ''' </summary>
    Private Sub doCheckRollupCollapse()

        Try
            If Me.ckCollapseRollup.Checked Then
                Me.tvMapping.CollapseAll()
                Me.tvMapping.Nodes(0).Expand()
            Else
                Me.tvMapping.ExpandAll()

            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub

    Private Sub FindToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FindToolStripMenuItem.Click
        ' InputBox returns an empty string both on Cancel and on empty input, so either case skips
        ' the search.
        Dim strToFind As String = InputBox("Words to find in the model hierarchy")
        If strToFind <> "" Then
            Dim rootNodes As TreeNodeCollection = Me.tvMapping.Nodes

            ' Only top-level nodes are passed in; FindTextinTree gets each one in turn.
            For Each rootNode As TreeNode In rootNodes
                FindTextinTree(rootNode, strToFind)
            Next

        End If

    End Sub

    Private Sub UnmapAllAccountsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuUnmap.Click
        Unmap()
    End Sub

    ''' <summary>
    ''' The previous folder text is saved first, so it can be restored if the chosen folder cannot
    ''' be read.
    ''' </summary>
    Private Sub btnReadFilesFrom_Click(sender As Object, e As EventArgs) Handles btnReadFilesFrom.Click
        Dim tmp As String = Me.txtReadModelsFrom.Text

        Try

            Me.FolderBrowserDialog1.Description = "Select Folder"
            If Me.FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim TXTFiles As DirectoryInfo = New DirectoryInfo(FolderBrowserDialog1.SelectedPath)

                ' GetFiles runs before the text box and the stored setting change, so a folder
                ' that cannot be read throws before anything is saved.
                Dim foundFiles As FileInfo() = TXTFiles.GetFiles("*.rdef")
                Me.txtReadModelsFrom.Text = FolderBrowserDialog1.SelectedPath
                UpdateSysParms("MACHINE", "CYTEZA File-Directory", Me.txtReadModelsFrom.Text, "")
                BuildRollupDefs()

            End If


        Catch ex As Exception
            ' Access problems are recognised only by the word "denied" in the exception message.
            ' Any other failure is logged.
            If InStr(ex.Message, "denied") <> 0 Then
                Dim tmpWarning As ErrorMessage = New ErrorMessage
                tmpWarning.imgErrortype.Image = My.Resources.imgWarning
                tmpWarning.Label1.Text = "Looks like you do not have access to this folder. "
                tmpWarning.txtErrorMessage.Text = ex.Message
                tmpWarning.ShowDialog()
                tmpWarning.Dispose()
                txtReadModelsFrom.Text = tmp

            Else
                writeOutToLog(ex, True, ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' After OpenModelfromFile, a label still reading "Select a Source" means no source was chosen,
    ''' so the options are left unchanged.
    ''' </summary>
    Private Sub FromFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FromFileToolStripMenuItem.Click
        Try
            OpenModelfromFile(sender, e)
            If Me.lblMappingSourceName.Text = "Select a Source" Then
                Exit Sub
            Else
                toggletoptions(Me.lblMappingSourceName.Text)

            End If

        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub


    Private Sub FromRepositoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FromRepositoryToolStripMenuItem.Click
        ' Unlike the file path, this always switches the options to "PC", without checking what
        ' was opened.
        OpenModelFromSQLrepository(sender, e)
        toggletoptions("PC")
    End Sub

    Private Sub ReleaseNotesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReleaseNotesToolStripMenuItem.Click
        Dim tmp As frmReleaseNote = New frmReleaseNote(Me.lPartnerSettings)
        tmp.chkShow.Visible = False
        tmp.ShowDialog()
        tmp.Dispose()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Dim tmp As New myAboutBox
        ' The release-notes handler above hides chkShow in the same way this one sets the about
        ' box for use from the menu.
        tmp.OKButton.Visible = True ' not called from splash - show OK Button
        ' The licence details are filled in here from License before the box is shown.
        tmp.lblMachineGUID.Text = License.MachineGUID
        tmp.labelMachineGUID.Visible = True
        tmp.TextBoxDescription.Visible = True
        tmp.lblMachineName.Text = License.GetCustomerName
        tmp.lblCustomerid.Text = License.GetCustomerId
        tmp.lblPartner.Text = License.getCustomersPartnerId
        tmp.ShowDialog()
        tmp.Dispose()
    End Sub

    Private Sub ManageCytezaSourceToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ManageCytezaSourceToolStripMenuItem1.Click
        Dim tmp As FrmCYTEZASource = New FrmCYTEZASource(Me.lPartnerSettings)
        tmp.ShowDialog()
    End Sub

    Private Sub ManageModelDefinitionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ManageModelDefinitionToolStripMenuItem.Click
        ' BuildRollupDefs runs after the dialog closes, whatever the dialog result.
        Dim tmp As frmCYTEZAModel = New frmCYTEZAModel(Me.isModuleLicensed, Me.lPartnerSettings)
        tmp.ShowDialog()
        tmp.Dispose()
        Me.BuildRollupDefs()
    End Sub


    ''' <summary>
    ''' Returns "" on success, or a message describing the failing step. The directory comes from
    ''' the MACHINE system parameter and falls back to the text box when that parameter is empty.
    ''' </summary>
    Private Function loadFileSelected(fSelected As String, Optional isModelUpdate As Boolean = False, Optional strfileLoadType As String = "") As String
        Dim strDirectory As String = GetSysParm("CYTEZA File-Directory", "MACHINE", "", False)
        If strDirectory = "" Then
            strDirectory = Me.txtReadModelsFrom.Text
        End If
        Dim strFilename As String
        Dim strLastCharinPath As String
        Dim strDirectoryPath As String = ""
        Dim iLenFilepath As Integer
        iLenFilepath = strDirectory.Length

        ' An empty directory is reported as an invalid file name, and nothing is loaded.
        If iLenFilepath = 0 Then
            UpdateStatus("Invalid File Name Entered", "Red")
            Return "Invalid File Name Entered"

        End If
        ' Mid with the full length yields the last character. "C:\Models" gains a backslash to
        ' become "C:\Models\", while "C:\Models\" is left as it is.
        strLastCharinPath = Mid(strDirectory, iLenFilepath)
        If strLastCharinPath = "\" Then
            strDirectoryPath = ""
        Else
            strDirectoryPath = "\"
        End If


        strDirectory = strDirectory & strDirectoryPath
        Try
            If My.Computer.FileSystem.FileExists(strDirectory & fSelected) Then

                strFilename = strDirectory & fSelected

                ' Each load replaces CYTEZAMgmt with a fresh "default" instance.
                CYTEZAMgmt = New CYTEZAManagement(lPartnerSettings, "default")
                ' The file is first copied into local tables. LoadCYTEZAModel runs only when that
                ' step returns an empty string, and the first non-empty result is passed back
                ' unchanged.
                Dim strLoadfiletoDb As String = CYTEZAMgmt.loadFiletoLocalDb(strFilename, isModelUpdate)
                If strLoadfiletoDb <> "" Then
                    UpdateStatus("Sorry we had an issue loading the xml file to local tables", "Red")
                    Return strLoadfiletoDb
                End If
                Dim strLoadModel As String = CYTEZAMgmt.LoadCYTEZAModel(isModelUpdate, Nothing)

                If strLoadModel <> "" Then
                    UpdateStatus("Sorry we had an issue loading Model data from Local repository", "Red")
                    Return strLoadModel
                End If


                Return ""


            Else
                ' A missing file sets a red status and returns its own message, without logging an
                ' exception.
                UpdateStatus("File: " & fSelected & " Not Found in Directory specified", "Red")
                Return "Rollup Definition File not found"
            End If

        Catch ex As Exception
            writeOutToLog(ex, True, ex.Message)
            Return "Unexpected Error Found."
        End Try



    End Function
    ''' <summary>
    ''' The model is updated before buildFilterOptions rebuilds the filter choices.
    ''' </summary>
    Private Sub UpdateCYTEZAModelToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles UpdateCYTEZAModelToolStripMenuItem1.Click

        Me.Cursor = Cursors.WaitCursor
        UpdateModel()
        buildFilterOptions()
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub ByAccountNumberToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ByAccountNumberToolStripMenuItem.Click
        AutoMap("AcctNumber")
    End Sub

    ''' <summary>
    ''' Although the method is named for account type, it handles the category menu item and maps by
    ''' "Category".
    ''' </summary>
    Private Sub ByAccountTypeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ByCategoryToolStripMenuItem.Click
        AutoMap("Category")
    End Sub


    Private Sub ByTaxLineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ByTaxLineToolStripMenuItem.Click
        AutoMap("TaxLine")
    End Sub

    Private Sub ByParentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ByParentToolStripMenuItem.Click
        AutoMap("AlternateParent")
    End Sub
    ''' <summary>
    ''' Returns True only when every copy succeeds. The target must be creatable, where a nonzero
    ''' result from CreateDirectoryIfNotExists means failure, and Data\CYTEZA must exist under the app
    ''' path.
    ''' </summary>
    Private Function inializeSampleFiles(strToPath As String, strCYTEZAPath As String) As Boolean
        Dim strToFilename As String = ""

        Try
            ' The target directory is created first, and a failure stops the method before any
            ' copying starts.
            If CreateDirectoryIfNotExists(strToPath, False) <> 0 Then
                writeOutToLog("Unable to create Sample directory")
                Return False
            End If
            Dim strsampleDir As String = getCurrentPath() & "\Data\CYTEZA"
            If Not System.IO.Directory.Exists(strsampleDir) Then
                writeOutToLog("inializeSampleFiles: Unable to find directory for sample file: " & strsampleDir)
                Return False
            End If
            Dim strFromFileName As String

            ' Each pattern below has a three-letter extension, so Directory.GetFiles also matches
            ' longer extensions that begin with it. For example, "*.csv" also picks up ".csvx".
            Dim TXTFiles As DirectoryInfo = New DirectoryInfo(strsampleDir)
            Dim foundFiles As FileInfo()
            foundFiles = TXTFiles.GetFiles("*.rdef")
            Dim file As FileInfo
            ' The same copy runs for .rdef, .src, .cyteza and .csv in turn.
            For Each file In foundFiles
                strFromFileName = file.FullName
                strToFilename = strToPath & "\" & file.Name
                modStandardFunctions.copyFile(strFromFileName, strToFilename, True)
            Next

            foundFiles = TXTFiles.GetFiles("*.src")
            For Each file In foundFiles
                strFromFileName = file.FullName
                strToFilename = strToPath & "\" & file.Name
                modStandardFunctions.copyFile(strFromFileName, strToFilename, True)
            Next

            foundFiles = TXTFiles.GetFiles("*.cyteza")
            For Each file In foundFiles
                strFromFileName = file.FullName
                strToFilename = strToPath & "\" & file.Name
                modStandardFunctions.copyFile(strFromFileName, strToFilename, True)
            Next

            foundFiles = TXTFiles.GetFiles("*.csv")
            For Each file In foundFiles
                strFromFileName = file.FullName
                strToFilename = strToPath & "\" & file.Name
                modStandardFunctions.copyFile(strFromFileName, strToFilename, True)
            Next


            'populate the default cyteza path that is shared amongst machines on this server
            Dim AHATXTFiles As DirectoryInfo = New DirectoryInfo(strToPath)
            Dim foundCYTEZAFiles As FileInfo()
            ' This reads from strToPath, not the sample folder, so .rdef files already in the
            ' target are also copied to strCYTEZAPath.
            foundCYTEZAFiles = AHATXTFiles.GetFiles("*.rdef")

            For Each AHAfile In foundCYTEZAFiles
                strFromFileName = AHAfile.FullName
                strToFilename = strCYTEZAPath & "\" & AHAfile.Name
                modStandardFunctions.copyFile(strFromFileName, strToFilename, True)
            Next


            Return True


        Catch ex As Exception
            ' A denied path shows a warning naming strToPath instead of logging. Every exception
            ' ends with False.
            If InStr(ex.Message, "denied") <> 0 Then
                Dim tmpWarning As ErrorMessage = New ErrorMessage
                tmpWarning.imgErrortype.Image = My.Resources.imgWarning
                tmpWarning.Label1.Text = "Looks like you do not have access to this folder: " & strToPath
                tmpWarning.txtErrorMessage.Text = ex.Message
                tmpWarning.ShowDialog()
                tmpWarning.Dispose()

            Else
                writeOutToLog(ex, True, ex.Message)
            End If
            Return False
        End Try



    End Function

    ''' <summary>
    ''' Partner machines get an empty filter and see every pointer row. Other machines get the text
    ''' returned by GetAuthorizedGUIDS, inserted between the table name and ORDER BY.
    ''' </summary>
    Private Sub DeleteReportingModelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteReportingModelToolStripMenuItem.Click
        Try
            Dim PartnerAuthorization As String = ""
            Dim strCompanyName As String = ""

            If License.isPartner(License.MachineGUID) Then
                PartnerAuthorization = ""
            Else
                PartnerAuthorization = GetAuthorizedGUIDS(iConsultantid, "SERVER")
            End If

            ' The query is only built here as text and handed to the delete dialog, which runs it.
            ' With an empty filter it reads "...[dbo].[ahapointers]   order by ...".
            strCompanyName = "Select modelname, modelversion, modelSourceType, sourceName, sourcetype, sqlsourceName, sourcepk FROM [dbo].[ahapointers] " & PartnerAuthorization & "  order by sourcename,modelname,modelVersion desc, sourcetype"

            Dim tmp As frmCYTEZADeleteReportingModel = New frmCYTEZADeleteReportingModel(strCompanyName, Me.lPartnerSettings)
            tmp.ShowDialog()
            tmp.Dispose()

        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Needs exactly one row in CYTEZADataSource, whose source name picks the file type, subfolder and
    ''' view. Any other count, or an unrecognised name, exits with a red status.
    ''' </summary>
    Private Sub writeOutTransformationFile(strDir As String, strFname As String)
        Dim dtCYTEZAAcctTransform As DataTable
        Dim iFileNum As Integer
        Dim strout As String
        Dim strrowout As String
        Dim strLinkToField As String = ""
        Dim strFileType As String = ""
        Dim strSubDir As String
        Dim strQbaseTable As String
        Dim strRollup1 As String
        Dim strSourcetype As String = ""
        Try
            Dim dtSource As DataTable = getDatabaseRecords("select SqlSourcename, sourcetype from CYTEZADataSource", My.Settings.dsTmpFile)
            ' Zero rows and several rows both take the else branch further down.
            If dtSource.Rows.Count = 1 Then
                Dim strSqlSourceName As String = UCase(dtSource.Rows(0).Item("SqlSourcename").ToString)
                strSourcetype = UCase(dtSource.Rows(0)("sourcetype").ToString)
                ' The tests run in order, so a name that contains both "COA" and "COMPANY" takes
                ' the account branch. Only the exact pair COA and QB selects the QuickBooks view.
                If strSqlSourceName = "COA" And strSourcetype = "QB" Then
                    strFileType = ".accts"
                    strLinkToField = "LinkToAccountID"
                    strSubDir = "\AHAACCTS\"
                    strQbaseTable = "Select * from v_CYTEZAQuickBooksAcctTransformation"

                ElseIf InStr(strSqlSourceName, "COA") > 0 Then
                    strFileType = ".accts"
                    strLinkToField = "LinkToAccountID"
                    strSubDir = "\AHAACCTS\"
                    strQbaseTable = "Select * from v_AHAQQubeAcctTransformation"
                    'Always write out to Qqube
                ElseIf InStr(strSqlSourceName, "COMPANY") > 0 Then
                    strFileType = ".company"
                    strLinkToField = "LinkToCompanyID"
                    strSubDir = "\AHACOMPANIES\"
                    strQbaseTable = "Select * from v_AHAQQubeCompTransformation"
                Else
                    UpdateStatus("CYTEZA File saved but unable to determine the ahadataSource name transformation file not created", "Red")
                    Exit Sub
                End If
            Else
                UpdateStatus("CYTEZA File save but Multiple Datasource names returned - unable to create Transformation file", "Red")
                Exit Sub
            End If

            ' Replace changes every ".cyteza" in the name, e.g. "Client.cyteza" becomes "Client.accts"
            ' under strDir\AHAACCTS\.
            strFname = Replace(strFname, ".cyteza", strFileType)
            Dim strPath As String = strDir & strSubDir & strFname

            ' The success message and the log line come before the directory check, the query and
            ' the write. They appear even when a later step exits or throws.
            MsgBox("Successfully exported mapping file for reporting at: " & strPath, MsgBoxStyle.Information, "Export successful")
            writeOutToLog("Transformation file saved at: " & strPath)
            If CreateDirectoryIfNotExists(strDir & strSubDir, True) <> 0 Then
                UpdateStatus("Unable to create Qqube Sub Directory to save file", "Red")
                Exit Sub
            End If
            ' The file is opened in Append mode, so an older file is deleted first to start the
            ' output fresh.
            If File.Exists(strPath) Then
                File.Delete(strPath)
            End If
            Me.Cursor = Cursors.WaitCursor

            dtCYTEZAAcctTransform = getDatabaseRecords(strQbaseTable, My.Settings.dsTmpFile)

            ' With no rows, no file is created, because the old one was already deleted.
            If dtCYTEZAAcctTransform.Rows.Count > 0 Then
                iFileNum = FreeFile()
                FileOpen(iFileNum, strPath, OpenMode.Append)

                If strFileType = ".accts" Then
                    ' Only the account file has the extra AccountName column; both layouts take
                    ' the link value from QQUBELinktoID.
                    strout = strLinkToField & ",ModelName,ModelVersion,ReportlineID,ReportLineDesc,Modelfilter,userDefined,Rollup1,Rollup2,Rollup3,ActiveFlag,SourceName,AccountName" & vbCrLf
                Else
                    strout = strLinkToField & ",ModelName,ModelVersion,ReportlineID,ReportLineDesc,Modelfilter,userDefined,Rollup1,Rollup2,Rollup3,ActiveFlag,SourceName" & vbCrLf
                End If

                ' Print adds no line break of its own, which is why every line built here ends in
                ' vbCrLf.
                Print(iFileNum, strout)


                For Each i As Object In dtCYTEZAAcctTransform.Rows
                    ' A blank Rollup1 is written as "unMapped".
                    If i("Rollup1").ToString = "" Then
                        strRollup1 = "unMapped"
                    Else
                        strRollup1 = i("Rollup1").ToString
                    End If
                    If strFileType = ".accts" Then
                        strout = i("QQUBELinktoID").ToString & "," & i("ModelName").ToString & "," & i("ModelVersion").ToString & "," & i("ReportlineID").ToString & ",""" & RemoveIC(i("ReportLineDesc").ToString) & """," & i("Modelfilter").ToString & "," & i("userDefined").ToString & "," & strRollup1 & "," & i("Rollup2").ToString & "," & i("Rollup3").ToString & "," & i("ActiveFlag").ToString & ",""" & RemoveIC(i("SourceName").ToString) & """,""" & RemoveIC(i("AccountName").ToString) & """" & vbCrLf
                    Else
                        strout = i("QQUBELinktoID").ToString & "," & i("ModelName").ToString & "," & i("ModelVersion").ToString & "," & i("ReportlineID").ToString & ",""" & RemoveIC(i("ReportLineDesc").ToString) & """," & i("Modelfilter").ToString & "," & i("userDefined").ToString & "," & strRollup1 & "," & i("Rollup2").ToString & "," & i("Rollup3").ToString & "," & i("ActiveFlag").ToString & ",""" & RemoveIC(i("SourceName").ToString) & """" & vbCrLf

                    End If

                    Print(iFileNum, strout)
                    strRollup1 = ""
                Next

                FileClose(iFileNum)
            Else
                UpdateStatus("No Records found for CYTEZA Transformation!", "Red")

            End If
            Me.Cursor = Cursors.Arrow

        Catch ex As Exception
            ' The log shows the last line built before the failure. The exception is then
            ' rethrown, so the caller also sees it.
            writeOutToLog(ex, True, "Error Writing out record: " & strout)
            Throw

        End Try
    End Sub

End Class
