Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Xml
Imports VistaDB
Imports VistaDB.Provider
Imports VistaDB.DDA
Imports Intuit.Ipp.Security
Imports System.Data.Odbc
Imports System.Configuration


Partial Module modDBFunctions
    Public ghasChanged As Boolean = False
    ''' <summary>
    ''' Shared by every method that takes strtemptempdb; each resets it on entry, so it holds
    ''' whatever the last such call chose.
    ''' </summary>
    Private strTempdbDatasourceName As String
    Public mSoftwareVerDate As String
    Private mSeparators() As String = {";"}
    Private mSeparators2() As String = {":"}
    '*******************************************************************************************************************************************************************
    '   Date Written:   6/13/18
    '*******************************************************************************************************************************************************************
    Public Function getActiveQBFilename(Optional ByVal strtemptempdb As String = "default") As String
        ' "default" selects My.Settings.dsTmpFile; any other value is used as the connection
        ' string itself.
        If strtemptempdb = "default" Then
            strTempdbDatasourceName = My.Settings.dsTmpFile
        Else
            strTempdbDatasourceName = strtemptempdb
        End If
        ' With no active GUID the database is not queried, and "none" is returned, which is
        ' distinct from "Unknown".
        If getActiveGuid() = "" Then
            Return "none"
        End If
        Try
            ' Single quotes are doubled so the GUID stays inside the SQL string literal.
            Dim dt As DataTable = getDatabaseRecords("Select * from tblfilesinuse where ActiveFileGUID = '" & Replace(getActiveGuid(), "'", "''") & "' ", strTempdbDatasourceName)
            ' Exactly one matching row is required; zero or duplicate rows both give "Unknown".
            If dt.Rows.Count = 1 Then
                Return dt.Rows(0).Item("CompanyName").ToString
            Else
                Return "Unknown"
            End If
        Catch ex As Exception
            writeOutToLog(ex)
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Updates the caller's variable through ByRef and also returns it; only items after the first
    ''' get a leading comma, so appending "a" then "b" to "" gives Q("a") &amp; "," &amp; Q("b").
    ''' </summary>
    Public Function fAppendString(ByRef strtoProcess As String, strtoAppend As String)
        If strtoProcess = "" Then
            strtoProcess = Q(strtoAppend)
        Else
            strtoProcess &= "," & Q(strtoAppend)
        End If
        Return strtoProcess
    End Function
    '************************************************************************************************************************
    '   GP_Delete_allRowsFromTmpdbTable 1/7/16
    '   Params: strTabletoDeletefrom = the table to delete from, strtemptempdb = the temp database, "default" if not sent
    '*************************************************************************************************************************
    Public Sub GP_delete_allrowsFromTmpdbTable(ByVal strTabletodeletefrom As String, Optional ByVal strtemptempdb As String = "default")
        Dim strSQL As String
        If strtemptempdb = "default" Then
            strTempdbDatasourceName = My.Settings.dsTmpFile
        Else
            strTempdbDatasourceName = strtemptempdb
        End If
        Dim myVistaDBConnection As New Provider.VistaDBConnection

        myVistaDBConnection.ConnectionString = strTempdbDatasourceName
        Using myVistaDBCommand As New Provider.VistaDBCommand
            myVistaDBCommand.Connection = myVistaDBConnection
            myVistaDBConnection.Open()
            Try
                ' The table name is concatenated unquoted, so only a table name may be passed
                ' here.
                strSQL = "truncate table " & strTabletodeletefrom
                myVistaDBCommand.CommandText = strSQL
                myVistaDBCommand.ExecuteNonQuery()
            Catch ex As Exception
                writeOutToLog(ex)
                Throw
            Finally
                ' The connection is closed here because the Using block disposes only the command,
                ' and this runs even when the truncate fails.
                myVistaDBConnection.Close()
                myVistaDBConnection.Dispose()
            End Try
        End Using
    End Sub
    '*************************************************************************************************************************
    '   Execute SQL command in the tmp data table
    '   19jun2008
    '*************************************************************************************************************************
    Public Sub ExecuteSqlinTempDB(ByVal sqlStr As String, Optional ByVal strtemptempdb As String = "default")
        If strtemptempdb = "default" Then
            strTempdbDatasourceName = My.Settings.dsTmpFile
        Else
            strTempdbDatasourceName = strtemptempdb
        End If
        Dim myVistaDBConnection As New Provider.VistaDBConnection
        myVistaDBConnection.ConnectionString = strTempdbDatasourceName
        Using myVistaDBCommand As New Provider.VistaDBCommand
            myVistaDBCommand.Connection = myVistaDBConnection
            myVistaDBConnection.Open() ' open database
            Try
                myVistaDBCommand.CommandText = sqlStr
                myVistaDBCommand.ExecuteNonQuery()
            Catch ex As Exception
                writeOutToLog(ex, True) 'show the error message
                Throw
            Finally
                myVistaDBConnection.Close() 'close and release the command
                myVistaDBConnection.Dispose()
            End Try
        End Using
    End Sub
    '*************************************************************************************************************************
    '   Execute SQL command in the permanent database
    '   19jun2008
    '*************************************************************************************************************************
    Public Sub ExecuteSqlInPermDB(ByVal sqlcmd As String, Optional ByVal showCnt As Boolean = False)
        Dim sqlResult As Integer
        Dim myVistaDBConnection As New Provider.VistaDBConnection 'our data connection variable
        myVistaDBConnection.ConnectionString = My.Settings.dsInformationWarehouse
        Try
            myVistaDBConnection.Open() 'open database
            Dim myVistaDBCommand As New Provider.VistaDBCommand(sqlcmd, myVistaDBConnection)
            myVistaDBCommand.CommandType = CommandType.Text
            sqlResult = myVistaDBCommand.ExecuteNonQuery()
            ' With showCnt the affected row count is logged together with the statement.
            If showCnt = True Then writeOutToLog("Rows changed=" & sqlResult.ToString & " " & sqlcmd)
            myVistaDBConnection.Close() 'close and release the command
            myVistaDBConnection.Dispose()
        Catch ex As Exception
            writeOutToLog(ex)
            Throw
        Finally
            myVistaDBConnection.Close()
            myVistaDBConnection.Dispose()
        End Try
    End Sub
    '*************************************************************************************************************************
    '   get an existing data from a database!
    '   Date Written:       12/24/13
    'Revisions: 1/21/2014 Added writeOutToLog Error tracking  
    '          3/04/14 sqlstr returned silently
    '*************************************************************************************************************************
    Public Function getDatabaseRecords(ByVal sql As String, ByVal whichDb As String) As DataTable
        Dim myVistaDBConnection As New Provider.VistaDBConnection 'our data connection variable
        myVistaDBConnection.ConnectionString = whichDb
        Dim myDataSet As New DataSet
        myDataSet.EnforceConstraints = False 'this allows us include tables without relationships in the DS
        Dim myDataTable As DataTable
        Try
            ' create the command, add any parameters, and setup the return values
            Using myVistaDBCommand As New Provider.VistaDBCommand
                ' tell the command which connection to use, and open and close it (notice how we don't use transactions)
                myVistaDBCommand.Connection = myVistaDBConnection
                myVistaDBCommand.CommandText = sql
                myVistaDBConnection.Open() ' open database
                ' transfer the result set table to our datatable
                myDataTable = New DataTable
                ' create the data adapter hook and fill it with the results from the query
                Dim myVistaDBDataAdapter As New Provider.VistaDBDataAdapter(sql, myVistaDBConnection)
                ' A statement that returns no result set leaves the DataSet with no tables, so
                ' Tables(0) throws and the error is logged with the SQL and rethrown.
                myVistaDBDataAdapter.Fill(myDataSet)
                myDataTable = myDataSet.Tables(0)
            End Using
            Return myDataTable
        Catch ex As Exception
            writeOutToLog(ex, False, sql)
            Throw
        Finally
            myVistaDBConnection.Close() 'close and release the command
            myVistaDBConnection.Dispose()
        End Try
    End Function
    Public Function getDatabaseRecords(ByVal sql As String, ByVal odbcConnString As String, Optional ByVal psource As String = "") As DataTable
        Dim vistaDBConnection As New Odbc.OdbcConnection 'our data connection variable
        vistaDBConnection.ConnectionString = odbcConnString
        Dim cmd As New Odbc.OdbcCommand(sql, vistaDBConnection)
        Dim myDataSet As New DataSet
        myDataSet.EnforceConstraints = False 'this allows us include tables without relationships in the DS
        Dim myDataTable As DataTable
        Try
            ' tell the command which connection to use, and open and close it (notice how we don't use transactions)
            cmd.Connection = vistaDBConnection
            vistaDBConnection.Open() ' open database
            ' transfer the result set table to our datatable
            myDataTable = New DataTable
            ' create the data adapter hook and fill it with the results from the query
            Dim vistaDBDataAdapter As New Odbc.OdbcDataAdapter(sql, vistaDBConnection)
            vistaDBDataAdapter.Fill(myDataSet)
            myDataTable = myDataSet.Tables(0)
            Return myDataTable
        Catch ex As Exception
            ' psource only prefixes the logged message, to show which caller ran the statement.
            writeOutToLog(ex, False, psource & ":Error executing " & vbCrLf & sql)
            Throw
        Finally
            vistaDBConnection.Close() 'close and release the command
            vistaDBConnection.Dispose()
        End Try
    End Function
    Public Function getDatabaseRecordsforXML(ByVal sql As String, ByVal whichDb As String, Optional ByVal dsname As String = "") As DataTable
        Dim myVistaDBConnection As New Provider.VistaDBConnection  'our data connection variable
        myVistaDBConnection.ConnectionString = whichDb
        ' The DataSet name becomes the root element when the set is written as XML.
        Dim myDataSet As New DataSet(dsname)
        myDataSet.EnforceConstraints = False 'this allows us to include tables without relationships in the DS
        Dim myDataTable As DataTable
        Try
            ' create the command, add any parameters, and setup the return values
            Using myVistaDBCommand As New Provider.VistaDBCommand
                ' tell the command which connection to use, and open and close it (notice how we don't use transactions)
                myVistaDBCommand.Connection = myVistaDBConnection
                myVistaDBCommand.CommandText = sql
                myVistaDBConnection.Open() ' open database
                ' create the data adapter hook and fill it with the results from the query
                ' transfer the result set table to our datatable
                myDataTable = New DataTable
                Dim myVistaDBDataAdapter As New Provider.VistaDBDataAdapter(sql, myVistaDBConnection)
                myVistaDBDataAdapter.Fill(myDataSet)
                myDataTable = myDataSet.Tables(0)
                ' The table has no namespace of its own, so it takes this one from its DataSet and
                ' XML written from the returned table carries it too.
                myDataSet.Namespace = "VistaDB"   'added because the Xml wouldn't transfer properly - something to do with the namespace property?
            End Using
            ' The returned table still belongs to myDataSet, so its DataSet name and namespace go
            ' with it.
            Return myDataTable
        Catch ex As Exception
            writeOutToLog(ex, False, sql)
            Throw
        Finally
            myVistaDBConnection.Close() 'close and release the command
            myVistaDBConnection.Dispose()
        End Try
    End Function
    Public Function getDataSetRecordsforXML(ByVal sql As String, ByVal whichDb As String, Optional ByVal dsname As String = "") As DataSet
        Dim myVistaDBConnection As New Provider.VistaDBConnection  'our data connection variable
        myVistaDBConnection.ConnectionString = whichDb
        Dim myDataSet As New DataSet(dsname)
        myDataSet.EnforceConstraints = False 'this allows us to include tables without relationships in the DS
        Dim myDataTable As DataTable
        Try
            ' create the command, add any parameters, and setup the return values
            Using myVistaDBCommand As New Provider.VistaDBCommand
                ' tell the command which connection to use, and open and close it (notice how we don't use transactions)
                myVistaDBCommand.Connection = myVistaDBConnection
                myVistaDBCommand.CommandText = sql
                myVistaDBConnection.Open() ' open database
                ' create the data adapter hook and fill it with the results from the query
                ' transfer the result set table to our datatable
                myDataTable = New DataTable
                Dim myVistaDBDataAdapter As New Provider.VistaDBDataAdapter(sql, myVistaDBConnection)
                myVistaDBDataAdapter.Fill(myDataSet)
                myDataTable = myDataSet.Tables(0)
                myDataSet.Namespace = "VistaDB"   'added because the Xml wouldn't transfer properly - something to do with the namespace property?
            End Using
            Return myDataSet
        Catch ex As Exception
            writeOutToLog(ex, False, sql)
            Throw
        Finally
            myVistaDBConnection.Close() 'close and release the command
            myVistaDBConnection.Dispose()
        End Try
    End Function
    Public Function ExecuteNonQuerySql_inVistaDB(ByVal sqlcmd As String, ByVal whichDb As String) As Integer
        'return a 0 if no errors returned, otherwise return -1 (errors returned are dependent on the query)
        ExecuteNonQuerySql_inVistaDB = 0
        Dim myVistaDBConnection As New Provider.VistaDBConnection 'our data connection variable
        myVistaDBConnection.ConnectionString = whichDb
        Try
            myVistaDBConnection.Open() 'open database
            Dim myVistaDBCommand As New Provider.VistaDBCommand(sqlcmd, myVistaDBConnection)
            myVistaDBCommand.CommandType = CommandType.Text
            myVistaDBCommand.ExecuteNonQuery()
            myVistaDBConnection.Close() 'close and release the command
        Catch ex As Exception
            writeOutToLog(ex, True, sqlcmd) 'show the error message
            ' Errors are shown and logged here, not rethrown, so callers must check for a non-zero
            ' result.
            ExecuteNonQuerySql_inVistaDB = -1
        Finally
            myVistaDBConnection.Close()
            myVistaDBConnection.Dispose()
        End Try
    End Function
    Public Function ExecuteNonQuerySql_inMSSQL(ByVal strSQL As String, ByVal strdsn As String, Optional strShowError As Boolean = True) As Integer
        ' used when executing non-query sql in a MSSQL database! Any result set is disposed of (no error handling done)
        ' Returns a zero (0) for success, otherwise a negative number
        ExecuteNonQuerySql_inMSSQL = 0
        Dim conn As New SqlClient.SqlConnection(strdsn)
        Try
            Dim Comm As SqlClient.SqlCommand = conn.CreateCommand
            Comm.CommandText = strSQL
            conn.Open()
            Comm.ExecuteReader()
            conn.Close()
            conn.Dispose()
        Catch ex As Exception
            writeOutToLog(ex, strShowError, "SQL Error: " & strSQL)
            ' Any failure, including a failed connection, returns -1 instead of throwing.
            ExecuteNonQuerySql_inMSSQL = -1
            conn.Close()
            conn.Dispose()
        End Try
    End Function
    Public Function getPermDBPath()
        ' Mid is 1-based, so 13 drops the first 12 characters; for "Data Source=C:\a.vdb6" it
        ' returns "C:\a.vdb6".
        Return Mid(My.Settings.dsInformationWarehouse, 13)
    End Function
    Public Function getTmpDBPath(Optional ByVal strtemptempdb As String = "default")
        If strtemptempdb = "default" Then
            strTempdbDatasourceName = My.Settings.dsTmpFile
        Else
            strTempdbDatasourceName = strtemptempdb
        End If
        ' This also overwrites the module-level strTempdbDatasourceName, like every method that
        ' takes strtemptempdb.
        Return Mid(strTempdbDatasourceName, 13)
    End Function
    ''' <summary>
    ''' Returns 0 when the import completes, 98 when the transfer or import fails, and 99 when the
    ''' delete fails or the database cannot be opened.
    ''' </summary>
    Public Function loadXMLFiletoTempDB(ByVal fname As String, ByVal tblname As String, Optional ByVal strtemptempdb As String = "default") As Integer
        Dim src As XmlTextReader = Nothing
        If strtemptempdb = "default" Then
            strTempdbDatasourceName = My.Settings.dsTmpFile
        Else
            strTempdbDatasourceName = strtemptempdb
        End If

        Dim vddd As IVistaDBDDA = VistaDBEngine.Connections.OpenDDA
        Dim dbpath As String = getTmpDBPath(strTempdbDatasourceName)
        Try
            ' The file is opened by path in nonexclusive mode because the Delete below goes
            ' through a second connection to the same file while this handle is still open.
            Using vBd As IVistaDBDatabase = vddd.OpenDatabase(dbpath, VistaDBDatabaseOpenMode.NonexclusiveReadWrite, vbNullString)
                Try
                    ' Only tables on the transfer list are loaded by ImportXml, so the table must
                    ' be added here before the import.
                    vBd.AddToXmlTransferList(tblname)
                    Try
                        ' Existing rows are removed first so the import replaces the table's
                        ' contents instead of adding to them; on failure nothing is imported and
                        ' 99 is returned.
                        If ExecuteNonQuerySql_inVistaDB("Delete from " & tblname, strTempdbDatasourceName) <> 0 Then
                            MsgBox("Error: " & Err.Description & vbCrLf & "Unable to Delete " & tblname)
                            Return 99
                        End If
                    Catch x As Exception
                        MsgBox("Error:  " & Err.Description & vbCrLf & "Error Deleting data from Validations.")
                        Return 99
                    End Try
                    src = New XmlTextReader(fname)
                    ' With no resolver the reader does not fetch external DTDs or entities
                    ' referenced by the file.
                    src.XmlResolver = Nothing
                    Dim result As Double = vBd.ImportXml(src, VistaDBXmlReadMode.StrictValidate, True) 'Comment out if not from Information Warehouse

                Catch x As Exception

                    writeOutToLog(x, False, "Critical Error - loadXMLFiletoDB: unable to initialize Temp data")
                    Return 98
                Finally
                    ' The reader is disposed here so the XML file is released even when the import
                    ' throws.
                    If src IsNot Nothing Then src.Dispose()
                    vBd.Close()
                    vBd.Dispose()
                End Try

                Return 0
            End Using
        Catch x As Exception
            writeOutToLog(x, True, "Unable to open  database! Check to ensure you have permissions to the C:\ProgramData\BrameVel\ directory")
            Return 99
        End Try
    End Function

    ''' <summary>
    ''' Clears and reloads tbl_validations, TBL_VALUEPAIRS and TBL_VALUES from one XML file and
    ''' returns the same codes as loadXMLFiletoTempDB (0, 98, 99).
    ''' </summary>
    Public Function loadValidations(ByVal fname As String, Optional ByVal strtemptempdb As String = "default") As Integer

        Dim src As XmlTextReader = Nothing
        If strtemptempdb = "default" Then
            strTempdbDatasourceName = My.Settings.dsTmpFile
        Else
            strTempdbDatasourceName = strtemptempdb
        End If
        ' This passes strtemptempdb, which may still be "default"; getTmpDBPath resolves it the
        ' same way as above.
        Dim dbpath As String = getTmpDBPath(strtemptempdb)
        Dim vddd As IVistaDBDDA = VistaDBEngine.Connections.OpenDDA
        Try
            Using vBd As IVistaDBDatabase = vddd.OpenDatabase(dbpath, VistaDBDatabaseOpenMode.NonexclusiveReadWrite, vbNullString)
                Try
                    vBd.AddToXmlTransferList("tbl_validations")
                    vBd.AddToXmlTransferList("TBL_VALUEPAIRS")
                    vBd.AddToXmlTransferList("TBL_VALUES")
                    Try
                        ' The deletes run in order and stop at the first failure, so earlier
                        ' tables may already be empty when 99 is returned.
                        If ExecuteNonQuerySql_inVistaDB("Delete from tbl_validations", strTempdbDatasourceName) <> 0 Then
                            MsgBox("Error: " & Err.Description & vbCrLf & "Unable to Delete tbl_validations.")
                            Return 99
                        End If
                        If ExecuteNonQuerySql_inVistaDB("Delete from TBL_VALUEPAIRS", strTempdbDatasourceName) <> 0 Then
                            MsgBox("Error: " & Err.Description & vbCrLf & "Unable to Delete TBL_VALUEPAIRS.")
                            Return 99
                        End If
                        If ExecuteNonQuerySql_inVistaDB("Delete from TBL_VALUES", strTempdbDatasourceName) <> 0 Then
                            MsgBox("Error: " & Err.Description & vbCrLf & "Unable to Delete TBL_VALUES.")
                            Return 99
                        End If
                    Catch x As Exception
                        MsgBox("Error: " & Err.Description & vbCrLf & "Error Deleting data from Validations.")
                        Return 99
                    End Try
                    Dim fname2 As String = fname
                    src = New XmlTextReader(fname2)
                    src.XmlResolver = Nothing
                    Dim result As Double = vBd.ImportXml(src, VistaDBXmlReadMode.StrictValidate, True) 'Comment out if not from Information Warehouse
                Catch x As Exception
                    writeOutToLog(x, True, "Critical Error - Loadvalidations: unable to initialize Temp data")
                    Return 98
                Finally
                    If src IsNot Nothing Then src.Dispose()
                    vBd.Close()
                    vBd.Dispose()
                End Try
                Return 0
            End Using
        Catch x As Exception
            writeOutToLog(x, True, "Unable to open  database! Check to ensure you have permissions to the directory")
            Return 99
        End Try

    End Function

    Public Function ExecuteNonquery_withParametrs(ByVal connectionString As String,
                                    ByVal Sqlquery As String,
                                    ByVal parameters As List(Of SqlParameter)) As Integer
        Dim rowsaffected As Integer
        Using connection As New SqlConnection(connectionString)
            Using command As New SqlCommand(Sqlquery, connection)

                ' Set the Command Text (stored procedure name or SQL statement).
                command.CommandType = CommandType.Text
                ' CommandTimeout is in seconds, so 800 allows 13 minutes 20 seconds before the
                ' statement is cancelled.
                command.CommandTimeout = 800

                ' Open the connection and execute the query
                connection.Open()

                Using transaction As SqlTransaction = connection.BeginTransaction
                    ' Enlist the command in the current transaction.

                    Try
                        If Not parameters Is Nothing Then
                            ' Add the parameters for the SelectCommand.
                            For Each param As SqlParameter In parameters
                                ' A SqlParameter can belong to only one parameter collection, and
                                ' these stay attached to this command, so pass new parameter
                                ' objects on each call instead of reusing a list.
                                command.Parameters.Add(param)
                            Next
                        End If

                        ' SqlClient requires the command's Transaction to match the transaction
                        ' pending on its connection, so it must be set before ExecuteNonQuery or
                        ' the call throws.
                        command.Transaction = transaction
                        rowsaffected = command.ExecuteNonQuery()

                        ' until here the function will exectute successfully..              
                        transaction.Commit()
                    Catch ex As Exception
                        ' The rollback undoes the statement before the exception is rethrown, so a
                        ' failed call leaves no partial changes.
                        transaction.Rollback()
                        Throw
                    Finally
                        If connection.State = ConnectionState.Open Then
                            connection.Close()
                        End If
                    End Try
                End Using

            End Using

        End Using
        ' This is the count ExecuteNonQuery reported, which is -1 for statements that report no
        ' row count.
        Return rowsaffected
    End Function

    ''' <summary>
    ''' Returns the connection string for the partner's production GLX server, or the text "Error"
    ''' when the lookup fails, so callers must check for that value.
    ''' </summary>
    Private Function GetConnectionStringForPartner(ByVal partnerID As Integer)
        'copy/paste this in if we need to connect to the GLX transaction DB
        Try
            Dim PartnerDataSet As String = Nothing
            If String.IsNullOrEmpty(PartnerDataSet) Then
                Dim cmdText As String = "
