Imports System.Data.SqlClient
Imports System.IO
''' <summary>
''' Shared SQL Server helpers. Connections are created per call from a connection string argument, a
''' setting or the license server string, and no connection is kept in module state. Most Boolean
''' loaders here return False on success and True on failure. ImportBulkCopy and the two Check
''' functions work the other way: True means success or a row found.
''' </summary>
Module modSQLFunctions

    ''' <summary>
    ''' This module assigns it only in getConnectionString, which replaces it with a new
    ''' SecurityManagement on every call before decrypting a stored password.
    ''' </summary>
    Public Security As SecurityManagement
    ''' <summary>
    ''' Created when the module is first used. It supplies the license server connection string, the
    ''' machine GUID and the partner and consultant checks used by getConnectionString,
    ''' getCompanyList and SaveErrorFileToSQL.
    ''' </summary>
    Public License As New LicenseManagement

    ''' <summary>
    ''' Opening the connection is the whole test, and no query is run. strDestinationDSN is untyped,
    ''' so it arrives as Object and is converted when the SqlConnection is built.
    ''' </summary>
    Public Function verifySQLConnection(strDestinationDSN) As Integer

        '******************************************************************************
        'This function attempts to open the passed department databasename.
        'If successful, the function returns 0, otherwise, returns -99.
        '******************************************************************************
        Dim cn As New SqlConnection(strDestinationDSN)
        Dim cmd As Object = cn.CreateCommand

        Try
            cn.Open()
        Catch ex As Exception
            ' Everything from the first Pwd= onward is cut before logging, so the password and any
            ' keys after it stay out of the log. For example, Server=s,1433;Uid=u;Pwd=x; is logged
            ' as Server=s,1433;Uid=u;. The key is matched as BuildDSN writes it.
            If InStr(strDestinationDSN, "Pwd=") > 0 Then
                writeOutToLog(ex, False, "Unable to open  database! " & ex.Message & vbCrLf & " Connection string is: " & Mid(strDestinationDSN, 1, InStr(strDestinationDSN, "Pwd=") - 1))
            Else
                'why are we getting this error?
                writeOutToLog(ex, False, "Unable to open  database! " & ex.Message & vbCrLf & " Connection string is: " & strDestinationDSN)
            End If
            verifySQLConnection = -99
            Exit Function
        End Try

        cn.Close()
        cn.Dispose()
        verifySQLConnection = 0

    End Function
    ''' <summary>
    ''' Returns False on success and True on failure. On success iReturnValuefromSQl receives the
    ''' rows-affected count from ExecuteNonQuery, which is -1 for statements other than INSERT,
    ''' UPDATE and DELETE. On failure it keeps the caller's value. Errors are logged with the SQL
    ''' text and not thrown.
    ''' </summary>
    Public Function runSQLCommand(ByVal connString As String, ByVal sqlStr As String, Optional ByRef iReturnValuefromSQl As Integer = 0) As Boolean
        'Runs any SQL Command.
        'Saves detail errors to our error log
        Try
            Using lcn As New SqlConnection(connString)
            lcn.CreateCommand()
            Dim cmd As SqlCommand = lcn.CreateCommand

            cmd.CommandText = sqlStr
            lcn.Open()
            Dim i As Integer = cmd.ExecuteNonQuery()

            iReturnValuefromSQl = i
            runSQLCommand = False
            End Using

        Catch ex As Exception
            writeOutToLog(ex, True, sqlStr)
            runSQLCommand = True

        End Try
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, converted to String, and an empty result set
    ''' gives Nothing. Nothing is logged here: any failure is rethrown as a new Exception carrying
    ''' the query text, with the original as inner exception.
    ''' </summary>
    Public Function ExecuteSqlScalar(ByVal connString As String, ByVal Sqlquery As String, ByVal parameters As List(Of SqlParameter)) As String
        'Runs any SQL Command passing Parameters . Returns an Scalar value
        'Saves detail errors to our error log
        Using connection As New SqlConnection(connString)

            Try
                ' 800 seconds, far above the 30-second SqlCommand default, so long-running queries
                ' are not cut off. The other command builders in this module use the same value.
                Dim command As New SqlCommand(Sqlquery, connection) With {
                                     .CommandType = CommandType.Text,
                                                .CommandTimeout = 800
                                            }

                If Not parameters Is Nothing Then
                    For Each param As SqlParameter In parameters
                        command.Parameters.Add(param)
                    Next
                End If
                connection.Open()
                Dim retValue = command.ExecuteScalar
                ' A SqlParameter can belong to only one command's collection at a time, so the
                ' parameters are detached after a successful call and the caller can attach the
                ' same objects to another command.
                If Not parameters Is Nothing Then
                    For Each param As SqlParameter In parameters
                        command.Parameters.Remove(param)
                    Next
                End If
                connection.Close()
                Return retValue
            Catch ex As Exception
                connection.Close()
                Throw New Exception("SQL Query failed:" & Sqlquery, ex)
            Finally

                ' Finally runs after the Return and after the throw, so the connection is closed
                ' on every path before Using disposes it.
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
            End Try

        End Using
    End Function
    ''' <summary>
    ''' Same as the parameterized overload, with the Sqlquery text run as given.
    ''' </summary>
    Public Function ExecuteSqlScalar(ByVal connString As String, ByVal Sqlquery As String) As String
        'Runs any SQL Command. Returns an Scalar value
        'Saves detail errors to our error log
        Using connection As New SqlConnection(connString)

            Try
                Dim command As New SqlCommand(Sqlquery, connection) With {
                                     .CommandType = CommandType.Text,
                                                .CommandTimeout = 800
                                            }

                connection.Open()
                Dim retValue = command.ExecuteScalar
                connection.Close()
                Return retValue
            Catch ex As Exception
                Throw New Exception("SQL Query failed:" & Sqlquery, ex)
            Finally

                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
            End Try

        End Using
    End Function
    ''' <summary>
    ''' Returns the rows-affected count. A failure while opening or executing is logged twice, once
    ''' by the inner catch and once by the outer one. It then leaves as a new Exception carrying the
    ''' query text, with the original as inner exception.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal connString As String, ByVal Sqlquery As String, ByVal parameters As List(Of SqlParameter)) As Integer
        'runs a sql command passing parameters. Returns a value of rows affected
        'Saves detail errors to our error log

        Try
            Using connection As New SqlConnection(connString)
                Using command As New SqlCommand(Sqlquery, connection) With {
                                    .CommandType = CommandType.Text,
                                    .CommandTimeout = 800
                                }
                    Try
                        If Not parameters Is Nothing Then
                            For Each param As SqlParameter In parameters
                                command.Parameters.Add(param)
                            Next
                        End If
                        connection.Open()
                        Return command.ExecuteNonQuery()

                    Catch ex As Exception
                        writeOutToLog(ex, False, Sqlquery)
                        Throw
                    Finally

                        ' Parameters are detached only when the connection had opened, which
                        ' covers the success path and any failure during execution.
                        If connection.State = ConnectionState.Open Then
                            If Not parameters Is Nothing Then
                                For Each param As SqlParameter In parameters
                                    command.Parameters.Remove(param)
                                Next
                            End If
                            connection.Close()
                            connection.Dispose()
                        End If
                    End Try
                End Using

            End Using
        Catch ex As Exception
            writeOutToLog(ex, False, Sqlquery)

            Throw New Exception("SQL Query failed:" & Sqlquery, ex)
        End Try
    End Function

    ''' <summary>
    ''' Sqlquery is the procedure name, because CommandType is StoredProcedure. The call runs in a
    ''' local transaction that is committed only after ExecuteNonQuery succeeds, and rolled back
    ''' before the exception is rethrown. Returns the rows-affected count, which is -1 when the
    ''' procedure sets NOCOUNT on.
    ''' </summary>
    Public Function ExecuteStoredProcedure(ByVal connectionString As String, ByVal Sqlquery As String, ByVal parameters As List(Of SqlParameter)) As Integer
        'This SQL statement is a stored procedure
        Using connection As New SqlConnection(connectionString)

            Using command As New SqlCommand(Sqlquery, connection) With {
                .CommandType = CommandType.StoredProcedure,
                                .CommandTimeout = 800
            }

                connection.Open()

                Using transaction = connection.BeginTransaction
                    Try

                        If Not parameters Is Nothing Then
                            For Each param As SqlParameter In parameters
                                command.Parameters.Add(param)
                            Next
                        End If

                        ' SqlClient refuses to run a command on a connection with a pending local
                        ' transaction unless the command is enlisted in that transaction.
                        command.Transaction = transaction
                        Dim returnVal = command.ExecuteNonQuery()
                        transaction.Commit()
                        Return returnVal
                    Catch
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

    End Function
    ''' <summary>
    ''' Returns True when the copy finishes; otherwise it logs and rethrows, so callers never
    ''' receive False. No column mappings are set, so SqlBulkCopy pairs source and destination
    ''' columns by position. The DataTable's column order must therefore match strTableName's.
    ''' </summary>
    Public Function ImportBulkCopy(ByVal strPartnerDsn As String, ByVal strTableName As String, ByVal dt As DataTable) As Boolean
        Try
            Using lcon As New SqlConnection(strPartnerDsn)
                lcon.Open()
                Using s As SqlBulkCopy = New SqlBulkCopy(lcon)
                    ' Rows go to the server 4000 per batch. With default options and no
                    ' transaction, batches already written stay in the table if a later batch
                    ' fails.
                    s.BatchSize = 4000
                    s.DestinationTableName = strTableName
                    s.WriteToServer(dt)
                    s.Close()
                End Using
                lcon.Close()
            End Using
            Return True
        Catch ex As Exception
            writeOutToLog(ex, True, "SqlBulkCopy: " & strTableName)
            Throw
        End Try
    End Function
    ''' <summary>
    ''' True when master's sysdatabases has a row with that name. The name is sent as a parameter,
    ''' and Nothing is sent as an empty string. Failures are not caught and reach the caller.
    ''' </summary>
    Public Function CheckDatabaseExists(ByVal connString As String, dbname As String) As Boolean
        Dim SqlCheckDB As String = "select * from master.dbo.sysdatabases where name=@dbname"
        Dim lreturnVal As Boolean = False
        Using connection As New SqlConnection(connString)
            connection.Open()

            Using command = New SqlCommand(SqlCheckDB, connection)
                command.Parameters.AddWithValue("@dbname", If(dbname, ""))
                Using reader = command.ExecuteReader()
                    lreturnVal = reader.HasRows
                End Using
            End Using


        End Using
        Return lreturnVal
    End Function
    ''' <summary>
    ''' Runs sqlStr as given and returns True when it yields at least one row; the rows themselves
    ''' are not read. Exceptions propagate to the caller.
    ''' </summary>
    Public Function CheckIfExists(ByVal connString As String, ByVal sqlStr As String) As Boolean
        Dim strSql As String = sqlStr
        Dim lreturnVal As Boolean = False
        Using connection As New SqlConnection(connString)
            connection.Open()

            Using command = New SqlCommand(strSql, connection)

                Using reader = command.ExecuteReader()
                    lreturnVal = reader.HasRows

                End Using
            End Using

        End Using
        Return lreturnVal

    End Function


    ''' <summary>
    ''' On success returns the filled table, which is empty when the query matched nothing. On
    ''' failure it logs, then throws a new Exception with the SQL text and the original as inner
    ''' exception.
    ''' </summary>
    Public Function getDatabaseRecordsSQL(ByVal connString As String, ByVal sqlStr As String) As DataTable
        'Acepts a string containing a SQL select statement and returns the records using a datatable
        Dim lDt As New DataTable
        Try
            Using lCn As New SqlConnection(connString)
            lCn.Open()

            Dim myAd As New SqlDataAdapter(sqlStr, lCn)
            ' Fill creates the table's columns from the result set, so the schema follows whatever
            ' the query selects.
            myAd.Fill(lDt)
            lCn.Close()
            lCn.Dispose()
            End Using

        Catch ex As Exception
            writeOutToLog(ex, False, sqlStr)
            Throw New Exception("SQL Failed: " & sqlStr, ex)
        End Try
        Return lDt

    End Function
    ''' <summary>
    ''' The connection is not opened here, because SqlDataAdapter.Fill opens a closed connection
    ''' itself and closes it again. Parameters stay attached to cmd after the call, so every caller
    ''' in this module builds a new list each time.
    ''' </summary>
    Friend Function getParameterizedRecordsSQL(ByVal connString As String, ByVal sqlStr As String, ByVal parameters As List(Of SqlParameter)) As DataTable
        'Runs a SQL select statement with parameters and returns the records using a datatable
        Dim lDt As New DataTable
        Try
            Using lCn As New SqlConnection(connString)
                Using cmd As New SqlCommand(sqlStr, lCn)
                    If Not parameters Is Nothing Then
                        For Each param As SqlParameter In parameters
                            cmd.Parameters.Add(param)
                        Next
                    End If
                    Using myAd As New SqlDataAdapter(cmd)
                        myAd.Fill(lDt)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            writeOutToLog(ex, False, sqlStr)
            Throw New Exception("SQL Failed: " & sqlStr, ex)
        End Try
        Return lDt
    End Function
    ''' <summary>
    ''' Runs whatever statement strSql holds, not only deletes; ExecuteReader still executes it.
    ''' Failures are logged and rethrown unchanged.
    ''' </summary>
    Public Sub DeleteSQLRecords(ByVal connstring As String, ByVal strSql As String)
        Try
            Using lcn As New SqlConnection(connstring)
            Dim cmd As SqlCommand = lcn.CreateCommand

            cmd.CommandText = strSql
            lcn.Open()
            cmd.ExecuteReader()
            lcn.Close()
            lcn.Dispose()
            End Using
        Catch Ex As Exception
            writeOutToLog(Ex, False, strSql)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Builds a SqlClient connection string by concatenation and leaves out database, user and
    ''' password when they are empty. Example: srv, 1433, db, u, p, False gives
    ''' Server=srv,1433;Database=db;Uid=u;Pwd=p;Connection Timeout=10;. With isTrusted the port is
    ''' dropped and Trusted_Connection=True; is added. With ForAzure the tail becomes
    ''' Encrypt=yes;TrustServerCertificate=no;Connection Timeout=20;.
    ''' </summary>
    Public Function BuildDSN(ByVal strServername As String, ByVal strport As String, ByVal strdbname As String, ByVal struser As String, ByVal strpword As String, ByVal ForAzure As Boolean, Optional isTrusted As Boolean = False) As String
        'assume all parameters are valid
        Dim strDSN As String
        If isTrusted Then
            strDSN = "Server=" & strServername & ";"
        Else
            strDSN = "Server=" & strServername & "," & strport & ";"
        End If

        If strdbname <> "" Then
            strDSN = strDSN & "Database=" & strdbname & ";"
        End If

        If struser <> "" Then
            strDSN = strDSN & "Uid=" & struser & ";"
        End If

        If strpword <> "" Then
            strDSN = strDSN & "Pwd=" & strpword & ";"
        End If

        If isTrusted Then
            strDSN = strDSN & "Trusted_Connection=True;"
        End If
        If ForAzure Then
            strDSN = strDSN & "Encrypt=yes;TrustServerCertificate=no;Connection Timeout=20;"
        Else
            strDSN = strDSN & "Connection Timeout=10;"
        End If

        ' For this one database name, the string built above is discarded and replaced by a fixed
        ' trusted connection to a local SQLExpress instance, and the swap is logged.
        If strdbname = "CloudGL_BIG" Then
            writeOutToLog("Override of SQL string requested-see line 354 in BUILDDSN of modSQLFunctions")
            strDSN = "Server=.\SQLExpress;Database=CloudGL_BIG;Trusted_Connection=True;Connection Timeout=10;"
        End If

        Return strDSN
    End Function
    ''' <summary>
    ''' Resolves a connection string from the SQLServers table on the license server. The exact
    ''' match on dsn name, server type, partner id and OEM type must give one row. Zero rows retries
    ''' with strDefaultDSN and strDefaultOEMTYPE, keeping server type and partner id, and throws -98
    ''' if that also finds nothing. Two or more rows on the first lookup throw -99. If the fallback
    ''' finds several rows, the first one is used.
    ''' </summary>
    Public Function getConnectionString(ByVal strDSN As String, ByVal strServertype As String, ByVal intpartnerid As Integer, ByVal strOEMType As String, Optional ByVal strDefaultDSN As String = "", Optional strDefaultOEMTYPE As String = "") As String


        Dim strSql As String = ""
        Dim strDestinationServer As String = ""
        Dim strPort As String = ""
        Dim strDbname As String = ""
        Dim strUser As String = ""
        Dim strPword As String = ""
        Dim lrequestedData As DataTable
        Dim strConnectString As String = ""
        Try

            strSql = "Select * from SQLServers where dsnname = @dsnname and ServerType = @ServerType and Partnerid = @Partnerid and OEMType = @OEMType"
            lrequestedData = getParameterizedRecordsSQL(License.strLicenseServerdsn, strSql, New List(Of SqlParameter) From {
                New SqlParameter("@dsnname", If(strDSN, "")),
                New SqlParameter("@ServerType", If(strServertype, "")),
                New SqlParameter("@Partnerid", intpartnerid),
                New SqlParameter("@OEMType", If(strOEMType, ""))})

            Select Case lrequestedData.Rows.Count
                Case 0
                    ''if at first you don't have success, try something else. 

                    strSql = "Select * from SQLServers where dsnname = @dsnname and ServerType = @ServerType and OEMType = @OEMType and Partnerid = @Partnerid"
                    lrequestedData = getParameterizedRecordsSQL(License.strLicenseServerdsn, strSql, New List(Of SqlParameter) From {
                        New SqlParameter("@dsnname", If(strDefaultDSN, "")),
                        New SqlParameter("@ServerType", If(strServertype, "")),
                        New SqlParameter("@OEMType", If(strDefaultOEMTYPE, "")),
                        New SqlParameter("@Partnerid", intpartnerid)})

                    If lrequestedData.Rows.Count = 0 Then
                        Throw New Exception("-98: Improper setup, NO server available, contact support.")
                    End If

                Case Is > 1

                    Throw New Exception("-99: Improper setup, more than one server available, contact support.")

                Case 1
                    'everthing is expected result
            End Select
            Security = New SecurityManagement()

            strDestinationServer = lrequestedData.Rows(0)("Servername").ToString
            strPort = lrequestedData.Rows(0)("port").ToString
            strDbname = lrequestedData.Rows(0)("DefaultDatabase").ToString
            strUser = lrequestedData.Rows(0)("username").ToString
            ' Only the pword column passes through DecryptData. The plain value goes straight into
            ' BuildDSN, while the log line below records only server and database.
            strPword = Security.DecryptData(lrequestedData.Rows(0)("pword").ToString)
            writeOutToLog("Server Destination:" & strDestinationServer & " DataBase: " & strDbname)
            If GlobalVars.IsLogging Then writeOutToLog("getDestinationDSN: " & strSql)
            ' ServerDestination is compared in upper case, so any casing of azure selects the
            ' encrypted Azure settings. isTrusted is False, so the port is included. Example: a
            ' row with srv, 1433, db and azure yields
            ' Server=srv,1433;Database=db;Uid=...;Pwd=...;Encrypt=yes;TrustServerCertificate=no;Connection
            ' Timeout=20;.
            strConnectString = BuildDSN(strDestinationServer, strPort, strDbname, strUser, strPword, UCase(lrequestedData.Rows(0)("ServerDestination").ToString) = "AZURE", False)

            getConnectionString = strConnectString

        Catch ex As Exception
            ' strSql holds whichever lookup ran last, so the log shows the fallback query when the
            ' first lookup found nothing.
            writeOutToLog(ex, False, strSql)
            Throw
        End Try


    End Function
    ''' <summary>
    ''' Case-insensitive: True, true or TRUE give 1, and anything else, including Nothing, gives 0.
    ''' No return type is declared, so callers receive an Object holding the number.
    ''' </summary>
    Public Function convertStringtoBit(ByVal strValue As String)

        If UCase(strValue) = "TRUE" Then
            convertStringtoBit = 1

        Else
            convertStringtoBit = 0
        End If

    End Function
    ''' <summary>
    ''' strServerDB has the form server$database and is split on $. For example, srv$db gives server
    ''' srv and database db, and any further $ parts are ignored. An empty value returns an empty
    ''' string without building anything. A value with no $ fails at strArray(1) and is logged and
    ''' rethrown. The AZURE test here is case-sensitive, unlike the one in getConnectionString, and
    ''' btrusted drops the port.
    ''' </summary>
    Public Function setDestinationDSN(ByVal strServerDB As String, ByVal strport As String, ByVal strUsername As String, ByVal strpword As String, ByVal strServerType As String, ByVal btrusted As Boolean) As Object

        '** wrapper program to set SQL Destination DSN
        '**********************************************


        Dim strArray() As String = strServerDB.Split(New Char() {"$"c})
        Dim strServer As String = ""
        Dim bisSQLAzure As Boolean = False
        Dim strDbname = ""
        Dim strDSN As String = ""

        If strServerDB = "" Then
            setDestinationDSN = strDSN
            Exit Function
        End If
        Try
            strServer = strArray(0)
            strDbname = strArray(1)
            If strServerType = "AZURE" Then
                bisSQLAzure = True
            End If
            strDSN = BuildDSN(strServer, strport, strDbname, strUsername, strpword, bisSQLAzure, btrusted)
            writeOutToLog("*** FB Warehouse *** ")
            writeOutToLog("Server  : " & strServer)
            writeOutToLog("Database: " & strDbname)

        Catch ex As Exception
            writeOutToLog(ex, True)
            Throw
        End Try
        setDestinationDSN = strDSN
    End Function

    ''' <summary>
    ''' Turns the integer result of Update_CompanyInformationinDestination into a message. 0 gives
    ''' an empty string, the four known codes give their texts, and any other code also gives an
    ''' empty string. An exception gives Fail. The company name from lcompanyinfo is passed in as
    ''' the file name.
    ''' </summary>
    Public Function UpdateCompanyInformationinDestination(ByVal strDestinationdsn As String, lcompanyinfo As PCCompanyInfo, Optional ByVal strModuleId As String = "2",
                                                     Optional ByVal strCustomerid As Integer = 0, Optional ByVal strPartnerId As Integer = 1) As String
        '**********************************************
        '*uses active fileguid to update 'active' datasource

        Dim lstr As String = ""
        Dim lint As Integer = 0
        Try

            lint = Update_CompanyInformationinDestination(strDestinationdsn, strModuleId, lcompanyinfo.ActiveFileGUID, lcompanyinfo.CompanyName, strCustomerid, strPartnerId, lcompanyinfo)

            If lint <> 0 Then
                Select Case lint
                    Case -1
                        lstr = "Unexpected result from FilesInUse"
                    Case -2
                        lstr = "Invalid ModuleId Found"
                    Case -3
                        lstr = "Error saving Company details"
                    Case -99
                        lstr = "Error updating Company information"
                End Select

            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
            Return "Fail"

        End Try
        Return lstr
    End Function
    ''' <summary>
    ''' Replaces the company row for strActiveFileGuid in the destination database. Returns 0 on
    ''' success, -1 when module 2 finds other than one FilesInUse row, -2 for an unknown module id,
    ''' -3 when module 16's save fails and -99 on any exception. The delete runs before the module
    ''' id is checked. So an unknown id returns -2, and modules 17 and C return 0, both with the old
    ''' row already removed.
    ''' </summary>
    Public Function Update_CompanyInformationinDestination(ByVal strDestinationdsn As String, Optional ByVal strModuleId As String = "2",
                                                           Optional ByVal strActiveFileGuid As String = "", Optional ByVal strFileName As String = "", Optional ByVal strCustomerid As Integer = 0,
                                                           Optional ByVal strPartnerId As Integer = 1, Optional lcompanyinfo As PCCompanyInfo = Nothing) As Integer
        'update company information in the REPOSITORY SQL database with detail of active file (in gateway.ACTIVEFILE.MDB)
        '*******************************************************************************************
        Dim lrequestedData As DataTable
        Dim strSql As String = ""
        Dim strSqlQBO As String = ""
        Try

            If strModuleId = "2" Then
                ''check data available in FilesinUse
                updateTmpTblFilesInUse("", "default")
                strSql = "Select * From tblFilesInUse where ActiveFileGUID = '" & getActiveGuid() & "'"
                lrequestedData = getDatabaseRecords(strSql, My.Settings.dsTmpFile)

                ' Exactly one row is required because the module 2 insert below copies its values
                ' from Rows(0).
                If lrequestedData.Rows.Count <> 1 Then
                    Return -1
                End If
            End If
            Using lcn As New SqlConnection(strDestinationdsn)
            Dim cmd As SqlCommand = lcn.CreateCommand
            strSql = "Delete from company where ActiveFileGUID = @ActiveFileGUID"
            cmd.CommandText = strSql
            cmd.Parameters.AddWithValue("@ActiveFileGUID", If(strActiveFileGuid, ""))
            lcn.Open()
            ' ExecuteReader runs the parameterized delete, and a GUID passed as Nothing is sent as
            ' an empty string.
            cmd.ExecuteReader()
            lcn.Close()
            lcn.Dispose()
            End Using
            Dim lUpdate As Boolean = True
            Select Case strModuleId
                Case "2"

                    ' Values come from the FilesInUse row, including that row's own
                    ' ActiveFileGUID, and GuidType is F. Every value except the literal passes
                    ' through ic.
                    strSql = "INSERT INTO [dbo].[company] ([ActiveFileGUID],[CompanyName] ,[QBClosingDate] ,[IsUsingAccountNumbers], [IsRequiringAccounts] ,[IsUsingClassTracking] ,[IsUsingAuditTrail]  ,[ReportBasis],[ReportType],[QBCountry],[QBCurrency],[GuidType])"
                    strSqlQBO = " values ('" & ic(lrequestedData.Rows(0)("ActiveFileGUID").ToString) & "','" & ic(lrequestedData.Rows(0)("CompanyName").ToString) & "','" &
                        ic(lrequestedData.Rows(0)("QBClosingDate").ToString) & "','" & ic(lrequestedData.Rows(0)("IsUsingAccountNumbers").ToString) & "','" & ic(lrequestedData.Rows(0)("IsRequiringAccounts").ToString) & "','" &
                        ic(lrequestedData.Rows(0)("IsUsingClassTracking").ToString) & "','" & ic(lrequestedData.Rows(0)("IsUsingAuditTrail").ToString) & "','" & ic(lrequestedData.Rows(0)("ReportBasis").ToString) & "','" &
                        ic(lrequestedData.Rows(0)("ReportType").ToString) & "','" & ic(lrequestedData.Rows(0)("QBCountry").ToString) & "','" & ic(lrequestedData.Rows(0)("QBCurrency").ToString) & "','" & "F')"
                Case "15"

                    ' Modules 15 and 22 store only the GUID parameter and strFileName as the
                    ' company name, with GuidType Q and P respectively.
                    strSql = "INSERT INTO [dbo].[company] ([ActiveFileGUID], CompanyName,GuidType) "
                    strSqlQBO = " values (@ActiveFileGUID,'" & ic(strFileName) & "','" & "Q')"
                Case "16"
                    lUpdate = False

                    ' Module 16 skips the shared insert and hands the whole save to QBODAL with
                    ' mode U. A False result returns -3.
                    Dim lqboDal As New QBODAL
                    If lqboDal.SaveCompanyDetails(strDestinationdsn, strModuleId, lcompanyinfo, strCustomerid, strPartnerId, strActiveFileGuid, "U") = False Then
                        Return -3
                    End If
                Case "17", "C"

                    'no other table to update 
                Case "22"
                    strSql = "INSERT INTO [dbo].[company] ([ActiveFileGUID], CompanyName,GuidType) "
                    strSqlQBO = " values (@ActiveFileGUID,'" & ic(strFileName) & "','" & "P')"
                Case Else
                    Return -2

            End Select
            If lUpdate = True Then
                Using lcn1 As New SqlConnection(strDestinationdsn)
                Dim cmd1 As SqlCommand = lcn1.CreateCommand
                ' The statement is the INSERT column list followed by the values part.
                ' @ActiveFileGUID is supplied even for module 2, whose text does not reference it.
                strSql = strSql & strSqlQBO
                cmd1.CommandText = strSql
                cmd1.Parameters.AddWithValue("@ActiveFileGUID", If(strActiveFileGuid, ""))
                lcn1.Open()
                cmd1.ExecuteReader()
                lcn1.Close()
                lcn1.Dispose()
                End Using
            End If
            ' Lets the window process pending messages after the database work and before
            ' returning.
            Application.DoEvents()
            Return 0
        Catch ex As Exception
            writeOutToLog(ex, True, strSql & strSqlQBO)
            Return -99
        End Try
    End Function
    ''' <summary>
    ''' Returns company rows ordered by name, or Nothing when anything fails, because lCo is
    ''' assigned only by a successful fetch. A partner machine sees all companies. Otherwise
    ''' GetAuthorizedGUIDS must return either an empty string or a where clause. Any strGuidType
    ''' other than A then adds a GuidType filter joined with where or and.
    ''' </summary>
    Public Function getCompanyList(ByVal strRepositoryConnection As String, ByVal iCustomerid As Integer, Optional ByVal strGuidType As String = "A", Optional iConsultantId As Integer = 0) As DataTable
        Dim lCo As DataTable = Nothing
        Dim strSql As String = ""
        Dim lguids As String = ""
        Try

            If License.isPartner(License.MachineGUID) = True Then

                lguids = ""

            ElseIf License.isConsultant(iCustomerid) = True Then

                lguids = GetAuthorizedGUIDS(iConsultantId, "SERVER")
                ' UCase applies to the whole fragment, so any literal values inside it are
                ' upper-cased along with the SOURCEPK column name.
                lguids = Replace(UCase(lguids), UCase("SOURCEPK"), "ActiveFileGUID")
            Else
                lguids = GetAuthorizedGUIDS(0, "SERVER")
                lguids = Replace(UCase(lguids), UCase("SOURCEPK"), "ActiveFileGUID")
            End If

            ' Example: a partner machine with strGuidType Q gives SELECT * from company  where
            ' GuidType = @GuidType order by companyname. A leaves the filter out, although
            ' @GuidType is still supplied.
            If strGuidType <> "A" Then 'nothing sent, get me all companies
                If lguids = "" Then
                    lguids = " where GuidType = @GuidType"
                Else
                    lguids = lguids & " and GuidType = @GuidType"
                End If
            End If

            strSql = "SELECT * from company " & lguids & " order by companyname"
            lCo = getParameterizedRecordsSQL(strRepositoryConnection, strSql, New List(Of SqlParameter) From {
                New SqlParameter("@GuidType", If(strGuidType, ""))})

            Return lCo
        Catch ex As Exception
            writeOutToLog(ex, True, strSql)
            Return lCo
        End Try
    End Function
    ''' <summary>
    ''' Copies every RollupDef row from connString into the local SQLRollupDef table, one INSERT per
    ''' row, advancing the progress form as it goes. The remote read runs before the local delete,
    ''' so a failed read leaves SQLRollupDef as it was. An exception during the inserts keeps the
    ''' rows inserted so far. Returns False on success and True on failure, logging the last INSERT
    ''' built.
    ''' </summary>
    Public Function LoadVistaRollupDefFromSQL(ByVal connString As String, ByRef lMultistepStatus As frmMultiStepStatus) As Boolean
        Dim strSql As String = "Select * from RollupDef"
        Dim strSqlinsert As String
        Dim iCurrentrecordnumber As Integer = 0
        Try

            Dim lrequestedData = getDatabaseRecordsSQL(connString, strSql)

            ExecuteSqlinTempDB("Delete from SQLRollupDef", "default")
            lMultistepStatus.MyProgressBar.Minimum = 0
            ' The bar runs from 0 to the row count in steps of 1, so one PerformStep per row
            ' reaches Maximum after the last row.
            lMultistepStatus.CurrentRecordNumber.Text = 0
            lMultistepStatus.MyProgressBar.Step = 1
            lMultistepStatus.MyProgressBar.Maximum = lrequestedData.Rows.Count
            lMultistepStatus.lblMaximumRecord.Text = lrequestedData.Rows.Count
            lMultistepStatus.MyProgressBar.Value = 0
            lMultistepStatus.Refresh()

            For Each rpt In lrequestedData.Rows
                ' ModelVersion and Active are written without ic, unlike the other values.
                strSqlinsert = "  insert into SQLRollupDef ([ModelName], [ModelVersion], [Standardpk], [StandardName], [Modelfilter], [DatalinkAccount], [StandardRollup1], [StandardRollup2], [StandardRollup3], [Active]) " &
                                              " values('" & ic(rpt("modelName").ToString) & "','" & rpt("ModelVersion").ToString & "','" & ic(rpt("Standardpk").ToString) &
                                              "','" & ic(rpt("StandardName").ToString) & "','" & ic(rpt("Modelfilter").ToString) & "','" & ic(rpt("DatalinkAccount").ToString) &
                                              "','" & ic(rpt("StandardRollup1").ToString) & "','" & ic(rpt("StandardRollup2").ToString) & "','" & ic(rpt("StandardRollup3").ToString) & "','" & rpt("Active").ToString & "')"
                ExecuteSqlinTempDB(strSqlinsert, "default")

                iCurrentrecordnumber = iCurrentrecordnumber + 1
                lMultistepStatus.MyProgressBar.PerformStep()
                lMultistepStatus.CurrentRecordNumber.Text = iCurrentrecordnumber
                lMultistepStatus.Refresh()
                Application.DoEvents()

            Next rpt
            Return False


        Catch ex As Exception
            writeOutToLog(ex, True, strSqlinsert)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Same pattern as LoadVistaRollupDefFromSQL for mappingdata rows whose sourcepk equals
    ''' strguid. An empty result throws after SQLmappingdata has already been cleared, so the local
    ''' table is left empty and True is returned.
    ''' </summary>
    Public Function LoadVistaMappingdatafromSQL(ByVal connString As String, strguid As String, ByRef lMultistepStatus As frmMultiStepStatus) As Boolean
        Dim strSql As String = "Select * from mappingdata where sourcepk = @sourcepk"
        Dim strSqlinsert As String
        Dim iCurrentrecordnumber As Integer = 0
        Try

            Dim lrequestedData = getParameterizedRecordsSQL(connString, strSql, New List(Of SqlParameter) From {
                New SqlParameter("@sourcepk", If(strguid, ""))})

            ExecuteSqlinTempDB("Delete from SQLmappingdata", "default")
            lMultistepStatus.MyProgressBar.Minimum = 0
            lMultistepStatus.CurrentRecordNumber.Text = 0
            lMultistepStatus.MyProgressBar.Step = 1
            lMultistepStatus.MyProgressBar.Maximum = lrequestedData.Rows.Count
            lMultistepStatus.lblMaximumRecord.Text = lrequestedData.Rows.Count

            If lrequestedData.Rows.Count <> 0 Then
                lMultistepStatus.MyProgressBar.Value = 1
            Else
                Throw New Exception("No mapping data available to load")
            End If
            lMultistepStatus.Refresh()

            For Each rpt In lrequestedData.Rows
                strSqlinsert = "  insert into SQLmappingdata ([ModelName], [ModelVersion], [SourceName], [Sourcepk], [Standardpk], [Rowpk]) " &
                                              " values('" & ic(rpt("modelName").ToString) & "','" & rpt("ModelVersion").ToString & "','" & ic(rpt("SourceName").ToString) &
                                              "','" & ic(rpt("Sourcepk").ToString) & "','" & ic(rpt("Standardpk").ToString) & "','" & ic(rpt("Rowpk").ToString) & "')"
                ExecuteSqlinTempDB(strSqlinsert, "default")

                iCurrentrecordnumber = iCurrentrecordnumber + 1
                lMultistepStatus.MyProgressBar.PerformStep()
                lMultistepStatus.CurrentRecordNumber.Text = iCurrentrecordnumber
                lMultistepStatus.Refresh()
                Application.DoEvents()

            Next rpt
            ' Two derived keys are filled after loading. Sourcepk S1 and Rowpk 7 give SourceRowPK
            ' S1^7, and modelName Base with ModelVersion 3 gives ModelNameVersion Base~3.
            strSqlinsert = "update sqlMappingdata set SourceRowPK = Sourcepk + '^' + Rowpk"
            ExecuteSqlinTempDB(strSqlinsert, "default")

            strSqlinsert = "update sqlMappingdata set ModelNameVersion = modelName + '~' + cast(ModelVersion as varchar(4))"
            ExecuteSqlinTempDB(strSqlinsert, "default")
            Return False


        Catch ex As Exception
            writeOutToLog(ex, True, strSqlinsert)
            Return True
        End Try

    End Function
    ''' <summary>
    ''' Same pattern for the ChartofAccounts rows of one file GUID. Unlike the mapping loader, an
    ''' empty result is not an error: the table is cleared, the pk update touches nothing and False
    ''' is returned.
    ''' </summary>
    Public Function LoadVistaChartofAccountsFromSQL(ByVal connString As String, strGuid As String, ByRef lMultistepStatus As frmMultiStepStatus) As Boolean
        Dim strSql As String = "Select * from ChartofAccounts where activeFileguid = @activeFileguid"
        Dim strSqlinsert As String
        Dim iCurrentrecordnumber As Integer = 0
        Try

            Dim lrequestedData = getParameterizedRecordsSQL(connString, strSql, New List(Of SqlParameter) From {
                New SqlParameter("@activeFileguid", If(strGuid, ""))})

            ExecuteSqlinTempDB("Delete from SQLChartofAccounts", "default")
            lMultistepStatus.MyProgressBar.Minimum = 0
            lMultistepStatus.CurrentRecordNumber.Text = 0
            lMultistepStatus.MyProgressBar.Step = 1
            lMultistepStatus.MyProgressBar.Maximum = lrequestedData.Rows.Count
            lMultistepStatus.lblMaximumRecord.Text = lrequestedData.Rows.Count
            lMultistepStatus.MyProgressBar.Value = If(lrequestedData.Rows.Count > 0, 1, 0)
            lMultistepStatus.Refresh()

            For Each rpt In lrequestedData.Rows
                strSqlinsert = "  insert into SQLChartofAccounts ([ActiveFileGUID], [AccountListID],  [AccountNumber], [AccountName], " &
                                                                " [AccountType], [FullName], [SubLevel], [Descr], [Balance], [Balance_asofdate], 
                                                                [LastUpdated], [Active], [ParentRefListId], [EditSequence],[DateTimeModified]) " &
                                              " values('" & ic(rpt("ActiveFileGUID").ToString) &
                                              "','" & ic(rpt("AccountListID").ToString) &
                                              "','" & ic(rpt("AccountNumber").ToString) &
                                              "','" & ic(rpt("AccountName").ToString) &
                                              "','" & ic(rpt("AccountType").ToString) &
                                              "','" & ic(rpt("FullName").ToString) &
                                              "','" & ic(rpt("SubLevel").ToString) &
                                              "','" & ic(rpt("Descr").ToString) &
                                              "','" & ic(rpt("Balance").ToString) &
                                              "','" & ic(rpt("Balance_asofdate").ToString) &
                                              "','" & ic(rpt("LastUpdated").ToString) &
                                              "','" & rpt("Active").ToString &
                                              "','" & ic(rpt("ParentRefListId").ToString) &
                                              "','" & ic(rpt("EditSequence").ToString) &
                                              "','" & ic(rpt("DateTimeModified").ToString) & "')"
                ExecuteSqlinTempDB(strSqlinsert, "default")

                iCurrentrecordnumber = iCurrentrecordnumber + 1
                lMultistepStatus.MyProgressBar.PerformStep()
                lMultistepStatus.CurrentRecordNumber.Text = iCurrentrecordnumber
                lMultistepStatus.Refresh()
                Application.DoEvents()

            Next rpt
            ' pk joins the trimmed GUID and account list id with ^, so a padded G1 and 80000001
            ' give G1^80000001.
            strSql = "Update SQLChartofAccounts set pk = rtrim(ltrim(activefileguid)) + '^' + rtrim(ltrim(accountlistid))"
            ExecuteSqlinTempDB(strSql, "default")


            Return False


        Catch ex As Exception
            writeOutToLog(ex, True, strSqlinsert)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Replaces the destination Accounts rows for strGuid with the rows of the local
    ''' v_SQLChartofAccounts view. The bulk copy pairs columns by position, so the order of this
    ''' select list must match the Accounts table. The delete is keyed by strGuid, while the copied
    ''' rows carry whatever ActiveFileGUID the view returns. An empty view returns True without
    ''' deleting anything, and False means success.
    ''' </summary>
    Public Function LoadSQLAccountsFromVista(ByVal strDestinationdsn As String, strGuid As String, ByRef lMultistepStatus As frmMultiStepStatus) As Boolean
        Dim strSql As String = "Select 
                                        pk,
                                        Model,
                                        ActiveFileGUID,
                                        AccountListID,
                                        PostingType,
                                        AccountNumber,
                                        AccountName,
                                        AccountType,
                                        FullName,
                                        Descr,
                                        cast(LastUpdated as datetime) as LastUpdated,
                                        Active,
                                        [AccountGrouping-A],
                                        [AccountGrouping-B],
                                        [AccountGrouping-C],
                                        [AccountGrouping-D],
                                        [AccountGroupA-sort],
                                        [AccountGroupB-sort],
                                        [AccountGroupC-sort],
                                        [AccountGroupD-sort],
                                        Parentpk,                                        
                                        Standardpk,
                                        [Standard Name of category],
                                        statement as modelfilter,
                                        [Alternate mapping],
                                        standardRollup1,
                                        standardRollup2,
                                        standardRollup3 from v_SQLChartofAccounts"

        Dim strsqlinsert As String = ""
        Dim ds As DataTable

        Try
            ds = getDatabaseRecords(strSql, My.Settings.dsTmpFile)
            If ds.Rows.Count > 0 Then
                ' strsqlinsert holds a stage label, not SQL, so the log names the step that
                ' failed.
                strsqlinsert = "Delete from SQL Accounts"
                ExecuteNonQuerySql_inMSSQL("Delete from accounts where activeFileGuid = '" & ic(strGuid) & "'", strDestinationdsn, True)
                strsqlinsert = "Loading Sql Accounts"
                If ImportBulkCopy(strDestinationdsn, "Accounts", ds) = True Then
                    Return False
                Else
                    Return True
                End If


            Else

                Return True
            End If


        Catch ex As Exception
            writeOutToLog(ex, True, strsqlinsert)
            Return True
        End Try

    End Function
    ''' <summary>
    ''' Writes one Balance_Sheet row per view row for the as-of date and replaces any rows already
    ''' stored for that GUID and date; rows for other dates stay. The GUID is taken from the first
    ''' row. An empty view returns True with nothing deleted.
    ''' </summary>
    Public Function LoadSQLBalanceSheetsFromVista(ByVal connString As String, strAsOfDate As String) As Boolean
        Dim strsqlinsert As String
        Dim strSql As String = "Select * from v_SQLChartofAccounts"
        Dim ds As DataTable

        Try
            ds = getDatabaseRecords(strSql, My.Settings.dsTmpFile)
            If ds.Rows.Count > 0 Then 'Insert statement
                ' CDate parses strAsOfDate under the current culture, and the result is written as
                ' yyyy-MM-dd, so the SQL text does not depend on culture. LastUpdated gets today's
                ' date in the same format.
                Dim bAsOfDate = CDate(strAsOfDate)
                Dim bbAsOfDate = bAsOfDate.ToString("yyyy-MM-dd")
                Dim lActiveGuid = ds.Rows(0)("ActiveFileGuid").ToString
                Dim dToday As String = Today.ToString("yyyy-MM-dd")
                ExecuteNonQuerySql_inMSSQL("Delete from Balance_Sheet where activeFileGuid = '" & ic(lActiveGuid) & "' and balance_asofdate = '" & bbAsOfDate & "'", connString, True)
                For Each loPalette In ds.Rows
                    strsqlinsert = "  insert into Balance_Sheet ( [ActiveFileGUID], [AccountListID], [Balance_asofdate], [balance], [LastUpdated] ) " &
                    " values('" & ic(loPalette("ActiveFileGUID").ToString) & "','" & ic(loPalette("AccountListID")).ToString & "','" & bbAsOfDate & "','" & ic(loPalette("balance").ToString) & "','" & dToday & "')"
                    ExecuteNonQuerySql_inMSSQL(strsqlinsert, connString, True)
                Next loPalette
                Return False
            Else

                Return True
            End If
        Catch ex As Exception
            writeOutToLog(ex, True, strsqlinsert)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Uploads the whole file as bytes into tblErrors in the partner's error repository, with the
    ''' error message and machine details. Company and machine names come from the license server
    ''' only when exactly one client license row matches this machine's GUID; otherwise both are
    ''' sent empty. Returns False on success and True on any failure, such as a missing file, after
    ''' logging.
    ''' </summary>
    Public Function SaveErrorFileToSQL(ByVal strFile As String,
                                               ByVal strErrorMsg As String, lpartnerettings As PartnerSettings) As Boolean
        Dim strSql As String
        Dim ds As DataTable
        Dim lcompanyname As String = ""
        Dim lmachineName As String = ""
        Dim lMachineGUID As String
        Dim iPartnerId As Integer

        strSql = "Select c.companyname, cl.QBCompanyName_machinename as machineName from [tblCustomerLicenses] cl 
                                          left join tblCustomers c on c.customerid = cl.Customerid 
                                            where cl.licenseGuid = @licenseGuid and cl.GUIDType = 'C'"

        Try
            lMachineGUID = License.MachineGUID
            iPartnerId = GetSysParm("iPartnerId", "MACHINE", "", False)
            ds = getParameterizedRecordsSQL(License.strLicenseServerdsn, strSql, New List(Of SqlParameter) From {
                New SqlParameter("@licenseGuid", If(lMachineGUID, ""))})
            If ds.Rows.Count = 1 Then
                lcompanyname = ds.Rows(0)("Companyname")
                lmachineName = ds.Rows(0)("MachineName")
            End If
            ' ReadAllBytes loads the whole file into memory before the connection opens.
            Dim bytes() As Byte = File.ReadAllBytes(strFile)

            Using sqlConn As New SqlConnection(lpartnerettings.errRepositoryConnectionString)

            sqlConn.Open()
            Dim Command As SqlCommand
            strSql = "insert into tblErrors(MachineGuid,errorlogdate,errorMsg,FileName,SentFiles,CompanyName,MachineName,Product)" &
                        "values(@MachineGuid,@errorlogdate,@errorMsg, @FileName,@SentFiles,@CompanyName,@MachineName, @Product)"
            Command = New SqlCommand(strSql, sqlConn)
            ' DbType is set after each AddWithValue, so the parameter types do not depend on
            ' inference. Only the file name, without its folder, is stored, and SentFiles is sent
            ' as binary.
            Command.Parameters.AddWithValue("@MachineGuid", lMachineGUID).DbType = DbType.String
            Command.Parameters.AddWithValue("@errorlogdate", Now()).DbType = DbType.DateTime
            Command.Parameters.AddWithValue("@errorMsg", strErrorMsg).DbType = DbType.String
            Command.Parameters.AddWithValue("@FileName", Path.GetFileName(strFile)).DbType = DbType.String
            Command.Parameters.AddWithValue("@SentFiles", bytes).DbType = DbType.Binary
            Command.Parameters.AddWithValue("@CompanyName", lcompanyname).DbType = DbType.String
            Command.Parameters.AddWithValue("@MachineName", lmachineName).DbType = DbType.String
            Command.Parameters.AddWithValue("@Product", "ElveNix").DbType = DbType.String
            Command.ExecuteNonQuery()
            sqlConn.Close()
            End Using
            Return False
        Catch ex As Exception
            writeOutToLog(ex, True, "Unable To send files at this time")

            Return True
        End Try

    End Function
    ''' <summary>
    ''' Replaces one model version's rollupdef rows in the repository with the rows of dt. The model
    ''' name comes from the first row. The version is iversion, or the first row's Modelversion when
    ''' iversion is 0, and that one version is written on every inserted row. Example: iversion 0
    ''' with Modelversion 3 in row 0 deletes and reinserts version 3. An empty dt fails at Rows(0)
    ''' and returns -99, and success returns 0.
    ''' </summary>
    Public Function saveRdeftoSqlServerFromLocal(ByVal dt As DataTable, ByVal strCYTEZARepositoryConnectionString As String, Optional ByVal iversion As Integer = 0) As Integer
        Dim strSql As String = ""
        Dim strIversion As String
        Try

            If iversion = 0 Then
                ''valid numbers can't be 0
                strIversion = dt.Rows(0)("Modelversion").ToString
            Else
                strIversion = iversion.ToString
            End If
            ' strSql is reused here to hold the model name for the delete below.
            strSql = ic(dt.Rows(0)("Modelname").ToString)
            '''then rebuild from scratch - only true for baseline models.

            ExecuteNonQuerySql_inMSSQL("Delete from rollupdef where modelname = '" & strSql & "' and modelversion = '" & ic(strIversion) & "'", strCYTEZARepositoryConnectionString, True)

            For Each lRow In dt.Rows
                ' Columns are renamed on the way in: Alternatemapping fills DatalinkAccount,
                ' standard-rollup-1 to 3 fill StandardRollup1 to 3, and ActiveFlag fills Active.
                ExecuteNonQuerySql_inMSSQL("Insert into rollupdef " &
                                            "([ModelName] ,[ModelVersion] ,[Standardpk] ,[StandardName] ,[Modelfilter]," &
                                            "[DatalinkAccount] ,[StandardRollup1] ,[StandardRollup2] ,[StandardRollup3] ,[Active]) " &
                                            "Values('" & ic(lRow("ModelName").ToString) & "','" & ic(strIversion) & "','" & ic(lRow("standardpk").ToString) & "','" & ic(lRow("StandardName").ToString) & "','" & ic(lRow("Modelfilter").ToString) & "','" & ic(lRow("Alternatemapping").ToString) & "','" & ic(lRow("standard-rollup-1").ToString) & "','" & ic(lRow("standard-rollup-2").ToString) & "','" & ic(lRow("standard-rollup-3").ToString) & "','" & ic(lRow("ActiveFlag").ToString) & "')", strCYTEZARepositoryConnectionString, True)
            Next
            Return 0
        Catch ex As Exception
            writeOutToLog(ex, True)
            Return -99

        End Try
    End Function
    ''' <summary>
    ''' Returns the reportbasis of the single Company row for the GUID, or an empty string when
    ''' there is no row or more than one. On failure it returns -1, which the String return type
    ''' turns into the text -1.
    ''' </summary>
    Public Function getReportBasis(ByVal strActiveFileGuid As String, ByVal strPartnerGLXdbConnectionString As String) As String

        Dim strReportBasis As String = ""
        Try
            Dim lrequestedData As DataTable = getParameterizedRecordsSQL(strPartnerGLXdbConnectionString, "select reportbasis from Company where activeFileGuid = @activeFileGuid", New List(Of SqlParameter) From {
                New SqlParameter("@activeFileGuid", If(strActiveFileGuid, ""))})
            If lrequestedData.Rows.Count = 1 Then
                strReportBasis = lrequestedData.Rows(0)("reportbasis").ToString
            Else
                strReportBasis = ""
            End If
            Return strReportBasis

        Catch ex As Exception
            writeOutToLog(ex, True, "Unable To determine Reporting Basis")
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Replaces this file's ChartOfAccounts rows with the local tblAccounts. Returns True on
    ''' failure. The check compares row counts only, not balances.
    ''' </summary>
    Public Function Update_UsersCOA(ByVal lPartnerSettings As PartnerSettings, ByVal lMultistepStatus As frmMultiStepStatus) As Boolean
        Dim strDestinationConnectionString As String = lPartnerSettings.glxRepositoryConnectionString

        Dim sqllocThere As String = ""

        Dim strsql As String = ""
        Dim actualData As DataTable

        Try

            lMultistepStatus.MyProgressBar.Minimum = 0
            lMultistepStatus.lblDataType.Text = "Updating your accounts...."
            lMultistepStatus.lblDataType.Visible = True
            lMultistepStatus.MyProgressBar.Value = 1
            ' The cancel button is hidden for this stage.
            lMultistepStatus.btnCancel.Visible = False
            lMultistepStatus.Refresh()

            sqllocThere = "Delete from Sql ChartOfAccounts"
            Dim sqlConn As SqlConnection = New SqlConnection(strDestinationConnectionString)
            Dim sqlComm As SqlCommand = sqlConn.CreateCommand()
            ' The delete runs before the local read and the bulk copy, so a failure in either
            ' leaves this file with no ChartOfAccounts rows in the repository.
            strsql = "Delete from ChartOfAccounts where ActiveFileGUID = @ActiveFileGUID"
            sqlComm.CommandText = strsql
            ' getActiveGuid supplies the file whose rows are replaced, and the count check later
            ' uses the same GUID.
            sqlComm.Parameters.AddWithValue("@ActiveFileGUID", If(getActiveGuid(), ""))
            sqlConn.Open()
            Cursor.Current = Cursors.WaitCursor
            Dim myDataReader As SqlDataReader = sqlComm.ExecuteReader()

            sqlConn.Close()
            sqlConn.Dispose()

            ' Null account names are sent as empty strings, and FullName is always sent empty.
            strsql = "Select ActiveFileGUID , 
                            AccountListID , 
                            AccountNumber ,                             
                            case when AccountName is null then '' else AccountName end as AccountName,
                            AccountType,
                            '' as FullName,
                            Sublevel ,
                            Descr ,
                            Balance, 
                            Balance_asofdate , '" & Now() & "', 
                            Active ,
                            ParentRefListId  ,
                            EditSequence , 
                            TimeModified From tblAccounts"

            ' Now() is placed in the SQL text as an unnamed literal in the eleventh position,
            ' formatted by the current culture. Because the bulk copy pairs columns by position,
            ' it fills whichever column is eleventh in ChartOfAccounts, and the whole list must
            ' follow that table's order.
            actualData = getDatabaseRecords(strsql, My.Settings.dsTmpFile)

            sqllocThere = "Loading Sql ChartOfAccounts"
            Dim sqlres As Boolean = ImportBulkCopy(strDestinationConnectionString, "ChartOfAccounts", actualData)

            If sqlres = True Then
                sqllocThere = "Validating ChartOfAccounts Load"
                Dim scntSql As String = "Select count(*) as cnt from chartofaccounts where activeFileGuid = '" & getActiveGuid() & "'"
                Dim srecCnt As DataTable = getDatabaseRecordsSQL(strDestinationConnectionString, scntSql)
                ' A mismatch is logged with both counts. For example, 120 local rows against 118
                ' in SQL returns True.
                If srecCnt.Rows(0)("Cnt") <> actualData.Rows.Count Then
                    writeOutToLog("ChartOfAccounts out of balance: Vista Count = " & actualData.Rows.Count & " SQL Count = " & srecCnt.Rows(0)("Cnt"))
                    Return True
                End If
            Else
                Return True
            End If


            Return False

        Catch ex As Exception
            writeOutToLog(ex, True, sqllocThere)
            Return True

        Finally
            ' Runs on every exit, including the early returns, so the wait cursor set before the
            ' delete is cleared.
            Cursor.Current = Cursors.Arrow
        End Try

    End Function
    ''' <summary>
    ''' Pushes one date chunk of GL rows of strSource (QBD, SAGE) through GeneralLedger_upload and
    ''' the transform procedure. Returns True on failure. A chunk with no local rows in range returns False
    ''' and leaves the repository rows for that range as they were.
    ''' </summary>
    Public Function Update_GeneralLedger(ByVal lPartnerSettings As PartnerSettings, ByVal strSource As String, ByVal sdt As Date, ByVal edt As Date) As Boolean
        Dim strDestinationConnectionString As String = lPartnerSettings.glxRepositoryConnectionString
        Dim strMethodname As String = ""
        Dim iresult As Integer = 0
        Dim strsql As String = ""
        ' Each row is stamped with the active GUID as a literal first column, and the other
        ' columns are aliased toward GeneralLedger_upload. With positional bulk copy, the order of
        ' this list is what must match the upload table.
        Dim sqlGets As String = "Select '" & getActiveGuid() & "' as ActiveFileGuid, TxnID as TransactionId,
                                       AccountListId as Accountpk,
                                       TxnType,
                                       TxnDate as TransactionDate,
                                       RefNumber as ReferenceNumber,
                                       Name,
                                       Class,
                                       Amount,
                                       Item,
                                       Memo,
                                       ModifiedTime,
                                       LastModifiedby,
                                       TxnNumber from tblCurrentGLData"

        ' The checksum counts only rows dated between sdt and edt, while sqlGets has no date
        ' filter.
        Dim sqlCheck As String = "Select count(*) as cnt, sum(amount) as checkSum from tblCurrentGLData where  TxnDate between '" & sdt & "' and '" & edt & "'"
        Dim dtcheckresults As DataTable
        Dim sqlres As Boolean


        Dim dtResults As DataTable

        Dim checksum As Double = 0

        Try

            ' No row, or a zero count in the range, returns False before the repository is
            ' touched. Otherwise checksum keeps the local amount total for the final comparison.
            ' The dates in sqlCheck are inserted as text in their default string form.
            dtcheckresults = getDatabaseRecords(sqlCheck, My.Settings.dsTmpFile)
            If dtcheckresults.Rows.Count <> 0 Then
                If dtcheckresults.Rows(0)("cnt") <> 0 Then
                    checksum = dtcheckresults.Rows(0)("checkSum")
                Else
                    Return False
                End If
            Else
                Return False

            End If


            strMethodname = "Extracting from Local GL Table"

            dtResults = getDatabaseRecords(sqlGets, My.Settings.dsTmpFile)
            If dtResults.Rows.Count = 0 Then
                Return False
            End If

            Cursor.Current = Cursors.WaitCursor


            strMethodname = "Deleting from SQL GL"
            Dim sqlConn As SqlConnection = New SqlConnection(strDestinationConnectionString)
            Dim sqlComm As SqlCommand = sqlConn.CreateCommand()
            ' Clears the upload table for this file and range first, so a retried chunk does
            ' not add duplicate rows.
            strsql = "Delete from GeneralLedger_upload where ActiveFileGUID = @ActiveFileGUID And [TransactionDate] between @StartDate and @EndDate"
            sqlComm.CommandText = strsql
            sqlComm.Parameters.AddWithValue("@ActiveFileGUID", If(getActiveGuid(), ""))
            ' The range bounds are sent as strings from CStr, so SQL Server converts them to dates
            ' under its own language settings.
            sqlComm.Parameters.AddWithValue("@StartDate", CStr(sdt))
            sqlComm.Parameters.AddWithValue("@EndDate", CStr(edt))
            sqlConn.Open()
            Dim myDataReader As SqlDataReader = sqlComm.ExecuteReader()
            sqlConn.Close()
            sqlConn.Dispose()

            Cursor.Current = Cursors.Arrow


            strMethodname = "Loading Sql General Ledger"
            ' ImportBulkCopy returns True or throws, so a failed copy is handled by the catch
            ' below.
            sqlres = ImportBulkCopy(strDestinationConnectionString, "GeneralLedger_upload", dtResults)

            If sqlres = True Then
                ' The GUID for the procedure is read back from the first extracted row, which
                ' carries the getActiveGuid value stamped in sqlGets.
                Dim strActiveFileguid As String = dtResults.Rows(0)("Activefileguid").ToString

                Dim pParms As List(Of SqlClient.SqlParameter) = Nothing
                pParms = New List(Of SqlClient.SqlParameter)
                pParms.Add(New SqlClient.SqlParameter("@ActiveFileGUID", strActiveFileguid))
                pParms.Add(New SqlClient.SqlParameter("@Startdate", sdt.ToString))
                pParms.Add(New SqlClient.SqlParameter("@EndDate", edt.ToString))
                pParms.Add(New SqlClient.SqlParameter("@SOURCEdata", strSource))
                ' The summary level comes from partner settings and is passed to the procedure
                ' that writes GeneralLedger.
                pParms.Add(New SqlClient.SqlParameter("@SummaryLevel", lPartnerSettings.SummaryLevel))

                ' The procedure runs as an Exec text command through ExecuteNonQuery, which binds
                ' these parameters by name, logs any failure and wraps it.
                Dim strsqlResult As String = "Exec usp_TransformandLoadGeneralLedgerfromUpload @ActiveFileGUID, @StartDate, @EndDate, @SOURCEdata, @SummaryLevel"

                Dim NonqueryResults As String = CStr(ExecuteNonQuery(strDestinationConnectionString, strsqlResult, pParms))

                ' Reads count and amount total from GeneralLedger for this GUID and range after
                ' the procedure has run, so the check covers the transformed rows, not the upload
                ' table. The total must equal checksum exactly; for example, local rows summing
                ' 150.25 must give 150.25.
                Dim strchkGL As String = "Select count(*) as scnt, sum(amount) as sbalance from GeneralLedger where ActiveFileGuid = '" & getActiveGuid() & "' and [TransactionDate] between '" & sdt & "' and '" & edt & "'"
                Dim checkResult As DataTable = getDatabaseRecordsSQL(strDestinationConnectionString, strchkGL)
                ' Only the amount sum in GeneralLedger is compared with the local total.
                If checkResult.Rows(0)("sbalance") <> checksum Then
                    writeOutToLog("General Ledger Load Error : Vista Balance = " & checksum & " SQL Balance = " & checkResult.Rows(0)("sbalance"))
                    Return True
                Else
                    Return False
                End If

            Else
                Return True
            End If


        Catch ex As Exception
            ' strMethodname names the stage reached when the exception was raised, so the log
            ' shows where the chunk stopped.
            writeOutToLog(ex, True, strMethodname)
            ' Any exception becomes -4, so the function returns True.
            iresult = -4

        End Try

        Return iresult <> 0

    End Function
End Module
