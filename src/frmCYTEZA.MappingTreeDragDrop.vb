' Builds and maintains two account trees: tvMapping, the rollup tree rebuilt from the in-memory
' ovCYTEZARollupMappings list, and a source tree filled recursively with vCYTEZAMappings rows
' whose Standardpk is "0". Dropping a source item on a rollup node passes it to
' addNewNodesToMapping, reloads the in-memory rollups and rebuilds tvMapping with the destination
' reselected. Right-clicking a mapped node writes StandardPk '0' back to the temp database, which
' returns the row to the source tree once memory and both trees are reloaded. Each node keeps the
' row key in both Tag and Name, so Nodes.Find and the SQL updates use the same value. Saving goes
' to a file or to the partner repository depending on the partner settings and the loaded source
' name.
Imports System.IO
Imports System.Deployment.Application
Imports System.Data.SqlClient
Imports ObraLio.modCloud.CYTEZAMgmt
Imports ObraLio.CYTEZA
Imports System.Text.RegularExpressions

Partial Public Class frmCYTEZA
   Inherits System.Windows.Forms.Form


   ''' <summary>
   ''' Text is the description, and Tag and Name both hold the row key so Nodes.Find can locate the
   ''' node later. SelectedImageKey and StateImageKey store the isUpdateable and isModel strings,
   ''' which tvMapping_DragDrop reads back as flags. If any step throws, such as a non-numeric
   ''' balance, the error is logged and the function returns Nothing.
   ''' </summary>
   Public Function Makenode(rowpk As String, rowdescription As String, rowAcctType As String, rowBalance As String, Optional isUpdateable As String = "", Optional isModel As String = "") As TreeNode
      Dim objnew = New TreeNode()
      Dim AcctImage = GetAccoutTypeImage(rowAcctType)
      Dim myColor = Color.White

      Try
         If ckZeroBal.Checked = True Then
            ' This is an exact string test, so a balance stored as "0.00" is not greyed.
            If rowBalance = "0" Then
               myColor = Color.LightGray
            End If
         End If

         objnew.Text = rowdescription
         ' Convert.ToDecimal throws on a non-numeric string, which sends control to the Catch; for
         ' example "1234.5" becomes "$1,234.50".
         objNew.ToolTipText = Format(Convert.ToDecimal(rowBalance), "$##,##0.00")
         objnew.Tag = rowpk
         objnew.Name = rowpk
         objNew.ImageIndex = AcctImage
         objNew.SelectedImageKey = isUpdateable
         objNew.StateImageKey = isModel
         objNew.BackColor = myColor
         Return objnew
      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, True, "MakeNode - Unable to create Node for: " & rowdescription)
      End Try

   End Function

   ''' <summary>
   ''' Depth-first walk: each call scans the whole list for unmapped rows whose parent is strRowpk
   ''' and passes each new child back in as the root for its own children. A row under a parent that
   ''' was filtered out never appears, because recursion only descends from nodes that were added.
   ''' root is ByRef, so a node created here when the caller passed Nothing is returned to the
   ''' caller.
   ''' </summary>
   Private Sub loadSourceChildren(ovCYTEZAMappings As IEnumerable(Of vCYTEZAMappings), ByRef root As TreeNode, strRowpk As String)
      Dim AcctImage = 0
      Dim myColor As Color = Color.White
      Dim myBackColor As Color = Color.Black
      Try
         If root Is Nothing Then
            root = New TreeNode()
         End If
         For Each oRollup In ovCYTEZAMappings
            ' Standardpk "0" marks a row that is not yet mapped; rows already mapped to a rollup
            ' are kept out of the source tree.
            If oRollup.RowPkParent = strRowpk And oRollup.Standardpk = "0" Then
               'Inactive accounts only when requested
               If ckInactive.Checked Or (Not ckInactive.Checked And oRollup.ActiveFlag) Then
                  'Filter on the account type unless no filter is set
                  If cboSourceFilter.Text = "No Filter" Or (UCase(oRollup.AcctType) = "TOH" Or oRollup.AcctType = cboSourceFilter.Text) Then
                     ' TOH accounts pass the type filter whatever cboSourceFilter holds.
                     AcctImage = GetAccoutTypeImage(oRollup.AcctType)

                     If oRollup.ActiveFlag = False Then
                        myColor = Color.LightGray
                     End If

                     If ckZeroBal.Checked = True Then
                        If oRollup.AcctBalance = "0" Then
                           myColor = Color.LightGray
                        End If
                     End If

                     Dim newChild As New TreeNode()
                     newChild.Text = oRollup.Description
                     newChild.ToolTipText = Format(oRollup.AcctBalance, "$##,##0.00")
                     newChild.Tag = oRollup.Rowpk
                     newChild.Name = oRollup.Rowpk
                     newChild.ImageIndex = AcctImage
                     newChild.BackColor = myColor
                     ' The child's whole subtree is built before the child is attached to root.
                     loadSourceChildren(ovCYTEZAMappings, newChild, oRollup.Rowpk)
                     root.Nodes.Add(newChild)
                     ' The colour is reset after each child so grey from an inactive or
                     ' zero-balance row does not carry over to its next sibling; myColor is local,
                     ' so the recursive call above cannot change it.
                     myColor = Color.White
                     myBackColor = Color.Black
                  End If
               End If
            End If
         Next
      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, True)
      End Try
   End Sub

   ''' <summary>
   ''' Rows pass the filter when cboFilter is empty, "None" in any case, or equal to the row's
   ''' ModelFilter. Rows with no parent key become top-level nodes labelled with their key and typed
   ''' "Parent". BeginUpdate and EndUpdate hold off repainting while nodes are added. After logging,
   ''' any error is rethrown as a plain exception so callers see the failure.
   ''' </summary>
   Public Sub ReloadRollupTree(Optional selectedNode As String = Nothing)
      Dim strrowpk As String = ""

      Try
         lblModel.Visible = False
         tvMapping.Nodes.Clear()
         If ovCYTEZARollupMappings Is Nothing Then
            'not yet ready
         Else
            Me.Cursor = Cursors.WaitCursor
            tvMapping.BeginUpdate()

            For Each oRollup In ovCYTEZARollupMappings
               If oRollup.ModelFilter = cboFilter.Text Or UCase(cboFilter.Text) = "NONE" Or cboFilter.Text = "" Then
                  If oRollup.rowPKParent = "" Then
                     ' The Integer 0 passed as the balance converts to the string "0", so
                     ' top-level nodes are greyed whenever ckZeroBal is checked.
                     Dim znewNoder = Makenode(oRollup.rowPk, oRollup.rowPk, "Parent", 0, oRollup.isUpdateable, oRollup.isModel)
                     tvMapping.Nodes.Add(znewNoder)
                  Else
                     Dim parentNode = tvMapping.Nodes(oRollup.rowPKParent)

                     Dim znewNode = Makenode(oRollup.rowPk, oRollup.Description, oRollup.AcctType, oRollup.AcctBalance, oRollup.isUpdateable, oRollup.isModel)

                     ' This holds the row being processed so the outer Catch can name it in the
                     ' log.
                     strrowpk = oRollup.rowPk & " " & oRollup.Description

                     Try
                        ' Find searches every level by Name, so a parent must already have been
                        ' added earlier in ovCYTEZARollupMappings. If it has not, the empty result
                        ' throws, and the row is logged and left out of the tree.
                        tvMapping.Nodes.Find(Trim(oRollup.rowPKParent), True)(0).Nodes.Add(znewNode)
                     Catch ex As Exception
                        modStandardFunctions.writeOutToLog("Could Not find parent: " & oRollup.rowPKParent)
                     End Try

                  End If
               End If
            Next
            tvMapping.EndUpdate()
            Dim myDateTime = System.DateTime.Now
            doCheckRollupCollapse()
            tvMapping.Refresh()
            Me.Cursor = Cursors.Arrow

            ' VB compares Nothing as equal to "", so omitting the argument and passing "" both
            ' take the Else branch.
            If selectedNode <> "" Then
               'Updated the tree expand the node and select the pk
               isUpdateable = True
               ' Find searches all levels; if the key is not in the rebuilt tree, indexing the
               ' empty array throws and the outer handler logs and rethrows.
               tvMapping.SelectedNode = tvMapping.Nodes.Find(selectedNode, True)(0)
               If Not tvMapping.SelectedNode Is Nothing Then
                  tvMapping.SelectedNode.BackColor = Color.DodgerBlue
                  tvMapping.SelectedNode.EnsureVisible()
               End If
               isUpdateable = False
            Else
               If tvMapping.Nodes.Count > 0 Then
                  tvMapping.Nodes(0).EnsureVisible()
               End If
            End If

            updateStatus("Map items by dragging them from your accounts on the right to the tree on the left")
            CYTEZAMgmt.updateMappingdataModelName()
            showRollupFileInUse()
         End If
      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, True, "ERROR RECORD " & strrowpk)
         Throw New Exception("Error in ReloadRollupTree")
      End Try
   End Sub

   ''' <summary>
   ''' Every status line is also written to the log. An empty colour gives black text; any other
   ''' colour name goes through getColor.
   ''' </summary>
   Public Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")
      If strcolor = "" Then
         Statusbar.ForeColor = Color.Black
      Else
         Statusbar.ForeColor = modStandardFunctions.getColor(strcolor)
      End If
      modStandardFunctions.writeOutToLog(strNewStatus)
      Statusbar.Text = strNewStatus
      LastTime.Text = Now.ToShortTimeString()
      ' Any call here also ends a wait cursor set by the caller.
      Me.Cursor = Cursors.Arrow
   End Sub

   ''' <summary>
   ''' The reload only runs when the import dialog reports a loaded source. The steps run in order:
   ''' build the mapping data, check for orphaned and new mappings, load rollups and mappings into
   ''' memory, then rebuild the source tree from that memory.
   ''' </summary>
   Private Sub LoadNewMappingModelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      Try
         Dim newMap = New FrmCYTEZAImport(lPartnerSettings)
         newMap.ShowDialog()
         Me.Cursor = Cursors.WaitCursor

         If newMap.strSourceDataLoaded <> "" Then
            lblSource.Visible = False
            lblMappingSourceName.Text = newMap.strSourceDataLoaded
            CYTEZAMgmt.BuildMappingData()
            CYTEZAMgmt.checkForOrphanedandNewMappings(Nothing)
            LoadCYTEZARollupsToMemory()
            LoadCYTEZAMappingToMemory(True)
            ReloadSourceTree()
            CYTEZAMgmt.updateMappingdataModelName()
         End If
         Me.Cursor = Cursors.Arrow
         newMap.Dispose()
      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, True, "Error running LoadNewMappingModelToolStripMenuItem_Click")
      End Try
   End Sub

   ''' <summary>
   ''' In CYTEZA-only mode the list is made from the *.rdef file names in the directory from
   ''' txtReadModelsFrom, with each name as both text and value. Otherwise it holds the distinct
   ''' model names from the repository's rollupdef table.
   ''' </summary>
   Private Sub BuildRollupDefs()
      'Set last used and list of rollups.
      Dim strSQL = ""
      Try
         If lPartnerSettings.CYTEZAOnly = True Then
            Dim dtRollupdefs As New DataTable
            dtRollupdefs.Columns.Add("Text", GetType(System.String))
            dtRollupdefs.Columns.Add("Value", GetType(System.String))
            'read files from xml.
            Dim xmlDefs = txtReadModelsFrom.Text
            ' A non-zero result is treated as failure; the status turns red and cboRollupDef is
            ' left as it was.
            If modStandardFunctions.CreateDirectoryIfNotExists(xmlDefs, True) <> 0 Then
               updateStatus("Unable to create Rollup List from directory selected", "Red")
               Return
            Else
               If xmlDefs <> "" Then
                  Dim di As New IO.DirectoryInfo(xmlDefs)
                  Dim diar1 As IO.FileInfo() = di.GetFiles("*.rdef")
                  Dim dra As IO.FileInfo
                  For Each dra In diar1
                     dtRollupdefs.Rows.Add(dra.Name, dra.Name)
                  Next
               End If
            End If

            ' DataSource is cleared before Items.Clear because a WinForms combo box does not allow
            ' its Items to be changed while it is bound.
            cboRollupDef.DataSource = Nothing
            cboRollupDef.Items.Clear()

            cboRollupDef.DataSource = dtRollupdefs
            cboRollupDef.DisplayMember = "Text"
            cboRollupDef.ValueMember = "Value"
            ' Index -1 leaves nothing preselected after rebinding.
            cboRollupDef.SelectedIndex = -1
         Else
            Dim dtrollupdefs = New DataTable
            strSQL = "Select modelName from rollupdef" & _
                        " group by modelname" & _
                        " order by modelname"

            dtrollupdefs = getDatabaseRecordsSQL(strCYTEZARepositorydsn, strSQL)

            cboRollupDef.DataSource = Nothing
            cboRollupDef.Items.Clear()

            cboRollupDef.DataSource = dtrollupdefs
            cboRollupDef.DisplayMember = "modelName"
            cboRollupDef.ValueMember = "modelName"
            cboRollupDef.SelectedIndex = -1
         End If
      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, True, "Error in BuildRollupDefs")
      End Try
   End Sub

   ''' <summary>
   ''' Returns the trimmed StandardPk mapped to the row, or "0", the unmapped marker, when no row
   ''' matches. Single quotes in the key are doubled for the SQL literal.
   ''' </summary>
   Public Function SetParentNode(strPk As String) As String
      Dim tmpStandardpk As String
      Dim strsql As String = "Select StandardPk from CYTEZAMappingdata where RowPk ='" & Replace(strPk, "'", "''") & "'"
      Try
         Dim myDT As DataTable = getDatabaseRecords(strsql, My.Settings.dsTmpFile)
         If myDT.Rows.Count = 0 Then
            tmpStandardpk = "0"
         Else
            tmpStandardpk = Trim(myDT.Rows(0)("StandardPk"))
         End If

      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, True, "")
      End Try

      Return tmpStandardpk
   End Function

   ''' <summary>
   ''' "None" is always the first entry, and any filter spelled "None" in another case is skipped so
   ''' it does not appear twice. "Income Statement" becomes the default only when exactly one
   ''' matching row exists in both CYTEZAMappingSource and CytezaRollupDef; otherwise the filter
   ''' falls back to "None".
   ''' </summary>
   Private Sub buildFilterOptions()
      Dim dt As New DataTable
      Dim dtAHFilters As DataTable
      Dim strStartSourceFilter As String
      Dim dtSourceFilter As DataTable
      Dim dtDefFilter As DataTable

      Try
         If dtAHFilters Is Nothing Then
            dtAHFilters = getCytezaFilters()
         End If
         dt.Columns.Add("Text", GetType(System.String))
         dt.Columns.Add("Value", GetType(System.String))

         dt.Rows.Add("None", "None")
         For Each Row In dtAHFilters.Rows
            If UCase(Row("modelFilter").ToString) <> "NONE" Then
               dt.Rows.Add(Row("modelFilter").ToString, Row("modelFilter").ToString)
            End If
         Next
         cboFilter.DataSource = dt
         cboFilter.DisplayMember = "Text"
         cboFilter.ValueMember = "Value"

         'Set Default filter if possible.

         strStartSourceFilter = "Income Statement"
         dtSourceFilter = getDatabaseRecords("Select distinct modelFilter from CYTEZAMappingSource where modelfilter = '" & strStartSourceFilter & "'", My.Settings.dsTmpFile)
         dtDefFilter = getDatabaseRecords("Select distinct modelFilter from CytezaRollupDef where modelfilter = '" & strStartSourceFilter & "'", My.Settings.dsTmpFile)
         If dtSourceFilter.Rows.Count = 1 And dtDefFilter.Rows.Count = 1 Then
            cboFilter.Text = strStartSourceFilter
            cboFilter.SelectedText = strStartSourceFilter
         Else
            cboFilter.Text = "None"
            cboFilter.SelectedText = "None"
         End If
      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, True, "")
      End Try
   End Sub

   ''' <summary>
   ''' Both ItemDrag handlers start a Move, so this accepts whatever effect the drag source offers.
   ''' </summary>
   Private Sub tvMapping_DragEnter(sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvMapping.DragEnter
      e.Effect = e.AllowedEffect
   End Sub

   ''' <summary>
   ''' The drop point arrives in screen coordinates and is converted to tree coordinates before the
   ''' node under it is found. A drop on empty space is ignored.
   ''' </summary>
   Private Sub tvMapping_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvMapping.DragDrop
      Try
         ' Determine the destination of the drop.
         Dim pt As Point = tvMapping.PointToClient(New Point(e.X, e.Y))
         Dim oDestNode As TreeNode = tvMapping.GetNodeAt(pt)
         If oDestNode Is Nothing Then
            Return
         Else
            ' isUpdateable is stored as a string, so "False" and "FALSE" both block the drop.
            If UCase(oDestNode.SelectedImageKey) = "FALSE" Then
               updateStatus("Cannot Map to this node", "Red")
               Return
            End If
            'Ensure this is not just a child
            If UCase(oDestNode.StateImageKey) = "FALSE" Then
               ' A non-model node passes the drop to its parent, one level up only.
               oDestNode = oDestNode.Parent
            End If
            'Add nodes below
            addNewNodesToMapping(oDestNode, e, Nothing)

            ' ReloadRollupTree reads ovCYTEZARollupMappings, not the database, so the in-memory
            ' rollups must be refreshed first.
            LoadCYTEZARollupsToMemory()
            ' The tree is rebuilt and the node named by strDestName is selected and scrolled into
            ' view.
            ReloadRollupTree(strDestName)
         End If
      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, True, "")
      End Try
   End Sub

   ''' <summary>
   ''' Recursively assigns strDestName to every unmapped descendant of strRowPk that passes the
   ''' source filter, both in the temp database and in dtCYTEZA. Because the table row is also
   ''' changed, its Standardpk is no longer "0", so a later scan cannot match it again. For example,
   ''' with A parenting B and B parenting C, a call for A updates B, then recurses to update C.
   ''' </summary>
   Private Sub updateRollupChildren(dtCYTEZA As DataTable, strDestName As String, strRowPk As String)
      Dim currentRow As Integer = 0
      Try
         For Each Row In dtCYTEZA.Rows
            If Row("RowPkParent") = strRowPk And Row("Standardpk") = "0" And (Row("accounttype") = cboSourceFilter.Text Or cboSourceFilter.Text = "No Filter") Then
               ExecuteSqlinTempDB("Update CYTEZAMappingData set standardpk = '" & Replace(strDestName, "'", "''") & "' " &
                                  " where rowpk = '" & Replace(Row("Rowpk").ToString, "'", "''") & "'", "default")
               ' currentRow is the position of Row, because For Each walks Rows in order and the
               ' counter grows for every row, matched or not.
               dtCYTEZA.Rows(currentRow)("standardpk") = strDestName
               updateRollupChildren(dtCYTEZA, strDestName, Row("Rowpk").ToString)
            End If

            currentRow += 1
         Next
      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, True, "")
      End Try
   End Sub

   Private Sub tvMapping_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvMapping.MouseClick
      updateStatus("")
      Try
         ' Only a right-click does anything; top-level nodes and nodes with image index 0 cannot
         ' be removed.
         If e.Button = MouseButtons.Right Then
            If Not tvMapping.SelectedNode Is Nothing Then
               If tvMapping.SelectedNode.ImageIndex = 0 Then
                  updateStatus("This Node Cannot be removed", "Red")
                  Return
               End If
               If Not tvMapping.SelectedNode.Parent Is Nothing Then
                  Dim strParent = tvMapping.SelectedNode.Parent.Text
                  Dim blnremove = MessageBox.Show("Remove: " & tvMapping.SelectedNode.Text & " from Mapping?", Application.ProductName, MessageBoxButtons.YesNo)
                  If blnremove = System.Windows.Forms.DialogResult.Yes Then
                     Try
                        Me.Cursor = Cursors.WaitCursor
                        Dim TagPk = tvMapping.SelectedNode.Tag
                        ' Writing '0' marks the row as unmapped, so it shows in the source tree
                        ' again after the reload.
                        modDBFunctions.ExecuteSqlinTempDB("Update CYTEZAMappingData  set StandardPk = '0' where RowPk = '" & Replace(CStr(TagPk), "'", "''") & "'", "default")
                        ' Memory is reloaded before either tree because both trees are built from
                        ' the in-memory lists, not the database.
                        LoadCYTEZAMappingToMemory(False)
                        LoadCYTEZARollupsToMemory()
                        ' The parent's key is read before ReloadRollupTree clears the nodes, so it
                        ' is still available when the rebuilt tree reselects it.
                        ReloadRollupTree(tvMapping.SelectedNode.Parent.Name)
                        ReloadSourceTree()
                        Me.Cursor = Cursors.Arrow
                     Catch ex As Exception
                        modStandardFunctions.writeOutToLog(ex, True)
                     End Try
                  End If
               End If
            End If
         End If
      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, True, "Error in tvMapping_MouseClick")
      End Try
   End Sub

   ''' <summary>
   ''' This handler and DragScroll both handle DragOver, so both run on each event. Setting the
   ''' colours to Nothing returns the last hovered node to the tree's default colours; the node
   ''' recorded is always top-level or the parent of the hovered node.
   ''' </summary>
   Private Sub tvMapping_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvMapping.DragOver
      Try
         If Not previousNode Is Nothing Then
            ' reset color of previous node
            previousNode.ForeColor = Nothing
            previousNode.BackColor = Nothing
         End If

         Dim pt As Point = tvMapping.PointToClient(New Point(e.X, e.Y))
         Dim oDestNode As TreeNode = tvMapping.GetNodeAt(pt)

         If Not oDestNode Is Nothing Then
            If oDestNode.Parent Is Nothing Then
               previousNode = oDestNode
            Else
               previousNode = oDestNode.Parent
            End If
         End If
         showNodeSelected = tvMapping.SelectedNode
      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, True)
      End Try
   End Sub

   ''' <summary>
   ''' draggedFrom keeps the node for the drop handling; the drag is started as a Move.
   ''' </summary>
   Private Sub tvMapping_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvMapping.ItemDrag
      ' Set the drag node and initiate the DragDrop
      draggedFrom = CType(e.Item, TreeNode)
      DoDragDrop(e.Item, System.Windows.Forms.DragDropEffects.Move)
   End Sub

   ''' <summary>
   ''' Looks up the row key by description. When several rows share the description, the loop keeps
   ''' the last one; with no match or an error it returns "".
   ''' </summary>
   Public Function getRowPk(ByVal strNodeName As String) As String
      Dim strRowPk As String = ""
      Try
         Dim dt As DataTable = getDatabaseRecords("Select RowPk from v_CYTEZAMappings where Description  = '" & modStandardFunctions.ic(strNodeName) & "'", My.Settings.dsTmpFile)
         If dt.Rows.Count > 0 Then
            For Each Row As DataRow In dt.Rows
               strRowPk = Row("RowPk")
            Next
         End If

      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, True)
      End Try

      Return strRowPk
   End Function

   ''' <summary>
   ''' Same lookup as getRowPk, narrowed to rows with the given standard name; the last match wins
   ''' and the result is "" when none match.
   ''' </summary>
   Public Function getRowPkToDelete(ByVal strNodeName As String, ByVal strStandardName As String) As String
      Dim strRowPk As String = ""
      Try
         Dim dt As DataTable = getDatabaseRecords("Select RowPk from v_CYTEZAMappings where Description  = '" & modStandardFunctions.ic(strNodeName) & "' and standardname = '" & modStandardFunctions.ic(strStandardName) & "'", My.Settings.dsTmpFile)
         If dt.Rows.Count > 0 Then
            For Each Row As DataRow In dt.Rows
               strRowPk = Row("RowPk")
            Next
         End If

      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, True)
      End Try

      Return strRowPk
   End Function

   Private Sub tvDataSource_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvDataSource.ItemDrag
      Try
         ' InStr returns a 1-based position or 0, so any non-zero value means the phrase occurs;
         ' "Balance Sheet Totals" gives 1 and is refused.
         If InStr(e.Item.text, "Income Statement") > 0 Or InStr(e.Item.text, "Balance Sheet") Then
            updateStatus("This Tree Node Item cannot be Moved", "Red")
            Return
         End If

         ' Set the drag node and initiate the DragDrop
         bFromSource = True
         DoDragDrop(e.Item, System.Windows.Forms.DragDropEffects.Move)
      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, False, "Error in tvDataSource_ItemDrag")
      End Try

   End Sub

   Private Sub cboFilter_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboFilter.SelectionChangeCommitted
      ' Both trees use the model filter, so both are rebuilt.
      ReloadRollupTree()
      ReloadSourceTree()
   End Sub

   Private Sub ckCollapse_CheckedChanged(sender As Object, e As EventArgs) Handles ckCollapseRollup.CheckedChanged
      ' After collapsing or expanding, the view is scrolled back to the first node.
      doCheckRollupCollapse()
      If tvMapping.Nodes.Count > 0 Then
         tvMapping.Nodes(0).EnsureVisible()
      End If
   End Sub


   ''' <summary>
   ''' Scrolls one node at a time while dragging. Suppose the tree is 400 pixels high. A pointer at
   ''' y 300 is 100 from the bottom, under half the height, so the next visible node is revealed. A
   ''' pointer at y 50 is 350 from the bottom, so the previous node is revealed. At exactly 200
   ''' neither branch runs.
   ''' </summary>
   Private Sub DragScroll(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles tvMapping.DragOver
      'Autoscroll in treeview during drag and drop
      'http://www.codeproject.com/KB/tree/treeview_dragdrop.aspx
      Try
         If TypeOf (sender) Is TreeView Then
            Dim current_tree As TreeView = CType(sender, System.Windows.Forms.TreeView)
            Dim pt As Point = current_tree.PointToClient(New Point(e.X, e.Y))
            Dim distanceFromTreeBottom As Integer = current_tree.Height - pt.Y
            Dim oDestNode As TreeNode = current_tree.GetNodeAt(pt)

            If oDestNode IsNot Nothing Then
               If distanceFromTreeBottom < (current_tree.Height / 2) And distanceFromTreeBottom > 0 Then
                  If oDestNode.NextVisibleNode IsNot Nothing Then
                     oDestNode.NextVisibleNode.EnsureVisible()
                  End If
               End If
               If distanceFromTreeBottom > (current_tree.Height / 2) And distanceFromTreeBottom < current_tree.Height Then
                  If oDestNode.PrevVisibleNode IsNot Nothing Then
                     oDestNode.PrevVisibleNode.EnsureVisible()
                  End If
               End If
            End If
         End If
      Catch ex As Exception
         modStandardFunctions.writeOutToLog(ex, True)
      End Try
   End Sub

   Private Sub btnSaveMappingFile_Click(sender As Object, e As EventArgs) Handles btnSaveMappingFile.Click
      ' An CYTEZA-only setup or an CYTEZA source saves to a file. Everything else goes to the
      ' repository.
      If lPartnerSettings.CYTEZAOnly = True Or lblMappingSourceName.Text = "CYTEZA" Then
         SaveCytezaModeltoFile()
      Else

         SaveCytezaModeltoPartnerRepository()

      End If
   End Sub


   ''' <summary>
   ''' When the module is unlicensed, only a message is shown. pushCYTEZADataToRepository returns ""
   ''' on success; any other text is shown as the status. On success a pending activation is
   ''' completed through the License calls, isModelSave is set, and only COA sources are transformed
   ''' into the partner repository.
   ''' </summary>
   Public Sub SaveCytezaModeltoPartnerRepository()
      'when saving model with non-cyteza

      If isModuleLicensed = False Then
         MsgBox("Demo mode does not allow saving a model mapping")
      Else
         Dim myStatus As New frmMultiStepStatus()
         Dim strRetMsg As String = ""
         Try
            writeOutToLog("User selected to push mapping data to: '" & lblCloud.Text & "'")
            If myStatus Is Nothing Then myStatus = New frmMultiStepStatus()
            strRetMsg = CYTEZAMgmt.pushCYTEZADataToRepository(strCYTEZARepositorydsn, myStatus)
            If strRetMsg <> "" Then
               myStatus.Close()
               updateStatus(strRetMsg)
            Else
               If strActivationStatus = "Pending" Then
                  License.updateActivationCode(strLicGuid, strCustomerid, strActivationCode, "")
                  License.saveComputerLicense(strCustomerid, iPartnerId)
                  License.saveModuleLicense(strLicGuid, lblMappingSourceName.Text, strModuleId, strGuidType, strCustomerid, iPartnerId)
                  lblDemo.Text = ""
                  lblDemo.Visible = False
               End If
               isModelSave = True
               If UCase(myCYTEZAPointer.SourceType) = "COA" Then
                  'would not need to do this if just compares but in this case performing a write
                  CYTEZAMgmt.TransformMapping(strLicGuid, strCYTEZARepositorydsn, lPartnerSettings.glxRepositoryConnectionString, myStatus)
               Else
                  writeOutToLog("Skipped over transformation for " & CYTEZAMgmt.sModelType)
               End If
               updateStatus("Data saved... ")
               myStatus.Close()
            End If
         Catch ex As Exception
            writeOutToLog(ex, True)
         End Try
      End If
   End Sub
End Class