SELECT	ServerName, DefaultDatabase, UserName, Pword, port
FROM	SqlServers s 
WHERE	OEMType = 'GLX'  and s.ServerType = N'Prod'
  And	PartnerID = " & partnerID
                Dim params As New List(Of SqlParameter)
                params.Add(New SqlParameter("@PartnerID", partnerID))

                Dim dt As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, cmdText)

                ' Exactly one production GLX row must match the partner; zero or several rows
                ' raise an exception that is logged below and turns into "Error".
                If dt.Rows.Count = 1 Then
                    Dim sm As New SecurityManagement
                    Dim SrvName As String = dt.Rows(0).Item("Servername").ToString
                    Dim port As String = dt.Rows(0).Item("port").ToString
                    Dim partnerDB As String = dt.Rows(0).Item("DefaultDatabase").ToString
                    Dim partnerDBUsr As String = dt.Rows(0).Item("username").ToString
                    ' The stored password is decrypted only here, just before it is passed to
                    ' BuildDSN.
                    Dim partnerDBpwd As String = sm.DecryptData(dt.Rows(0).Item("pword").ToString)
                    PartnerDataSet = BuildDSN(SrvName, port, partnerDB, partnerDBUsr, partnerDBpwd, True, False)
                Else
                    Throw New Exception("Invalid partner DSN configuration, " & cmdText & " returned invalid number of rows")
                End If
            End If
            Return PartnerDataSet
        Catch ex As Exception
            writeOutToLog(ex)
        End Try
        Return "Error"
    End Function

    '*************************************************************************************************************************
    '   Update a table in the vistadb tmp database
    '   New Function, 1/26/16
    'Modification History
    '   28Jun2017 twist-modified routine
    '*************************************************************************************************************************
    Public Sub updateTblFilesInUse(ByVal guid As String, dtFrom As String, dtTo As String)
        Dim strSQL As String = ""
        Dim params As String = ""
        Try
            ' The dates are sent as text with quotes doubled, and their format is not checked
            ' here.
            strSQL = "Update tblFilesInUse set startDate = '" & Replace(dtFrom, "'", "''") & "', enddate = '" & Replace(dtTo, "'", "''") & "' where ActiveFileGUID = '" & Replace(guid, "'", "''") & "'"
            Dim myVistaDBConnection As New Provider.VistaDBConnection 'our data connection variable
            myVistaDBConnection.ConnectionString = My.Settings.dsInformationWarehouse
            Try
                Using myVistaDBCommand As New Provider.VistaDBCommand
                    myVistaDBCommand.Connection = myVistaDBConnection 'tell the command which connection to use
                    myVistaDBConnection.Open() 'open database
                    myVistaDBCommand.CommandText = strSQL
                    myVistaDBCommand.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                writeOutToLog(ex, False, strSQL & params)
                Throw
            Finally
                myVistaDBConnection.Close() 'close and release the command
                myVistaDBConnection.Dispose()
            End Try
        Catch ex As Exception
            writeOutToLog(ex, False, strSQL & params)
            Throw
        End Try
        ' This runs only after the update above succeeds.
        updateTmpTblFilesInUse("", "default")
    End Sub
End Module
