' Copies list data for the active company file from the permanent warehouse data source into
' matching tables of the temporary VistaDB database, and clears those lists from the permanent
' database. Each copy routine reads the source rows with getDatabaseRecords, empties the temp
' table through ExecuteSqlinTempDB, then inserts the rows one at a time as parameterized
' statements. addInsertParameters binds the values to the @p0..@pN placeholders by array position.
' Most routines filter the source by getActiveGuid, but the standard accounts copy takes every
' row. Failures are logged with the SQL text in use and rethrown, and rows inserted before the
' failure stay in the temp table.
Imports ObraLio.modStandardFunctions
Imports System.Data.OleDb
Imports VistaDB.Provider
Imports VistaDB.DDA

Partial Module modDBFunctions

    Private Sub addInsertParameters(ByVal cmd As VistaDBCommand, ByVal values As Object())
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
    End Sub

    ''' <summary>
    ''' Replaces the temp copy of tblStandardAccounts with every warehouse row, since the select has
    ''' no ActiveFileGuid filter. Only StandardAccountId and LineNbr are copied, and both are sent
    ''' as text.
    ''' </summary>
    Sub updateTmpTblStandardAccounts()
        Dim dx As DataTable
        Dim dRow As DataRow

        Dim sSQL As String = ""
        Dim sfieldNames As String = ""
        Dim sValues As String = ""
        Try

            sSQL = "Select * from tblStandardAccounts"
            dx = getDatabaseRecords(sSQL, My.Settings.dsInformationWarehouse)
            ' The read runs before this delete, so if the read throws, the temp table keeps its
            ' old rows.
            ExecuteSqlinTempDB("Delete from tblStandardAccounts", "default")
            ' Cleared so the handlers log the insert being attempted rather than the select, once
            ' the loop has started.
            sSQL = ""

            Try
                For Each dRow In dx.Rows

                    sSQL = "Insert into tblStandardAccounts([StandardAccountId],[LineNbr])"
                    sValues = " values (@p0,@p1)"
                    ' ToString turns each field into text, so a DBNull field is sent as an empty
                    ' string rather than as a null.
                    Dim rowValues As Object() = New Object() {dRow("StandardAccountId").ToString, dRow("LineNbr").ToString}
                    ' Each row gets its own connection, which is opened, used for one insert, then
                    ' closed and disposed inside the Using block.
                    Dim dbConn As New VistaDBConnection
                    dbConn.ConnectionString = strTempDbDatasourceName
                    Using cmd As New VistaDBCommand
                        cmd.Connection = dbConn
                        dbConn.Open()
                        cmd.CommandText = sSQL & sValues
                        addInsertParameters(cmd, rowValues)
                        cmd.ExecuteNonQuery()
                        dbConn.Close()
                        dbConn.Dispose()
                    End Using


                Next
            Catch ex As Exception
                ' Logs the column list plus the VALUES clause; the bound values are not part of
                ' this text.
                Call writeOutToLog(ex, False, sSQL & sValues)
                Throw
            End Try
        Catch ex As Exception
            ' This outer handler logs and rethrows, so callers see that the copy did not
            ' finish. The inner handler has already logged the same failure once.
            writeOutToLog(ex, False, sSQL & sValues)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the temp tblEmployees from the warehouse rows whose ActiveFileGuid matches the
    ''' current file. Eighteen columns are copied in the order given by the insert's column list.
    ''' </summary>
    Sub updateTmpTblEmployees()
        Dim dx As DataTable
        Dim dRow As DataRow

        Dim sSQL As String = ""
        Dim sValues As String = ""

        ' A single connection is shared by all rows of the loop and released in the Finally block.
        Dim dbConn As New VistaDBConnection
        dbConn.ConnectionString = strTempDbDatasourceName

        Try
            ' The active file GUID is placed inside quotes in the SQL text, so only that file's
            ' employees are read.
            dx = getDatabaseRecords("Select * from tblEmployees  where ActiveFileGuid = '" & getActiveGuid & "'", My.Settings.dsInformationWarehouse)

            ExecuteSqlinTempDB("Delete from tblEmployees", "default")
            Dim sfieldNames As String

            For Each dRow In dx.Rows

                sfieldNames = "Insert into tblEmployees([EmployeeListID],[ActiveFileGuid],[EditSequence],[TimeCreated],[TimeModified],[isActive],[Salutation],[FirstName],[MiddleName],[LastName],[JobTitle],[Department],[SupervisorID],[SupervisorName],[EmployeeType],[AccountNumber],[EmployeeFullName],[EmployeeFullNameL])"

                sSQL = " values (@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9,@p10,@p11,@p12,@p13,@p14,@p15,@p16,@p17)"
                ' isActive is passed as its raw field value, which keeps its column type, while
                ' the other seventeen values are converted to text.
                Dim rowValues As Object() = New Object() {dRow("EmployeeListID").ToString, dRow("ActiveFileGuid").ToString, dRow("EditSequence").ToString, dRow("TimeCreated").ToString, dRow("TimeModified").ToString, dRow("isActive"), dRow("Salutation").ToString(), dRow("FirstName").ToString(), dRow("MiddleName").ToString(), dRow("LastName").ToString(), dRow("JobTitle").ToString(), dRow("Department").ToString(), dRow("SupervisorID").ToString(), dRow("SupervisorName").ToString(), dRow("EmployeeType").ToString(), dRow("AccountNumber").ToString(), dRow("EmployeeFullName").ToString(), dRow("EmployeeFullNameL").ToString()}
                ' sValues holds the whole insert statement here, not just the VALUES clause, and
                ' it is what the handler logs.
                sValues = sfieldNames & sSQL
                Using cmd As New VistaDBCommand
                    cmd.Connection = dbConn
                    ' The shared connection is opened and closed around each insert, so it is
                    ' closed again before the next row opens it.
                    dbConn.Open()
                    cmd.CommandText = sValues
                    addInsertParameters(cmd, rowValues)
                    cmd.ExecuteNonQuery()
                    dbConn.Close()
                End Using

            Next
        Catch ex As Exception
            ' Logs the last insert statement built, or an empty string if the failure came before
            ' the loop.
            Call writeOutToLog(ex, False, sValues)
            Throw ex
        Finally
            ' Runs on success and on failure, so the shared connection is closed and disposed in
            ' both cases.
            dbConn.Close()
            dbConn.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the temp tblSalesreps from the active file's warehouse rows, using the same
    ''' shared-connection pattern as the employee copy.
    ''' </summary>
    Sub updateTmpTblSalesreps()
        Dim dx As DataTable
        Dim dRow As DataRow

        Dim sSQL As String = ""
        Dim sValues As String = ""

        Dim dbConn As New VistaDBConnection
        dbConn.ConnectionString = strTempDbDatasourceName

        Try
            dx = getDatabaseRecords("Select * from tblSalesreps  where ActiveFileGuid = '" & getActiveGuid & "'", My.Settings.dsInformationWarehouse)

            ExecuteSqlinTempDB("Delete from tblSalesreps", "default")
            Dim sfieldNames As String

            For Each dRow In dx.Rows

                sfieldNames = "Insert into tblSalesreps([SalesrepListID],[ActiveFileGuid],[EditSequence],[TimeCreated],[TimeModified],[isActive],[Initial],[SalesRepEntityID],[SalesRepEntityName])"

                sSQL = " values (@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8)"
                ' As in the employee copy, isActive keeps its raw value and the other eight fields
                ' are sent as text.
                Dim rowValues As Object() = New Object() {dRow("SalesrepListID").ToString, dRow("ActiveFileGuid").ToString, dRow("EditSequence").ToString, dRow("TimeCreated").ToString, dRow("TimeModified").ToString, dRow("isActive"), dRow("Initial").ToString(), dRow("SalesRepEntityID").ToString(), dRow("SalesRepEntityName").ToString()}
                sValues = sfieldNames & sSQL
                Using cmd As New VistaDBCommand
                    cmd.Connection = dbConn
                    dbConn.Open()
                    cmd.CommandText = sValues
                    addInsertParameters(cmd, rowValues)
                    cmd.ExecuteNonQuery()
                    dbConn.Close()
                End Using

            Next
        Catch ex As Exception
            Call writeOutToLog(ex, False, sValues)
            Throw ex
        Finally
            dbConn.Close()
            dbConn.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the temp tblListOfDeleted from the active file's warehouse rows, copying six
    ''' columns.
    ''' </summary>
    Sub updateTmpTblListOfDeleted()
        Dim dx As DataTable
        Dim dRow As DataRow

        Dim sSQL As String = ""
        Dim sValues As String = ""
        Dim dbConn As New VistaDBConnection
        dbConn.ConnectionString = strTempDbDatasourceName

        Try
            dx = getDatabaseRecords("Select * from tblListOfDeleted  where ActiveFileGuid = '" & getActiveGuid & "'", My.Settings.dsInformationWarehouse)

            ExecuteSqlinTempDB("Delete from tblListOfDeleted", "default")

            Dim sfieldNames As String

            For Each dRow In dx.Rows

                sfieldNames = "Insert into tblListOfDeleted([ListID],[ActiveFileGuid],[TimeCreated],[TimeDeleted],[ListDelType],[FullName])"

                sSQL = " values (@p0,@p1,@p2,@p3,@p4,@p5)"
                ' Every field here, the timestamps included, is converted to text before it is
                ' bound.
                Dim rowValues As Object() = New Object() {dRow("ListID").ToString, dRow("ActiveFileGuid").ToString, dRow("TimeCreated").ToString, dRow("TimeDeleted").ToString, dRow("ListDelType").ToString, dRow("FullName").ToString()}
                sValues = sfieldNames & sSQL

                Using cmd As New VistaDBCommand
                    cmd.Connection = dbConn
                    dbConn.Open()
                    cmd.CommandText = sValues
                    addInsertParameters(cmd, rowValues)
                    cmd.ExecuteNonQuery()
                    dbConn.Close()
                End Using

            Next
        Catch ex As Exception
            Call writeOutToLog(ex, False, sValues)
            Throw ex
        Finally
            dbConn.Close()
            dbConn.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds the temp Custom_Field_Definition from the active file's warehouse rows, copying
    ''' eleven columns.
    ''' </summary>
    Sub updateTmpCustom_Field_Definition()
        Dim dx As DataTable
        Dim dRow As DataRow

        Dim sSQL As String = ""
        Dim sValues As String = ""
        Dim dbConn As New VistaDBConnection
        dbConn.ConnectionString = strTempDbDatasourceName
        Try

            dx = getDatabaseRecords("Select * from Custom_Field_Definition  where ActiveFileGuid = '" & getActiveGuid & "'", My.Settings.dsInformationWarehouse)
            ExecuteSqlinTempDB("Delete from Custom_Field_Definition", "default")
            Dim sfieldNames As String

            For Each dRow In dx.Rows

                sfieldNames = "Insert into Custom_Field_Definition([ActiveFileGuid],[OwnerID],[DataExtID],[DataExtName],[DataExtType],[AssignedToCustomer],[AssignedToVendor],[AssignedToEmployee],[DataExtListRequire],[DataExtTxnRequire],[DataExtFormatString])"

                sSQL = " values (@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9,@p10)"
                ' DataExtID, the three AssignedTo flags and the two Require flags keep their raw
                ' values. ActiveFileGuid, OwnerID, DataExtName, DataExtType and
                ' DataExtFormatString are sent as text.
                Dim rowValues As Object() = New Object() {dRow("ActiveFileGuid").ToString, dRow("OwnerID").ToString, dRow("DataExtID"), dRow("DataExtName").ToString, dRow("DataExtType").ToString, dRow("AssignedToCustomer"), dRow("AssignedToVendor"), dRow("AssignedToEmployee"), dRow("DataExtListRequire"), dRow("DataExtTxnRequire"), dRow("DataExtFormatString").ToString}
                sValues = sfieldNames & sSQL
                Using cmd As New VistaDBCommand
                    cmd.Connection = dbConn
                    dbConn.Open()
                    cmd.CommandText = sValues
                    addInsertParameters(cmd, rowValues)
                    cmd.ExecuteNonQuery()
                    dbConn.Close()
                End Using


            Next
        Catch ex As Exception
            Call writeOutToLog(ex, False, sValues)
            Throw ex
        Finally
            dbConn.Close()
            dbConn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the temp Custom_Field_Data from the active file's warehouse rows, with all six
    ''' values sent as text.
    ''' </summary>
    Sub updateTmpCustom_Field_Data()
        Dim dx As DataTable
        Dim dRow As DataRow

        Dim sSQL As String = ""
        Dim sValues As String = ""
        Dim dbConn As New VistaDBConnection
        dbConn.ConnectionString = strTempDbDatasourceName
        Try
            dx = getDatabaseRecords("Select * from Custom_Field_Data where ActiveFileGuid = '" & getActiveGuid & "'", My.Settings.dsInformationWarehouse)

            ExecuteSqlinTempDB("Delete from Custom_Field_Data", "default")
            Dim sfieldNames As String

            For Each dRow In dx.Rows

                sfieldNames = "Insert into Custom_Field_Data([ActiveFileGuid],[SourceEntry],[ListId],[OwnerID],[DataExtName],[DataExtValue])"

                sSQL = " values (@p0,@p1,@p2,@p3,@p4,@p5)"
                Dim rowValues As Object() = New Object() {dRow("ActiveFileGuid").ToString, dRow("SourceEntry").ToString, dRow("ListId").ToString, dRow("OwnerID").ToString, dRow("DataExtName").ToString, dRow("DataExtValue").ToString}
                sValues = sfieldNames & sSQL

                Using cmd As New VistaDBCommand
                    cmd.Connection = dbConn
                    dbConn.Open()
                    cmd.CommandText = sValues
                    addInsertParameters(cmd, rowValues)
                    cmd.ExecuteNonQuery()
                    dbConn.Close()
                End Using

            Next

        Catch ex As Exception
            Call writeOutToLog(ex, False, sValues)
            Throw ex
        Finally
            dbConn.Close()
            dbConn.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the active file's rows from each list table in the permanent database. After each
    ''' table it also removes the tblSysParms entry that records the last sync for that list.
    ''' </summary>
    Sub DeleteAllListTables()
        Try
            ExecuteSqlInPermDB("Delete from tblAccounts where ActiveFileGUID = '" & getActiveGuid() & "'", False)
            ' upper() is applied to both sides, so the parameter name matches whatever its stored
            ' casing.
            ExecuteSqlinPermdb("Delete from tblSysParms where upper(ParmName) = upper('LastQBAccountSync') and ActiveFileGUID = '" & getActiveGuid() & "'", False)
            ExecuteSqlInPermDB("Delete from tblCustomers where ActiveFileGUID = '" & getActiveGuid() & "'", False)
            ExecuteSqlinPermdb("Delete from tblSysParms where upper(ParmName) = upper('LastQBCustomerSync') and ActiveFileGUID = '" & getActiveGuid() & "'", False)

            ExecuteSqlInPermDB("Delete from tblItems where ActiveFileGUID = '" & getActiveGuid() & "'", False)
            ExecuteSqlinPermdb("Delete from tblSysParms where upper(ParmName) = upper('LastQBItemSync') and ActiveFileGUID = '" & getActiveGuid() & "'", False)

            ExecuteSqlInPermDB("Delete from tblVendors where ActiveFileGUID = '" & getActiveGuid() & "'", False)
            ExecuteSqlinPermdb("Delete from tblSysParms where upper(ParmName) = upper('LastQBVendorSync') and ActiveFileGUID = '" & getActiveGuid() & "'", False)

            ExecuteSqlInPermDB("Delete from tblEmployees where ActiveFileGUID = '" & getActiveGuid() & "'", False)
            ExecuteSqlinPermdb("Delete from tblSysParms where upper(ParmName) = upper('LastQBEmployeeSync') and ActiveFileGUID = '" & getActiveGuid() & "'", False)

            ExecuteSqlInPermDB("Delete from tblSalesReps where ActiveFileGUID = '" & getActiveGuid() & "'", False)
            ExecuteSqlinPermdb("Delete from tblSysParms where upper(ParmName) = upper('LastQBSalesRepSync') and ActiveFileGUID = '" & getActiveGuid() & "'", False)

            ' Both custom field tables are cleared with no marker between them; the single
            ' LASTQBLISTSYNC entry below follows them.
            ExecuteSqlInPermDB("Delete from Custom_Field_Definition where ActiveFileGUID = '" & getActiveGuid() & "'", False)
            ExecuteSqlInPermDB("Delete from Custom_Field_Data where ActiveFileGUID = '" & getActiveGuid() & "'", False)
            ' The literal is already upper case, so only the stored name needs upper().
            ExecuteSqlinPermdb("Delete from tblSysParms where upper(ParmName) = 'LASTQBLISTSYNC' and ActiveFileGUID = '" & getActiveGuid() & "'", False)
        Catch ex As Exception
            ' The statements run in order, so when one throws, the later ones are skipped and the
            ' earlier deletes are not undone here.
            writeOutToLog(ex, True, "Unable to Delete data from List tables in Perm database")
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the temp tblPayrollItemsNonWage from the active file's warehouse rows, copying
    ''' eleven columns and opening a new connection per row.
    ''' </summary>
    Sub updateTmpTblPayrollItemsNonWage()
        Dim dx As DataTable
        Dim dRow As DataRow

        Dim sSQL As String = ""
        Dim sfieldNames As String = ""
        Dim sValues As String = ""
        Try

            ' The order is the reverse of the standard accounts copy: the temp table is emptied
            ' before the read, so a failed read leaves it empty.
            ExecuteSqlinTempDB("Delete from tblPayrollItemsNonWage ", "default")
            sSQL = "Select * from tblPayrollItemsNonWage  where ActiveFileGuid = '" & getActiveGuid() & "'"
            dx = getDatabaseRecords(sSQL, My.Settings.dsInformationWarehouse)
            sSQL = ""

            Try
                For Each dRow In dx.Rows

                    sSQL = "Insert into tblPayrollItemsNonWage([ListId],[TimeCreated],[TimeModified],[EditSequence],[Name],[IsActive],[NonWageType], [ExpenseAccountRefListId],[ExpenseAccountRefFullName],[LiabilityAccountRefListId],[LiabilityAccountRefFullName])"

                    sValues = " values (@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9,@p10)"
                    ' IsActive is converted to text here, unlike the employee and sales rep
                    ' copies, which pass it raw.
                    Dim rowValues As Object() = New Object() {dRow("ListId").ToString, dRow("TimeCreated").ToString, dRow("TimeModified").ToString, dRow("EditSequence").ToString, dRow("Name").ToString, dRow("IsActive").ToString, dRow("NonWageType").ToString, dRow("ExpenseAccountRefListId").ToString, dRow("ExpenseAccountRefFullName").ToString, dRow("LiabilityAccountRefListId").ToString, dRow("LiabilityAccountRefFullName").ToString}


                    Dim dbConn As New VistaDBConnection
                    dbConn.ConnectionString = strTempDbDatasourceName
                    Using cmd As New VistaDBCommand
                        cmd.Connection = dbConn
                        dbConn.Open()
                        cmd.CommandText = sSQL & sValues
                        addInsertParameters(cmd, rowValues)
                        cmd.ExecuteNonQuery()
                        dbConn.Close()
                        dbConn.Dispose()
                    End Using

                Next
            Catch ex As Exception
                ' Logs the insert column list plus the VALUES clause of the row that failed.
                Call writeOutToLog(ex, False, sSQL & sValues)
                Throw
            End Try
        Catch ex As Exception
            ' This outer handler logs and rethrows, so a failed payroll copy reaches the
            ' caller.
            writeOutToLog(ex, False, sSQL & sValues)
            Throw
        End Try


    End Sub


End Module
