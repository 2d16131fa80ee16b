Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO

''' <summary>
''' The Admin, Tools, Partners and Partner Demo menus, behind the licence check: each job opened from
''' its menu item and worked in its dialogs, on licence-database and repository rows made for it.
''' </summary>
Public Class AdminPartnerTests
    Implements IDisposable

    ''' <summary>
    ''' Holds the DevMachine setting as it was when the test class was built; xUnit builds a new
    ''' instance for each test, so each test starts from this value.
    ''' </summary>
    Private ReadOnly mOldDevMachine As String = Global.ObraLio.My.MySettings.Default.DevMachine

    ''' <summary>
    ''' Puts DevMachine back after every test, since the UAT licence test changes this shared user
    ''' setting and later tests must not run as a UAT machine.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Global.ObraLio.My.MySettings.Default.DevMachine = mOldDevMachine
    End Sub

    ''' <summary>
    ''' Runs the main window's menu handler named in strHandler, with the window itself as sender
    ''' and empty event arguments, much as a click on that menu item would.
    ''' </summary>
    Private Shared Sub clickMenu(ByVal oMain As MyMainForm, ByVal strHandler As String)
        CallMethod(oMain, strHandler, oMain, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The main window as the program's forms reach it (My.Forms.MyMainForm) after a licensed
    ''' start, and the licence server setting the forms' own LicenseManagement read pointed at the
    ''' session's licence database, as on a licensed machine.
    ''' </summary>
    Private Shared Function mainForm(ByVal oSession As LicensedSession) As MyMainForm
        ' The licence server is pointed at the session's database before the window is built, so
        ' anything the window reads at start-up comes from this session's rows.
        UseLicenceServer(oSession.LicenseDsn)
        Dim oMain As MyMainForm = oSession.NewMainWindow(bDefaultInstance:=True)
        ' Saves the partner id and a fresh temp directory under "MACHINE" for the window's forms
        ' to read. This step needs the window's iPartnerId, so it must come after the window is
        ' created.
        UpdateSysParms("MACHINE", "iPartnerId", CStr(oMain.iPartnerId), "")
        UpdateSysParms("MACHINE", "TempDirectory", NewTempDir(), "")
        Return oMain
    End Function

    ''' <summary>A session whose customer is the administrator (partner 1).</summary>
    Private Shared Function adminSession() As LicensedSession
        ' Sets the partner id of every customer row to 1, since the update has no Where clause.
        Dim oSession As New LicensedSession(bIsPartner:=True)
        lic(oSession, "Update tblCustomers set PartnerID = 1")
        Return oSession
    End Function

    Private Shared Sub lic(ByVal oSession As LicensedSession, ByVal strSql As String, ParamArray oParams As SqlParameter())
        ' Runs a statement against the session's licence database, passing any parameters through
        ' unchanged.
        LicensedSession.Run(oSession.LicenseDsn, strSql, oParams)
    End Sub

    Private Shared Function rows(ByVal strDsn As String, ByVal strSql As String) As DataRow()
        ' Returns every row of the query as an array. Callers use Single to assert exactly one
        ' match, or Empty and Length to count matches.
        Return LicensedSession.Query(strDsn, strSql).Rows.Cast(Of DataRow).ToArray
    End Function

    Private Shared Function items(ByVal oList As ListControl, ByVal strColumn As String) As String
        ' Works only on a ListBox or a ComboBox; any other ListControl makes the ComboBox cast
        ' fail. Every item must be a DataRowView, so the list has to be bound to table data.
        Dim oItems As IEnumerable = If(TypeOf oList Is ListBox, CType(oList, ListBox).Items, CType(oList, ComboBox).Items)
        ' Joins the named column of each item in list order, for example "Computer,QuickBooks
        ' Online", so one string comparison checks both membership and order.
        Return String.Join(",", oItems.Cast(Of DataRowView).Select(Function(r) r(strColumn).ToString))
    End Function

    Private Shared Function noErrorShown(ByVal oWatch As DialogWatcher) As Boolean
        ' True when no entry the watcher recorded starts with "ErrorMessage". Each test checks
        ' this after its menu click, so an error shown in a dialog fails the test even when the
        ' later asserts would pass.
        Return Not oWatch.Seen.Any(Function(s) s.StartsWith("ErrorMessage"))
    End Function

    ''' <summary>The colour of an image, rounded as a JPEG keeps it.</summary>
    Private Shared Function colourOf(ByVal oImage As Image) As String
        ' Only the pixel at (1,1) is read, which works because the test images are a single colour
        ' throughout.
        Dim oPixel As Color = CType(oImage, Bitmap).GetPixel(1, 1)
        ' Each channel above 127 counts as 1, so a slightly shifted red of (250, 3, 10) still
        ' reads "1,0,0" and compression noise does not break the comparison.
        Return String.Join(",", {oPixel.R, oPixel.G, oPixel.B}.Select(Function(b) If(b > 127, "1", "0")))
    End Function

    Private Shared Function logo(ByVal oColor As Color) As Byte()
        ' Builds an 8 by 8 image filled with one colour and returns it as PNG bytes. These bytes
        ' serve as a logo blob and as a logo file on disk.
        Using oImage As New Bitmap(8, 8), oStream As New MemoryStream
            Graphics.FromImage(oImage).Clear(oColor)
            oImage.Save(oStream, Imaging.ImageFormat.Png)
            Return oStream.ToArray
        End Using
    End Function

    <Fact>
    Public Sub LicensesGrantAndRevokeModulesAndAddAQuickBooksFile()
        Dim oSession As LicensedSession = adminSession()
        ' Customer 2 belongs to partner 5 through AssignedByPartnerID and owns a Computer licence.
        ' The tblaccess row links that machine to the file ACME-FILE, which the add-file dialog
        ' lists.
        lic(oSession, "Insert into tblCustomers (Customerid, CompanyName, AssignedByPartnerID, Consultantid) values (2, 'Acme', 5, 0)")
        lic(oSession, "Insert into tblCustomerLicenses (LicenseGuid, ModuleID, QBCompanyName_machinename, GUIDType, Customerid, PartnerId) values ('ACME-PC', 'Computer', 'acme-pc', 'C', 2, 5)")
        lic(oSession, "Insert into tblaccess (machineGUID, activefileguid, companyname) values ('ACME-PC', 'ACME-FILE', 'Acme Books')")
        Dim oMain As MyMainForm = mainForm(oSession)
        Dim strOptions As String = "", strGranted As String = "", strRevoked As String = "", strFiles As String = ""
        Using oWatch As New DialogWatcher
            ' The dialog actions are set up before the menu click that opens the dialogs, so each
            ' one runs once its form shows.
            oWatch.InDialog(Of frmLicenseMaint)(
                Sub(f)
                    ' Records the licence options before any change, so the expected list is the
                    ' starting set of modules Acme can be granted.
                    strOptions = f.cboCompany.Text & ": " & items(f.lbLicenseOptions, "ModuleName")
                    f.lbLicenseOptions.SelectedIndex = f.lbLicenseOptions.FindStringExact("QuickBooks Online")
                    f.btnAdd.PerformClick()
                    strGranted = items(f.lbLicenseCompany, "ModuleName")
                    f.lbLicenseCompany.SelectedIndex = f.lbLicenseCompany.FindStringExact("QuickBooks Online")
                    f.btnDelete.PerformClick()
                    strRevoked = items(f.lbLicenseCompany, "ModuleName")
                    ' btAdd, not btnAdd, is the button that opens the add-file dialog. The file
                    ' grid is read only after that dialog has saved.
                    f.btAdd.PerformClick()
                    strFiles = GridColumn(f.dgCompany, "QBCompanyName_machinename")
                End Sub)
            oWatch.InDialog(Of frmQBMaintAdd)(
                Sub(f)
                    ' The add-file dialog lists the file found through the tblaccess row for
                    ' Acme's machine.
                    Assert.Equal("ACME-FILE", GridColumn(f.dgLicenseGuid, "ActiveFileGuid"))
                    ' Selecting "2" picks the licence type; the final check looks for a
                    ' tblCustomerLicenses row with ModuleID '2' and GUIDType 'F'.
                    f.cbLicenses.SelectedValue = "2"
                    f.btSave.PerformClick()
                End Sub)
            clickMenu(oMain, "LicensesToolStripMenuItem_Click")
            Assert.True(noErrorShown(oWatch))
        End Using
        ' Acme is the customer selected in the combo, and the four options appear in alphabetical
        ' order.
        Assert.Equal("Acme: CSV Update,QuickBooks Desktop,QuickBooks Online,Sage 50", strOptions)
        Assert.Equal("Computer,QuickBooks Online", strGranted)
        Assert.Equal("Computer", strRevoked)
        Assert.Equal("acme-pc,Acme Books", strFiles)
        ' the grant was written for the customer's partner, and closed when revoked
        Dim oCode As DataRow = rows(oSession.LicenseDsn, "Select PartnerId, CustomerID, LicenseGuid, GuidType, Notes, DeactivationDate from tblPartnerLicenses where ModuleId = '15'").Single
        ' Take(5) leaves out DeactivationDate, which is checked on its own. PartnerId is 5 because
        ' the code goes to the partner that assigned the customer, not to administrator 1.
        Assert.Equal("5,2,ACME-PC,M,Admin Generated", String.Join(",", oCode.ItemArray.Take(5)))
        ' Revoking closes the partner code by setting its deactivation date, while the customer
        ' licence for module 15 is deleted outright.
        Assert.False(IsDBNull(oCode("DeactivationDate")))
        Assert.Empty(rows(oSession.LicenseDsn, "Select * from tblCustomerLicenses where ModuleID = '15'"))
        ' The QuickBooks file added in the second dialog becomes a type F licence of module 2 for
        ' customer 2, keyed by the file guid.
        Assert.Single(rows(oSession.LicenseDsn, "Select * from tblCustomerLicenses where LicenseGuid = 'ACME-FILE' and ModuleID = '2' and GUIDType = 'F' and Customerid = 2"))
    End Sub

    <Fact>
    Public Sub IssuePartnerActivationsAddsCodesOfTheModulesType()
        Dim oSession As LicensedSession = adminSession()
        ' Partner 5 also needs a customer row with PartnerID 5, presumably so it can be chosen in
        ' cboPartners.
        lic(oSession, "Insert into tblCustomers (Customerid, CompanyName, PartnerID, AssignedByPartnerID, Consultantid) values (3, 'Partner Five', 5, 5, 0)")
        Dim oMain As MyMainForm = mainForm(oSession)
        Dim strStatus As String = ""
        Using oWatch As New DialogWatcher
            ' Answers the confirmation shown on each assign. All three assign clicks reuse this
            ' answer.
            oWatch.Answers("OK to add Activation codes") = "Yes"
            oWatch.InDialog(Of frmIssuePartnerActivations)(
                Sub(f)
                    f.cboPartners.SelectedValue = 5
                    ' Each pair is a module id and a count: three codes of 15, one of 2, two of
                    ' POOL.
                    For Each strModule As String() In {New String() {"15", "3"}, New String() {"2", "1"}, New String() {"POOL", "2"}}
                        f.cboModules.SelectedValue = strModule(0)
                        f.cboCount.Text = strModule(1)
                        f.btnAssign.PerformClick()
                    Next
                    strStatus = f.Statusbar.Text
                End Sub)
            clickMenu(oMain, "IssuePartnerActivationsToolStripMenuItem_Click")
            Assert.True(noErrorShown(oWatch))
        End Using
        Assert.Equal("Activations Added.", strStatus)
        Dim dtCodes As DataTable = LicensedSession.Query(oSession.LicenseDsn, "Select ModuleId, GuidType, count(*) as n from tblPartnerLicenses where PartnerId = 5 and CustomerID is null group by ModuleId, GuidType order by ModuleId")
        ' ModuleId sorts as text, so "15" comes before "2" and then "POOL". The double space comes
        ' from the pool codes' empty GuidType. Each module's codes get that module's type: Q for
        ' 15 and F for 2.
        Assert.Equal("15 Q 3,2 F 1,POOL  2", String.Join(",", dtCodes.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray))))
    End Sub

    <Fact>
    Public Sub AddANewPartnerWithItsServersSettingsAndDefaultModel()
        Dim oSession As LicensedSession = adminSession()
        ' Customer 2 has no partner yet. It has a Computer licence and an unactivated partner
        ' code, and both are expected to move to the new partner.
        lic(oSession, "Insert into tblCustomers (Customerid, CompanyName, Consultantid) values (2, 'NewCo', 0)")
        lic(oSession, "Insert into tblCustomerLicenses (LicenseGuid, ModuleID, QBCompanyName_machinename, GUIDType, Customerid) values ('NEWCO-PC', 'Computer', 'newco-pc', 'C', 2)")
        lic(oSession, "Insert into tblPartnerLicenses (ModuleId, GuidType, CustomerID, LicenseGuid) values ('16', 'U', 2, 'NEWCO-FILE')")
        ' Version 1.0 matches database version 1, so the app version chosen in the settings form
        ' passes the version check.
        lic(oSession, "Insert into tblProductVersions (product, pcversion, databaseversion) values ('ElveNix', '1.0', '1')")
        Dim oMain As MyMainForm = mainForm(oSession)
        Dim strPartner As String = "", strStatus As String = ""
        Using oWatch As New DialogWatcher
            oWatch.InDialog(Of frmPartnerNew)(
                Sub(f)
                    Assert.Equal("NewCo", f.cboCustomer.Text)
                    ' Next takes the customer selected in the first step into the partner settings
                    ' form, where the new partner gets id 6.
                    f.BtnNext.PerformClick()
                End Sub)
            oWatch.InDialog(Of frmPartnerPCData)(
                Sub(f)
                    strPartner = f.lblPartnerName.Text & " " & f.lblPID.Text
                    ' Calls the Add New handler with the GLX link as sender. This opens the server
                    ' form below, so the three new DSNs exist before their names are typed into
                    ' the repository combos and saved.
                    CallMethod(f, "lblAddNewServer_Click", f.lblAddNewGLXDB, EventArgs.Empty)
                    f.txtNameToShow.Text = "NewCo Reports"
                    f.cboCYTEZARepo.Text = "NEWCYT" : f.cboErrorRepo.Text = "NEWERR" : f.cboAppVersion.Text = "1.0"
                    f.btnSave.PerformClick()
                    strStatus = f.Statusbar.Text
                End Sub)
            ' the new partner's servers, entered in the form its "Add New" links open
            oWatch.InDialog(Of frmSQLServers)(
                Sub(f)
                    For Each strServer As String() In {New String() {"NEWGLX", "GLX"}, New String() {"NEWCYT", "CYTEZA"}, New String() {"NEWERR", "ERR"}}
                        f.txtDSNName.Text = strServer(0) : f.cboServerType.Text = "PROD" : f.cboOemType.Text = strServer(1)
                        ' Each server gets a database name of its own on the test SQL Server,
                        ' because the new partner's CYTEZA repository is later opened and checked
                        ' for a default model.
                        f.txtServer.Text = "127.0.0.1" : f.txtPort.Text = CStr(SqlServerPort) : f.txtDB.Text = NewSqlDatabaseName("new")
                        f.txtUserName.Text = "tester" : f.txtPassword1.Text = "tester" : f.txtPassword2.Text = "tester"
                        f.btnAdd.PerformClick()
                        ' Each Add is checked as it happens, so a refused server fails here and
                        ' not in the later save.
                        Assert.Equal("Record Added.", f.statusbar.Text)
                    Next
                End Sub)
            clickMenu(oMain, "PartnerOnBoardToolStripMenuItem_Click")
            Assert.True(noErrorShown(oWatch))
        End Using
        Assert.Equal("NewCo 6", strPartner)
        Assert.Equal("Record Updated...", strStatus)
        Dim oRow As DataRow = rows(oSession.LicenseDsn, "Select NametoShow, glxdatabase, cytezaRepositorydsn, errRepositorydsn, ahaonly from tblPartnerPCdata where PartnerId = 6").Single
        ' ahaonly is stored as False, and the GLX database is NEWGLX even though only the CYTEZA
        ' and error repositories were typed.
        Assert.Equal("NewCo Reports,NEWGLX,NEWCYT,NEWERR,False", String.Join(",", oRow.ItemArray))
        ' The customer now belongs to partner 6, both as its partner and as the partner that
        ' assigned it.
        Assert.Equal("6,6", String.Join(",", rows(oSession.LicenseDsn, "Select PartnerID, AssignedByPartnerID from tblCustomers where Customerid = 2").Single.ItemArray))
        Assert.Equal("6", rows(oSession.LicenseDsn, "Select PartnerId from tblPartnerLicenses where CustomerID = 2").Single()(0).ToString)
        Assert.Single(rows(oSession.LicenseDsn, "Select * from tblCustomerLicenses where ModuleID = 'PartnerMgt' and LicenseGuid = 'NEWCO-PC' and PartnerId = 6"))
        ' the new partner's settings load, and its CYTEZA repository has the default model and source
        Dim oNewSettings As New PartnerSettings(oSession.LicenseDsn, 6)
        ' Settings are read back through a new PartnerSettings for partner 6, showing that the
        ' saved row and servers are enough to load them.
        Assert.True(oNewSettings.isSuccessFulSetup)
        Assert.NotEmpty(rows(oNewSettings.cytezaRepositoryConnectionString, "Select * from RollupDef"))
        ' The repository's COA source points at the new partner's own CYTEZA DSN, not at partner
        ' 5's.
        Assert.Equal("NEWCYT", rows(oNewSettings.cytezaRepositoryConnectionString, "Select dsnName from tblSourceSql where sqlsourcename = 'COA'").Single()(0))
    End Sub

    <Fact>
    Public Sub NewPartnerIsRefusedForAnotherDatabaseVersionOrACustomerWithoutComputerLicence()
        Dim oSession As LicensedSession = adminSession()
        lic(oSession, "Insert into tblCustomers (Customerid, CompanyName, Consultantid) values (2, 'NewCo', 0)")
        lic(oSession, "Insert into tblProductVersions (product, pcversion, databaseversion) values ('ElveNix', '1.0', '1')")
        ' A second version, 2.0, needs database version 2, which gives the save a version to
        ' refuse.
        lic(oSession, "Insert into tblProductVersions (product, pcversion, databaseversion) values ('ElveNix', '2.0', '2')")
        ' the new partner 6 has the servers of partner 5
        lic(oSession, "Insert into SQLServers (DSNName, ServerName, Port, DefaultDatabase, ServerType, OEMType, UserName, pword, PartnerId, ServerDestination, istrusted, ShowAsDestination) " &
            "Select DSNName, ServerName, Port, DefaultDatabase, ServerType, OEMType, UserName, pword, 6, ServerDestination, istrusted, ShowAsDestination from SQLServers where PartnerId = 5")
        ' The returned window is not needed; the call is made for its set-up of the licence server
        ' and settings.
        mainForm(oSession)
        Dim strSteps As New List(Of String)
        ' The form is built directly, not through a menu, so it can be saved twice in a row
        ' without closing.
        Using oWatch As New DialogWatcher, f As New frmPartnerPCData(Nothing, True, 2)
            f.Show()
            f.cboCYTEZARepo.Text = "CYTDB" : f.cboErrorRepo.Text = "ERRDB"
            ' Version 2.0 is tried first and refused for the database version. Version 1.0 passes
            ' that check and is then refused because customer 2 has no Computer licence.
            For Each strVersion As String In {"2.0", "1.0"}
                f.cboAppVersion.Text = strVersion
                CallMethod(f, "btnSave_Click", f.btnSave, EventArgs.Empty)
                strSteps.Add(f.Statusbar.Text)
            Next
            Assert.True(noErrorShown(oWatch))
        End Using
        Assert.Equal({"App Version selected is not valid with your version of the database", "Unable to find customer Computer License - cannot continue with setup"}, strSteps)
        ' Neither refusal writes anything: partner 6 has no settings row and the customer's
        ' PartnerID is still null.
        Assert.Empty(rows(oSession.LicenseDsn, "Select * from tblPartnerPCdata where PartnerId = 6"))
        Assert.True(IsDBNull(rows(oSession.LicenseDsn, "Select PartnerID from tblCustomers where Customerid = 2").Single()(0)))
    End Sub

    <Fact>
    Public Sub UpdateGLTransactionYearMovesTheLedgerSoItsLatestYearIsTheOneGiven()
        Dim oSession As New LicensedSession(bIsPartner:=True)
        Dim oMain As MyMainForm = mainForm(oSession)
        ' CO-1 has dates in 2019 and 2020 and CO-2 one in 2020, so the latest year in the ledger
        ' is 2020.
        For Each strRow As String() In {New String() {"CO-1", "2019-03-15"}, New String() {"CO-1", "2020-02-29"}, New String() {"CO-2", "2020-12-31"}}
            LicensedSession.Run(oSession.GlxDsn, "Insert into GeneralLedger (ActiveFileGUID, TransactionDate, Amount) values (@guid, @date, 1)",
                                New SqlParameter("@guid", strRow(0)), New SqlParameter("@date", Date.Parse(strRow(1))))
        Next
        Using oWatch As New DialogWatcher
            ' the input box
            oWatch.InputText("2024")
            clickMenu(oMain, "UpdateGLTransactionYearToolStripMenuItem_Click")
            Assert.True(oWatch.SawText("GL Transaction Dates Updated Successfully"))
        End Using
        Dim dtDates As DataTable = LicensedSession.Query(oSession.GlxDsn, "Select TransactionDate from GeneralLedger order by TransactionDate")
        ' Moving 2020 to 2024 adds four years to every date: 2019-03-15 becomes 2023-03-15.
        ' 2020-02-29 stays a valid date because 2024 is also a leap year.
        Assert.Equal("2023-03-15,2024-02-29,2024-12-31", String.Join(",", dtDates.Rows.Cast(Of DataRow).Select(Function(r) CDate(r(0)).ToString("yyyy-MM-dd"))))
    End Sub

    <Fact>
    Public Sub ReleaseNotesAreAddedUpdatedAndDeletedPerVersion()
        Dim oSession As LicensedSession = adminSession()
        ' A note for version 1.0 exists before the dialog opens. It is the one deleted later.
        lic(oSession, "Insert into tblReleaseNotes (Product, Version, ReleaseDate, listorder, note, DontShowUser) values ('ElveNix', '1.0', GETDATE(), 1, 'First release', 0)")
        Dim oMain As MyMainForm = mainForm(oSession)
        Dim strSteps As New List(Of String)
        Using oWatch As New DialogWatcher
            oWatch.Answers("OK To Delete Note?") = "Yes"
            oWatch.InDialog(Of frmReleaseNoteAdmin)(
                Sub(f)
                    ' Records the versions in the combo and the notes shown in the grid after each
                    ' step.
                    Dim fnState As Action = Sub() strSteps.Add(String.Join(",", f.cboVersion.Items.Cast(Of Object)) & ": " & GridColumn(f.dgNotes, "Note"))
                    f.cboVersion.Text = "1.1" : f.txtlistOrder.Text = "1" : f.txtNote.Text = "Faster uploads"
                    f.btnAdd.PerformClick()
                    fnState()
                    ' The double-click handler loads the current grid row into the edit fields, so
                    ' the current cell is set first.
                    f.dgNotes.CurrentCell = f.dgNotes.Rows(0).Cells("Note")
                    CallMethod(f, "dgNotes_DoubleClick", f.dgNotes, EventArgs.Empty)
                    ' Checking cbShow is stored as DontShowUser = True, as the final database
                    ' check shows.
                    f.txtNote.Text = "Faster uploads and logs" : f.cbShow.Checked = True
                    f.btnUpdate.PerformClick()
                    fnState()
                    ' Selecting version 1.0 lists its note, which is then loaded and deleted after
                    ' the confirmation answered above.
                    f.cboVersion.SelectedItem = "1.0"
                    f.dgNotes.CurrentCell = f.dgNotes.Rows(0).Cells("Note")
                    CallMethod(f, "dgNotes_DoubleClick", f.dgNotes, EventArgs.Empty)
                    f.btnDelete.PerformClick()
                    fnState()
                End Sub)
            clickMenu(oMain, "ReleaseNotesToolStripMenuItem1_Click")
            Assert.True(noErrorShown(oWatch))
        End Using
        ' After the delete, 1.0 has no notes left and drops out of the version list, and the grid
        ' is empty.
        Assert.Equal({"1.1,1.0: Faster uploads", "1.1,1.0: Faster uploads and logs", "1.1: "}, strSteps)
        ' Only the edited 1.1 note remains, with its list order 1 and the hidden flag set by the
        ' update.
        Assert.Equal("1.1,1,Faster uploads and logs,True", String.Join(",", rows(oSession.LicenseDsn, "Select Version, listorder, note, DontShowUser from tblReleaseNotes").Single.ItemArray))
    End Sub

    <Fact>
    Public Sub MiscCountsListsAddsAndUpdatesACompanysCounts()
        Dim oSession As New LicensedSession(bIsPartner:=True)
        Dim oMain As MyMainForm = mainForm(oSession)
        ' Company CO-1 already has one count, Employees = 12, which the update later changes.
        LicensedSession.Run(oSession.GlxDsn, "Insert into company (ActiveFileGUID, CompanyName, GUIDType) values ('CO-1', 'Alpha', 'F')")
        LicensedSession.Run(oSession.GlxDsn, "Insert into miscCounts (PeerComparisonGUID, ValueName, [Date], [Value]) values ('CO-1', 'Employees', '2024-01-31', 12)")
        Dim strGrid As String = ""
        Using oWatch As New DialogWatcher
            oWatch.InDialog(Of frmCounts)(
                Sub(f)
                    Assert.Equal("Alpha: Employees", f.cboCompanies.Text & ": " & GridColumn(f.dgValues, "ValueName"))
                    f.cboValueName.Text = "Customers" : f.txtValue.Text = "40"
                    f.btnAdd.PerformClick()
                    ' The Employees row is found by value because the new Customers row sorts
                    ' ahead of it.
                    f.dgValues.CurrentCell = f.dgValues.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("ValueName").Value) = "Employees").Cells(0)
                    CallMethod(f, "dgValues_DoubleClick", f.dgValues, EventArgs.Empty)
                    f.txtValue.Text = "15"
                    f.btnUpdate.PerformClick()
                    ' The value-name combo must be enabled again after the update so a new name
                    ' can be typed.
                    Assert.True(f.cboValueName.Enabled)
                    strGrid = GridColumn(f.dgValues, "ValueName") & "/" & GridColumn(f.dgValues, "Value")
                End Sub)
            clickMenu(oMain, "MiscCountsToolStripMenuItem_Click")
            Assert.True(noErrorShown(oWatch))
        End Using
        ' Two counts show: Customers at 40 and Employees changed from 12 to 15.
        Assert.Equal("Customers,Employees/40,15", strGrid)
    End Sub

    <Fact>
    Public Sub ActivationsAssignDeactivateResetAndPoolAPartnersCodes()
        Dim oSession As New LicensedSession(bIsPartner:=True)
        lic(oSession, "Insert into tblCustomers (Customerid, CompanyName, AssignedByPartnerID, Consultantid) values (2, 'Acme', 5, 0)")
        lic(oSession, "Insert into tblCustomerLicenses (LicenseGuid, ModuleID, QBCompanyName_machinename, GUIDType, Customerid, PartnerId) values ('ACME-PC', 'Computer', 'acme-pc', 'C', 2, 5)")
        ' Acme's file licence ACME-FILE, module 16, is the one the activated code below points to.
        lic(oSession, "Insert into tblCustomerLicenses (LicenseGuid, ModuleID, QBCompanyName_machinename, GUIDType, Customerid, PartnerId) values ('ACME-FILE', '16', 'Acme Books', 'U', 2, 5)")
        ' Three distinct codes of module 16 for partner 5: one free, one assigned to Acme but not
        ' used, and one activated on ACME-FILE.
        Const Available As String = "00000000-0000-0000-0000-00000000000a", Assigned As String = "00000000-0000-0000-0000-00000000000b", Activated As String = "00000000-0000-0000-0000-00000000000c"
        lic(oSession, "Insert into tblPartnerLicenses (ActivationCode, PartnerId, ModuleId, GuidType) values ('" & Available & "', 5, '16', 'U')")
        lic(oSession, "Insert into tblPartnerLicenses (ActivationCode, PartnerId, ModuleId, GuidType, CustomerID, Notes) values ('" & Assigned & "', 5, '16', 'U', 2, 'for Acme')")
        lic(oSession, "Insert into tblPartnerLicenses (ActivationCode, PartnerId, ModuleId, GuidType, CustomerID, LicenseGuid, ActivationDate) values ('" & Activated & "', 5, '16', 'U', 2, 'ACME-FILE', GETDATE())")
        ' A pool code has module POOL and an empty GuidType until it is moved to a real module.
        lic(oSession, "Insert into tblPartnerLicenses (PartnerId, ModuleId, GuidType) values (5, 'POOL', '')")
        Dim oMain As MyMainForm = mainForm(oSession)
        Dim strSteps As New List(Of String)
        Using oWatch As New DialogWatcher
            ' The deactivate, pool-return and pool-assign confirmations are all answered up front,
            ' since the dialogs opened by these clicks need them.
            oWatch.Answers("License will be permanatly deleted") = "Yes"
            oWatch.Answers("Return Code to Activation Pool?") = "Yes"
            oWatch.Answers("OK to assign licenses from Pool?") = "Yes"
            oWatch.InDialog(Of frmPartnerMaint)(
                Sub(f)
                    ' each module's available / assigned / activated codes; a clicked count lists its codes
                    Dim fnWork As Action(Of String, String) = Sub(strColumn, strCode)
                                                                 ' A cell of the first module row is chosen in the
                                                                 ' column of the count clicked, and the selection
                                                                 ' handler refills dgActivations with the codes
                                                                 ' behind that count.
                                                                 f.dgLicenseGuid.CurrentCell = f.dgLicenseGuid.Rows(0).Cells(strColumn)
                                                                 CallMethod(f, "dgLicenseGuid_SelectionChanged", f.dgLicenseGuid, EventArgs.Empty)
                                                                 Dim oRow As DataGridViewRow = f.dgActivations.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("ActivationCode").Value) = strCode)
                                                                 f.dgActivations.CurrentCell = oRow.Cells("ActivationCode")
                                                                 ' Double-clicking a code opens the dialog for it: a
                                                                 ' free code opens the activate form, and an assigned
                                                                 ' or activated code opens the deactivate form.
                                                                 CallMethod(f, "dgActivations_CellDoubleClick", f.dgActivations, New DataGridViewCellEventArgs(0, oRow.Index))
                                                                 ' Records free/assigned/activated for the module
                                                                 ' after each action, for example 1/1/1 becoming
                                                                 ' 0/2/1 once the free code is assigned.
                                                                 strSteps.Add(String.Join("/", {"ActivationsRemaining", "Assigned", "Activated"}.Select(Function(c) f.dgLicenseGuid.Rows(0).Cells(c).Value)))
                                                             End Sub
                    strSteps.Add(GridColumn(f.dgLicenseGuid, "ModuleName") & " " & String.Join("/", {"ActivationsRemaining", "Assigned", "Activated"}.Select(Function(c) f.dgLicenseGuid.Rows(0).Cells(c).Value)))
                    fnWork("ActivationsRemaining", Available)
                    fnWork("Activated", Activated)
                    fnWork("Assigned", Assigned)
                    ' Opens the pool dialog, which moves the pool code to the module chosen there.
                    f.PoolActivationsToolStripMenuItem.PerformClick()
                    strSteps.Add(String.Join(",", f.dgLicenseGuid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("ModuleName").Value & " " & r.Cells("ActivationsRemaining").Value)))
                End Sub)
            oWatch.InDialog(Of frmPartnerActivate)(
                Sub(f)
                    ' Assigns the free code to customer 2 with a note, which is read back from the
                    ' database at the end.
                    f.cboAssignTo.SelectedValue = 2
                    f.txtNotes.Text = "second file"
                    f.btnAssign.PerformClick()
                End Sub)
            oWatch.InDialog(Of frmPartnerDeactivate)(
                Sub(f)
                    Assert.Equal("Acme", f.lblCompanyName.Text)
                    ' The deactivate form handles both codes. For the activated code it offers
                    ' Deactivate, making the counts 1/2/0. For the assigned code it offers a
                    ' return to the pool, making them 2/1/0.
                    If f.btnDeactivate.Visible Then f.btnDeactivate.PerformClick() Else f.btnPoolReturn.PerformClick()
                End Sub)
            oWatch.InDialog(Of frmIssuePoolActivations)(
                Sub(f)
                    ' The change-committed handler is called by hand so the form reacts to the
                    ' chosen module before Assign.
                    f.cboModules.SelectedValue = "17"
                    CallMethod(f, "cboModules_SelectionChangeCommitted", f.cboModules, EventArgs.Empty)
                    f.btnAssign.PerformClick()
                End Sub)
            clickMenu(oMain, "ActivationsToolStripMenuItem_Click")
            Assert.True(noErrorShown(oWatch))
        End Using
        ' assigned to Acme; deactivated (Acme's licence and its then lone computer licence go, a
        ' new code takes the place of the old); assigned code reset; the pool code moved to module 17
        Assert.Equal({"CSV Update 1/1/1", "0/2/1", "1/2/0", "2/1/0", "CSV Update 2,Cyteza Mapping 1"}, strSteps)
        Assert.Equal("2,second file", String.Join(",", rows(oSession.LicenseDsn, "Select CustomerID, Notes from tblPartnerLicenses where ActivationCode = '" & Available & "'").Single.ItemArray))
        Assert.False(IsDBNull(rows(oSession.LicenseDsn, "Select DeactivationDate from tblPartnerLicenses where ActivationCode = '" & Activated & "'").Single()(0)))
        ' Deactivating the file licence also removes Acme's Computer licence, so customer 2 has no
        ' licences left.
        Assert.Empty(rows(oSession.LicenseDsn, "Select * from tblCustomerLicenses where Customerid = 2"))
        ' The one pool code now carries module 17 and type F, and no POOL row remains.
        Assert.Equal("17,F", String.Join(",", rows(oSession.LicenseDsn, "Select ModuleId, GuidType from tblPartnerLicenses where ModuleId in ('POOL', '17')").Single.ItemArray))
    End Sub

    <Fact>
    Public Sub PoolActivationsOfTheAdministratorMoveThePoolOfThePartnerChosen()
        Dim oSession As LicensedSession = adminSession()
        lic(oSession, "Insert into tblCustomers (Customerid, CompanyName, PartnerID, AssignedByPartnerID, Consultantid) values (3, 'Partner Five', 5, 5, 0)")
        ' Partner 5 gets three pool codes and administrator 1 gets one, so the final counts show
        ' which partner's pool was used.
        For Each iPartner As Integer In {5, 5, 5, 1}
            lic(oSession, "Insert into tblPartnerLicenses (PartnerId, ModuleId, GuidType) values (@partner, 'POOL', '')", New SqlParameter("@partner", iPartner))
        Next
        mainForm(oSession)
        ' The form is built for partner 1 and shown directly, so its handlers are called by hand
        ' in the order a user would work.
        Using oWatch As New DialogWatcher, f As New frmIssuePoolActivations(oSession.PartnerSettings, 1)
            oWatch.Answers("OK to assign licenses from Pool?") = "Yes"
            f.Show()
            f.cboPartners.SelectedValue = 5
            CallMethod(f, "cboPartners_SelectionChangeCommitted", f.cboPartners, EventArgs.Empty)
            ' Choosing partner 5 shows its three pool codes, not the administrator's one.
            Assert.Equal("3", f.lblLicAvailable.Text)
            f.cboModules.SelectedValue = "15"
            CallMethod(f, "cboModules_SelectionChangeCommitted", f.cboModules, EventArgs.Empty)
            f.cboCount.Text = "2"
            CallMethod(f, "btnAssign_Click", f.btnAssign, EventArgs.Empty)
            ' Assigning 2 of the 3 codes leaves 1 available.
            Assert.Equal("1", f.lblLicAvailable.Text)
            Assert.True(noErrorShown(oWatch))
        End Using
        Dim dtPool As DataTable = LicensedSession.Query(oSession.LicenseDsn, "Select PartnerId, ModuleId, GuidType, count(*) from tblPartnerLicenses group by PartnerId, ModuleId, GuidType order by PartnerId, ModuleId")
        ' The administrator's pool code is untouched. Partner 5 keeps one POOL code and two codes
        ' of module 15 with type Q.
        Assert.Equal("1 POOL  1,5 15 Q 2,5 POOL  1", String.Join(",", dtPool.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray))))
    End Sub

    <Fact>
    Public Sub ConsultantMaintMakesAConsultantAndGivesItTheCustomersLicences()
        Dim oSession As New LicensedSession(bIsPartner:=True)
        lic(oSession, "Insert into tblCustomers (Customerid, CompanyName, AssignedByPartnerID, Consultantid) values (2, 'Acme', 5, 0)")
        lic(oSession, "Insert into tblCustomers (Customerid, CompanyName, AssignedByPartnerID, Consultantid) values (3, 'Books & Co', 5, 0)")
        ' Acme's QuickBooks Online licence is the one the consultant is given and then loses.
        lic(oSession, "Insert into tblCustomerLicenses (LicenseGuid, ModuleID, QBCompanyName_machinename, GUIDType, Customerid, PartnerId) values ('ACME-QBO', '15', 'Acme Online', 'Q', 2, 5)")
        Dim oMain As MyMainForm = mainForm(oSession)
        Dim strSteps As New List(Of String)
        Using oWatch As New DialogWatcher
            oWatch.InDialog(Of frmConsultantLicenses)(
                Sub(f)
                    ' Records the consultant's name, the licences that can be added and the
                    ' licences the consultant holds after each step.
                    Dim fnState As Action = Sub() strSteps.Add(f.cboConsultant.Text & ": " & GridColumn(f.dgLicenseOptions, "CompanyName") & " / " & GridColumn(f.dglicenseCompany, "lcCompanyName"))
                    fnState()
                    ' btnAddDel opens the consultant dialog below. When it closes, Books & Co is
                    ' the chosen consultant, and Acme's licence is among the licences that can be
                    ' added.
                    f.btnAddDel.PerformClick()
                    fnState()
                    ' Licences are picked through the chkAdd check-box cell, and the Add button
                    ' moves every checked row.
                    f.dgLicenseOptions.Rows(0).Cells("chkAdd").Value = True
                    f.btnAdd.PerformClick()
                    fnState()
                    ' The consultant row has consultant 1, partner 5 and the licence guid of
                    ' Acme's file.
                    strSteps.Add(String.Join(",", rows(oSession.LicenseDsn, "Select Consultantid, PartnerId, LicenseGuid from tblConsultants").Single.ItemArray))
                    f.dglicenseCompany.Rows(0).Cells("chkDel").Value = True
                    f.btnDelete.PerformClick()
                    fnState()
                End Sub)
            ' the partner's customer Books & Co is made a consultant
            oWatch.InDialog(Of frmConsultantMaint)(
                Sub(f)
                    Dim oRow As DataGridViewRow = f.dgCustomers.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("CompanyName").Value) = "Books & Co")
                    f.dgCustomers.CurrentCell = oRow.Cells("CompanyName")
                    ' A left click on the customer row makes it a consultant. The handler is
                    ' called with column 0 and the row's index, as the grid would pass them.
                    CallMethod(f, "dgCustomers_CellMouseClick", f.dgCustomers, New DataGridViewCellMouseEventArgs(0, oRow.Index, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                    Assert.True(CBool(oRow.Cells("isConsult").Value))
                    ' the row keeps the new number, which removing the consultant again deletes by
                    Assert.Equal(1, CInt(oRow.Cells("Consultantid").Value))
                End Sub)
            clickMenu(oMain, "ConsultantMaintToolStripMenuItem_Click")
            Assert.True(noErrorShown(oWatch))
        End Using
        ' The first state is empty because no consultant exists until the maintenance dialog makes
        ' one.
        Assert.Equal({": " & " / ", "Books & Co: Acme Online / ", "Books & Co:  / Acme Online", "1,5,ACME-QBO", "Books & Co: Acme Online / "}, strSteps)
        Assert.Empty(rows(oSession.LicenseDsn, "Select * from tblConsultants"))
        ' Removing the licence deletes only the tblConsultants row; customer 3 keeps consultant
        ' number 1.
        Assert.Equal(1, oSession.License.GetConsultantId(3))
    End Sub

    <Fact>
    Public Sub ServersKeepThePartnersServersWithTheirPasswordsEncrypted()
        Dim oSession As New LicensedSession(bIsPartner:=True)
        Dim oMain As MyMainForm = mainForm(oSession)
        Dim oSecurity As New SecurityManagement
        Dim strSteps As New List(Of String)
        Using oWatch As New DialogWatcher
            ' Answers the confirmation the server delete asks for.
            oWatch.Answers("permantly Deleted") = "Yes"
            oWatch.InDialog(Of frmSQLServers)(
                Sub(f)
                    Dim fnPick As Action(Of String) = Sub(strDsn)
                                                          ' Picks a server by DSN name and double-clicks it so
                                                          ' its stored values, password included, load into
                                                          ' the edit fields.
                                                          f.dgServers.CurrentCell = f.dgServers.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("DSNName").Value) = strDsn).Cells("DSNName")
                                                          CallMethod(f, "dgServers_DoubleClick", f.dgServers, EventArgs.Empty)
                                                      End Sub
                    strSteps.Add(GridColumn(f.dgServers, "DSNName"))
                    ' a stored server connects with its decrypted password
                    fnPick("GLXDB")
                    ' The stored GLXDB server connects with its password shown as "tester", so the
                    ' form decrypts the stored password when loading.
                    f.btnTest.PerformClick()
                    strSteps.Add(f.txtPassword1.Text & " " & f.statusbar.Text)
                    f.btnCancel.PerformClick()
                    ' a new server (refused while its passwords differ or its name and types exist),
                    ' its password changed, then deleted
                    f.txtDSNName.Text = "GLXDB" : f.cboServerType.Text = "PROD" : f.cboOemType.Text = "GLX" : f.txtServer.Text = "db.example"
                    ' The two passwords differ on purpose. That is checked before the duplicate
                    ' name, which is why the first refusal is about passwords even though GLXDB
                    ' and GLX already exist.
                    f.txtDB.Text = "Source" : f.txtUserName.Text = "reader" : f.txtPassword1.Text = "secret1" : f.txtPassword2.Text = "secret"
                    f.btnAdd.PerformClick()
                    strSteps.Add(f.statusbar.Text)
                    f.txtPassword2.Text = "secret1"
                    f.btnAdd.PerformClick()
                    strSteps.Add(f.statusbar.Text)
                    ' A new DSN name and OEM type make the entry unique for partner 5, so the
                    ' third Add succeeds.
                    f.txtDSNName.Text = "SRCDB" : f.cboOemType.Text = "SRC"
                    f.btnAdd.PerformClick()
                    Dim strStored As String = rows(oSession.LicenseDsn, "Select pword from SQLServers where DSNName = 'SRCDB' and PartnerId = 5").Single()(0).ToString
                    ' The stored password is not the typed text, and
                    ' SecurityManagement.DecryptData turns it back into "secret1".
                    strSteps.Add(f.statusbar.Text & " " & (strStored <> "secret1") & " " & oSecurity.DecryptData(strStored))
                    fnPick("SRCDB")
                    f.txtPassword1.Text = "secret2" : f.txtPassword2.Text = "secret2"
                    f.btnUpdate.PerformClick()
                    ' Updating a server encrypts the new password in the same way.
                    strSteps.Add(f.statusbar.Text & " " & oSecurity.DecryptData(rows(oSession.LicenseDsn, "Select pword from SQLServers where DSNName = 'SRCDB'").Single()(0).ToString))
                    fnPick("SRCDB")
                    f.btnDelete.PerformClick()
                    ' After the delete, the list is back to the three starting servers.
                    strSteps.Add(f.statusbar.Text & " " & GridColumn(f.dgServers, "DSNName"))
                End Sub)
            clickMenu(oMain, "ManageServersToolStripMenuItem1_Click")
            Assert.True(noErrorShown(oWatch))
        End Using
        Assert.Equal({"CYTDB,ERRDB,GLXDB", "tester Connection Successful!", "Passwords do not match", "DSN Name and types already Exists for this Partner", "Record Added. True secret1", "Record Updated. secret2", "Record Deleted. CYTDB,ERRDB,GLXDB"}, strSteps)
    End Sub

    <Fact>
    Public Sub CustomizeElveNixSavesThePartnersSettingsAndLogo()
        Dim oSession As New LicensedSession(bIsPartner:=True)
        lic(oSession, "Insert into tblProductVersions (product, pcversion, databaseversion) values ('ElveNix', '1.0', '1')")
        ' Every partner row gets a red PNG as its stored logo and a minimum app version of 1.0,
        ' since the update has no Where clause.
        lic(oSession, "Update tblPartnerPCdata set MinAppVersion = '1.0', logoimagename = 'logo.png', imageBlobFile = @logo", New SqlParameter("@logo", logo(Color.Red)))
        Dim oMain As MyMainForm = mainForm(oSession)
        ' the log folder, where logos are kept, as the start-up builds it when none is saved yet
        UpdateSysParms(getActiveGuid(), "TempDirectory", "", "")
        Assert.Equal("ok", oMain.setDefaultLogLocation())
        ' Any newlogo.png left in the log folder by an earlier run is removed first, so the logo
        ' found at the end must come from this save.
        File.Delete(Path.Combine(Global.ObraLio.My.MyProject.Application.Log.DefaultFileLogWriter.CustomLocation, "newlogo.png"))
        Dim strNewLogo As String = Path.Combine(NewTempDir(), "newlogo.png")
        ' The new logo is blue, so red, "1,0,0", and blue, "0,0,1", tell the old and new logos
        ' apart.
        File.WriteAllBytes(strNewLogo, logo(Color.Blue))
        Dim strStatus As String = "", strShownLogo As String = ""
        Using oWatch As New DialogWatcher
            oWatch.InDialog(Of frmPartnerPCData)(
                Sub(f)
                    ' The form shows the stored red logo when it opens.
                    strShownLogo = colourOf(f.PictureBox1.Image)
                    Assert.Equal("GLXDB", f.cboGLXRepo.Text)
                    f.txtNameToShow.Text = "Partner Five Reports"
                    f.txtPhone.Text = "555-0100"
                    ' Update Image opens a file dialog, which the watcher answers with the blue
                    ' PNG.
                    f.btnImage.PerformClick()
                    f.btnSave.PerformClick()
                    strStatus = f.Statusbar.Text
                End Sub)
            ' the logo picked with "Update Image"
            oWatch.PickFile(strNewLogo)
            clickMenu(oMain, "ManagePartnerScreensToolStripMenuItem_Click")
            Assert.True(noErrorShown(oWatch))
        End Using
        Assert.Equal("1,0,0", strShownLogo)
        Assert.Equal("Record Updated...", strStatus)
        Dim oRow As DataRow = rows(oSession.LicenseDsn, "Select NametoShow, PartnerPhone, logoimagename, imageBlobFile from tblPartnerPCdata where PartnerId = 5").Single
        ' Take(3) leaves out the blob, which is decoded as an image and checked by colour.
        Assert.Equal("Partner Five Reports,555-0100,newlogo.png", String.Join(",", oRow.ItemArray.Take(3)))
        Using oStream As New MemoryStream(CType(oRow("imageBlobFile"), Byte())), oSaved As New Bitmap(oStream)
            Assert.Equal("0,0,1", colourOf(oSaved))
        End Using
        ' the main window shows the new name and logo, and after a restart the partner's settings find the logo file
        Assert.Equal("Partner Five Reports", oMain.lPartnerSettings.NametoShow)
        ' Saving also updates the open main window's settings and logo without a restart.
        Assert.Equal("0,0,1", colourOf(oMain.PictureBox1.Image))
        ' A new PartnerSettings reads the logo file from disk, and that file is the blue one.
        Using oLogo As Image = Image.FromFile(New PartnerSettings(oSession.LicenseDsn, LicensedSession.PartnerId).LogoFilename)
            Assert.Equal("0,0,1", colourOf(oLogo))
        End Using
    End Sub

    <Fact>
    Public Sub ReviewErrorsSavesSentFilesAndDeletesErrors()
        Dim oSession As LicensedSession = adminSession()
        ' the administrator's customer number is not its partner id; another partner is customer 1
        lic(oSession, "Update tblCustomers set Customerid = 9")
        lic(oSession, "Update tblCustomerLicenses set Customerid = 9")
        lic(oSession, "Insert into tblCustomers (Customerid, CompanyName, PartnerID, AssignedByPartnerID, Consultantid) values (1, 'Alpha Partners', 5, 5, 0)")
        ' Two ElveNix errors, one with a stored file of four bytes, and one error of another
        ' product that the form must not list.
        For Each oError As Object() In {New Object() {"Disk full", "logs.zip", New Byte() {80, 75, 5, 6}, "ElveNix"}, New Object() {"Timeout", "", DBNull.Value, "ElveNix"}, New Object() {"Other product", "", DBNull.Value, "Other"}}
            LicensedSession.Run(oSession.ErrDsn, "Insert into tblErrors (MachineGuid, ErrorLogdate, ErrorMsg, FileName, SentFiles, CompanyName, MachineName, Product) values ('M1', GETDATE(), @msg, @file, @blob, 'Acme', 'acme-pc', @product)",
                                New SqlParameter("@msg", oError(0)), New SqlParameter("@file", oError(1)), New SqlParameter("@blob", SqlDbType.VarBinary) With {.Value = oError(2)}, New SqlParameter("@product", oError(3)))
        Next
        Dim strDir As String = NewTempDir()
        ' Saved files go to this folder, so the file written by Save to Disk can be read back.
        UpdateSysParms("MACHINE", "ErrorFileSaveDir", strDir, "")
        Dim oMain As MyMainForm = mainForm(oSession)
        ' Starts the notification count at 2 so the review visibly resets it.
        oMain.lblNotifications.Text = "2"
        Dim strSteps As New List(Of String)
        Using oWatch As New DialogWatcher
            oWatch.Answers("OK to Delete File(s)") = "Yes"
            oWatch.InDialog(Of frmErrorReview)(
                Sub(f)
                    ' The messages are sorted before joining, so the check does not depend on the
                    ' grid's row order.
                    strSteps.Add(f.cboPartners.Text & ": " & String.Join(",", GridColumn(f.dgErrors, "ErrorMsg").Split(","c).OrderBy(Function(m) m)))
                    ' Marks the logs.zip row through its Action check box; save and delete both
                    ' work on the marked rows.
                    f.dgErrors.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("FileName").Value) = "logs.zip").Cells("Action").Value = True
                    f.btnSavetoDisk.PerformClick()
                    strSteps.Add(f.Statusbar.Text)
                    f.BtnDelete.PerformClick()
                    strSteps.Add(f.Statusbar.Text & ": " & GridColumn(f.dgErrors, "ErrorMsg"))
                End Sub)
            clickMenu(oMain, "ReviewErrorsToolStripMenuItem_Click")
            Assert.True(noErrorShown(oWatch))
        End Using
        ' The other product's error is left out, and Delete removes only the marked Disk full row.
        Assert.Equal({"Test Customer: Disk full,Timeout", "File(s) Saved", "Records Deleted: Timeout"}, strSteps)
        ' The saved file holds exactly the bytes stored in SentFiles.
        Assert.Equal(New Byte() {80, 75, 5, 6}, File.ReadAllBytes(Path.Combine(strDir, "logs.zip")))
        ' Two rows remain: Timeout, and the other product's error, which was never shown.
        Assert.Equal(2, rows(oSession.ErrDsn, "Select * from tblErrors").Length)
        Assert.Equal("0", oMain.lblNotifications.Text)
        Assert.NotEqual("", GetSysParm("ErrorReview", "MACHINE", "", False))
    End Sub

    <Fact>
    Public Sub UpdateUatLicensesLicensesTheRepositorysCompaniesOnce()
        Dim oSession As New LicensedSession(bIsPartner:=True)
        ' Runs as a UAT machine for this test only; Dispose restores the setting.
        Global.ObraLio.My.MySettings.Default.DevMachine = "UAT"
        Dim oMain As MyMainForm = mainForm(oSession)
        ' A type F company and a type Q company in the GLX repository.
        For Each strCompany As String() In {New String() {"CO-F", "Alpha", "F"}, New String() {"CO-Q", "Beta", "Q"}}
            LicensedSession.Run(oSession.GlxDsn, "Insert into company (ActiveFileGUID, CompanyName, GUIDType) values (@guid, @name, @type)",
                                New SqlParameter("@guid", strCompany(0)), New SqlParameter("@name", strCompany(1)), New SqlParameter("@type", strCompany(2)))
        Next
        ' Model pointers to CO-X, which is not a company, and to CO-F, which is already one.
        For Each strPointer As String() In {New String() {"CO-X", "Gamma"}, New String() {"CO-F", "Alpha"}}
            LicensedSession.Run(oSession.CytezaDsn, "Insert into ahapointers (ModelName, ModelVersion, SourceName, Sourcepk) values ('Model A', 1, @name, @pk)",
                                New SqlParameter("@name", strPointer(1)), New SqlParameter("@pk", strPointer(0)))
        Next
        Using oWatch As New DialogWatcher
            oWatch.Answers("License Environment back to the default") = "Yes"
            ' Two runs show that licences are not doubled: CO-F, found both as a company and as a
            ' pointer, still gets a single licence.
            For iRun As Integer = 1 To 2
                clickMenu(oMain, "UpdateLicenseToolStripMenuItem_Click")
            Next
            Assert.Equal("UAT Licenses are now in sync with your UAT customer database", oMain.statusbar.Text)
            Assert.True(noErrorShown(oWatch))
        End Using
        Dim dtLicences As DataTable = LicensedSession.Query(oSession.LicenseDsn, "Select LicenseGuid, ModuleID, QBCompanyName_machinename, GUIDType, Customerid, PartnerId from tblCustomerLicenses where ModuleID <> 'Computer' order by LicenseGuid")
        ' The type F company gets module 2, the type Q company module 15, and the pointer-only
        ' CO-X module 17, all for customer 1 and partner 5.
        Assert.Equal("CO-F 2 Alpha F 1 5,CO-Q 15 Beta Q 1 5,CO-X 17 Gamma F 1 5", String.Join(",", dtLicences.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray))))
        ' each licence has its activated code, and every run adds 20 new codes for each of five modules
        Assert.Equal(3, rows(oSession.LicenseDsn, "Select * from tblPartnerLicenses where ActivationDate is not null").Length)
        ' Two runs times five modules times 20 codes gives 200 unassigned codes for partner 5.
        Assert.Equal(200, rows(oSession.LicenseDsn, "Select * from tblPartnerLicenses where CustomerID is null and PartnerId = 5").Length)
    End Sub

    <Fact>
    Public Sub PartnerDemoOpensTheModelAndThePartnerSettingsReadOnly()
        Dim oSession As New LicensedSession(bIsPartner:=True)
        Dim oMain As MyMainForm = mainForm(oSession)
        Dim strSettings As String = "", strModel As String = ""
        Using oWatch As New DialogWatcher
            ' Captures the partner name, the GLX repository and whether Save is enabled, which is
            ' False in the read-only view.
            oWatch.InDialog(Of frmPartnerPCData)(Sub(f) strSettings = f.txtNameToShow.Text & "," & f.cboGLXRepo.Text & "," & f.btnSave.Enabled)
            oWatch.InDialog(Of frmCYTEZAModel)(Sub(f) strModel = f.Statusbar.Text)
            ' The two read-only menus are clicked one after the other; each opens its own dialog,
            ' and the actions above capture what each form shows.
            clickMenu(oMain, "CustomizeElveNixReadOnlyToolStripMenuItem_Click")
            clickMenu(oMain, "ManageModelreadOnlyToolStripMenuItem_Click")
            Assert.True(noErrorShown(oWatch))
        End Using
        ' (the partner has no logo yet)
        Assert.Equal("Test Partner,GLXDB,False", strSettings)
        ' The model form opens empty, with the status text asking for a model file or a new node.
        Assert.Equal("Load an existing rdef file or add a new node to start a new model", strModel)
    End Sub
End Class
