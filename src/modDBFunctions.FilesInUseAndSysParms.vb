Imports System.Data.Odbc
Imports VistaDB.Provider
Imports VB = Microsoft.VisualBasic

Partial Module modDBFunctions


    Public Sub updateTmpTblFilesInUse(Optional ByVal strActiveGUID As String = "",
            Optional ByVal strtemptempdb As String = "default")
        ' The literal "default" selects My.Settings.dsTmpFile, and any other string is used as the
        ' temp connection string itself. The choice stays in the shared field
        ' strTempdbDatasourceName after this call returns, and updateReportingType,
        ' updateTBAcctListID and updateGLAcctIds read that field without setting it.
        If strtemptempdb = "default" Then
            strTempdbDatasourceName = My.Settings.dsTmpFile
        Else
            strTempdbDatasourceName = strtemptempdb
        End If
        Dim dt As DataTable
        Dim onerow As DataRow

        Dim Sqltxt As String = ""
        Dim sqlval As String = ""

        Try
            ' This delete removes every row, not only those for the chosen GUID. It runs before
            ' the read below, so if the read fails the temp table is left empty.
            ExecuteSqlinTempDB("Delete from tblFilesInUse ", strTempdbDatasourceName)

            ' An empty strActiveGUID means the file named by getActiveGuid.
            If Not strActiveGUID = "" Then
                Sqltxt = "Select * from tblFilesInUse " &
                  " where ActiveFileGuid = '" & strActiveGUID & "'"
            Else
                Sqltxt = "Select * from tblFilesInUse " &
                   " where ActiveFileGuid = '" & getActiveGuid() & "'"
            End If

            ' The rows come from the permanent warehouse and are copied one by one into the temp
            ' database. With no matching rows the temp table simply stays empty.
            dt = getDatabaseRecords(Sqltxt, My.Settings.dsInformationWarehouse)
            ' With the select text cleared here, a failure inside the loop logs the insert
            ' statement instead.
            Sqltxt = ""

            Try
                For Each onerow In dt.Rows
                    Sqltxt = "Insert into tblFilesInUse([ActiveFileGUID],[UserName],[StartDate]," &
                    "[EndDate],[CompanyName],[GeneralFund],[AccountName],[QBClosingDate]," &
                    "[IsUsingAccountNumbers],[IsRequiringAccounts],[IsUsingClassTracking],[IsUsingAuditTrail]," &
                    "[ReportBasis],[ReportType],[QBCountry],[QBCurrency])"

                    sqlval = " values (@ActiveFileGUID,@UserName,@StartDate,@EndDate,@CompanyName,@GeneralFund,@AccountName,@QBClosingDate," &
                        "@IsUsingAccountNumbers,@IsRequiringAccounts,@IsUsingClassTracking,@IsUsingAuditTrail," &
                        "@ReportBasis,@ReportType,@QBCountry,@QBCurrency)"

                    ' Each row opens and disposes its own connection, so a failure on one row
                    ' leaves the earlier rows already inserted.
                    Using ddrsqlcn As New VistaDBConnection()
                        ddrsqlcn.ConnectionString = strTempdbDatasourceName
                        Using vdbQuery3 As New VistaDB.Provider.VistaDBCommand()
                            vdbQuery3.Connection = ddrsqlcn
                            ddrsqlcn.Open()
                            vdbQuery3.CommandText = Sqltxt & sqlval
                            ' Text columns go through ToString, which turns a database null into
                            ' an empty string.
                            vdbQuery3.Parameters.AddWithValue("@ActiveFileGUID", onerow.Item("ActiveFileGUID").ToString)
                            vdbQuery3.Parameters.AddWithValue("@UserName", onerow.Item("UserName") & "")
                            ' The two dates, QBClosingDate and the four flags pass as raw values,
                            ' so a database null stays null in the temp copy.
                            vdbQuery3.Parameters.AddWithValue("@StartDate", onerow.Item("StartDate"))
                            vdbQuery3.Parameters.AddWithValue("@EndDate", onerow.Item("EndDate"))
                            vdbQuery3.Parameters.AddWithValue("@CompanyName", onerow.Item("CompanyName").ToString)
                            vdbQuery3.Parameters.AddWithValue("@GeneralFund", onerow.Item("GeneralFund").ToString)
                            vdbQuery3.Parameters.AddWithValue("@AccountName", onerow.Item("AccountName").ToString)
                            vdbQuery3.Parameters.AddWithValue("@QBClosingDate", onerow.Item("QBClosingDate"))
                            vdbQuery3.Parameters.AddWithValue("@IsUsingAccountNumbers", onerow.Item("IsUsingAccountNumbers"))
                            vdbQuery3.Parameters.AddWithValue("@IsRequiringAccounts", onerow.Item("IsRequiringAccounts"))
                            vdbQuery3.Parameters.AddWithValue("@IsUsingClassTracking", onerow.Item("IsUsingClassTracking"))
                            vdbQuery3.Parameters.AddWithValue("@IsUsingAuditTrail", onerow.Item("IsUsingAuditTrail"))
                            vdbQuery3.Parameters.AddWithValue("@ReportBasis", onerow.Item("ReportBasis").ToString)
                            vdbQuery3.Parameters.AddWithValue("@ReportType", onerow.Item("ReportType").ToString)
                            vdbQuery3.Parameters.AddWithValue("@QBCountry", onerow.Item("QBCountry").ToString)
                            vdbQuery3.Parameters.AddWithValue("@QBCurrency", onerow.Item("QBCurrency").ToString)
                            vdbQuery3.ExecuteNonQuery()
                            ddrsqlcn.Close()
                        End Using
                    End Using
                Next
            Catch ex As Exception
                ' The rethrown exception also reaches the outer handler, so a loop failure is
                ' logged by both handlers with the same text before it reaches the caller.
                writeOutToLog(ex, False, Sqltxt & sqlval)
                Throw
            End Try

        Catch ex As Exception
            writeOutToLog(ex, False, Sqltxt & sqlval)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Counts rows in the temp tblAccounts that meet the caller's condition. sqlTxt is appended
    ''' after "from tblAccounts ", so it must carry its own where keyword. For example, "where
    ''' accountnumber = '1000'" gives the number of accounts with that number, and an empty string
    ''' counts the whole table. Like updateTmpTblFilesInUse, it sets the shared
    ''' strTempdbDatasourceName.
    ''' </summary>
    Public Function isValidQBAccount(ByVal sqlTxt As String,
            Optional ByVal strtemptempdb As String = "default") As Integer
        If strtemptempdb = "default" Then
            strTempdbDatasourceName = My.Settings.dsTmpFile
        Else
            strTempdbDatasourceName = strtemptempdb
        End If

        Dim cn As New VistaDBConnection(strTempdbDatasourceName)
        Dim cmd As New VistaDB.Provider.VistaDBCommand
        Dim drs As VistaDBDataReader
        Dim lngNomerOfRows As Integer = 0
        Try
            cn.Open()
            cmd.Connection = cn
            sqlTxt = "Select count(*) as rowcnt from tblAccounts " & sqlTxt

            cmd.CommandText = sqlTxt
            drs = cmd.ExecuteReader
            ' A count query yields one row, and if none came back the result stays 0.
            While drs.Read()
                lngNomerOfRows = drs(0)
            End While
            Return lngNomerOfRows

        Catch vdbEx As VistaDB.Diagnostic.VistaDBException
            ' Only VistaDB exceptions are logged here. Any other exception passes up unlogged, and
            ' Finally still closes the connection.
            writeOutToLog(vdbEx, True)
            Throw
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Replaces the permanent tblFilesInUse row for one GUID with the given settings, then rebuilds
    ''' the temp copy. The delete and the insert are separate commands, so if the insert fails the
    ''' GUID is left with no row. StartDate and EndDate are not part of this insert.
    ''' </summary>
    Public Sub upSertTblFilesInUse(ByVal GUIDforActivefile As String, ByVal vstrcompanyname As String,
            ByVal vstrClosingdate As String, ByVal vIsUsingAccountNumbers As Boolean,
            ByVal vIsRequiringAccounts As Boolean, ByVal vIsUsingClassTracking As Boolean,
            ByVal vIsUsingAuditTrail As Boolean, ByVal vReportBasis As String,
            ByVal vReporttype As String, ByVal vstrcompanyein As String, ByVal vCountry As String,
            ByVal vCurrency As String, ByVal vIsSampleFile As Boolean)

        Dim sqltxt As String = ""
        Dim SqlVal As String = ""

        Try

            ' The delete matches on GUID only, so repeated calls for the same file keep a single
            ' row.
            ExecuteSqlInPermDB("Delete from tblFilesInUse where ActiveFileGUID = '" & GUIDforActivefile & "'", False)

            Try
                sqltxt = "Insert into tblFilesInUse([ActiveFileGUID],[UserName]," &
                "[CompanyName],[QBClosingDate]," &
                "[IsUsingAccountNumbers],[IsRequiringAccounts],[IsUsingClassTracking],[IsUsingAuditTrail]," &
                "[ReportBasis],[ReportType],[GeneralFund],[QBCountry],[QBCurrency],[isSampleFile])"

                SqlVal = " values (@ActiveFileGUID,@UserName,@CompanyName,@QBClosingDate," &
                    "@IsUsingAccountNumbers,@IsRequiringAccounts,@IsUsingClassTracking,@IsUsingAuditTrail," &
                    "@ReportBasis,@ReportType,@GeneralFund,@QBCountry,@QBCurrency,@isSampleFile)"


                Using ddrsqlcn As New VistaDBConnection()
                    ddrsqlcn.ConnectionString = My.Settings.dsInformationWarehouse
                    Using vdbQuery As New VistaDB.Provider.VistaDBCommand()
                        vdbQuery.Connection = ddrsqlcn
                        ddrsqlcn.Open()
                        vdbQuery.CommandText = sqltxt & SqlVal
                        ' If(x, "") turns a Nothing argument into an empty string, so every text
                        ' parameter is given a value.
                        vdbQuery.Parameters.AddWithValue("@ActiveFileGUID", If(GUIDforActivefile, ""))
                        vdbQuery.Parameters.AddWithValue("@UserName", If(Environment.UserName, ""))
                        vdbQuery.Parameters.AddWithValue("@CompanyName", If(vstrcompanyname, ""))
                        vdbQuery.Parameters.AddWithValue("@QBClosingDate", If(vstrClosingdate, ""))
                        vdbQuery.Parameters.AddWithValue("@IsUsingAccountNumbers", vIsUsingAccountNumbers)
                        vdbQuery.Parameters.AddWithValue("@IsRequiringAccounts", vIsRequiringAccounts)
                        vdbQuery.Parameters.AddWithValue("@IsUsingClassTracking", vIsUsingClassTracking)
                        vdbQuery.Parameters.AddWithValue("@IsUsingAuditTrail", vIsUsingAuditTrail)
                        vdbQuery.Parameters.AddWithValue("@ReportBasis", If(vReportBasis, ""))
                        vdbQuery.Parameters.AddWithValue("@ReportType", If(vReporttype, ""))
                        ' The value passed as vstrcompanyein is stored in the GeneralFund column.
                        vdbQuery.Parameters.AddWithValue("@GeneralFund", If(vstrcompanyein, ""))
                        vdbQuery.Parameters.AddWithValue("@QBCountry", If(vCountry, ""))
                        vdbQuery.Parameters.AddWithValue("@QBCurrency", If(vCurrency, ""))
                        vdbQuery.Parameters.AddWithValue("@isSampleFile", vIsSampleFile)
                        vdbQuery.ExecuteNonQuery()
                        ddrsqlcn.Close()
                    End Using
                End Using

                ' The refresh passes an empty GUID, so the temp table is rebuilt from
                ' getActiveGuid's file. That is the file just written only when GUIDforActivefile
                ' is the active GUID. The call also resets strTempdbDatasourceName to dsTmpFile.
                updateTmpTblFilesInUse("", "default")
            Catch ex As Exception
                writeOutToLog(ex, True, sqltxt & SqlVal)
                Throw
            End Try
        Catch ex As Exception
            writeOutToLog(ex, True, sqltxt & SqlVal)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Stores one parameter for a company file by running a delete and then an insert on the same
    ''' command. The delete compares upper(parmname) with the uppercased name, so names that differ
    ''' only in case count as the same parameter. With a stored "taxyear", a call for "TaxYear"
    ''' removes that row and inserts "TaxYear" with the new value.
    ''' </summary>
    Public Sub UpdateSysParms(ByVal pGUID As String, ByVal pname As String, ByVal pvalue As String, Optional pDesc As String = "")

        Dim Sqltxt As String = ""

        Dim cn As New VistaDBConnection
        cn.ConnectionString = My.Settings.dsInformationWarehouse
        Using cmd As New VistaDBCommand
            cmd.Connection = cn
            ' The connection opens before the Try, so a failure to open reaches the caller without
            ' being logged.
            cn.Open()

            Try
                Sqltxt = "Delete from tblsysParms where ActiveFileGUID = @guid and upper(parmname) = @uname"
                cmd.CommandText = Sqltxt
                cmd.Parameters.AddWithValue("@guid", If(pGUID, ""))
                cmd.Parameters.AddWithValue("@uname", If(UCase(pname), ""))
                cmd.ExecuteNonQuery()

                Sqltxt = "Insert into tblsysParms ([ActiveFileGUID],[ParmName],[ParmValue],[ParmDesc]) values(@guid,@name,@value,@desc)"
                cmd.CommandText = Sqltxt
                ' The insert uses different parameter names, so without this clear it would also
                ' carry the delete's two parameters.
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@guid", If(pGUID, ""))
                cmd.Parameters.AddWithValue("@name", If(pname, ""))
                cmd.Parameters.AddWithValue("@value", If(pvalue, ""))
                cmd.Parameters.AddWithValue("@desc", If(pDesc, ""))
                cmd.ExecuteNonQuery()

            Catch ex As Exception
                writeOutToLog(ex, False, Sqltxt)
                Throw
            Finally
                ' Finally closes and disposes the connection on success and on failure, and the
                ' Using then disposes only the command.
                cn.Close()
                cn.Dispose()
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Reads one parameter value for a company file, matching the name case-insensitively. An empty
    ''' ActiveFileGUID means getActiveGuid's file.
    ''' </summary>
    Public Function GetSysParm(ByVal strParmtoget As String, Optional ByVal ActiveFileGUID As String = "",
            Optional ByVal strDefaultvalue As String = "", Optional ByVal bUpdateDefault As Boolean = False) As String

        Dim returnstring As String
        Dim dt As DataTable

        If ActiveFileGUID = "" Then
            ActiveFileGUID = getActiveGuid()
        End If
        Try
            dt = getDatabaseRecords("Select parmvalue from tblsysparms where upper(parmname) = '" &
                                    UCase(strParmtoget) & "' and ActiveFileGUID = '" & ActiveFileGUID & "'",
                                    My.Settings.dsInformationWarehouse)

            ' No row, or one row with an empty value, gives strDefaultvalue. More than one row
            ' gives the literal "error", for example when "TaxYear" and "taxyear" are stored
            ' separately.
            Select Case dt.Rows.Count
                Case 0
                    returnstring = strDefaultvalue
                Case 1
                    If dt.Rows(0).Item("parmvalue").ToString = "" Then
                        returnstring = strDefaultvalue
                    Else
                        returnstring = dt.Rows(0).Item("parmvalue").ToString
                    End If
                Case Else
                    returnstring = "error"
            End Select

            ' With bUpdateDefault the chosen value is written back even when it is the default or
            ' "error". UpdateSysParms deletes every case variant first, so duplicate rows collapse
            ' into a single row holding that value.
            If bUpdateDefault = True Then
                UpdateSysParms(ActiveFileGUID, strParmtoget, returnstring, "")
            End If

            Return returnstring
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Removes a parameter for a company file, matching its name case-insensitively. An empty
    ''' ActiveFileGUID means getActiveGuid's file.
    ''' </summary>
    Public Function DeleteSysParm(ByVal strParmtoget As String, Optional ByVal ActiveFileGUID As String = "")

        If ActiveFileGUID = "" Then
            ActiveFileGUID = getActiveGuid()
        End If

        Try
            ExecuteSqlInPermDB("delete from tblsysparms where upper(parmname) = '" &
                               UCase(strParmtoget) & "' and ActiveFileGUID = '" & ActiveFileGUID & "'", False)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns True when the named data source can be opened and its probe query runs. The name is
    ''' matched case-insensitively, and "crystal", "private" and "BIG" return True with no check at
    ''' all. Any other unrecognised name leaves the connection string empty, so the open fails
    ''' inside the Try and the result is False.
    ''' </summary>
    Public Function CheckForValidDBConnection(ByVal dbToVerify As String, Optional strTestSql As String = Nothing) As Boolean


        Dim strSql As String = ""
        Dim strConnection As String = ""

        Select Case VB.UCase(dbToVerify)
            Case VB.UCase("qqube")
                strConnection = "DSN=QQubeFinancials; Trusted_Connection=Yes;"
                strSql = "select * from QQubeUser.vd_Company"
            Case VB.UCase("qodbc")
                strConnection = "DSN=Quickbooks Data; Trusted_Connection=Yes;"
                strSql = "select * from Company"
            Case VB.UCase("fishbowl")
                strConnection = "DSN=FishBowl; Trusted_Connection=Yes;"
                strSql = "select * from Company"
            Case VB.UCase("crystal")

                Return True

            Case VB.UCase("private")
                Return True
            Case VB.UCase("BIG")
                Return True
        End Select


        Try
            Using sqlcn As New OdbcConnection(strConnection)
                Dim sqlcmd As New OdbcCommand(strSql, sqlcn)
                Dim bConnected = False

                ' Reaching the loop means the open and the query both succeeded. A first row is
                ' logged as success, and a probe that returns no rows skips the loop and still
                ' counts as connected.
                sqlcn.Open()
                Using drs As OdbcDataReader = sqlcmd.ExecuteReader

                    While drs.Read()
                        If drs.HasRows And bConnected = False Then
                            writeOutToLog("Successfully opened " & dbToVerify & " using " & strConnection)
                            bConnected = True
                            Exit While
                        Else
                            sqlcn.Close()
                            sqlcn.Dispose()
                            Return False
                        End If

                    End While
                End Using
                sqlcn.Close()
                sqlcn.Dispose()
            End Using
        Catch ex As Exception
            ' Failures for qodbc are not logged, but every failure here returns False.
            If UCase(dbToVerify) <> UCase("qodbc") Then
                writeOutToLog(ex)
            End If

            Return False

        End Try

        ' A second check runs only when strTestSql is given and is not "NA". It uses the same DSN,
        ' and an exception from it makes the result False.
        If strTestSql IsNot Nothing Then
            If strTestSql <> "NA" Then
                Try
                    Using sqlcn As New OdbcConnection(strConnection)

                    sqlcn.Open()
                    Dim sqlcmd As New OdbcCommand(strTestSql, sqlcn)
                    Dim drs As OdbcDataReader = sqlcmd.ExecuteReader

                    While drs.Read()
                        If drs.HasRows Then
                            writeOutToLog("Successfully opened " & dbToVerify & " using " & strConnection)
                        Else
                            sqlcn.Close()
                            sqlcn.Dispose()
                            Return False
                        End If

                    End While
                    sqlcn.Close()
                    sqlcn.Dispose()
                    End Using

                Catch ex As Exception
                    writeOutToLog(ex)
                    Return False

                End Try
            End If
        End If

        ' This is reached only when the probe and any extra test query both ran without an
        ' exception.
        Return True
    End Function

    ''' <summary>
    ''' Looks up the accountlistid of the active file's account with the given account number in the
    ''' temp tblAccounts. It returns "" when nothing matches or a VistaDB error occurs, and with
    ''' several matches the last row read wins. Like the other temp lookups, it sets
    ''' strTempdbDatasourceName.
    ''' </summary>
    Public Function lookupAccountName(ByVal strAccountNumber As String,
            Optional ByVal strtemptempdb As String = "default") As String

        If strtemptempdb = "default" Then
            strTempdbDatasourceName = My.Settings.dsTmpFile
        Else
            strTempdbDatasourceName = strtemptempdb
        End If
        Dim strAcctListID As String = ""
        Dim bfound As Boolean = False

        Try
            Using cn As New VistaDBConnection()
                cn.ConnectionString = strTempdbDatasourceName
                Using cmd As New VistaDBCommand()
                    cmd.Connection = cn
                    cmd.CommandText = "Select accountlistid from tblAccounts " &
                        " where ActiveFileGuid = @guid and accountnumber  = @acctnum"
                    cmd.Parameters.AddWithValue("@guid", If(getActiveGuid(), ""))
                    cmd.Parameters.AddWithValue("@acctnum", If(strAccountNumber, ""))
                    cn.Open()
                    Using drs As VistaDBDataReader = cmd.ExecuteReader()
                        While drs.Read()
                            strAcctListID = drs("accountlistid")
                            bfound = True
                        End While
                    End Using
                    cn.Close()
                End Using
            End Using

        Catch vdbEx As VistaDB.Diagnostic.VistaDBException
            ' Only VistaDB exceptions are logged and swallowed here, and other exceptions reach
            ' the caller.
            writeOutToLog(vdbEx, True)
        End Try

        If bfound = True Then
            Return strAcctListID

        End If
        Return ""

    End Function

    ''' <summary>
    ''' Finds which of three name formats the trial balance account names follow and records it for
    ''' the active file. closeCt is the number of posting accounts. NameOnly, DescOnly and NameDesc
    ''' are tried in that order, and the first whose matched-row count equals closeCt wins. With 50
    ''' posting accounts and counts of 42 and 50, the result is "DescOnly" and NameDesc is never
    ''' tried. The method reads strTempdbDatasourceName as last set, so that field must point at the
    ''' right temp database before the call.
    ''' </summary>
    Public Function updateReportingType(ByVal isUsingAccountNumbers As Boolean) As String

        Dim Sqltxt As String = ""
        Dim strReportType As String


        Dim dt As DataTable
        Dim closeCt As Integer = 0
        Dim fullCt As Integer = 0
        Dim rptTypeFound As String = "unknown"
        Dim strFieldToChk As String = ""
        Dim bfound As Boolean = False

        Dim iCycleCt As Integer = 1

        Try
            ' Clears any fallback format left by an earlier run before the loop may store a new
            ' one.
            ExecuteSqlinTempDB("delete from tblSessionData where ParmName = 'rptType'", strTempdbDatasourceName)

            Sqltxt = "select count(*) as aCnt from tblAccounts where accounttype <> 'NonPosting'"

            dt = getDatabaseRecords(Sqltxt, strTempdbDatasourceName)

            If dt.Rows.Count > 0 Then
                For Each rw In dt.Rows
                    closeCt = rw("aCnt")
                Next
            End If

            ' The loop ends at the first exact match or after the third format.
            While iCycleCt < 4 And bfound = False

                Select Case iCycleCt
                    Case 1
                        strReportType = "NameOnly"
                    Case 2
                        strReportType = "DescOnly"
                    Case 3
                        strReportType = "NameDesc"
                    Case Else
                        strReportType = "unknown"
                End Select

                ' With account numbers in use the Fullname column is compared, and otherwise
                ' accountName.
                If isUsingAccountNumbers Then
                    strFieldToChk = "Fullname"
                Else
                    strFieldToChk = "accountName"
                End If

                ' The trial balance name loses any "- Other" text, so "Utilities- Other" compares
                ' as "Utilities". strReportType is spliced in as the column on the join's right
                ' side, so it must be one of the three aliases. The where on editsequence keeps
                ' only matched rows. A trial balance row that matches two accounts counts twice,
                ' which is how the count can exceed closeCt.
                Sqltxt = "Select count(*) as tbcnt
		            from
		             (
		             select replace(tb.Accountname,'- Other','') as tbAccountName    
		                   from tblTrialBalance tb
		                    )
		            left outer join

		            (SELECT editsequence, " & strFieldToChk & " as NameOnly
		                   ,CASE [descr]
		                         WHEN '' THEN " & strFieldToChk & "  ELSE  [descr]
		                      END as DescOnly
		                   ,CASE [descr]
		                         WHEN '' THEN " & strFieldToChk & " ELSE " & strFieldToChk & " + ' (' + [descr] + ')'
		                      END as NameDesc
		                   from tblaccounts ) t
		            on  tbAccountName = " & strReportType & " where t.editsequence is not null "

                dt = getDatabaseRecords(Sqltxt, strTempdbDatasourceName)
                If dt.Rows.Count > 0 Then
                    For Each rw In dt.Rows
                        fullCt = rw("tbCnt")
                    Next
                End If



                ' A count above closeCt does not end the loop but stores the format in
                ' tblSessionData as rptType. Each such case deletes first, so the last over-count
                ' format tried is the one kept. Against 50 posting accounts, counts of 42, 55 and
                ' 48 give the result "unknown", with rptType holding "DescOnly".
                If fullCt = closeCt Then
                    bfound = True
                    rptTypeFound = strReportType
                ElseIf fullCt > closeCt Then
                    ExecuteSqlinTempDB("delete from tblSessionData where ParmName = 'rptType'", strTempdbDatasourceName)
                    ExecuteSqlinTempDB("Insert into tblSessionData (ParmName,Parmvalue) values('rptType','" & strReportType & "')", strTempdbDatasourceName)
                End If
                iCycleCt = iCycleCt + 1
            End While
            ' The result is written even when it is "unknown". The temp copy is then rebuilt,
            ' which also resets strTempdbDatasourceName to dsTmpFile.
            ExecuteSqlInPermDB("Update tblFilesinuse set [ReportType] = '" & rptTypeFound & "' where activeFileGuid = '" & getActiveGuid() & "'", False)
            updateTmpTblFilesInUse("", "default")

        Catch ex As Exception
            ' On an exception the result is "unknown" and this method writes nothing to
            ' tblFilesinuse, though the session-data delete may already have run.
            writeOutToLog(ex, True, "rptType= " & strReportType & " " & Sqltxt)
            rptTypeFound = "unknown"

        End Try
        Return rptTypeFound

    End Function

    ''' <summary>
    ''' Fills tblTrialBalance.accountlistid from the account whose name, in the given format,
    ''' matches the trial balance name. It returns True only when no trial balance row is left
    ''' without an id. A rptType of "unknown", or any value outside the three formats compared
    ''' case-insensitively, returns False before any update.
    ''' </summary>
    Public Function updateTBAcctListID(ByRef rptType As String, ByVal isUsingAccountNumbers As Boolean) As Boolean


        Dim Sqltxt As String = ""
        Dim isdone As Boolean = False
        Dim strFieldToChk As String = ""

        writeOutToLog("**** In updateTBAcctListID **** ", False)

        Try

            If rptType = "unknown" Then
                writeOutToLog("ERROR in rptType   = " & rptType, False)
                isdone = False
                Return isdone
            End If

            Select Case UCase(rptType)
                Case "NAMEONLY", "DESCONLY", "NAMEDESC"
                Case Else
                    writeOutToLog("ERROR in rptType   = " & rptType, False)
                    isdone = False
                    Return isdone
            End Select

            If isUsingAccountNumbers Then
                strFieldToChk = "Fullname"
            Else
                strFieldToChk = "accountName"
            End If

            writeOutToLog("rptType               = " & rptType, False)
            writeOutToLog("isUsingAccountNumbers = " & isUsingAccountNumbers, False)
            writeOutToLog("fieldtoChk            = " & strFieldToChk, False)

            ' The matching is the same as in updateReportingType, except that line feeds in the
            ' description become spaces before the description-based names are built. A
            ' description with a line break can therefore match here but not there.
            Sqltxt = "update tblTrialbalance set accountlistid = a.accountlistid
                    from
                    (
                    Select t.accountlistid, tbAccountName
		                                from
		                                 (
		                                 select replace(tb.Accountname,'- Other','') as tbAccountName 
		                                       from tblTrialBalance tb
		                                        )
		                                left outer join

		                                (SELECT 
					                           accountlistid,  editsequence, " & strFieldToChk & " as NameOnly
		                                       ,CASE [descr]
		                                             WHEN '' THEN " & strFieldToChk & "  ELSE  replace([descr],char(10),' ')
		                                          END as DescOnly
		                                       ,CASE [descr]
		                                             WHEN '' THEN " & strFieldToChk & " ELSE " & strFieldToChk & " + ' (' + replace([descr],char(10),' ') + ')'
		                                          END as NameDesc
		                                       from tblaccounts ) t
		                                on  tbAccountName = " & rptType & " where t.editsequence is not null 
					                     ) a
					                     where replace(tblTrialbalance.accountname,'- Other','') = tbAccountName"

            Using ddrsqlcn As New VistaDBConnection
                ddrsqlcn.ConnectionString = strTempdbDatasourceName
                Using VDBq As New VistaDBCommand
                    VDBq.Connection = ddrsqlcn
                    ddrsqlcn.Open()
                    VDBq.CommandText = Sqltxt
                    VDBq.ExecuteNonQuery()
                    ddrsqlcn.Close()
                End Using
            End Using


            ' Rows still lacking an id are written to the log with their names, and the result is
            ' False.
            Dim dt As DataTable = getDatabaseRecords("Select * from tblTrialbalance where accountlistid = '' or accountlistid is null", strTempdbDatasourceName)

            If dt.Rows.Count = 0 Then
                isdone = True
            Else
                writeOutToLog(" *** The Following TB Have Issues ***", False)
                For Each rw In dt.Rows
                    writeOutToLog(rw("accountName").ToString & ", " & rw("accountlistid").ToString & ", " & rw("ParentName").ToString)
                Next
                isdone = False
            End If

        Catch ex As Exception
            ' An exception is logged and the result stays False.
            writeOutToLog(ex, True, Sqltxt)
        End Try

        Return isdone

    End Function

    ''' <summary>
    ''' Copies accountlistid from tblTrialBalance to tblcurrentgldata where the GL account text and
    ''' the trial balance name, with "- Other" removed, agree in their first 97 characters. It
    ''' returns True whenever the update runs without an exception, even if no row matched. It uses
    ''' the shared strTempdbDatasourceName.
    ''' </summary>
    Public Function updateGLAcctIds() As Boolean
        Dim Sqltxt As String = ""
        Dim bFinished As Boolean = False

        Try


            Sqltxt = "update tblcurrentgldata Set tblcurrentgldata.accountlistid = tblTrialBalance.accountlistid 
                        from tblcurrentgldata 
                        inner join tblTrialBalance 
                          on left(tblcurrentgldata.account,97) = left(replace(tblTrialBalance.Accountname,'- Other',''),97)"


            Using ddrsqlcn As New VistaDBConnection
                ddrsqlcn.ConnectionString = strTempdbDatasourceName
                Using VDBq As New VistaDBCommand
                    VDBq.Connection = ddrsqlcn
                    ddrsqlcn.Open()
                    VDBq.CommandText = Sqltxt
                    VDBq.ExecuteNonQuery()
                    ddrsqlcn.Close()
                End Using
            End Using
            bFinished = True
        Catch ex As Exception
            writeOutToLog(ex, True, Sqltxt)
        End Try

        Return bFinished

    End Function

End Module
