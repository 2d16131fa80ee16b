''' <summary>
''' A TreeView-based editor for a reporting hierarchy, backed by a per-instance temporary database
''' whose connection string dbToUse is fixed when the form is created. Load creates that database
''' and hands the same string to CYTEZAManagement, so RDEF imports, the rollup view read by
''' ReloadMappingTree, the save and the reload all work on one file. An imported file fills local
''' tables, then ReloadMappingTree turns the model view into vCYTEZARollupDefUser items and builds
''' roots with recursive children. The user reorders, adds and drags nodes. Save clears two
''' reporting tables and writes a hierarchy row and a detail row per node, keyed by node Name, which
''' Btnreload reads back.
''' </summary>
Public Class frmReportingModel

    Dim lpartnersettings As PartnerSettings
    Dim strCYTEZADir As String
    ''' <summary>
    ''' Created in Load with the temp database string, so it exists only after the form has loaded.
    ''' </summary>
    Dim CYTEZAMgmt As CYTEZAManagement
    Dim isModelFromFile As Boolean

    Private Sub frmReportingModel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strVersion As String = My.Application.Info.ProductName.ToString()
        Me.CenterToScreen()
        Me.BackColor = System.Drawing.Color.White
        ' The temp database is created before CYTEZAManagement is given its connection string. The
        ' partner settings were already set in New.
        modCreateDBFunctions.CreateTempDataBase(dbToUse)
        CYTEZAMgmt = New CYTEZAManagement(lpartnersettings, dbToUse)
        ' Assigning the sorter makes the TreeView keep nodes in NodeTagComparer order. Nudgenode
        ' removes it, so after the first nudge nodes stay in insertion order.
        Dim myNewComparer As New NodeTagComparer()
        tvMapping.TreeViewNodeSorter = myNewComparer
        tvMapping.Sort()
    End Sub

    ''' <summary>
    ''' The parameter is untyped and used late-bound, so any object with a Rows collection of named
    ''' columns works. Each value is turned to text with ToString, and a DBNull becomes an empty
    ''' string, which ReloadMappingTree treats as a root.
    ''' </summary>
    Public Shared Function GetListforModelMappings(dtAHAquery) As List(Of vCYTEZARollupDefUser)
        Dim olist As New List(Of vCYTEZARollupDefUser)
        Dim vreorderitem As vCYTEZARollupDefUser
        For Each row As Object In dtAHAquery.Rows
            Dim oahaRollup As New vCYTEZARollupDefUser
            oahaRollup.RowPkParent = row("RowPkParent").ToString
            oahaRollup.Rowpk = row("Rowpk").ToString
            oahaRollup.Description = row("Description").ToString
            oahaRollup.Level = row("Level").ToString
            vreorderitem = oahaRollup
            olist.Add(vreorderitem)
        Next

        Return olist
    End Function

    Public Sub ReloadMappingTree()

        Me.Refresh()
        tvMapping.Nodes.Clear()
        Me.Cursor = Cursors.WaitCursor

        Try
            tvMapping.Nodes.Clear()
            tvMapping.BeginUpdate()
            Dim colororderitems = GetListforModelMappings(getDatabaseRecords("Select * from v_CYTEZARollupDef_Model", dbToUse))
            'Load Root Nodes
            For Each it As vCYTEZARollupDefUser In colororderitems
                ' loadMappingChildren below runs for every item, not only roots. For a non-root
                ' item, tvMapping.Nodes(it.Rowpk) finds no top-level node and yields Nothing, so
                ' that subtree is built on a new detached node and never shown.
                If it.RowPkParent = "" Then
                    tvMapping.Nodes.Add(it.Rowpk, it.Description)
                End If
                'Load Children for root node
                loadMappingChildren(colororderitems, tvMapping.Nodes(it.Rowpk), it.Rowpk)

            Next

            ' EndUpdate comes before ExpandAll so the expansion is painted. The catch also calls
            ' it, so a failed load does not leave the tree frozen.
            tvMapping.EndUpdate()
            tvMapping.ExpandAll()
            tvMapping.Refresh()

            If tvMapping.Nodes.Count > 0 Then
                tvMapping.Nodes(0).EnsureVisible()
            End If
            Me.Cursor = Cursors.Arrow
            UpdateStatus("Source File Loaded")
        Catch ex As Exception
            writeOutToLog(ex)
            tvMapping.EndUpdate()
            Me.Cursor = Cursors.Arrow
            UpdateStatus("Sorry we had an issue loading the mapping tree", "Red")
        End Try

    End Sub

    ''' <summary>
    ''' Builds depth-first by rescanning the whole list for each node, and fills a child's subtree
    ''' before attaching it. The rows must form a tree: a parent chain that loops back recurses with
    ''' no bound.
    ''' </summary>
    Private Sub loadMappingChildren(ovCYTEZARollupDefUser As IEnumerable(Of vCYTEZARollupDefUser), ByRef root As TreeNode, strRowpk As String)

        Try
            ' Happens when ReloadMappingTree passes a non-root key that has no top-level node.
            If root Is Nothing Then
                root = New TreeNode
            End If

            For Each it As vCYTEZARollupDefUser In ovCYTEZARollupDefUser
                If it.RowPkParent = strRowpk Then
                    Dim tn As New TreeNode
                    tn.Text = it.Description
                    ' Tag carries the key for NodeTagComparer.
                    tn.Tag = it.Rowpk
                    ' Name is the key the save writes and Reload finds parents by, as for the roots.
                    tn.Name = it.Rowpk
                    loadMappingChildren(ovCYTEZARollupDefUser, tn, it.Rowpk)
                    root.Nodes.Add(tn)
                End If
            Next

        Catch ex As Exception
            writeOutToLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' With no colour name the text is black. Otherwise getColor maps the name, as in the "Red"
    ''' error messages. The time of the update is shown beside it.
    ''' </summary>
    Public Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")

        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = getColor(strcolor)
        End If

        Statusbar.Text = strNewStatus
        LastTime.Text = Now().ToShortTimeString

    End Sub


    Dim draggedFrom As TreeNode
    ''' <summary>
    ''' Evaluated when the instance is created, before New runs. The current time is made part of a
    ''' file name in the temp folder by turning "/", spaces and ":" into "0". The "Data Source="
    ''' prefix makes the value a connection string rather than a bare path.
    ''' </summary>
    Dim dbToUse As String = "Data Source=" & System.IO.Path.GetTempPath() & Replace(Replace(Replace(Now.ToString(), "/", "0"), " ", "0"), ":", "0") & ".dat"


    Public Sub New(PPartnersettings As PartnerSettings)
        InitializeComponent()
        lpartnersettings = PPartnersettings
    End Sub

    Private Sub btnLeft_Click(sender As Object, e As EventArgs) Handles btnLeft.Click

    End Sub

    Private Sub btnRight_Click(sender As Object, e As EventArgs) Handles btnRight.Click

    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUP.Click
        Nudgenode("UP")
    End Sub

    ''' <summary>
    ''' The direction is matched case-insensitively, so "down" from BtnDown works. Only nodes that
    ''' have a parent are moved. Roots and an empty selection are ignored.
    ''' </summary>
    Private Sub Nudgenode(strdirection As String)
        Dim parentnode As TreeNode
        Dim movedirection As Integer
        With tvMapping
            ' Sorting is turned off so that the sorter does not undo the index chosen below. The
            ' sorter itself goes too: while one is set, Mono keeps the tree sorted.
            .TreeViewNodeSorter = Nothing
            .Sorted = False
            Dim selectednode As TreeNode = .SelectedNode
            If selectednode IsNot Nothing AndAlso selectednode.Parent IsNot Nothing Then
                If selectednode IsNot Nothing Then
                    Select Case UCase(strdirection)
                        Case "UP"
                            If selectednode IsNot Nothing Then
                                If selectednode.PrevNode IsNot Nothing Then
                                    parentnode = selectednode.Parent
                                    movedirection = parentnode.Nodes.IndexOf(selectednode) - 1
                                Else
                                    UpdateStatus("Already at the top")
                                    Exit Sub
                                End If
                            End If
                        Case "DOWN"
                            If selectednode IsNot Nothing Then
                                If selectednode.NextNode IsNot Nothing Then
                                    parentnode = selectednode.Parent
                                    movedirection = parentnode.Nodes.IndexOf(selectednode) + 1
                                Else
                                    UpdateStatus("Already at the bottom")
                                    Exit Sub
                                End If
                            End If

                    End Select
                End If
                ' Remove then Insert shifts the node by one. Moving a node at index 2 up gives
                ' index 1, so it lands before its old upper neighbour. Moving it down gives index
                ' 3. After removal the old index-3 sibling sits at 2, so inserting at 3 puts the
                ' node just after it.
                parentnode.Nodes.Remove(selectednode)
                parentnode.Nodes.Insert(movedirection, selectednode) 'moving parent to the end position
            End If
        End With
    End Sub

    Private Sub BtnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        Dim selectednode As TreeNode = tvMapping.SelectedNode
        Nudgenode("down")
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' If the input box is cancelled it returns an empty string, and no item is added.
        Dim strnodename As String = InputBox("Name of new category")
        If strnodename = "" Then Exit Sub
        ' A GUID key gives the new node a unique Name, which savedata writes as its NodeId. The
        ' node goes under the selection, or at the top level when nothing is selected.
        Dim strnodekey As String = Guid.NewGuid.ToString
        If tvMapping.SelectedNode IsNot Nothing Then
            tvMapping.SelectedNode.Nodes.Add(strnodekey, strnodename)
        Else
            tvMapping.Nodes.Add(strnodekey, strnodename)
        End If
    End Sub
    Sub x()

    End Sub

    Public Sub AddChildNode(parentNode As TreeNode, childNode As TreeNode)
        ' Add the child node to the parent node.
        parentNode.Nodes.Add(childNode)
    End Sub

    Public Sub RemoveNode(node As TreeNode)
        ' Remove the node and its children from the tree.
        node.Remove()
    End Sub

    Public Sub UpdateNodeText(node As TreeNode, newText As String)
        ' Update the text of the node.
        node.Text = newText
    End Sub

    ''' <summary>
    ''' Both tables are emptied first so the insert pass leaves them as an exact copy of the current
    ''' tree. Skipping the deletes would add every node a second time.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' Clear existing tables (Turncate)
        ExecuteSqlinTempDB("delete from CYTEZAReportingHierarchy", dbToUse)
        ExecuteSqlinTempDB("delete from CYTEZAReportingNodeDetails", dbToUse)
        TraverseNodes(tvMapping.Nodes)
        If lpartnersettings.CYTEZAOnly = True Then

        Else

        End If

    End Sub

    ''' <summary>
    ''' Pre-order walk: a node is written before its children. savedata handles its own errors. Any
    ''' other exception ends the loop for the collection where it happened.
    ''' </summary>
    Private Sub TraverseNodes(Nodes As TreeNodeCollection)
        Try


            For Each Node In Nodes
                savedata(Node)
                TraverseNodes(Node.Nodes)
            Next
        Catch ex As Exception
            writeOutToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The parent key is the parent's Name, or an empty string for a top-level node, which is the
    ''' value buildtree tests to spot roots. Single quotes are doubled so names and text can contain
    ''' them. Level and Index are stored as the depth and the position among siblings. For example,
    ''' the first child of a root is written with level 1 and sort order 0.
    ''' </summary>
    Private Sub savedata(child As TreeNode)
        Dim strsql As String
        Try
            Dim strParentNodeid As String
            If child.Parent IsNot Nothing Then
                strParentNodeid = child.Parent.Name
            Else
                strParentNodeid = ""
            End If


            strsql = "insert into CYTEZAReportingHierarchy(NodeId, ParentNode) values('" & Replace(child.Name, "'", "''") & "','" & Replace(strParentNodeid, "'", "''") & "')"
            ExecuteSqlinTempDB(strsql, dbToUse)

            strsql = "insert into CYTEZAReportingNodeDetails(nodeid, nodetype,nodedescription,nodelevel,nodesortorder) values('" & Replace(child.Name, "'", "''") & "','Reporting','" & Replace(child.Text, "'", "''") & "','" & child.Level & "','" & child.Index & "')"
            ExecuteSqlinTempDB(strsql, dbToUse)
        Catch ex As Exception
            ' strsql holds whichever statement was built last, so the log shows the insert that
            ' was running when the error occurred.
            writeOutToLog(ex, True, strsql)
            UpdateStatus("Sorry we had an issue saving the reporting model", "Red")
        End Try

    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        ' The import from this menu runs only for CYTEZAOnly partners. ToolStripMenuItem6 runs it
        ' without that check.
        If lpartnersettings.CYTEZAOnly = True Then
            LoadRdeftoLocalTables()
        End If
    End Sub
    Public Sub LoadRdeftoLocalTables()
        Dim strError As String = ""
        Try

            OpenFileDialog1.InitialDirectory = strCYTEZADir
            OpenFileDialog1.Filter = "RDEF Files|*.rdef"
            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim l_OpenFileDialog1 As String = OpenFileDialog1.FileName
                If l_OpenFileDialog1 <> "OpenFileDialog1" Then
                    Me.Cursor = Cursors.WaitCursor

                    ' loadFiletoLocalDb signals failure with a non-empty return. Only an empty
                    ' string lets the tree be rebuilt from the newly loaded tables.
                    Dim apath As String = CYTEZAMgmt.loadFiletoLocalDb(l_OpenFileDialog1, "RDEF")
                    If apath <> "" Then
                        Me.Cursor = Cursors.Arrow
                        UpdateStatus("Sorry we had an issue loading the xml file to local tables", "Red")
                        Exit Sub
                    Else

                    End If
                    If strError <> "" Then
                        Me.Cursor = Cursors.Arrow
                        UpdateStatus(strError, "Red")
                        Exit Sub
                    End If

                    ReloadMappingTree()
                    Me.Cursor = Cursors.Arrow
                    UpdateStatus("File Loaded")
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            writeOutToLog(ex)
        End Try
    End Sub

    Private Sub ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem6.Click
        isModelFromFile = True
        LoadRdeftoLocalTables()

    End Sub

    Private Sub tvMapping_DragDrop(sender As Object, e As DragEventArgs) Handles tvMapping.DragDrop
        ' The drop point.
        Dim pt As Point = tvMapping.PointToClient(New Point(e.X, e.Y))

        ' Get the dragged and target nodes.
        Dim dropnode As TreeNode = tvMapping.GetNodeAt(pt)
        Dim dragnode As TreeNode = e.Data.GetData("System.Windows.Forms.TreeNode")

        ' Make sure we stay in the TreeView.
        If dropnode Is Nothing Then Return

        ' Drop the dragged node on the target node.
        If ((dragnode.Equals(dropnode)) OrElse (ContainsNode(dragnode, dropnode))) Then Return
        ' The clone, with its subtree, Name and Tag, is added before the original is removed. The
        ' keys written by savedata therefore stay the same after a move.
        dropnode.Nodes.Add(dragnode.Clone())
        dragnode.Remove()
    End Sub

    Private Sub tvMapping_DragEnter(sender As Object, e As DragEventArgs) Handles tvMapping.DragEnter
        ' Make sure we have tree node data.
        If (Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True)) Then Return

        ' Without tree node data Effect stays None, so the cursor shows that no drop is allowed.
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub tvMapping_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvMapping.ItemDrag
        ' Set the drag node and initiate the DragDrop.
        draggedFrom = e.Item
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' Walks up node2's ancestors. With A&gt;B&gt;C, ContainsNode(A, C) checks C's parent B, then
    ''' B's parent A, and returns True. A node is never counted as containing itself.
    ''' </summary>
    Private Function ContainsNode(node1 As TreeNode, node2 As TreeNode) As Boolean
        ' Determine whether node is this node or a child of this node.
        If node2 Is Nothing OrElse node2.Parent Is Nothing Then Return False
        If node2.Parent.Equals(node1) Then Return True
        Return ContainsNode(node1, node2.Parent)
    End Function

    Private Sub Btnreload_Click(sender As Object, e As EventArgs) Handles Btnreload.Click

        'RowPk, RowMask, RowPkParent, Level, Description, Source, Ordering, IsDefault, version
        Dim querytext2 = "Select  rh.nodeid as rowpk, rh.ParentNode as rowPKParent , nd.Nodetype, nd.nodedescription as description, nd.nodelevel,nd.nodesortorder  
                    from cytezaReportingHierarchy rh
                    Left Join CYTEZAReportingNodeDetails nd on nd.nodeid = rh.nodeid
                    order by nd.nodelevel, nd.nodesortorder"
        Dim dtAHAnodes As DataTable = getDatabaseRecords(querytext2, dbToUse)
        tvMapping.Nodes.Clear()
        buildtree(dtAHAnodes)
    End Sub

    Private Sub buildtree(dt As DataTable)
        tvMapping.BeginUpdate()
        For Each row As Object In dt.Rows
            ' An empty parent key marks a root, matching what savedata writes for top-level nodes.
            If row("rowPKParent") = "" Then
                Dim rootnode As TreeNode = Makenode(row("rowPk"), row("Description"))
                tvMapping.Nodes.Add(rootnode)
            Else
                Dim parentnode As TreeNode = tvMapping.Nodes(row("rowPKParent"))
                Dim newNode As TreeNode = Makenode(row("rowPk"), row("Description"))
                Try
                    Dim strparent As String = Trim(row("rowPKParent"))
                    ' Find with searchAllChildren locates the parent by Name at any depth. If
                    ' there is no match, indexing the empty result throws, the catch logs the key,
                    ' and that row is left out of the tree.
                    tvMapping.Nodes.Find(strparent, True)((0)).Nodes.Add(newNode)
                Catch ex As Exception
                    writeOutToLog("Could Not find parent: " & row("rowPKParent"))
                End Try

            End If
        Next
        tvMapping.EndUpdate()
    End Sub

    ''' <summary>
    ''' Name and Tag both hold the key: Name for Find and the save, Tag for NodeTagComparer.
    ''' </summary>
    Public Function Makenode(rowpk As String, rowdescription As String) As TreeNode
        Dim newNode As New TreeNode
        Dim newColor As Color = Color.White
        'RowPk, RowMask, RowPkParent, Level, Description, Source, Ordering, IsDefault, version
        Try


            newNode.Text = rowdescription
            newNode.Tag = rowpk
            newNode.Name = rowpk
            newNode.BackColor = newColor
            Return newNode
        Catch ex As Exception
            writeOutToLog(ex, True, "MakeNode - Unable to create Node for: " & rowdescription)
        End Try

        Return Nothing 'if failure
    End Function

    ''' <summary>
    ''' Sorts siblings by Tag in descending order using late-bound comparison. With string tags "a"
    ''' and "b", Compare("a","b") returns 1, so "b" is placed before "a".
    ''' </summary>
    Public Class NodeTagComparer
        Implements IComparer
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            ' Set the two nodes you will compare
            Dim TreeNodeX As TreeNode = x
            Dim TreeNodeY As TreeNode = y
            ' Returned integer when you see if
            ' tag is less(return 1) greater(return -1) or equal(return 0) to the other tag
            If TreeNodeX.Tag < TreeNodeY.Tag Then Return 1
            Return If(TreeNodeX.Tag > TreeNodeY.Tag, -1, 0)
        End Function
    End Class
End Class
