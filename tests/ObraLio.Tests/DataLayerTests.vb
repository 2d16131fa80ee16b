Imports System.Data.SqlClient

''' <summary>
''' The program's own data helpers on its local databases (PC.dat, pctmpData.dat) and on a
''' repository of the SQL Server stand-in, with the T-SQL rules their statements rest on.
''' </summary>
Public Class DataLayerTests

    <Fact>
    Public Sub SysParmsAreKeptOncePerNameAndFile()
        UseNewLocalDatabases()
        Assert.Equal("5", GetSysParm("CurrentVersion", "MACHINE"))
        UpdateSysParms("FILE-1", "rptType", "NameOnly")
        ' the name is matched whatever its case, so the row is replaced, not added
        UpdateSysParms("FILE-1", "RPTTYPE", "NameDesc", "report type")
        Assert.Equal("NameDesc", GetSysParm("rpttype", "FILE-1"))
        Assert.Equal("", GetSysParm("rptType", "FILE-2"))
        ' a missing or empty value gives the default, written back when asked
        Assert.Equal("Detail", GetSysParm("SummaryLevel", "FILE-1", "Detail", True))
        Assert.Equal("Detail", GetSysParm("SUMMARYLEVEL", "FILE-1"))
        ' two rows for one name (the file guid compared without its trailing blank) are an error
        ExecuteSqlInPermDB("Insert into tblSysparms (ActiveFileGuid, ParmName, ParmValue) Values('FILE-1 ','RptType','Other')")
        Assert.Equal("error", GetSysParm("rptType", "FILE-1"))
    End Sub

    <Fact>
    Public Sub CompanyFilesKeepTheirFlagsKeysAndSchema()
        UseNewLocalDatabases()
        Dim oSettings As Global.ObraLio.My.MySettings = Global.ObraLio.My.MySettings.Default
        Using oWatcher As New DialogWatcher
            upSertTblFilesInUse("SAMPLE-1", "Sample Co", "12/31/2024", True, False, False, False, "Accrual", "", "", "US", "USD", True)
            upSertTblFilesInUse("FILE-1", "Real Co", "12/31/2024", True, False, True, False, "Cash", "", "12-345", "US", "USD", False)
            ' the copy in the temporary database takes the bits as the file row has them
            updateTmpTblFilesInUse("FILE-1")
            Dim dtTmp As DataTable = getDatabaseRecords("Select * from tblFilesInUse", oSettings.dsTmpFile)
            Assert.Equal("Real Co", dtTmp.Rows.Cast(Of DataRow).Single()("CompanyName"))
            Assert.Equal("True", dtTmp.Rows(0)("IsUsingAccountNumbers").ToString)
            Assert.Equal("False", dtTmp.Rows(0)("IsRequiringAccounts").ToString)
            ' the start-up's removal of sample files compares the bit with a Boolean literal
            ExecuteSqlInPermDB("Delete from tblFilesinuse where issamplefile = true", False)
            Assert.Equal("FILE-1", getDatabaseRecords("Select ActiveFileGUID from tblFilesInUse", oSettings.dsInformationWarehouse).Rows.Cast(Of DataRow).Single()(0))

            ' the account key ignores case and trailing blanks; the duplicate is the program's error 250
            ExecuteSqlInPermDB("Insert into tblAccounts (AccountListID, ActiveFileGUID, AccountName) values ('80000001-1', 'FILE-1', 'Cash')")
            Dim oDuplicate As VistaDB.Diagnostic.VistaDBException = Assert.Throws(Of VistaDB.Diagnostic.VistaDBException)(
                Sub() ExecuteSqlInPermDB("Insert into tblAccounts (AccountListID, ActiveFileGUID, AccountName) values ('80000001-1 ', 'file-1', 'Cash')"))
            Assert.Equal(250, oDuplicate.ErrorId)

            ' service packs run again find their columns through [database schema] and change nothing
            UpdateSysParms("MACHINE", "CurrentVersion", "3")
            Assert.True(ServicePacks.CheckForVersionUpdates())
            Assert.Equal("5", GetSysParm("CurrentVersion", "MACHINE"))
            Assert.Empty(oWatcher.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub TrialBalanceAndLedgerRowsAreMatchedToTheirAccounts()
        UseNewLocalDatabases()
        Dim oSettings As Global.ObraLio.My.MySettings = Global.ObraLio.My.MySettings.Default
        Using oWatcher As New DialogWatcher
            ExecuteSqlinTempDB("Insert into tblAccounts (AccountListID, EditSequence, AccountName, FullName, AccountType, Descr) values ('A1', '1', 'Cash', '1000 · Cash', 'Bank', '')", "default")
            ExecuteSqlinTempDB("Insert into tblAccounts (AccountListID, EditSequence, AccountName, FullName, AccountType, Descr) values ('A2', '1', 'Sales', '4000 · Sales', 'Income', 'Product sales')", "default")
            ' "Cash - Other" loses "- Other" and keeps a trailing blank that the compare ignores
            ExecuteSqlinTempDB("Insert into tblTrialBalance (AccountName, Balance) values ('Cash - Other', 100.25)", "default")
            ExecuteSqlinTempDB("Insert into tblTrialBalance (AccountName, Balance) values ('Sales (Product sales)', -100.25)", "default")
            ' only "name (description)" built with + matches every account
            Assert.Equal("NameDesc", updateReportingType(False))
            Assert.True(updateTBAcctListID("NameDesc", False))
            Dim dtTB As DataTable = getDatabaseRecords("Select AccountName, AccountListId from tblTrialBalance order by AccountListId", oSettings.dsTmpFile)
            Assert.Equal({"A1", "A2"}, dtTB.Rows.Cast(Of DataRow).Select(Function(r) r("AccountListId").ToString))

            ' ledger rows dated as culture strings, joined to the trial balance by UPDATE … FROM … JOIN
            Dim dtJan As Date = #1/15/2025 3:04:05 PM#
            ExecuteSqlinTempDB("Insert into tblCurrentGLData (TxnDate, Account, Amount, TxnID) values ('" & dtJan & "', 'Cash', 40.10, 'T1')", "default")
            ExecuteSqlinTempDB("Insert into tblCurrentGLData (TxnDate, Account, Amount, TxnID) values ('" & dtJan.Date.AddDays(16).ToShortDateString & "', 'Sales (Product sales)', 20.05, 'T2')", "default")
            ExecuteSqlinTempDB("Insert into tblCurrentGLData (TxnDate, Account, Amount, TxnID) values ('02/01/2025', 'Cash', 7, 'T3')", "default")
            Assert.True(updateGLAcctIds())
            Assert.Equal(0, getDatabaseRecords("Select * from tblCurrentGLData where AccountListId is null", oSettings.dsTmpFile).Rows.Count)
            ' the push's checksum: between two dates given as culture strings, the last day included
            Dim sdt As Date = #1/1/2025#, edt As Date = #1/31/2025#
            Dim dtCheck As DataTable = getDatabaseRecords("Select count(*) as cnt, sum(amount) as checkSum from tblCurrentGLData where  TxnDate between '" & sdt & "' and '" & edt & "'", oSettings.dsTmpFile)
            Assert.Equal(2, CInt(dtCheck.Rows(0)("cnt")))
            Assert.Equal(Of Object)(60.15D, dtCheck.Rows(0)("checkSum"))
            Assert.Empty(oWatcher.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub RepositoryHelpersRunTheProgramsStatementsOnTheStandIn()
        Dim oSession As New LicensedSession()
        Dim strGlx As String = oSession.PartnerSettings.glxRepositoryConnectionString
        ' bulk copy maps by position, in the order of the program's DataTables
        Dim dtGL As New DataTable
        For Each strColumn As String In {"ActiveFileGuid", "TransactionId", "Accountpk", "TxnType", "TransactionDate", "ReferenceNumber", "Name", "Class", "Amount", "Item", "Memo", "ModifiedTime", "LastModifiedby", "TxnNumber"}
            dtGL.Columns.Add(strColumn, If(strColumn = "TransactionDate", GetType(Date), If(strColumn = "Amount", GetType(Decimal), GetType(String))))
        Next
        dtGL.Rows.Add("FILE-1", "T1", "A1", "Check", #1/15/2025#, "", "", "", 40.1D, "", "", "", "", "1")
        dtGL.Rows.Add("FILE-1", "T2", "A2", "Deposit", #1/31/2025#, "", "", "", 20.05D, "", "", "", "", "2")
        dtGL.Rows.Add("FILE-1", "T3", "A1", "Check", #2/1/2025#, "", "", "", 7D, "", "", "", "", "3")
        Assert.True(ImportBulkCopy(strGlx, "GeneralLedger_upload", dtGL))

        ' positional EXEC with parameters; the procedure runs under NOCOUNT, so no row count comes back
        Dim sdt As Date = #1/1/2025#, edt As Date = #1/31/2025#
        Dim pParms As New List(Of SqlParameter) From {New SqlParameter("@ActiveFileGUID", "FILE-1"), New SqlParameter("@StartDate", sdt),
            New SqlParameter("@EndDate", edt), New SqlParameter("@SOURCEdata", "QBD"), New SqlParameter("@SummaryLevel", "None")}
        Assert.Equal(-1, ExecuteNonQuery(strGlx, "Exec usp_TransformandLoadGeneralLedgerfromUpload @ActiveFileGUID, @StartDate, @EndDate, @SOURCEdata, @SummaryLevel", pParms))
        Dim dtCheck As DataTable = getDatabaseRecordsSQL(strGlx, "Select count(*) as scnt, sum(amount) as sbalance from GeneralLedger where ActiveFileGuid = 'FILE-1' and [TransactionDate] between '" & sdt & "' and '" & edt & "'")
        Assert.Equal(2, dtCheck.Rows(0)("scnt"))
        Assert.Equal(Of Object)(60.15D, dtCheck.Rows(0)("sbalance"))
        ' a plain statement counts its rows
        Assert.Equal(1, ExecuteNonQuery(strGlx, "Update GeneralLedger set Class = 'Main' where Accountpk = @pk", New List(Of SqlParameter) From {New SqlParameter("@pk", "a1")}))

        ' a procedure by name in a transaction: DATEADD moves the latest year to the one asked for
        Assert.Equal(-1, ExecuteStoredProcedure(strGlx, "usp_UpdateTransactionYear", New List(Of SqlParameter) From {New SqlParameter("@MaxYear", 2030)}))
        Dim dtMoved As DataTable = getParameterizedRecordsSQL(strGlx, "SELECT TOP(1) TransactionDate FROM GeneralLedger WHERE Accountpk = @pk order by TransactionDate desc",
                                                              New List(Of SqlParameter) From {New SqlParameter("@pk", "a2 ")})
        Assert.Equal(#1/31/2030#, dtMoved.Rows.Cast(Of DataRow).Single()(0))

        ' the delete procedure answers the scalar 0 its caller checks
        Assert.Equal("0", ExecuteSqlScalar(strGlx, "exec sp_DeleteCompanyGL @guid", New List(Of SqlParameter) From {New SqlParameter("@guid", "FILE-1")}))
        Assert.Equal("0", ExecuteSqlScalar(strGlx, "Select count(*) from GeneralLedger"))
        ' errors reach the caller; a server nobody answers on is -99
        Assert.Throws(Of Exception)(Function() ExecuteSqlScalar(strGlx, "Select count(*) from NoSuchTable"))
        Assert.Equal(-99, verifySQLConnection("Server=127.0.0.1,1;Database=x;Uid=a;Pwd=b;Connection Timeout=2;"))

        ' a Desktop send refused because the file is not in use here keeps the company's row
        UseNewLocalDatabases()
        ExecuteNonQuery(strGlx, "Insert into company (ActiveFileGUID, CompanyName, GuidType) values (@g, 'Kept Co', 'F')", New List(Of SqlParameter) From {New SqlParameter("@g", "KEEP-1")})
        Assert.Equal(-1, Update_CompanyInformationinDestination(strGlx, "2", "KEEP-1"))
        Assert.Equal(1, getDatabaseRecordsSQL(strGlx, "Select * from company where ActiveFileGUID = 'KEEP-1'").Rows.Count)
    End Sub
End Class
