Imports System.IO
Imports System.Data.SqlClient
Imports ObraLio.GlobalVars

''' <summary>
''' Keeps a working copy of a mapping in the temporary tables CYTEZADataSource, CYTEZAModelData,
''' CYTEZARollupDef, CYTEZAMappingSource and CYTEZAMappingData. It fills them from QuickBooks, a
''' partner database, a user-defined ODBC source, the repository or an XML file, and pushes them
''' back to the repository. Most methods signal success with an empty string or False and failure
''' with a message or True, logging exceptions instead of rethrowing them.
''' </summary>
Public Class CYTEZAManagement

    ''' <summary>
    ''' Created in the constructor; supplies the partner id, the machine GUID and the license server
    ''' connection used by the GLX, partner and default-model paths.
    ''' </summary>
    Public License As LicenseManagement
    Public Security As SecurityManagement
    ''' <summary>
    ''' Set to True when the user cancels a company selection or a partner pull finds no records;
    ''' nothing in this class resets it, so it stays True for the rest of the instance's life.
    ''' </summary>
    Public isCancelled As Boolean = False
    ''' <summary>
    ''' Set once by the constructor and passed explicitly to many local reads and writes; the push,
    ''' update and reload paths read My.Settings.dsTmpFile directly, so the two only agree when the
    ''' constructor got "default".
    ''' </summary>
    Dim dbToUse As String = ""
    ''' <summary>
    ''' Starts at 1 and is overwritten by loadFiletoLocalDb with the version from a loaded file's
    ''' single CYTEZAModelData row.
    ''' </summary>
    Public iModelVersion As Integer = 1
    ''' <summary>
    ''' Copied from the sourceType column of CYTEZAModelData when a file with exactly one model row
    ''' is loaded.
    ''' </summary>
    Public sModelType As String = "UserDefined"
    ''' <summary>
    ''' Holds the full wrapped query, subquery plus SourcePk filter, built by the user-defined
    ''' branch of LoadCYTEZAModel and left public for callers to read afterwards.
    ''' </summary>
    Public strSourceSqlWhere As String = ""
    ''' <summary>
    ''' Assigned from QBfm only when the QuickBooks branch of LoadCYTEZAModel refreshes the account
    ''' list.
    ''' </summary>
    Dim lQBFunctions As QBFunctions
    ''' <summary>
    ''' Used to check the QuickBooks session, read the company GUID and name, and obtain the
    ''' QBFunctions for the account refresh.
    ''' </summary>
    Dim QBfm As New QBFileManagement
    ''' <summary>
    ''' Given to the constructor; supplies the repository connection strings for the PARTNER branch
    ''' and is handed to the activation form.
    ''' </summary>
    Dim lpartnersettings As PartnerSettings

    ''' <summary>
    ''' The literal "default" is a sentinel: with it, or with the argument omitted, the temporary
    ''' database comes from My.Settings.dsTmpFile; any other string is used as the database itself.
    ''' </summary>
    Public Sub New(ByVal passedpartnersettings As PartnerSettings, Optional ByVal strtemptempdb As String = "default")
        If strtemptempdb = "default" Then
            dbToUse = My.Settings.dsTmpFile
        Else
            dbToUse = strtemptempdb
        End If
        License = New LicenseManagement
        lpartnersettings = passedpartnersettings
    End Sub

    ''' <summary>
    ''' Builds an ODBC connection string from the DSN name, so "Accounting" becomes
    ''' "DSN=Accounting". On an exception it logs the SQL and the function returns Nothing rather
    ''' than a table.
    ''' </summary>
    Public Function getMappingData(ByVal strSourceSql As String, ByVal strODBCDataSource As String) As DataTable
        Try

            getMappingData = getDatabaseRecords(strSourceSql, "DSN=" & strODBCDataSource & "", "")
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in CYTEZAManagement.getMappingData: " & strSourceSql)
        End Try
    End Function

    Public Sub LoadLocalMappingSource(ByVal strAction As String, Optional strSourcePk As String = "", Optional strSourceName As String = "", Optional ByVal strDestinationdsn As String = "")
        Dim strsql As String
        Dim strCompanyName As String
        Try
            ' The action is upper-cased before matching, so "qb" and "QB" take the same branch; an
            ' action outside the listed codes matches no case and leaves every table untouched.
            Select Case UCase(strAction)
                Case "COA", "QBCOA", "QB"
                    ' Clearing first means the table holds only the accounts of the one company
                    ' being loaded.
                    strsql = "Delete from CYTEZAMappingSource"
                    ExecuteSqlinTempDB(strsql)
                    ' Classifies each account by type: Income, Expense, OtherIncome, OtherExpense
                    ' and CostOfGoodsSold become 'Income Statement', Nonposting gets an empty
                    ' filter, and any other type, for example Bank, becomes 'Balance Sheet'.
                    Dim tblAcct As DataTable = getDatabaseRecords("select  ActiveFileGuid, AccountListId , ParentRefListId , AccountNumber ,  AccountName , Accounttype , Active,case Accounttype  when 'Income' then 'Income Statement'    when 'Expense' then 'Income Statement'  when 'OtherIncome' then 'Income Statement'  when 'OtherExpense' then 'Income Statement'  when 'CostOfGoodsSold' then 'Income Statement'  when 'Nonposting' then ''  else 'Balance Sheet' end as modelfilter from tblaccounts", dbToUse)
                    For Each drAcct In tblAcct.Rows
                        ' Description joins number and name with " - ", so account 4000 named
                        ' Sales becomes "4000 - Sales"; Active is appended unquoted.
                        strsql = "Insert into CYTEZAMappingSource (SourcePk,RowPk,RowPkParent,Description,ModelFilter,ActiveFlag) values('" & ic(drAcct("ActiveFileGuid").ToString) & "','" & ic(drAcct("AccountListId").ToString) & "','" & ic(drAcct("ParentRefListId").ToString) & "','" & ic(drAcct("AccountNumber").ToString) & " - " & ic(drAcct("AccountName").ToString) & "','" & ic(drAcct("modelfilter").ToString) & "'," & drAcct("Active") & ")"
                        ExecuteSqlinTempDB(strsql)
                        ' When no source pk was passed in, the GUID of the first account becomes
                        ' the pk recorded in CYTEZADataSource below.
                        If strSourcePk = "" Then strSourcePk = drAcct("ActiveFileGuid").ToString
                    Next
                    strsql = "Delete from CYTEZADataSource"
                    ExecuteSqlinTempDB(strsql)
                    ' Refreshes tblfilesinUse before it is read; the company name comes from its
                    ' first row.
                    updateTmpTblFilesInUse()
                    strsql = "Select * from tblfilesinUse"
                    tblAcct = getDatabaseRecords(strsql, dbToUse)
                    If tblAcct.Rows.Count > 0 Then
                        strCompanyName = tblAcct.Rows(0)("companyname").ToString
                    End If
                    ' Marks the source as the local chart of accounts with the fixed codes COA, QB
                    ' and QBCOA and SourceType COA.
                    strsql = "Insert into CYTEZADataSource (SQLsourcename,dsnName, sourcesql,SourceType,Sourcepk,SourceName) values('COA','QB','QBCOA','COA','" & ic(strSourcePk) & "','" & ic(strCompanyName) & "')"
                    ExecuteSqlinTempDB(strsql)

                Case "UPL", "QBO", "SAGE"

                    ' We are comming from the cloud
                    'so now we need to go to the cloud and pull the chartofaccounts records for a specific company

                    strsql = "Delete from CYTEZAMappingSource"
                    ExecuteSqlinTempDB(strsql)
                    Dim tblAcct As DataTable

                    ' Applies the same classification as the QuickBooks branch, but reads
                    ' chartofaccounts through the destination connection and keeps only the
                    ' company whose activeFileGuid equals strSourcePk.
                    tblAcct = getDatabaseRecordsSQL(strDestinationdsn, "select  ActiveFileGuid, AccountListId , ParentRefListId , AccountNumber ,  AccountName , Accounttype , Active,case Accounttype  when 'Income' then 'Income Statement'    when 'Expense' then 'Income Statement'  when 'OtherIncome' then 'Income Statement'  when 'OtherExpense' then 'Income Statement'  when 'CostOfGoodsSold' then 'Income Statement'  when 'Nonposting' then ''  else 'Balance Sheet' end as modelfilter from chartofaccounts where activeFileGuid = '" & ic(strSourcePk) & "'")
                    For Each drAcct In tblAcct.Rows
                        strsql = "Insert into CYTEZAMappingSource (SourcePk,RowPk,RowPkParent,Description,ModelFilter,ActiveFlag) values('" & ic(drAcct("ActiveFileGuid").ToString) & "','" & ic(drAcct("AccountListId").ToString) & "','" & ic(drAcct("ParentRefListId").ToString) & "','" & ic(drAcct("AccountNumber").ToString) & " - " & ic(drAcct("AccountName").ToString) & "','" & ic(drAcct("modelfilter").ToString) & "'," & drAcct("Active") & ")"
                        ExecuteSqlinTempDB(strsql)
                    Next
                    ' we need to ensure we have a company name attached
                    strsql = "Delete from CYTEZADataSource"
                    ExecuteSqlinTempDB(strsql)
                    ' The company name is read from the company table for the same GUID; the data
                    ' source row below uses COA for its name, DSN, SQL and type fields.
                    strsql = "Select * from company where activeFileGuid = '" & ic(strSourcePk) & "'"
                    tblAcct = getDatabaseRecordsSQL(strDestinationdsn, strsql)
                    If tblAcct.Rows.Count > 0 Then
                        strCompanyName = tblAcct.Rows(0)("companyname").ToString
                    End If
                    strsql = "Insert into CYTEZADataSource (SQLsourcename,dsnName, sourcesql,SourceType,Sourcepk,SourceName) values('COA','COA','COA','COA','" & ic(strSourcePk) & "','" & ic(strCompanyName) & "')"
                    ExecuteSqlinTempDB(strsql)
            End Select
        Catch ex As Exception
            ' A failure is logged together with the last SQL built; the Sub returns normally, so
            ' the caller learns of it only from the log.
            writeOutToLog(ex, True, "Error Loading: CYTEZADataSource " & strsql)
        End Try
    End Sub
    ''' <summary>
    ''' Fills CYTEZAMappingSource from the source described in the single CYTEZADataSource row,
    ''' choosing the branch by SourceType. Returns "" on success and a user message otherwise. The
    ''' PARTNER branch returns whatever LoadahaMappingSource returns, and a new status form is
    ''' created when none is passed.
    ''' </summary>
    Public Function LoadCYTEZAModel(Optional ByVal isModelUpdate As Boolean = False, Optional lMultistepStatus As frmMultiStepStatus = Nothing) As String
        LoadCYTEZAModel = ""
        Try
            Dim tbl, tbl2 As DataTable
            Dim SQLSourceName As String = ""
            Dim dsnName As String = ""
            Dim SourceSql As String = ""
            Dim SourcePkSql As String = ""
            Dim SourceType As String = ""
            Dim Sourcepk As String = ""
            Dim SourceName As String = ""
            Dim SelectedSourceName As String = ""
            Dim QBSource As String = ""
            Dim StrModelDefined As String = ""

            'if we are dealing with a compass native file, clear out the modelname from the rollupdef table.
            tbl = getDatabaseRecords("Select distinct Modelname from CYTEZARollupDef", dbToUse)
            ' Only the last distinct model name read survives the loop. If that name is empty, or
            ' the table has no rows, every rollup row is stamped with the name held in
            ' CYTEZAModelData, and the subquery expects a single row there.
            For Each dr In tbl.Rows
                StrModelDefined = dr("ModelName").ToString
            Next
            If StrModelDefined = "" Then
                ExecuteSqlinTempDB("Update CYTEZARollupDef set modelName = (Select ModelName from CYTEZAModelData)", dbToUse)
            End If

            If isModelUpdate Then Return "" ' if we are just updating the model and not starting a new mapping file, lets get out of dodge

            ' Only one data source is supported; two or more rows raise an exception, which the
            ' Catch below turns into the generic support message.
            tbl = getDatabaseRecords("Select * from CYTEZADataSource", dbToUse)
            If tbl.Rows.Count > 1 Then
                LoadCYTEZAModel = "99"
                Throw New Exception("Too many rows in the CYTEZA DataSource table")
            End If

            '' so now we need to figure out what we are bringing in.
            For Each dr In tbl.Rows
                ' With zero rows every field stays empty and SourceType "" matches no branch, so
                ' the method returns "" having loaded nothing.
                SQLSourceName = dr("SqlSourceName").ToString
                dsnName = dr("DsnName").ToString
                SourceSql = dr("SourceSql").ToString
                SourcePkSql = dr("SourcePkSql").ToString
                SourceType = dr("SourceType").ToString
                Sourcepk = dr("Sourcepk").ToString
                SourceName = dr("SourceName").ToString
            Next

            If lMultistepStatus Is Nothing Then
                lMultistepStatus = New frmMultiStepStatus
            End If

            Dim tmpBool As Boolean = False

            ' Upper-casing makes the match case-insensitive. QB reloads from the open QuickBooks
            ' company, PARTNER hands off to LoadahaMappingSource, and USERDEFINED pulls through
            ' the stored ODBC SQL.
            Select Case UCase(SourceType)
                Case "QB"
                    If Not QBfm.isQuickBooksSessionRunning Then
                        Return "Unable to make a valid Quickbooks connection"
                    End If
                    ' strGuidForCompanyFile is not declared in this class, so this assignment also
                    ' changes the company GUID seen by other code.
                    strGuidForCompanyFile = QBfm.GuidForCompanyFile
                    QBSource = QBfm.CompanyName

                    'Now we need to ensure we have the right QB file that was used to create the original
                    ' source .tmpmap file. 
                    If Sourcepk <> getActiveGuid() Then
                        Return "Attached QuickBooks File does not match CYTEZA file being loaded"
                    End If
                    ' Reached only after the GUID check, so the sync data, the account refresh and
                    ' the mapping source all come from the company the mapping file was built for.
                    Dim tblSync As New SyncData
                    tblSync.GetSyncData(SourceSql)

                    ' now need to pickup a new coa file from QuickBooks
                    lQBFunctions = QBfm.mQBFunctions
                    ' Order matters here: the account list is refreshed and updateTmpTblAccounts
                    ' runs before LoadMappingSourceFromQB reads tblaccounts.
                    Dim lQBAccountManagement As New QBAccountManagement(lQBFunctions, lMultistepStatus)
                    lQBAccountManagement.UpdateListofAccounts()
                    updateTmpTblAccounts()

                    LoadMappingSourceFromQB("QBCOA", QBSource)  ' here we are just loading the mapping source, not the mapping data. That comes in a different step.

                Case "PARTNER"
                    ' The row's dsnName is passed as the source type, so for partner rows it
                    ' selects the COA, SRC, QB or USERDEFINED branch of LoadahaMappingSource; that
                    ' USERDEFINED branch calls back into this method.
                    LoadCYTEZAModel = LoadahaMappingSource(dsnName, SQLSourceName, Sourcepk, lMultistepStatus, lpartnersettings.cytezaRepositoryConnectionString, lpartnersettings.glxRepositoryConnectionString)
                    Exit Function
                Case "USERDEFINED"
                    ' Without a pk query no company check or selection happens; the Sourcepk
                    ' already saved in the data source row, if any, filters the pull below.
                    If SourcePkSql <> "" Then

                        ' So at this point, we have a source that Cyteza will let us pull some data from
                        ' we need to know if we have a specific company they want to map to
                        ' if so, we need to give them the option to map entirely to that company
                        ' or add to it if there is an existing map there already.

                        '' first we need to determine if the SQL the User provided us returns a single company
                        '' if we can, then we will exclude that file from being loaded(and we need a way to do this during the pull)

                        Dim tblMappingDataSource As DataTable = getMappingData(SourcePkSql, Trim(dsnName))   '' This gets a list of source pk from the system
                        ' The pk query must return SourcePk and CompanyName columns; an empty list
                        ' stops the load before anything local is changed.
                        If tblMappingDataSource.Rows.Count = 0 Then
                            Return "We could not find any records that were defined as PK"
                        End If
                        '' we now need to verify that our sourcePk is still on the system
                        ''

                        '' so here, we realy only want to do this if we have a file that already has data. 
                        If Sourcepk = "" And SourceName = "" Then ' no need to do anything check as this is the first time we are pulling data for this file
                            tmpBool = False
                        Else
                            ' tmpBool becomes True only when the saved pk and company name appear
                            ' together in one row of the list. A changed pk or a renamed company
                            ' leaves it False, warns the user, and forces the selection dialog
                            ' when the list has several rows.
                            For Each dr In tblMappingDataSource.Rows
                                If dr("sourcepk").ToString = Sourcepk And dr("CompanyName").ToString = SourceName Then
                                    tmpBool = True
                                    Exit For
                                End If
                            Next
                            If tmpBool = False Then
                                MsgBox("Source has changed since the file was saved. You MUST pick the right company name to save your mappings")
                            End If
                        End If

                        ' With a single company, the saved name must match it or the load stops; a
                        ' blank saved name accepts the company. That company's pk and name then
                        ' replace the saved ones.
                        If tblMappingDataSource.Rows.Count = 1 Then ''there is only one company, so we then need to ensure that is our source pk
                            If SourceName <> "" And SourceName <> tblMappingDataSource.Rows(0)("CompanyName").ToString Then
                                MsgBox(tblMappingDataSource.Rows(0)("CompanyName").ToString & "<> " & SourceName & " so we are not loading")
                                Return "Company currently loaded is not the same as the one previously saved in this mapping file. Danger - Mappings will be lost."
                            End If
                            Sourcepk = tblMappingDataSource.Rows(0)("SourcePk").ToString
                            SelectedSourceName = tblMappingDataSource.Rows(0)("CompanyName").ToString
                        Else
                            ' With several companies the dialog appears only when the saved pair
                            ' was not found. When it was found, the saved Sourcepk is kept and
                            ' SelectedSourceName stays empty, so the data source row is not
                            ' rewritten.
                            If tmpBool = False Then
                                Dim strSelectguid As New frmCYTEZAGuidSelect(tblMappingDataSource, "SRC")
                                strSelectguid.ShowDialog()
                                ' An empty selected name is treated as a cancel; the selection
                                ' form is disposed before every return from this block.
                                If strSelectguid.strSelectedSourceName = "" Then 'User cancelled the selection, or there were no rows found
                                    strSelectguid.Dispose()
                                    Return "Process cancelled by user"
                                End If

                                ' now we need to reload decsion we have made. 
                                If SourceName <> "" And SourceName <> strSelectguid.strSelectedSourceName Then
                                    strSelectguid.Dispose()
                                    Return "Error: Selected company name and previously mapped names are not the same."
                                End If
                                ' The pk is taken only after the name check passes; the isCanceled
                                ' check below also disposes the status form, which the empty-name
                                ' cancel above does not.
                                Sourcepk = strSelectguid.strSelectedSourcepk
                                SelectedSourceName = strSelectguid.strSelectedSourceName
                                If strSelectguid.isCanceled = True Then
                                    isCancelled = True
                                    strSelectguid.Dispose()
                                    lMultistepStatus.Dispose()
                                    Return "Process cancelled by user"
                                End If
                                strSelectguid.Dispose()
                            End If
                        End If
                    End If

                    ' at this point if we have a SourcePk lets get going to get our data
                    Dim strWhere As String = ""
                    ' Without a pk the pull is unfiltered and brings back every row the source SQL
                    ' returns.
                    If Sourcepk <> "" Then
                        strWhere = " where SourcePk = '" & ic(Sourcepk) & "'"
                    End If

                    'Pull the data

                    Dim strSourceSqlStatement As String = "select * from (" & SourceSql & ") as SourceSQL"
                    ' Wraps the stored SQL as a derived table so the SourcePk filter works
                    ' whatever the inner query is, e.g. "select * from (select ...) as SourceSQL
                    ' where SourcePk = 'ABC'". The inner query must therefore expose a SourcePk
                    ' column.
                    strSourceSqlWhere = strSourceSqlStatement & strWhere
                    Dim tblMappingSource As DataTable = getMappingData(strSourceSqlWhere, Trim(dsnName))
                    If tblMappingSource.Rows.Count = 0 Then
                        Return "There are No records Found for Sql Provided"
                    End If

                    ' Persists the company chosen above; skipped when no choice was made, so the
                    ' saved row stays as it was.
                    If SelectedSourceName <> "" Then 'File might have been created prior to this field being updated
                        ExecuteSqlinTempDB("Update CYTEZADatasource set Sourcename = '" & ic(SelectedSourceName) & "', SourcePk = '" & ic(Sourcepk) & "'")
                    End If

                    Dim strAccountType As String = ""
                    Dim cnt As Integer = 0
                    lMultistepStatus.MyProgressBar.Minimum = 0
                    lMultistepStatus.CurrentRecordNumber.Text = 0
                    ' The bar runs from 0 to rows-1 with step 1, so for 10 rows Maximum is 9 and
                    ' the tenth PerformStep stays at 9. The zero-row case has already returned, so
                    ' Maximum is never negative here.
                    lMultistepStatus.MyProgressBar.Maximum = tblMappingSource.Rows.Count - 1
                    lMultistepStatus.lblMaximumRecord.Text = tblMappingSource.Rows.Count - 1
                    lMultistepStatus.MyProgressBar.Value = 0
                    lMultistepStatus.MyProgressBar.Step = 1
                    lMultistepStatus.Refresh()

                    ' The old mapping source is cleared only after the new pull returned rows, so
                    ' an empty or failed query leaves the previous accounts in place.
                    ExecuteSqlinTempDB("Delete from CYTEZAMappingSource")
                    Dim tmpActiveFlag As Boolean
                    For Each dr In tblMappingSource.Rows
                        ' Each source row must expose SourcePk, RowPk, RowPkParent, Description,
                        ' ModelFilter, Accounttype, isActive and Balance; a missing column throws
                        ' and the Catch returns the generic error. Only the text "Active" counts
                        ' as active.
                        strAccountType = getAccountType(dr("Accounttype").ToString)
                        If dr("isActive").ToString = "Active" Then
                            tmpActiveFlag = True
                        Else
                            tmpActiveFlag = False
                        End If

                        ExecuteSqlinTempDB("Insert into CYTEZAMappingSource (SourcePk,RowPk,RowPkParent,Description,ModelFilter,AccountType,ActiveFlag, accountbalance) values('" & ic(Trim(dr("SourcePk").ToString)) & "','" & ic(Trim(dr("RowPk").ToString)) & "','" & ic(Trim(dr("RowPkParent").ToString)) & "','" & ic(Trim(dr("Description").ToString)) & "','" & ic(Trim(dr("ModelFilter").ToString)) & "','" & ic(strAccountType) & "'," & tmpActiveFlag & ",'" & ic(dr("Balance").ToString) & "')")

                        cnt = cnt + 1
                        lMultistepStatus.MyProgressBar.PerformStep()
                        lMultistepStatus.CurrentRecordNumber.Text = cnt
                        lMultistepStatus.Refresh()
                        ' DoEvents lets the status form handle its Cancel click between inserts; a
                        ' cancel stops after the current row and leaves CYTEZAMappingSource partly
                        ' filled.
                        Application.DoEvents()
                        If lMultistepStatus.getIsCanceled Then
                            LoadCYTEZAModel = "Process Cancelled By User"
                            Exit Function
                        End If
                    Next
                    lMultistepStatus.CurrentRecordNumber.Text = cnt - 1
                    lMultistepStatus.Refresh()
            End Select
        Catch ex As Exception
            ' Every exception ends here with the same message, including the too-many-rows one
            ' above; the detail reaches only the log.
            LoadCYTEZAModel = "Unexpected error loading data - Contact Support"
            writeOutToLog(ex, True, "")
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the local mapping from the repository for the model, version, source type, SQL
    ''' source and company in the pointer: first the rollup definitions, then the mapping data, then
    ''' the data source and model rows. Returns "" on success, otherwise a message, and updates
    ''' steps named "Sync Rollup Definition", "Sync Mapping Data" and "Sync Data Source" on the
    ''' status form.
    ''' </summary>
    Public Function loadCYTEZAModelFromCloud(ByVal myCYTEZAPointer As CYTEZAPointer, ByVal iPartnerid As Integer, ByVal strCytezaRepositorydsn As String, ByVal mMultistepStatus As frmMultiStepStatus)

        Dim strsql As String = ""
        Dim tbl As DataTable
        Dim strerrmsg As String = ""
        Dim cCnt As Integer = 0 'debug line
        Dim iRowCount As Integer = 0
        ' Repository mapping rows are keyed by source type and SQL source name joined with "^", so
        ' SRC and GL give "SRC^GL". Update_MappingData writes the same form, so both sides must
        ' build it identically.
        Dim SQLSourceName As String = myCYTEZAPointer.SourceType & "^" & myCYTEZAPointer.SQLSourceName

        'lets start by adding installing the CYTEZARollupdef
        Try
            mMultistepStatus.UpdateStepstatus("Sync Rollup Definition", "Running")
            mMultistepStatus.Refresh()
            ' The local rollup table is cleared before the repository is queried, so an empty
            ' result below leaves it empty.
            ExecuteSqlinTempDB("Delete from CYTEZARollupDef")
            strsql = "Select * from RollupDef where ModelName = '" & ic(myCYTEZAPointer.ModelName) & "' and modelversion = " & myCYTEZAPointer.ModelVersion
            tbl = getDatabaseRecordsSQL(strCytezaRepositorydsn, strsql)
            '' do something here to verify that we got the data we needed
            If tbl.Rows.Count < 1 Then
                Return "We seem to have an issue pulling from the CYTEZARollupDef Table"
            End If
            'There has to be easier way to do this part!!!!!!!
            mMultistepStatus.MyProgressBar.Minimum = 0
            mMultistepStatus.CurrentRecordNumber.Text = 0
            mMultistepStatus.MyProgressBar.Maximum = tbl.Rows.Count - 1
            mMultistepStatus.lblMaximumRecord.Text = tbl.Rows.Count - 1
            mMultistepStatus.MyProgressBar.Value = 0
            mMultistepStatus.MyProgressBar.Step = 1
            mMultistepStatus.Refresh()
            ' Repository column names differ from local ones: DataLinkAccount goes to
            ' AlternateMapping, StandardRollup1 to 3 go to [Standard-Rollup-1] to [3], and Active
            ' goes to activeflag. The model version comes from the pointer, not from the row.
            For Each dr In tbl.Rows
                strsql = "Insert into CYTEZARollupDef (ModelName, modelVersion, standardpk, StandardName, ModelFilter, AlternateMapping, [Standard-Rollup-1], [Standard-Rollup-2],[Standard-Rollup-3],activeflag) values('" & ic(dr("ModelName").ToString) & "'," & myCYTEZAPointer.ModelVersion & ",'" & ic(dr("standardpk").ToString) & "','" & ic(dr("StandardName").ToString) & "','" & ic(dr("ModelFilter").ToString) & "','" & ic(dr("DataLinkAccount").ToString) & "','" & ic(dr("StandardRollup1").ToString) & "','" & ic(dr("StandardRollup2").ToString) & "','" & ic(dr("StandardRollup3").ToString) & "'," & dr("Active") & ")"
                ExecuteSqlinTempDB(strsql)
                cCnt = cCnt + 1 'Debug line
                mMultistepStatus.MyProgressBar.PerformStep()
                mMultistepStatus.CurrentRecordNumber.Text = cCnt
                mMultistepStatus.Refresh()
                Application.DoEvents()
                If mMultistepStatus.getIsCanceled Then
                    Return "Process Cancelled By User"
                End If

            Next

            '' push the data
            mMultistepStatus.UpdateStepstatus("Sync Rollup Definition", "Complete")
            mMultistepStatus.UpdateStepstatus("Sync Mapping Data", "Running")

            mMultistepStatus.Refresh()

            ' A zero-row result does not stop the method; the model is then loaded with no
            ' mappings.
            ExecuteSqlinTempDB("Delete from CYTEZAMappingdata")
            strsql = "Select * from MappingData where ModelName = '" & ic(myCYTEZAPointer.ModelName) & "'  and sourcename = '" & ic(SQLSourceName) & "' and sourcepk = '" & ic(myCYTEZAPointer.Sourcepk) & "' and modelversion = " & myCYTEZAPointer.ModelVersion
            tbl = getDatabaseRecordsSQL(strCytezaRepositorydsn, strsql)
            ' An empty result is counted as one row, so the progress bar's Maximum becomes 0
            ' instead of -1, which a ProgressBar does not accept.
            If tbl.Rows.Count > 0 Then
                iRowCount = tbl.Rows.Count
            Else
                iRowCount = 1
            End If

            cCnt = 0
            mMultistepStatus.MyProgressBar.Value = 0
            mMultistepStatus.MyProgressBar.Step = 1
            mMultistepStatus.CurrentRecordNumber.Text = 0
            mMultistepStatus.MyProgressBar.Maximum = iRowCount - 1
            mMultistepStatus.lblMaximumRecord.Text = iRowCount - 1

            For Each dr In tbl.Rows
                strsql = "Insert into CYTEZAMappingData (Sourcepk, RowPk, StandardPk, Modelname, ModelVersion, SourceName) values('" & ic(dr("Sourcepk").ToString) & "','" & ic(dr("RowPk").ToString) & "','" & ic(dr("StandardPk").ToString) & "','" & ic(dr("Modelname").ToString) & "'," & myCYTEZAPointer.ModelVersion & ",'" & ic(dr("SourceName").ToString) & "')"
                ExecuteSqlinTempDB(strsql)
                cCnt = cCnt + 1
                mMultistepStatus.MyProgressBar.PerformStep()
                mMultistepStatus.CurrentRecordNumber.Text = cCnt
                mMultistepStatus.Refresh()
                Application.DoEvents()
                If mMultistepStatus.getIsCanceled Then
                    Return "Process Cancelled By User"
                End If

            Next

            mMultistepStatus.UpdateStepstatus("Sync Mapping Data", "Complete")
            mMultistepStatus.UpdateStepstatus("Sync Data Source", "Running")
            mMultistepStatus.Refresh()

            ' A cancel before this point returns with the rollup or mapping tables already
            ' replaced or partly filled, while the data source and model rows still hold their old
            ' values.
            ExecuteSqlinTempDB("Delete from CYTEZADataSource")
            ExecuteSqlinTempDB("Delete from CYTEZAModelData")

            cCnt = 0
            mMultistepStatus.MyProgressBar.Value = 0
            mMultistepStatus.MyProgressBar.Step = 1
            mMultistepStatus.CurrentRecordNumber.Text = 0
            mMultistepStatus.MyProgressBar.Maximum = 1
            mMultistepStatus.lblMaximumRecord.Text = 1


            Dim strdsname As String = ""
            Dim strsourcesql As String = ""
            Dim strsourcepksql As String = ""

            ' The source SQL definition is optional: unless exactly one row matches, the DSN and
            ' both SQL statements are stored empty.
            strsql = "Select * from tblSourceSql where sqlSourceName = '" & ic(myCYTEZAPointer.SQLSourceName) & "'"
            tbl = getDatabaseRecordsSQL(strCytezaRepositorydsn, strsql)
            If tbl.Rows.Count = 1 Then
                strdsname = tbl.Rows(0)("dsnName").ToString
                strsourcesql = tbl.Rows(0)("SourceSqlStatement").ToString
                strsourcepksql = tbl.Rows(0)("SourcePkSqlStatement").ToString
            End If
            strsql = "Insert into CYTEZADataSource (SqlSourceName, dsnName, SourceSql, SourcePkSql , SourceType, Sourcepk, sourceName) values('" & ic(myCYTEZAPointer.SQLSourceName) & "','" & ic(strdsname) & "','" & ic(strsourcesql) & "','" & ic(strsourcepksql) & "','" & ic(myCYTEZAPointer.SourceType) & "','" & ic(myCYTEZAPointer.Sourcepk) & "','" & ic(myCYTEZAPointer.SourceName) & "')"
            ExecuteSqlinTempDB(strsql)

            ' SourceFile is set to the model name itself.
            strsql = "Insert into CYTEZAModelData (ModelName, ModelVersion, SourceFile, SourceType) Values('" & ic(myCYTEZAPointer.ModelName) & "'," & myCYTEZAPointer.ModelVersion & ",'" & ic(myCYTEZAPointer.ModelName) & "','" & ic(myCYTEZAPointer.ModelSourceType) & "')"
            ExecuteSqlinTempDB(strsql)

            cCnt = cCnt + 1
            mMultistepStatus.MyProgressBar.PerformStep()
            mMultistepStatus.CurrentRecordNumber.Text = cCnt
            mMultistepStatus.Refresh()
            Application.DoEvents()
            If mMultistepStatus.getIsCanceled Then
                Return "Process Cancelled By User"
            End If

            mMultistepStatus.UpdateStepstatus("Sync Data Source", "Complete")

            mMultistepStatus.Refresh()

            ' strerrmsg is never changed, so reaching this line always returns "".
            Return strerrmsg

        Catch ex As Exception
            writeOutToLog(ex, True, "")
            Return "Unexpected Error in: loadCYTEZAModelFromCloud"
        End Try

    End Function
    ''' <summary>
    ''' Loads a company's chart of accounts from the GLX repository into both CYTEZAMappingSource
    ''' and tblAccounts. With no strSourcePk it lets the user pick a licensed company and rewrites
    ''' CYTEZADataSource. Returns "" or a message; a missing GLX connection string throws before the
    ''' Try, so that exception reaches the caller.
    ''' </summary>
    Public Function LoadGLXCOA(ByVal strSourceType As String, ByVal strSQLSourceName As String, ByVal strSourcePk As String, ByVal mMultistepStatus As frmMultiStepStatus, Optional ByVal strahaRepositoryDSN As String = "", Optional ByVal strGLXRepositoryDSN As String = "", Optional ByVal strResultServerType As String = "Prod", Optional strAddSteps As String = "Yes", Optional ByVal myLicActivate As LicActivate = Nothing) As String
        Dim strSql As String
        Dim cnt As Integer = 0
        Dim tbl As DataTable
        Dim strCompanyName As String = ""
        Dim iPartnerId As Integer = 0
        iPartnerId = License.getPartnerId(License.MachineGUID)
        If strGLXRepositoryDSN = "" Then
            Throw New Exception
        End If
        Dim strDataType As String
        ' With "Yes" the step is added here and marked complete at the end; otherwise the label
        ' reads "Building Model" and the completion update is skipped.
        If strAddSteps = "Yes" Then
            mMultistepStatus.AddStep("Getting Source Data from Partner Database")
            strDataType = "Getting Source Data from Partner Database"
        Else
            strDataType = "Building Model"
        End If
        mMultistepStatus.Refresh()
        '' Here we need to verify and ensure that we have a valid connection to the Partner DB
        If verifySQLConnection(strahaRepositoryDSN) Then
            Return "Unable to Connect to Partner database"
        Else
            mMultistepStatus.UpdateStepstatus("Verifying Connection", "Complete")
            mMultistepStatus.Refresh()
        End If
        Try

            mMultistepStatus.UpdateStepstatus("Building Model", "Running")
            mMultistepStatus.Refresh()
            ' Need to get an partner to pick the right coa
            ' if we get multiples, then we need to give the user the option of selecting the right one. 
            ' then we pass in the restrictior - where activeFileGuid = myGuid
            Dim PartnerRestriction As String = ""
            Dim strAuthorizedGUIDSList As String
            ' Selection happens only when no company was given; a given pk goes straight to
            ' loading its accounts and leaves CYTEZADataSource as it is.
            If strSourcePk = "" Then
                ' Partner machines see every company; other machines are limited to the GUIDs from
                ' GetAuthorizedGUIDS. The whole clause is upper-cased before SOURCEPK is replaced,
                ' so " where SourcePk in ('ab')" becomes " WHERE coa.ActiveFileGUID IN ('AB')".
                If Not License.isPartner(License.MachineGUID) Then
                    strAuthorizedGUIDSList = GetAuthorizedGUIDS(0, "SERVER")
                    strAuthorizedGUIDSList = Replace(UCase(strAuthorizedGUIDSList), UCase("SOURCEPK"), "coa.ActiveFileGUID")
                    ' An empty authorised list is replaced by a filter on a fixed value, so for a
                    ' non-partner the company query always keeps a where clause.
                    If strAuthorizedGUIDSList = "" Then
                        strAuthorizedGUIDSList = " where  coa.ActiveFileGUID = '123xxx'"
                    End If
                End If
                strSql = "select distinct coa.activefileguid, c.companyname from ChartOfAccounts coa inner join company c on coa.ActiveFileGUID = c.ActiveFileGUID " & strAuthorizedGUIDSList & " order by c.companyname"
                tbl = getDatabaseRecordsSQL(strGLXRepositoryDSN, strSql)
                ' A single company is taken without a dialog and several open the selection form;
                ' both paths check the license, and an unlicensed GUID stops the load.
                Dim iGUIDListCount = tbl.Rows.Count
                If iGUIDListCount = 0 Then
                    Return "No Company files available"
                Else
                    If iGUIDListCount = 1 Then
                        strSourcePk = tbl.Rows(0)("ActiveFileGuid")
                        strCompanyName = tbl.Rows(0)("CompanyName")
                        If isGUIDLicensed(strSourcePk, myLicActivate) = False Then
                            Return "Selected GUID is not licensed"
                        End If
                    Else
                        Dim strSelectguid As New frmCYTEZAGuidSelect(tbl, "COA")
                        strSelectguid.ShowDialog()
                        strSourcePk = strSelectguid.strSelectedSourcepk
                        strCompanyName = strSelectguid.strSelectedSourceName
                        ' Cancel or an empty pk disposes both forms, so the caller's status form
                        ' is unusable after this return.
                        If strSelectguid.isCanceled = True Or strSourcePk = "" Then
                            isCancelled = True
                            strSelectguid.Dispose()
                            mMultistepStatus.Dispose()

                            Return "Process cancelled by user"
                        End If
                        If isGUIDLicensed(strSourcePk, myLicActivate) = False Then
                            Return "Selected GUID is not licensed"
                        End If
                    End If
                End If
                ' Records the chosen company with dsnName 'QB', sourcesql 'QBCOA' and the caller's
                ' SQL source name and type.
                ExecuteSqlinTempDB("Delete from CytezaDataSource")
                strSql = "Insert into CYTEZADataSource (SQLsourcename, dsnName, sourcesql, SourceType, Sourcepk, SourceName) values('" & ic(strSQLSourceName) & "','QB','QBCOA','" & ic(strSourceType) & "','" & ic(strSourcePk) & "','" & ic(strCompanyName) & "')"
                ExecuteSqlinTempDB(strSql)
            End If ' if strSourcePK = "" Then

            ' The stored COA statement is completed by appending the GUID in quotes, e.g. ABC is
            ' appended as 'ABC', so it must be written to end where that value belongs.
            strSql = "  Select [SourceSqlStatement] from [tblSourceSQL] where [SQLSourceName] = 'COA'"

            tbl = getDatabaseRecordsSQL(strahaRepositoryDSN, strSql)
            If tbl.Rows.Count = 1 Then
                strSql = tbl.Rows(0)("SourceSqlStatement").ToString & "'" & ic(strSourcePk) & "'"
            End If
            tbl = getDatabaseRecordsSQL(strGLXRepositoryDSN, strSql)

            mMultistepStatus.UpdateStepstatus("Getting Source Data from Partner Database", "Running...")
            mMultistepStatus.MyProgressBar.Minimum = 0
            mMultistepStatus.CurrentRecordNumber.Text = 0
            mMultistepStatus.MyProgressBar.Maximum = tbl.Rows.Count - 1
            mMultistepStatus.lblMaximumRecord.Text = tbl.Rows.Count - 1
            mMultistepStatus.MyProgressBar.Value = 0
            mMultistepStatus.MyProgressBar.Step = 1
            mMultistepStatus.lblDataType.Text = strDataType

            ' Both tables are cleared before inserting, so tblAccounts ends up with only this
            ' company's accounts, matching the mapping source.
            ExecuteSqlinTempDB("Delete from CYTEZAMappingSource")
            ExecuteSqlinTempDB("Delete from tblAccounts")
            Dim strAccountType As String = ""
            For Each dr In tbl.Rows
                strAccountType = getAccountType(dr("Accounttype").ToString)
                strSql = "Insert into CYTEZAMappingSource (SourcePk,RowPk,RowPkParent,Description,ModelFilter,AccountType,AccountBalance,ActiveFlag) values('" & ic(dr("ActiveFileGuid").ToString) & "','" & ic(dr("AccountListId").ToString) & "','" & ic(dr("ParentRefListId").ToString) & "','" & ic(dr("AccountNumber").ToString) & " - " & ic(dr("AccountName").ToString) & "','" & ic(dr("modelfilter").ToString) & "','" & ic(strAccountType) & "','" & ic(dr("Balance").ToString) & "', " & dr("Active") & ")"
                ExecuteSqlinTempDB(strSql)

                strSql = "Insert into tblAccounts(ActiveFileGuid,AccountListId,AccountNumber,AccountName,AccountType, parentreflistid) values('" & ic(dr("ActiveFileGuid").ToString) & "','" & ic(dr("AccountListId").ToString) & "','" & ic(dr("AccountNumber").ToString) & "','" & ic(dr("AccountName").ToString) & "','" & ic(dr("AccountType").ToString) & "','" & ic(dr("ParentRefListId").ToString) & "')"
                ExecuteSqlinTempDB(strSql)

                mMultistepStatus.MyProgressBar.PerformStep()
                ' The label shows the count before it is incremented, so it reads 0 on the first
                ' row and rows-1 on the last.
                mMultistepStatus.CurrentRecordNumber.Text = cnt
                mMultistepStatus.Refresh()
                Application.DoEvents()
                cnt = cnt + 1
                If mMultistepStatus.getIsCanceled Then
                    Return "Process cancelled by user"
                End If
            Next
            If strAddSteps = "Yes" Then
                mMultistepStatus.UpdateStepstatus("Getting Source Data from Partner Database", "Complete")
            End If
            mMultistepStatus.Refresh()
            Return ""
        Catch ex As Exception
            writeOutToLog(ex, True, "")
            Return "Error While running LoadGLXCOA"
        End Try

    End Function

    ''' <summary>
    ''' Returns True when tblCustomerLicenses on the license server has a row for the GUID.
    ''' Otherwise the activation form decides, and when myLicActivate is passed its activation
    ''' details are copied into it so activation is not repeated. Any exception returns False.
    ''' </summary>
    Public Function isGUIDLicensed(ByVal strSourcePk As String, ByRef myLicActivate As LicActivate) As Boolean
        'first determine if this GUID is licensed
        Try
            Dim strSql = "select * from  tblCustomerLicenses where LicenseGuid = '" & ic(strSourcePk) & "'"
            Dim tblLic As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, strSql)
            If tblLic.Rows.Count = 0 Then
                Dim activate As New frmActivation(lpartnersettings)
                activate.ShowDialog()
                Dim strKeyAccepted = activate.ActivationOK
                ' Get the license activation details so this isn't done twice
                If myLicActivate IsNot Nothing Then
                    myLicActivate.licGuid = activate.ActlicGuid
                    myLicActivate.Moduleid = activate.Actmoduleid
                    myLicActivate.CustomerId = activate.ActCustomerid
                    myLicActivate.ActivationCode = activate.ActCode
                    myLicActivate.GuidType = activate.ActGuidType
                End If
                activate.Dispose()
                If strKeyAccepted Then
                    Return True
                Else
                    Return False
                End If
            Else ''licened
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Branches on the upper-cased strSourceType: QB is only logged, COA goes to LoadGLXCOA,
    ''' USERDEFINED reruns LoadCYTEZAModel, and SRC pulls account rows from a partner source
    ''' described in tblSourceSQL. Returns "" when a branch reaches skipEnd, otherwise a message.
    ''' </summary>
    Public Function LoadahaMappingSource(ByVal strSourceType As String, ByVal strSQLSourceName As String, ByVal strSourcePk As String, ByVal mMultistepStatus As frmMultiStepStatus, Optional ByVal strahaRepositoryDSN As String = "", Optional ByVal strGLXRepositoryDSN As String = "", Optional ByVal strResultServerType As String = "Prod", Optional strAddSteps As String = "Yes", Optional ByRef myLicActivate As LicActivate = Nothing) As String

        Dim strSql As String
        Dim cnt As Integer = 0
        Dim dsnName As String = ""
        Dim SourceSql As String = ""
        Dim SourcePkSql As String = ""
        Dim tbl As DataTable
        Dim strCount As String = 0
        Dim strCompanyName As String = ""
        Dim iPartnerId As Integer = 0
        iPartnerId = License.getPartnerId(License.MachineGUID)
        Try
            writeOutToLog("User Running option: " & UCase(strSourceType))
            Select Case UCase(strSourceType)
                Case "QB"
                    ' Nothing is loaded for QB here, yet the method returns "" as it does on
                    ' success.
                    writeOutToLog("User tried to load a QB file from the cloud")
                    GoTo skipEnd
                Case "COA"
                    Dim strDisplayText As String = LoadGLXCOA(strSourceType, strSQLSourceName, strSourcePk, mMultistepStatus, strahaRepositoryDSN, strGLXRepositoryDSN, strResultServerType, strAddSteps, myLicActivate)
                    If strDisplayText <> "" Then
                        Return strDisplayText
                    Else
                        GoTo skipEnd
                    End If
                Case "USERDEFINED"
                    'Here we need to verify if a model is defined in the rollupdefinition file, if so, then we need to load that one.
                    ' if it is not defined, lets load in example0
                    'if its a .tmpmap file, then we need to pull the current rollupdef in from the repository

                    '1st lets determine the model that we need to load, default is server
                    writeOutToLog("User selected to pull: " & strSourceType)
                    strSql = "Select * from tblSourceSql where SqlSourceName = '" & ic(strSQLSourceName) & "'"

                    tbl = getDatabaseRecordsSQL(strahaRepositoryDSN, strSql)
                    If tbl.Rows.Count = 1 Then
                        dsnName = tbl.Rows(0)("dsnName").ToString
                        SourceSql = tbl.Rows(0)("SourceSqlStatement").ToString
                        SourcePkSql = tbl.Rows(0)("SourcePkSqlStatement").ToString
                    End If

                    ' LoadCYTEZAModel works from the local CYTEZADataSource row; any message it
                    ' returns is replaced by one generic error.
                    If LoadCYTEZAModel() = "" Then
                        GoTo skipEnd
                    Else
                        Return "Error While running LoadahaMappingSource"
                    End If
                Case "SRC"
                    writeOutToLog("User selected to pull: " & strSourceType)
                    mMultistepStatus.Refresh()
                    '' Here we need to verify and ensure that we have a valid connection to the Partner DB
                    If verifySQLConnection(strahaRepositoryDSN) Then
                        Return "Unable to Connect to Partner database"
                    End If
                    mMultistepStatus.Refresh()
                    mMultistepStatus.UpdateStepstatus("Getting Source Data from Partner Database", "Running...")
                    mMultistepStatus.Refresh()
                    ' at this point we need to check to see if the "sourcepk" is provided
                    ' if it is not provided, then we need to show them the full list of lRecords.

                    If strSourcePk = "" Then
                        ' Both sides of the name comparison are upper-cased, so the lookup ignores
                        ' case; exactly one row must match.
                        strSql = "Select dsnname, SourcepkSQLStatement from tblSourceSQL where upper(SQLSourceName) = '" & ic(UCase(strSQLSourceName)) & "' "
                        tbl = getDatabaseRecordsSQL(strahaRepositoryDSN, strSql)
                        If tbl.Rows.Count <> 1 Then
                            writeOutToLog(strSql, True)
                            Return "Could not find a valid SQL statement to retrieve data"
                        Else
                            strSql = tbl.Rows(0)("SourcepkSQLStatement").ToString
                            dsnName = tbl.Rows(0)("dsnname").ToString
                            ' The connection is built from the stored DSN name, the server type
                            ' (Prod unless given) and the partner id read at the top of the
                            ' method.
                            Dim strConnect As String = getConnectionString(dsnName, strResultServerType, iPartnerId, "SRC")
                            Dim strWhere As String = ""
                            strSql = strSql & strWhere
                            tbl = getDatabaseRecordsSQL(strConnect, strSql)
                            Dim strSelectguid As New frmCYTEZAGuidSelect(tbl, "SRC")
                            ' Zero rows ends the load, one row is taken without a dialog, and more
                            ' rows open the selection form; each path that selects a company then
                            ' checks its license.
                            Select Case tbl.Rows.Count
                                Case 0
                                    If strSelectguid.strSelectedSourcepk = "" Then
                                        isCancelled = True
                                        strSelectguid.Dispose()
                                        writeOutToLog("No Records found for following sql: " & strSql)
                                        Return "No  records found for current user"
                                    End If
                                Case 1
                                    ' The loop runs over the single row, so it simply copies that
                                    ' row's pk and company name.
                                    For Each dr In tbl.Rows
                                        strSourcePk = dr("sourcepk").ToString
                                        strCompanyName = dr("CompanyName").ToString
                                    Next
                                    If isGUIDLicensed(strSourcePk, myLicActivate) = False Then
                                        Return "Selected GUID is not licensed"
                                    Else
                                        writeOutToLog("user licensed GUID : " & strSourcePk & " for cyteza management", False)
                                        strSelectguid.Dispose()
                                    End If
                                Case Is > 1
                                    strSelectguid.ShowDialog()
                                    strSourcePk = strSelectguid.strSelectedSourcepk
                                    strCompanyName = strSelectguid.strSelectedSourceName
                                    ' A cancel also disposes the caller's status form and marks
                                    ' the instance cancelled.
                                    If strSelectguid.isCanceled = True Then
                                        isCancelled = True
                                        strSelectguid.Dispose()
                                        mMultistepStatus.Dispose()
                                        Return "Process cancelled by user"
                                    End If
                                    If isGUIDLicensed(strSourcePk, myLicActivate) = False Then
                                        Return "Selected GUID is not licensed"
                                    Else
                                        writeOutToLog("user licensed GUID : " & strSourcePk & " for cyteza management", False)
                                        strSelectguid.Dispose()
                                    End If
                            End Select
                            strSelectguid.Dispose()
                        End If
                    Else
                        '' This happens when we are reloading a session
                        '' make call here to SQL to get company name and dis
                        strSql = "Select * from CYTEZADataSource"
                        ' On a reload the pk comes from the caller and only the company name is
                        ' read back from the local data source, which must hold exactly one row.
                        tbl = getDatabaseRecords(strSql, My.Settings.dsTmpFile)
                        If tbl.Rows.Count = 1 Then
                            strCompanyName = tbl.Rows(0)("SourceName").ToString
                        Else
                            Return "Multiple records found in CYTEZADataSource"
                        End If

                    End If
                    '' At this point, we know that the user has selected the guid that they want to load. 
                    '' and we must have the dsnname, companyname, Startpk and dsn Other well defined
                    Dim connect As String = ""
                    ' The source SQL and DSN are read again from tblSourceSQL by exact name, and
                    ' that name must match exactly one row.
                    dsnName = ""
                    '' Now we need to get the Source Pk and Source Sql
                    strSql = "  Select * from [tblSourceSQL] where [SQLSourceName] = '" & ic(strSQLSourceName) & "'"
                    tbl = getDatabaseRecordsSQL(strahaRepositoryDSN, strSql)
                    If tbl.Rows.Count <> 1 Then
                        Return "We are unable to find the sql that needs to be run for your request. Contact Support"
                    End If
                    strSql = tbl.Rows(0)("SourceSqlStatement").ToString
                    dsnName = tbl.Rows(0)("dsnName").ToString
                    connect = getConnectionString(UCase(dsnName), UCase(strResultServerType), iPartnerId, "SRC")
                    ' Filters the stored query as a subquery, e.g. "Select * from ( select ... )
                    ' src where sourcepk = 'ABC'". The stored SQL must expose sourcepk, and the
                    ' inserts below also need RowPk, RowPkParent, description, modelFilter,
                    ' AccountType and Active.
                    strSql = "Select * from ( " & strSql & ") src where sourcepk = '" & ic(strSourcePk) & "'"

                    tbl = getDatabaseRecordsSQL(connect, strSql)
                    ' An empty pull disposes the status form and marks the instance cancelled
                    ' before returning.
                    If tbl.Rows.Count = 0 Then

                        mMultistepStatus.Dispose()
                        isCancelled = True
                        Return "No Records Found for File Selected"
                    End If
                    mMultistepStatus.UpdateStepstatus("Getting Source Data from Partner Database", "Complete")
                    mMultistepStatus.UpdateStepstatus("Loading Data to be Processed", "Running...")
                    mMultistepStatus.Refresh()

                    mMultistepStatus.MyProgressBar.Minimum = 0
                    mMultistepStatus.CurrentRecordNumber.Text = 0
                    mMultistepStatus.MyProgressBar.Maximum = tbl.Rows.Count - 1
                    mMultistepStatus.lblMaximumRecord.Text = tbl.Rows.Count - 1
                    mMultistepStatus.MyProgressBar.Value = 0
                    mMultistepStatus.MyProgressBar.Step = 1
                    mMultistepStatus.lblDataType.Text = "Loading Data to be Processed"
                    mMultistepStatus.Refresh()

                    Dim balancecomma As String = "Insert into CYTEZAMappingSource (SourcePk,RowPk,RowPkParent,Description,ModelFilter,AccountType,activeflag) "
                    Dim balancecommavalue As String = ""
                    ExecuteSqlinTempDB("Delete from CYTEZAMappingSource")

                    For Each dr In tbl.Rows

                        ' Balance is optional: without it seven columns are inserted, and with it
                        ' accountBalance is added as a quoted value. The check is on the result
                        ' table, so every row takes the same form; Active is inserted unquoted.
                        If tbl.Columns("Balance") Is Nothing Then
                            balancecommavalue = ic(Trim(dr("Active").ToString)) & ")"
                        Else
                            balancecomma = "Insert into CYTEZAMappingSource (SourcePk,RowPk,RowPkParent,Description,ModelFilter,AccountType,activeflag,accountBalance) "
                            balancecommavalue = ic(Trim(dr("Active").ToString)) & ",'" & ic(Trim(dr("balance").ToString)) & "')"
                        End If
                        ' SourcePk comes from the selected company, not from each row.
                        strSql = balancecomma & _
                        "values('" & ic(strSourcePk) & "','" & ic(Trim(dr("RowPk").ToString)) & "','" & ic(Trim(dr("RowPkParent").ToString)) & "','" & ic(Trim(dr("description").ToString)) & "','" & ic(Trim(dr("modelFilter").ToString)) & "','" & ic(Trim(dr("AccountType").ToString)) & "'," & balancecommavalue
                        ExecuteSqlinTempDB(strSql)
                        mMultistepStatus.MyProgressBar.PerformStep()
                        mMultistepStatus.CurrentRecordNumber.Text = cnt
                        mMultistepStatus.Refresh()
                        Application.DoEvents()
                        cnt = cnt + 1
                        If mMultistepStatus.getIsCanceled Then
                            Return "Process cancelled by user"
                        End If
                    Next
                    ' CYTEZADataSource is rewritten only when it does not hold exactly one row, so
                    ' on a reload the existing row is kept. A new row gets SourceType SRC and the
                    ' upper-cased source type as its DSN name.
                    strSql = "Select Count(*) as cnt from CYTEZADataSource"
                    tbl = getDatabaseRecords(strSql, My.Settings.dsTmpFile)
                    If tbl.Rows(0)("cnt") <> 1 Then
                        ExecuteSqlinTempDB("Delete from CYTEZADataSource")
                        SourceSql = Replace(SourceSql, "'", Chr(34))

                        strSql = "Insert into CYTEZADataSource (SQLsourcename,dsnName ,SourceType,Sourcepk,SourceName) values('" & ic(strSQLSourceName) & "','" & ic(UCase(strSourceType)) & "','SRC','" & ic(strSourcePk) & "','" & ic(strCompanyName) & "')"
                        ExecuteSqlinTempDB(strSql)

                    End If

                    mMultistepStatus.UpdateStepstatus("Loading Data to be Processed", "Complete")
                    mMultistepStatus.UpdateStepstatus("Building Source Data Tree", "Running")
                    GoTo skipEnd

                Case Else
                    ' After the message the code still reaches skipEnd, so an unknown source type
                    ' also returns "".
                    MsgBox("Hummmm, not sure what happened here. Give support a call and chat about this")
            End Select
