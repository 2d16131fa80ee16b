' Builds the two VistaDB database files the program works from and fills them with starting rows.
' CreatePermanantDatabase first checks that a file can be written where the connection setting
' points. It then runs the creation script and calls InitializePermData to import default rows.
' CreateTempDataBase deletes any old temp file, runs its creation script, then calls
' updateTmpStoredProc and InitializeTempData in that order, so stored procedures exist before the
' data import. All scripts come from embedded resources split into statements, and the temp subs
' share the module field that holds the temp data source name.
Imports VistaDB.Provider
Imports VistaDB.DDA

Module modCreateDBFunctions
    Public mSoftwareVerDate As String
    ''' <summary>
    ''' Written by each temp-database sub from its argument, so it holds the name from the latest
    ''' call; CreateTempDataBase passes it on to the two subs it calls.
    ''' </summary>
    Private strTempdbDatasourceName As String
    ''' <summary>
    ''' Statement separator for the creation scripts and the XML data resources; with
    ''' RemoveEmptyEntries a run like ";;" yields no empty piece.
    ''' </summary>
    Private mSeparators() As String = {";"}
    ''' <summary>
    ''' Separator for the stored-procedure script, which is split on a colon so semicolons inside
    ''' each procedure body stay in one piece.
    ''' </summary>
    Private mSeparators2() As String = {":"}
    Public ghasChanged As Boolean = False

    Public Sub CreatePermanantDatabase()


        Dim strPermDBSource As String
        Dim strDatabaseName As String

        writeOutToLog("Creating Permanant Database...")
        strPermDBSource = getPermDBPath()

        Try
            'extract usef section from connection string
            strDatabaseName = Mid(My.MySettings.Default.dsInformationWarehouse, 13, 46)
            Dim fs As IO.FileStream = IO.File.Create(strDatabaseName & "permissionstest.txt")
            fs.Close()
            IO.File.Delete(strDatabaseName & "permissionstest.txt")
        Catch ex As Exception
            ' End stops the whole application at once, so no later database step runs when the
            ' directory cannot be written.
            writeOutToLog(ex, True, "Permission issue - unable to create a file in required directory: " & strPermDBSource & vbCrLf & ex.Message)
            End
        End Try

        Using db As New VistaDBConnection()
            Using cmd As New VistaDBCommand()

                cmd.Connection = db
                ' Each statement gets the permanent database path in place of the @DatabaseName
                ' placeholder before it runs.
                For Each strsql As String In My.Resources.sqlCreateArchiveDB.Split(mSeparators, StringSplitOptions.RemoveEmptyEntries)
                    Try
                        strsql = Replace(strsql, "@DatabaseName", strPermDBSource)
                        ' Fragments of two characters or fewer, such as a lone line-break pair
                        ' between semicolons, are not sent to the engine.
                        If strsql.Length > 2 Then
                            cmd.CommandText = strsql
                            cmd.ExecuteNonQuery()
                        End If
                    Catch ex As Exception
                        ' On a failed statement the partly built file is deleted, and the loop
                        ' still goes on with the following statements.
                        writeOutToLog(ex, True, "Critical Error - unable to Create Permanant database")
                        db.Close()
                        My.Computer.FileSystem.DeleteFile(strPermDBSource)
                    End Try

                Next
            End Using
            ' The connection is closed before InitializePermData opens the same file through DDA
            ' in ExclusiveReadWrite mode.
            db.Close()
            db.Dispose()

            Call InitializePermData()

        End Using

        writeOutToLog("COMPLETED: Permanant Database...")
    End Sub

    Private Sub InitializePermData()
        writeOutToLog("Initializing Perm Data....")
        Dim strSql As String = ""
        Dim strPermDbName As String

        strPermDbName = getPermDBPath()
        Dim ddaArchiveDB As IVistaDBDDA = VistaDBEngine.Connections.OpenDDA()
        Dim reader As System.Xml.XmlTextReader
        Dim rdrTmpTable As IO.StringReader
        Dim Avdt As IVistaDBDatabase
        Try
            ' If the open fails, the exception is rethrown here, so the second Try and its Finally
            ' only run with Avdt assigned.
            Avdt = ddaArchiveDB.OpenDatabase(strPermDbName, VistaDB.VistaDBDatabaseOpenMode.ExclusiveReadWrite, Nothing)
        Catch ex As Exception
            writeOutToLog(ex, True, "Unable to open Permanant Archive database! Check to ensure you have permissions to the directory: " & GlobalVars.strRoamPath)
            Throw
        End Try


        Try
            ' Registers the five tables that the following ImportXml call fills from the default
            ' archive data resource.
            Avdt.AddToXmlTransferList("tblFilesInUse")
            Avdt.AddToXmlTransferList("tblReportDetails")
            Avdt.AddToXmlTransferList("tblSysParms")
            Avdt.AddToXmlTransferList("tblStandardAccounts")
            Avdt.AddToXmlTransferList("SQLServers")

            ' Splitting on semicolons and joining again strips every semicolon from the XML. So
            ' the resource writes "A_ampB" rather than "A&amp;B", and the next line restores it.
            For Each strPart As String In My.Resources.sqlDefaultArchiveData.Split(mSeparators, StringSplitOptions.RemoveEmptyEntries)
                strSql = strSql & strPart
            Next
            strSql = Replace(strSql, "_amp", "&amp;")

            rdrTmpTable = New IO.StringReader(strSql)

            ' Create an XmlReader
            reader = New System.Xml.XmlTextReader(rdrTmpTable)

            Avdt.ImportXml(reader, VistaDB.DDA.VistaDBXmlReadMode.ReadNormal, True)

        Catch ex As Exception
            writeOutToLog(ex, True, "Sorry! We have experienced an error trying to initialize the archive database. ")
            MessageBox.Show("Sorry! We have experienced an error trying to initialize the archive database. Contact support and report this message: " & vbCrLf & vbCrLf & ex.Message, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Throw
        Finally
            ' Runs on success and failure alike, so the exclusively opened file is released even
            ' when the import error is rethrown.
            Avdt.Close()
            ' Close the database and dispose used objects.
            Avdt.Dispose()

        End Try

    End Sub


    Sub CreateTempDataBase(Optional ByVal strtemptempdb As String = "default")

        ' The literal "default" selects the dsTmpFile setting; any other value is used as the name
        ' directly, and the three subs below apply the same rule.
        If strtemptempdb = "default" Then
            strTempdbDatasourceName = My.MySettings.Default.dsTmpFile
        Else
            strTempdbDatasourceName = strtemptempdb

        End If

        ' getTmpDBPath turns the name into the file path used for the existence check and in place
        ' of @DatabaseName.
        Dim strTempdbDataSource As String = getTmpDBPath(strTempdbDatasourceName)

        Try
            'Check to see if temp db exists. 
            'If so, remove.
            If System.IO.File.Exists(strTempdbDataSource) = True Then
                System.IO.File.Delete(strTempdbDataSource)
            End If

            writeOutToLog("Creating Temp Database...")
            Using db As New VistaDBConnection()

                Using cmd As New VistaDBCommand()

                    cmd.Connection = db
                    For Each strsql As String In My.Resources.sqlCreateTmpDB.Split(mSeparators, StringSplitOptions.RemoveEmptyEntries)
                        Try
                            strsql = Replace(strsql, "@DatabaseName", strTempdbDataSource)


                            cmd.CommandText = strsql
                            cmd.ExecuteNonQuery()
                        Catch ex As Exception

                            ' Unlike the permanent build, a failed statement is only logged and no
                            ' length filter is applied, so every fragment is sent.
                            writeOutToLog(ex, True, "")
                        End Try
                    Next

                End Using

                db.Close()
                db.Dispose()

                ' Stored procedures are created before InitializeTempData imports the default
                ' rows.
                Call updateTmpStoredProc(strTempdbDatasourceName)
                Call InitializeTempData(strTempdbDatasourceName)
            End Using
        Catch ex As Exception
            writeOutToLog(ex, True)
            Throw
        End Try

    End Sub
    Sub updateTmpStoredProc(Optional ByVal strtemptempdb As String = "default")
        If strtemptempdb = "default" Then
            strTempdbDatasourceName = My.MySettings.Default.dsTmpFile
        Else
            strTempdbDatasourceName = strtemptempdb

        End If
        Dim strsqlall As String = ""
        writeOutToLog("Updating Stored Procedures in temp DB...")

        Dim db As New VistaDB.Provider.VistaDBConnection
        ' Here the name itself, not the path from getTmpDBPath, is used as the connection string.
        db.ConnectionString = strTempdbDatasourceName

        Try
            Using cmd As New VistaDBCommand()

                cmd.Connection = db

                db.Open()


                strsqlall = ""
                For Each strsql As String In My.Resources.sqlCreateTmpStoredProcs.Split(mSeparators2, StringSplitOptions.RemoveEmptyEntries)
                    ' strsqlall is cleared after each run, so every colon-separated fragment
                    ' executes as its own command; an error leaves the loop and the remaining
                    ' procedures are not created.
                    strsqlall = strsqlall & strsql
                    cmd.CommandText = strsqlall
                    cmd.ExecuteNonQuery()
                    strsqlall = ""
                Next


                db.Close()
                db.Dispose()
            End Using
        Catch ex As Exception
            ' The failure is logged but not rethrown, so CreateTempDataBase still goes on to
            ' InitializeTempData.
            writeOutToLog(ex, True, "Critical Error - unable to create Stored Proc in Temp DB")
        Finally
            ' Close and Dispose also run inside the Using block; the Finally releases the
            ' connection when an exception skips them.
            db.Close()
            db.Dispose()
        End Try

    End Sub


    Private Sub InitializeTempData(Optional ByVal strtemptempdb As String = "default")
        writeOutToLog("Initializing Temp Data....")
        Dim strSql As String = ""

        If strtemptempdb = "default" Then
            strTempdbDatasourceName = My.MySettings.Default.dsTmpFile
        Else
            strTempdbDatasourceName = strtemptempdb

        End If

        Dim strTempdbDataSource As String = getTmpDBPath(strTempdbDatasourceName)
        Dim ddaTmpDB As IVistaDBDDA = VistaDBEngine.Connections.OpenDDA()
        Dim reader As System.Xml.XmlTextReader
        Dim rdrTmpTable As IO.StringReader
        Dim tmptable As IVistaDBDatabase
        Try
            tmptable = ddaTmpDB.OpenDatabase(strTempdbDataSource, VistaDB.VistaDBDatabaseOpenMode.ExclusiveReadWrite, Nothing)
        Catch ex As Exception
            writeOutToLog(ex, True, "Unable to open Temp database! Check to ensure you have permissions to the directory: " & GlobalVars.strRoamPath)
            Throw
        End Try

        Try
            ' Registers the three tables that ImportXml fills from the default temp data resource.
            tmptable.AddToXmlTransferList("SAGEAccountTypes")
            tmptable.AddToXmlTransferList("SQLAccountTypes")
            tmptable.AddToXmlTransferList("tblSourceSql")

            For Each strPart As String In My.Resources.sqlDefaultTmpData.Split(mSeparators, StringSplitOptions.RemoveEmptyEntries)
                strSql = strSql & strPart
            Next

            ' Restores "&amp;" the same way as the archive load, since splitting on semicolons
            ' removed them.
            strSql = Replace(strSql, "_amp", "&amp;")

            rdrTmpTable = New IO.StringReader(strSql)


            ' Create an XmlReader
            reader = New System.Xml.XmlTextReader(rdrTmpTable)

            tmptable.ImportXml(reader, VistaDB.DDA.VistaDBXmlReadMode.ReadNormal, True)

        Catch ex As Exception
            writeOutToLog(ex, True, "Sorry! We have experienced an error trying to initialize the temp database. ")
            MessageBox.Show("Sorry! We have experienced an error trying to initialize the temp database. Contact support and report this message: " & vbCrLf & vbCrLf & ex.Message, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Throw
        Finally
            tmptable.Close()
            ' Close the database and dispose used objects.
            tmptable.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Public so the CYTEZARollupDef table can be refilled on its own from the pcRdef resource, using
    ''' the same steps as the temp data load.
    ''' </summary>
    Sub InitializePCRdef(Optional ByVal strtemptempdb As String = "default")
        writeOutToLog("Initializing InitializePCRdef....")
        Dim strSql As String = ""

        If strtemptempdb = "default" Then
            strTempdbDatasourceName = My.MySettings.Default.dsTmpFile
        Else
            strTempdbDatasourceName = strtemptempdb

        End If

        Dim strTempdbDataSource As String = getTmpDBPath(strTempdbDatasourceName)
        Dim ddaTmpDB As IVistaDBDDA = VistaDBEngine.Connections.OpenDDA()
        Dim reader As System.Xml.XmlTextReader
        Dim rdrTmpTable As IO.StringReader
        Dim tmptable As IVistaDBDatabase
        Try
            tmptable = ddaTmpDB.OpenDatabase(strTempdbDataSource, VistaDB.VistaDBDatabaseOpenMode.ExclusiveReadWrite, Nothing)
        Catch ex As Exception
            writeOutToLog(ex, True, "Unable to open Temp database! Check to ensure you have permissions to the directory: " & GlobalVars.strRoamPath)
            Throw
        End Try

        Try
            ' Only CYTEZARollupDef is registered, so this import fills that one table.
            tmptable.AddToXmlTransferList("CYTEZARollupDef")

            For Each strPart As String In My.Resources.pcRdef.Split(mSeparators, StringSplitOptions.RemoveEmptyEntries)
                strSql = strSql & strPart
            Next

            ' The same semicolon stripping and "_amp" restore as the other loads, here applied to
            ' the pcRdef resource.
            strSql = Replace(strSql, "_amp", "&amp;")

            rdrTmpTable = New IO.StringReader(strSql)


            ' Create an XmlReader
            reader = New System.Xml.XmlTextReader(rdrTmpTable)

            tmptable.ImportXml(reader, VistaDB.DDA.VistaDBXmlReadMode.ReadNormal, True)

        Catch ex As Exception
            writeOutToLog(ex, True, "Sorry! We have experienced an error trying to initialize the temp CYTEZARollupDef table. ")
            MessageBox.Show("Sorry! We have experienced an error trying to initialize the temp CYTEZARollupDef table. Contact support and report this message: " & vbCrLf & vbCrLf & ex.Message, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Throw
        Finally
            ' Closing in Finally releases the file even when the import fails and the exception is
            ' rethrown to the caller.
            tmptable.Close()
            ' Close the database and dispose used objects.
            tmptable.Dispose()

        End Try

    End Sub

End Module
