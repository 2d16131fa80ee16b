Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml.Linq

''' <summary>
''' QuickBooks Desktop: the jobs that attach to the company open in the QuickBooks stand-in
''' (stubs/QBFC13Lib/QBW, started as the README says) on the sample company and on
''' Data/SecondCompany.xml (no account numbers, cash basis).
''' </summary>
Public Class QBDesktopTests
    ''' <summary>
    ''' Owner ID of the fileID data extension that the constructor writes into a copy and that
    ''' FileId looks for; a DataExtRet under any other owner is ignored by FileId.
    ''' </summary>
    Private Const OwnerId As String = "{D9AB97FB-BCE3-4293-B7B9-003E36C989A6}"
    ''' <summary>
    ''' The order matters: the first test compares each run's file with Companies(0) and
    ''' Companies(1) to pick the assertions that hold for only one of the two companies.
    ''' </summary>
    Private Shared ReadOnly Companies As String() = {Path.Combine(RepoRoot, "stubs", "QBFC13Lib", "SampleCompany.xml"), Path.Combine(RepoRoot, "tests", "ObraLio.Tests", "Data", "SecondCompany.xml")}

    ''' <summary>
    ''' A copy of a company file kept open by the QBW stand-in; the stand-in's state folder
    ''' (XDG_DATA_HOME) is the copy's own, for this process and the stand-in alike.
    ''' </summary>
    Private Class OpenCompany
        Implements IDisposable
        ''' <summary>
        ''' Path of the edited copy in a fresh temporary folder; the QBW process opens this copy, so
        ''' the company files under the repository are never written.
        ''' </summary>
        Public ReadOnly File As String
        ''' <summary>
        ''' The document as loaded and edited before saving; it is never reloaded, so it does not
        ''' show what the QBW process or the application later writes to File. FileId reads the disk
        ''' for that.
        ''' </summary>
        Public ReadOnly Xml As XDocument
        Private ReadOnly mQBW As Process
        ''' <summary>
        ''' The field initializer runs before the constructor body sets XDG_DATA_HOME, so this holds
        ''' the value from before, which Dispose restores.
        ''' </summary>
        Private ReadOnly mOldDataHome As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")

        ''' <summary>
        ''' An empty strFileId adds no data extension, so the file has no fileID until something
        ''' attaches to it. oEdit runs after the fileID is added and before the save, so its edits
        ''' reach the file the QBW process opens.
        ''' </summary>
        Public Sub New(ByVal strCompany As String, Optional ByVal strFileId As String = "", Optional ByVal oEdit As Action(Of XDocument) = Nothing)
            ' One folder per instance, so companies opened one after another in a loop never share
            ' a copy or a state folder.
            Dim strDir As String = NewTempDir()
            File = Path.Combine(strDir, Path.GetFileName(strCompany))
            Xml = XDocument.Load(strCompany)
            If strFileId <> "" Then
                ' The definition goes under the root and the value under CompanyRet; both carry
                ' OwnerId, which is what FileId filters on.
                Xml.Root.Add(New XElement("DataExtDefRet", New XElement("OwnerID", OwnerId), New XElement("DataExtID", 1), New XElement("DataExtName", "fileID"), New XElement("DataExtType", "STR255TYPE")))
                Xml.Root.Element("CompanyRet").Add(New XElement("DataExtRet", New XElement("OwnerID", OwnerId), New XElement("DataExtName", "fileID"), New XElement("DataExtType", "STR255TYPE"), New XElement("DataExtValue", strFileId)))
            End If
            If oEdit IsNot Nothing Then oEdit(Xml)
            Xml.Save(File)
            ' Set before Process.Start so the child inherits it, and it stays set in this process
            ' for the code under test until Dispose.
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", strDir)
            ' The build folder comes from the parent of the test's base directory; for example,
            ' ".../bin/Debug/net48/" is trimmed to ".../bin/Debug/net48", its directory is
            ' ".../bin/Debug", and its name "Debug" gives QBW/bin/Debug/net48/QBW.exe.
            Dim strQBW As String = Path.Combine(RepoRoot, "stubs", "QBFC13Lib", "QBW", "bin", Path.GetFileName(Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c))), "net48", "QBW.exe")
            ' Both paths are quoted so spaces in them survive as single arguments; standard input
            ' and output are redirected but never read or written here.
            mQBW = Process.Start(New ProcessStartInfo("mono", """" & strQBW & """ """ & File & """") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
            ' Polls every 100 ms for at most 30 seconds for the marker the QBW process writes into
            ' its state folder; on timeout the constructor returns without error, and a slow start
            ' surfaces as later assertion failures.
            Dim dtEnd As Date = Now.AddSeconds(30)
            While Not IO.File.Exists(Path.Combine(strDir, "QBW", "open-company.txt")) AndAlso Now < dtEnd
                Threading.Thread.Sleep(100)
            End While
        End Sub

        ''' <summary>
        ''' Reads the file from disk on every call, so it sees a fileID written after construction;
        ''' returns Nothing when no DataExtRet has this owner.
        ''' </summary>
        Public ReadOnly Property FileId As String
            Get
                Return XDocument.Load(File).Descendants("DataExtRet").Where(Function(d) d.Element("OwnerID").Value = OwnerId).Select(Function(d) d.Element("DataExtValue").Value).FirstOrDefault
            End Get
        End Property

        ''' <summary>The sum of the postings per account ListID, for transactions dated within [from, to].</summary>
        Public Function Postings(ByVal dtFrom As Date, ByVal dtTo As Date) As Dictionary(Of String, Decimal)
            ' Both bounds are inclusive, and accounts with no lines in the range are absent rather
            ' than zero. For example, in-range lines of 10 and -4 on one ListID give 6. TxnDate
            ' goes through CDate, while amounts are parsed with the invariant culture.
            Return Xml.Root.Elements("Txn").Where(Function(t) CDate(t.Element("TxnDate").Value) >= dtFrom AndAlso CDate(t.Element("TxnDate").Value) <= dtTo).
                SelectMany(Function(t) t.Elements("Line")).GroupBy(Function(l) l.Element("AccountRef").Element("ListID").Value).
                ToDictionary(Function(g) g.Key, Function(g) g.Sum(Function(l) Decimal.Parse(l.Element("Amount").Value, Globalization.CultureInfo.InvariantCulture)))
        End Function

        ''' <summary>
        ''' Kills the process only if it is still running, then waits for it to end before
        ''' XDG_DATA_HOME is restored; the temporary folder is left in place.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If Not mQBW.HasExited Then mQBW.Kill()
            mQBW.WaitForExit()
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", mOldDataHome)
        End Sub
    End Class

    ''' <summary>A licensed session whose licence server setting points at its licence database, as on a licensed machine.</summary>
    Private Class DesktopSession
        Inherits LicensedSession
        Implements IDisposable
        ''' <summary>
        ''' Restored on Dispose, which also undoes a test that points XDG_DATA_HOME somewhere else
        ''' on its own.
        ''' </summary>
        Private ReadOnly mOldDataHome As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")

        ''' <summary>
        ''' UseLicenceServer runs after the base constructor, so the licence server setting names
        ''' this session's own LicenseDsn.
        ''' </summary>
        Public Sub New(Optional ByVal bCytezaOnly As Boolean = False)
            MyBase.New(bCytezaOnly:=bCytezaOnly)
            UseLicenceServer(LicenseDsn)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", mOldDataHome)
        End Sub
    End Class

    ''' <summary>
    ''' Drops zero sums and sorts by key, so a dictionary from the file and one from a database
    ''' compare equal whatever their insertion order and whether or not cancelled-out accounts
    ''' appear. For example, {B:5, A:0, C:-2} gives [(B,5), (C,-2)].
    ''' </summary>
    Private Shared Function nonZero(ByVal oSums As Dictionary(Of String, Decimal)) As List(Of KeyValuePair(Of String, Decimal))
        Return oSums.Where(Function(p) p.Value <> 0).OrderBy(Function(p) p.Key).ToList
    End Function

    Private Shared Function sumBy(ByVal dt As DataTable, ByVal strKey As String, ByVal strAmount As String) As Dictionary(Of String, Decimal)
        ' Groups the rows by the text of the key column and sums the amount column per group; CDec
        ' fails on a DBNull amount.
        Return dt.Rows.Cast(Of DataRow).GroupBy(Function(r) r(strKey).ToString).ToDictionary(Function(g) g.Key, Function(g) g.Sum(Function(r) CDec(r(strAmount))))
    End Function

    ''' <summary>Update Accounting Information for the selected company, for the dates given; the status the import ended with.</summary>
    Private Shared Function update(ByVal oMain As MyMainForm, ByVal dtFrom As Date, ByVal dtTo As Date) As String
        ' Stays empty if the peer comparison dialog never appears, so the caller's status
        ' assertion fails in that case.
        Dim strStatus As String = ""
        Using oWatcher As New DialogWatcher
            ' The confirmation asked during the push is answered Yes, so the push goes ahead
            ' without a person.
            oWatcher.Answers("Ok to Push Data?") = "Yes"
            ' Registered before the click because the dialog opens modally inside the main
            ' window's handler; the status is read right after the push, while the dialog is still
            ' open.
            oWatcher.InDialog(Of frmPeerComparison)(Sub(f)
                                                        f.dtfrom.Value = dtFrom
                                                        f.dtto.Value = dtTo
                                                        f.btnPushtoDestination.PerformClick()
                                                        strStatus = f.statusbar.Text
                                                    End Sub)
            ' Runs the main window's update handler through CallMethod, as if btnUpdate had been
            ' clicked.
            CallMethod(oMain, "Button1_Click_1", oMain.btnUpdate, EventArgs.Empty)
            ' Fails on any error message seen during the run, listing every text the watcher saw.
            Assert.False(oWatcher.SawText("ErrorMessage"), String.Join(vbLf, oWatcher.Seen))
        End Using
        Return strStatus
    End Function

    ''' <summary>What activating the open file and registering it with the repository leave, the file selected on the main window; its company name.</summary>
    Private Shared Function registerCompany(ByVal oSession As DesktopSession, ByVal oMain As MyMainForm, ByVal oCompany As OpenCompany, ByVal strGuid As String) As String
        ' Read from the edited document, so the name matches the copy the QBW process has open.
        Dim strName As String = oCompany.Xml.Root.Element("CompanyRet").Element("CompanyName").Value
        ' Module "2" and type "F" are the same values the activation test later filters
        ' tblCustomerLicenses on.
        oSession.AddLicence(strGuid, "2", strName, "F")
        ' The company row must exist before updateCompanyList, or the GUID below would have
        ' nothing to select.
        LicensedSession.Run(oSession.CytezaDsn, "Insert into company (ActiveFileGUID, CompanyName, GUIDType) values (@guid, @name, 'F')", New SqlParameter("@guid", strGuid), New SqlParameter("@name", strName))
        oMain.updateCompanyList(LicensedSession.CustomerId, "F")
        ' Selects the file by its GUID; update and the import act on whichever company is
        ' selected.
        oMain.cboCompanies.SelectedValue = strGuid
        Return strName
    End Function

    <Fact>
    Public Sub UpdateAccountingInformationSendsTheDesktopCompanyToGlx()
        Using oSession As New DesktopSession()
            ' One rollup standard, '100', which the MappingData row below maps the first account
            ' to; the later Accounts query on Standardpk '100' checks exactly that account.
            LicensedSession.Run(oSession.CytezaDsn, "Insert into RollupDef (ModelName, ModelVersion, Standardpk, StandardName, Modelfilter, StandardRollup1, Active) values ('CYTEZARollupDef', 1, '100', 'Cash', 'Balance Sheet', 'Assets', 1)")
            Dim oMain As MyMainForm = oSession.NewMainWindow()
            ' the sample from its first to its last transaction; the second company for part of two months
            For Each oRun In {New With {.File = Companies(0), .From = #9/1/2026#, .To = #12/31/2026#}, New With {.File = Companies(1), .From = #11/5/2026#, .To = #12/10/2026#}}
                ' A fresh GUID per company, so every where clause sees only this run's rows even
                ' though both companies share the session's databases.
                Dim strGuid As String = Guid.NewGuid.ToString
                Using oCompany As New OpenCompany(oRun.File, strGuid)
                    Dim strName As String = registerCompany(oSession, oMain, oCompany, strGuid)
                    ' The first account in the file is the one mapped to standard '100'.
                    Dim strChecking As String = oCompany.Xml.Root.Element("AccountRet").Element("ListID").Value
                    LicensedSession.Run(oSession.CytezaDsn, "Insert into MappingData (ModelName, ModelVersion, SourceName, Sourcepk, Standardpk, RowPk) values ('CYTEZARollupDef', 1, 'COA^COA', @guid, '100', @row)", New SqlParameter("@guid", strGuid), New SqlParameter("@row", strChecking))
                    Assert.Equal("The Data Successfully updated", update(oMain, oRun.From, oRun.To))

                    ' Every AccountRet is expected once in each table counted below.
                    Dim iAccounts As Integer = oCompany.Xml.Root.Elements("AccountRet").Count
                    Dim strWhere As String = " where ActiveFileGUID = '" & strGuid & "'"
                    Dim dtCompany As DataTable = LicensedSession.Query(oSession.GlxDsn, "Select CompanyName, ReportType from company" & strWhere)
                    Assert.Equal(strName, dtCompany.Rows(0)("CompanyName"))
                    Assert.Equal("NameOnly", dtCompany.Rows(0)("ReportType"))
                    Assert.Equal(iAccounts, LicensedSession.Query(oSession.GlxDsn, "Select * from ChartOfAccounts" & strWhere).Rows.Count)
                    ' the trial balance holds every posting account's balance over all dates, the
                    ' general ledger every posting of the months sent
                    Dim oTB As Dictionary(Of String, Decimal) = sumBy(LicensedSession.Query(oSession.GlxDsn, "Select AccountListId, Balance from TrialBalance" & strWhere), "AccountListId", "Balance")
                    Dim oGL As Dictionary(Of String, Decimal) = sumBy(LicensedSession.Query(oSession.GlxDsn, "Select Accountpk, Amount from GeneralLedger" & strWhere), "Accountpk", "Amount")
                    ' The trial balance covers all dates, so it is compared with the postings from
                    ' Date.MinValue to Date.MaxValue.
                    Assert.Equal(nonZero(oCompany.Postings(Date.MinValue, Date.MaxValue)), nonZero(oTB))
                    ' The general ledger covers only the range sent.
                    Assert.Equal(nonZero(oCompany.Postings(oRun.From, oRun.To)), nonZero(oGL))
                    ' Only the first company's range spans all its transactions, so only for it
                    ' must the two totals agree.
                    If oRun.File = Companies(0) Then Assert.Equal(nonZero(oTB), nonZero(oGL))
                    ' The upload staging table is left empty after a successful update.
                    Assert.Equal(0, LicensedSession.Query(oSession.GlxDsn, "Select * from GeneralLedger_upload" & strWhere).Rows.Count)
                    ' every new account got a mapping row in the CYTEZA repository, and the main window transformed the mapped one
                    Assert.Equal(iAccounts, LicensedSession.Query(oSession.CytezaDsn, "Select * from mappingdata where Sourcepk = '" & strGuid & "'").Rows.Count)
                    Dim dtMapped As DataTable = LicensedSession.Query(oSession.GlxDsn, "Select AccountListID from Accounts" & strWhere & " and Standardpk = '100'")
                    ' Single also proves that exactly one account was mapped to '100'.
                    Assert.Equal(strChecking, dtMapped.Rows.Cast(Of DataRow).Single()("AccountListID"))
                    ' the local databases hold the company's accounts under its GUID, none under the machine
                    Assert.Equal(iAccounts, getDatabaseRecords("Select * from tblAccounts" & strWhere, Global.ObraLio.My.MySettings.Default.dsInformationWarehouse).Rows.Count)
                    ' No accounts are stored under the 'MACHINE' value; they are stored under the
                    ' file's GUID only.
                    Assert.Equal(0, getDatabaseRecords("Select * from tblAccounts where ActiveFileGUID = 'MACHINE'", Global.ObraLio.My.MySettings.Default.dsInformationWarehouse).Rows.Count)
                    ' a subaccount's trial balance row keeps the parent named by the report's header row
                    If oRun.File = Companies(1) Then Assert.Equal("Supplies", getDatabaseRecords("Select ParentName from tblTrialBalance where AccountName = 'Kitchen Supplies'", Global.ObraLio.My.MySettings.Default.dsTmpFile).Rows(0)(0).ToString)
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The first update makes the company's mapping in the CYTEZA repository; an account added to
    ''' the company file afterwards gets its row on the next update and is counted on Mapping Counts.
    ''' </summary>
    <Fact>
    Public Sub AnAccountAddedAfterTheFirstUpdateIsMappedOnTheNext()
        Using oSession As New DesktopSession()
            LicensedSession.Run(oSession.CytezaDsn, "Insert into RollupDef (ModelName, ModelVersion, Standardpk, StandardName, Modelfilter, StandardRollup1, Active) values ('CYTEZARollupDef', 1, '100', 'Cash', 'Balance Sheet', 'Assets', 1)")
            Dim oMain As MyMainForm = oSession.NewMainWindow()
            Dim strGuid As String = Guid.NewGuid.ToString
            Using oCompany As New OpenCompany(Companies(0), strGuid)
                Dim strName As String = registerCompany(oSession, oMain, oCompany, strGuid)
                ' Entering the Mapping Counts tab refreshes dgUnmapped; each row becomes "name
                ' count", joined by commas. With one company registered, the last space-separated
                ' token is its count, even when the name contains spaces.
                Dim fnCounts As Func(Of String) = Function()
                                                      CallMethod(oMain, "mappingstats_Enter", oMain.tabMappingstats, EventArgs.Empty)
                                                      Return String.Join(",", oMain.dgUnmapped.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells("companyName").Value & " " & r.Cells("Unnmapped_active_PL").Value))
                                                  End Function
                ' Rows with Standardpk '0' are this file's accounts that have no standard yet.
                Dim strMapped As String = "Select RowPk from mappingdata where Standardpk = '0' and Sourcepk = '" & strGuid & "'"
                Assert.Equal("The Data Successfully updated", update(oMain, #12/1/2026#, #12/31/2026#))
                Dim iUnmapped As Integer = LicensedSession.Query(oSession.CytezaDsn, strMapped).Rows.Count
                ' Baseline count after the first update, compared after the second.
                Dim iPL As Integer = CInt(fnCounts().Split(" "c).Last)
                Dim xDoc As XDocument = XDocument.Load(oCompany.File)
                ' The XElement copy constructor clones the account with all its child elements.
                ' The new ListID, Name and AccountNumber make it a distinct account of the same
                ' type.
                Dim xAccount As New XElement(xDoc.Root.Elements("AccountRet").First(Function(a) a.Element("Name").Value = "Office Supplies"))
                xAccount.Element("ListID").Value = "8000001C-1767001620" : xAccount.Element("Name").Value = "Client Travel" : xAccount.Element("AccountNumber").Value = "6500"
                xDoc.Root.Elements("AccountRet").Last.AddAfterSelf(xAccount)
                ' Written to the copy the QBW process has open; oCompany.Xml keeps the old account
                ' list.
                xDoc.Save(oCompany.File)
                ' Same range as before, so the new account is the only difference between the two
                ' updates.
                Assert.Equal("The Data Successfully updated", update(oMain, #12/1/2026#, #12/31/2026#))
                Dim dtMapped As DataTable = LicensedSession.Query(oSession.CytezaDsn, strMapped)
                ' Exactly one new unmapped row, and it belongs to the added account.
                Assert.Equal(iUnmapped + 1, dtMapped.Rows.Count)
                Assert.Contains("8000001C-1767001620", dtMapped.Rows.Cast(Of DataRow).Select(Function(r) r("RowPk").ToString))
                ' The added account raises the count by one, and the name is unchanged.
                Assert.Equal(strName & " " & (iPL + 1), fnCounts())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ActivationOfTheDesktopModuleRegistersTheOpenCompanysGuidAndName()
        Using oSession As New DesktopSession()
            For Each strFile As String In Companies
                ' Upper-cased, because it is compared as text against the stored code converted to
                ' nvarchar(36).
                Dim strCode As String = Guid.NewGuid.ToString.ToUpper
                ' A partner licence for module '2' and type 'F' that activation can consume.
                LicensedSession.Run(oSession.LicenseDsn, "Insert into tblPartnerLicenses (ActivationCode, PartnerId, ModuleId, GuidType) values (@code, 5, '2', 'F')", New SqlParameter("@code", strCode))
                ' No fileID is passed, so the file has none before activation.
                Using oCompany As New OpenCompany(strFile), oWatcher As New DialogWatcher
                    Dim frm As New frmActivation(oSession.PartnerSettings) With {.License = oSession.License, .Customerid = CStr(LicensedSession.CustomerId)}
                    frm.txtActivationCode.Text = strCode
                    CallMethod(frm, "BtnActivate_Click", frm.BtnActivate, EventArgs.Empty)
                    ' The message carries the status bar and every dialog text seen, to explain a
                    ' failure.
                    Assert.True(frm.ActivationOK, frm.Statusbar.Text & String.Join(vbLf, oWatcher.Seen))
                    ' the first attach gave the file its GUID, and that GUID is what was licensed
                    Dim strGuid As String = oCompany.FileId
                    Assert.True(Guid.TryParse(strGuid, Nothing))
                    Dim dtLicence As DataTable = LicensedSession.Query(oSession.LicenseDsn, "Select QBCompanyName_machinename, Customerid from tblCustomerLicenses where ModuleID = '2' and GUIDType = 'F' and LicenseGuid = '" & strGuid & "'")
                    Assert.Equal(oCompany.Xml.Root.Element("CompanyRet").Element("CompanyName").Value, dtLicence.Rows(0)("QBCompanyName_machinename"))
                    Assert.Equal(LicensedSession.CustomerId, CInt(dtLicence.Rows(0)("Customerid")))
                    ' The partner licence now points at the same GUID.
                    Assert.Equal(strGuid, LicensedSession.Query(oSession.LicenseDsn, "Select LicenseGuid from tblPartnerLicenses where convert(nvarchar(36), ActivationCode) = '" & strCode & "'").Rows(0)(0))
                End Using
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ImportFromLocalQuickBooksFileLoadsTheCompanysAccountsAsMappingSource()
        ' The mapper import needs only the CYTEZA part of the session.
        Using oSession As New DesktopSession(bCytezaOnly:=True)
            For Each strFile As String In Companies
                Using oCompany As New OpenCompany(strFile), oWatcher As New DialogWatcher
                    ' Registered before ShowDialog so that, when the import dialog opens modally,
                    ' Import is clicked.
                    oWatcher.InDialog(Of FrmCYTEZAImport)(Sub(f) f.BtnImport.PerformClick())
                    ' as the mapper opens it for "From local QuickBooks file"
                    Dim frm As New FrmCYTEZAImport(oSession.PartnerSettings)
                    frm.rbQBooks.Checked = True
                    frm.ShowDialog()
                    Assert.False(frm.isCanceled)
                    Assert.Equal("QB Chart of Accounts", frm.strSourceDataLoaded)

                    ' The import records the file's GUID and company name as the mapping source.
                    Dim dtSource As DataTable = getDatabaseRecords("Select * from CYTEZADataSource", Global.ObraLio.My.MySettings.Default.dsTmpFile)
                    Assert.Equal(oCompany.FileId, dtSource.Rows(0)("Sourcepk"))
                    Assert.Equal(oCompany.Xml.Root.Element("CompanyRet").Element("CompanyName").Value, dtSource.Rows(0)("SourceName"))
                    Dim dtRows As DataTable = getDatabaseRecords("Select * from CYTEZAMappingSource", Global.ObraLio.My.MySettings.Default.dsTmpFile)
                    Dim oBalances As Dictionary(Of String, Decimal) = oCompany.Postings(Date.MinValue, Date.MaxValue)
                    ' Both sides are ordered before comparison, so the row order does not matter,
                    ' but every account must appear once and no extra rows may appear.
                    Assert.Equal(oCompany.Xml.Root.Elements("AccountRet").Select(Function(a) a.Element("ListID").Value).OrderBy(Function(s) s), dtRows.Rows.Cast(Of DataRow).Select(Function(r) r("RowPk").ToString).OrderBy(Function(s) s))
                    For Each oRow As DataRow In dtRows.Rows
                        ' Single also asserts that ListIDs in the file are unique.
                        Dim xAccount As XElement = oCompany.Xml.Root.Elements("AccountRet").Single(Function(a) a.Element("ListID").Value = oRow("RowPk").ToString)
                        Assert.Equal(oCompany.FileId, oRow("SourcePk"))
                        ' Only the suffix is checked; whatever precedes " - Name" is not.
                        Assert.EndsWith(" - " & xAccount.Element("Name").Value, oRow("Description").ToString)
                        ' A top-level account has no ParentRef, so an empty RowPkParent is
                        ' expected.
                        Assert.Equal(If(xAccount.Element("ParentRef")?.Element("ListID")?.Value, ""), oRow("RowPkParent").ToString)
                        ' An account with no postings is expected to show a balance of 0.
                        Assert.Equal(If(oBalances.ContainsKey(oRow("RowPk").ToString), oBalances(oRow("RowPk").ToString), 0D), CDec(oRow("AccountBalance")))
                    Next
                    ' a model whose source is this QuickBooks file reloads its accounts from the open file
                    ExecuteSqlinTempDB("Delete from CYTEZAMappingSource")
                    ' An empty return means the load found no problem.
                    Assert.Equal("", New CYTEZAManagement(oSession.PartnerSettings, "default").LoadCYTEZAModel(False))
                    Assert.Equal(dtRows.Rows.Count, getDatabaseRecords("Select * from CYTEZAMappingSource", Global.ObraLio.My.MySettings.Default.dsTmpFile).Rows.Count)
                End Using
            Next
            ' but not from another company's file
            Using oCompany As New OpenCompany(Companies(0), Guid.NewGuid.ToString)
                Assert.Equal("Attached QuickBooks File does not match CYTEZA file being loaded", New CYTEZAManagement(oSession.PartnerSettings, "default").LoadCYTEZAModel(False))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub FirstAttachGivesTheFileOneGuidAndACopyWithoutItTheIdTheUserPicks()
        ' Fresh local databases, so no company is known by name before the first attach.
        UseNewLocalDatabases()
        Dim strGuid As String
        Using oCompany As New OpenCompany(Companies(1))
            Dim oFirst As New QBFileManagement
            Assert.True(oFirst.isQuickBooksSessionRunning())
            ' The first attach writes a new GUID into the file that has none.
            strGuid = oFirst.GuidForCompanyFile
            Assert.True(Guid.TryParse(strGuid, Nothing))
            Assert.Equal(strGuid, oCompany.FileId)
            ' A second attach to the same file returns the stored GUID instead of making another
            ' one.
            Dim oAgain As New QBFileManagement
            Assert.True(oAgain.isQuickBooksSessionRunning())
            Assert.Equal(strGuid, oAgain.GuidForCompanyFile)
            ' The file's row records company details read from the open file.
            Dim dtFile As DataTable = getDatabaseRecords("Select * from tblFilesInUse where ActiveFileGUID = '" & strGuid & "'", Global.ObraLio.My.MySettings.Default.dsInformationWarehouse)
            Assert.Equal("Maple Street Bakery Inc", dtFile.Rows(0)("CompanyName"))
            Assert.Equal("27-5519034", dtFile.Rows(0)("GeneralFund"))
            Assert.Equal("Cash", dtFile.Rows(0)("ReportBasis"))
            Assert.False(CBool(dtFile.Rows(0)("IsUsingAccountNumbers")))
        End Using
        ' a copy of a company already known here by name, without its fileID: the user picks the known ID
        Using oCompany As New OpenCompany(Companies(1)), oWatcher As New DialogWatcher
            ' Clicks Save on the dialog that offers the known ID for a copy that matches an
            ' existing company by name only.
            oWatcher.Handlers("frmNewFileGUID") = Function(f)
                                                      DirectCast(f, frmNewFileGUID).btnSave.PerformClick()
                                                      Return False
                                                  End Function
            Dim oCopy As New QBFileManagement
            Assert.True(oCopy.isQuickBooksSessionRunning())
            ' The dialog showed the known company's name, so the match was made by name.
            Assert.True(oWatcher.SawText("Maple Street Bakery Inc"))
            Assert.Equal(strGuid, oCopy.GuidForCompanyFile)
            ' The chosen ID is written into the copy as its fileID.
            Assert.Equal(strGuid, oCompany.FileId)
        End Using
        ' a file whose fileID holds the blank zero-filled value, its name unknown here: it gets a new ID
        Using oCompany As New OpenCompany(Companies(0), "00000000000000000000000000000")
            Dim oBlank As New QBFileManagement
            Assert.True(oBlank.isQuickBooksSessionRunning())
            Assert.True(Guid.TryParse(oBlank.GuidForCompanyFile, Nothing))
            ' The new ID is written back, so the fileID on disk equals what the attach returned.
            Assert.Equal(oBlank.GuidForCompanyFile, oCompany.FileId)
        End Using
    End Sub

    <Fact>
    Public Sub AttachRefusesWhenQuickBooksIsNotOpenOrAnotherFileIs()
        Using oSession As New DesktopSession(), oWatcher As New DialogWatcher
            ' An empty state folder, so no open company is found; DesktopSession's Dispose
            ' restores the previous value.
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", NewTempDir())
            Dim frmNone As New frmPeerComparison(0, oSession.PartnerSettings, Guid.NewGuid.ToString, "None")
            Assert.False(frmNone.isok)
            Assert.True(frmNone.isclosed)
            ' With nothing open, the form closes itself and shows the help form.
            Assert.True(oWatcher.SawText("frmHelp"))
            Using oCompany As New OpenCompany(Companies(0), Guid.NewGuid.ToString)
                ' A second fresh GUID, so the selected company can never match the one open.
                Dim frmOther As New frmPeerComparison(0, oSession.PartnerSettings, Guid.NewGuid.ToString, "None")
                Assert.True(frmOther.isclosed)
                Assert.True(oWatcher.SawText("Open Quickbooks Company file does NOT match Drop Down Company selected"))
                ' A refused attach leaves the global GUID empty and loads no accounts.
                Assert.Equal("", GlobalVars.strGuidForCompanyFile)
                Assert.Equal(0, getDatabaseRecords("Select * from tblAccounts", Global.ObraLio.My.MySettings.Default.dsInformationWarehouse).Rows.Count)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TrialBalanceLabelsDecideHowAccountsAreMatchedAndUnmatchableOnesStopTheSend()
        Using oSession As New DesktopSession()
            ' labelled by description, or by name and description (a blank description gives the name)
            For Each strCase As String() In {New String() {"DescOnly", "Operating account"}, New String() {"NameDesc", "Checking (Operating account)"}}
                ' Both tables are cleared so each case sees only its own two accounts and two
                ' rows.
                ExecuteSqlinTempDB("Delete from tblAccounts")
                ExecuteSqlinTempDB("Delete from tblTrialBalance")
                ExecuteSqlinTempDB("Insert into tblAccounts (AccountListID, EditSequence, AccountName, FullName, AccountType, Descr) values ('L1', '1', 'Checking', 'Checking', 'Bank', 'Operating account')")
                ' Rent's description is blank, so in the NameDesc case its label falls back to
                ' just the name.
                ExecuteSqlinTempDB("Insert into tblAccounts (AccountListID, EditSequence, AccountName, FullName, AccountType, Descr) values ('L2', '2', 'Rent', 'Rent', 'Expense', '')")
                ExecuteSqlinTempDB("Insert into tblTrialBalance (AccountName, Balance) values ('" & strCase(1) & "', 10)")
                ' Balances of 10 and -10, so "order by Balance desc" lists Checking first and Rent
                ' second; the expected result is L1 then L2.
                ExecuteSqlinTempDB("Insert into tblTrialBalance (AccountName, Balance) values ('Rent', -10)")
                ' The report type is inferred from the trial balance labels and must match the
                ' case.
                Assert.Equal(strCase(0), updateReportingType(False))
                Assert.True(updateTBAcctListID(strCase(0), False))
                Assert.Equal({"L1", "L2"}, getDatabaseRecords("Select AccountListId from tblTrialBalance order by Balance desc", Global.ObraLio.My.MySettings.Default.dsTmpFile).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString))
            Next

            ' two accounts of one name: the duplicates are shown and nothing is sent
            Dim strGuid As String = Guid.NewGuid.ToString
            ' Renaming Packaging gives the second company two accounts named Supplies; the first
            ' test shows that the second company has a Supplies parent account.
            Using oCompany As New OpenCompany(Companies(1), strGuid, Sub(x) x.Root.Elements("AccountRet").Single(Function(a) a.Element("Name").Value = "Packaging").Element("Name").Value = "Supplies"),
                  oWatcher As New DialogWatcher
                Dim oDups As New List(Of String)
                oWatcher.Answers("Ok to Push Data?") = "Yes"
                ' Collects the account names from the duplicates grid.
                oWatcher.Handlers("frmAccountDups") = Function(f)
                                                          oDups.AddRange(DirectCast(f, frmAccountDups).dgDups.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells("accountname").Value)))
                                                          Return False
                                                      End Function
                Dim frm As New frmPeerComparison(0, oSession.PartnerSettings, strGuid, "None")
                ' Shown modelessly so the push handler can be called directly and the form closed
                ' afterwards.
                frm.Show()
                CallMethod(frm, "btnPushtoDestination_Click", frm.btnPushtoDestination, EventArgs.Empty)
                Assert.Equal("Duplicate Accounts Found", frm.statusbar.Text)
                Assert.Equal({"Supplies", "Supplies"}, oDups)
                ' The report type stays at its unknown value when the send stops.
                Assert.Equal("unknown", getDatabaseRecords("Select ReportType from tblFilesInUse where ActiveFileGUID = '" & strGuid & "'", Global.ObraLio.My.MySettings.Default.dsInformationWarehouse).Rows(0)(0))
                ' Counted without a where clause: nothing from any company reached the chart of
                ' accounts.
                Assert.Equal(0, LicensedSession.Query(oSession.GlxDsn, "Select * from ChartOfAccounts").Rows.Count)
                frm.Close()
            End Using

            ' an account named "… - Other" cannot be told from a parent's own row: the first COA import stops
            strGuid = Guid.NewGuid.ToString
            ' An account renamed to "Rent - Other" cannot be matched unambiguously against the
            ' trial balance.
            Using oCompany As New OpenCompany(Companies(1), strGuid, Sub(x) x.Root.Elements("AccountRet").Single(Function(a) a.Element("Name").Value = "Rent").Element("Name").Value = "Rent - Other"),
                  oWatcher As New DialogWatcher
                Dim frm As New frmPeerComparison(0, oSession.PartnerSettings, strGuid, "None")
                ' Constructing the form alone raises the stopper, before any push.
                Assert.True(frm.isShowstopper)
                Assert.True(oWatcher.SawText("Account Name Issue"))
                Assert.True(oWatcher.SawText("Rent - Other"))
            End Using
        End Using
    End Sub
End Class
