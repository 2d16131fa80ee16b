Imports System.Data.SqlClient

''' <summary>
''' Sage 50 jobs on the ODBC stand-in (stubs/Odbc, DSN Sage50 found through ODBCINI): registration
''' of a Sage company (activation module 22) and Update Accounting Information for it.
''' </summary>
Public Class SageTests
    ''' <summary>
    ''' GUID of the company in the Sage data. The login test accepts it in upper case, so it is
    ''' compared without regard to case.
    ''' </summary>
    Private Const SageGuid As String = "7c1f2a9e-3b5d-4e8a-9c6b-2d4f1e0a8b73"
    Private Const SageName As String = "Juniper Creek Landscaping"
    ''' <summary>
    ''' The connection string the login form reports on success. RunOdbc also uses it to change the
    ''' Sage data and restore it.
    ''' </summary>
    Private Const SageConn As String = "DSN=Sage50;UID=sage;PWD=sage50;"

    ''' <summary>Fills the Sage login as a user would and presses Login.</summary>
    Private Shared Sub login(ByVal oWatcher As DialogWatcher, ByVal strPassword As String)
        ' Only user and password are filled; the DSN is left as the form sets it.
        oWatcher.InDialog(Of frmSageLogin)(Sub(f)
                                               f.txtUser.Text = "sage"
                                               f.txtPassword.Text = strPassword
                                               f.btnLogin.PerformClick()
                                           End Sub)
    End Sub

    ''' <summary>A partner's session with the Sage company in its CYTEZA repository, the licence server setting pointed at it.</summary>
    Private Shared Function sageSession() As LicensedSession
        Dim oSession As New LicensedSession(bIsPartner:=True)
        UseLicenceServer(oSession.LicenseDsn)
        ' GUIDType P is the type sageWindow asks updateCompanyList for, so the company is listed.
        LicensedSession.Run(oSession.CytezaDsn, "Insert into company (ActiveFileGUID, CompanyName, GUIDType) values (@guid, @name, 'P')",
                            New SqlParameter("@guid", SageGuid), New SqlParameter("@name", SageName))
        Return oSession
    End Function

    ''' <summary>The main window listing the session's Sage companies.</summary>
    Private Shared Function sageWindow(ByVal oSession As LicensedSession) As MyMainForm
        Dim oMain As MyMainForm = oSession.NewMainWindow()
        oMain.updateCompanyList(LicensedSession.CustomerId, "P")
        Return oMain
    End Function

    ''' <summary>Runs Update Accounting Information for the selected Sage company over the dates given.</summary>
    Private Shared Function runUpdate(ByVal oMain As MyMainForm, ByVal datFrom As Date, ByVal datTo As Date, ByVal strPassword As String) As List(Of String)
        Dim oStatus As New List(Of String)
        Using oWatcher As New DialogWatcher
            ' With Nothing, no login answer is registered; the refusal test shows the update then
            ' stops with "Unable to login to Sage - No data loaded".
            If strPassword IsNot Nothing Then login(oWatcher, strPassword)
            oWatcher.InDialog(Of frmSage50Upload)(Sub(f)
                                                      f.dtpFrom.Value = datFrom
                                                      f.dtpTo.Value = datTo
                                                      f.btnGetData.PerformClick()
                                                      ' The status bar is read right after Get Data, so
                                                      ' oStatus(0) is the outcome and the watcher's record
                                                      ' follows it.
                                                      oStatus.Add(f.statusbar.Text)
                                                  End Sub)
            CallMethod(oMain, "Button1_Click_1", oMain.btnUpdate, EventArgs.Empty)
            oStatus.AddRange(oWatcher.Seen)
        End Using
        Return oStatus
    End Function

    <Fact>
    Public Sub UpdateAccountingInformationPullsTheSageCompanyIntoTheLocalDatabaseAndGlx()
        Dim oSession As LicensedSession = sageSession()
        ' the partner's default reporting model, given to a company the first time it is pulled
        For Each strRow As String In {"0|Unmapped|", "1000|Cash|Balance Sheet", "4000|Revenue|Income Statement", "6000|Operating Expenses|Income Statement"}
            ' Each row splits on | into key, name and filter. "0|Unmapped|" gives an empty filter,
            ' and the name fills both StandardName and StandardRollup1.
            LicensedSession.Run(oSession.CytezaDsn, "Insert into RollupDef (ModelName, ModelVersion, Standardpk, StandardName, Modelfilter, StandardRollup1, Active) values ('CYTEZARollupDef', 1, @pk, @name, @filter, @name, 1)",
                                New SqlParameter("@pk", strRow.Split("|"c)(0)), New SqlParameter("@name", strRow.Split("|"c)(1)), New SqlParameter("@filter", strRow.Split("|"c)(2)))
        Next
        Dim oSeen As List(Of String) = Nothing
        ' The range is October to December 2026; the whole update runs inside RunWithLargeStack.
        RunWithLargeStack(Sub() oSeen = runUpdate(sageWindow(oSession), #10/1/2026#, #12/31/2026#, "sage50"))
        Assert.True(oSeen(0) = "The Data Successfully updated", String.Join(vbLf, oSeen))

        ' the chart, typed through SAGEAccountTypes, with the balance over all periods
        Dim dtLocal As DataTable = getDatabaseRecords("Select AccountNumber, AccountName, AccountType, Active, Balance from tblAccounts order by AccountNumber", Global.ObraLio.My.MySettings.Default.dsTmpFile)
        ' All 20 accounts arrive, inactive 69000 included.
        Assert.Equal(20, dtLocal.Rows.Count)
        Dim oChecking As DataRow = dtLocal.Select("AccountNumber = '10200'")(0)
        Assert.Equal("Bank", oChecking("AccountType"))
        Assert.Equal(24398D, CDec(oChecking("Balance")))
        Assert.False(CBool(dtLocal.Select("AccountNumber = '69000'")(0)("Active")))
        Assert.Equal(20, LicensedSession.Query(oSession.GlxDsn, "Select * from ChartOfAccounts where ActiveFileGUID = '" & SageGuid & "'").Rows.Count)

        ' the general ledger rows of October to December, sales orders left out
        Dim dtGl As DataTable = LicensedSession.Query(oSession.GlxDsn, "Select count(*) as cnt, sum(Amount) as total, min(TransactionDate) as first, max(TransactionDate) as last from GeneralLedger where ActiveFileGUID = '" & SageGuid & "' and SourceData = 'SAGE'")
        ' 51 rows in range that sum to zero. The last falls on 28 December, though the range runs
        ' to 31 December.
        Assert.Equal(51, CInt(dtGl.Rows(0)("cnt")))
        Assert.Equal(0D, CDec(dtGl.Rows(0)("total")))
        Assert.Equal(#10/1/2026#, CDate(dtGl.Rows(0)("first")))
        Assert.Equal(#12/28/2026#, CDate(dtGl.Rows(0)("last")))
        ' Accountpk is the Sage account id, not the account number. Here that is 17; in the range
        ' test it is 21 and 2.
        Dim dtRent As DataTable = LicensedSession.Query(oSession.GlxDsn, "Select Amount, TxnType, Memo from GeneralLedger where Accountpk = '17' and TransactionDate = '2026-11-01'")
        Assert.Equal(1650D, CDec(dtRent.Rows(0)("Amount")))
        Assert.Equal("Cash Disbursements (Payments) Journal", dtRent.Rows(0)("TxnType"))
        Assert.Equal("Rent - Oak Plaza", dtRent.Rows(0)("Memo"))

        ' the default model was given to the company and the main window transformed its accounts
        Assert.Equal(20, LicensedSession.Query(oSession.CytezaDsn, "Select * from MappingData where Sourcepk = '" & SageGuid & "' and ModelName = 'CYTEZARollupDef'").Rows.Count)
        Assert.Equal(20, LicensedSession.Query(oSession.GlxDsn, "Select * from Accounts where ActiveFileGUID = '" & SageGuid & "'").Rows.Count)
    End Sub
    ''' <summary>Help > New Activation with a module 22 code (as typed), logged in to the Sage company.</summary>
    Private Function activate(ByVal oSession As LicensedSession, ByVal strCode As String, ByVal strTyped As String) As frmActivation
        ' The code is stored as given, while the caller's strTyped may differ from it in case.
        LicensedSession.Run(oSession.LicenseDsn, "Insert into tblPartnerLicenses (ActivationCode, PartnerId, ModuleId, GuidType) values (@code, 5, '22', 'P')", New SqlParameter("@code", strCode))
        Dim oActivation As frmActivation = Nothing
        RunWithLargeStack(Sub()
                              ' The form is built directly with the session's licence and customer
                              ' id. The Sage login is answered with the right password while
                              ' BtnActivate_Click runs.
                              oActivation = New frmActivation(oSession.PartnerSettings) With {.License = oSession.License, .Customerid = CStr(LicensedSession.CustomerId)}
                              oActivation.txtActivationCode.Text = strTyped
                              Using oWatcher As New DialogWatcher
                                  login(oWatcher, "sage50")
                                  CallMethod(oActivation, "BtnActivate_Click", oActivation.BtnActivate, EventArgs.Empty)
                              End Using
                          End Sub)
        Return oActivation
    End Function

    <Fact>
    Public Sub ActivationOfModule22RegistersTheSageCompanyInGlx()
        Dim oSession As New LicensedSession()
        ' The code is stored in upper case and typed in lower case, so a passing activation shows
        ' codes match regardless of case.
        Dim oActivation As frmActivation = activate(oSession, "2F9619FF-8B86-D011-B42D-00C04FC964AA", "2f9619ff-8b86-d011-b42d-00c04fc964aa")
        Assert.True(oActivation.ActivationOK)
        Assert.Equal(SageGuid, oActivation.ActlicGuid)
        Assert.Equal(SageName, oActivation.ActLicName)
        Dim dtCompany As DataTable = LicensedSession.Query(oSession.GlxDsn, "Select CompanyName, ReportBasis, GUIDType from company where ActiveFileGUID = '" & SageGuid & "'")
        Assert.Equal(SageName, dtCompany.Rows(0)("CompanyName"))
        Assert.Equal("P", dtCompany.Rows(0)("GUIDType"))
        Assert.Equal(1, LicensedSession.Query(oSession.LicenseDsn, "Select * from tblCustomerLicenses where LicenseGuid = '" & SageGuid & "' and ModuleID = '22' and GUIDType = 'P' and Customerid = 1").Rows.Count)

        ' a company made for the purpose registers under its own GUID and name
        RunOdbc(SageConn, "Update company set companyname = 'Otter Pond Nursery', companyguid = '0b6f7d1e-5a2c-4c3b-9e8d-7f6a5b4c3d21'")
        Try
            activate(oSession, "3F9619FF-8B86-D011-B42D-00C04FC964AA", "3F9619FF-8B86-D011-B42D-00C04FC964AA")
        Finally
            RunOdbc(SageConn, "Update company set companyname = ?, companyguid = ?", SageName, SageGuid)
        End Try
        ' The new GUID and name are read from Sage at activation, not from the activation code.
        Assert.Equal("Otter Pond Nursery", LicensedSession.Query(oSession.GlxDsn, "Select CompanyName from company where ActiveFileGUID = '0b6f7d1e-5a2c-4c3b-9e8d-7f6a5b4c3d21' and GUIDType = 'P'").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub SageLoginAcceptsOnlyTheSelectedCompanyWithItsPassword()
        UseNewLocalDatabases()
        ' Each case is: GUID handed to the form, DSN, user, password, and the expected status
        ' fragment, where empty means a valid login. A wrong password fails to log in. The right
        ' password to another GUID is refused as not the selected company. SageGuid in upper case
        ' is accepted.
        For Each oCase As String() In {New String() {"new", "Sage50", "sage", "wrong", "Unable to log in to Sage 50"},
                                        New String() {Guid.NewGuid.ToString, "Sage50", "sage", "sage50", "not the company selected"},
                                        New String() {SageGuid.ToUpper, "Sage50", "sage", "sage50", ""}}
            Dim oLogin As New frmSageLogin(oCase(0))
            oLogin.txtDSN.Text = oCase(1)
            oLogin.txtUser.Text = oCase(2)
            oLogin.txtPassword.Text = oCase(3)
            CallMethod(oLogin, "btnLogin_Click", oLogin.btnLogin, EventArgs.Empty)
            ' isvalidCompany is true exactly for the case expecting no status text.
            Assert.Equal(oCase(4) = "", oLogin.isvalidCompany)
            If oCase(4) = "" Then
                Assert.Equal(SageGuid, oLogin.strCompanyGuid)
                Assert.Equal(SageName, oLogin.strCompanyName)
                Assert.Equal(SageConn, oLogin.strConn)
            Else
                Assert.Contains(oCase(4), oLogin.lblStatus.Text)
                ' A refused login leaves strConn empty.
                Assert.Equal("", oLogin.strConn)
            End If
            oLogin.Dispose()
        Next
    End Sub
    <Fact>
    Public Sub SagePullTakesTheRangeMonthByMonthAndKeepsTheRowsAsWritten()
        Dim oSession As LicensedSession = sageSession()
        ' a company already mapped: no default model is given
        LicensedSession.Run(oSession.CytezaDsn, "Insert into MappingData (ModelName, ModelVersion, Sourcepk, Standardpk, RowPk) values ('Own', 1, @guid, '0', '2')", New SqlParameter("@guid", SageGuid))
        ' Adds account 21, number 99000, with a quote in its name to show it is stored as written.
        RunOdbc(SageConn, "Insert into chartaccount values (21, '99000', 'Suspense-O''Brien', 99, 0)")
        Try
            ' Two balanced pairs between accounts 21 and 2: 75.25 on 16 November, inside the
            ' range, and 10 on 11 December, after it.
            RunOdbc(SageConn, "Insert into jrnlrow values (21, ?, 1, ?, 9001, 75.25, 1), (2, ?, 1, ?, 9001, -75.25, 1), (21, ?, 0, 'After the range', 9002, 10, 1), (2, ?, 0, 'After the range', 9002, -10, 1)",
                    #11/16/2026#, "Refund to O'Brien", #11/16/2026#, "Refund to O'Brien", #12/11/2026#, #12/11/2026#)
            Dim oSeen As List(Of String) = Nothing
            ' The range is 15 November to 10 December.
            RunWithLargeStack(Sub() oSeen = runUpdate(sageWindow(oSession), #11/15/2026#, #12/10/2026#, "sage50"))
            Assert.True(oSeen(0) = "The Data Successfully updated", String.Join(vbLf, oSeen))
            Dim dtSuspense As DataTable = getDatabaseRecords("Select AccountName, AccountType, Balance from tblAccounts where AccountNumber = '99000'", Global.ObraLio.My.MySettings.Default.dsTmpFile)
            Assert.Equal("Suspense-O'Brien", dtSuspense.Rows(0)("AccountName"))
            Assert.Equal("", dtSuspense.Rows(0)("AccountType"))
            ' The balance covers all periods: 75.25 + 10 = 85.25, though the 10 lies after the
            ' range.
            Assert.Equal(85.25D, CDec(dtSuspense.Rows(0)("Balance")))
            ' 15 November to 4 December (payroll, refund, receipt, electric bill, invoice, rent, cost of sales, purchase); not 11 December
            Dim dtGl As DataTable = LicensedSession.Query(oSession.GlxDsn, "Select Accountpk, TransactionDate, Memo, Amount from GeneralLedger where ActiveFileGUID = '" & SageGuid & "' order by TransactionDate")
            ' 17 rows from 15 November to 4 December. The 11 December pair is past the TO date and
            ' left out.
            Assert.Equal(17, dtGl.Rows.Count)
            Assert.Equal(#11/15/2026#, CDate(dtGl.Rows(0)("TransactionDate")))
            Assert.Equal(#12/4/2026#, CDate(dtGl.Rows(16)("TransactionDate")))
            ' The refund keeps its sign and its memo keeps the quote.
            Assert.Equal(75.25D, CDec(dtGl.Select("Memo = 'Refund to O''Brien' and Accountpk = '21'")(0)("Amount")))
            Assert.Equal(0D, dtGl.Rows.Cast(Of DataRow).Sum(Function(r) CDec(r("Amount"))))
        Finally
            ' Removes the inserted rows, which carry 9001 and 9002 in postorder, then the added
            ' account.
            RunOdbc(SageConn, "Delete from jrnlrow where postorder > 9000")
            RunOdbc(SageConn, "Delete from chartaccount where glacntnumber = 21")
        End Try
    End Sub
    <Fact>
    Public Sub SageUpdateStopsBeforePullingWhenTheDatesOrTheLoginAreRefused()
        Dim oSession As LicensedSession = sageSession()
        Dim oReversed As List(Of String) = Nothing, oCancelled As List(Of String) = Nothing
        RunWithLargeStack(Sub()
                              Dim oMain As MyMainForm = sageWindow(oSession)
                              ' A reversed range, FROM after TO, with the right password
                              ' registered.
                              oReversed = runUpdate(oMain, #12/31/2026#, #10/1/2026#, "sage50")
                              oCancelled = runUpdate(oMain, #10/1/2026#, #12/31/2026#, Nothing)
                          End Sub)
        Assert.Equal("Invalid Dates entered", oReversed(0))
        ' The dates are refused before any login is shown, since no frmSageLogin appears in the
        ' record.
        Assert.DoesNotContain(oReversed, Function(s) s.StartsWith("frmSageLogin"))
        Assert.Equal("Unable to login to Sage - No data loaded", oCancelled(0))
        ' Neither refused run writes GLX accounts or leaves okToRunTransformation set.
        Assert.Equal(0, LicensedSession.Query(oSession.GlxDsn, "Select * from ChartOfAccounts").Rows.Count)
        Assert.False(GlobalVars.okToRunTransformation)
    End Sub
End Class
