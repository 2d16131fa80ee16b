Imports System.IO
Imports System.Data.SqlClient

''' <summary>
''' The CYTEZA mapper behind the licence check: reporting models and company charts of accounts made
''' for the purpose on the repositories of the SQL Server stand-in, mapped through the mapper's own
''' handlers, with the result read from its trees, the files it writes and the repository tables.
''' </summary>
Public Class CytezaMapperTests
    ''' <summary>
    ''' Key shared by the GLX company and chart rows, the licence, the repository pointers and
    ''' mappings, and the GLX Accounts keys, where it appears as the prefix before "^"
    ''' (GUID-ACME^A1). The assertions compare against these literal forms, so changing the value
    ''' means changing them as well.
    ''' </summary>
    Private Const CompanyGuid As String = "GUID-ACME"

    ''' <summary>
    ''' Model TestModel version 1 on the CYTEZA repository, company Acme Co (a bank account, sales with
    ''' a sub-account, rent) on GLX, licensed to the customer.
    ''' </summary>
    Private Shared Function newSession(Optional ByVal bCytezaOnly As Boolean = False, Optional ByVal bIsPartner As Boolean = True) As LicensedSession
        ' The two flags pass straight to the session. A CYTEZA-only session makes the model editor
        ' offer "Save to File" instead of "Save to Repository", and bIsPartner:=False gives a
        ' customer's mapper.
        Dim oSession As New LicensedSession(bIsPartner:=bIsPartner, bCytezaOnly:=bCytezaOnly)
        ' Points the application at this session's licence database before any system parameter or
        ' model row is written.
        UseLicenceServer(oSession.LicenseDsn)
        ' the folders the machine keeps its CYTEZA files and temporary databases in
        UpdateSysParms("MACHINE", "CYTEZA File-Directory", NewTempDir())
        ' Each call gives its own folder. Later steps read the file directory back with GetSysParm
        ' to write and read .rdef, .src, .cyteza and CSV files there.
        UpdateSysParms("MACHINE", "TempDirectory", NewTempDir())
        addModelVersion(oSession, 1, "6000", "Expense")
        ' The company name set here later shows as the mapper's source name and as SourceName in
        ' the repository pointers.
        LicensedSession.Run(oSession.GlxDsn, "Insert into company (ActiveFileGUID, CompanyName) values (@guid, 'Acme Co')", New SqlParameter("@guid", CompanyGuid))
        ' Fields are AccountListID, account number, name, account type and parent AccountListID.
        ' A3 names A2 as its parent, so the source tree shows "4000 - Sales/4010 - Online Sales".
        ' A1 is the only Bank-type account.
        For Each strRow As String() In {New String() {"A1", "1000", "Checking", "Bank", ""},
                                        New String() {"A2", "4000", "Sales", "Income", ""},
                                        New String() {"A3", "4010", "Online Sales", "Income", "A2"},
                                        New String() {"A4", "6000", "Rent", "Expense", ""}}
            ' FullName repeats the account name. Every account gets balance 10 and is active, so
            ' no row here depends on the inactive-account option.
            LicensedSession.Run(oSession.GlxDsn, "Insert into ChartOfAccounts (ActiveFileGUID, AccountListID, AccountNumber, AccountName, AccountType, FullName, Balance, Active, ParentRefListId, LastUpdated) values (@guid, @id, @nbr, @name, @type, @name, 10, 1, @parent, GETDATE())",
                New SqlParameter("@guid", CompanyGuid), New SqlParameter("@id", strRow(0)), New SqlParameter("@nbr", strRow(1)), New SqlParameter("@name", strRow(2)), New SqlParameter("@type", strRow(3)), New SqlParameter("@parent", strRow(4)))
        Next
        ' Licenses the company under its GUID. The mapper lists a company's chart only once it is
        ' licensed here.
        oSession.AddLicence(CompanyGuid, "16", "Acme Co", "U")
        Return oSession
    End Function

    ''' <summary>Lines Bank (1000), Revenue (4000, alternate mapping 4000) and an expense line.</summary>
    Private Shared Sub addModelVersion(ByVal oSession As LicensedSession, ByVal iVersion As Integer, ByVal strExpensePk As String, ByVal strExpenseName As String)
        ' Fields are Standardpk, name, model filter, alternate mapping, rollup 1 and rollup 2.
        ' Bank's second rollup gives the path "Assets/Current Assets/Bank". The alternates "4000"
        ' and "Rent expense" are what the parent and tax-line auto-maps match against.
        For Each strRow As String() In {New String() {"1000", "Bank", "Balance Sheet", "", "Assets", "Current Assets"},
                                        New String() {"4000", "Revenue", "Income Statement", "4000", "Income", ""},
                                        New String() {strExpensePk, strExpenseName, "Income Statement", "Rent expense", "Expenses", ""}}
            ' The Active column is 1 for every line. One test sets it to NULL on the version 1
            ' expense line to make opening from the repository fail.
            LicensedSession.Run(oSession.CytezaDsn, "Insert into RollupDef (ModelName, ModelVersion, Standardpk, StandardName, Modelfilter, DatalinkAccount, StandardRollup1, StandardRollup2, StandardRollup3, Active) values ('TestModel', @version, @pk, @name, @filter, @alt, @r1, @r2, '', 1)",
                New SqlParameter("@version", iVersion), New SqlParameter("@pk", strRow(0)), New SqlParameter("@name", strRow(1)), New SqlParameter("@filter", strRow(2)),
                New SqlParameter("@alt", strRow(3)), New SqlParameter("@r1", strRow(4)), New SqlParameter("@r2", strRow(5)))
        Next
    End Sub

    ''' <summary>
    ''' Builds the mapper on the session's GLX and CYTEZA DSNs. Callers pass partner id 1 to get the
    ''' administrator's menus and source list, and use the default partner id otherwise.
    ''' </summary>
    Friend Shared Function openMapper(ByVal oSession As LicensedSession, Optional ByVal iPartnerId As Integer = LicensedSession.PartnerId) As frmCYTEZA
        Dim frm As New frmCYTEZA(Nothing, True, "licensed", "", "PROD", iPartnerId, oSession.GlxDsn, oSession.CytezaDsn)
        ' Shows the form, then processes pending window messages, so its load work is done before
        ' a test sets combos or calls handlers.
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>Picks a reporting model, then a source of accounts, in the mapper's combos as the user does.</summary>
    Private Shared Sub pickModel(ByVal frm As frmCYTEZA, ByVal strModel As String)
        ' Setting SelectedValue in code does not raise SelectionChangeCommitted, which WinForms
        ' raises only for a user's change. The handler that loads the model is therefore called by
        ' name with the combo as sender.
        frm.cboRollupDef.SelectedValue = strModel
        CallMethod(frm, "cboRollupDef_SelectionChangeCommitted", frm.cboRollupDef, EventArgs.Empty)
    End Sub

    Friend Shared Sub pickSource(ByVal frm As frmCYTEZA, ByVal strSource As String)
        ' Calling the source combo's handler may open the import dialog ("From a Partner site") or
        ' a file picker and the company list ("From a file"). The watcher's answers must be
        ' registered before this call.
        frm.cboSource.SelectedItem = strSource
        CallMethod(frm, "cboSource_SelectionChangeCommitted", frm.cboSource, EventArgs.Empty)
    End Sub

    ''' <summary>Picks TestModel and loads Acme Co from the partner site, as the two combos do.</summary>
    Private Shared Function openAcme(ByVal oSession As LicensedSession, ByVal oWatcher As DialogWatcher) As frmCYTEZA
        ' The import dialog opens while pickSource runs, so its answer is registered first. The
        ' answer only clicks Import, leaving the dialog's defaults.
        oWatcher.InDialog(Of FrmCYTEZAImport)(Sub(f) f.BtnImport.PerformClick())
        Dim frm As frmCYTEZA = openMapper(oSession)
        pickModel(frm, "TestModel")
        pickSource(frm, "From a Partner site")
        Return frm
    End Function

    ''' <summary>Drops a source account on a model node, as the tree raises DragDrop over that node.</summary>
    Private Shared Sub dragToModel(ByVal frm As frmCYTEZA, ByVal strAccount As String, ByVal strTarget As String)
        ' Both lookups match exact node text. "Expense" therefore finds the model line and not the
        ' "Expenses" heading, and the same text can name an account in one tree and a line in the
        ' other.
        Dim oSource As TreeNode = findNode(frm.tvDataSource.Nodes, strAccount)
        Dim oTarget As TreeNode = findNode(frm.tvMapping.Nodes, strTarget)
        ' Scrolls and expands so the target lies in the visible tree before its Bounds are read.
        oTarget.EnsureVisible()
        ' Aims two pixels in from the node's left edge, halfway down it. The point is converted to
        ' screen coordinates because DragEventArgs carries X and Y in screen coordinates.
        Dim pt As Drawing.Point = frm.tvMapping.PointToScreen(New Drawing.Point(oTarget.Bounds.X + 2, oTarget.Bounds.Y + oTarget.Bounds.Height \ 2))
        ' No drag starts in the source tree here, so the form's private bFromSource flag is set
        ' directly before the drop.
        SetField(frm, "bFromSource", True)
        ' The DataObject wraps the source TreeNode. Key state is 0, and both the allowed and the
        ' chosen effect are Move.
        CallMethod(frm, "tvMapping_DragDrop", frm.tvMapping, New DragEventArgs(New DataObject(oSource), 0, pt.X, pt.Y, DragDropEffects.Move, DragDropEffects.Move))
    End Sub

    ''' <summary>
    ''' Depth-first search in collection order: a node is tested before its children, and the first
    ''' match wins. It returns Nothing when no node at any depth has the text.
    ''' </summary>
    Private Shared Function findNode(ByVal oNodes As TreeNodeCollection, ByVal strText As String) As TreeNode
        For Each oNode As TreeNode In oNodes
            If oNode.Text = strText Then Return oNode
            Dim oFound As TreeNode = findNode(oNode.Nodes, strText)
            If oFound IsNot Nothing Then Return oFound
        Next
        Return Nothing
    End Function

    ''' <summary>RowPk → StandardPk of the local mapping.</summary>
    Private Shared Function localMappings() As Dictionary(Of String, String)
        ' Reads the mapping table of the local temporary database. ToDictionary keys on RowPk, so
        ' a repeated RowPk would throw. In these tests a value of "0" marks an unmapped account.
        Return getDatabaseRecords("Select RowPk, StandardPk from CYTEZAMappingData", Global.ObraLio.My.MySettings.Default.dsTmpFile).Rows.Cast(Of DataRow).
            ToDictionary(Function(r) r("RowPk").ToString, Function(r) r("StandardPk").ToString)
    End Function

    Private Shared Function rows(ByVal strDsn As String, ByVal strSql As String) As List(Of String)
        ' Joins each row's values with "|" through ToString. A DBNull prints as an empty string,
        ' which is why an unmapped GLX account reads "GUID-ACME^A1|TestModel~1|0||".
        Return LicensedSession.Query(strDsn, strSql).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(o) o.ToString))).ToList
    End Function

    <Fact>
    Public Sub OpenMapperFromTheMainWindowStartsANewModelOnTheRepositoryModels()
        ' The session seeds TestModel, the company and its licence. The main window then opens the
        ' mapper through its own entry point.
        Dim oSession As LicensedSession = newSession()
        ' A stale mapping row is put in the local table before opening, so the final assertion can
        ' show the partner's mapper empties it.
        ExecuteSqlinTempDB("Insert into CYTEZAMappingData (SourcePk, RowPk, StandardPk) values ('OLD', 'R1', '0')")
        Dim oMain As MyMainForm = oSession.NewMainWindow()
        Dim oModels As New List(Of String), oSources As New List(Of String), strRepository As String = ""
        Using oWatcher As New DialogWatcher
            ' The handler runs when the mapper form appears. It copies what the combos and
            ' repository label show at that moment, while the form is still live.
            oWatcher.Handlers("frmCYTEZA") = Function(f)
                                                 Dim frm As frmCYTEZA = DirectCast(f, frmCYTEZA)
                                                 oModels.AddRange(DirectCast(frm.cboRollupDef.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) r("modelName").ToString))
                                                 oSources.AddRange(frm.cboSource.Items.Cast(Of String))
                                                 strRepository = frm.lblCloud.Text
                                                 Return False
                                             End Function
            ' Opens the mapper the way the main window does. The handler above collects the state
            ' during this call.
            CallMethod(oMain, "OpenCyteza", True)
        End Using
        Assert.Equal({"TestModel"}, oModels)
        Assert.Equal({"From a Partner site"}, oSources)
        ' "CYTDB" is the repository DSN name, the same name the seeded source definition uses.
        Assert.Equal("CYTDB", strRepository)
        ' a partner's mapper starts a new model: the local model tables are emptied
        Assert.Empty(localMappings())
    End Sub

    <Fact>
    Public Sub PartnerCompanyMappedByDragAndDropIsSavedToTheRepositoryAndTransformedIntoGlxAccounts()
        ' The mapping starts from a clean repository: no pointer, mapping or source row exists
        ' yet.
        Dim oSession As LicensedSession = newSession()
        Using oWatcher As New DialogWatcher
            Dim frm As frmCYTEZA = openAcme(oSession, oWatcher)
            ' the model tree holds the repository model; the source tree the company's unmapped profit and loss accounts
            Assert.Equal({"Assets", "Assets/Current Assets", "Assets/Current Assets/Bank", "Income", "Income/Revenue", "Expenses", "Expenses/Expense"}, NodePaths(frm.tvMapping.Nodes))
            ' Checking (Bank type) is missing because the default filter shows only Income
            ' Statement accounts. Sales and Rent appear with "number - name" texts.
            Assert.Equal({"4000 - Sales", "4000 - Sales/4010 - Online Sales", "6000 - Rent"}, NodePaths(frm.tvDataSource.Nodes))
            Assert.Equal("Acme Co", frm.lblMappingSourceName.Text)

            ' an account dropped on a model line takes its sub-accounts with it
            dragToModel(frm, "4000 - Sales", "Revenue")
            dragToModel(frm, "6000 - Rent", "Expense")
            Assert.Equal({"Income", "Income/Revenue", "Income/Revenue/4000 - Sales", "Income/Revenue/4010 - Online Sales", "Expenses", "Expenses/Expense", "Expenses/Expense/6000 - Rent"}, NodePaths(frm.tvMapping.Nodes))
            Assert.Equal("4000", localMappings()("A3"))

            ' The save handler is called directly with the save button as sender.
            CallMethod(frm, "btnSaveMappingFile_Click", frm.btnSaveMappingFile, EventArgs.Empty)
            Assert.Equal("Data saved... ", frm.Statusbar.Text)
            ' Dialogs other than the import dialog would mean a warning or error during the load,
            ' drag or save.
            Assert.Empty(oWatcher.Seen.Where(Function(s) Not s.StartsWith("FrmCYTEZAImport")))
            frm.Close()
        End Using
        ' The pointer ties model and version to the company. SourceType and SQLSourceName are both
        ' "COA" for a GLX chart of accounts, and Sourcepk is the company GUID.
        Assert.Equal({"TestModel|1|Standard|Acme Co|COA|COA|GUID-ACME"}, rows(oSession.CytezaDsn, "Select ModelName, ModelVersion, ModelSourceType, SourceName, SourceType, SQLSourceName, Sourcepk from ahapointers"))
        ' SourceName in the mapping data is SourceType^SQLSourceName, giving "COA^COA". The file
        ' source later gives "UserDefined^BooksCOA", and the partner SQL source "SRC^Ledger". A1,
        ' never dropped, is saved as 0.
        Assert.Equal({"A1|0", "A2|4000", "A3|4000", "A4|6000"}, rows(oSession.CytezaDsn, "Select RowPk, Standardpk from MappingData where ModelName = 'TestModel' and ModelVersion = 1 and SourceName = 'COA^COA' and Sourcepk = 'GUID-ACME' order by RowPk"))
        ' Saving registers the "COA" source definition in the repository once.
        Assert.Equal(1, LicensedSession.Query(oSession.CytezaDsn, "Select * from tblSourceSql where SQLSourceName = 'COA'").Rows.Count)
        ' the mapped chart of accounts in GLX: each account with its model line and rollups
        Assert.Equal({"GUID-ACME^A1|TestModel~1|0||", "GUID-ACME^A2|TestModel~1|4000|Revenue|Income", "GUID-ACME^A3|TestModel~1|4000|Revenue|Income", "GUID-ACME^A4|TestModel~1|6000|Expense|Expenses"},
                     rows(oSession.GlxDsn, "Select pk, Model, Standardpk, [Standard Name of category], standardRollup1 from Accounts order by pk"))
    End Sub

    ''' <summary>What saving Acme Co with TestModel version 1 leaves in the CYTEZA repository.</summary>
    Private Shared Sub seedSavedMapping(ByVal oSession As LicensedSession)
        ' Writes the rows the partner-site save leaves, without running the mapper. Tests that
        ' reopen or delete a saved model start from it.
        LicensedSession.Run(oSession.CytezaDsn, "Insert into ahapointers (ModelName, ModelVersion, ModelSourceType, SourceName, SourceType, SQLSourceName, Sourcepk) values ('TestModel', 1, 'Standard', 'Acme Co', 'COA', 'COA', @guid)", New SqlParameter("@guid", CompanyGuid))
        ' The source definition uses DSN CYTDB and the application's default SQL statements for
        ' the chart of accounts.
        LicensedSession.Run(oSession.CytezaDsn, "Insert into tblSourceSql (SQLSourceName, DSNName, SourceSQLStatement, SourcePKSqlStatement) values ('COA', 'CYTDB', @sql, @pksql)",
            New SqlParameter("@sql", Global.ObraLio.My.MySettings.Default.SourceSqlStatement), New SqlParameter("@pksql", Global.ObraLio.My.MySettings.Default.SourcePKSQLStatement))
        For Each strRow As String() In {New String() {"A1", "0"}, New String() {"A2", "4000"}, New String() {"A3", "4000"}, New String() {"A4", "6000"}}
            LicensedSession.Run(oSession.CytezaDsn, "Insert into MappingData (ModelName, ModelVersion, SourceName, Sourcepk, Standardpk, RowPk) values ('TestModel', 1, 'COA^COA', @guid, @pk, @row)",
                New SqlParameter("@guid", CompanyGuid), New SqlParameter("@pk", strRow(1)), New SqlParameter("@row", strRow(0)))
        Next
    End Sub

    <Fact>
    Public Sub ModelOpenedFromTheRepositoryKeepsItsMappingsAndMovesToTheNewModelVersion()
        Dim oSession As LicensedSession = newSession()
        seedSavedMapping(oSession)
        ' version 2 of the model replaces the expense line 6000 by 6100
        addModelVersion(oSession, 2, "6100", "Occupancy")
        ' A second company's pointer puts two rows in the selection dialog, so the user must
        ' choose.
        LicensedSession.Run(oSession.CytezaDsn, "Insert into ahapointers (ModelName, ModelVersion, ModelSourceType, SourceName, SourceType, SQLSourceName, Sourcepk) values ('TestModel', 1, 'Standard', 'Beta Ltd', 'COA', 'COA', 'GUID-BETA')")
        Using oWatcher As New DialogWatcher
            ' two models in the repository: the user picks Acme Co's
            oWatcher.InDialog(Of frmSelectValue)(Sub(f)
                                                     ' Picks the row whose sourcePk is the company GUID,
                                                     ' with the current cell on its LicenseGuid column,
                                                     ' before confirming.
                                                     f.dgGuid.CurrentCell = f.dgGuid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("sourcePk").Value) = CompanyGuid).Cells("LicenseGuid")
                                                     f.btnSelect.PerformClick()
                                                 End Sub)
            Dim frm As frmCYTEZA = openMapper(oSession)
            ' a model line that the repository holds without its active flag cannot be copied: the open stops with a message
            LicensedSession.Run(oSession.CytezaDsn, "Update RollupDef set Active = NULL where ModelVersion = 1 and Standardpk = '6000'")
            ' The handler is Public on the form, so it is called directly rather than by name.
            frm.OpenExistingModelFromCloudToolStripMenuItem_Click(frm.mnuOpenExistingModelFromCloud, EventArgs.Empty)
            Assert.Equal("Unexpected Error in: loadCYTEZAModelFromCloud", frm.Statusbar.Text)
            ' Restores every NULL flag to 1 so the second open can complete.
            LicensedSession.Run(oSession.CytezaDsn, "Update RollupDef set Active = 1 where Active is NULL")
            ' Clears the dialogs recorded so far, so the count below covers only the second open.
            oWatcher.Seen.Clear()
            frm.OpenExistingModelFromCloudToolStripMenuItem_Click(frm.mnuOpenExistingModelFromCloud, EventArgs.Empty)
            ' Opening a mapping saved on version 1 while version 2 exists raises the model change
            ' message.
            Assert.True(oWatcher.SawText("A Model Change has been detected"))
            Assert.Equal("Acme Co", frm.lblMappingSourceName.Text)
            ' The label reads "model.rdef - Version: n", here with the new version 2.
            Assert.Equal("TestModel.rdef - Version: 2", frm.lblRollupDefName.Text)
            ' the saved mappings come back on the new version; the account of the dropped line is unmapped again
            Assert.Equal({"Income", "Income/Revenue", "Income/Revenue/4000 - Sales", "Income/Revenue/4010 - Online Sales", "Expenses", "Expenses/Occupancy"}, NodePaths(frm.tvMapping.Nodes))
            Assert.Equal({"6000 - Rent"}, NodePaths(frm.tvDataSource.Nodes))
            Assert.Equal("0", localMappings()("A4"))
            ' Besides the selection dialog, exactly one dialog appears: the model change message.
            Assert.Equal(1, oWatcher.Seen.Where(Function(s) Not s.StartsWith("frmSelectValue")).Count)
            ' saving stores the mapping under the new version
            CallMethod(frm, "btnSaveMappingFile_Click", frm.btnSaveMappingFile, EventArgs.Empty)
            frm.Close()
        End Using
        ' Under version 2 the saved mappings keep A2 and A3 on 4000 and write A4 as 0.
        Assert.Equal({"A1|0", "A2|4000", "A3|4000", "A4|0"}, rows(oSession.CytezaDsn, "Select RowPk, Standardpk from MappingData where ModelVersion = 2 order by RowPk"))
        ' The version 1 pointer is kept and a version 2 pointer is added for the same company.
        Assert.Equal({"TestModel|1", "TestModel|2"}, rows(oSession.CytezaDsn, "Select ModelName, ModelVersion from ahapointers where Sourcepk = 'GUID-ACME' order by ModelVersion"))
    End Sub

    ''' <summary>Runs an Edit menu item of the mapper, confirming its question.</summary>
    Private Shared Sub runConfirmed(ByVal frm As frmCYTEZA, ByVal oWatcher As DialogWatcher, ByVal strHandler As String)
        ' The answer is registered before the handler runs, because the handler asks its reset
        ' question during the call. The form itself is passed as sender.
        oWatcher.Answers("This will reset any work") = "Yes"
        CallMethod(frm, strHandler, frm, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub AutoMapByNumberCategoryTaxLineAndParentThenFindAndUnmapAll()
        ' Each auto-map below starts from the mapping left by the one before. The assertions show
        ' every run resets all accounts first.
        Dim oSession As LicensedSession = newSession()
        Using oWatcher As New DialogWatcher
            Dim frm As frmCYTEZA = openAcme(oSession, oWatcher)
            ' by account number, within the model filter shown (Income Statement): the bank account stays unmapped
            Assert.Equal("Income Statement", frm.cboFilter.Text)
            runConfirmed(frm, oWatcher, "ByAccountNumberToolStripMenuItem_Click")
            Assert.Equal({"A1=0", "A2=4000", "A3=0", "A4=6000"}, localMappings().OrderBy(Function(p) p.Key).Select(Function(p) p.Key & "=" & p.Value))
            ' Only the account left unmapped within the filter remains in the source tree.
            Assert.Equal({"4010 - Online Sales"}, NodePaths(frm.tvDataSource.Nodes))

            ' by category: the account type names the model line (each run shows the default filter again)
            frm.cboFilter.Text = "None"
            runConfirmed(frm, oWatcher, "ByAccountTypeToolStripMenuItem_Click")
            Assert.Equal({"A1=1000", "A2=0", "A3=0", "A4=6000"}, localMappings().OrderBy(Function(p) p.Key).Select(Function(p) p.Key & "=" & p.Value))
            ' a source account type chosen matches only accounts of that type
            frm.cboFilter.Text = "None"
            ' With the source filter on "Expense", only A4 can match. A1, mapped by the previous
            ' run, goes back to 0.
            frm.cboSourceFilter.Text = "Expense"
            runConfirmed(frm, oWatcher, "ByAccountTypeToolStripMenuItem_Click")
            Assert.Equal({"A1=0", "A2=0", "A3=0", "A4=6000"}, localMappings().OrderBy(Function(p) p.Key).Select(Function(p) p.Key & "=" & p.Value))
            ' Restores the source filter so the next runs see every account type again.
            frm.cboSourceFilter.Text = "No Filter"

            ' by tax line: the line's alternate mapping; an account without a tax line stays unmapped, also beside a line without one
            ExecuteSqlinTempDB("Update tblAccounts set TaxLineInfoRetTaxLineName = 'Rent expense' where AccountListID = 'A4'")
            frm.cboFilter.Text = "None"
            ' A1, A2 and A3 have no tax line and stay 0. That includes A1, even though Bank's line
            ' has an empty alternate mapping.
            runConfirmed(frm, oWatcher, "ByTaxLineToolStripMenuItem_Click")
            Assert.Equal({"A1=0", "A2=0", "A3=0", "A4=6000"}, localMappings().OrderBy(Function(p) p.Key).Select(Function(p) p.Key & "=" & p.Value))

            ' by parent: the parent's account number (the account's own at the top) against the alternate mapping; an account without a number stays unmapped
            ExecuteSqlinTempDB("Update tblAccounts set AccountNumber = '' where AccountListID = 'A1'")
            frm.cboFilter.Text = "None"
            ' A2 is at the top and uses its own number 4000; A3 uses its parent A2's 4000. Both
            ' match Revenue's alternate "4000". A4's 6000 does not equal "Rent expense", so it
            ' gets 0.
            runConfirmed(frm, oWatcher, "ByParentToolStripMenuItem_Click")
            Assert.Equal({"A1=0", "A2=4000", "A3=4000", "A4=0"}, localMappings().OrderBy(Function(p) p.Key).Select(Function(p) p.Key & "=" & p.Value))
            ' Only account nodes have " - " in their text, so this lists just the accounts placed
            ' under model lines.
            Assert.Equal({"Income/Revenue/4000 - Sales", "Income/Revenue/4010 - Online Sales"}, NodePaths(frm.tvMapping.Nodes).Where(Function(s) s.Contains(" - ")))

            ' find highlights the model nodes whose text holds the words
            oWatcher.InputText("sales")
            CallMethod(frm, "FindToolStripMenuItem_Click", frm, EventArgs.Empty)
            ' The search "sales" matches "Online Sales" regardless of case, and the matched node
            ' turns SkyBlue.
            Assert.Equal(Drawing.Color.SkyBlue, findNode(frm.tvMapping.Nodes, "4010 - Online Sales").BackColor)
            ' Revenue does not contain the word, so it keeps the white background.
            Assert.Equal(Drawing.Color.White, findNode(frm.tvMapping.Nodes, "Revenue").BackColor)

            ' unmap all returns every account to the source tree (shown under the default filter)
            frm.cboFilter.Text = "None"
            ' The model filter is reset first, so the source tree after the unmap shows the
            ' default filter.
            runConfirmed(frm, oWatcher, "UnmapAllAccountsToolStripMenuItem_Click")
            Assert.True(localMappings().Values.All(Function(s) s = "0"))
            ' Under the Income Statement filter, every profit-and-loss account is back in the
            ' source tree and Checking stays hidden.
            Assert.Equal({"4000 - Sales", "4000 - Sales/4010 - Online Sales", "6000 - Rent"}, NodePaths(frm.tvDataSource.Nodes))
            Assert.Empty(oWatcher.Seen.Where(Function(s) s.StartsWith("ErrorMessage")))
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub DeleteReportingModelRemovesTheTickedPointerItsMappingsAndItsGlxAccounts()
        ' Two companies share TestModel version 1. Only the first one's rows should go.
        Dim oSession As LicensedSession = newSession()
        seedSavedMapping(oSession)
        For Each strGuid As String In {CompanyGuid, "GUID-BETA"}
            ' Each company gets a GLX account keyed GUID^A2 on TestModel~1, so the delete's reach
            ' into GLX can be checked per company.
            LicensedSession.Run(oSession.GlxDsn, "Insert into Accounts (pk, Model, ActiveFileGUID, AccountListID, Standardpk) values (@pk, 'TestModel~1', @guid, 'A2', '4000')", New SqlParameter("@pk", strGuid & "^A2"), New SqlParameter("@guid", strGuid))
        Next
        LicensedSession.Run(oSession.CytezaDsn, "Insert into ahapointers (ModelName, ModelVersion, ModelSourceType, SourceName, SourceType, SQLSourceName, Sourcepk) values ('TestModel', 1, 'Standard', 'Beta Ltd', 'COA', 'COA', 'GUID-BETA')")
        LicensedSession.Run(oSession.CytezaDsn, "Insert into MappingData (ModelName, ModelVersion, SourceName, Sourcepk, Standardpk, RowPk) values ('TestModel', 1, 'COA^COA', 'GUID-BETA', '4000', 'A2')")
        Dim oListed As New List(Of String), strStatus As String = ""
        Using oWatcher As New DialogWatcher
            ' Registers the confirmation answer before the delete dialog runs its question.
            oWatcher.Answers("All data associated with these mappings will be permantly deleted") = "Yes"
            oWatcher.InDialog(Of frmCYTEZADeleteReportingModel)(
                Sub(frmDelete)
                    For Each oRow As DataGridViewRow In frmDelete.dgModels.Rows
                        oListed.Add(oRow.Cells("SourceName").Value & "|" & oRow.Cells("ModelName").Value & "|" & oRow.Cells("ModelVersion").Value)
                        ' Ticks only the row of the company GUID. The second company's row stays
                        ' unticked.
                        oRow.Cells("chkDelete").Value = (oRow.Cells("SourcePk").Value = CompanyGuid)
                    Next
                    frmDelete.btnDelete.PerformClick()
                    ' The status is read before the dialog closes, while the label still holds the
                    ' delete's result.
                    strStatus = frmDelete.Statusbar.Text
                    frmDelete.Close()
                End Sub)
            Dim frm As frmCYTEZA = openMapper(oSession)
            ' The menu item must be available to this partner session. The customer session later
            ' shows it unavailable.
            Assert.True(frm.DeleteReportingModelToolStripMenuItem.Available)
            CallMethod(frm, "DeleteReportingModelToolStripMenuItem_Click", frm, EventArgs.Empty)
            frm.Close()
        End Using
        ' The dialog lists one row per pointer: the seeded company's and the second company's.
        Assert.Equal({"Acme Co|TestModel|1", "Beta Ltd|TestModel|1"}, oListed)
        Assert.Equal("Reporting Models Deleted", strStatus)
        Assert.Equal({"GUID-BETA"}, rows(oSession.CytezaDsn, "Select Sourcepk from ahapointers"))
        Assert.Equal({"GUID-BETA"}, rows(oSession.CytezaDsn, "Select distinct Sourcepk from MappingData"))
        ' The company's GLX accounts go with its pointer, and the second company's account stays.
        Assert.Equal({"GUID-BETA"}, rows(oSession.GlxDsn, "Select ActiveFileGUID from Accounts"))
    End Sub

    ''' <summary>A partner's source server (DSN LEDGERDB) holding a general ledger's companies and accounts.</summary>
    Private Shared Function newSourceServer(ByVal oSession As LicensedSession) As String
        ' The source database gets a fresh name. Its connection details are registered in the
        ' licence database as DSN LEDGERDB for this partner.
        Dim strDb As String = NewSqlDatabaseName("src")
        ' The password is stored through SecurityManagement.EncryptData, and istrusted is 0, so
        ' the stored user and password are used to connect.
        LicensedSession.Run(oSession.LicenseDsn, "Insert into SQLServers (DSNName, ServerName, Port, DefaultDatabase, ServerType, OEMType, UserName, pword, PartnerId, ServerDestination, istrusted, ShowAsDestination) " &
            "values ('LEDGERDB', '127.0.0.1', @port, @db, 'PROD', 'SRC', 'tester', @pword, @partner, 'SQL', 0, 1)",
            New SqlParameter("@port", CStr(SqlServerPort)), New SqlParameter("@db", strDb), New SqlParameter("@pword", New SecurityManagement().EncryptData("tester")), New SqlParameter("@partner", LicensedSession.PartnerId))
        Dim strDsn As String = SqlConnectionString(strDb)
        ' Column names differ from the ones the mapper reads. The source SQL below aliases them.
        LicensedSession.Run(strDsn, "Create table ledger (company nvarchar(20), acct nvarchar(20), parent nvarchar(20), title nvarchar(100), section nvarchar(50), kind nvarchar(50), isactive bit, amount decimal(18,2))")
        ' Company L-1 has three accounts. 410 has parent 400, and 100 is on the balance sheet, so
        ' the income statement filter shows only Fees and Late fees.
        LicensedSession.Run(strDsn, "Insert into ledger values ('L-1', '100', '', 'Cash on hand', 'Balance Sheet', 'Bank', 1, 25), ('L-1', '400', '', 'Fees', 'Income Statement', 'Income', 1, 90), ('L-1', '410', '400', 'Late fees', 'Income Statement', 'Income', 1, 5)")
        ' Licenses L-1 under the name the key SQL returns, "Ledger One".
        oSession.AddLicence("L-1", "16", "Ledger One", "U")
        Return strDsn
    End Function

    <Fact>
    Public Sub SourceDefinedInManageCytezaSourceIsMappedFromThePartnerSite()
        ' The partner source server is added to the usual session before the main window opens.
        Dim oSession As LicensedSession = newSession()
        newSourceServer(oSession)
        Dim oMain As MyMainForm = oSession.NewMainWindow()
        Dim oSamples As New List(Of String), strPkStatus As String = "", strStatus As String = ""
        Using oWatcher As New DialogWatcher
            oWatcher.InDialog(Of FrmCYTEZASource)(
                Sub(frmSource)
                    frmSource.cbODBCName.SelectedItem = "LEDGERDB"
                    frmSource.txtSQLSourceName.Text = "Ledger"
                    ' The aliases give the column names the mapper reads: SourcePk, RowPk,
                    ' RowPkParent, Description, ModelFilter, AccountNbr, AccountType, Active and
                    ' Balance.
                    frmSource.txtSourceSql.Text = "select company as SourcePk, acct as RowPk, parent as RowPkParent, title as Description, section as ModelFilter, acct as AccountNbr, kind as AccountType, isactive as Active, amount as Balance from ledger"
                    ' The key SQL returns each company's key, its display name and a customer id
                    ' column.
                    frmSource.txtSourcePkSql.Text = "select distinct company as sourcepk, 'Ledger One' as CompanyName, 0 as PCCustomerID from ledger"
                    ' The three buttons run in order: show sample data, check the key SQL, save.
                    ' Each status is read right after its click.
                    frmSource.btnGetFieldName.PerformClick()
                    ' The new-row placeholder is skipped. Balances show with two decimals, as the
                    ' decimal(18,2) column holds them.
                    oSamples.AddRange(frmSource.dgSampleData.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells("RowPk").Value) & "|" & CStr(r.Cells("Description").Value) & "|" & CStr(r.Cells("Balance").Value)))
                    frmSource.btnVerifyPkSql.PerformClick()
                    strPkStatus = frmSource.Statusbar.Text
                    frmSource.btnSave.PerformClick()
                    strStatus = frmSource.Statusbar.Text
                    frmSource.Close()
                End Sub)
            ' Opens Manage Cyteza Source from the main window menu. The handler registered above
            ' fills and saves the definition.
            CallMethod(oMain, "ManageCytezaSourceToolStripMenuItem1_Click", oMain, EventArgs.Empty)
            Assert.Equal({"100|Cash on hand|25.00", "400|Fees|90.00", "410|Late fees|5.00"}, oSamples)
            Assert.Equal("SQL Statement for PK Validated", strPkStatus)
            Assert.Equal("Data Source Saved", strStatus)
            ' The saved definition is stored under the DSN name LEDGERDB, with no connection
            ' string.
            Assert.Equal({"Ledger|LEDGERDB"}, rows(oSession.CytezaDsn, "Select SQLSourceName, DSNName from tblSourceSql"))

            ' the mapper offers the new source on the partner site and loads the company's accounts
            oWatcher.InDialog(Of FrmCYTEZAImport)(
                Sub(frmImport)
                    ' Selects the newly saved source by its SQL source name before importing.
                    frmImport.cboPartnerDatabase.Text = "Ledger"
                    frmImport.BtnImport.PerformClick()
                End Sub)
            Dim frm As frmCYTEZA = openMapper(oSession)
            pickModel(frm, "TestModel")
            pickSource(frm, "From a Partner site")
            Assert.Equal("Ledger One", frm.lblMappingSourceName.Text)
            ' Accounts from this source show their Description only, with no number prefix. Cash
            ' on hand (Balance Sheet) is filtered out.
            Assert.Equal({"Fees", "Fees/Late fees"}, NodePaths(frm.tvDataSource.Nodes))
            dragToModel(frm, "Fees", "Revenue")
            CallMethod(frm, "btnSaveMappingFile_Click", frm.btnSaveMappingFile, EventArgs.Empty)
            Assert.Equal("Data saved... ", frm.Statusbar.Text)
            frm.Close()
        End Using
        ' The pointer names the company as the key SQL returns it and uses SQLSourceName "Ledger".
        ' Sourcepk is L-1.
        Assert.Equal({"TestModel|Ledger One|SRC|Ledger|L-1"}, rows(oSession.CytezaDsn, "Select ModelName, SourceName, SourceType, SQLSourceName, Sourcepk from ahapointers"))
        Assert.Equal({"100|0", "400|4000", "410|4000"}, rows(oSession.CytezaDsn, "Select RowPk, Standardpk from MappingData where SourceName = 'SRC^Ledger' and Sourcepk = 'L-1' order by RowPk"))
    End Sub

    ''' <summary>
    ''' Writes the eight-column header, then the given lines. The model name is later taken from the
    ''' file name, so "Retail.csv" gives "Retail".
    ''' </summary>
    Private Shared Function writeCsv(ByVal strName As String, ParamArray strLines As String()) As String
        Dim strPath As String = Path.Combine(NewTempDir(), strName)
        File.WriteAllLines(strPath, {"StandardPk,StandardName,ModelFilter,AlternateMapping,StandardRollup1,StandardRollup2,StandardRollup3,Active"}.Concat(strLines))
        Return strPath
    End Function

    <Fact>
    Public Sub ModelDefinitionImportedFromCsvIsSavedToTheRepositoryAndReopenedForANewVersion()
        ' The partner session makes the model editor save to the repository.
        Dim oSession As LicensedSession = newSession()
        ' The 4000 line leaves Active empty, and the 6000 line has False. The saved rows show
        ' empty read as True.
        Dim strCsv As String = writeCsv("Retail.csv", "1000,Cash,Balance Sheet,,Assets,Current Assets,,True", "4000,Sales,Income Statement,4000,Income,,,", "6000,Rent,Income Statement,,Expenses,Operating,,False")
        Using oWatcher As New DialogWatcher
            Dim frm As New frmCYTEZAModel(True, oSession.PartnerSettings)
            frm.Show()
            oWatcher.PickFile(strCsv)
            CallMethod(frm, "FromCSVFileToolStripMenuItem_Click", frm, EventArgs.Empty)
            Assert.Equal("Retail", frm.txtModelName.Text)
            ' The tree nests rollup 1, then rollup 2 when one is given, then the line name. Cash
            ' sits two levels down, and Sales one.
            Assert.Equal({"Assets", "Assets/Current Assets", "Assets/Current Assets/Cash", "Income", "Income/Sales", "Expenses", "Expenses/Operating", "Expenses/Operating/Rent"}, NodePaths(frm.tvMapping.Nodes))
            Assert.Equal("Save to Repository", frm.btnSave.Text)
            frm.btnSave.PerformClick()
            Assert.Equal("Model saved to repository", frm.Statusbar.Text)
            ' the reserved line for unmapped accounts is added
            Assert.Equal({"0|Unmapped|None|True", "1000|Cash|Balance Sheet|True", "4000|Sales|Income Statement|True", "6000|Rent|Income Statement|False"},
                         rows(oSession.CytezaDsn, "Select Standardpk, StandardName, Modelfilter, Active from RollupDef where ModelName = 'Retail' and ModelVersion = 1 order by Standardpk"))

            ' reopened from the repository (two models there: the user picks one) and saved as a new version
            oWatcher.InDialog(Of frmSelectValue)(
                Sub(frmSelect)
                    ' The repository now holds TestModel and Retail. The row whose LicenseGuid
                    ' cell is "Retail" is chosen.
                    frmSelect.dgGuid.CurrentCell = frmSelect.dgGuid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("LicenseGuid").Value) = "Retail").Cells("LicenseGuid")
                    frmSelect.btnSelect.PerformClick()
                End Sub)
            CallMethod(frm, "LoadFileToolStripMenuItem_Click", frm, EventArgs.Empty)
            Assert.DoesNotContain(oWatcher.Seen, Function(s) s.StartsWith("ErrorMessage"))
            Assert.Equal("Retail", frm.txtModelName.Text)
            Assert.Equal("1", frm.lblModelVersion.Text)
            Assert.Contains("Assets/Current Assets/Cash", NodePaths(frm.tvMapping.Nodes))
            ' Registers the answer to the version question that checking chkVersion and saving
            ' raise.
            oWatcher.Answers("This will update the model version") = "Yes"
            frm.chkVersion.Checked = True
            frm.btnSave.PerformClick()
            ' The label moves to version 2 after the save.
            Assert.Equal("2", frm.lblModelVersion.Text)
            frm.Close()
        End Using
        ' Version 2 gets the same four rows, the reserved line included.
        Assert.Equal(4, LicensedSession.Query(oSession.CytezaDsn, "Select * from RollupDef where ModelName = 'Retail' and ModelVersion = 2").Rows.Count)
        ' the version it was opened from stays in the repository
        Assert.Equal(4, LicensedSession.Query(oSession.CytezaDsn, "Select * from RollupDef where ModelName = 'Retail' and ModelVersion = 1").Rows.Count)
    End Sub

    <Fact>
    Public Sub ModelDefinitionCsvWithFaultsShowsItsLoadErrorsAndLoadsNothing()
        Dim oSession As LicensedSession = newSession()
        Dim strCsv As String = writeCsv("Faulty.csv", "1000,Cash,Balance Sheet,,Assets,,,True", "1000,Cash again,Balance Sheet,,Assets,,,True", "2000,Loans,Cash Flow,,Liabilities,,,True", "3000,Equity,Balance Sheet,,Capital,Assets,,True", "5000,Other,Balance Sheet,,Other,,,maybe")
        Dim oErrors As New List(Of String)
        Using oWatcher As New DialogWatcher
            oWatcher.InDialog(Of frmShowLoadErrors)(
                Sub(frmErrors)
                    ' The errors dialog's grid is found by type among all its controls, and the
                    ' first grid is read.
                    Dim dg As DataGridView = DialogWatcher.allControls(frmErrors).OfType(Of DataGridView).First
                    oErrors.AddRange(dg.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells("RowPk").Value) & "|" & CStr(r.Cells("errorMsg").Value)))
                    frmErrors.Close()
                End Sub)
            Dim frm As New frmCYTEZAModel(True, oSession.PartnerSettings)
            frm.Show()
            oWatcher.PickFile(strCsv)
            CallMethod(frm, "FromCSVFileToolStripMenuItem_Click", frm, EventArgs.Empty)
            ' No model is taken from a file with errors: the name stays at the editor's default
            ' and the tree stays empty.
            Assert.Equal("myModelDefinition", frm.txtModelName.Text)
            Assert.Empty(frm.tvMapping.Nodes)
            frm.Close()
        End Using
        Assert.Equal({"Line 3 - 1000|Looks like a duplicate record", "Line 4 - 2000|Invalid Model Filter Entered", "Line 6 - 5000|Invalid value for Active Field", "3000|Level 2 Rollup name duplicated be in Level 1"}, oErrors)

        ' a file without the eight columns is refused as a whole
        Using oWatcher As New DialogWatcher
            Dim frm As New frmCYTEZAModel(True, oSession.PartnerSettings)
            frm.Show()
            Dim strShort As String = Path.Combine(NewTempDir(), "Short.csv")
            ' A single three-column line, without a header, is rejected before any row is checked.
            File.WriteAllLines(strShort, {"1000,Cash,Balance Sheet"})
            oWatcher.PickFile(strShort)
            CallMethod(frm, "FromCSVFileToolStripMenuItem_Click", frm, EventArgs.Empty)
            Assert.Equal("Invalid File Format - File should contain 8 columns", frm.Statusbar.Text)
            ' Besides the status text, a message tells the user the file needs eight columns.
            Assert.True(oWatcher.SawText("File should consist of 8 columns"))
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub DeleteModelRdefsRemovesTheTickedModelFromBothRepositories()
        ' TestModel version 1 comes from the seeded save. Retail is added beside it.
        Dim oSession As LicensedSession = newSession()
        seedSavedMapping(oSession)
        ' Retail has two versions, both of which the delete must remove.
        LicensedSession.Run(oSession.CytezaDsn, "Insert into RollupDef (ModelName, ModelVersion, Standardpk, StandardName, Active) values ('Retail', 1, '4000', 'Sales', 1), ('Retail', 2, '4000', 'Sales', 1)")
        ' Retail version 2 also has a mapping and a pointer for the company, so the delete has to
        ' clear those tables too.
        LicensedSession.Run(oSession.CytezaDsn, "Insert into MappingData (ModelName, ModelVersion, SourceName, Sourcepk, Standardpk, RowPk) values ('Retail', 2, 'COA^COA', @guid, '4000', 'A2')", New SqlParameter("@guid", CompanyGuid))
        LicensedSession.Run(oSession.CytezaDsn, "Insert into ahapointers (ModelName, ModelVersion, ModelSourceType, SourceName, SourceType, SQLSourceName, Sourcepk) values ('Retail', 2, 'Standard', 'Acme Co', 'COA', 'COA', @guid)", New SqlParameter("@guid", CompanyGuid))
        ' The company gets one GLX account per model under the same pk, told apart by the Model
        ' column.
        For Each strModel As String In {"TestModel~1", "Retail~2"}
            LicensedSession.Run(oSession.GlxDsn, "Insert into Accounts (pk, Model, ActiveFileGUID, AccountListID, Standardpk) values ('GUID-ACME^A2', @model, @guid, 'A2', '4000')", New SqlParameter("@model", strModel), New SqlParameter("@guid", CompanyGuid))
        Next
        Dim oListed As New List(Of String), strStatus As String = ""
        Using oWatcher As New DialogWatcher
            ' The second confirmation requires typing "yes" before confirming.
            oWatcher.InDialog(Of frmVerifyYesNo)(Sub(frmVerify)
                                                     frmVerify.txtVerify.Text = "yes"
                                                     frmVerify.btnConfirm.PerformClick()
                                                 End Sub)
            oWatcher.InDialog(Of frmCYTEZADeleteModelRdefs)(
                Sub(frmDelete)
                    For Each oRow As DataGridViewRow In frmDelete.dgModelRdefs.Rows
                        ' SourceCnt counts companies per model. Retail has one row in the list,
                        ' even though it has two versions.
                        oListed.Add(CStr(oRow.Cells("ModelName").Value) & "|" & CStr(oRow.Cells("SourceCnt").Value))
                        ' Ticks only the Retail row.
                        oRow.Cells("chkDelete").Value = (CStr(oRow.Cells("ModelName").Value) = "Retail")
                    Next
                    frmDelete.btnDelete.PerformClick()
                    strStatus = frmDelete.Statusbar.Text
                    frmDelete.Close()
                End Sub)
            Dim frm As New frmCYTEZAModel(True, oSession.PartnerSettings)
            frm.Show()
            Assert.True(frm.DeleteModelRdefsToolStripMenuItem.Available)
            CallMethod(frm, "DeleteModelRdefsToolStripMenuItem_Click", frm, EventArgs.Empty)
            frm.Close()
        End Using
        Assert.Equal({"Retail|1", "TestModel|1"}, oListed)
        Assert.Equal("Model Deleted... ", strStatus)
        ' Retail's model lines go for both versions.
        Assert.Equal({"TestModel"}, rows(oSession.CytezaDsn, "Select distinct ModelName from RollupDef"))
        Assert.Equal({"TestModel"}, rows(oSession.CytezaDsn, "Select distinct ModelName from MappingData"))
        Assert.Equal({"TestModel"}, rows(oSession.CytezaDsn, "Select distinct ModelName from ahapointers"))
        ' GLX accounts of Retail~2 go, and those of TestModel~1 stay.
        Assert.Equal({"TestModel~1"}, rows(oSession.GlxDsn, "Select Model from Accounts"))
    End Sub

    <Fact>
    Public Sub CytezaOnlyModelDefinitionIsSavedAsAnRdefFileAndReadBack()
        ' The CYTEZA-only session makes the model editor save to a file in the directory set by
        ' newSession.
        Dim oSession As LicensedSession = newSession(bCytezaOnly:=True)
        Dim strDir As String = GetSysParm("CYTEZA File-Directory", "MACHINE")
        ' Revenue's alternate mapping is set here, so the file can be seen to carry it.
        Dim strCsv As String = writeCsv("Bakery.csv", "1000,Cash,Balance Sheet,,Assets,,,True", "4000,Revenue,Income Statement,Gross receipts or sales,Income,,,True")
        Using oWatcher As New DialogWatcher
            Dim frm As New frmCYTEZAModel(True, oSession.PartnerSettings)
            frm.Show()
            oWatcher.PickFile(strCsv)
            CallMethod(frm, "FromCSVFileToolStripMenuItem_Click", frm, EventArgs.Empty)
            Assert.Equal("Save to File", frm.btnSave.Text)
            frm.btnSave.PerformClick()
            frm.Close()
        End Using
        ' The file is named after the model, with the .rdef extension, in the CYTEZA file
        ' directory.
        Dim xRdef As XDocument = XDocument.Load(Path.Combine(strDir, "Bakery.rdef"))
        Dim ns As XNamespace = "VistaDB"
        Assert.Equal("_x002E_vdb4", xRdef.Root.Name.LocalName)
        ' The model data element holds name, version, file name and source type, in that order.
        Assert.Equal({"Bakery|1|Bakery.rdef|Standard"}, xRdef.Root.Elements(ns + "CYTEZAModelData").Select(Function(x) String.Join("|", x.Elements.Select(Function(c) c.Value))))
        Assert.Equal({"1000|Cash|Balance Sheet||Assets|1", "4000|Revenue|Income Statement|Gross receipts or sales|Income|1", "0|Unmapped|None||Unmapped Accounts|1"},
                     xRdef.Root.Elements(ns + "CYTEZARollupDef").Select(Function(x) String.Join("|", {"StandardPk", "StandardName", "ModelFilter", "AlternateMapping", "Standard-Rollup-1", "ActiveFlag"}.Select(Function(c) x.Element(ns + c).Value))))

        ' the file reads back into the editor
        Using oWatcher As New DialogWatcher
            Dim frm As New frmCYTEZAModel(True, oSession.PartnerSettings)
            frm.Show()
            oWatcher.PickFile(Path.Combine(strDir, "Bakery.rdef"))
            CallMethod(frm, "FromRdefFileToolStripMenuItem_Click", frm, EventArgs.Empty)
            Assert.Equal("Bakery", frm.txtModelName.Text)
            ' Reading the file back rebuilds the tree with the reserved line under its own rollup.
            Assert.Equal({"Assets", "Assets/Cash", "Income", "Income/Revenue", "Unmapped Accounts", "Unmapped Accounts/Unmapped"}, NodePaths(frm.tvMapping.Nodes))
            frm.Close()
        End Using
    End Sub

    ''' <summary>A reporting model file as the model editor writes it.</summary>
    Private Shared Function writeRdef(ByVal strDir As String, ByVal strModel As String, ByVal iVersion As Integer, ParamArray strLines As String()) As String
        ' Each line is "pk,name,filter,rollup1". The alternate mapping and rollups 2 and 3 are
        ' left empty, and every line is active.
        Dim ns As XNamespace = "VistaDB"
        Dim xRoot As New XElement(ns + "_x002E_vdb4", New XElement(ns + "CYTEZAModelData", New XElement(ns + "ModelName", strModel), New XElement(ns + "ModelVersion", iVersion),
                                                                        New XElement(ns + "SourceFile", strModel & ".rdef"), New XElement(ns + "SourceType", "Standard")))
        For Each strLine As String In strLines
            Dim strField As String() = strLine.Split(","c)
            xRoot.Add(New XElement(ns + "CYTEZARollupDef", New XElement(ns + "ModelName", strModel), New XElement(ns + "ModelVersion", iVersion), New XElement(ns + "StandardPk", strField(0)),
                                   New XElement(ns + "StandardName", strField(1)), New XElement(ns + "ModelFilter", strField(2)), New XElement(ns + "AlternateMapping", ""),
                                   New XElement(ns + "Standard-Rollup-1", strField(3)), New XElement(ns + "Standard-Rollup-2", ""), New XElement(ns + "Standard-Rollup-3", ""), New XElement(ns + "ActiveFlag", 1)))
        Next
        ' Version 1 is written as name.rdef, and any later version gets a suffix: Bakery at
        ' version 2 gives "Bakery-v2.rdef".
        Dim strPath As String = Path.Combine(strDir, strModel & If(iVersion > 1, "-v" & iVersion, "") & ".rdef")
        xRoot.Save(strPath)
        Return strPath
    End Function

    ''' <summary>Accounts of the QQube stand-in's companies (DSN QQubeFinancials), with the columns a mapping source returns.</summary>
    Private Const QQubeAccountsSql As String = "select a.LinkToCompanyID as SourcePk, a.LinkToAccountID as RowPk, a.LinkToParentAccountID as RowPkParent, a.AccountFullName as Description, " &
        "case when a.AccountType in ('Income', 'Expense', 'Cost of Goods Sold') then 'Income Statement' else 'Balance Sheet' end as ModelFilter, a.AccountNumber as AccountNbr, " &
        "a.AccountType, a.AccountIsActive as Active, a.AccountIsActive as isActive, a.AccountBalance as Balance from QQubeUser.vl_Account a"

    ''' <summary>A source definition file as Manage Cyteza Source saves one, read over the QQube stand-in's ODBC DSN.</summary>
    Private Shared Function writeSrc(ByVal strDir As String, Optional ByVal strName As String = "BooksCOA", Optional ByVal strSql As String = QQubeAccountsSql,
                                     Optional ByVal strPkSql As String = "select c.LinkToCompanyID as SourcePk, c.CompanyName, '' as PCCustomerid from QQubeUser.vd_Company c") As String
        ' The source file is written as a data set with one definition whose source type is
        ' "UserDefined".
        Dim ns As XNamespace = "VistaDB"
        Dim strPath As String = Path.Combine(strDir, strName & ".src")
        ' VB cannot begin a statement with New, so Call is used to build and save the element in
        ' one statement.
        Call New XElement(ns + "NewDataSet", New XElement(ns + "CYTEZADataSource", New XElement(ns + "SQLSourceName", strName), New XElement(ns + "DSNName", "QQubeFinancials"),
            New XElement(ns + "SourceSql", strSql), New XElement(ns + "SourcePkSql", strPkSql), New XElement(ns + "SourceType", "UserDefined"))).Save(strPath)
        Return strPath
    End Function

    ''' <summary>Answers the company list by picking the company named.</summary>
    Friend Shared Sub pickCompany(ByVal oWatcher As DialogWatcher, ByVal strCompany As String)
        ' Registers the answer before the company list opens. It sets the current cell on the row
        ' whose companyName matches, then clicks Select.
        oWatcher.InDialog(Of frmCYTEZAGuidSelect)(
            Sub(frmSelect)
                frmSelect.dgGuid.CurrentCell = frmSelect.dgGuid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("companyName").Value) = strCompany).Cells("companyName")
                frmSelect.btnSelect.PerformClick()
            End Sub)
    End Sub

    ''' <summary>A CYTEZA-only mapper with the Bakery model file picked and Harbor Point Bakery loaded from the source file.</summary>
    Private Shared Function openBakery(ByVal oSession As LicensedSession, ByVal oWatcher As DialogWatcher) As frmCYTEZA
        ' The model file is written before the mapper opens, so it can be picked in the model
        ' combo.
        Dim strDir As String = GetSysParm("CYTEZA File-Directory", "MACHINE")
        writeRdef(strDir, "Bakery", 1, "1000,Cash,Balance Sheet,Assets", "4000,Revenue,Income Statement,Income", "6000,Utilities,Income Statement,Expenses")
        Dim frm As frmCYTEZA = openMapper(oSession)
        pickModel(frm, "Bakery.rdef")
        ' The file pick and the company answer are queued before pickSource, which opens the
        ' picker and then the list.
        oWatcher.PickFile(writeSrc(strDir))
        pickCompany(oWatcher, "Harbor Point Bakery")
        pickSource(frm, "From a file")
        Return frm
    End Function

    ''' <summary>
    ''' A CYTEZA-only partner picks a DSN of this machine (listed from the ODBC registry key) in
    ''' Manage Cyteza Source, sees the accounts its SQL returns and saves the definition to a file.
    ''' </summary>
    <Fact>
    Public Sub CytezaOnlySourceIsDefinedOnAMachineDsnAndShowsItsAccounts()
        ' The source definition is saved to a file in the CYTEZA file directory of this session.
        Dim oSession As LicensedSession = newSession(bCytezaOnly:=True)
        Dim strDsn As String = "", strAccounts As String = "", oStatus As New List(Of String)
        Using oWatcher As New DialogWatcher
            oWatcher.InDialog(Of FrmCYTEZASource)(
                Sub(frmSource)
                    ' The DSN combo lists the machine's ODBC DSNs. Single requires the name
                    ' exactly once, and throws otherwise.
                    strDsn = frmSource.cbODBCName.Items.Cast(Of String).Single(Function(s) s = "QQubeFinancials")
                    frmSource.cbODBCName.SelectedItem = strDsn
                    frmSource.txtSQLSourceName.Text = "Bakery"
                    ' Limits the accounts to company 2 in account id order, so the sample list's
                    ' order is fixed.
                    frmSource.txtSourceSql.Text = QQubeAccountsSql & " where a.LinkToCompanyID = 2 order by a.LinkToAccountID"
                    frmSource.txtSourcePkSql.Text = "select c.LinkToCompanyID as SourcePk, c.CompanyName, '' as PCCustomerid from QQubeUser.vd_Company c"
                    ' The sample grid is read right after the first click, before the key check
                    ' and the save run.
                    For Each oButton As Button In {frmSource.btnGetFieldName, frmSource.btnVerifyPkSql, frmSource.btnSave}
                        oButton.PerformClick()
                        oStatus.Add(frmSource.Statusbar.Text)
                        If oButton Is frmSource.btnGetFieldName Then strAccounts = GridColumn(frmSource.dgSampleData, "Description")
                    Next
                    ' Closes through the File menu. Once saved, no unsaved-changes question should
                    ' appear.
                    frmSource.CloseToolStripMenuItem.PerformClick()
                End Sub)
            ' The sender is Nothing: the handler does not need it.
            CallMethod(oSession.NewMainWindow(), "ManageCytezaSourceToolStripMenuItem1_Click", Nothing, EventArgs.Empty)
            ' The failure message lists every dialog seen.
            Assert.False(oWatcher.SawText("ErrorMessage"), String.Join(vbLf, oWatcher.Seen))
            ' saved: File > Close does not ask
            Assert.False(oWatcher.SawText("has not been saved"))
        End Using
        ' Company 2's six account descriptions, in account id order.
        Assert.Equal("Operating Account,Flour and Supplies,Owner Equity,Bakery Sales,Ingredients,Utilities", strAccounts)
        Assert.Equal({"Showing Sample Data...", "SQL Statement for PK Validated", "Data Source Saved"}, oStatus)
        Dim ns As XNamespace = "VistaDB"
        ' The definition file takes the source name with an .SRC extension.
        Dim xSource As XElement = XDocument.Load(Path.Combine(GetSysParm("CYTEZA File-Directory", "MACHINE"), "Bakery.SRC")).Root.Element(ns + "CYTEZADataSource")
        Assert.Equal({"Bakery", strDsn, "UserDefined"}, {"SQLSourceName", "DSNName", "SourceType"}.Select(Function(c) xSource.Element(ns + c).Value))
    End Sub

    <Fact>
    Public Sub CytezaOnlyMappingOfASourceFileIsSavedToFileWithItsCsvAndReopened()
        ' The same file-based setup as openBakery, with the mapping later saved to files.
        Dim oSession As LicensedSession = newSession(bCytezaOnly:=True)
        Dim strDir As String = GetSysParm("CYTEZA File-Directory", "MACHINE")
        Using oWatcher As New DialogWatcher
            Dim frm As frmCYTEZA = openBakery(oSession, oWatcher)
            ' Three of the company's six accounts are on the income statement and show in the
            ' source tree.
            Assert.Equal({"Bakery Sales", "Ingredients", "Utilities"}, NodePaths(frm.tvDataSource.Nodes))
            ' The mapping file name is model-company.cyteza.
            Assert.Equal("Bakery-Harbor Point Bakery.cyteza", frm.txtMappingFile.Text)
            dragToModel(frm, "Bakery Sales", "Revenue")
            ' Both texts are "Utilities": the first is looked up in the source tree, the second in
            ' the model tree.
            dragToModel(frm, "Utilities", "Utilities")
            ' A CYTEZA-only save writes files and confirms the export with a message.
            CallMethod(frm, "btnSaveMappingFile_Click", frm.btnSaveMappingFile, EventArgs.Empty)
            Assert.True(oWatcher.SawText("Successfully exported mapping file for reporting"))
            frm.Close()
        End Using
        ' the mapping file holds the four local tables; the transformation file one line per account
        Dim xMapping As XDocument = XDocument.Load(Path.Combine(strDir, "Bakery-Harbor Point Bakery.cyteza"))
        ' The mapping file holds rows of four local tables. Distinct lists each element name once.
        Assert.Equal({"CYTEZADataSource", "CYTEZAModelData", "CYTEZARollupDef", "CYTEZAMappingData"}, xMapping.Root.Elements.Select(Function(x) x.Name.LocalName).Distinct)
        ' The account file is in the AHAACCTS subfolder, named model-company.accts.
        Dim strCsv As String() = File.ReadAllLines(Path.Combine(strDir, "AHAACCTS", "Bakery-Harbor Point Bakery.accts"))
        Assert.Equal("LinkToAccountID,ModelName,ModelVersion,ReportlineID,ReportLineDesc,Modelfilter,userDefined,Rollup1,Rollup2,Rollup3,ActiveFlag,SourceName,AccountName", strCsv(0))
        Assert.Equal({"201,Bakery,1,0,"""",,,unMapped,,,,""Harbor Point Bakery"",""Operating Account""",
                      "202,Bakery,1,0,"""",,,unMapped,,,,""Harbor Point Bakery"",""Flour and Supplies""",
                      "203,Bakery,1,0,"""",,,unMapped,,,,""Harbor Point Bakery"",""Owner Equity""",
                      "204,Bakery,1,4000,""Revenue"",Income Statement,,Income,,,True,""Harbor Point Bakery"",""Bakery Sales""",
                      "205,Bakery,1,0,"""",,,unMapped,,,,""Harbor Point Bakery"",""Ingredients""",
                      "206,Bakery,1,6000,""Utilities"",Income Statement,,Expenses,,,True,""Harbor Point Bakery"",""Utilities"""},
                     strCsv.Skip(1).OrderBy(Function(s) s))

        ' reopened from the file: a backup is kept and the accounts are read again from the source
        Using oWatcher As New DialogWatcher
            Dim frm As frmCYTEZA = openMapper(oSession)
            ' The file is picked before the open handler runs, since a CYTEZA-only mapper opens
            ' from a file instead of the repository.
            oWatcher.PickFile(Path.Combine(strDir, "Bakery-Harbor Point Bakery.cyteza"))
            frm.OpenExistingModelFromCloudToolStripMenuItem_Click(frm.mnuOpenExistingModelFromCloud, EventArgs.Empty)
            ' Utilities, the account, is under Utilities, the line, as saved. Only Ingredients is
            ' still in the source tree.
            Assert.Equal({"Income", "Income/Revenue", "Income/Revenue/Bakery Sales", "Expenses", "Expenses/Utilities", "Expenses/Utilities/Utilities"}, NodePaths(frm.tvMapping.Nodes))
            Assert.Equal({"Ingredients"}, NodePaths(frm.tvDataSource.Nodes))
            ' Opening keeps one backup copy, named after the file with "_" and a suffix, in the
            ' Backups folder.
            Assert.Single(Directory.GetFiles(Path.Combine(strDir, "Backups"), "Bakery-Harbor Point Bakery.cyteza_*"))
            Assert.Equal("Bakery-Harbor Point Bakery.cyteza", frm.txtMappingFile.Text)
            Assert.Empty(oWatcher.Seen.Where(Function(s) s.StartsWith("ErrorMessage")))
            frm.Close()
        End Using
    End Sub

    ''' <summary>
    ''' The import dialog's file option loads a source definition file into the mapper: a file that is not
    ''' there keeps the dialog open with its message; the single company's name keeps its apostrophe.
    ''' </summary>
    <Fact>
    Public Sub SourceFileImportedThroughTheImportDialogShowsItsCompanysAccounts()
        ' The model file and source file are written directly, without the openBakery helper.
        Dim oSession As LicensedSession = newSession(bCytezaOnly:=True)
        Dim strDir As String = GetSysParm("CYTEZA File-Directory", "MACHINE")
        writeRdef(strDir, "Bakery", 1, "1000,Cash,Balance Sheet,Assets", "4000,Revenue,Income Statement,Income", "6000,Utilities,Income Statement,Expenses")
        ' The key SQL returns one literal company. The doubled quote is SQL's escape, so the name
        ' comes back with a single apostrophe.
        Dim strSrc As String = writeSrc(strDir, strPkSql:="select 2 as SourcePk, 'Harbor Point''s Bakery' as CompanyName, '' as PCCustomerid")
        Dim strStatus As String = ""
        Using oWatcher As New DialogWatcher
            Dim frm As frmCYTEZA = openMapper(oSession)
            pickModel(frm, "Bakery.rdef")
            ' One handler runs both imports: first with a missing file, reading the status, then
            ' with the real file. The dialog stays open between them.
            oWatcher.InDialog(Of FrmCYTEZAImport)(
                Sub(f)
                    f.rbFile.Checked = True
                    f.txtFileLocation.Text = Path.Combine(strDir, "Missing.src")
                    f.BtnImport.PerformClick()
                    strStatus = f.Statusbar.Text
                    f.txtFileLocation.Text = strSrc
                    f.BtnImport.PerformClick()
                End Sub)
            ' The sender is Nothing. The handler opens the import dialog answered above.
            CallMethod(frm, "LoadNewMappingModelToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            Assert.Equal("File not found", strStatus)
            Assert.Equal({"Bakery Sales", "Ingredients", "Utilities"}, NodePaths(frm.tvDataSource.Nodes))
            ' The single company from the key SQL is taken without a company list, with its
            ' apostrophe kept.
            Assert.Equal("Harbor Point's Bakery", frm.lblMappingSourceName.Text)
            Assert.Empty(oWatcher.Seen.Where(Function(s) s.StartsWith("ErrorMessage")))
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UpdateModelFromANewRdefKeepsTheMappingsOfTheLinesThatRemain()
        ' Sales goes to Revenue and the Utilities account to the Utilities line before the model
        ' changes.
        Dim oSession As LicensedSession = newSession(bCytezaOnly:=True)
        Using oWatcher As New DialogWatcher
            Dim frm As frmCYTEZA = openBakery(oSession, oWatcher)
            dragToModel(frm, "Bakery Sales", "Revenue")
            dragToModel(frm, "Utilities", "Utilities")
            ' version 2 drops the Utilities line for Energy
            Dim strV2 As String = writeRdef(GetSysParm("CYTEZA File-Directory", "MACHINE"), "Bakery", 2, "1000,Cash,Balance Sheet,Assets", "4000,Revenue,Income Statement,Income", "6500,Energy,Income Statement,Expenses")
            oWatcher.PickFile(strV2)
            Assert.True(frm.UpdateCYTEZAModelToolStripMenuItem1.Available)
            ' The update takes the picked file as the new model version.
            CallMethod(frm, "UpdateCYTEZAModelToolStripMenuItem1_Click", frm, EventArgs.Empty)
            Assert.Equal("Model Updates Added.", frm.Statusbar.Text)
            Assert.Equal({"Income", "Income/Revenue", "Income/Revenue/Bakery Sales", "Expenses", "Expenses/Energy"}, NodePaths(frm.tvMapping.Nodes))
            Assert.Equal({"Ingredients", "Utilities"}, NodePaths(frm.tvDataSource.Nodes))
            Assert.Equal({"201=0", "202=0", "203=0", "204=4000", "205=0", "206=0"}, localMappings().OrderBy(Function(p) p.Key).Select(Function(p) p.Key & "=" & p.Value))
            ' The local model data now holds version 2.
            Assert.Equal(2, CInt(getDatabaseRecords("Select ModelVersion from CYTEZAModelData", Global.ObraLio.My.MySettings.Default.dsTmpFile).Rows(0)(0)))
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub NewModelFormBuildsTheReportingTreeFromAnRdefAndKeepsItsEdits()
        Dim oSession As LicensedSession = newSession()
        ' The model file is in a fresh temporary folder, not the CYTEZA directory, since the
        ' dialog picks it by path.
        Dim strRdef As String = writeRdef(NewTempDir(), "Layout", 1, "1000,Cash,Balance Sheet,Assets", "1200,Receivables,Balance Sheet,Assets", "4000,Revenue,Income Statement,Income")
        Dim oMain As MyMainForm = oSession.NewMainWindow()
        Dim oTrees As New List(Of String())
        Using oWatcher As New DialogWatcher
            ' The file pick and the new item's name are queued before the form opens, because both
            ' are asked for inside the handler below.
            oWatcher.PickFile(strRdef)
            oWatcher.InputText("Other revenue")
            oWatcher.InDialog(Of frmReportingModel)(
                Sub(frm)
                    ' This menu item loads the picked model file into the tree.
                    CallMethod(frm, "ToolStripMenuItem6_Click", frm, EventArgs.Empty)
                    oTrees.Add(NodePaths(frm.tvMapping.Nodes).ToArray)
                    ' Cash nudged above Receivables; a new item under Income
                    frm.tvMapping.SelectedNode = findNode(frm.tvMapping.Nodes, "Cash")
                    ' Moves Cash up one place, above Receivables.
                    frm.btnUP.PerformClick()
                    frm.tvMapping.SelectedNode = findNode(frm.tvMapping.Nodes, "Income")
                    ' Adds an item under the selected Income node, named with the queued text.
                    frm.Button4.PerformClick()
                    oTrees.Add(NodePaths(frm.tvMapping.Nodes).ToArray)
                    ' saved, cleared and reloaded
                    frm.cmdSave.PerformClick()
                    ' The tree is emptied in memory, so the reload shows only what the save wrote.
                    frm.tvMapping.Nodes.Clear()
                    frm.Btnreload.PerformClick()
                    oTrees.Add(NodePaths(frm.tvMapping.Nodes).ToArray)
                    frm.Close()
                End Sub)
            CallMethod(oMain, "NewModelFormToolStripMenuItem_Click", oMain, EventArgs.Empty)
            Assert.Empty(oWatcher.Seen.Where(Function(s) s.StartsWith("ErrorMessage")))
        End Using
        ' the model's rollups with their lines (highest key first), then the edits, then the same tree saved and reloaded
        Assert.Equal({"Assets", "Assets/Receivables", "Assets/Cash", "Income", "Income/Revenue"}, oTrees(0))
        ' Cash now comes before Receivables, and "Other revenue" is the last item under Income.
        Assert.Equal({"Assets", "Assets/Cash", "Assets/Receivables", "Income", "Income/Revenue", "Income/Other revenue"}, oTrees(1))
        ' The saved and reloaded tree equals the edited one.
        Assert.Equal(oTrees(1), oTrees(2))
    End Sub

    <Fact>
    Public Sub GoalsAreAddedUpdatedAndDeletedOnGlx()
        ' Goals are stored in the GLX database's metric goals table.
        Dim oSession As LicensedSession = newSession()
        Dim oMain As MyMainForm = oSession.NewMainWindow()
        Dim oGrids As New List(Of String()), oGoals As New List(Of String)
        ' Builds one "name|period|goal" entry per row, with the period as year-month-day and the
        ' goal without decimals, joined by ";". With no rows it returns an empty string.
        Dim goal As Func(Of String) = Function() String.Join(";", LicensedSession.Query(oSession.GlxDsn, "Select MeasureName, Period, Goal from metricGoals").Rows.Cast(Of DataRow).
                                                                  Select(Function(r) r("MeasureName").ToString & "|" & CDate(r("Period")).ToString("yyyy-MM-dd") & "|" & CDec(r("Goal")).ToString("0")))
        Using oWatcher As New DialogWatcher
            ' Registers the answer to the delete confirmation before the goals form opens.
            oWatcher.Answers("Record will be permantly Deleted") = "Yes"
            oWatcher.InDialog(Of frmGoals)(
                Sub(frm)
                    frm.txtMeasureName.Text = "Revenue"
                    frm.DateTimePicker1.Value = #3/31/2027#
                    frm.txtGoal.Text = "50000"
                    frm.btnAdd.PerformClick()
                    oGoals.Add(goal())
                    ' The grid shows the goal with two decimals, as "50000.00".
                    oGrids.Add(frm.dgMetrics.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells("MeasureName").Value) & "|" & CStr(r.Cells("Goal").Value)).ToArray)
                    ' the same name again is refused
                    frm.txtMeasureName.Text = "Revenue"
                    frm.txtGoal.Text = "1"
                    ' A second goal with the same measure name is refused. Only the status message
                    ' is recorded, and the table keeps one row.
                    frm.btnAdd.PerformClick()
                    oGoals.Add(frm.Statusbar.Text)
                    ' a double-clicked goal is updated, then deleted
                    frm.dgMetrics.CurrentCell = frm.dgMetrics.Rows(0).Cells("MeasureName")
                    ' Double-clicking the first row loads it into the fields. Update and Delete
                    ' then work on that goal.
                    CallMethod(frm, "dgMetrics_DoubleClick", frm.dgMetrics, EventArgs.Empty)
                    frm.txtGoal.Text = "60000"
                    frm.DateTimePicker1.Value = #6/30/2027#
                    ' The update changes goal and period on the same measure.
                    frm.btnUpdate.PerformClick()
                    oGoals.Add(goal())
                    frm.dgMetrics.CurrentCell = frm.dgMetrics.Rows(0).Cells("MeasureName")
                    CallMethod(frm, "dgMetrics_DoubleClick", frm.dgMetrics, EventArgs.Empty)
                    frm.btnDelete.PerformClick()
                    ' After the delete the table is empty, so the entry is just "|" followed by
                    ' the status.
                    oGoals.Add(goal() & "|" & frm.Statusbar.Text)
                    frm.Close()
                End Sub)
            CallMethod(oMain, "GoalsToolStripMenuItem_Click_1", oMain, EventArgs.Empty)
        End Using
        Assert.Equal({"Revenue|50000.00"}, oGrids(0))
        Assert.Equal({"Revenue|2027-03-31|50000", "It Appears this Measure Name already Exist", "Revenue|2027-06-30|60000", "|Record Deleted"}, oGoals)
    End Sub

    <Fact>
    Public Sub UploadedCompanyGetsThePartnersDefaultModelOnce()
        Dim oSession As LicensedSession = newSession()
        ' Every partner row gets TestModel as the model to load for an uploaded chart of accounts.
        LicensedSession.Run(oSession.LicenseDsn, "Update tblPartnerPCdata set glxRDFmodeltoLoadwithQBCOA = 'TestModel'")
        Dim oStatus As New frmMultiStepStatus
        Using oWatcher As New DialogWatcher
            ' as the CSV upload calls it for a company it has just sent to GLX
            Assert.Equal("", New CYTEZAManagement(oSession.PartnerSettings, "default").checkForExistingModel(CompanyGuid, oSession.CytezaDsn, "COA", "UPL", oStatus, oSession.GlxDsn))
            Assert.Empty(oWatcher.Seen)
        End Using
        ' A version 1 pointer for the company is created on the partner's default model.
        Assert.Equal({"TestModel|1|Standard|Acme Co|COA|COA|GUID-ACME"}, rows(oSession.CytezaDsn, "Select ModelName, ModelVersion, ModelSourceType, SourceName, SourceType, SQLSourceName, Sourcepk from ahapointers"))
        ' every account starts unmapped
        Assert.Equal({"A1|0", "A2|0", "A3|0", "A4|0"}, rows(oSession.CytezaDsn, "Select RowPk, Standardpk from MappingData where ModelName = 'TestModel' and SourceName = 'COA^COA' and Sourcepk = 'GUID-ACME' order by RowPk"))

        ' a company that has mappings keeps them
        LicensedSession.Run(oSession.CytezaDsn, "Update MappingData set Standardpk = '4000' where RowPk = 'A2'")
        ' A second call for the same company leaves its pointer and mappings in place.
        Assert.Equal("", New CYTEZAManagement(oSession.PartnerSettings, "default").checkForExistingModel(CompanyGuid, oSession.CytezaDsn, "COA", "UPL", oStatus, oSession.GlxDsn))
        ' The whole table still has four rows: no mappings are added twice, and A2 keeps 4000.
        Assert.Equal({"A1|0", "A2|4000", "A3|0", "A4|0"}, rows(oSession.CytezaDsn, "Select RowPk, Standardpk from MappingData order by RowPk"))
        ' The status form was never shown and is disposed here.
        oStatus.Dispose()
    End Sub

    <Fact>
    Public Sub DropOnAModelHeadingIsRefusedAlsoAfterTheHeadingWasClicked()
        Dim oSession As LicensedSession = newSession()
        Using oWatcher As New DialogWatcher
            ' The partner-site setup used by the other drag tests.
            Dim frm As frmCYTEZA = openAcme(oSession, oWatcher)
            Dim oLine As TreeNode = findNode(frm.tvMapping.Nodes, "Revenue"), oHeading As TreeNode = findNode(frm.tvMapping.Nodes, "Expenses")
            ' a model line is clicked, then a heading, as the tree raises its events for the clicks
            For Each oNode As TreeNode In {oLine, oHeading}
                frm.tvMapping.SelectedNode = oNode
                CallMethod(frm, "tvMapping_NodeMouseClick", frm.tvMapping, New TreeNodeMouseClickEventArgs(oNode, MouseButtons.Left, 1, 0, 0))
            Next
            ' Expenses is a rollup heading, not a model line, so the drop is refused.
            dragToModel(frm, "6000 - Rent", "Expenses")
            Assert.Equal("Cannot Map to this node", frm.Statusbar.Text)
            ' The refused drop leaves Rent unmapped in the local table.
            Assert.Equal("0", localMappings()("A4"))
            ' a drop on a mapped account goes to the account's model line
            dragToModel(frm, "4000 - Sales", "Revenue")
            ' The target is an account already under Revenue. The drop goes to that account's line
            ' and maps Rent to 4000.
            dragToModel(frm, "6000 - Rent", "4000 - Sales")
            Assert.Equal("4000", localMappings()("A4"))
            frm.Close()
        End Using
    End Sub

    ''' <summary>The session's partner becomes partner 1, the administrator.</summary>
    Private Shared Sub makePartnerOne(ByVal oSession As LicensedSession)
        ' No WHERE clause: every row of each table moves to partner 1.
        For Each strTable As String In {"tblPartnerPCdata", "SQLServers", "tblCustomerLicenses"}
            LicensedSession.Run(oSession.LicenseDsn, "Update " & strTable & " set PartnerId = 1")
        Next
        ' The customers table holds the partner id in two columns, and both are set.
        LicensedSession.Run(oSession.LicenseDsn, "Update tblCustomers set PartnerID = 1, AssignedByPartnerID = 1")
    End Sub

    <Fact>
    Public Sub PartnerOneSavesASourceFileMappingOnAModelFileVersionToTheRepositoryAndReopensIt()
        Dim oSession As LicensedSession = newSession()
        ' The session's partner becomes partner 1 before the mapper opens.
        makePartnerOne(oSession)
        Dim strDir As String = GetSysParm("CYTEZA File-Directory", "MACHINE")
        Using oWatcher As New DialogWatcher
            ' Opens with partner id 1, which gets the longer source list.
            Dim frm As frmCYTEZA = openMapper(oSession, 1)
            ' Partner 1 gets four sources, including the file source and two more.
            Assert.Equal({"From a Partner site", "From a file", "QQube Accounts", "QQube Companies"}, frm.cboSource.Items.Cast(Of String))
            pickModel(frm, "TestModel")
            ' The file pick and company answer are queued before choosing "From a file".
            oWatcher.PickFile(writeSrc(strDir))
            pickCompany(oWatcher, "Harbor Point Bakery")
            pickSource(frm, "From a file")
            dragToModel(frm, "Bakery Sales", "Revenue")
            ' the model file's version 2 is taken in, then the whole is saved to the repository
            oWatcher.PickFile(writeRdef(strDir, "TestModel", 2, "1000,Bank,Balance Sheet,Assets", "4000,Revenue,Income Statement,Income", "6000,Expense,Income Statement,Expenses"))
            ' The update switches the open mapping to version 2 before the save.
            CallMethod(frm, "UpdateCYTEZAModelToolStripMenuItem1_Click", frm, EventArgs.Empty)
            CallMethod(frm, "btnSaveMappingFile_Click", frm.btnSaveMappingFile, EventArgs.Empty)
            Assert.Equal("Data saved... ", frm.Statusbar.Text)
            frm.Close()
        End Using
        ' Saved as version 2. SourceType is UserDefined, SQLSourceName BooksCOA, and Sourcepk "2",
        ' the company key.
        Assert.Equal({"TestModel|2|Standard|Harbor Point Bakery|UserDefined|BooksCOA|2"}, rows(oSession.CytezaDsn, "Select ModelName, ModelVersion, ModelSourceType, SourceName, SourceType, SQLSourceName, Sourcepk from ahapointers"))
        ' The file's source definition is copied into the repository with its SQL text unchanged.
        Assert.Equal({"BooksCOA|QQubeFinancials|" & QQubeAccountsSql}, rows(oSession.CytezaDsn, "Select SQLSourceName, DSNName, SourceSQLStatement from tblSourceSql where SQLSourceName <> 'COA'"))
        ' Version 2's lines from the file are written to the repository's model lines.
        Assert.Equal({"1000|Bank", "4000|Revenue", "6000|Expense"}, rows(oSession.CytezaDsn, "Select Standardpk, StandardName from RollupDef where ModelName = 'TestModel' and ModelVersion = 2 order by Standardpk"))
        ' Only 204, Bakery Sales, is mapped, to 4000.
        Assert.Equal({"204|4000"}, rows(oSession.CytezaDsn, "Select RowPk, Standardpk from MappingData where SourceName = 'UserDefined^BooksCOA' and Sourcepk = '2' and Standardpk <> '0'"))

        ' partner 1 reopens it from the repository: the accounts are read again from the source
        Using oWatcher As New DialogWatcher
            Dim frm As frmCYTEZA = openMapper(oSession, 1)
            ' Reopening from the repository reads the accounts again from the source's DSN.
            CallMethod(frm, "FromRepositoryToolStripMenuItem_Click", frm, EventArgs.Empty)
            Assert.Equal("Harbor Point Bakery", frm.lblMappingSourceName.Text)
            Assert.Equal({"Income", "Income/Revenue", "Income/Revenue/Bakery Sales", "Expenses", "Expenses/Expense"}, NodePaths(frm.tvMapping.Nodes))
            ' Accounts not mapped in the repository are back in the source tree.
            Assert.Equal({"Ingredients", "Utilities"}, NodePaths(frm.tvDataSource.Nodes))
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CompanyMappingSavedToFileWritesTheCompanyCsv()
        ' The rows here are companies instead of accounts, so saving writes a company file rather
        ' than an account file.
        Dim oSession As LicensedSession = newSession(bCytezaOnly:=True)
        Dim strDir As String = GetSysParm("CYTEZA File-Directory", "MACHINE")
        ' Both lines use filter None, so every source row can be placed on them.
        writeRdef(strDir, "Groups", 1, "10,Landscaping,None,Services", "20,Food,None,Retail")
        Using oWatcher As New DialogWatcher
            Dim frm As frmCYTEZA = openMapper(oSession)
            pickModel(frm, "Groups.rdef")
            ' RowPk is the company id and Description its name. Every row has filter None, a fixed
            ' type, and balance 0.
            oWatcher.PickFile(writeSrc(strDir, "CompanyMap",
                "select 'QQUBE' as SourcePk, c.LinkToCompanyID as RowPk, '' as RowPkParent, c.CompanyName as Description, 'None' as ModelFilter, 'TOH' as AccountType, 'Active' as isActive, 0 as Balance from QQubeUser.vd_Company c",
                "select 'QQUBE' as SourcePk, 'All companies' as CompanyName, '' as PCCustomerid"))
            pickSource(frm, "From a file")
            ' The order from the source is not fixed, so the names are sorted before comparing.
            Assert.Equal({"Harbor Point Bakery", "Juniper Creek Landscaping"}, NodePaths(frm.tvDataSource.Nodes).OrderBy(Function(s) s))
            dragToModel(frm, "Harbor Point Bakery", "Food")
            CallMethod(frm, "btnSaveMappingFile_Click", frm.btnSaveMappingFile, EventArgs.Empty)
            frm.Close()
        End Using
        ' The company file is in the AHACOMPANIES subfolder, named model-company.company.
        Dim strCsv As String() = File.ReadAllLines(Path.Combine(strDir, "AHACOMPANIES", "Groups-All companies.company"))
        Assert.Equal("LinkToCompanyID,ModelName,ModelVersion,ReportlineID,ReportLineDesc,Modelfilter,userDefined,Rollup1,Rollup2,Rollup3,ActiveFlag,SourceName", strCsv(0))
        Assert.Equal({"1,Groups,1,0,"""",,,unMapped,,,,""All companies""", "2,Groups,1,20,""Food"",None,,Retail,,,True,""All companies"""}, strCsv.Skip(1).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub IntroductionShowsOnceAndNotAfterTheUserHidesIt()
        ' The introduction form appears on activation. The counter records how many times.
        Dim oSession As LicensedSession = newSession()
        Dim iShown As Integer = 0
        Using oWatcher As New DialogWatcher
            ' The answer ticks chkShowform and closes the form, which hides it on later
            ' activations.
            oWatcher.InDialog(Of frmCytezaNewModel)(Sub(frmIntro)
                                                        iShown += 1
                                                        frmIntro.chkShowform.Checked = True
                                                        frmIntro.Close()
                                                    End Sub)
            Dim frm As frmCYTEZA = openMapper(oSession)
            ' Two activations of the same mapper show the introduction only once.
            For i As Integer = 1 To 2
                CallMethod(frm, "frmCYTEZA_Activated", frm, EventArgs.Empty)
            Next
            Assert.Equal(1, iShown)
            frm.Close()
            ' hidden for this machine, also while a company file is open
            GlobalVars.strGuidForCompanyFile = CompanyGuid
            frm = openMapper(oSession)
            CallMethod(frm, "frmCYTEZA_Activated", frm, EventArgs.Empty)
            Assert.Equal(1, iShown)
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SourceTreeFiltersByCategoryAndShowsInactiveAccountsOnRequest()
        ' The extra accounts use other account types and one inactive account.
        Dim oSession As LicensedSession = newSession()
        ' The fifth field is the active flag. A7 is an inactive Expense account.
        For Each strRow As String() In {New String() {"A5", "5000", "Materials", "CostOfGoodsSold", "1"}, New String() {"A6", "7000", "Interest", "OtherIncome", "1"}, New String() {"A7", "6100", "Old rent", "Expense", "0"}}
            ' Active is passed as a Boolean comparison, so "0" gives False.
            LicensedSession.Run(oSession.GlxDsn, "Insert into ChartOfAccounts (ActiveFileGUID, AccountListID, AccountNumber, AccountName, AccountType, FullName, Balance, Active, ParentRefListId) values (@guid, @id, @nbr, @name, @type, @name, 0, @active, '')",
                New SqlParameter("@guid", CompanyGuid), New SqlParameter("@id", strRow(0)), New SqlParameter("@nbr", strRow(1)), New SqlParameter("@name", strRow(2)), New SqlParameter("@type", strRow(3)), New SqlParameter("@active", strRow(4) = "1"))
        Next
        Using oWatcher As New DialogWatcher
            Dim frm As frmCYTEZA = openAcme(oSession, oWatcher)
            ' Sets the category, calls the filter handler by name, then returns the source tree's
            ' paths.
            Dim filterBy = Function(strCategory As String) As List(Of String)
                               frm.cboSourceFilter.Text = strCategory
                               CallMethod(frm, "cboSourceFilter_SelectionChangeCommitted", frm.cboSourceFilter, EventArgs.Empty)
                               Return NodePaths(frm.tvDataSource.Nodes)
                           End Function
            ' the chart's account types (QuickBooks names) fall in the mapper's categories
            Assert.Equal({"5000 - Materials"}, filterBy("Cost of Goods Sold"))
            Assert.Equal({"7000 - Interest"}, filterBy("Other Income"))
            Assert.Equal({"4000 - Sales", "4000 - Sales/4010 - Online Sales"}, filterBy("Income"))
            Assert.Equal({"6000 - Rent"}, filterBy("Expense"))
            ' With inactive accounts shown, the inactive Old rent joins Rent under Expense.
            frm.ckInactive.Checked = True
            Assert.Equal({"6000 - Rent", "6100 - Old rent"}, filterBy("Expense"))
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub PartnerOneExportsARepositoryModelDefinitionAsAnRdefFile()
        Dim oSession As LicensedSession = newSession()
        ' Partner 1 gets the export button in the model editor.
        makePartnerOne(oSession)
        Using oWatcher As New DialogWatcher
            ' The partner settings are built for partner id 1, not taken from the session.
            Dim frm As New frmCYTEZAModel(True, New PartnerSettings(oSession.LicenseDsn, 1))
            frm.Show()
            ' No selection answer is registered: the repository holds only TestModel here.
            CallMethod(frm, "LoadFileToolStripMenuItem_Click", frm, EventArgs.Empty)
            Assert.True(frm.btnExport.Visible AndAlso frm.btnExport.Enabled)
            frm.btnExport.PerformClick()
            frm.Close()
        End Using
        Dim ns As XNamespace = "VistaDB"
        ' The export is written to the CYTEZA file directory as model.rdef.
        Dim xRdef As XDocument = XDocument.Load(Path.Combine(GetSysParm("CYTEZA File-Directory", "MACHINE"), "TestModel.rdef"))
        Assert.Equal({"TestModel|1|TestModel.rdef|Standard"}, xRdef.Root.Elements(ns + "CYTEZAModelData").Select(Function(x) String.Join("|", x.Elements.Select(Function(c) c.Value))))
        Assert.Equal({"1000|Bank", "4000|Revenue", "6000|Expense"}, xRdef.Root.Elements(ns + "CYTEZARollupDef").Select(Function(x) x.Element(ns + "StandardPk").Value & "|" & x.Element(ns + "StandardName").Value))
    End Sub

    <Fact>
    Public Sub CustomerOpensOnlyTheModelsOfItsLicensedCompanies()
        ' A customer session, without partner rights.
        Dim oSession As LicensedSession = newSession(bIsPartner:=False)
        seedSavedMapping(oSession)
        ' The second company has a pointer but no licence for this customer.
        LicensedSession.Run(oSession.CytezaDsn, "Insert into ahapointers (ModelName, ModelVersion, ModelSourceType, SourceName, SourceType, SQLSourceName, Sourcepk) values ('TestModel', 1, 'Standard', 'Beta Ltd', 'COA', 'COA', 'GUID-BETA')")
        ' the partner has the customer's mapper open its cloud model at once
        LicensedSession.Run(oSession.LicenseDsn, "Update tblPartnerPCdata set cytezaAutoLoadModel = 1")
        ' The partner properties are read again, so the new flag applies to the mapper opened
        ' next.
        oSession.PartnerSettings.RefreshPartnerproperties(LicensedSession.PartnerId, False)
        Dim strSource As String = "", oModel As New List(Of String), bCanDelete As Boolean = True
        Using oWatcher As New DialogWatcher
            ' The handler reads the opened model and menu state while the mapper form is live.
            oWatcher.Handlers("frmCYTEZA") = Function(f)
                                                 Dim frm As frmCYTEZA = DirectCast(f, frmCYTEZA)
                                                 strSource = frm.lblMappingSourceName.Text
                                                 oModel.AddRange(NodePaths(frm.tvMapping.Nodes))
                                                 bCanDelete = frm.DeleteReportingModelToolStripMenuItem.Available
                                                 Return False
                                             End Function
            CallMethod(oSession.NewMainWindow(), "OpenCyteza", True)
            ' only the licensed company's model is there, so it opens without a choice
            Assert.Equal("Acme Co", strSource)
            Assert.Contains("Income/Revenue/4010 - Online Sales", oModel)
            ' A customer's mapper does not offer deleting a reporting model.
            Assert.False(bCanDelete)
            Assert.DoesNotContain(oWatcher.Seen, Function(strSeen) strSeen.StartsWith("ErrorMessage"))
        End Using
    End Sub

    <Fact>
    Public Sub ModelFileThatCannotBeReadIsRefusedAndAnotherCanBePicked()
        Dim oSession As LicensedSession = newSession(bCytezaOnly:=True)
        Dim strDir As String = GetSysParm("CYTEZA File-Directory", "MACHINE")
        ' The file stops inside an open element, so it cannot be read as XML.
        File.WriteAllText(Path.Combine(strDir, "Broken.rdef"), "<_x002E_vdb4 xmlns=""VistaDB""><CYTEZAModelData><ModelName>Broken</ModelName>")
        Using oWatcher As New DialogWatcher
            Dim frm As frmCYTEZA = openMapper(oSession)
            pickModel(frm, "Broken.rdef")
            ' Picking the broken file sets this status and shows the load message below.
            Assert.Equal("Sorry we had an issue loading the xml file to local tables", frm.Statusbar.Text)
            Assert.True(oWatcher.SawText("Unable to load data into CYTEZAModelData table"))
            ' The model combo stays visible and the tree empty, so another model file can be
            ' picked.
            Assert.True(frm.cboRollupDef.Visible)
            Assert.Empty(frm.tvMapping.Nodes)
            frm.Close()
        End Using
    End Sub
End Class