' Every branch that finishes without a message jumps here to return "".
skipEnd:
            LoadahaMappingSource = ""
            Exit Function

        Catch ex As Exception
            ' Every exception is logged as a failed login for the SQL source, whatever caused it.
            writeOutToLog("Login Failed for Source: " & strSQLSourceName & vbCrLf & vbCrLf & ex.Message, True)
            Return "Unexpected error loading data - Contact Support"
        End Try

    End Function

    ''' <summary>
    ''' Writes any chosen subset of the four local tables to one XML file. Each table gets its
    ''' CYTEZA name before merging, and loadFiletoLocalDb later finds tables by searching the file
    ''' text for those names.
    ''' </summary>
    Public Sub WriteOutCYTEZAFile(ByVal fPath As String, Optional ByVal bDataSource As Boolean = False, Optional ByVal bModelData As Boolean = False, Optional ByVal bRollupDef As Boolean = False, Optional ByVal bMappingData As Boolean = False)
        Dim ds, dsDataSource, dsModelData, dsRollupDefinition, dsMappingData As New DataSet
        Try

            If bDataSource Then
                dsDataSource = getDataSetRecordsforXML("Select * from CYTEZADataSource", dbToUse, "CYTEZADataSource")
                dsDataSource.Tables(0).TableName = "CYTEZADataSource"
            End If
            If bModelData Then
                dsModelData = getDataSetRecordsforXML("Select * from CYTEZAModelData", dbToUse, "CYTEZAModelData")
                dsModelData.Tables(0).TableName = "CYTEZAModelData"
            End If

            If bRollupDef Then
                dsRollupDefinition = getDataSetRecordsforXML("Select * from CYTEZARollupDef", dbToUse, "CYTEZARollupDef")
                dsRollupDefinition.Tables(0).TableName = "CYTEZARollupDef"
            End If

            If bMappingData Then
                dsMappingData = getDataSetRecordsforXML("Select * from CYTEZAMappingData", dbToUse, "CYTEZAMappingData")
                dsMappingData.Tables(0).TableName = "CYTEZAMappingData"
            End If

            ' Only the selected tables are merged, so a file written with just bRollupDef holds
            ' only CYTEZARollupDef.
            If bDataSource Then ds.Merge(dsDataSource.Tables(0))
            If bModelData Then ds.Merge(dsModelData.Tables(0))
            If bRollupDef Then ds.Merge(dsRollupDefinition.Tables(0))
            If bMappingData Then ds.Merge(dsMappingData.Tables(0))
            ' The dataset namespace is set to "VistaDB" before the XML is written.
            ds.Namespace = "VistaDB"
            ds.WriteXml(fPath)
            ds.Dispose()
            dsDataSource.Dispose()
            dsModelData.Dispose()
            dsRollupDefinition.Dispose()
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in WriteOutCYTEZAFile " & vbCrLf & vbCrLf & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the model name from the last CYTEZAModelData row, or "" when the table is empty or
    ''' the read fails.
    ''' </summary>
    Public Function getModelName() As String
        Dim strSql As String = ""
        Dim tbl As DataTable
        getModelName = ""
        strSql = "Select modelName from CYTEZAModelData"
        Try

            tbl = getDatabaseRecords(strSql, dbToUse)
            For Each dr In tbl.Rows
                getModelName = dr("modelName").ToString
            Next
        Catch ex As Exception
            Return getModelName
        End Try
    End Function
    ''' <summary>
    ''' Follows the same pattern for CYTEZADataSource: the last row wins, and an empty table or an
    ''' error gives "".
    ''' </summary>
    Public Function getDataSourceSourceName() As String
        Dim strSql As String = ""
        Dim tbl As DataTable
        getDataSourceSourceName = ""
        strSql = "Select sourcename from CYTEZADataSource"
        Try

            tbl = getDatabaseRecords(strSql, dbToUse)
            For Each dr In tbl.Rows
                getDataSourceSourceName = dr("sourcename").ToString
            Next
        Catch ex As Exception
            Return getDataSourceSourceName
        End Try
    End Function

    ''' <summary>
    ''' Loads the tables found in an XML file written by WriteOutCYTEZAFile into the temporary
    ''' database. "RDEF" requires the model and rollup tables, "CYTEZA" requires all four, and any
    ''' other value loads whatever is present. Returns "" or a message.
    ''' </summary>
    Public Function loadFiletoLocalDb(ByVal fname As String, Optional ByVal strfiletoVerify As String = "") As String
        Dim strModelCYTEZA As Integer
        Dim strRollupDef As Integer
        Dim strMappingData As Integer
        Dim strDataSource As Integer
        Dim iModelVersion As Integer = 1
        Try
            ' A failure of the existence check itself is only logged; the file read below is
            ' outside any Try, so an unreadable file throws to the caller.
            If My.Computer.FileSystem.FileExists(fname) = False Then
                Return "File not found"
            End If
        Catch ex As Exception
            writeOutToLog("Request to load file:" & fname & ": failed")
        End Try
        Dim strFileToLoad As String
        'Lets determine the type of file, are we loading an RDEF or a fullset of data from the CYTEZA.
        strFileToLoad = File.ReadAllText(fname)
        ' Detection is a plain text search: a table counts as present if its name appears anywhere
        ' in the file, and -1 means absent.
        strRollupDef = strFileToLoad.IndexOf("CYTEZARollupDef")
        strModelCYTEZA = strFileToLoad.IndexOf("CYTEZAModelData")
        strMappingData = strFileToLoad.IndexOf("CYTEZAMappingData")
        strDataSource = strFileToLoad.IndexOf("CYTEZADataSource")

        '' Here we need to see if our strFiletoVerify is RDEF or CYTEZA
        ' and if so, we need to ensure that we have our basic tableset present.

        If strfiletoVerify = "RDEF" Then
            If strModelCYTEZA = -1 Or strRollupDef = -1 Then
                writeOutToLog("*** Error Loading File " & fname & "***")
                writeOutToLog("CYTEZAModelData " & strModelCYTEZA)
                writeOutToLog("CYTEZARollupDef " & strRollupDef)
                writeOutToLog("*****************************")
                Return "Process Terminated: Invalid formatted Rdef File"
            End If
        End If
        If strfiletoVerify = "CYTEZA" Then

            If strModelCYTEZA = -1 Or strRollupDef = -1 Or strMappingData = -1 Or strDataSource = -1 Then
                writeOutToLog("*** Error Loading File " & fname & "***")
                writeOutToLog("CYTEZAModelData " & strModelCYTEZA)
                writeOutToLog("CYTEZARollupDef " & strRollupDef)
                writeOutToLog("CYTEZAMappingData " & strMappingData)
                writeOutToLog("CYTEZADataSource " & strDataSource)
                writeOutToLog("*****************************")
                Return "Process Terminated: Invalid formatted CYTEZA File"
            End If
        End If
        Try

            ' Model data is loaded first so its version is known before the rollup rows are
            ' stamped with it.
            If strModelCYTEZA >= 0 Then

                If loadXMLFiletoTempDB(fname, "CYTEZAModelData", dbToUse) <> 0 Then
                    writeOutToLog("Unable to load data into CYTEZAModelData table", True)
                    Return "Process Terminated: Unable to load data into CYTEZAModelData table"
                End If

                Dim tbl As DataTable = getDatabaseRecords("Select * from cytezaModelData", dbToUse)
                If tbl.Rows.Count = 1 Then
                    ' The local variable hides the field, hence Me.iModelVersion. With zero or
                    ' several model rows the field and sModelType keep their previous values and
                    ' the local version stays 1.
                    iModelVersion = tbl.Rows(0)("modelVersion")
                    Me.iModelVersion = iModelVersion
                    sModelType = tbl.Rows(0)("sourceType")
                End If
            End If
            If strRollupDef >= 0 Then
                If loadXMLFiletoTempDB(fname, "CYTEZARollupDef", dbToUse) <> 0 Then
                    writeOutToLog("Unable to load data into CYTEZARollupDef table", True)
                    Return "Process Terminated: Unable to load data into CYTEZARollupDef table"
                End If

                ' Every rollup row gets the model's version, so a file with model version 3 writes
                ' 3 on each row; without model data the version stays 1.
                ExecuteSqlinTempDB("Update CYTEZARollupDef set modelVersion = " & iModelVersion)
            End If
            If strMappingData >= 0 Then
                If loadXMLFiletoTempDB(fname, "CYTEZAMappingData", dbToUse) <> 0 Then
                    writeOutToLog("Unable to load data into CYTEZAMappingData table", True)
                    Return "Process Terminated: Unable to load data into CYTEZAMappingData table"
                End If
            End If
            If strDataSource >= 0 Then
                If loadXMLFiletoTempDB(fname, "CYTEZADataSource", dbToUse) <> 0 Then
                    writeOutToLog("Unable to load data into CYTEZADataSource table", True)
                    Return "Process Terminated: Unable to load data into CYTEZADataSource table"
                End If
            End If
            Return ""
        Catch ex As Exception
            writeOutToLog(ex, True)
            Return "Unexpected Error in: loadFiletoLocalDb  while loading File"

        End Try

    End Function
    ''' <summary>
    ''' Adds a pointer to the repository's ahapointers table unless one already matches model name,
    ''' version, source type, SQL source name and source pk. Returns False on success or nothing to
    ''' do and True on error, which pushCYTEZADataToRepository relies on when it sums the results.
    ''' </summary>
    Public Function Update_CytezaPointers(ByVal myCYTEZAPointer As CYTEZAPointer, ByVal strCYTEZARepositorydsn As String, ByVal lMultistepStatus As frmMultiStepStatus) As Boolean
        Dim strsql As String = ""
        Dim strsql1 As String = ""
        Try
            lMultistepStatus.MyProgressBar.Minimum = 0
            lMultistepStatus.lblDataType.Text = "Updating Data Source Definition..."
            lMultistepStatus.Refresh()
            strsql = "Select * from ahapointers where Modelname = '" & ic(myCYTEZAPointer.ModelName) & "' and modelversion = " & myCYTEZAPointer.ModelVersion & " and sourceType = '" & ic(myCYTEZAPointer.SourceType) & "' and sqlSourceName = '" & ic(myCYTEZAPointer.SQLSourceName) & "' and sourcepk = '" & ic(myCYTEZAPointer.Sourcepk) & "'"
            If getDatabaseRecordsSQL(strCYTEZARepositorydsn, strsql).Rows.Count = 0 Then
                Dim myConn As New SqlConnection(strCYTEZARepositorydsn)
                Dim myCmd As SqlCommand
                myCmd = myConn.CreateCommand
                strsql = "INSERT INTO [dbo].[ahapointers]   ([ModelName],[ModelVersion],[ModelSourceType],[SourceName],[SourceType],[SQLSourceName],[Sourcepk])"
                strsql1 = " values ('" & ic(myCYTEZAPointer.ModelName) & "'," & myCYTEZAPointer.ModelVersion & ",'" & ic(myCYTEZAPointer.ModelSourceType) & "','" & ic(myCYTEZAPointer.SourceName) & "','" & ic(myCYTEZAPointer.SourceType.Trim) & "','" & ic(myCYTEZAPointer.SQLSourceName.Trim) & "','" & ic(myCYTEZAPointer.Sourcepk) & "')"


                Dim myConn2 As New SqlConnection(strCYTEZARepositorydsn)
                Dim myCmd2 As SqlCommand
                myCmd2 = myConn2.CreateCommand
                strsql &= strsql1
                ' Runs the INSERT on a connection of its own, opened and closed around the single
                ' command.
                myCmd2.CommandText = strsql
                myConn2.Open()
                myCmd2.ExecuteReader()
                myConn2.Close()
                myConn2.Dispose()
            End If
            Return False

        Catch ex As Exception
            writeOutToLog(ex, True, strsql & strsql1)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Copies the local rollup definition to the repository only when the repository has no rows
    ''' for this model name and version, so an existing version is not overwritten. Returns False on
    ''' success or when nothing is needed, and True on error or cancel.
    ''' </summary>
    Public Function Update_RollupDef(ByVal myCYTEZAPointer As CYTEZAPointer, ByVal strCYTEZARepositorydsn As String, ByVal lMultistepStatus As frmMultiStepStatus) As Boolean

        Dim strsql As String = ""
        Dim strsql1 As String = ""
        Try
            lMultistepStatus.MyProgressBar.Minimum = 0
            lMultistepStatus.lblDataType.Text = "Updating Rollup Defintion..."
            lMultistepStatus.Refresh()
            strsql = "Select * from RollupDef where Modelname = '" & ic(myCYTEZAPointer.ModelName) & "' and modelversion = " & myCYTEZAPointer.ModelVersion
            Dim tbl As DataTable = getDatabaseRecordsSQL(strCYTEZARepositorydsn, strsql)
            If tbl.Rows.Count = 0 Then
                Dim Cnt As Integer = 0
                Dim tRecord As DataRow
                Dim myConn As New SqlConnection(strCYTEZARepositorydsn)
                Dim myCmd As SqlCommand
                myCmd = myConn.CreateCommand
                strsql = "Select * From CYTEZARollupDef"
                tbl = getDatabaseRecords(strsql, My.Settings.dsTmpFile)
                Dim iRowCount As Integer
                Dim iSetValue As Integer
                ' With no local rows the bar stays at 0 with step 0; otherwise it starts at 1, so
                ' after the last of n steps it reaches its Maximum of n.
                If tbl.Rows.Count = 0 Then
                    iRowCount = 0
                    iSetValue = 0
                Else
                    iRowCount = tbl.Rows.Count
                    iSetValue = 1
                End If
                lMultistepStatus.MyProgressBar.Maximum = iRowCount
                lMultistepStatus.lblMaximumRecord.Text = iRowCount
                lMultistepStatus.MyProgressBar.Value = iSetValue
                lMultistepStatus.MyProgressBar.Step = iSetValue
                lMultistepStatus.Refresh()
                For Each tRecord In tbl.Rows

                    ' Local columns map back to repository names: AlternateMapping goes to
                    ' DatalinkAccount, Standard-Rollup-1 to 3 go to StandardRollup1 to 3, and
                    ' ActiveFlag goes to Active. The version comes from each local row, unlike the
                    ' pull, which uses the pointer.
                    strsql = "INSERT INTO [dbo].[RollupDef]   ([ModelName], [ModelVersion], [Standardpk],[Standardname],[ModelFilter],[DatalinkAccount],[StandardRollup1],[StandardRollup2],[StandardRollup3],[Active])"
                    strsql1 = " values ('" & ic(tRecord("ModelName").ToString) & "'" & "," & tRecord("ModelVersion") & ",'" & ic(tRecord("Standardpk").ToString) & "'" & ",'" & ic(tRecord("Standardname").ToString) & "'" & ",'" & ic(tRecord("ModelFilter").ToString) & "'" & ",'" & ic(tRecord("AlternateMapping").ToString) & "'" & ",'" & ic(tRecord("Standard-Rollup-1").ToString) & "'" & ",'" & ic(tRecord("Standard-Rollup-2").ToString) & "'" & ",'" & ic(tRecord("Standard-Rollup-3").ToString) & "'" & ",'" & ic(tRecord("ActiveFlag").ToString) & "')"

                    ' Each row opens a new connection for its one INSERT.
                    Dim myConn2 As New SqlConnection(strCYTEZARepositorydsn)
                    Dim myCmd2 As SqlCommand
                    myCmd2 = myConn2.CreateCommand
                    strsql &= strsql1
                    myCmd2.CommandText = strsql
                    myConn2.Open()
                    myCmd2.ExecuteReader()
                    myConn2.Close()
                    myConn2.Dispose()
                    Cnt = Cnt + 1
                    lMultistepStatus.MyProgressBar.PerformStep()
                    lMultistepStatus.CurrentRecordNumber.Text = Cnt
                    lMultistepStatus.Refresh()
                    Application.DoEvents()
                    If lMultistepStatus.getIsCanceled Then
                        Return True
                    End If
                Next
            End If
            Return False

        Catch ex As Exception
            writeOutToLog(ex, True, (strsql & strsql1))
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Replaces the repository's tblSourceSql entry for the pointer's SQL source name with the
    ''' definition in the local CYTEZADataSource. The delete runs first and the insert needs exactly
    ''' one local row, so with zero or several rows the entry is removed and not replaced. Returns
    ''' False on success, True on error.
    ''' </summary>
    Public Function Update_tblSourceSql(ByVal myCYTEZAPointer As CYTEZAPointer, ByVal strCYTEZARepositorydsn As String, ByVal lMultistepStatus As frmMultiStepStatus) As Boolean

        Dim strsql As String = ""
        Try
            Dim myConn As New SqlConnection(strCYTEZARepositorydsn)
            Dim myCmd As SqlCommand
            myCmd = myConn.CreateCommand
            strsql = "Delete from tblSourceSql where sqlSourceName = '" & ic(myCYTEZAPointer.SQLSourceName) & "'"

            myCmd.CommandText = strsql
            myConn.Open()
            myCmd.ExecuteReader()
            myConn.Close()
            myConn.Dispose()

            Dim tbl As DataTable = getDatabaseRecords("Select * from CYTEZADataSource", My.Settings.dsTmpFile)

            If tbl.Rows.Count = 1 Then
                'Standard case
                strsql = "Insert into tblSourceSql (SqlSourceName,DsnName,SourceSqlStatement,SourcepkSqlStatement) " & _
                    " values('" & ic(tbl.Rows(0)("SqlSourceName").ToString) & "','" & ic(tbl.Rows(0)("DsnName").ToString) & "','" & ic(tbl.Rows(0)("SourceSql").ToString) & "','" & ic(tbl.Rows(0)("SourcePkSql").ToString) & "')"
                Dim myConnB As New SqlConnection(strCYTEZARepositorydsn)
                Dim myCmdB As SqlCommand

                myCmdB = myConnB.CreateCommand
                strsql = strsql

                myCmdB.CommandText = strsql
                myConnB.Open()
                myCmdB.ExecuteReader()
                myConnB.Close()
                myConnB.Dispose()

            End If

            Return False

        Catch ex As Exception
            writeOutToLog(ex, True, strsql)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Replaces the repository mapping rows for this model, version, source and company with the
    ''' local CYTEZAMappingData rows. Each inserted row takes the composite SourceType^SQLSourceName
    ''' name, whatever its local sourcename was, and that is the key loadCYTEZAModelFromCloud
    ''' filters on.
    ''' </summary>
    Public Function Update_MappingData(ByVal myCYTEZAPointer As CYTEZAPointer, ByVal strCYTEZARepositorydsn As String, ByVal lMultistepStatus As frmMultiStepStatus) As Boolean

        Dim strsql As String = ""
        Dim strsql1 As String = ""
        Dim strsourcename As String = myCYTEZAPointer.SourceType & "^" & myCYTEZAPointer.SQLSourceName
        Try
            lMultistepStatus.MyProgressBar.Minimum = 0
            lMultistepStatus.lblDataType.Text = "Updating your account mapping..."
            lMultistepStatus.Refresh()
            Dim myConn As SqlConnection
            Dim Cnt As Integer = 0
            Dim tRecord As DataRow
            myConn = New SqlConnection(strCYTEZARepositorydsn)
            Dim myCmd As SqlCommand
            myCmd = myConn.CreateCommand
            ' Deleting first makes the push a full replace, so repository rows for accounts no
            ' longer mapped locally disappear too.
            strsql = "Delete from MappingData  where ModelName = '" & ic(myCYTEZAPointer.ModelName) & "' and modelVersion = " & myCYTEZAPointer.ModelVersion & " And sourcename = '" & ic(strsourcename) & "' and sourcepk = '" & ic(myCYTEZAPointer.Sourcepk) & "'"
            myCmd.CommandText = strsql
            myConn.Open()
            myCmd.ExecuteReader()
            myConn.Close()
            myConn.Dispose()

            strsql = "Select * From CYTEZAMappingdata "
            Dim tbl As DataTable = getDatabaseRecords(strsql, My.Settings.dsTmpFile)
            Dim iRowCount As Integer
            If tbl.Rows.Count = 0 Then
                iRowCount = 0
            Else
                iRowCount = tbl.Rows.Count
            End If
            lMultistepStatus.MyProgressBar.Maximum = iRowCount
            lMultistepStatus.lblMaximumRecord.Text = iRowCount
            ' When there are rows the bar starts at 1, so the nth step lands on a Maximum of n.
            lMultistepStatus.MyProgressBar.Value = If(iRowCount > 0, 1, 0)
            lMultistepStatus.MyProgressBar.Step = 1
            lMultistepStatus.Refresh()
            For Each tRecord In tbl.Rows

                strsql = "INSERT INTO [dbo].[MappingData]   " & _
                "([ModelName] , [ModelVersion], [Sourcepk], [Standardpk], [RowPk],[SourceName])"

                strsql1 = " values ('" & ic(tRecord("ModelName").ToString) & "'," & tRecord("ModelVersion") & ",'" & ic(tRecord("Sourcepk").ToString) & "','" & ic(tRecord("Standardpk").ToString) & "','" & ic(tRecord("RowPk").ToString) & "','" & ic(strsourcename) & "')"

                myConn = New SqlConnection(strCYTEZARepositorydsn)
                myCmd = myConn.CreateCommand
                ' ModelName, ModelVersion, Sourcepk, Standardpk and RowPk are sent as they are
                ' locally; only the source name is replaced.
                strsql &= strsql1
                myCmd.CommandText = strsql
                myConn.Open()
                myCmd.ExecuteReader()
                myConn.Close()
                myConn.Dispose()
                Cnt = Cnt + 1
                lMultistepStatus.MyProgressBar.PerformStep()
                lMultistepStatus.CurrentRecordNumber.Text = Cnt
                lMultistepStatus.Refresh()
                Application.DoEvents()
                If lMultistepStatus.getIsCanceled Then
                    Return True
                End If
            Next
            Return False

        Catch ex As Exception
            writeOutToLog(ex, True, (strsql & strsql1))
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Pushes the local mapping to the repository in order: pointer, source SQL (user-defined
    ''' sources only), rollup definition, then mapping data. A cancel stops between steps and leaves
    ''' the earlier steps saved; a failed step does not stop the later ones and is reported only at
    ''' the end. Returns "" on success.
    ''' </summary>
    Public Function pushCYTEZADataToRepository(ByVal strCYTEZARepositorydsn As String, ByVal mMultistepStatus As frmMultiStepStatus)
        '' So now lets push the whole thing to the cloud.
        Try

            Dim tbl As DataTable
            Dim myCYTEZAPointer As New CYTEZAPointer
            Dim iSourcePointer, iModelData, iRollupDef, iMappingData As Integer

            ' The comma join yields data-source rows times model rows, so exactly one of each is
            ' needed; for example, two model rows give two joined rows and the push stops.
            tbl = getDatabaseRecords("select cytezaDataSource.*, CytezaModelData.modelName, CytezaModelData.modelversion, CytezaModelData.sourcefile, CytezaModelData.sourceType as modelSourceType from cytezaDataSource , CytezaModelData", My.Settings.dsTmpFile)
            If tbl.Rows.Count <> 1 Then
                writeOutToLog("Issue creating a single CYTEZAPointer record, cannot continue.", True)
                Return "Issue creating a single CYTEZAPointer record, cannot continue."
            End If
            For Each dr In tbl.Rows
                myCYTEZAPointer.ModelName = dr("modelname").ToString.Trim
                myCYTEZAPointer.ModelVersion = dr("ModelVersion").ToString.Trim
                myCYTEZAPointer.SourceName = dr("SourceName").ToString.Trim
                myCYTEZAPointer.ModelSourceType = dr("ModelSourceType").ToString.Trim

                myCYTEZAPointer.Sourcepk = dr("Sourcepk").ToString.Trim
                myCYTEZAPointer.SourceType = dr("SourceType").ToString.Trim
                myCYTEZAPointer.SQLSourceName = dr("SqlSourceName").ToString.Trim
            Next


            ' A disposed status form, as left by the cancel paths elsewhere, is replaced by a new
            ' one before steps are added to it.
            If mMultistepStatus.IsDisposed Then
                mMultistepStatus = New frmMultiStepStatus
            End If
            Dim lMultistepStatus As frmMultiStepStatus
            lMultistepStatus = mMultistepStatus
            lMultistepStatus.AddStep("Sync Data Source Definition")
            lMultistepStatus.AddStep("Sync Reporting Models")
            lMultistepStatus.AddStep("Sync Mapping to Reporting Models")
            lMultistepStatus.Show()
            lMultistepStatus.UpdateStepstatus("Saving Default Model to Repository...", "Complete")
            lMultistepStatus.UpdateStepstatus("Sync Data Source Definition", "Running...")
            lMultistepStatus.Refresh()
            ' Each Update_ function returns a Boolean, which is stored in these Integers as 0 for
            ' False and -1 for True.
            iSourcePointer = Update_CytezaPointers(myCYTEZAPointer, strCYTEZARepositorydsn, lMultistepStatus)


            If lMultistepStatus.getIsCanceled Then
                lMultistepStatus.Dispose()
                writeOutToLog("Process Cancelled by user...")
                Return "Process Cancelled by user..."
            End If

            iModelData = 0
            ' Only user-defined sources have their SQL definition saved; for every other type
            ' iModelData stays 0.
            If UCase(myCYTEZAPointer.SourceType) = "USERDEFINED" Then
                iModelData = Update_tblSourceSql(myCYTEZAPointer, strCYTEZARepositorydsn, lMultistepStatus)
            End If

            lMultistepStatus.UpdateStepstatus("Sync Data Source Definition", "Complete")
            lMultistepStatus.UpdateStepstatus("Sync Reporting Models", "Running...")
            lMultistepStatus.Refresh()

            iRollupDef = Update_RollupDef(myCYTEZAPointer, strCYTEZARepositorydsn, lMultistepStatus)

            If lMultistepStatus.getIsCanceled Then
                lMultistepStatus.Dispose()
                writeOutToLog("Process Cancelled by user...")
                Return "Process Cancelled by user..."
            End If

            lMultistepStatus.UpdateStepstatus("Sync Reporting Models", "Complete")
            lMultistepStatus.UpdateStepstatus("Sync Mapping to Reporting Models", "Running...")
            lMultistepStatus.Refresh()

            iMappingData = Update_MappingData(myCYTEZAPointer, strCYTEZARepositorydsn, lMultistepStatus)
            If lMultistepStatus.getIsCanceled Then
                lMultistepStatus.Dispose()
                writeOutToLog("Process Cancelled by user...")
                Return "Process Cancelled by user..."
            End If

            lMultistepStatus.UpdateStepstatus("Sync Mapping to Reporting Models", "Complete")

            lMultistepStatus.Refresh()
            ' Each result is 0 or -1, so any failure makes the sum negative; a failed rollup push,
            ' for example, gives 0 + 0 - 1 + 0 = -1.
            If iSourcePointer + iModelData + iRollupDef + iMappingData <> 0 Then
                writeOutToLog("Unable to Push data at this time...")
                Return "Unable to Push data at this time..."
            End If
            Return ""

        Catch ex As Exception
            writeOutToLog(ex, True)
            Return "Error Running pushCYTEZADataToRepository"
        End Try

    End Function
    ''' <summary>
    ''' Rebuilds CYTEZAMappingData with one unmapped row (StandardPk '0', empty model, version 0)
    ''' for every account in CYTEZAMappingSource. The table is emptied first, so the left join
    ''' matches nothing and every source row is inserted, discarding existing mappings.
    ''' updateMappingdataModelName fills in the model afterwards.
    ''' </summary>
    Public Sub BuildMappingData()
        Try
            ExecuteSqlinTempDB("Delete from CYTEZAMappingData")
            ExecuteSqlinTempDB("insert into CYTEZAMappingData  (select a.SourcePk,  a.RowPk , '0' as StandardPk,  '' as ModelName, 0 as modelVersion, (select sourceName  from CYTEZADataSource) as sourcename from CYTEZAMappingSource a Left outer join CYTEZAMappingData s on s.SourcePk = a.SourcePk And s.RowPk = a.RowPk where s.StandardPk is null)")
        Catch ex As Exception
            ' Errors are shown to the user as a save error as well as logged.
            writeOutToLog(ex, False)
            MsgBox("Error On Save: " & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' Stamps every mapping row with the model name and version from CYTEZAModelData; with zero or
    ''' several model rows nothing is changed.
    ''' </summary>
    Public Sub updateMappingdataModelName()
        Dim strsql As String
        Try
            strsql = "Select * from CYTEZAModelData"
            Dim tbl As DataTable = getDatabaseRecords(strsql, My.Settings.dsTmpFile)
            If tbl.Rows.Count = 1 Then
                strsql = "Update CYTEZAMappingData set modelName = '" & ic(tbl.Rows(0)("modelname").ToString) & "', modelversion  = " & tbl.Rows(0)("modelversion")
                ExecuteSqlinTempDB(strsql)
            End If
        Catch ex As Exception
            writeOutToLog(ex, True, strsql)
        End Try

    End Sub
    ''' <summary>
    ''' Adds unmapped rows (StandardPk '0') for accounts in CYTEZAMappingSource whose RowPk is
    ''' missing from CYTEZAMappingData, leaving existing mappings untouched.
    ''' </summary>
    Public Sub AddMissingSourceData()

        Dim strSql As String
        Try
            ' The comma joins multiply rows: missing accounts times model rows times distinct
            ' source names. With one of each, three missing accounts give three inserts; an empty
            ' mapping table gives no source names, so nothing is inserted.
            strSql = "select * from CYTEZAMappingSource, CYTEZAModelData, (select distinct sourcename from CYTEZAMappingData) where rowpk not in (select rowpk from CYTEZAMappingData)"
            Dim tbl As DataTable = getDatabaseRecords(strSql, My.Settings.dsTmpFile)
            For Each dr1 In tbl.Rows
                strSql = "Insert into CYTEZAMappingData ( sourcepk, rowpk, standardpk, modelname, modelversion, sourcename) values('" & ic(dr1("sourcepk").ToString) & "','" & ic(dr1("rowpk").ToString) & "','" & "0" & "','" & ic(dr1("modelName")) & "'," & dr1("ModelVersion") & ",'" & ic(dr1("sourcename")) & "')"
                ExecuteSqlinTempDB(strSql)
            Next
        Catch ex As Exception
            writeOutToLog(ex, True, strSql)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the highest version of a model from the repository into the local rollup table and
    ''' writes a matching CYTEZAModelData row with source file "&lt;model&gt;.rdef" and type
    ''' Standard. Returns 0 on success, -1 when the repository has no such model and -99 on error.
    ''' </summary>
    Public Function loadRollUpDefFromServer(ByVal strCYTEZARepositoryConnectionString As String, ByVal strModelName As String) As Integer
        Dim tbl As DataTable
        Dim strsql As String = ""
        Dim iModelVersion As String = ""
        Dim strSourceFile As String = strModelName & ".rdef"
        Try
            ' Business rule - if the CYTEZA is trying to pull a non-orginal modle - make it so.
            'the second part checks to see if the model is the original
            strsql = "SELECT * FROM [dbo].[RollupDef] where modelname = '" & ic(strModelName) & "' and modelversion = (Select max(modelversion) from rollupdef where modelname = '" & ic(strModelName) & "')"
            ' The subquery picks the highest version for the name, so with versions 1, 2 and 3
            ' only the version 3 rows come back.
            tbl = getDatabaseRecordsSQL(strCYTEZARepositoryConnectionString, strsql)
            If tbl.Rows.Count = 0 Then
                'out of here - no model found on server
                Return -1
            Else
                ' found a model on the server. Lets first zap the RDEF table then populate it with some data
                ExecuteSqlinTempDB("Delete from CytezaRollupDef", dbToUse)
                ' The local table is cleared only after a model was found, so a missing model
                ' leaves the previous definition in place.
                For Each dr In tbl.Rows
                    ' All returned rows share one version, so keeping the last one gives the
                    ' version written into CYTEZAModelData.
                    iModelVersion = dr("Modelversion").ToString   ' this is a hack, there has to be a better way to do this
                    strsql = "Insert into CytezaRollupDef (Modelname,modelversion,standardpk, StandardName, Modelfilter, AlternateMapping, [Standard-Rollup-1], [Standard-Rollup-2], [Standard-Rollup-3], ActiveFlag) Values('" & ic(dr("Modelname").ToString) & "','" & ic(dr("Modelversion").ToString) & "','" & ic(dr("standardpk").ToString) & "','" & ic(dr("standardname").ToString) & "','" & ic(dr("Modelfilter").ToString) & "','" & ic(dr("DatalinkAccount").ToString) & "','" & ic(dr("StandardRollup1").ToString) & "','" & ic(dr("StandardRollup2").ToString) & "','" & ic(dr("StandardRollup3").ToString) & "','" & ic(dr("active").ToString) & "')"
                    ExecuteSqlinTempDB(strsql, dbToUse)
                Next
            End If
            ' lastly lets populate the model Data record
            ExecuteSqlinTempDB("Delete from CYTEZAModelData", dbToUse)
            strsql = "Insert into CYTEZAModelData (modelname, modelversion,sourcefile,sourcetype) values('" & ic(strModelName) & "'," & iModelVersion & ",'" & ic(strSourceFile) & "','Standard')"
            ExecuteSqlinTempDB(strsql, dbToUse)
            Return 0 '' zero means everything worked
        Catch ex As Exception
            writeOutToLog(ex, True, "Error Loading Model from Repository")
            Return -99
        End Try
    End Function

    ''' <summary>
    ''' Makes sure a company has a mapping in the repository. If mappingdata already has rows for
    ''' the pk, or ahapointers already links the partner's default model to it, nothing is done.
    ''' Otherwise the default model is loaded, every account is added unmapped, and the result is
    ''' pushed. Returns "" or a message.
    ''' </summary>
    Public Function checkForExistingModel(strSourcePk As String, strDestinationdsn As String, strSourceType As String, strAction As String, ByRef lMultistepStatus As frmMultiStepStatus, Optional ByVal strGLXdsn As String = "") As String
        Dim strsql As String = ""
        Dim tbl As DataTable
        Dim strError As String = ""
        Dim strDefaultModel As String = ""
        Try

            ' Actions other than QB and SAGE need the GLX connection, which is passed to
            ' LoadLocalMappingSource as its destination.
            If strAction <> "QB" And strAction <> "SAGE" Then
                If strGLXdsn = "" Then Throw New Exception("Code error-failed to pass in the GLX dsn. Report this error to support.")
            End If

            ' first, we need to determine if this guid has already been mapped, if so, we are done. Just return to loading the chart of accounts
            strsql = "Select count(*) as cnt from mappingdata where sourcepk = '" & ic(strSourcePk) & "'"
            tbl = getDatabaseRecordsSQL(strDestinationdsn, strsql)
            ' The count is compared as text, so any count other than "0" means the company is
            ' already mapped.
            If tbl.Rows(0)("cnt").ToString <> "0" Then
                Return ""
            End If

            ' The default model is configured per partner on the license server, and exactly one
            ' row is needed.
            strsql = "Select [glxRDFmodeltoLoadwithQBCOA] from [tblPartnerPCdata] where partnerid = " & License.getCustomersPartnerId
            tbl = getDatabaseRecordsSQL(License.strLicenseServerdsn, strsql)
            If tbl.Rows.Count = 1 Then
                strDefaultModel = tbl.Rows(0)("glxRDFmodeltoLoadwithQBCOA")
            Else
                writeOutToLog("Cannot find default model.", True)
                Return "Cannot find default model."
            End If
            strsql = "Select * from ahapointers where modelName = '" & ic(strDefaultModel) & "' and sourcetype = '" & ic(strSourceType) & "' and sourcepk = '" & ic(strSourcePk) & "'"
            tbl = getDatabaseRecordsSQL(strDestinationdsn, strsql)
            If tbl.Rows.Count = 0 Then ' this has not yet been mapped. Create the Cyteza ,odel map here and push it to QB
                lMultistepStatus.AddStep("Creating Default Model...")
                lMultistepStatus.AddStep("Saving Default Model to Repository...")
                lMultistepStatus.UpdateStepstatus("Creating Default Model...", "Running")
                lMultistepStatus.Refresh()
                ' strError is a String, so the Integer result is stored as "0", "-1" or "-99" and
                ' compared back as a number; anything but 0 stops here.
                strError = loadRollUpDefFromServer(strDestinationdsn, strDefaultModel)
                If strError <> 0 Then
                    writeOutToLog("Sorry we had an issue loading Model data from repository", True)
                    Return "Sorry we had an issue loading Model data from repository"
                End If
                ' Order matters: the mapping source is loaded before BuildMappingData creates one
                ' row per account, and the model name is stamped on those rows before the push.
                LoadLocalMappingSource(strAction, strSourcePk, , strGLXdsn)
                BuildMappingData()
                updateMappingdataModelName()
                lMultistepStatus.UpdateStepstatus("Creating Default Model...", "Complete")
                lMultistepStatus.UpdateStepstatus("Saving Default Model to Repository...", "Running")
                lMultistepStatus.Refresh()
                strError = pushCYTEZADataToRepository(strDestinationdsn, lMultistepStatus)
                If strError <> "" Then
                    Return strError
                End If
                lMultistepStatus.Refresh()
            End If
            Return ""
        Catch ex As Exception
            writeOutToLog(ex, True)
            Return "Error in checkForExistingModel"
        End Try
    End Function

    ''' <summary>
    ''' Runs four transfer steps in sequence on a status form of its own, with its Cancel button
    ''' hidden. Each Load function returns True on failure; the first failure throws, is logged
    ''' here, and skips the remaining steps.
    ''' </summary>
    Public Sub TransformMapping(strGuidSelected As String, strCytezaRepositorydsn As String, strGLXRepositorydsn As String, mMultistepStatus As frmMultiStepStatus)
        Try


            Dim lMultistepStatus As New frmMultiStepStatus
            lMultistepStatus.AddStep("Step 1 of 4 - Transforming Data")
            lMultistepStatus.AddStep("Step 2 of 4")
            lMultistepStatus.AddStep("Step 3 of 4")
            lMultistepStatus.AddStep("Step 4 of 4 - Finalizing")
            lMultistepStatus.btnCancel.Visible = False
            lMultistepStatus.Show()
            lMultistepStatus.UpdateStepstatus("Step 1 of 4 - Transforming Data", "Running...")
            lMultistepStatus.Refresh()
            lMultistepStatus.lblDataType.Text = "Step 1 of 4 - Transforming Data"
            If LoadVistaRollupDefFromSQL(strCytezaRepositorydsn, lMultistepStatus) Then
                Throw New Exception
            End If
            lMultistepStatus.UpdateStepstatus("Step 1 of 4 - Transforming Data", "Complete")
            lMultistepStatus.UpdateStepstatus("Step 2 of 4", "Running...")
            lMultistepStatus.Refresh()
            lMultistepStatus.lblDataType.Text = "Step 2 of 4"
            If LoadVistaMappingdatafromSQL(strCytezaRepositorydsn, strGuidSelected, lMultistepStatus) Then
                Throw New Exception
            End If
            lMultistepStatus.UpdateStepstatus("Step 2 of 4", "Complete")
            lMultistepStatus.UpdateStepstatus("Step 3 of 4", "Running...")
            lMultistepStatus.Refresh()
            lMultistepStatus.lblDataType.Text = "Step 3 of 4"
            If LoadVistaChartofAccountsFromSQL(strGLXRepositorydsn, strGuidSelected, lMultistepStatus) Then
                Throw New Exception
            End If
            lMultistepStatus.UpdateStepstatus("Step 3 of 4", "Complete")
            lMultistepStatus.UpdateStepstatus("Step 4 of 4 - Finalizing", "Running...")
            lMultistepStatus.Refresh()
            lMultistepStatus.lblDataType.Text = "Step 4 of 4 - Finalizing"
            If LoadSQLAccountsFromVista(strGLXRepositorydsn, strGuidSelected, lMultistepStatus) Then
                Throw New Exception
            End If
            lMultistepStatus.UpdateStepstatus("Step 4 of 4 - Finalizing", "Complete")
            lMultistepStatus.Refresh()
            lMultistepStatus.Dispose()
            Return
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Brings CYTEZAMappingData in line with CYTEZAMappingSource: it deletes mapping rows whose
    ''' RowPk no longer exists among the accounts, then adds an unmapped row for each account
    ''' without one. Unlike most methods here, errors are logged and then rethrown.
    ''' </summary>
    Public Sub checkForOrphanedandNewMappings(Optional ByVal lMultistepStatus As frmMultiStepStatus = Nothing)
        Dim strsql = ""
        Dim sourceFileName As String = ""
        Dim igoodcount As Integer = 0
        Try
            ' Matching is by RowPk alone, not by SourcePk.
            strsql = "delete CYTEZAMappingData from CYTEZAMappingData As m left outer join CYTEZAMappingSource a On m.RowPk = a.RowPk where a.RowPk Is null"
            ExecuteSqlinTempDB(strsql)
            Dim tblsource As DataTable = getDatabaseRecords("Select sourcename from CYTEZADataSource", My.Settings.dsTmpFile)
            If tblsource.Rows.Count = 1 Then
                sourceFileName = tblsource.Rows(0)("Sourcename").ToString
            End If

            'first lets find the new records
            strsql = "select s.*,m.modelname, m.modelversion from CYTEZAMappingSource s , CYTEZAModelData m
                        where s.rowpk not in ( select rowpk from CYTEZAMappingData)"
            ' The comma join with CYTEZAModelData supplies the model name and version, so one
            ' model row gives one insert per new account. The source name comes from
            ' CYTEZADataSource when it holds exactly one row and is "" otherwise.
            Dim tblTemp As DataTable = getDatabaseRecords(strsql, My.Settings.dsTmpFile)
            ' Progress is shown only when a status form was passed.
            If tblTemp.Rows.Count > 0 Then
                If lMultistepStatus IsNot Nothing Then
                    lMultistepStatus.lblDataType.Text = "Building..........................."
                    lMultistepStatus.MyProgressBar.Minimum = 0
                    lMultistepStatus.CurrentRecordNumber.Text = 0
                    lMultistepStatus.MyProgressBar.Maximum = tblTemp.Rows.Count - 1
                    lMultistepStatus.lblMaximumRecord.Text = tblTemp.Rows.Count - 1
                    lMultistepStatus.MyProgressBar.Value = 0
                    lMultistepStatus.MyProgressBar.Step = 1
                    lMultistepStatus.UpdateStepstatus("Building Mapping Data", "Running")
                    lMultistepStatus.Refresh()
                End If
                For Each dr1 In tblTemp.Rows
                    strsql = "Insert into CYTEZAMappingdata (sourcepk, rowpk,standardpk,modelname, modelversion, sourcename) values('" & ic(dr1("sourcepk").ToString) & "','" & ic(dr1("rowpk").ToString) & "','0','" & ic(dr1("modelname").ToString) & "','" & ic(dr1("modelversion").ToString) & "','" & ic(sourceFileName) & "')"
                    ExecuteSqlinTempDB(strsql)
                    If lMultistepStatus IsNot Nothing Then
                        igoodcount = igoodcount + 1
                        lMultistepStatus.MyProgressBar.PerformStep()
                        lMultistepStatus.CurrentRecordNumber.Text = igoodcount
                        lMultistepStatus.Refresh()
                        Application.DoEvents()
                    End If

                Next
            End If


        Catch ex As Exception
            writeOutToLog(ex, True, strsql)
            Throw New Exception("Error in checkForOrphanedandNewMappings")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds CYTEZAMappingSource from tblaccounts when strQB is "QBCOA", then rewrites
    ''' CYTEZADataSource as a QB source with the given company name. Any other strQB value leaves
    ''' the mapping source alone but still rewrites the data source row.
    ''' </summary>
    Public Sub LoadMappingSourceFromQB(strQB As String, strCompanyName As String, Optional ByVal strSourcePk As String = "")

        Dim strsql As String
        Try

            Select Case strQB
                Case "QBCOA"
                    strsql = "Delete from CYTEZAMappingSource"
                    ExecuteSqlinTempDB(strsql)
                    Dim strAccountType As String
                    ' Uses the same account classification as LoadLocalMappingSource, adds
                    ' Balance, and passes the account type through getAccountType.
                    Dim tblAcct As DataTable = getDatabaseRecords("select  ActiveFileGuid, AccountListId , ParentRefListId , AccountNumber ,  AccountName , Accounttype , Balance, Active,case Accounttype  when 'Income' then 'Income Statement'    when 'Expense' then 'Income Statement'  when 'OtherIncome' then 'Income Statement'  when 'OtherExpense' then 'Income Statement'  when 'CostOfGoodsSold' then 'Income Statement'  when 'Nonposting' then ''  else 'Balance Sheet' end as modelfilter from tblaccounts", dbToUse)
                    For Each drAcct In tblAcct.Rows
                        strAccountType = getAccountType(drAcct("Accounttype").ToString)
                        strsql = "Insert into CYTEZAMappingSource (SourcePk,RowPk,RowPkParent,Description,ModelFilter,accounttype,AccountBalance,ActiveFlag) values('" & ic(drAcct("ActiveFileGuid").ToString) & "','" & ic(drAcct("AccountListId").ToString) & "','" & ic(drAcct("ParentRefListId").ToString) & "','" & ic(drAcct("AccountNumber").ToString) & " - " & ic(drAcct("AccountName").ToString) & "','" & ic(drAcct("modelfilter").ToString) & "','" & ic(strAccountType) & "','" & ic(drAcct("balance").ToString) & "'," & drAcct("Active") & ")"
                        ExecuteSqlinTempDB(strsql)
                        ' With no pk given, the GUID of the first account is recorded as the
                        ' source pk; with no accounts it stays "".
                        If strSourcePk = "" Then strSourcePk = drAcct("ActiveFileGuid").ToString
                    Next
            End Select

            strsql = "Delete from CYTEZADataSource"
            ExecuteSqlinTempDB(strsql)
            ' SourceType here is 'QB', the value LoadCYTEZAModel needs to reload from QuickBooks,
            ' whereas LoadLocalMappingSource writes 'COA'.
            strsql = "Insert into CYTEZADataSource (SQLsourcename,dsnName, sourcesql,SourceType,Sourcepk,SourceName) values('COA','QB','QBCOA','QB','" & ic(strSourcePk) & "','" & ic(strCompanyName) & "')"
            ExecuteSqlinTempDB(strsql)

        Catch ex As Exception
            writeOutToLog(ex, True, "Error Loading: CYTEZADataSource " & strsql)
        End Try
    End Sub

End Class
