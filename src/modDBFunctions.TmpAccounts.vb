' These routines move account and vendor data between the information warehouse and a temporary
' VistaDB database, and find duplicate accounts for the active company file. Data flows one way:
' rows are read from the warehouse with getDatabaseRecords. The target table is emptied, and then
' each row is inserted with its own parameterized command. The active file is found through
' getActiveGuid(), and the temp database is reached through strTempdbDatasourceName and the
' My.Settings data sources. Both copy routines read the source before deleting anything, so a
' failed read leaves the target untouched.
Imports System.Data.SqlClient
Imports VistaDB.Provider
Imports System.Data
Imports Intuit.Ipp.Core
Imports Intuit.Ipp.Data
Imports Intuit.Ipp.QueryFilter
Imports Intuit.Ipp.Security
Imports Intuit.Ipp.Exception
Imports System.Xml.Serialization
Imports VistaDB
Imports System.Deployment.Application


Partial Friend Module modDBFunctions

 
    ''' <summary>
    ''' Returns the rows of v_accountlistreport for the active file that fall into a duplicate
    ''' group, labelled by DupIssue. The rule for what counts as a duplicate comes from the
    ''' isUsingAccountNumbers flag on the file's tblFilesInUse row. On a query error it logs the
    ''' error and returns an empty table, not Nothing.
    ''' </summary>
    Public Function checkAccountTableforDups() As DataTable
        Dim strQuery As String = "select * from tblFilesInUse where activefileguid = '" & getActiveGuid() & "'"
        Dim dt As DataTable = getDatabaseRecords(strQuery, My.Settings.dsTmpFile)
        Dim blnIsUsingNumbers As Boolean
        ' With several matching rows the last one sets the flag. With none, the flag stays False
        ' and the account-number branch runs. This read sits outside the Try, so a failed
        ' conversion of the column value propagates to the caller.
        If dt.Rows.Count > 0 Then
            For Each dr As Object In dt.Rows
                blnIsUsingNumbers = dr("isUsingAccountNumbers")
            Next
        End If

        Dim dtnew As New DataTable
        Try
            If blnIsUsingNumbers Then
                ' Flag set: accounts group by fullname alone. If, say, three accounts share one
                ' fullname, all three rows come back tagged 'Acct Name'.
                strQuery = "select a.accountlistid,
                             a.accountnumber,
                             a.accountname as accountName,
                             a.accounttype,
                             a.fullname,
                             a.parentreffullname,
                             a.descr as descr,
                             a.balance ,
                             a.active,
                             a.companyname,
                             'Acct Name' as DupIssue from v_accountlistreport a 
                            inner join  
                            (
                            select  activefileguid, fullname, count(*) from v_accountlistreport where activefileguid = '" & getActiveGuid() & "' group by activefileguid, fullname having count(*) > 1 ) g
                            on a.activefileguid = g.activefileguid and a.fullname = g.fullname"
            Else
                ' Flag clear: two duplicate sets are unioned. The first holds accounts sharing
                ' both number and name. The second holds accounts sharing number and a non-blank
                ' description, tagged 'Description'. UNION matches columns by position, so column
                ' three holds the account name and column seven the description in both branches.
                ' UNION also drops rows that are identical in every column.
                strQuery = "select a.accountlistid,
                             a.accountnumber,
                             a.accountname as accountName,
                             a.accounttype,
                             a.fullname,
                             a.parentreffullname,
                             a.descr as descr,
                             a.balance ,
                             a.active,
                             a.companyname,
                             'Acct Name' as DupIssue from v_accountlistreport a 
                            inner join  
                            (
                            select  activefileguid, accountnumber, accountName, count(*) from v_accountlistreport where activefileguid = '" & getActiveGuid() & "' group by activefileguid, accountnumber, accountName having count(*) > 1 ) g
                            on a.activefileguid = g.activefileguid and a.accountnumber = g.accountnumber and a.accountName = g.accountName
                            union
               
                Select  a.accountlistid,
                             a.accountnumber,
                             a.accountname as descr,
                             a.accounttype,
                             a.fullname,
                             a.parentreffullname,
                             a.descr as accountName,
                             a.balance ,
                             a.active,
                             a.companyname,
                            'Description' as DupIssue from v_accountlistreport a 
                            inner join  
                            (
                            select  activefileguid, accountnumber, descr, count(*) from v_accountlistreport where activefileguid = '" & getActiveGuid() & "' and descr <> '' group by activefileguid, accountnumber, descr having count(*) > 1 ) d
                            on a.activefileguid = d.activefileguid and a.accountnumber = d.accountnumber and a.descr = d.descr"

            End If

            ' Appended after the whole statement, so in the union case it sorts the combined
            ' result.
            strQuery = strQuery & " order by accountName"

            ' The duplicate query runs against the temp-file data source, the same one the flag
            ' was read from.
            dtnew = getDatabaseRecords(strQuery, My.Settings.dsTmpFile)
            Return dtnew
        Catch ex As Exception
            ' dtnew is still the empty table created before the Try, so callers can test
            ' Rows.Count safely.
            writeOutToLog(ex, True, "Error found while searching for duplicate accounts")
            Return dtnew
        End Try

    End Function

    ''' <summary>
    ''' Replaces tblVendors in the target named by WhereTo, which is "SQL" or "VISTA"
    ''' (case-sensitive), with the warehouse vendor list. Any other value deletes and inserts
    ''' nothing, but the loop still runs and the success message still appears.
    ''' </summary>
    Public Sub updateVendorFromPerm(ByVal WhereTo As String)

        Dim dt As DataTable
        Dim strQuery As String = ""
        Dim SecondPart As String = ""
        ' Used only by the "SQL" branches; each statement opens its own connection with it.
        Dim strConnection As String = "Server=tcp: sqlserver.example, 1433;Database=mySampleDatabase;Uid=appuser;Pwd=<password>;Encrypt=yes;TrustServerCertificate=no;Connection Timeout=30;"

        Dim vcon As New VistaDB.Provider.VistaDBConnection
        ' One VistaDB connection object serves every inserted row and is opened and closed per
        ' row.
        vcon.ConnectionString = strTempdbDatasourceName

        Try

            strQuery = "Select * from tblVendors"
            ' The source is read before the target is cleared, so a read failure jumps to the
            ' Catch with nothing deleted.
            dt = getDatabaseRecords(strQuery, My.Settings.dsInformationWarehouse)

            strQuery = ""
            ' Clearing first makes the copy a full replacement; running it twice yields one copy
            ' of each vendor, not two.
            If WhereTo = "SQL" Then
                Dim cmd As SqlCommand
                Using sqlCon As New SqlConnection(strConnection)
                cmd = sqlCon.CreateCommand
                cmd.CommandText = "Delete from tblVendors"

                sqlCon.Open()
                cmd.ExecuteReader()
                sqlCon.Close()
                sqlCon.Dispose()
                End Using
            ElseIf WhereTo = "VISTA" Then
                ExecuteSqlinTempDB("Delete from tblVendors", "default")

            End If
            ' Values are sent as strings; a DBNull field becomes an empty string.
            For Each dr As DataRow In dt.Rows
                strQuery = "Insert into tblVendors([VendorListId], [VendorName])"
                SecondPart = " values (@VendorListId, @VendorName)"
                If WhereTo = "SQL" Then
                    Dim cmd As SqlCommand
                    Using sqlCon As New SqlConnection(strConnection)
                    cmd = sqlCon.CreateCommand
                    cmd.CommandText = strQuery & SecondPart
                    cmd.Parameters.AddWithValue("@VendorListId", dr("VendorListId").ToString())
                    cmd.Parameters.AddWithValue("@VendorName", dr("VendorName").ToString())

                    sqlCon.Open()
                    cmd.ExecuteReader()
                    sqlCon.Close()
                    sqlCon.Dispose()
                    End Using
                ElseIf WhereTo = "VISTA" Then

                    ' The shared vcon must be closed at the end of each row, because opening an
                    ' already open connection throws on the next iteration.
                    Using cmd As New VistaDB.Provider.VistaDBCommand()
                        cmd.Connection = vcon
                        vcon.Open()
                        cmd.CommandText = strQuery & SecondPart
                        cmd.Parameters.AddWithValue("@VendorListId", dr("VendorListId").ToString())
                        cmd.Parameters.AddWithValue("@VendorName", dr("VendorName").ToString())
                        cmd.ExecuteNonQuery() 'execute your insertion query to database

                        vcon.Close()

                    End Using


                End If

            Next

            ' Reached only if every row was inserted.
            MsgBox("Test Successful...")
        Catch ex As Exception
            ' The error is logged with the last statement text and not rethrown. Rows inserted
            ' before the failure stay, since no transaction wraps them.
            writeOutToLog(ex, False, strQuery & SecondPart)
        Finally
            ' Runs on success and failure alike, so a row that throws between Open and Close still
            ' releases the connection.
            vcon.Close()
            vcon.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the temp tblAccounts with one company file's accounts from the warehouse. An empty
    ''' strActiveGUID falls back to getActiveGuid().
    ''' </summary>
    Public Sub updateTmpTblAccounts(Optional ByVal strActiveGUID As String = "")
        Dim dt As DataTable
        Dim strQuery As String = ""
        Dim SecondPart As String = ""
        Dim ExecuteQuery As String = ""
        Dim vcon As New VistaDB.Provider.VistaDBConnection
        vcon.ConnectionString = strTempdbDatasourceName

        Try


            If strActiveGUID <> "" Then
                strQuery = "Select * from tblAccounts " & " where ActiveFileGuid = '" & strActiveGUID & "'"
            Else
                strQuery = "Select * from tblAccounts " & " where ActiveFileGuid = '" & getActiveGuid() & "'"
            End If

            ' The delete that follows removes every row regardless of ActiveFileGuid, so
            ' afterwards the temp table holds only this file's accounts.
            dt = getDatabaseRecords(strQuery, My.Settings.dsInformationWarehouse)
            ' first, delete all rows in the temp table
            ExecuteSqlinTempDB("Delete from tblAccounts", "default")

            strQuery = ""

            For Each dr As DataRow In dt.Rows

                ' Twenty-seven columns, each paired with the parameter of the same name and
                ' position in SecondPart.
                strQuery = "Insert into tblAccounts([AccountListID],[ActiveFileGuid],[FullName],[FullnameQB],[AccountName],[AccountType],[ParentRefListId],[ParentRefFullName],[Balance],[TotalBalance],[AccountNumber],[Descr],[EditSequence],[TimeModified],[TimeCreated],[Active],  [IsTaxAccount], [BankNumber], [SpecialAccountType], [SalesTaxCodeRefListId], [SalesTaxCodeRefFullName],[TaxLineInfoRetListId],[TaxLineInfoRetTaxLineName],[CashFlowClassification],[CurrencyRefListId],[CurrencyRefFullName],[Balance_asofdate] )"
                SecondPart = " values (@AccountListID, @ActiveFileGuid, @FullName, @FullnameQB, @AccountName, @AccountType, @ParentRefListId, @ParentRefFullName, @Balance, @TotalBalance, @AccountNumber, @Descr, @EditSequence, @TimeModified, @TimeCreated, @Active, @IsTaxAccount, @BankNumber, @SpecialAccountType, @SalesTaxCodeRefListId, @SalesTaxCodeRefFullName, @TaxLineInfoRetListId, @TaxLineInfoRetTaxLineName, @CashFlowClassification, @CurrencyRefListId, @CurrencyRefFullName, @Balance_asofdate)"
                ExecuteQuery = strQuery & SecondPart
                ' Only the statement template is logged, once per row; parameter values are not
                ' included.
                If GlobalVars.IsTesting Then
                    writeOutToLog("Module: updateTmpTblAccounts:" & ExecuteQuery)
                End If
                Using cmd As New VistaDB.Provider.VistaDBCommand()
                    cmd.Connection = vcon
                    vcon.Open()
                    cmd.CommandText = ExecuteQuery
                    cmd.Parameters.AddWithValue("@AccountListID", dr("AccountListID").ToString())
                    cmd.Parameters.AddWithValue("@ActiveFileGuid", dr("ActiveFileGuid").ToString())
                    cmd.Parameters.AddWithValue("@FullName", dr("FullName").ToString())
                    cmd.Parameters.AddWithValue("@FullnameQB", dr("FullNameQB").ToString())
                    cmd.Parameters.AddWithValue("@AccountName", dr("AccountName").ToString())
                    ' AccountType is the only field trimmed, so padded type codes from the source
                    ' still compare equal in the temp table.
                    cmd.Parameters.AddWithValue("@AccountType", RTrim(LTrim(dr("accountType").ToString())))
                    cmd.Parameters.AddWithValue("@ParentRefListId", dr("ParentRefListId").ToString())
                    cmd.Parameters.AddWithValue("@ParentRefFullName", dr("ParentRefFullName").ToString())
                    ' Balance and TotalBalance keep their original value objects so their numeric
                    ' type carries over. Every other field is converted to a string, and dates are
                    ' formatted by the current culture.
                    cmd.Parameters.AddWithValue("@Balance", dr("Balance"))
                    cmd.Parameters.AddWithValue("@TotalBalance", dr("TotalBalance"))
                    cmd.Parameters.AddWithValue("@AccountNumber", dr("AccountNumber").ToString())
                    cmd.Parameters.AddWithValue("@Descr", dr("Descr").ToString())
                    cmd.Parameters.AddWithValue("@EditSequence", dr("EditSequence").ToString())
                    cmd.Parameters.AddWithValue("@TimeModified", dr("TimeModified").ToString())
                    cmd.Parameters.AddWithValue("@TimeCreated", dr("TimeCreated").ToString())
                    cmd.Parameters.AddWithValue("@Active", dr("Active").ToString())
                    cmd.Parameters.AddWithValue("@IsTaxAccount", dr("IsTaxAccount").ToString())
                    cmd.Parameters.AddWithValue("@BankNumber", dr("BankNumber").ToString())
                    cmd.Parameters.AddWithValue("@SpecialAccountType", dr("SpecialAccountType").ToString())
                    cmd.Parameters.AddWithValue("@SalesTaxCodeRefListId", dr("SalesTaxCodeRefListId").ToString())
                    cmd.Parameters.AddWithValue("@SalesTaxCodeRefFullName", dr("SalesTaxCodeRefFullName").ToString())
                    cmd.Parameters.AddWithValue("@TaxLineInfoRetListId", dr("TaxLineInfoRetListId").ToString())
                    cmd.Parameters.AddWithValue("@TaxLineInfoRetTaxLineName", dr("TaxLineInfoRetTaxLineName").ToString())
                    cmd.Parameters.AddWithValue("@CashFlowClassification", dr("CashFlowClassification").ToString())
                    cmd.Parameters.AddWithValue("@CurrencyRefListId", dr("CurrencyRefListId").ToString())
                    cmd.Parameters.AddWithValue("@CurrencyRefFullName", dr("CurrencyRefFullName").ToString())
                    cmd.Parameters.AddWithValue("@Balance_asofdate", dr("Balance_asofdate").ToString())
                    cmd.ExecuteNonQuery() 'execute your insertion query to database

                    ' Closed per row for the same reason as in updateVendorFromPerm: the next
                    ' iteration calls Open again.
                    vcon.Close()
                End Using

            Next
        Catch ex As Exception
            ' Unlike updateVendorFromPerm, this logs and then rethrows. By then the temp table has
            ' already been emptied and may hold only some of the rows.
            writeOutToLog(ex, False, ExecuteQuery)
            Throw ex
        Finally
            ' Runs whether or not the loop completed, releasing the shared connection.
            vcon.Close()
            vcon.Dispose()
        End Try

    End Sub

End Module
