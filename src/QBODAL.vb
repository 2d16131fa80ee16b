' Moves accounting data for one company (company settings, chart of accounts, trial balance and
' general ledger) into a partner SQL Server database. Data arrives as Intuit.Ipp.Data objects or
' as DataTables. It is written either by filling an in-memory DataTable and handing it to
' ImportBulkCopy, or by row-by-row inserts into *_upload staging tables. Stored procedures then
' commit the staged rows, and the validation queries find staged values that will not convert.
' Long loops update a progress form and call DoEvents so the window stays live.
' DeleteDataFromTable clears a company's rows before a reload.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports Intuit.Ipp.Data

''' <summary>
''' Every method takes its connection string and company key per call. The only instance state is
''' the shared parameter list below, so one instance can serve several databases.
''' </summary>
Public Class QBODAL
    ' save company details 
    Dim lstSqlParameter As List(Of SqlParameter) = Nothing

    ''' <summary>
    ''' Upserts one company row through usp_CompanyUpsert, keyed by realmId and guidType (default
    ''' "Q"). The method either returns True or throws. A failure is logged, then rethrown as a new
    ''' Exception carrying only the original message, so callers see neither the original type nor
    ''' its stack.
    ''' </summary>
    Public Function SaveCompanyDetails(ByVal strPartnerGLXdbConnectionString As String, ByVal strmoduleid As String, ByVal lCompanyInfo As PCCompanyInfo, ByVal currentCustomerid As String, ByVal partnerID As Integer, ByVal realmId As String, Optional ByVal guidType As String = "Q") As Boolean
        ' This local hides the class field of the same name, so this method never touches the
        ' shared list.
        Dim lstSqlParameter As List(Of SqlParameter) = Nothing
        writeOutToLog("SaveCompanyDetails")
        Dim retVal As Boolean = False
        Dim mySQL As String
        Dim lQBClosingDate As SqlDateTime = SqlDateTime.Null
        Dim lStartDate As SqlDateTime = SqlDateTime.Null

        Try

            ' The names in this command text must match the parameters added below one for one.
            ' Every name is added in both branches, so the procedure always receives all ten
            ' arguments.
            mySQL = "EXEC usp_CompanyUpsert @ActiveFileGUID, @GuidType, @CompanyName, @QBClosingDate, @IsUsingAccountNumbers, @IsRequiringAccounts, @IsUsingClassTracking, @ReportBasis,@QBCountry,@QBCurrency;"
            lstSqlParameter = New List(Of SqlParameter)
            lstSqlParameter.Add(New SqlParameter("@ActiveFileGUID", realmId))
            lstSqlParameter.Add(New SqlParameter("@GuidType", guidType))
            lstSqlParameter.Add(New SqlParameter("@CompanyName", lCompanyInfo.CompanyName))
            ' Module "15" sends the full company settings. Any other module sends NULL for
            ' everything except the key, guid type, company name and ReportBasis.
            If strmoduleid = "15" Then
                ' The closing date is sent as its ToString text in the current culture's format,
                ' not as a date value.
                lstSqlParameter.Add(New SqlParameter("@QBClosingDate", lCompanyInfo.QBClosingDate.ToString))
                lstSqlParameter.Add(New SqlParameter("@IsUsingAccountNumbers", lCompanyInfo.IsUsingAccountNumbers))
                lstSqlParameter.Add(New SqlParameter("@IsRequiringAccounts", lCompanyInfo.IsRequiringAccounts))
                lstSqlParameter.Add(New SqlParameter("@IsUsingClassTracking", lCompanyInfo.IsUsingClassTracking))
                lstSqlParameter.Add(New SqlParameter("@ReportBasis", lCompanyInfo.ReportBasis))
                lstSqlParameter.Add(New SqlParameter("@QBCountry", lCompanyInfo.QBCountry))
                lstSqlParameter.Add(New SqlParameter("@QBCurrency", lCompanyInfo.QBCurrency))
            Else
                lstSqlParameter.Add(New SqlParameter("@QBClosingDate", DBNull.Value))
                lstSqlParameter.Add(New SqlParameter("@IsUsingAccountNumbers", DBNull.Value))
                lstSqlParameter.Add(New SqlParameter("@IsRequiringAccounts", DBNull.Value))
                lstSqlParameter.Add(New SqlParameter("@IsUsingClassTracking", DBNull.Value))
                lstSqlParameter.Add(New SqlParameter("@ReportBasis", lCompanyInfo.ReportBasis))
                lstSqlParameter.Add(New SqlParameter("@QBCountry", DBNull.Value))
                lstSqlParameter.Add(New SqlParameter("@QBCurrency", DBNull.Value))
            End If

            ' The returned row count is not used; success is judged only by the absence of an
            ' exception.
            executeNonQuery(strPartnerGLXdbConnectionString, mySQL, lstSqlParameter)

            retVal = True
        Catch ex As Exception
            writeOutToLog(ex)
            Throw New Exception(ex.Message)

        End Try


        Return retVal

    End Function

    ''' <summary>
    ''' Each column is created with only a name, so it is a String column and every value assigned
    ''' later is stored as text. This column set is the shape ImportBulkCopy receives for
    ''' ChartOfAccounts.
    ''' </summary>
    Private Function CreateChartOfAccountsDataTable() As DataTable

        Dim dt As New DataTable()
        dt.Columns.Add(New DataColumn("ActiveFileGUID"))
        dt.Columns.Add(New DataColumn("AccountListID"))
        dt.Columns.Add(New DataColumn("AccountNumber"))
        dt.Columns.Add(New DataColumn("AccountName"))
        dt.Columns.Add(New DataColumn("AccountType"))
        dt.Columns.Add(New DataColumn("FullName"))
        dt.Columns.Add(New DataColumn("Sublevel"))
        dt.Columns.Add(New DataColumn("Descr"))
        dt.Columns.Add(New DataColumn("Balance"))
        dt.Columns.Add(New DataColumn("Balance_asofdate"))
        dt.Columns.Add(New DataColumn("LastUpdated"))
        dt.Columns.Add(New DataColumn("Active"))
        dt.Columns.Add(New DataColumn("ParentRefListId"))
        dt.Columns.Add(New DataColumn("EditSequence"))
        dt.Columns.Add(New DataColumn("DateTimeModified"))

        Return dt
    End Function

    ''' <summary>
    ''' Adds one row per account, all stamped with the same realmId and endDate. A Nothing list
    ''' throws at once. An empty list adds no rows, and the caller then bulk copies an empty table.
    ''' </summary>
    Private Sub LoadChartOfAccountDataTable(ByRef dt As DataTable, ByVal accounts As List(Of Account), ByVal realmId As String, ByVal endDate As DateTime)
        Try
            If accounts Is Nothing Then
                Throw New Exception("Nothing returned for chart of accounts")
            End If

            For Each account As Account In accounts
                Dim dr As DataRow = dt.NewRow()
                Dim strParentAcctNum As String = ""
                ' A top-level account has no ParentRef and gets an empty parent id. A sub-account
                ' stores its parent's Id value, which matches that parent's AccountListID.
                If account.ParentRef Is Nothing Then
                    strParentAcctNum = ""
                Else
                    strParentAcctNum = (account.ParentRef.Value)
                End If
                dr("ActiveFileGUID") = realmId
                ' In Visual Basic, comparing a String with = Nothing is also true for an empty
                ' string, so both Nothing and "" end up stored as "".
                dr("AccountListID") = If(account.Id = Nothing, "", account.Id)
                dr("AccountNumber") = If(account.AcctNum = Nothing, "", account.AcctNum)
                dr("AccountName") = If(account.Name = Nothing, "", account.Name)
                dr("AccountType") = account.AccountType
                ' FullName is left blank and Sublevel is fixed at 1 for every account, whatever
                ' its depth under ParentRef.
                dr("FullName") = ""
                dr("Sublevel") = 1
                dr("Descr") = If(account.Description = Nothing, "", account.Description)
                ' A zero balance is written as the Decimal 0D; any other balance passes through
                ' unchanged.
                dr("Balance") = If(account.CurrentBalance = 0, 0D, account.CurrentBalance)
                dr("Balance_asofdate") = endDate
                ' LastUpdated and DateTimeModified use local time, unlike the trial balance load,
                ' which uses UTC.
                dr("LastUpdated") = DateTime.Now
                dr("Active") = account.Active
                dr("ParentRefListId") = strParentAcctNum
                dr("EditSequence") = If(account.SyncToken = Nothing, "", account.SyncToken)
                dr("DateTimeModified") = DateTime.Now
                dt.Rows.Add(dr)
            Next
        Catch ex As Exception
            ' The log writer gets the True flag. Throw then rethrows the same exception with its
            ' stack intact.
            writeOutToLog(ex, True)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds the table, fills it, hands it to ImportBulkCopy for ChartOfAccounts and returns that
    ''' result. Every exception, including the one for a Nothing list, is logged and rethrown, so a
    ''' False return can only come from ImportBulkCopy itself.
    ''' </summary>
    Public Function SaveChartofAccountDetails(ByVal strPartnerDsn As String, ByVal accounts As List(Of Account), ByVal realmId As String, ByVal endDate As DateTime) As Boolean
        Dim transSaved As Boolean

        Try
            Dim dt As DataTable = CreateChartOfAccountsDataTable()
            LoadChartOfAccountDataTable(dt, accounts, realmId, endDate)
            transSaved = ImportBulkCopy(strPartnerDsn, "ChartOfAccounts", dt)
        Catch ex As Exception
            writeOutToLog(ex, True)
            Throw
        End Try

        Return transSaved
    End Function

#Region "Chart of Accounts Upload"

    ''' <summary>
    ''' Inserts each row of acc into ChartOfAccounts_upload one statement at a time and returns the
    ''' summed affected-row counts. acc must have the columns Accountpk, AccountNumber, AccountName,
    ''' AccountType, FullName, Descr, ParentRefListId, Balance, Balance_asofdate and Active, or the
    ''' first lookup throws. The progress bar's range is not set here, so the caller sets it before
    ''' the call.
    ''' </summary>
    Public Function SaveChartofAccountUploadDetails(ByVal strPartnerDsn As String, ByVal acc As DataTable, ByVal realmId As String, ByRef lMultistepStatus As frmMultiStepStatus) As Integer
        Dim records As Integer = 0
        Dim recordcount As Integer = 0

        Try

            For Each dr In acc.Rows
                Dim strQuery As String = "
        INSERT INTO ChartOfAccounts_upload 
                    (ActiveFileGUID,Accountpk,Account_Number,Account_Name,Account_Type,FullName,Account_Description,ParentAccountpk,Balance,Balance_asofdate,Active) 
        VALUES      (@ActiveFileGUID,@Accountpk,@AccountNumber,@AccountName,@AccountType,@FullName,@Descr,@ParentAccountpk,@Balance,@Balance_asofdate,@Active)"
                ' Reassigned for every row, so the previous row's parameters are never sent again.
                lstSqlParameter = New List(Of SqlParameter)
                lstSqlParameter.Add(New SqlParameter("@ActiveFileGUID", realmId))
                ' A DBNull value becomes an empty string, and a DBNull Balance becomes "0", so
                ' these staging columns get text rather than NULL. Only Balance_asofdate passes
                ' DBNull through unchanged.
                lstSqlParameter.Add(New SqlParameter("@Accountpk", If(IsDBNull(dr("Accountpk")), "", dr("Accountpk"))))
                lstSqlParameter.Add(New SqlParameter("@AccountNumber", If(IsDBNull(dr("AccountNumber")), "", dr("AccountNumber"))))
                lstSqlParameter.Add(New SqlParameter("@AccountName", If(IsDBNull(dr("AccountName")), "", dr("AccountName"))))
                lstSqlParameter.Add(New SqlParameter("@AccountType", If(IsDBNull(dr("AccountType")), "", dr("AccountType"))))
                lstSqlParameter.Add(New SqlParameter("@FullName", If(IsDBNull(dr("FullName")), "", dr("FullName"))))
                lstSqlParameter.Add(New SqlParameter("@Descr", If(IsDBNull(dr("Descr")), "", dr("Descr"))))
                ' The source column ParentRefListId feeds the staging column ParentAccountpk.
                lstSqlParameter.Add(New SqlParameter("@ParentAccountpk", If(IsDBNull(dr("ParentRefListId")), "", dr("ParentRefListId"))))
                lstSqlParameter.Add(New SqlParameter("@Balance", If(IsDBNull(dr("Balance")), "0", dr("Balance"))))
                lstSqlParameter.Add(New SqlParameter("@Balance_asofdate", dr("Balance_asofdate")))
                lstSqlParameter.Add(New SqlParameter("@Active", If(IsDBNull(dr("Active")), "", dr("Active"))))
                ' records sums the affected-row counts from the server, while recordcount counts
                ' source rows and drives the on-screen number.
                records = records + ExecuteNonQuery(strPartnerDsn, strQuery, lstSqlParameter)
                recordcount = recordcount + 1
                lMultistepStatus.MyProgressBar.PerformStep()
                lMultistepStatus.CurrentRecordNumber.Text = recordcount
                lMultistepStatus.Refresh()
                ' DoEvents lets the form repaint and take input between inserts. The loop has no
                ' getIsCanceled check, so it runs over every row.
                System.Windows.Forms.Application.DoEvents()
            Next
        Catch ex As Exception
            writeOutToLog(ex)
            Throw
        End Try

        Return records
    End Function

    ''' <summary>
    ''' Runs usp_UpdateCOAfromUpload for one company and returns the count ExecuteStoredProcedure
    ''' reports. The procedure receives only the company key, so it works from whatever rows
    ''' ChartOfAccounts_upload holds for that key; those rows must be staged first.
    ''' </summary>
    Public Function CommitChartofAccountUpload(ByVal strPartnerDsn As String, ByVal realmId As String) As Integer
        Dim records As Integer = 0
        Try
            Dim myStoredProcedure As String = "usp_UpdateCOAfromUpload"

            lstSqlParameter = New List(Of SqlParameter)
            lstSqlParameter.Add(New SqlParameter("@ActiveFileGUID", realmId))

            records = records + ExecuteStoredProcedure(strPartnerDsn, myStoredProcedure, lstSqlParameter)

        Catch ex As Exception
            writeOutToLog(ex)
            Throw
        End Try
        Return records
    End Function

#End Region

#Region "TrialBalance"

    ''' <summary>
    ''' String columns, as in the chart table; this is the shape bulk copied into TrialBalance.
    ''' </summary>
    Private Function CreateTrialBalanceDataTable() As DataTable

        Dim dt As New DataTable()
        dt.Columns.Add(New DataColumn("ActiveFileGUID"))
        dt.Columns.Add(New DataColumn("AccountListID"))
        dt.Columns.Add(New DataColumn("AccountName"))
        dt.Columns.Add(New DataColumn("Balance_asofDate"))
        dt.Columns.Add(New DataColumn("Balance"))
        dt.Columns.Add(New DataColumn("LastUpdated"))

        Return dt
    End Function

    ''' <summary>
    ''' Adds one row per trial balance entry and advances the progress form after each.
    ''' getIsCanceled is checked after each row, so a cancel leaves the rows added so far in dt, and
    ''' the caller still bulk copies that partial table.
    ''' </summary>
    Private Sub LoadTrialBalanceTableDataTable(ByRef dt As DataTable, ByVal trialBalanceData As List(Of TrialBalanceData), ByVal realmId As String, ByVal endDate As DateTime, ByVal mMultistepStatus As frmMultiStepStatus)
        Dim intRecordCount = 1

        For Each tbr As TrialBalanceData In trialBalanceData

            Dim dr As DataRow = dt.NewRow()
            dr("ActiveFileGUID") = realmId
            dr("AccountListID") = tbr.Id
            dr("AccountName") = tbr.ValueName
            dr("Balance_asofDate") = endDate
            dr("Balance") = tbr.ValueAmount
            ' Stamped in UTC, unlike the local-time stamps in the chart load.
            dr("LastUpdated") = DateTime.UtcNow
            dt.Rows.Add(dr)

            mMultistepStatus.MyProgressBar.PerformStep()
            mMultistepStatus.CurrentRecordNumber.Text = intRecordCount
            mMultistepStatus.Refresh()
            System.Windows.Forms.Application.DoEvents()
            If mMultistepStatus.getIsCanceled Then
                Exit Sub
            End If
            ' The counter starts at 1, so the form shows 1 after the first row and n after the
            ' nth.
            intRecordCount = intRecordCount + 1
        Next
    End Sub

    ''' <summary>
    ''' Sets up the progress form, builds and fills the trial balance table, and bulk copies it into
    ''' TrialBalance, returning ImportBulkCopy's result.
    ''' </summary>
    Public Function SaveTrialBalanceDetails(ByVal strPartnerDsn As String, ByVal trialBalanceData As List(Of TrialBalanceData), ByVal realmId As String, ByVal endDate As DateTime, ByVal mMultistepStatus As frmMultiStepStatus) As Boolean
        Dim transSaved As Boolean

        Try
            mMultistepStatus.MyProgressBar.Minimum = 0
            mMultistepStatus.CurrentRecordNumber.Text = 0
            ' Maximum is Count - 1 and Step is 1, starting from Value 0. For 5 entries the bar
            ' reaches 4 after four steps, and the fifth PerformStep stays at the maximum. An empty
            ' list gives -1, which ProgressBar rejects with an exception; the Catch below logs and
            ' rethrows it.
            mMultistepStatus.MyProgressBar.Maximum = (trialBalanceData.Count - 1)
            mMultistepStatus.lblMaximumRecord.Text = trialBalanceData.Count - 1
            mMultistepStatus.MyProgressBar.Value = 0
            mMultistepStatus.MyProgressBar.Step = 1
            mMultistepStatus.lblDataType.Text = "Saving Trial balance to partner cloud"
            mMultistepStatus.Refresh()
            Dim dt As DataTable = CreateTrialBalanceDataTable()
            LoadTrialBalanceTableDataTable(dt, trialBalanceData, realmId, endDate, mMultistepStatus)

            transSaved = ImportBulkCopy(strPartnerDsn, "TrialBalance", dt)
        Catch ex As Exception
            writeOutToLog(ex)
            Throw
        End Try

        Return transSaved

    End Function
    ''' <summary>
    ''' Overload that inserts the rows of an existing DataTable into TrialBalance one at a time and
    ''' returns the summed affected-row counts. Each row must carry AccountName, AccountListID,
    ''' Balance_asofDate and Balance. The progress setup runs before the Try, so an empty table's
    ''' Maximum of -1 throws without being logged here.
    ''' </summary>
    Public Function SaveTrialBalanceDetails(ByVal strPartnerDsn As String, ByVal trialBalanceData As DataTable, ByVal realmId As String, ByVal mMultistepStatus As frmMultiStepStatus) As Integer
        mMultistepStatus.MyProgressBar.Minimum = 0
        mMultistepStatus.CurrentRecordNumber.Text = 0
        mMultistepStatus.MyProgressBar.Maximum = (trialBalanceData.Rows.Count - 1)
        mMultistepStatus.lblMaximumRecord.Text = trialBalanceData.Rows.Count - 1
        mMultistepStatus.MyProgressBar.Value = 0
        mMultistepStatus.MyProgressBar.Step = 1

        mMultistepStatus.lblDataType.Text = "Saving transactions to partner cloud"
        mMultistepStatus.Refresh()
        Dim records As Integer = 0
        Dim intRecordCount = 1
        Dim lAcctId As Integer = 0
        Dim accountpkStr As String = ""

        Try

            For Each dr In trialBalanceData.Rows
                Dim strsql As String = "SELECT TOP(1) AccountListID FROM ChartOfAccounts WHERE FullName = @FullName"
                Dim lstSqlParameterTmp As New List(Of SqlParameter)
                lstSqlParameterTmp.Add(New SqlParameter("@FullName", dr("AccountName")))
                lAcctId = ExecuteSqlScalar(strPartnerDsn, strsql, lstSqlParameterTmp)

                Dim mySQL As String

                mySQL = "
                    INSERT INTO TrialBalance 
                                (ActiveFileGUID,AccountListID,Balance_asofDate,AccountName,Balance,LastUpdated) 
                    VALUES      (@ActiveFileGUID,@AccountListID,@Balance_asofDate,@AccountName,@Balance,@LastUpdated)"

                ' A fresh list replaces the lookup's parameters before the insert.
                lstSqlParameterTmp = New List(Of SqlParameter)
                lstSqlParameterTmp.Add(New SqlParameter("@ActiveFileGUID", realmId))
                lstSqlParameterTmp.Add(New SqlParameter("@AccountListID", dr("AccountListID")))
                lstSqlParameterTmp.Add(New SqlParameter("@Balance_asofDate", dr("Balance_asofDate")))
                lstSqlParameterTmp.Add(New SqlParameter("@AccountName", dr("AccountName")))
                lstSqlParameterTmp.Add(New SqlParameter("@Balance", dr("Balance")))
                ' LastUpdated is the UTC time of each insert, not a value from the row.
                lstSqlParameterTmp.Add(New SqlParameter("@LastUpdated", DateTime.UtcNow))

                records = records + ExecuteNonQuery(strPartnerDsn, mySQL, lstSqlParameterTmp)

                intRecordCount = intRecordCount + 1
                mMultistepStatus.MyProgressBar.PerformStep()
                mMultistepStatus.CurrentRecordNumber.Text = intRecordCount
                mMultistepStatus.Refresh()
                System.Windows.Forms.Application.DoEvents()

            Next
        Catch ex As Exception
            writeOutToLog(ex)
            Throw
        End Try

        Return records
    End Function


#End Region

#Region "General Ledger"
    ''' <summary>
    ''' Item and TxnNumber are part of the shape, but the loader below never sets them, so they
    ''' reach the bulk copy as DBNull.
    ''' </summary>
    Private Function CreateGeneralLedgerUploadDataTable() As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add(New DataColumn("ActiveFileGUID"))
        dt.Columns.Add(New DataColumn("TransactionID"))
        dt.Columns.Add(New DataColumn("Accountpk"))
        dt.Columns.Add(New DataColumn("TxnType"))
        dt.Columns.Add(New DataColumn("TransactionDate"))
        dt.Columns.Add(New DataColumn("ReferenceNumber"))
        dt.Columns.Add(New DataColumn("Name"))
        dt.Columns.Add(New DataColumn("Class"))
        dt.Columns.Add(New DataColumn("Amount"))
        dt.Columns.Add(New DataColumn("Item"))

        dt.Columns.Add(New DataColumn("Memo"))
        dt.Columns.Add(New DataColumn("ModifiedTime"))
        dt.Columns.Add(New DataColumn("Lastmodifiedby"))
        dt.Columns.Add(New DataColumn("TxnNumber"))
        Return dt
    End Function

    ''' <summary>
    ''' Turns each ledger entry into a staging row, signing its amount by the account's posting type
    ''' and skipping zero amounts. The posting type is read from the local database named by
    ''' My.Settings.dsTmpFile, through SQLChartofaccounts into SQLAccounttypes.
    ''' SaveGeneralLedgerDetails calls LoadVistaChartofAccountsFromSQL before this runs.
    ''' </summary>
    Private Sub LoadGeneralLedgerUploadTableDataTable(ByRef dt As DataTable,
                                                      ByVal generalLedgerData As List(Of GeneralLedgerData),
                                                      ByVal realmId As String, ByVal lastmodifiedby As String, ByVal mMultistepStatus As frmMultiStepStatus)
        Dim intRecordCount = 1
        ' Used only in the test-mode log line; it keeps the last non-Nothing reference number seen
        ' among skipped entries.
        Dim strMemo = "None"


        For Each GL As GeneralLedgerData In generalLedgerData

            ' A missing ledger id is looked up, and stored as Accountpk, as "0". A missing amount
            ' starts out as "0".
            Dim strLedgerId As String = If(GL.LedgerId = Nothing, "0", GL.LedgerId)
            Dim strAmount As String = If(GL.Amount = Nothing, "0", GL.Amount)
            ' Single quotes in the id are doubled before it is placed in the query text.
            Dim dtPosting As DataTable = getDatabaseRecords("select postingtype from SQLAccounttypes where accounttype = 
                                (select distinct accounttype from SQLChartofaccounts where accountlistid = '" & strLedgerId.Replace("'", "''") & "')", My.Settings.dsTmpFile)

            ' With no match or several matches, the amount is reset to GL.Amount as given. The
            ' sign decision below still runs, defaulting to DEBIT when there is no row.
            If dtPosting.Rows.Count <> 1 Then
                strAmount = GL.Amount
                If GlobalVars.IsTesting Then
                    writeOutToLog("Warning! " & strLedgerId & " did not return a single row to look for the posting type! Left the amount the same")
                End If
            End If

            ' An entry whose amount text is "", ".00" or "0" is skipped. Only the progress display
            ' advances: no row is added, intRecordCount is not incremented and no cancel check is
            ' made.
            If strAmount = "" Or strAmount = ".00" Or strAmount = "0" Then
                mMultistepStatus.MyProgressBar.PerformStep()
                mMultistepStatus.CurrentRecordNumber.Text = intRecordCount
                mMultistepStatus.Refresh()
                System.Windows.Forms.Application.DoEvents()
                If GL.ReferenceNumber IsNot Nothing Then
                    strMemo = GL.ReferenceNumber
                End If

                If GlobalVars.IsTesting Then
                    writeOutToLog(GL.Amount & " --- RefNumber:" & strMemo & ":accountpk:" & strLedgerId & ":date:" & GL.TxnDate.ToString)
                End If
            Else
                Dim strDebitorCredit As String = "DEBIT"
                ' With no posting row the entry is treated as DEBIT. Otherwise the first row's
                ' postingtype, upper-cased, decides.
                If dtPosting.Rows.Count > 0 Then
                    strDebitorCredit = UCase(dtPosting.Rows(0).Item("postingtype").ToString)
                End If
                ' DEBIT keeps the amount as given and CREDIT negates it, so 150 on a CREDIT
                ' account is stored as -150 and -40 becomes 40. Any other posting type throws,
                ' which ends the whole load, so nothing is bulk copied for the batch.
                Select Case strDebitorCredit
                    Case "DEBIT"
                        strAmount = GL.Amount
                    Case "CREDIT"
                        strAmount = (GL.Amount * -1).ToString
                    Case Else
                        writeOutToLog("Warning! " & strLedgerId & " did not return a valid posting type! Left the amount the same")
                        Throw New Exception("Unable to determine debit or credit for account " & GL.LedgerId)
                End Select

                Dim dr As DataRow = dt.NewRow()
                dr("ActiveFileGUID") = realmId
                ' TransactionID is the running count of kept entries within this call (1, 2, 3 and
                ' so on). It restarts at 1 on every call, and skipped zero entries take no number.
                dr("TransactionID") = intRecordCount
                dr("Accountpk") = strLedgerId
                dr("TxnType") = GL.TxnType
                dr("TransactionDate") = GL.TxnDate
                dr("ReferenceNumber") = GL.ReferenceNumber
                dr("Name") = GL.Name
                dr("Class") = If(IsDBNull(GL.ClassName), "", GL.ClassName)
                dr("Amount") = strAmount
                dr("Memo") = GL.Memo
                dr("ModifiedTime") = DateTime.Now
                dr("Lastmodifiedby") = lastmodifiedby
                intRecordCount = intRecordCount + 1
                dt.Rows.Add(dr)

                mMultistepStatus.MyProgressBar.PerformStep()
                mMultistepStatus.CurrentRecordNumber.Text = intRecordCount
                mMultistepStatus.Refresh()
                System.Windows.Forms.Application.DoEvents()

                ' A cancel ends the loop early with the rows added so far left in dt, and
                ' SaveGeneralLedgerDetails bulk copies them.
                If mMultistepStatus.getIsCanceled Then
                    Exit Sub
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Calls LoadVistaChartofAccountsFromSQL, sets up the progress form, builds the signed staging
    ''' table and bulk copies it into GeneralLedger_upload, returning ImportBulkCopy's result. The
    ''' chart load and progress setup run before the Try, so their exceptions are not logged here;
    ''' that includes ProgressBar rejecting Maximum -1 for an empty list.
    ''' </summary>
    Public Function SaveGeneralLedgerDetails(ByVal strPartnerDsn As String, ByVal generalLedgerData As List(Of GeneralLedgerData), ByVal realmId As String, ByVal lastmodifiedby As String, ByVal mMultistepStatus As frmMultiStepStatus) As Boolean

        LoadVistaChartofAccountsFromSQL(strPartnerDsn, realmId, mMultistepStatus)

        'initialize multi step status form
        mMultistepStatus.MyProgressBar.Minimum = 0
        mMultistepStatus.CurrentRecordNumber.Text = 0
        mMultistepStatus.MyProgressBar.Maximum = (generalLedgerData.Count - 1)
        mMultistepStatus.lblMaximumRecord.Text = generalLedgerData.Count - 1
        mMultistepStatus.MyProgressBar.Value = 0
        mMultistepStatus.MyProgressBar.Step = 1

        mMultistepStatus.lblDataType.Text = "Saving transactions to partner cloud"
        mMultistepStatus.Refresh()

        Try

            Dim dt As DataTable = CreateGeneralLedgerUploadDataTable()
            LoadGeneralLedgerUploadTableDataTable(dt, generalLedgerData, realmId, lastmodifiedby, mMultistepStatus)

            Return ImportBulkCopy(strPartnerDsn, "GeneralLedger_upload", dt)
        Catch ex As Exception
            Dim sAns As String = ex.Message
            ' Only the message is logged before the original exception is rethrown unchanged.
            writeOutToLog("Warning! SavegeneralLedgerdetails did not finish -" & ex.Message, True)
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Inserts each DataTable row into GeneralLedger_upload one at a time and returns the summed
    ''' affected-row counts. Every value is sent as its ToString text, so DBNull columns arrive as
    ''' empty strings. The source must contain every column read below, and TxnNumber is not
    ''' inserted.
    ''' </summary>
    Public Function SaveGeneralLedgerUploadDetails(ByVal strPartnerDsn As String, ByVal generalLedgerData As DataTable, ByVal realmId As String, ByVal lastmodifiedby As String, ByRef lMultistepStatus As frmMultiStepStatus) As Integer
        Dim records As Integer = 0
        Dim intRecordCount = 1
        Dim displayRecordCount As Integer = 0

        Try

            For Each GeneralLedger In generalLedgerData.Rows

                Dim strQuery As String = "
                    INSERT INTO GeneralLedger_upload 
                                (ActiveFileGUID,  TransactionID, Accountpk, TxnType, TransactionDate, ReferenceNumber, Name, Class, Item, Memo, Amount, ModifiedTime, Lastmodifiedby) 
                    VALUES      (@ActiveFileGUID,@TransactionID,@Accountpk,@TxnType,@TransactionDate,@ReferenceNumber,@Name,@Class,@Item,@Memo,@Amount,@ModifiedTime,@Lastmodifiedby)"

                lstSqlParameter = New List(Of SqlParameter)
                lstSqlParameter.Add(New SqlParameter("@ActiveFileGUID", realmId))
                lstSqlParameter.Add(New SqlParameter("@TransactionID", GeneralLedger("TransactionID").ToString))
                ' An empty Accountpk is sent as "0", matching the loader's default for a missing
                ' ledger id.
                lstSqlParameter.Add(New SqlParameter("@Accountpk", If(GeneralLedger("Accountpk").ToString = "", "0", GeneralLedger("Accountpk").ToString)))
                lstSqlParameter.Add(New SqlParameter("@TxnType", GeneralLedger("TxnType").ToString))
                lstSqlParameter.Add(New SqlParameter("@TransactionDate", GeneralLedger("TransactionDate").ToString))
                lstSqlParameter.Add(New SqlParameter("@ReferenceNumber", GeneralLedger("ReferenceNumber").ToString))
                lstSqlParameter.Add(New SqlParameter("@Name", GeneralLedger("Name").ToString))
                lstSqlParameter.Add(New SqlParameter("@Class", GeneralLedger("Class").ToString))
                lstSqlParameter.Add(New SqlParameter("@Item", GeneralLedger("Item").ToString))
                lstSqlParameter.Add(New SqlParameter("@memo", GeneralLedger("Memo").ToString))
                lstSqlParameter.Add(New SqlParameter("@Amount", GeneralLedger("Amount").ToString))
                ' ModifiedTime is the local time of each insert, not a value from the row.
                lstSqlParameter.Add(New SqlParameter("@ModifiedTime", DateTime.Now))
                lstSqlParameter.Add(New SqlParameter("@Lastmodifiedby", lastmodifiedby))

                records = records + ExecuteNonQuery(strPartnerDsn, strQuery, lstSqlParameter)
                intRecordCount = intRecordCount + 1
                displayRecordCount = displayRecordCount + 1
                lMultistepStatus.MyProgressBar.PerformStep()
                ' displayRecordCount counts processed rows from 1, so the form shows the number of
                ' rows sent so far.
                lMultistepStatus.CurrentRecordNumber.Text = displayRecordCount
                lMultistepStatus.Refresh()
                System.Windows.Forms.Application.DoEvents()
            Next
        Catch ex As Exception
            writeOutToLog(ex)
            Throw
        End Try

        Return records

    End Function

    ''' <summary>
    ''' Runs usp_UpdateGLfromUpload for one company and date range and returns the count
    ''' ExecuteStoredProcedure reports. Both dates are passed as strings. The staged rows must
    ''' already be in GeneralLedger_upload.
    ''' </summary>
    Public Function CommitGeneralLedgerUpload(ByVal strPartnerDsn As String, ByVal realmId As String, ByVal strstartDate As String, ByVal strenddate As String) As Integer
        Dim records As Integer = 0

        Try
            Dim myStoredProcedure As String = "usp_UpdateGLfromUpload"

            lstSqlParameter = New List(Of SqlParameter)
            lstSqlParameter.Add(New SqlParameter("@ActiveFileGUID", realmId))
            lstSqlParameter.Add(New SqlParameter("@startdate", strstartDate))
            lstSqlParameter.Add(New SqlParameter("@enddate", strenddate))

            records = records + ExecuteStoredProcedure(strPartnerDsn, myStoredProcedure, lstSqlParameter)

        Catch ex As Exception
            writeOutToLog(ex)
            Throw
        End Try
        Return records
    End Function

#End Region

    ''' <summary>
    ''' Deletes one company's rows from the table named by tableName, or from all six tables when
    ''' tableName is Nothing or empty, and returns the total affected rows. A name matching none of
    ''' the six literals deletes nothing and returns 0.
    ''' </summary>
    Public Function DeleteDataFromTable(ByVal strDestinationdsn As String, ByVal realmId As String, ByVal tableName As String,
                                        Optional ByVal strstartDate As String = "", Optional ByVal strenddate As String = "") As Integer
        Dim records As Integer = 0
        Try

            ' The literal is "ChartofAccounts" with a lowercase o. Under Visual Basic's default
            ' binary comparison, callers must pass that exact spelling to clear ChartOfAccounts.
            If String.IsNullOrEmpty(tableName) OrElse tableName = "ChartofAccounts" Then
                lstSqlParameter = New List(Of SqlParameter)
                lstSqlParameter.Add(New SqlParameter("@realmId", realmId))
                Dim sQuer As String = "DELETE FROM ChartOfAccounts WHERE ActiveFileGUID = @realmId"
                records = records + ExecuteNonQuery(strDestinationdsn, sQuer, lstSqlParameter)

            End If
            If String.IsNullOrEmpty(tableName) OrElse tableName = "TrialBalance" Then
                lstSqlParameter = New List(Of SqlParameter)
                lstSqlParameter.Add(New SqlParameter("@realmId", realmId))
                lstSqlParameter.Add(New SqlParameter("@enddate", strenddate))
                ' Only trial balance rows whose as-of date equals strenddate are removed; rows for
                ' other dates stay.
                Dim squery As String = "DELETE FROM TrialBalance WHERE ActiveFileGUID = @realmId and Balance_asofDate = @enddate"
                records = records + ExecuteNonQuery(strDestinationdsn, squery, lstSqlParameter)

            End If
            If String.IsNullOrEmpty(tableName) OrElse tableName = "GeneralLedger" Then
                lstSqlParameter = New List(Of SqlParameter)
                lstSqlParameter.Add(New SqlParameter("@realmId", realmId))
                lstSqlParameter.Add(New SqlParameter("@startdate", strstartDate))
                lstSqlParameter.Add(New SqlParameter("@enddate", strenddate))
                ' BETWEEN includes both ends, so entries dated on strstartDate or on strenddate
                ' are removed too.
                Dim squery As String = "DELETE FROM GeneralLedger WHERE ActiveFileGUID = @realmId and transactiondate between @startdate and @enddate"
                records = records + ExecuteNonQuery(strDestinationdsn, squery, lstSqlParameter)

            End If
            ' The staging deletes ignore the dates and remove every staged row for the company.
            If String.IsNullOrEmpty(tableName) OrElse tableName = "ChartOfAccounts_upload" Then
                lstSqlParameter = New List(Of SqlParameter)
                lstSqlParameter.Add(New SqlParameter("@realmId", realmId))
                Dim sQuer As String = "DELETE FROM ChartOfAccounts_upload WHERE ActiveFileGUID = @realmId"
                records = records + ExecuteNonQuery(strDestinationdsn, sQuer, lstSqlParameter)

            End If
            If String.IsNullOrEmpty(tableName) OrElse tableName = "TrialBalance_upload" Then
                lstSqlParameter = New List(Of SqlParameter)
                lstSqlParameter.Add(New SqlParameter("@realmId", realmId))
                Dim sQuer As String = "DELETE FROM TrialBalance_upload WHERE ActiveFileGUID = @realmId"
                records = records + ExecuteNonQuery(strDestinationdsn, sQuer, lstSqlParameter)

            End If
            If String.IsNullOrEmpty(tableName) OrElse tableName = "GeneralLedger_upload" Then
                lstSqlParameter = New List(Of SqlParameter)
                lstSqlParameter.Add(New SqlParameter("@realmId", realmId))
                Dim sQuer As String = "DELETE FROM GeneralLedger_upload WHERE ActiveFileGUID = @realmId"
                records = records + ExecuteNonQuery(strDestinationdsn, sQuer, lstSqlParameter)

            End If
        Catch ex As Exception
            writeOutToLog(ex)
            Throw
        End Try
        Return records
    End Function
    ''' <summary>
    ''' Returns the company's uploaded chart rows whose Balance won't convert to decimal(10,2) or whose as-of date
    ''' won't convert to datetime. A failed conversion gives NULL, COALESCE turns it into the
    ''' sentinel, and the equality test then marks the row. Because decimal(10,2) tops out at
    ''' 99,999,999.99, a balance of 123456789.00 is flagged too, as is a NULL as-of date.
    ''' </summary>
    Public Function GetCOAValidationResults(connectionString As String, strguid As String) As DataTable
        Try
            ' Active text 'true' or '1' maps to 1 in Active_acct, and anything else, including
            ' NULL, maps to 0. The CTE limits the checks to the given company.
            Dim strSql As String = "With ValidationQuery As ( Select   [Accountpk], Account_Number, Account_Name, Account_Type, FullName,'' as sublevel ,Account_Description ,Balance ," &
                   "Balance_asofdate , case Active when 'true' then 1  when '1' then 1   Else 0 End As Active_acct  , [ParentAccountpk] From ChartOfAccounts_upload Where ActiveFileGUID = @ActiveFileGUID )  " &
                   "Select * From ValidationQuery Where   COALESCE(TRY_CONVERT(Decimal(10, 2), Balance), 99999999999.23) = 99999999999.23 Or   " &
                   "COALESCE(TRY_CONVERT(DateTime,Balance_asofdate),'08/21/1902') = '08/21/1902' "

            Return getParameterizedRecordsSQL(connectionString, strSql, New List(Of SqlParameter) From {New SqlParameter("@ActiveFileGUID", strguid)})

        Catch ex As Exception
            writeOutToLog(ex)
            ' The original exception is logged, then replaced by one whose message adds a prefix
            ' to the original text.
            Throw New Exception("Oops, we encountered an error executing validation query. Check your data. exact error was:" & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Applies the same checks to the company's rows of the ledger staging table, on Amount and TransactionDate.
    ''' </summary>
    Public Function GetGLValidationResults(connectionString As String, strguid As String) As DataTable
        Try
            ' Returns the staging columns as stored, with no mapping like the chart query's
            ' Active_acct.
            Dim strSql As String = "With ValidationQuery As ( SELECT ActiveFileGUID, TransactionID, Accountpk, TxnType, TransactionDate, ReferenceNumber, Name, Class,  " &
                   "Amount, Item, Memo, ModifiedTime, Lastmodifiedby, TxnNumber From GeneralLedger_upload Where ActiveFileGUID = @ActiveFileGUID )  " &
                   "Select * From ValidationQuery Where   COALESCE(TRY_CONVERT(Decimal(10, 2), Amount), 99999999999.23) = 99999999999.23 Or   " &
                   "COALESCE(TRY_CONVERT(DateTime,TransactionDate),'08/21/1902') = '08/21/1902'  "

            Return getParameterizedRecordsSQL(connectionString, strSql, New List(Of SqlParameter) From {New SqlParameter("@ActiveFileGUID", strguid)})

        Catch ex As Exception
            writeOutToLog(ex)
            ' The original exception is logged, then replaced by one whose message adds a prefix
            ' to the original text.
            Throw New Exception("Oops, we encountered an error executing validation query. Check your data. exact error was:" & ex.Message)
        End Try

    End Function

End Class
