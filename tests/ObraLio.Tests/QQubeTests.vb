''' <summary>
''' The mapper's QQube sources on the ODBC stand-in (stubs/Odbc, DSN QQubeFinancials found through
''' ODBCINI): the accounts of a QQube company and the QQube company list in the source tree.
''' </summary>
Public Class QQubeTests

    ''' <summary>
    ''' Opens the mapper of a CYTEZA-only partner and picks a source as the user does; the company
    ''' list answers with the company named. Returns the source tree and what the dialogs showed.
    ''' </summary>
    Private Shared Function pickSource(ByVal strSource As String, ByVal strCompany As String) As List(Of String)
        Dim oSession As New LicensedSession(bIsPartner:=True, bCytezaOnly:=True)
        UpdateSysParms("MACHINE", "CYTEZA File-Directory", NewTempDir(), "")
        Dim oResult As New List(Of String)
        ' The mapper work runs inside RunWithLargeStack. oResult is filled there and read after it
        ' returns.
        RunWithLargeStack(Sub()
                              Using oWatcher As New DialogWatcher
                                  ' The company-list answer is registered before the mapper opens,
                                  ' so the company picker shown while picking a QQube source is
                                  ' answered with strCompany.
                                  CytezaMapperTests.pickCompany(oWatcher, strCompany)
                                  Dim frm As frmCYTEZA = CytezaMapperTests.openMapper(oSession)
                                  CytezaMapperTests.pickSource(frm, strSource)
                                  ' The result is the tree's node paths, then "--", then every
                                  ' dialog seen except frmCYTEZAGuidSelect. A list ending in "--"
                                  ' means no other dialog appeared.
                                  oResult.AddRange(NodePaths(frm.tvDataSource.Nodes))
                                  oResult.Add("--")
                                  oResult.AddRange(oWatcher.Seen.Where(Function(s) Not s.StartsWith("frmCYTEZAGuidSelect")))
                                  frm.Dispose()
                              End Using
                          End Sub)
        Return oResult
    End Function

    Private Shared Function localAccounts() As DataTable
        ' Reads the accounts the pick stored in the local tblAccounts of dsTmpFile, ordered by
        ' account number.
        Return getDatabaseRecords("Select AccountListId, ActiveFileGuid, AccountNumber, AccountName, AccountType, TaxLineInfoRetTaxLineName, Active, Balance from tblAccounts order by AccountNumber", Global.ObraLio.My.MySettings.Default.dsTmpFile)
    End Function

    <Fact>
    Public Sub QQubeAccountsOfTheChosenCompanyFillTheSourceTree()
        ' Twelve tree entries come from thirteen local rows. The inactive 69000 is left out of the
        ' tree, and sub-accounts show as parent path, then full name.
        Dim oTree As List(Of String) = pickSource("QQube Accounts", "Juniper Creek Landscaping")
        ' active accounts only, sub-accounts under their parent
        Assert.Equal({"Checking", "Accounts Receivable", "Equipment", "Accounts Payable", "Owner's Capital", "Sales", "Sales/Sales:Landscaping", "Sales/Sales:Plants",
                      "Cost of Goods Sold", "Rent Expense", "Wages", "Interest Income", "--"}, oTree)
        Dim dtAccounts As DataTable = localAccounts()
        Assert.Equal(13, dtAccounts.Rows.Count)
        Dim oLandscaping As DataRow = dtAccounts.Select("AccountNumber = '40100'")(0)
        ' Landscaping holds QQube account id 107 and company id 1, the RowPk of Juniper Creek
        ' Landscaping in the mapping source.
        Assert.Equal({"107", "1", "Sales:Landscaping", "Income", "Gross receipts or sales"}, {"AccountListId", "ActiveFileGuid", "AccountName", "AccountType", "TaxLineInfoRetTaxLineName"}.Select(Function(c) CStr(oLandscaping(c))))
        ' An income account's credit balance is stored as a negative amount.
        Assert.Equal(-13760D, CDec(oLandscaping("Balance")))
        Assert.False(CBool(dtAccounts.Select("AccountNumber = '69000'")(0)("Active")))
    End Sub

    <Fact>
    Public Sub QQubeCompaniesListEveryCompany()
        ' Ordinal order puts "--" first, since '-' sorts before letters. After it, only the two
        ' company names appear, and no dialog.
        Assert.Equal({"--", "Harbor Point Bakery", "Juniper Creek Landscaping"}, pickSource("QQube Companies", "").OrderBy(Function(s) s, StringComparer.Ordinal))
        Dim dtSource As DataTable = getDatabaseRecords("Select SourcePk, RowPk, Description, AccountType from CYTEZAMappingSource order by RowPk", Global.ObraLio.My.MySettings.Default.dsTmpFile)
        ' There is one mapping source row per company, with RowPk holding the QQube company id.
        Assert.Equal({"QQUBE|1|Juniper Creek Landscaping|TOH", "QQUBE|2|Harbor Point Bakery|TOH"}, dtSource.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        ' a company added for the purpose is listed too
        RunOdbc("DSN=QQubeFinancials", "Insert into qqubeuser.vd_company values (3, 'Aspen Ridge Cabins')")
        Try
            Assert.Contains("Aspen Ridge Cabins", pickSource("QQube Companies", ""))
        Finally
            RunOdbc("DSN=QQubeFinancials", "Delete from qqubeuser.vd_company where linktocompanyid = 3")
        End Try
    End Sub

    <Fact>
    Public Sub OlderQQubeIsReadThroughItsOwnAccountIds()
        ' an older QQube names the account ids LinkForAccountID / LinkForParentAccountID
        RunOdbc("DSN=QQubeFinancials", "Alter table qqubeuser.vl_account add if not exists linkforaccountid integer, add if not exists linkforparentaccountid integer")
        Try
            ' With the ids offset by 5000, local AccountListIds 5201 to 5206 can only come from
            ' the new columns. Linktoaccountid would have given 201 to 206.
            RunOdbc("DSN=QQubeFinancials", "Update qqubeuser.vl_account set linkforaccountid = linktoaccountid + 5000, linkforparentaccountid = linktoparentaccountid + 5000")
            Assert.Equal({"Operating Account", "Flour and Supplies", "Owner Equity", "Bakery Sales", "Ingredients", "Utilities", "--"}, pickSource("QQube Accounts", "Harbor Point Bakery"))
            Assert.Equal({"5201", "5202", "5203", "5204", "5205", "5206"}, localAccounts.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("AccountListId"))))
            Assert.Equal("QQUBECOA_OLD", getDatabaseRecords("Select SQLSourceName from CYTEZADataSource", Global.ObraLio.My.MySettings.Default.dsTmpFile).Rows(0)(0))
        Finally
            ' Dropping the columns restores the newer layout for the other tests.
            RunOdbc("DSN=QQubeFinancials", "Alter table qqubeuser.vl_account drop if exists linkforaccountid, drop if exists linkforparentaccountid")
        End Try
    End Sub
End Class
