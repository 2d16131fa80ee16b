Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection

''' <summary>
''' The main window's jobs and its Help and Options menus, behind the licence check: the window is
''' left as a licensed start leaves it, on a licence database and repositories on the SQL Server
''' stand-in.
''' </summary>
Public Class MainWindowTests
    ''' <summary>
    ''' The four company GUIDs. Each one is used as the company's ActiveFileGUID in the company
    ''' tables and as its LicenseGuid in tblCustomerLicenses. That shared value links a combo item,
    ''' its accounts and its licence row. Because the values are fixed and readable, tests can paste
    ''' them straight into SQL and assertions.
    ''' </summary>
    Private Const GuidDesktop As String = "11111111-aaaa-4000-8000-000000000001"
    Private Const GuidOnline As String = "22222222-aaaa-4000-8000-000000000002"
    Private Const GuidUpload As String = "33333333-aaaa-4000-8000-000000000003"
    ''' <summary>
    ''' The type P company is licensed to customer 2, not to the test customer. It therefore shows
    ''' up only for roles that see beyond the customer's own licences: the consultant given it in
    ''' tblConsultants, the partner, and the administrator.
    ''' </summary>
    Private Const GuidSage As String = "44444444-aaaa-4000-8000-000000000004"

    ''' <summary>
    ''' The program's own main window (the default instance, which Options reaches as MyMainForm)
    ''' with what a licensed start sets; its Load is not run. Companies: Desktop, Online and Upload
    ''' licensed to the customer, a Sage one licensed to another customer of the partner.
    ''' </summary>
    Private Shared Function licensedWindow(ByVal oSession As LicensedSession) As MyMainForm
        ' The default instance is requested so that FrmOptions, which reaches the main window as
        ' MyMainForm, works on this same object. Load is skipped, so buildGuidTypes is called
        ' directly to build the company types that the type filter tests select from.
        Dim oMain As MyMainForm = oSession.NewMainWindow(bDefaultInstance:=True)
        CallMethod(oMain, "buildGuidTypes")
        ' Customer 2 is the partner's other customer. The Licenses tab finds its name, "Other
        ' Customer", by looking up the Customerid on the type P licence.
        LicensedSession.Run(oSession.LicenseDsn, "Insert into tblCustomers (Customerid, CompanyName, AssignedByPartnerID, Consultantid) values (2, 'Other Customer', 5, 0)")
        ' Each array holds guid, company name, GUIDType, ModuleID and Customerid, in that order.
        ' For example, Online Co is type Q with module 15 for customer 1, and the type P company
        ' has module 22 for customer 2.
        For Each strCompany As String() In {New String() {GuidDesktop, "Desk Co", "F", "2", "1"}, New String() {GuidOnline, "Online Co", "Q", "15", "1"},
                                             New String() {GuidUpload, "Upload Co", "U", "16", "1"}, New String() {GuidSage, "Sage Co", "P", "22", "2"}}
            ' The company row goes into both the Cyteza and the GLX database. The delete test
            ' checks that both copies are gone.
            For Each strDsn As String In {oSession.CytezaDsn, oSession.GlxDsn}
                LicensedSession.Run(strDsn, "Insert into company (ActiveFileGUID, CompanyName, GUIDType) values (@guid, @name, @type)",
                                    New SqlParameter("@guid", strCompany(0)), New SqlParameter("@name", strCompany(1)), New SqlParameter("@type", strCompany(2)))
            Next
            ' Every licence is given PartnerId 5 and isBeingTransferred 0. The customer id is
            ' converted to Int because the array holds strings. QBCompanyName_machinename carries
            ' the company name, which is the column the licence grid assertions read.
            LicensedSession.Run(oSession.LicenseDsn, "Insert into tblCustomerLicenses (LicenseGuid, ModuleID, QBCompanyName_machinename, GUIDType, Customerid, PartnerId, isBeingTransferred) values (@guid, @module, @name, @type, @cust, 5, 0)",
                                New SqlParameter("@guid", strCompany(0)), New SqlParameter("@module", strCompany(3)), New SqlParameter("@name", strCompany(1)),
                                New SqlParameter("@type", strCompany(2)), New SqlParameter("@cust", CInt(strCompany(4))))
        Next
        ' The company combo is left unfilled here. Tests call updateCompanyList themselves before
        ' reading or selecting companies.
        Return oMain
    End Function

    ''' <summary>
    ''' The program's log moved to a new temp folder by the start-up's own WriteableDirectory, under
    ''' the program's name (the test host's otherwise); put back in the user's folder after.
    ''' </summary>
    Private Class TestLog
        Implements IDisposable
        ''' <summary>
        ''' The default file log writer belongs to the whole application. Capturing it once lets
        ''' Dispose restore exactly the writer that the constructor changed.
        ''' </summary>
        Private ReadOnly mWriter As Logging.FileLogTraceListener = Global.ObraLio.My.MyProject.Application.Log.DefaultFileLogWriter
        ''' <summary>
        ''' The base name is read before the constructor renames it, so Dispose can put it back.
        ''' </summary>
        Private ReadOnly mstrBaseName As String = mWriter.BaseFileName
        Public ReadOnly FileName As String

        ''' <summary>
        ''' The base name is set to "ObraLio" before WriteableDirectory moves the log into the new
        ''' folder. That makes the file ObraLio.log there, which is the name FileName assumes. The
        ''' "ok" assertion stops the test at once if the directory was not accepted.
        ''' </summary>
        Public Sub New()
            Dim strDir As String = NewTempDir()
            mWriter.BaseFileName = "ObraLio"
            Assert.Equal("ok", LicensedSession.DefaultMainWindow().WriteableDirectory(strDir))
            FileName = Path.Combine(strDir, "ObraLio.log")
        End Sub

        ''' <summary>
        ''' Location returns to the user's application folder and the base name is restored, so
        ''' later tests log where they normally would. The temp folder and its log are left in
        ''' place.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            mWriter.Location = Logging.LogFileLocation.LocalUserApplicationDirectory
            mWriter.BaseFileName = mstrBaseName
        End Sub
    End Class

    ''' <summary>
    ''' Joins the CompanyName of every combo item in display order. An empty combo gives "", and
    ''' three items give for example "Desk Co,Online Co,Upload Co".
    ''' </summary>
    Private Shared Function companies(ByVal oMain As MyMainForm) As String
        Return String.Join(",", oMain.cboCompanies.Items.Cast(Of DataRowView).Select(Function(r) r("CompanyName").ToString))
    End Function

    ''' <summary>
    ''' Leaves out the placeholder row a DataGridView shows for adding data, so counts and searches
    ''' see only real rows.
    ''' </summary>
    Private Shared Function gridRows(ByVal oGrid As DataGridView) As IEnumerable(Of DataGridViewRow)
        Return oGrid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow)
    End Function

    ''' <summary>
    ''' Setting SelectedValue in code does not raise SelectionChangeCommitted, which Windows Forms
    ''' raises only for user changes. The handler is therefore called by reflection to run the
    ''' window's reaction to a pick. The guid must already be in the combo's items.
    ''' </summary>
    Private Shared Sub selectCompany(ByVal oMain As MyMainForm, ByVal strGuid As String)
        oMain.cboCompanies.SelectedValue = strGuid
        CallMethod(oMain, "cboCompanies_SelectionChangeCommitted", oMain.cboCompanies, EventArgs.Empty)
    End Sub

    ''' <summary>Accounts of a company in model "Model A", each "type,standardpk,active".</summary>
    Private Shared Sub addAccounts(ByVal oSession As LicensedSession, ByVal strGuid As String, ParamArray strAccounts As String())
        ' Each "type,standardpk,active" string is split on commas. The active flag is true only
        ' for "1", so "Expense,0,0" inserts an inactive Expense account with Standardpk "0". Every
        ' account is put in model "Model A".
        For Each strAccount As String() In strAccounts.Select(Function(a) a.Split(","c))
            LicensedSession.Run(oSession.GlxDsn, "Insert into Accounts (ActiveFileGUID, Model, AccountType, Standardpk, Active) values (@guid, 'Model A', @type, @std, @active)",
                                New SqlParameter("@guid", strGuid), New SqlParameter("@type", strAccount(0)), New SqlParameter("@std", strAccount(1)), New SqlParameter("@active", strAccount(2) = "1"))
        Next
    End Sub

    ''' <summary>Two active unmapped profit and loss accounts, an unmapped balance sheet one, an inactive one and a mapped one.</summary>
    Private Shared ReadOnly DeskAccounts As String() = {"Income,0,1", "OtherExpense,0,1", "Bank,0,1", "Expense,0,0", "Income,4000,1"}

    <Fact>
    Public Sub ShowOnlyFilterListsTheLicensedCompaniesOfOneType()
        Dim oSession As New LicensedSession()
        Using oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher
            ' Type Q leaves only Online Co. The licence label follows the first listed company,
            ' showing its GUID.
            oMain.cboGuidType.SelectedValue = "Q"
            CallMethod(oMain, "cboGuidType_SelectionChangeCommitted", oMain.cboGuidType, EventArgs.Empty)
            Assert.Equal("Online Co", companies(oMain))
            Assert.Equal(GuidOnline, oMain.lblLicense.Text)
            ' no Sage company of the customer's: the empty list leaves no company to delete
            oMain.cboGuidType.SelectedValue = "P"
            CallMethod(oMain, "cboGuidType_SelectionChangeCommitted", oMain.cboGuidType, EventArgs.Empty)
            Assert.Equal("", companies(oMain))
            ' A "Yes" is queued for the confirmation prompt, so the delete goes ahead to its
            ' lookup and reports that no company GUID could be found.
            oWatcher.Answers("Okay to proceed") = "Yes"
            CallMethod(oMain, "Button1_Click", oMain.btnDeleteCompany, EventArgs.Empty)
            Assert.Equal("Unable to locate Company Guid Id", oMain.statusbar.Text)
            ' Type "A" lists all three of the customer's companies. The type P company is still
            ' missing because its licence belongs to customer 2.
            oMain.cboGuidType.SelectedValue = "A"
            CallMethod(oMain, "cboGuidType_SelectionChangeCommitted", oMain.cboGuidType, EventArgs.Empty)
            Assert.Equal("Desk Co,Online Co,Upload Co", companies(oMain))
            ' The single dialog is the delete confirmation. The "Unable to locate" message goes to
            ' the status bar, not to a dialog.
            Assert.Equal(1, oWatcher.Seen.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Partners see every company and licence of their own; consultants the licences given them in
    ''' tblConsultants; customers their own licences; the administrator every licence.
    ''' </summary>
    <Fact>
    Public Sub AuthorisationFiltersFollowTheRole()
        Dim oSession As New LicensedSession()
        Using oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher
            ' One active unmapped account for Desk Co and one for the type P company. Each role's
            ' unmapped count and mapping grid then show which of these companies the role can see.
            addAccounts(oSession, GuidDesktop, "Income,0,1")
            addAccounts(oSession, GuidSage, "Expense,0,1")
            ' A machine licence of customer 9 under partner 9. No customer, consultant or partner
            ' 5 view includes it, so only the administrator's grid grows to 6 rows.
            LicensedSession.Run(oSession.LicenseDsn, "Insert into tblCustomerLicenses (LicenseGuid, ModuleID, GUIDType, Customerid, PartnerId) values ('machine-9', 'Computer', 'C', 9, 9)")
            ' Each check refreshes the list for the customer with type "A", then compares the
            ' combo, the unmapped label, the mapping counts grid and the licence grid. Licence
            ' names are sorted ordinally because grid order is not what is being tested. The
            ' ordinal sort puts lower-case "test-machine" after the capitalised names.
            Dim checkRole = Sub(strCompanies As String, strUnmapped As String, strCounted As String, strLicences As String)
                                ' The role changes between calls are only database updates. Each
                                ' check re-runs the window's queries, so the new role shows
                                ' without building a new window.
                                CallMethod(oMain, "updateCompanyList", LicensedSession.CustomerId, "A")
                                Assert.Equal(strCompanies, companies(oMain))
                                ' The label adds up unmapped accounts over the companies the role
                                ' sees: "1" for the customer (Desk Co only) and "2" for the
                                ' partner (Desk Co plus the type P company).
                                Assert.Equal(strUnmapped, oMain.lblUnmappedCount.Text)
                                CallMethod(oMain, "mappingstats_Enter", oMain, EventArgs.Empty)
                                Assert.Equal(strCounted, GridColumn(oMain.dgUnmapped, "companyname"))
                                CallMethod(oMain, "TabLicenses_Enter", oMain, EventArgs.Empty)
                                Assert.Equal(strLicences, String.Join(",", GridColumn(oMain.dgLicenses, "QBCompanyName_machinename").Split(","c).OrderBy(Function(s) s, StringComparer.Ordinal)))
                            End Sub
            ' customer: its own licences
            checkRole("Desk Co,Online Co,Upload Co", "1", "Desk Co", "Desk Co,Online Co,Upload Co,test-machine")
            ' consultant 7: the licences a partner gave it
            LicensedSession.Run(oSession.LicenseDsn, "Update tblCustomers set Consultantid = 7 where Customerid = 1")
            ' Consultant 7 is given only the type P licence by partner 5. Once the customer is
            ' tied to that consultant, it sees that company alone and loses its own three.
            LicensedSession.Run(oSession.LicenseDsn, "Insert into tblConsultants (Consultantid, PartnerId, LicenseGuid) values (7, 5, @guid)", New SqlParameter("@guid", GuidSage))
            checkRole("Sage Co", "1", "Sage Co", "Sage Co")
            ' partner 5: every company, the licences of partner 5
            LicensedSession.Run(oSession.LicenseDsn, "Update tblCustomers set PartnerID = 5 where Customerid = 1")
            ' As partner 5 it sees every company and licence of the partner, including customer
            ' 2's type P company, which brings the unmapped total to 2.
            checkRole("Desk Co,Online Co,Sage Co,Upload Co", "2", "Desk Co,Sage Co", "Desk Co,Online Co,Sage Co,Upload Co,test-machine")
            ' administrator (partner 1): every licence
            LicensedSession.Run(oSession.LicenseDsn, "Update tblCustomers set PartnerID = 1 where Customerid = 1")
            ' Partner 1 is treated as the administrator. Only the licence grid is checked: the
            ' four companies, test-machine and machine-9 make 6 rows.
            CallMethod(oMain, "TabLicenses_Enter", oMain, EventArgs.Empty)
            Assert.Equal(6, gridRows(oMain.dgLicenses).Count)
            ' None of the role changes raises a dialog.
            Assert.Empty(oWatcher.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub UnmappedIndicatorCountsActiveUnmappedProfitAndLossAccounts()
        Dim oSession As New LicensedSession()
        Using oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher
            ' Of the five accounts, only "Income,0,1" and "OtherExpense,0,1" are active, unmapped
            ' and profit and loss, giving "2". Bank is balance sheet, the Expense is inactive and
            ' the last Income is mapped to 4000.
            addAccounts(oSession, GuidDesktop, DeskAccounts)
            CallMethod(oMain, "ShowUnmappedCount")
            Assert.Equal("2", oMain.lblUnmappedCount.Text)
            ' Mapping every account to 4000 leaves nothing unmapped, and the label then turns
            ' green.
            LicensedSession.Run(oSession.GlxDsn, "Update Accounts set Standardpk = '4000'")
            CallMethod(oMain, "ShowUnmappedCount")
            Assert.Equal(Drawing.Color.Green, oMain.lblUnmappedCount.BackColor)
            Assert.Empty(oWatcher.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub DataUploadedTabListsTheLoadStatsOfTheSelectedCompany()
        Dim oSession As New LicensedSession()
        Using oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher
            ' Two January transactions (100 and 50.5) and one February transaction (20), all for
            ' Desk Co.
            For Each oTxn As Object() In {New Object() {"2024-01-10", 100D}, New Object() {"2024-01-20", 50.5D}, New Object() {"2024-02-05", 20D}}
                LicensedSession.Run(oSession.GlxDsn, "Insert into GeneralLedger (ActiveFileGUID, TransactionID, TransactionDate, Amount) values (@guid, 't', @date, @amount)",
                                    New SqlParameter("@guid", GuidDesktop), New SqlParameter("@date", CDate(oTxn(0))), New SqlParameter("@amount", oTxn(1)))
            Next
            ' The list is filled first because selectCompany can select only a guid that is
            ' already an item.
            CallMethod(oMain, "updateCompanyList", LicensedSession.CustomerId, "A")
            selectCompany(oMain, GuidDesktop)
            CallMethod(oMain, "QBdata_Enter", oMain.TabQBdata, EventArgs.Empty)
            ' Months come newest first, February (2) then January (1). January's row counts 2
            ' transactions, and its CheckSum is 100 + 50.5 = 150.5.
            Assert.Equal("2,1", GridColumn(oMain.dgQBdata, "TMONTH"))
            Assert.Equal("2024,2024", GridColumn(oMain.dgQBdata, "TYEAR"))
            Assert.Equal("1,2", GridColumn(oMain.dgQBdata, "transactionsloaded"))
            Assert.Equal(150.5D, CDec(oMain.dgQBdata.Rows(1).Cells("CheckSum").Value))
            ' Get Latest for a company with nothing loaded
            selectCompany(oMain, GuidOnline)
            ' Online Co has no GeneralLedger rows. Get Latest empties the grid and explains why on
            ' the status bar, with no dialog.
            CallMethod(oMain, "btnGetQBData_Click", oMain.btnGetQBData, EventArgs.Empty)
            Assert.Equal("", GridColumn(oMain.dgQBdata, "TMONTH"))
            Assert.Equal("No data has yet to be loaded for this company", oMain.statusbar.Text)
            Assert.Empty(oWatcher.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub MappingCountsTabCountsUnmappedAccountsPerCompanyAndModel()
        Dim oSession As New LicensedSession()
        Using oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher
            addAccounts(oSession, GuidDesktop, DeskAccounts)
            CallMethod(oMain, "mappingstats_Enter", oMain.tabMappingstats, EventArgs.Empty)
            Dim oRow As DataGridViewRow = oMain.dgUnmapped.Rows(0)
            ' Desk Co in Model A has 2 active unmapped profit and loss accounts, 1 active unmapped
            ' balance sheet account (Bank) and 1 inactive unmapped account (Expense). The mapped
            ' Income appears in none of them. The column names, "Unnmapped_active_PL" included,
            ' are spelled exactly as the grid's.
            Assert.Equal({"Desk Co", "Model A", "2", "1", "1"}, {"companyName", "modelname", "Unnmapped_active_PL", "Unmapped_active_BS", "Unmapped_inactive_Accounts"}.Select(Function(c) CStr(oRow.Cells(c).Value)))
            Assert.Empty(oWatcher.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub LicensesTabListsThePartnersLicences()
        ' The machine's customer is a partner, so the Licenses tab lists partner 5's licences and
        ' not only the customer's own.
        Dim oSession As New LicensedSession(bIsPartner:=True)
        Using oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher
            CallMethod(oMain, "TabLicenses_Enter", oMain.TabLicenses, EventArgs.Empty)
            ' The type P row is found by GUID because row order is not fixed. It shows customer
            ' 2's name and id, module 22 by its module name, and partner 5.
            Dim oRow As DataGridViewRow = gridRows(oMain.dgLicenses).First(Function(r) CStr(r.Cells("ActiveFileGUID").Value) = GuidSage)
            Assert.Equal({"Other Customer", "2", "Sage 50", "5", "Sage Co"}, {"Company", "Customerid", "ModuleName", "Partnerid", "QBCompanyName_machinename"}.Select(Function(c) CStr(oRow.Cells(c).Value)))
            ' Five rows: the four company licences and this machine's licence, all under partner
            ' 5.
            Assert.Equal(5, gridRows(oMain.dgLicenses).Count)
            Assert.Empty(oWatcher.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteSelectedCompanyRemovesItsDataAndReleasesItsActivationCode()
        Dim oSession As New LicensedSession()
        Using oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher
            ' A partner activation code already used for Desk Co. Deleting the company must free
            ' it again by clearing its CustomerID, LicenseGuid and Notes.
            LicensedSession.Run(oSession.LicenseDsn, "Insert into tblPartnerLicenses (PartnerId, ModuleId, GuidType, CustomerID, LicenseGuid, ActivationDate, Notes) values (5, '2', 'F', 1, @guid, GETDATE(), 'desk')",
                                New SqlParameter("@guid", GuidDesktop))
            ' One account gives the delete GLX data to remove.
            addAccounts(oSession, GuidDesktop, "Income,0,1")
            CallMethod(oMain, "updateCompanyList", LicensedSession.CustomerId, "A")
            selectCompany(oMain, GuidDesktop)
            oWatcher.Answers("Okay to proceed") = "Yes"
            CallMethod(oMain, "Button1_Click", oMain.btnDeleteCompany, EventArgs.Empty)
            ' The refreshed list no longer has Desk Co. The delete removed its company rows in
            ' both databases, its accounts and its licence.
            Assert.Equal("Online Co,Upload Co", companies(oMain))
            For Each strDsn As String In {oSession.GlxDsn, oSession.CytezaDsn}
                Assert.Equal(0, LicensedSession.Query(strDsn, "Select * from company where ActiveFileGUID = '" & GuidDesktop & "'").Rows.Count)
            Next
            Assert.Equal(0, LicensedSession.Query(oSession.GlxDsn, "Select * from Accounts").Rows.Count)
            Assert.Equal(0, LicensedSession.Query(oSession.LicenseDsn, "Select * from tblCustomerLicenses where LicenseGuid = '" & GuidDesktop & "'").Rows.Count)
            Dim dtCode As DataTable = LicensedSession.Query(oSession.LicenseDsn, "Select CustomerID, LicenseGuid, Notes from tblPartnerLicenses")
            ' The single code row now has null CustomerID, LicenseGuid and Notes, so the code can
            ' be activated again.
            Assert.True(dtCode.Rows(0).ItemArray.All(Function(v) IsDBNull(v)))
            Assert.Equal(1, oWatcher.Seen.Count)
        End Using
    End Sub

    <Fact>
    Public Sub FileCloseEndsTheApplication()
        Dim oSession As New LicensedSession()
        ' TestLog is created before the window, so the end-of-run line is written to the
        ' redirected log.
        Using oLog As New TestLog, oMain As MyMainForm = licensedWindow(oSession)
            ' Reading Handle creates the native window, so Close has a real window to close and
            ' dispose.
            Dim hWindow As IntPtr = oMain.Handle
            CallMethod(oMain, "CloseToolStripMenuItem_Click", oMain.CloseToolStripMenuItem, EventArgs.Empty)
            Assert.True(oMain.IsDisposed)
            ' The end marker must be the last text in the log. TrimEnd removes the trailing line
            ' break written after it.
            Assert.EndsWith("##### APPLICATION ENDED NORMALLY #####", File.ReadAllText(oLog.FileName).TrimEnd())
        End Using
    End Sub

    ''' <summary>
    ''' Each company type opens its own import and records its module; after an import that
    ''' allows it, the company's mapping is transformed into the GLX accounts.
    ''' </summary>
    <Fact>
    Public Sub UpdateAccountingInformationOpensTheImportOfTheCompanyTypeThenTransformsTheMapping()
        Dim oSession As New LicensedSession(bIsPartner:=True)
        Using oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher
            ' These three rows chain into one transformed account. The rollup names 4000 "Sales"
            ' in Model A, the mapping links Upload Co's row ACC-1 to 4000, and the chart of
            ' accounts gives ACC-1 to Upload Co.
            LicensedSession.Run(oSession.CytezaDsn, "Insert into RollupDef (ModelName, ModelVersion, Standardpk, StandardName, Active) values ('Model A', 1, '4000', 'Sales', 1)")
            LicensedSession.Run(oSession.CytezaDsn, "Insert into MappingData (ModelName, ModelVersion, SourceName, Sourcepk, Standardpk, RowPk) values ('Model A', 1, 'Upload Co', @guid, '4000', 'ACC-1')", New SqlParameter("@guid", GuidUpload))
            LicensedSession.Run(oSession.GlxDsn, "Insert into ChartOfAccounts (ActiveFileGUID, AccountListID, AccountName, AccountType, Active) values (@guid, 'ACC-1', 'Sales', 'Income', 1)", New SqlParameter("@guid", GuidUpload))
            CallMethod(oMain, "updateCompanyList", LicensedSession.CustomerId, "A")
            Dim strOpened As New List(Of String)
            ' Each import form is intercepted when shown. Its name is recorded, and
            ' okToRunTransformation is set true only for frmElveNixUpload, so just that import is
            ' followed by a transformation.
            For Each strForm As String In {"frmQBOSync", "frmElveNixUpload", "frmSage50Upload"}
                ' A copy of the loop variable is taken so each handler records its own form name.
                Dim strName As String = strForm
                oWatcher.Handlers(strForm) = Function(f)
                                                 strOpened.Add(strName)
                                                 GlobalVars.okToRunTransformation = (strName = "frmElveNixUpload")
                                                 Return False
                                             End Function
            Next
            ' The companies run in the order of their types F, Q, U and P. Type F opens no form,
            ' so the forms open in the order asserted below.
            For Each strGuid As String In {GuidDesktop, GuidOnline, GuidUpload, GuidSage}
                selectCompany(oMain, strGuid)
                CallMethod(oMain, "Button1_Click_1", oMain.btnUpdate, EventArgs.Empty)
            Next
            ' the QuickBooks Desktop import stops at its own check: QuickBooks is not running here
            Assert.StartsWith("frmHelp | Help | QuickBooks is not running", oWatcher.Seen(0))
            ' Three forms, one for each of types Q, U and P, in selection order.
            Assert.Equal({"frmQBOSync", "frmElveNixUpload", "frmSage50Upload"}, strOpened)
            ' Four dialogs: the help message from the type F check plus the three import forms.
            Assert.Equal(4, oWatcher.Seen.Count)
            ' Modules 2, 15, 16 and 22 are recorded in selection order, including the type F
            ' company whose import stopped at its check.
            Assert.Equal("2,15,16,22", String.Join(",", LicensedSession.Query(oSession.ErrDsn, "Select ModuleId from tblModuleAccess").Rows.Cast(Of DataRow).Select(Function(r) r(0))))
            Dim dtAccounts As DataTable = LicensedSession.Query(oSession.GlxDsn, "Select ActiveFileGUID, Standardpk, [AccountGrouping-D] from Accounts")
            ' Exactly one account is produced, for Upload Co with 4000 and "Sales", because only
            ' its import allowed the transformation.
            Assert.Equal({GuidUpload, "4000", "Sales"}, dtAccounts.Rows.Cast(Of DataRow).Single.ItemArray.Select(Function(v) CStr(v)))
        End Using
    End Sub

    ''' <summary>
    ''' A licensed start of a partner's machine (the licence server setting pointed at the test's
    ''' licence database) counts the errors sent to the partner since its last review.
    ''' </summary>
    <Fact>
    Public Sub PartnersErrorCounterShowsErrorsSinceTheLastReview()
        Dim oSession As New LicensedSession(bIsPartner:=True)
        ' The last review is set a day back and stored as the machine's ErrorReview setting, which
        ' the start-up compares error dates against.
        Dim dtReviewed As Date = Now.AddDays(-1)
        UpdateSysParms("MACHINE", "ErrorReview", CStr(dtReviewed), "")
        ' Errors are logged 2 and 1 hours before the review and 1 and 2 hours after it. Only the
        ' two after the review are expected to count, giving "2".
        For Each oError As Object() In {New Object() {-2, "ElveNix"}, New Object() {-1, "Other"}, New Object() {1, "ElveNix"}, New Object() {2, "ElveNix"}}
            LicensedSession.Run(oSession.ErrDsn, "Insert into tblErrors (MachineGuid, ErrorLogdate, ErrorMsg, Product) values ('m', @date, 'e', @product)",
                                New SqlParameter("@date", dtReviewed.AddHours(CInt(oError(0)))), New SqlParameter("@product", oError(1)))
        Next
        ' Points the licence server setting at the test licence database so the real Load passes
        ' its licence check for this partner.
        UseLicenceServer(oSession.LicenseDsn)
        ' Mono saves user settings left at their default as empty: an earlier save may have cleared it
        Global.ObraLio.My.MySettings.Default.DevMachine = "PROD"
        ' The default main window is used because Load runs the real start, which works through
        ' the default instance. TestLog is created first so that start-up logging goes to the temp
        ' folder.
        Using oLog As New TestLog, oMain As MyMainForm = LicensedSession.DefaultMainWindow(), oWatcher As New DialogWatcher
            ' The temp directory setting points at the log's folder.
            UpdateSysParms("MACHINE", "TempDirectory", Path.GetDirectoryName(oLog.FileName), "")
            ' Creating the handle first gives Load a real window.
            Dim hWindow As IntPtr = oMain.Handle
            CallMethod(oMain, "frmMain_Load", oMain, EventArgs.Empty)
            Assert.Equal("2", oMain.lblNotifications.Text)
            Assert.Empty(oWatcher.Seen)
        End Using
    End Sub

    ''' <summary>Types the code into the activation form and clicks Activate.</summary>
    Private Shared Sub activateWith(ByVal oWatcher As DialogWatcher, ByVal strCode As String)
        ' The handler is registered before the menu click because the activation form opens
        ' modally and would otherwise block. It types the code and presses Activate from inside
        ' the dialog.
        oWatcher.InDialog(Of frmActivation)(Sub(f)
                                                f.txtActivationCode.Text = strCode
                                                f.BtnActivate.PerformClick()
                                            End Sub)
    End Sub

    <Fact>
    Public Sub NewActivationEndsInItsOwnMessageWhenTheLicenceServerRefuses()
        Dim oSession As New LicensedSession()
        Using oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher
            ' A fresh random code matches no row in tblPartnerLicenses.
            activateWith(oWatcher, Guid.NewGuid.ToString)
            CallMethod(oMain, "NewActivationToolStripMenuItem_Click", oMain.NewActivationToolStripMenuItem, EventArgs.Empty)
            ' Apart from the activation form itself, exactly one dialog must appear, and it must
            ' be the help form carrying the licence server message.
            Dim strHelp As String = oWatcher.Seen.Single(Function(s) Not s.StartsWith("frmActivation"))
            Assert.StartsWith("frmHelp", strHelp)
            Assert.Contains("License Server Issue", strHelp)
        End Using
    End Sub

    ''' <summary>A computer activation code ("C") made for the test, with the licence server the test's.</summary>
    <Fact>
    Public Sub NewActivationOfAComputerCodeLicensesThisMachine()
        Dim oSession As New LicensedSession()
        ' The code is upper-cased exactly as it is stored and then typed.
        Dim strCode As String = Guid.NewGuid.ToString.ToUpper
        ' An unclaimed computer code under partner 5 with no customer or licence yet. Activation
        ' must fill these in.
        LicensedSession.Run(oSession.LicenseDsn, "Insert into tblPartnerLicenses (ActivationCode, PartnerId, ModuleId, GuidType) values (@code, 5, 'C', 'C')", New SqlParameter("@code", strCode))
        UseLicenceServer(oSession.LicenseDsn)
        Using oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher
            activateWith(oWatcher, strCode)
            CallMethod(oMain, "NewActivationToolStripMenuItem_Click", oMain.NewActivationToolStripMenuItem, EventArgs.Empty)
            ' After activation the code row carries customer 1, this machine's GUID and an
            ' activation date.
            Dim drCode As DataRow = LicensedSession.Query(oSession.LicenseDsn, "Select CustomerID, LicenseGuid, ActivationDate from tblPartnerLicenses").Rows(0)
            Assert.Equal({"1", oSession.License.MachineGUID}, {drCode("CustomerID").ToString, drCode("LicenseGuid").ToString})
            Assert.False(IsDBNull(drCode("ActivationDate")))
            ' A matching computer licence for this machine is added for customer 1.
            Assert.Equal(1, LicensedSession.Query(oSession.LicenseDsn, "Select * from tblCustomerLicenses where ModuleID = 'C' and Customerid = 1 and LicenseGuid = '" & oSession.License.MachineGUID & "'").Rows.Count)
            ' the main window goes on to refresh its company list
            Assert.Equal("Desk Co,Online Co,Upload Co", companies(oMain))
            ' The only dialog is the activation form; no message follows.
            Assert.Equal(1, oWatcher.Seen.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ReleaseNotesShowTheNotesOfTheChosenVersion()
        Dim oSession As New LicensedSession()
        ' Three notes for 2.0 with listorder 2, 1 and 3, the third hidden from users, plus one
        ' note for 1.0.
        For Each oNote As Object() In {New Object() {"2.0", 2, "Faster sync", 0}, New Object() {"2.0", 1, "New grid", 0}, New Object() {"2.0", 3, "Internal only", 1}, New Object() {"1.0", 1, "First", 0}}
            LicensedSession.Run(oSession.LicenseDsn, "Insert into tblReleaseNotes (Product, Version, listorder, note, DontShowUser) values ('ElveNix', @v, @o, @n, @d)",
                                New SqlParameter("@v", oNote(0)), New SqlParameter("@o", oNote(1)), New SqlParameter("@n", oNote(2)), New SqlParameter("@d", oNote(3)))
        Next
        Using oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher
            Dim strShown As New List(Of String)
            ' Records the text first shown, then switches to 1.0 and records the text again. This
            ' shows that changing the version reloads the notes.
            oWatcher.Handlers("frmReleaseNote") = Function(f)
                                                      Dim oNotes As frmReleaseNote = CType(f, frmReleaseNote)
                                                      strShown.Add(oNotes.txtNotes.Text.Trim)
                                                      oNotes.cboVersion.SelectedItem = "1.0"
                                                      strShown.Add(oNotes.txtNotes.Text.Trim)
                                                      Return False
                                                  End Function
            CallMethod(oMain, "ReleaseNotesToolStripMenuItem_Click", oMain.ReleaseNotesToolStripMenuItem, EventArgs.Empty)
            ' The 2.0 text lists its visible notes by listorder, each prefixed "- ", and leaves
            ' out the hidden one. Line endings are normalised: LF becomes CRLF, and any CR CR
            ' produced from an existing CRLF is folded back, so either form compares equal.
            Assert.Equal({"- New grid" & vbCrLf & "- Faster sync", "- First"}, strShown.Select(Function(s) s.Replace(vbLf, vbCrLf).Replace(vbCr & vbCr, vbCr)))
        End Using
    End Sub

    ''' <summary>At a partner's start the newest notes are shown until "don't show again" is ticked.</summary>
    <Fact>
    Public Sub ReleaseNoteTickedAtStartIsNotShownAgain()
        Dim oSession As New LicensedSession(bIsPartner:=True)
        ' A single note for version 9.0, taken as the newest.
        LicensedSession.Run(oSession.LicenseDsn, "Insert into tblReleaseNotes (Product, Version, listorder, note) values ('ElveNix', '9.0', 1, 'Coming soon')")
        Using oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher
            ' The handler checks that 9.0 is shown, ticks "don't show again" and closes the form
            ' with its own button.
            oWatcher.Handlers("frmReleaseNote") = Function(f)
                                                      Dim oNotes As frmReleaseNote = CType(f, frmReleaseNote)
                                                      Assert.Equal("9.0", oNotes.lblVersion.Text)
                                                      oNotes.chkShow.Checked = True
                                                      oNotes.btnClose.PerformClick()
                                                      Return True
                                                  End Function
            ' The first Shown displays 9.0 and, because the box was ticked, records 9.0 as the
            ' machine's ReleaseNotes setting. The second Shown finds it recorded and shows
            ' nothing, so only one dialog is seen.
            CallMethod(oMain, "MyMainForm_Shown", oMain, EventArgs.Empty)
            CallMethod(oMain, "MyMainForm_Shown", oMain, EventArgs.Empty)
            Assert.Equal("9.0", GetSysParm("ReleaseNotes", "MACHINE", "", False))
            Assert.Equal(1, oWatcher.Seen.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsThisMachinesLicence()
        Dim oSession As New LicensedSession()
        Using oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher
            Dim strShown As String() = Nothing
            oWatcher.Handlers("myAboutBox") = Function(f)
                                                  Dim oAbout As myAboutBox = CType(f, myAboutBox)
                                                  strShown = {oAbout.lblMachineGUID.Text, oAbout.lblMachineName.Text, oAbout.lblCustomerid.Text, oAbout.lblPartner.Text}
                                                  Return False
                                              End Function
            CallMethod(oMain, "AboutToolStripMenuItem_Click", oMain.AboutToolStripMenuItem, EventArgs.Empty)
            ' The About box shows this machine's GUID, the customer name "Test Customer", customer
            ' 1 and partner 5.
            Assert.Equal({oSession.License.MachineGUID, "Test Customer", "1", "5"}, strShown)
        End Using
    End Sub

    <Fact>
    Public Sub OptionsReviewsAndClearsTheLog()
        Dim strViewer As String = NewTempDir(), strPath As String = Environment.GetEnvironmentVariable("PATH")
        ' A fake xdg-open script writes its first argument to a file named opened, so the test can
        ' see which file Review asked the desktop to open.
        File.WriteAllText(Path.Combine(strViewer, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & strViewer & "/opened""" & vbLf)
        ' Marks the script executable; WaitForExit makes sure it is runnable before Review is
        ' clicked.
        Process.Start("chmod", "+x """ & Path.Combine(strViewer, "xdg-open") & """").WaitForExit()
        ' Putting the script's folder first on PATH makes it win over any real xdg-open.
        Environment.SetEnvironmentVariable("PATH", strViewer & ":" & strPath)
        Try
            Using oLog As New TestLog, oWatcher As New DialogWatcher, oOptions As New FrmOptions(Nothing)
                CallMethod(oOptions, "btnReview_Click", oOptions.btnReview, EventArgs.Empty)
                ' The viewer runs in its own process, so the test polls every 100 ms for up to 10
                ' seconds for its output.
                Dim dtEnd As Date = Now.AddSeconds(10)
                While Not File.Exists(Path.Combine(strViewer, "opened")) AndAlso Now < dtEnd
                    Threading.Thread.Sleep(100)
                End While
                Assert.Equal(oLog.FileName, File.ReadAllText(Path.Combine(strViewer, "opened")).Trim)
                ' Confirms the delete prompt. Clear must then remove the log file and report it on
                ' the status bar.
                oWatcher.Answers("OK to Delete Log File?") = "Yes"
                CallMethod(oOptions, "btnClear_Click", oOptions.btnClear, EventArgs.Empty)
                Assert.False(File.Exists(oLog.FileName))
                Assert.Equal("Log File Deleted", oOptions.Statusbar.Text)
            End Using
        Finally
            ' PATH is restored even if an assertion fails, so later tests do not pick up the fake
            ' viewer.
            Environment.SetEnvironmentVariable("PATH", strPath)
        End Try
    End Sub

    ''' <summary>Options opened from Help and ended by its own Close button gives the main window back.</summary>
    <Fact>
    Public Sub OptionsLoggingSwitchTurnsDetailedLoggingOn()
        Dim oSession As New LicensedSession()
        Using oLog As New TestLog, oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher
            Try
                ' Creates the main window handle so that Options, which reaches the main window as
                ' MyMainForm, has a real window to disable and enable again.
                Dim hWindow As IntPtr = oMain.Handle
                ' The modal Options form is driven from inside: detailed logging is ticked and its
                ' own Close button is pressed.
                oWatcher.InDialog(Of FrmOptions)(Sub(f)
                                                     f.ckDTLogging.Checked = True
                                                     f.btnClose.PerformClick()
                                                 End Sub)
                ' After the modal Options form closes, the main window must be enabled again, both
                ' logging flags set, the menu check ticked and the switch-on line logged.
                oMain.OptionsToolStripMenuItem.PerformClick()
                Assert.True(oMain.Enabled)
                Assert.True(GlobalVars.IsTesting AndAlso GlobalVars.IsLogging)
                Assert.True(oMain.IsLogginOn.Checked)
                Assert.Contains("*** DT Robust Logging: On! ***", File.ReadAllText(oLog.FileName))
            Finally
                ' The global flags are shared by all tests, so they are reset even when an
                ' assertion fails.
                GlobalVars.IsTesting = False
                GlobalVars.IsLogging = False
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OptionsSendsTheLogsToSupport()
        Dim oSession As New LicensedSession()
        ' Stores the partner id as a machine setting so the send can name the sender's partner.
        UpdateSysParms("MACHINE", "iPartnerId", CStr(LicensedSession.PartnerId), "")
        Using oLog As New TestLog, oMain As MyMainForm = licensedWindow(oSession), oWatcher As New DialogWatcher, oOptions As New FrmOptions(oSession.PartnerSettings)
            oWatcher.Answers("Send Log Files to Support?") = "Yes"
            CallMethod(oOptions, "BtnSend_Click", oOptions.BtnSend, EventArgs.Empty)
            Assert.True(oWatcher.SawText("Support Files Sent"))
            ' Exactly one error row is written for the send, naming the Options form as its
            ' source, the customer and the product.
            Dim drSent As DataRow = LicensedSession.Query(oSession.ErrDsn, "Select * from tblErrors").Rows.Cast(Of DataRow).Single
            Assert.Equal({"Logs sent from Options form - No specific error", "Test Customer", "ElveNix"}, {drSent("ErrorMsg"), drSent("CompanyName"), drSent("Product")})
            ' the zip's directory names the local databases and the log
            Dim strZip As String = Text.Encoding.ASCII.GetString(CType(drSent("SentFiles"), Byte()))
            For Each strFile As String In {"_tmpdata.dat", "_pc.dat", "PCDesktop.log"}
                Assert.Contains(strFile, strZip)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The transfer form as Options shows it (Options then exits the application, which a test
    ''' process sharing its message queue with other tests cannot do).
    ''' </summary>
    <Fact>
    Public Sub OptionsTransfersThisMachinesLicence()
        Dim oSession As New LicensedSession()
        ' the transfer form as Options shows it; Options then ends the process, which would end this run
        Using oWatcher As New DialogWatcher, oTransfer As New frmLicenseTransfer
            ' Presses Transfer inside the modal form; the form then marks the transfer done.
            oWatcher.Handlers("frmLicenseTransfer") = Function(f)
                                                          CType(f, frmLicenseTransfer).btnTransfer.PerformClick()
                                                          Return True
                                                      End Function
            oTransfer.ShowDialog()
            Assert.True(oTransfer.btransferred)
            Dim dtLicences As DataTable = LicensedSession.Query(oSession.LicenseDsn, "Select LicenseGuid from tblCustomerLicenses where isBeingTransferred = 1")
            ' Exactly one licence is flagged isBeingTransferred, and it is this machine's.
            Assert.Equal(oSession.License.MachineGUID, dtLicences.Rows.Cast(Of DataRow).Single()(0))
        End Using
    End Sub

    <Fact>
    Public Sub OptionsTempDirectoryIsRecordedAndShown()
        Dim oSession As New LicensedSession()
        Dim strDir As String = NewTempDir()
        Using oWatcher As New DialogWatcher, oOptions As New FrmOptions(oSession.PartnerSettings)
            oWatcher.Handlers("frmTempDirectory") = Function(f)
                                                        Dim oTemp As frmTempDirectory = CType(f, frmTempDirectory)
                                                        ' The chosen folder is written straight into the
                                                        ' form's label instead of going through a folder
                                                        ' picker, then the form is closed.
                                                        oTemp.lblSelectedDirectory.Text = strDir
                                                        oTemp.BtnClose.PerformClick()
                                                        Return True
                                                    End Function
            CallMethod(oOptions, "btnTmpDir_Click", oOptions.btnTmpDir, EventArgs.Empty)
            ' The new folder must appear on the Options label and be saved as the machine's
            ' TempDirectory setting.
            Assert.Equal(strDir, oOptions.lblTempLoc.Text)
            Assert.Equal(strDir, GetSysParm("TempDirectory", "MACHINE", "", False))
        End Using
    End Sub
End Class
