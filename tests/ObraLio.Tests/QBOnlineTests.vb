Imports System.Data.SqlClient
Imports System.IO

''' <summary>
''' QuickBooks Online: activation of an Online company (module 15) and Update Accounting Information
''' for it, signed in through the sign-in window to the Intuit.Ipp stand-in's company file.
''' </summary>
Public Class QBOnlineTests
    Private Const SampleRealm As String = "9341452816547013"
    Private Const BakeryRealm As String = "123146096291789"

    ''' <summary>A company made for these tests: account ids above 32767, credit balances, an inactive account.</summary>
    Private Function writeBakeryCompany() As String
        ' The XML goes to a new path under the directory NewTempDir returns, so each call gets its
        ' own copy. Tests point QBO_COMPANY_FILE at the returned path and clear the variable
        ' afterwards.
        Dim strFile As String = Path.Combine(NewTempDir(), "bakery.xml")
        ' Of the six transactions, four fall in 1 to 30 November 2026, the range the update helper
        ' sets. The 1 October opening entry counts only toward the trial balance. The 5 December
        ' invoice counts toward neither the trial balance nor the ledger.
        File.WriteAllText(strFile,
            "<Company RealmId=""" & BakeryRealm & """><CompanyInfo CompanyName=""Cedar Point Bakery"" Country=""CA"" />" &
            "<Preferences UseAccountNumbers=""false"" RequiresAccounts=""true"" ClassTrackingPerTxn=""false"" ReportBasis=""Cash"" HomeCurrency=""CAD"" /><Accounts>" &
            "<Account Id=""40001"" Name=""Checking"" AccountType=""Bank"" /><Account Id=""40002"" Name=""Receivables"" AccountType=""AccountsReceivable"" />" &
            "<Account Id=""40003"" Name=""Ovens"" AccountType=""FixedAsset"" /><Account Id=""40004"" Name=""Oven Loan"" AccountType=""LongTermLiability"" />" &
            "<Account Id=""40005"" Name=""Capital"" AccountType=""Equity"" /><Account Id=""40006"" Name=""Bread Sales"" AccountType=""Income"" />" &
            "<Account Id=""40007"" Name=""Flour"" AccountType=""CostofGoodsSold"" /><Account Id=""40008"" Name=""Catering"" AccountType=""Income"" Active=""false"" />" &
            "</Accounts><Transactions>" &
            "<Transaction Date=""2026-10-01"" Type=""Journal Entry""><Line Account=""40001"" Debit=""5000.00"" /><Line Account=""40003"" Debit=""12000.00"" /><Line Account=""40004"" Credit=""10000.00"" /><Line Account=""40005"" Credit=""7000.00"" /></Transaction>" &
            "<Transaction Date=""2026-11-04"" Type=""Invoice"" Num=""17"" Name=""Corner Cafe""><Line Account=""40002"" Debit=""1800.00"" /><Line Account=""40006"" Credit=""1800.00"" /></Transaction>" &
            "<Transaction Date=""2026-11-10"" Type=""Check"" Num=""301"" Name=""Mill Co""><Line Account=""40007"" Debit=""640.25"" /><Line Account=""40001"" Credit=""640.25"" /></Transaction>" &
            "<Transaction Date=""2026-11-20"" Type=""Payment"" Name=""Corner Cafe""><Line Account=""40001"" Debit=""1800.00"" /><Line Account=""40002"" Credit=""1800.00"" /></Transaction>" &
            "<Transaction Date=""2026-11-30"" Type=""Check"" Num=""302""><Line Account=""40004"" Debit=""500.00"" /><Line Account=""40001"" Credit=""500.00"" /></Transaction>" &
            "<Transaction Date=""2026-12-05"" Type=""Invoice"" Num=""18""><Line Account=""40002"" Debit=""900.00"" /><Line Account=""40006"" Credit=""900.00"" /></Transaction>" &
            "</Transactions></Company>")
        Return strFile
    End Function

    ''' <summary>Answers the sign-in window: Connect signs in to the company file, else Cancel.</summary>
    Private Sub answerSignIn(ByVal oWatcher As DialogWatcher, ByVal bConnect As Boolean)
        ' The answer is registered on the watcher before any click, so every caller calls this
        ' first. The sign-in window then gets Connect or Cancel, depending on bConnect.
        oWatcher.InDialog(Of AuthFormChrome)(Sub(f) If bConnect Then f.btnConnect.PerformClick() Else f.btnCancel.PerformClick())
    End Sub

    ''' <summary>The company as the main window lists it: licensed to the customer, in the CYTEZA repository.</summary>
    Private Sub addOnlineCompany(ByVal oSession As LicensedSession, ByVal strRealm As String, ByVal strName As String)
        ' Both records are needed. The licence row ties the realm to the customer under module 15.
        ' The CYTEZA company row with GUIDType Q is what updateCompanyList loads for type Q.
        oSession.AddLicence(strRealm, "15", strName, "Q")
        LicensedSession.Run(oSession.CytezaDsn, "Insert into company (ActiveFileGUID, CompanyName, GUIDType) values (@guid, @name, 'Q')", New SqlParameter("@guid", strRealm), New SqlParameter("@name", strName))
    End Sub

    ''' <summary>Update Accounting Information for the selected company, the dates set in frmQBOSync, Send information pressed.</summary>
    Private Function updateAccountingInformation(ByVal oSession As LicensedSession, Optional ByVal strRealm As String = BakeryRealm) As DialogWatcher
        ' Each call gets a new main window. Its company list is loaded first, so that setting
        ' SelectedValue can find the realm among the items.
        Dim oMain As MyMainForm = oSession.NewMainWindow()
        oMain.updateCompanyList(LicensedSession.CustomerId, "Q")
        oMain.cboCompanies.SelectedValue = strRealm
        Using oWatcher As New DialogWatcher
            answerSignIn(oWatcher, True)
            ' The sync dialog is given the range 1 to 30 November 2026 and then Send information.
            ' With the bakery file, this keeps exactly the four November transactions.
            oWatcher.InDialog(Of frmQBOSync)(Sub(f)
                                                 f.dtfrom.Value = New Date(2026, 11, 1)
                                                 f.dtto.Value = New Date(2026, 11, 30)
                                                 f.cmdUpload.PerformClick()
                                             End Sub)
            ' The whole update happens inside this call. The handler runs with btnUpdate as sender
            ' and meets the sign-in window and frmQBOSync, both answered by the registrations
            ' above.
            CallMethod(oMain, "Button1_Click_1", oMain.btnUpdate, EventArgs.Empty)
            ' The Using disposes the watcher as the function returns. Callers only read what it
            ' recorded, through Seen and SawText.
            Return oWatcher
        End Using
    End Function

    ''' <summary>
    ''' Reads the first column of the first row. Callers pass it only count, sum, or lookups known
    ''' to match, because an empty result has no row 0.
    ''' </summary>
    Private Function scalar(ByVal strDsn As String, ByVal strSql As String) As Object
        Return LicensedSession.Query(strDsn, strSql).Rows(0)(0)
    End Function

    ''' <summary>Help > New Activation with a module 15 code, signed in to the stand-in's company file.</summary>
    Private Sub activate(ByVal oSession As LicensedSession, ByVal strCode As String)
        ' This is the partner licence the typed code is checked against: partner 5, module 15,
        ' GUID type Q.
        LicensedSession.Run(oSession.LicenseDsn, "Insert into tblPartnerLicenses (ActivationCode, PartnerId, ModuleId, GuidType) values (@code, 5, '15', 'Q')", New SqlParameter("@code", strCode))
        Dim oMain As MyMainForm = oSession.NewMainWindow()
        ' the activation form makes its own licence manager from the licence server setting
        UseLicenceServer(oSession.LicenseDsn)
        ' Three answers are registered before the menu click. The sign-in window connects,
        ' frmQBOActivate presses Connect, and frmActivation receives the code and presses
        ' Activate.
        Using oWatcher As New DialogWatcher
            answerSignIn(oWatcher, True)
            oWatcher.InDialog(Of frmQBOActivate)(Sub(f) f.cmdConnect_to_QBO.PerformClick())
            oWatcher.InDialog(Of frmActivation)(Sub(f)
                                                    f.txtActivationCode.Text = strCode
                                                    f.BtnActivate.PerformClick()
                                                End Sub)
            CallMethod(oMain, "NewActivationToolStripMenuItem_Click", oMain.NewActivationToolStripMenuItem, EventArgs.Empty)
            ' Any error dialog, or a form that could not close, fails the activation. The failure
            ' message lists everything the watcher saw.
            Assert.False(oWatcher.SawText("ErrorMessage") OrElse oWatcher.SawText("could not be closed"), String.Join(vbLf, oWatcher.Seen))
        End Using
    End Sub

    <Fact>
    Public Sub ActivatingQuickBooksOnlineSignsInAndSavesTheCompany()
        Dim oSession As New LicensedSession()
        ' QBO_COMPANY_FILE is unset here, so the sign-in reaches the default company file, whose
        ' realm is SampleRealm.
        activate(oSession, "6F9619FF-8B86-D011-B42D-00C04FC964FF")
        ' the company read from the sign-in's company file, with its preferences, on GLX
        Dim dtCompany As DataTable = LicensedSession.Query(oSession.GlxDsn, "Select * from company")
        ' Exactly one GLX company row: only the company signed in to is written.
        Assert.Equal(1, dtCompany.Rows.Count)
        Assert.Equal(SampleRealm, dtCompany.Rows(0)("ActiveFileGUID"))
        Assert.Equal("Harbor Lane Landscaping LLC", dtCompany.Rows(0)("CompanyName"))
        Assert.Equal(New Date(2026, 9, 30), CDate(dtCompany.Rows(0)("QBClosingDate")))
        Assert.True(CBool(dtCompany.Rows(0)("IsUsingAccountNumbers")))
        Assert.Equal("Accrual", dtCompany.Rows(0)("ReportBasis"))
        Assert.Equal("USD", dtCompany.Rows(0)("QBCurrency"))
        Assert.True(CBool(dtCompany.Rows(0)("IsUsingClassTracking")))
        Assert.Equal("Q", dtCompany.Rows(0)("GUIDType"))
        ' the realm is licensed to the customer and listed as an Online company
        Assert.Equal(1, CInt(scalar(oSession.LicenseDsn, "Select count(*) from tblCustomerLicenses where LicenseGuid = '" & SampleRealm & "' and ModuleID = '15' and GUIDType = 'Q' and Customerid = 1")))
        Assert.Equal("Harbor Lane Landscaping LLC", scalar(oSession.CytezaDsn, "Select CompanyName from company where ActiveFileGUID = '" & SampleRealm & "'"))

        ' a company made for the purpose: its own name and preferences
        Environment.SetEnvironmentVariable("QBO_COMPANY_FILE", writeBakeryCompany())
        Try
            activate(oSession, "7A9619FF-8B86-D011-B42D-00C04FC964FF")
        Finally
            Environment.SetEnvironmentVariable("QBO_COMPANY_FILE", Nothing)
        End Try
        ' The row is looked up by realm because GLX now holds two companies. No account numbers,
        ' no class tracking, Cash and CAD all come from the Preferences element that
        ' writeBakeryCompany writes.
        Dim drBakery As DataRow = LicensedSession.Query(oSession.GlxDsn, "Select * from company where ActiveFileGUID = '" & BakeryRealm & "'").Rows(0)
        Assert.Equal("Cedar Point Bakery", drBakery("CompanyName"))
        Assert.False(CBool(drBakery("IsUsingAccountNumbers")))
        Assert.False(CBool(drBakery("IsUsingClassTracking")))
        Assert.Equal("Cash", drBakery("ReportBasis"))
        Assert.Equal("CAD", drBakery("QBCurrency"))
    End Sub

    ''' <summary>
    ''' Two companies pass through the update: first the mapped bakery, then the unmapped sample
    ''' company, which gets the default model.
    ''' </summary>
    <Fact>
    Public Sub UpdateAccountingInformationSendsTheOnlineCompanyToGlx()
        Dim oSession As New LicensedSession()
        ' Only the listing and the licence exist so far; GLX holds nothing for the bakery until
        ' the update pulls it.
        addOnlineCompany(oSession, BakeryRealm, "Cedar Point Bakery")
        ' the company was mapped before: its accounts go through the model into GLX Accounts
        LicensedSession.Run(oSession.CytezaDsn, "Insert into RollupDef (ModelName, ModelVersion, Standardpk, StandardName, Modelfilter, StandardRollup1, Active) values ('CYTEZARollupDef', 1, '100', 'Cash', 'Balance Sheet', 'Assets', 1), ('CYTEZARollupDef', 1, '400', 'Sales', 'Income Statement', 'Income', 1), ('CYTEZARollupDef', 1, '500', 'Cost of sales', 'Income Statement', 'Expenses', 1)")
        ' Maps bakery accounts 40001, 40006 and 40007 to those standard accounts under source
        ' QBO^COA, keyed by realm. The other five accounts stay unmapped, which the Accounts check
        ' below relies on.
        LicensedSession.Run(oSession.CytezaDsn, "Insert into MappingData (ModelName, ModelVersion, SourceName, Sourcepk, Standardpk, RowPk) values ('CYTEZARollupDef', 1, 'QBO^COA', @guid, '100', '40001'), ('CYTEZARollupDef', 1, 'QBO^COA', @guid, '400', '40006'), ('CYTEZARollupDef', 1, 'QBO^COA', @guid, '500', '40007')",
            New SqlParameter("@guid", BakeryRealm))
        Environment.SetEnvironmentVariable("QBO_COMPANY_FILE", writeBakeryCompany())
        Try
            Dim oWatcher As DialogWatcher = updateAccountingInformation(oSession)
            ' A message box or error dialog means the update stopped early. The assertion message
            ' lists what the watcher saw.
            Assert.False(oWatcher.SawText("MessageBoxForm") OrElse oWatcher.SawText("ErrorMessage"), String.Join(vbLf, oWatcher.Seen))
        Finally
            Environment.SetEnvironmentVariable("QBO_COMPANY_FILE", Nothing)
        End Try
        Dim strGlx As String = oSession.GlxDsn
        Assert.Equal("Cash", scalar(strGlx, "Select ReportBasis from company where ActiveFileGUID = '" & BakeryRealm & "'"))
        ' All eight accounts arrive, the inactive Catering included; only the trial balance and
        ' ledger depend on the date range.
        Assert.Equal(8, CInt(scalar(strGlx, "Select count(*) from ChartOfAccounts where ActiveFileGUID = '" & BakeryRealm & "'")))
        ' trial balance as of the TO date, debits positive and credits negative
        Dim dtTb As DataTable = LicensedSession.Query(strGlx, "Select AccountListID, Balance from TrialBalance order by AccountListID")
        ' Balances run to 30 November. 40001 is 5000 - 640.25 + 1800 - 500 = 5659.75, and 40004 is
        ' -10000 + 500 = -9500. 40002 nets to zero (1800 invoice, 1800 payment) and 40008 has no
        ' lines, so neither has a row. The six balances sum to zero.
        Assert.Equal({"40001:5659.75", "40003:12000.00", "40004:-9500.00", "40005:-7000.00", "40006:-1800.00", "40007:640.25"},
                     dtTb.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & ":" & CDec(r(1)).ToString("0.00", Globalization.CultureInfo.InvariantCulture)).ToArray)
        ' the ledger of the range only, debits positive, staged rows cleared
        Assert.Equal(8, CInt(scalar(strGlx, "Select count(*) from GeneralLedger where SourceData = 'QBO'")))
        Assert.Equal(659.75D, CDec(scalar(strGlx, "Select sum(Amount) from GeneralLedger where Accountpk = '40001'")))
        Assert.Equal(-1800D, CDec(scalar(strGlx, "Select sum(Amount) from GeneralLedger where Accountpk = '40006'")))
        Assert.Equal(500D, CDec(scalar(strGlx, "Select sum(Amount) from GeneralLedger where Accountpk = '40004'")))
        ' The staging table GeneralLedger_upload is empty once its rows have reached
        ' GeneralLedger.
        Assert.Equal(0, CInt(scalar(strGlx, "Select count(*) from GeneralLedger_upload")))
        ' TransformMapping: the mapped accounts with their posting types
        Dim dtAccounts As DataTable = LicensedSession.Query(strGlx, "Select AccountListID, PostingType, [AccountGrouping-D] from Accounts order by AccountListID")
        ' Only the three mapped accounts reach Accounts. Posting type is DEBIT under the Assets
        ' and Expenses rollups and CREDIT under Income. AccountGrouping-D carries the standard
        ' name.
        Assert.Equal({"40001:DEBIT:Cash", "40006:CREDIT:Sales", "40007:DEBIT:Cost of sales"},
                     dtAccounts.Rows.Cast(Of DataRow).Select(Function(r) String.Join(":", r.ItemArray)).ToArray)

        ' the sample company: every account, and a trial balance and November ledger that balance
        addOnlineCompany(oSession, SampleRealm, "Harbor Lane Landscaping LLC")
        ' not mapped yet: it gets the partner's default model, read with the licence server setting
        UseLicenceServer(oSession.LicenseDsn)
        ' QBO_COMPANY_FILE was cleared above, so this sign-in reaches the default file, which
        ' matches the selected SampleRealm.
        Dim oSample As DialogWatcher = updateAccountingInformation(oSession, SampleRealm)
        Assert.False(oSample.SawText("MessageBoxForm") OrElse oSample.SawText("ErrorMessage"), String.Join(vbLf, oSample.Seen))
        Assert.Equal(27, CInt(scalar(strGlx, "Select count(*) from ChartOfAccounts where ActiveFileGUID = '" & SampleRealm & "'")))
        ' Both the trial balance and the ledger summing to zero shows that debits and credits were
        ' carried with opposite signs.
        Assert.Equal(0D, CDec(scalar(strGlx, "Select sum(Balance) from TrialBalance where ActiveFileGUID = '" & SampleRealm & "'")))
        Assert.True(CInt(scalar(strGlx, "Select count(*) from GeneralLedger where ActiveFileGUID = '" & SampleRealm & "'")) > 0)
        Assert.Equal(0D, CDec(scalar(strGlx, "Select sum(Amount) from GeneralLedger where ActiveFileGUID = '" & SampleRealm & "'")))
    End Sub

    <Fact>
    Public Sub SignInThatIsCancelledOrToAnotherCompanyWritesNothing()
        Dim oSession As New LicensedSession()
        ' activation: the sign-in window cancelled fails the activation code
        LicensedSession.Run(oSession.LicenseDsn, "Insert into tblPartnerLicenses (ActivationCode, PartnerId, ModuleId, GuidType) values ('6F9619FF-8B86-D011-B42D-00C04FC964FF', 5, '15', 'Q')")
        ' The form is built directly, without the main window, so ValidateActivationCode can be
        ' called with a known code.
        Dim oActivation As New frmActivation(oSession.PartnerSettings) With {.License = oSession.License}
        oActivation.txtActivationCode.Text = "6F9619FF-8B86-D011-B42D-00C04FC964FF"
        Using oWatcher As New DialogWatcher
            answerSignIn(oWatcher, False)
            oWatcher.InDialog(Of frmQBOActivate)(Sub(f) f.cmdConnect_to_QBO.PerformClick())
            ' These values are passed positionally to ValidateActivationCode's nine parameters.
            Dim oArgs As Object() = {"1", "", "", "", "", "", "", 0, ""}
            Assert.Equal("Fail", CallMethod(oActivation, "ValidateActivationCode", oArgs))
            Assert.False(oWatcher.SawText("ErrorMessage"), String.Join(vbLf, oWatcher.Seen))
        End Using
        ' No GLX company row, since no company file was read.
        Assert.Equal(0, LicensedSession.Query(oSession.GlxDsn, "Select * from company").Rows.Count)

        ' update: a sign-in to a company other than the selected one is refused
        addOnlineCompany(oSession, BakeryRealm, "Cedar Point Bakery")
        Dim oSync As DialogWatcher = updateAccountingInformation(oSession)
        Assert.True(oSync.SawText("The company you authorized does not match the company you selected."))
        ' None of the four GLX tables gets a row, the company record included.
        For Each strTable As String In {"company", "ChartOfAccounts", "TrialBalance", "GeneralLedger"}
            Assert.Equal(0, LicensedSession.Query(oSession.GlxDsn, "Select * from " & strTable).Rows.Count)
        Next
    End Sub
End Class
