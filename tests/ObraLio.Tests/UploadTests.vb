Imports System.IO
Imports System.Data.SqlClient

''' <summary>
''' CSV upload for an upload company (type U) and its registration (activation module 16), on the
''' partner's repositories of a licensed session.
''' </summary>
Public Class UploadTests
    ''' <summary>
    ''' Chart-of-accounts columns in the order the upload window reads them. Accountpk must be the
    ''' first header, as the wrong-shape test shows by renaming it.
    ''' </summary>
    Private Const CoaHeader As String = "Accountpk,AccountNumber,AccountName,AccountType,FullName,Descr,ParentRefListId,Balance,Balance_asofdate,Active"
    ''' <summary>
    ''' Ledger columns, eleven of them with TxnNumber last. Dropping the last one makes a file of
    ''' the wrong width.
    ''' </summary>
    Private Const GlHeader As String = "TransactionID,Accountpk,TxnType,TransactionDate,ReferenceNumber,Name,Class,Item,Memo,Amount,TxnNumber"

    ''' <summary>
    ''' Joins the lines with the given line end and adds one more at the end. Each call writes into
    ''' its own new temporary folder, so every file gets a distinct path.
    ''' </summary>
    Private Function writeCsv(ByVal strLineEnd As String, ParamArray strLines As String()) As String
        Dim strFile As String = Path.Combine(NewTempDir(), "upload.csv")
        File.WriteAllText(strFile, String.Join(strLineEnd, strLines) & strLineEnd)
        Return strFile
    End Function

    ''' <summary>The upload window of a company, shown without blocking so that the test drives it.</summary>
    Private Function openUpload(ByVal oSession As LicensedSession, ByVal strGuid As String) As frmElveNixUpload
        ' The company string is passed as both of the first two arguments, together with the
        ' session's partner settings.
        Dim oForm As New frmElveNixUpload(strGuid, strGuid, oSession.PartnerSettings)
        oForm.Show()
        Return oForm
    End Function

    ''' <summary>Validates a file as the Validate button does after Browse filled the path.</summary>
    Private Sub validate(ByVal oForm As frmElveNixUpload, ByVal iFileType As Integer, ByVal strFile As String)
        ' Index 0 is used for chart-of-accounts files and 1 for ledger files. The combo and the
        ' path box are private, so they are reached through GetField.
        GetField(oForm, "_cboFileType").SelectedIndex = iFileType
        GetField(oForm, "_txtFileToUpload").Text = strFile
        ' ImportCSV is called with no sender, just as the Validate button's handler would be
        ' invoked.
        CallMethod(oForm, "ImportCSV", Nothing, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub UpdateAccountingInformationLoadsACsvChartOfAccountsAndLedgerIntoTheRepository()
        Dim oSession As New LicensedSession(bIsPartner:=True)
        Dim strGuid As String = Guid.NewGuid.ToString
        ' The company is inserted into CYTEZA with GUIDType 'U', the type that updateCompanyList
        ' is later asked to list.
        LicensedSession.Run(oSession.CytezaDsn, "Insert into company (ActiveFileGUID, CompanyName, ReportBasis, GUIDType) values (@g, 'Upload Co', 'Cash', 'U')", New SqlParameter("@g", strGuid))
        For Each strAccount As String In {"100", "200"}
            ' Maps accounts 100 and 200 for source UPL under this company. At the end, the main
            ' window's transform is expected to give posting types to exactly these accounts.
            LicensedSession.Run(oSession.CytezaDsn, "Insert into mappingdata (modelname, modelversion, sourcename, sourcepk, standardpk, rowpk) values ('CYTEZARollupDef', '0', 'UPL', @g, '1', @a)",
                                New SqlParameter("@g", strGuid), New SqlParameter("@a", strAccount))
        Next
        ' Seeds three existing ledger rows: a January row and a February row for this company, and
        ' a January row for another company. Only the first of these falls inside the January
        ' range uploaded later.
        For Each strRow As String() In {New String() {strGuid, "OLD-IN", "2024-01-15"}, New String() {strGuid, "OLD-OUT", "2024-02-15"}, New String() {"other", "OTHER", "2024-01-15"}}
            LicensedSession.Run(oSession.GlxDsn, "Insert into GeneralLedger (ActiveFileGUID, TransactionID, Accountpk, TransactionDate, Amount) values (@g, @t, '100', @d, 5)",
                                New SqlParameter("@g", strRow(0)), New SqlParameter("@t", strRow(1)), New SqlParameter("@d", strRow(2)))
        Next
        ' the chart comes as a Windows file (CRLF), the ledger with this system's line ends
        Dim strCoa As String = writeCsv(vbCrLf, CoaHeader, "100,1000,Cash,Bank,Cash,""Main, account"",,1500.25,01/31/2024,true", "200,4000,Sales,Income,Sales,Sales,,-1500.25,01/31/2024,1")
        ' Two balanced transactions, four rows in all. Their quoted memos contain a comma, which
        ' must stay within one field.
        Dim strGl As String = writeCsv(Environment.NewLine, GlHeader, "T1,100,Deposit,01/10/2024,R1,Ann,,,""Sale, cash"",1500.25,1", "T1,200,Deposit,01/10/2024,R1,Ann,,,""Sale, cash"",-1500.25,1",
                                       "T2,100,Deposit,01/31/2024,R2,Bob,,,x,10,2", "T2,200,Deposit,01/31/2024,R2,Bob,,,x,-10,2")

        Dim oMain As MyMainForm = oSession.NewMainWindow()
        oMain.updateCompanyList(LicensedSession.CustomerId, "U")
        Dim strStatus As New List(Of String)
        Using oWatcher As New DialogWatcher
            ' the user browses, validates and saves the chart, then the ledger for January, and closes
            oWatcher.InDialog(Of frmElveNixUpload)(
                Sub(f)
                    For Each strNext As String In {strCoa, strGl}
                        ' Queues the file so that the open-file dialog shown by Button1_Click
                        ' returns it as the user's choice.
                        oWatcher.PickFile(strNext)
                        If strNext = strGl Then
                            ' Only the ledger pass switches to file type 1 and sets the January
                            ' range; the chart pass keeps the window's default type.
                            GetField(f, "_cboFileType").SelectedIndex = 1
                            GetField(f, "_dtpFrom").Value = #1/1/2024#
                            GetField(f, "_dtpTo").Value = #1/31/2024#
                        End If
                        CallMethod(f, "Button1_Click", Nothing, EventArgs.Empty)
                        CallMethod(f, "ImportCSV", Nothing, EventArgs.Empty)
                        ' The status is read after validation and again after saving. Over the two
                        ' files this gives the four entries checked below: 2 chart rows, then 4
                        ' ledger rows.
                        strStatus.Add(GetField(f, "_statusbar").Text)
                        CallMethod(f, "btnSave_Click", Nothing, EventArgs.Empty)
                        strStatus.Add(GetField(f, "_statusbar").Text)
                    Next
                End Sub)
            CallMethod(oMain, "Button1_Click_1", Nothing, EventArgs.Empty)
            Assert.DoesNotContain(oWatcher.Seen, Function(s) s.StartsWith("ErrorMessage"))
        End Using
        ' The counts are the data rows of each file, with the header not counted.
        Assert.Equal({"Uploaded, 2 With no issues found.", "Data Saved To repository", "Uploaded, 4 With no issues found.", "Data Saved To repository"}, strStatus)

        Dim dtCoa As DataTable = LicensedSession.Query(oSession.GlxDsn, "Select AccountListID, AccountName, Descr, Balance, Active from ChartOfAccounts where ActiveFileGUID = '" & strGuid & "' order by AccountListID")
        ' "Main, account" keeps its quoted comma, and the Active values "true" and "1" are both
        ' stored as True.
        Assert.Equal({"100|Cash|Main, account|1500.25|True", "200|Sales|Sales|-1500.25|True"}, dtCoa.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        ' the ledger's January is replaced; February and the other company stay
        Dim dtGl As DataTable = LicensedSession.Query(oSession.GlxDsn, "Select TransactionID, Accountpk, Amount, Memo from GeneralLedger where ActiveFileGUID = '" & strGuid & "' order by TransactionID, Accountpk")
        ' OLD-IN, dated inside January, is gone and the new rows have taken its place; OLD-OUT
        ' remains. The old row has no memo, so its last field joins as empty. Amounts come back
        ' with two decimals, so 5 reads as 5.00.
        Assert.Equal({"OLD-OUT|100|5.00|", "T1|100|1500.25|Sale, cash", "T1|200|-1500.25|Sale, cash", "T2|100|10.00|x", "T2|200|-10.00|x"}, dtGl.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        ' The other company's row is left alone because the replacement is limited to this
        ' company's ActiveFileGUID.
        Assert.Equal(1, LicensedSession.Query(oSession.GlxDsn, "Select * from GeneralLedger where ActiveFileGUID = 'other'").Rows.Count)
        ' the main window transformed the company's mapped accounts
        Dim dtAccounts As DataTable = LicensedSession.Query(oSession.GlxDsn, "Select AccountListID, PostingType from Accounts where ActiveFileGUID = '" & strGuid & "' order by AccountListID")
        ' Cash (100) is expected as DEBIT and Sales (200) as CREDIT once the main window has run
        ' its transform after the dialog closes.
        Assert.Equal({"100|DEBIT", "200|CREDIT"}, dtAccounts.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Sub

    <Fact>
    Public Sub ValidationShowsTheCompanysBadRowsAndKeepsSaveHidden()
        Dim oSession As New LicensedSession()
        Using oWatcher As New DialogWatcher
            ' Two windows are open at once for different companies, to show that staging and
            ' validation are kept per company.
            Dim oCompanyA As frmElveNixUpload = openUpload(oSession, "company-a"), oCompanyB As frmElveNixUpload = openUpload(oSession, "company-b")
            ' T1 has the amount 12x and T2 the date 13/45/2024; T3's amount of -5.5 is expected to
            ' pass. So two of the three rows are reported.
            validate(oCompanyA, 1, writeCsv(vbLf, GlHeader, "T1,100,D,01/15/2024,R,N,,,m,12x,1", "T2,100,D,13/45/2024,R,N,,,m,5,1", "T3,100,D,01/15/2024,R,N,,,m,-5.5,1"))
            Dim dtIssues As DataTable = GetField(oCompanyA, "_GridView1").DataSource
            Assert.Equal({"T1", "T2"}, dtIssues.Rows.Cast(Of DataRow).Select(Function(r) r("TransactionID").ToString))
            Assert.False(GetField(oCompanyA, "_btnSave").Visible)
            Assert.Equal("Uploaded, 3 but we found 2 issues .", GetField(oCompanyA, "_statusbar").Text)
            ' A's rows stay staged and do not block B; nothing reached the ledger
            validate(oCompanyB, 0, writeCsv(vbLf, CoaHeader, "100,1000,Cash,Bank,Cash,x,,123456789.00,01/31/2024,true", "200,2000,Sales,Income,Sales,x,,5,2024-02-30,1", "300,3000,Rent,Expense,Rent,x,,5,01/31/2024,1"))
            Assert.Equal({"100", "200"}, CType(GetField(oCompanyB, "_GridView1").DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) r("Accountpk").ToString))
            ' A clean ledger file for B makes Save available for B, even though A's rows with
            ' issues are still staged.
            validate(oCompanyB, 1, writeCsv(vbLf, GlHeader, "T9,100,D,01/15/2024,R,N,,,m,5,1"))
            Assert.True(GetField(oCompanyB, "_btnSave").Enabled)
            ' A's three rows stay in the staging table GeneralLedger_upload. No save was made, so
            ' GeneralLedger stays empty.
            Assert.Equal(3, LicensedSession.Query(oSession.GlxDsn, "Select * from GeneralLedger_upload where ActiveFileGUID = 'company-a'").Rows.Count)
            Assert.Equal(0, LicensedSession.Query(oSession.GlxDsn, "Select * from GeneralLedger").Rows.Count)
            ' Row issues go only to the grid and status bar; validation raised no dialog.
            Assert.Empty(oWatcher.Seen)
            oCompanyA.Close() : oCompanyB.Close()
        End Using
    End Sub

    <Fact>
    Public Sub FilesOfTheWrongShapeAreRefusedAndStageNothing()
        Dim oSession As New LicensedSession()
        Using oWatcher As New DialogWatcher
            Dim oForm As frmElveNixUpload = openUpload(oSession, "company-a")
            ' the ledger needs eleven columns, TxnNumber last
            Dim strFile As String = writeCsv(vbLf, GlHeader.Replace(",TxnNumber", ""), "T1,100,D,01/15/2024,R,N,,,m,5")
            ' The ten-column file is refused before anything is staged.
            validate(oForm, 1, strFile)
            Assert.Equal("File being uploaded does not have the correct number of columns", GetField(oForm, "_statusbar").Text)
            ' the file corrected in place is read again; a row that opens a quote and never closes it is one field, skipped as a blank line
            File.WriteAllText(strFile, GlHeader & vbLf & """T1,100,D,01/15/2024,R,N,,,m,5,1" & vbLf)
            validate(oForm, 1, strFile)
            ' The unclosed quote turns the whole line into one field, which is skipped, so zero
            ' rows are counted.
            Assert.Equal("Uploaded, 0 With no issues found.", GetField(oForm, "_statusbar").Text)
            ' the first header names the file type
            validate(oForm, 0, writeCsv(vbLf, CoaHeader.Replace("Accountpk", "Id"), "100,1000,Cash,Bank,Cash,x,,5,01/31/2024,true"))
            Assert.True(oWatcher.SawText("Expected the first column header to be Accountpk but it is: Id"))
            ' a short row ends the import with the error dialog
            validate(oForm, 0, writeCsv(vbLf, CoaHeader, "100,1000,Cash"))
            Assert.True(oWatcher.SawText("Index was outside the bounds of the array"))
            ' Adds both staging tables' row counts to show that none of the refused or empty files
            ' staged anything.
            Assert.Equal(0, LicensedSession.Query(oSession.GlxDsn, "Select * from ChartOfAccounts_upload").Rows.Count + LicensedSession.Query(oSession.GlxDsn, "Select * from GeneralLedger_upload").Rows.Count)
            oForm.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Help > New Activation of CSV codes, GLX and CYTEZA being separate databases: the new name is
    ''' registered in both, a second company of that name is refused, and Data Uploaded names it.
    ''' </summary>
    <Fact>
    Public Sub UploadRegistrationAddsANewNameAsUploadCompanyAndRefusesAKnownOne()
        Dim oSession As New LicensedSession()
        ' Points the licence server setting at this session's licence database, so that activation
        ' has a server to reach.
        UseLicenceServer(oSession.LicenseDsn)
        Dim oMain As MyMainForm = oSession.NewMainWindow()
        ' The GUID types are built before activation, which registers the new company under type
        ' U.
        CallMethod(oMain, "buildGuidTypes")
        Dim strResults As New List(Of String)
        ' Each try adds its own fresh activation code for module 16, type U, and registers under
        ' the same name, so the second try collides with the first.
        For iTry As Integer = 1 To 2
            Dim strCode As String = Guid.NewGuid.ToString.ToUpper
            LicensedSession.Run(oSession.LicenseDsn, "Insert into tblPartnerLicenses (ActivationCode, PartnerId, ModuleId, GuidType) values (@c, 5, '16', 'U')", New SqlParameter("@c", strCode))
            Using oWatcher As New DialogWatcher
                oWatcher.InDialog(Of frmActivation)(Sub(f)
                                                        f.txtActivationCode.Text = strCode
                                                        f.BtnActivate.PerformClick()
                                                        strResults.Add(f.ActivationOK & "|" & GetField(f, "_Statusbar").Text)
                                                    End Sub)
                ' The registration window opens from the activation click and closes before the
                ' activation handler records its result. This is why the refusal in the second try
                ' appears before that try's activation entry.
                oWatcher.InDialog(Of frmUploadRegistration)(Sub(f)
                                                                f.txtCompanyName.Text = "New Co"
                                                                f.cboRptBasis.SelectedItem = "Accrual"
                                                                f.btnSave.PerformClick()
                                                                ' A status is only recorded while the window stays
                                                                ' open. The first, successful save adds nothing, so
                                                                ' the form is expected to close once the save
                                                                ' succeeds.
                                                                If f.Visible Then strResults.Add(GetField(f, "_Statusbar").Text)
                                                            End Sub)
                CallMethod(oMain, "NewActivationToolStripMenuItem_Click", oMain.NewActivationToolStripMenuItem, EventArgs.Empty)
            End Using
        Next
        ' The first try activates and registers. The second is refused on the name, and its
        ' activation then reports failure.
        Assert.Equal({"True|Activation Successfull!", "Company Name already exists", "False|It seems we are unable to register this option at this time"}, strResults)
        Dim strNewGuid As String = ""
        ' GLX and CYTEZA are separate databases, and each must hold exactly one company row with
        ' the same values.
        For Each strDsn As String In {oSession.GlxDsn, oSession.CytezaDsn}
            Dim dtCompany As DataTable = LicensedSession.Query(strDsn, "Select ActiveFileGUID, CompanyName, ReportBasis, GUIDType from company")
            Assert.Equal("New Co|Accrual|U", String.Join("|", dtCompany.Rows.Cast(Of DataRow).Select(Function(r) r("CompanyName") & "|" & r("ReportBasis") & "|" & r("GUIDType"))))
            strNewGuid = dtCompany.Rows(0)("ActiveFileGUID")
        Next
        Assert.True(Guid.TryParse(strNewGuid, Nothing))
        ' The licence database must also hold one customer licence, for the new GUID, module 16
        ' and type U, under the company's name.
        Assert.Equal(1, LicensedSession.Query(oSession.LicenseDsn, "Select * from tblCustomerLicenses where LicenseGuid = '" & strNewGuid & "' and ModuleID = '16' and GUIDType = 'U' and QBCompanyName_machinename = 'New Co'").Rows.Count)
        ' A ledger row for the new company gives the Data Uploaded tab something to list.
        LicensedSession.Run(oSession.GlxDsn, "Insert into GeneralLedger (ActiveFileGUID, TransactionID, TransactionDate, Amount) values (@guid, 't', '2024-01-10', 100)", New SqlParameter("@guid", strNewGuid))
        oMain.cboCompanies.SelectedValue = strNewGuid
        ' Entering the tab is simulated with the tab page as sender. The grid's first row must
        ' name the newly registered company.
        CallMethod(oMain, "QBdata_Enter", oMain.TabQBdata, EventArgs.Empty)
        Assert.Equal("New Co", oMain.dgQBdata.Rows(0).Cells("qbdataCompanyName").Value)
    End Sub
End Class
