' Pulls one QuickBooks Online company's data for a chosen date range into the partner database and
' checks that the stored ledger matches the report. The upload click validates the dates and logs
' in through QBOnlineHelper. It stops unless the authorized realm equals the one passed to the
' constructor, then runs four steps in order: company details, chart of accounts, trial balance
' and general ledger, marking each on a multi-step status window. The recursive report parser
' fills the Shared generalLedgerItems list and glSummary totals, reading column positions from the
' Shared _glRptColumns, which must be set from the same report first. After saving, per-account
' database sums are compared with the report totals before a stored procedure loads the upload
' table.
Imports Intuit.Ipp.Data
Imports System.Text

Public Class frmQBOSync
    ''' <summary>
    ''' Kept as a field across clicks; each run closes and disposes it, so the upload click builds a
    ''' new one when it finds it disposed.
    ''' </summary>
    Dim lMultistepStatus As New frmMultiStepStatus()
    Dim strPartnerGLXConnectionString As String
    Dim strPartnerCYTEZAConnectionString As String
    ''' <summary>
    ''' Trimmed file GUID from the constructor; it is the company key in every database call and
    ''' must equal the realm returned by the login for a run to proceed.
    ''' </summary>
    Dim _realmID As String
    Dim _accessToken As String
    Dim _companyName As String
    Dim _partnerID As Integer
    Dim _glStartDate As Date?
    Dim strServertype As String
    ''' <summary>
    ''' One data-access object serves every step of a run: company, chart of accounts, trial balance
    ''' and general ledger.
    ''' </summary>
    Dim _accountingDAL As New QBODAL()

    ''' <summary>
    ''' The partner settings are read here, before the form loads, so they must be supplied; both
    ''' connection strings come from them.
    ''' </summary>
    Public Sub New(strActivefileGUID As String, passedPartnerSettings As PartnerSettings)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _realmID = Trim(strActivefileGUID)
        lPartnerSettings = passedPartnerSettings

        ' These two labels double as configuration flags: Load disables the upload button when
        ' either text is empty.
        lblServerType.Text = My.Settings.DevMachine
        lblCloud.Text = lPartnerSettings.glxRepositorydsn
        strPartnerGLXConnectionString = lPartnerSettings.glxRepositoryConnectionString
        strPartnerCYTEZAConnectionString = lPartnerSettings.cytezaRepositoryConnectionString

    End Sub

#Region "Events"
    Private Sub frmQBOSync_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToParent()
        Me.BackColor = Color.White
        ' The logo is loaded only when the file exists, so a missing file leaves the picture box
        ' unchanged rather than throwing.
        If My.Computer.FileSystem.FileExists(lPartnerSettings.LogoFilename) Then
            PictureBox2.Image = Image.FromFile(lPartnerSettings.LogoFilename)
        End If
        Me.Text = lPartnerSettings.GLXFormheader
        lblName.Text = lPartnerSettings.GLXFormlabel
        lblGLXLabel.Text = lPartnerSettings.NametoShow
        lblGUID.Text = _realmID

        ' Defaults the range to the whole previous month: run on the 15th of any month, from
        ' becomes the 1st of the month before and to becomes the day before the 1st of this month,
        ' the last day of that earlier month.
        Dim dtPrevMonth As Date = DateAdd(DateInterval.Month, -1, Now())
        ' The first of the current month is built from its parts, so the result does not depend on
        ' the current culture's date order.
        Dim dtBeginMonth As Date = New Date(Now().Year, Now().Month, 1)

        dtfrom.Text = New Date(dtPrevMonth.Year, dtPrevMonth.Month, 1).ToShortDateString()
        ' The Date is converted to the text box's string implicitly, so its format follows the
        ' current culture.
        dtto.Text = DateAdd(DateInterval.Day, -1, dtBeginMonth)
        ' Or evaluates both sides; an empty value in either label blocks sending for this form.
        If lblCloud.Text = "" Or lblServerType.Text = "" Then
            UpdateStatus("Unable to SEND data - No Server Found for Partner - Contact Support", "Red")
            cmdUpload.Enabled = False
        Else
            cmdUpload.Enabled = True
            UpdateStatus("Welcome, select your dates And press send info...")
        End If

        ' The realm is passed as a parameter, and the scalar result becomes the company name shown
        ' on the form.
        Dim companySqlParameters As New List(Of SqlClient.SqlParameter)
        companySqlParameters.Add(New SqlClient.SqlParameter("@ActiveFileGUID", _realmID))
        lblQBFileName.Text = ExecuteSqlScalar(strPartnerGLXConnectionString,
                                                           "Select companyname from company where activefileguid = @ActiveFileGUID",
                                                           companySqlParameters)

    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the whole sync on the UI thread; the only Await is the login, and each later step
    ''' finishes before the next status update.
    ''' </summary>
    Private Async Sub cmdUpload_Click(sender As Object, e As EventArgs) Handles cmdUpload.Click
        License.CaptureLoginAccess()
        'Handle Data Entry From the below

        If IsDate(dtfrom.Text) Then
            If IsDate(dtto.Text) Then
                ' A from date later than the to date is rejected; equal dates pass as a one-day
                ' range.
                If DateTime.Compare(CDate(dtfrom.Text), CDate(dtto.Text)) > 0 Then
                    UpdateStatus("FROM Date must be less the TO date", "Red")
                    dtfrom.Focus()
                Else
                    ' dates are valid and consistent. We need to check for the span between the two dates
                    If (DateDiff(DateInterval.Day, CDate(dtfrom.Text), CDate(dtto.Text))) > 95 Then
                        ' Reached when the day difference exceeds 95; a range from 1 January to 10
                        ' April of a non-leap year is 99 days and prompts, and Cancel ends the
                        ' click before any login or database work.
                        If (MsgBox("Warning ! Extracting more than 95 days of data at one time may fail due to size limitations. Continue ? ", MsgBoxStyle.OkCancel)) =
                            MsgBoxResult.Cancel Then
                            Exit Sub
                        End If
                    End If

                    ' Any exception from the steps below lands in the outer Catch, which logs a
                    ' general message and closes the status window without setting the
                    ' transformation flag.
                    Try
                        Dim _authTicketInfo As New QBOnlineHelper.AuthTicketInfo()
                        ' A fresh connection object is assigned on every click; the helper methods
                        ' below read ClientID, ClientSecret, RedirectURL and QueryBaseURL from it.
                        qboConnection = New QBOStarterClassHelper.QBOConnection()
                        ' With no ClientID nothing logs in, _authTicketInfo stays a new empty
                        ' object, and the realm check below decides whether the run continues.
                        If Not String.IsNullOrEmpty(qboConnection.ClientID) Then
                            Try
                                Dim qboReportsHelper As New QBOnlineHelper(qboConnection.ClientID, qboConnection.ClientSecret,
                                                                                    qboConnection.RedirectURL, qboEnvironment,
                                                                                    qboConnection.QueryBaseURL)
                                ' A failed login is only shown in a message box and not rethrown,
                                ' so control still reaches the realm comparison.
                                _authTicketInfo = Await qboReportsHelper.getAuthTicketInfoFromLogin(qboEnvironment)
                                Cursor = Cursors.WaitCursor
                                ' Blocks the UI thread for two seconds under a wait cursor before
                                ' the steps begin.
                                System.Threading.Thread.Sleep(2000)
                                Cursor = Cursors.Arrow
                            Catch ex As Exception
                                MessageBox.Show("There was an error accessing QuickBooks Online " & vbCrLf & vbCrLf & ex.Message,
                                                "File Selection", MessageBoxButtons.OK)

                            End Try
                        End If

                        ' The authorized company must be the one chosen for this form; on a
                        ' mismatch nothing is fetched or written. A Nothing realmId raises an
                        ' exception here, which the outer Catch logs.
                        If (_realmID <> _authTicketInfo.realmId.ToString()) Then
                            MsgBox("The company you authorized does not match the company you selected." & vbCrLf & "If this persists close the application and restart")

                        Else
                            ' A previous run closes and disposes the status window, so it is
                            ' rebuilt before new steps are added.
                            If lMultistepStatus.IsDisposed Then
                                lMultistepStatus = New frmMultiStepStatus()
                            End If
                            ' These four names must match the strings later passed to
                            ' UpdateStepstatus, or the steps are never marked complete.
                            lMultistepStatus.AddStep("Step 1")
                            lMultistepStatus.AddStep("Step 2")
                            lMultistepStatus.AddStep("Step 3")
                            lMultistepStatus.AddStep("Step 4")
                            lMultistepStatus.Show()


                            ' GetCompanyInformation reports its own errors and returns this
                            ' sentinel instead of throwing, so the throw here is what sends
                            ' control to the outer Catch.
                            If GetCompanyInformation(_authTicketInfo) = "NoCompanyDataReturned" Then
                                Throw New Exception("No Company Data Returned from QBO")

                            End If

                            lMultistepStatus.UpdateStepstatus("Step 1", "Complete")
                            lMultistepStatus.Refresh()

                            ' The body of GetChartofAccounts contains no Await, so it finishes
                            ' before step 2 is marked complete.
                            GetChartofAccounts(_authTicketInfo)

                            lMultistepStatus.UpdateStepstatus("Step 2", "Complete")
                            lMultistepStatus.Refresh()
                            UpdateStatus("Step 2 Completed")

                            ' Errors while fetching the trial balance are shown and the method
                            ' returns normally, so step 3 is still marked; errors while parsing or
                            ' saving are rethrown.
                            GetTrialBalanceReport(_authTicketInfo, lMultistepStatus)

                            lMultistepStatus.UpdateStepstatus("Step 3", "Complete")
                            lMultistepStatus.Refresh()
                            UpdateStatus("Step 3 Completed")

                            ' GL_Loop returns False when no ledger was loaded or it failed
                            ' quietly; that case is turned into an exception so the run ends in
                            ' the outer Catch.
                            If GL_Loop(_authTicketInfo, lMultistepStatus) Then
                                lMultistepStatus.UpdateStepstatus("Step 4", "Complete")
                                UpdateStatus("Step 4 Completed")

                                ' After the ledger load, a non-empty string from
                                ' checkForExistingModel is treated as a message to show in red,
                                ' and the run ends there without setting the transformation flag.
                                Dim lCYTEZAManagement As New CYTEZAManagement(lPartnerSettings, "default")
                                Dim header As String = ""
                                header = lCYTEZAManagement.checkForExistingModel(lblGUID.Text, strPartnerCYTEZAConnectionString, "COA", "QBO", lMultistepStatus,
                                                                              strPartnerGLXConnectionString)
                                If Not header = "" Then
                                    lMultistepStatus.Close()
                                    lMultistepStatus.Dispose()
                                    UpdateStatus(header, "Red")
                                    Exit Sub

                                End If
                            Else
                                Throw New Exception("General ledger data was not loaded")
                            End If
                            UpdateStatus("The Data Successfully updated")

                            lMultistepStatus.Close()
                            lMultistepStatus.Dispose()
                            ' Set only on this full-success path, after all four steps and the
                            ' model check passed.
                            GlobalVars.okToRunTransformation = True

                        End If

                    Catch ex As Exception
                        ' The log entry holds a fixed message rather than the exception text; the
                        ' status window is closed only when a branch above has not already
                        ' disposed it.
                        writeOutToLog("There was an error updating QuickBooks Online information. If this persists contact support ", True)
                        If Not lMultistepStatus.IsDisposed Then
                            lMultistepStatus.Close()
                            lMultistepStatus.Dispose()
                        End If

                    End Try
                End If
            Else
                ' Reached when the from date parses but the to date does not; focus moves to the
                ' bad field.
                UpdateStatus("Date Entered: " & dtto.Text & " is invalid", "Red")
                dtto.Focus()
            End If
        Else
            UpdateStatus("Date Entered: " & dtfrom.Text & " is invalid", "Red")
            dtfrom.Focus()

        End If

    End Sub
#End Region


#Region "Functions"

    ' Summary:
    '     Returns the legal name of the company (for business transactions use CompanyName.)
    Public Function GetCompanyInformation(_authTicketInfo As QBOnlineHelper.AuthTicketInfo) As String

        ' Failures are shown in a message box and not rethrown; the function then returns
        ' "NoCompanyDataReturned" so the caller stops. Otherwise the return value is the form's
        ' CompanyName property, not data read from QBO.
        Try
            ' With no ClientID nothing is fetched or saved and the function falls through to
            ' return CompanyName.
            If Not String.IsNullOrEmpty(qboConnection.ClientID) Then
                Dim qboReportsHelper As New QBOnlineHelper(qboConnection.ClientID, qboConnection.ClientSecret,
                                                                    qboConnection.RedirectURL,
                                                                    qboEnvironment, qboConnection.QueryBaseURL)
                Dim companyInfoResult As PCCompanyInfo
                ' An empty realm throws inside the Try, so it ends in the message box and the
                ' sentinel return like any other failure.
                If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                    companyInfoResult = qboReportsHelper.GetCompanyInfo(_authTicketInfo)

                Else
                    Throw New Exception("NoQBOConnection")
                End If

                If Not companyInfoResult Is Nothing Then
                    ' The company details are saved with the customer and partner ids from License
                    ' and the realm from the login ticket.
                    _accountingDAL.SaveCompanyDetails(strPartnerGLXConnectionString, "15", companyInfoResult,
                                                      License.GetCustomerId().ToString(), License.getCustomersPartnerId(),
                                                      _authTicketInfo.realmId.ToString(), "Q")
                Else
                    Throw New Exception("NoCompanyDataReturned")
                End If


            End If

        Catch ex As Exception
            MessageBox.Show("There was an error accessing QuickBooks Online " & vbCrLf & vbCrLf & ex.Message,
                            "File Selection", MessageBoxButtons.OK)
            Return "NoCompanyDataReturned"
        End Try

        Return Me.CompanyName
    End Function

    ''' <summary>
    ''' Requests the trial balance from 1900-01-01 through the to date on the Accrual basis, so each
    ''' balance is cumulative up to that date, then replaces the stored rows for the from–to range
    ''' and saves one net amount per account row.
    ''' </summary>
    Private Sub GetTrialBalanceReport(_authTicketInfo As QBOnlineHelper.AuthTicketInfo,
                                      ByRef mMultistepStatus As frmMultiStepStatus)
        Dim successReturned As Boolean = False
        Dim trialReport As Report
        Dim ReportStartDate As String
        Dim ReportEndDate As String
        ' Both dates are formatted yyyy-MM-dd; the end date goes to the report request, and both
        ' dates bound the delete below.
        ReportStartDate = CDate(dtfrom.Text).ToString("yyyy-MM-dd")
        ReportEndDate = CDate(dtto.Text).ToString("yyyy-MM-dd")

        If (Not String.IsNullOrEmpty(qboConnection.ClientID)) Then
            Dim qboReportsHelper As New QBOnlineHelper(qboConnection.ClientID, qboConnection.ClientSecret, qboConnection.RedirectURL, qboEnvironment, qboConnection.QueryBaseURL)
            Try
                ' An empty realm leaves successReturned False, so nothing is deleted or saved and
                ' the method returns without error.
                If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then

                    trialReport = qboReportsHelper.GetTrialbalance(_authTicketInfo, "1900-01-01", ReportEndDate, "Accrual")
                    successReturned = True

                End If

            Catch ex As Exception
                MessageBox.Show("There was an error accessing QuickBooks Online " & vbCrLf & vbCrLf & ex.Message,
                                "Get trial balance", MessageBoxButtons.OK)
                ' Returning here instead of rethrowing lets the caller mark step 3 complete even
                ' though no trial balance was stored.
                Exit Sub
            End Try

            Try
                If successReturned Then
                    ' Existing rows for this realm and range are removed first, so running the
                    ' same range again replaces rather than duplicates.
                    _accountingDAL.DeleteDataFromTable(strPartnerGLXConnectionString, _realmID, "TrialBalance", ReportStartDate, ReportEndDate)

                    Dim reportRows = trialReport.Rows
                    Dim reportColdatas = trialReport.Rows(0).AnyIntuitObjects(0)

                    'Lets get the objet populated
                    Dim ltrialbalancelist As New List(Of TrialBalanceData)

                    ' rowpk counts in step with the For Each, so reportRows(rowpk) is always the
                    ' row currently being visited.
                    Dim rowpk As Integer = 0

                    For Each lreportRow In reportRows
                        Dim coldatapk As Integer = 0
                        Dim lcoldatas = lreportRow.AnyIntuitObjects(0)
                        ' Only rows with no group are turned into records; grouped rows are
                        ' skipped without looking inside them.
                        If reportRows(rowpk).group Is Nothing Then
                            'prep for the object
                            Dim Idtobesaved As Integer = lcoldatas(0).id
                            Dim valuetobesaved As String = lcoldatas(0).value
                            Dim valueamounttobeSaved As Decimal = 0
                            For Each lconcoldata In lcoldatas

                                ' Every column after the first is added, the Credit column as a
                                ' negative, with an empty value counted as 0. For example, "Cash",
                                ' "150.00", "" gives 150.00 and "Loan", "", "150.00" gives -150.00.
                                If coldatapk > 0 Then
                                    valueamounttobeSaved += If(lcoldatas(coldatapk).value = "", 0, lcoldatas(coldatapk).value) *
                                        If(trialReport.Columns(coldatapk).ColTitle = "Credit", -1, 1)
                                End If
                                coldatapk += 1
                            Next

                            ' One record per account row: the first column's id and name, plus the
                            ' signed sum of the remaining columns.
                            Dim ltrbData As New TrialBalanceData() With {.Id = Idtobesaved, .ValueName = valuetobesaved, .ValueAmount = valueamounttobeSaved}
                            ltrialbalancelist.Add(ltrbData)

                        End If

                        rowpk = rowpk + 1
                    Next
                    'Now we have to save the balances
                    successReturned = _accountingDAL.SaveTrialBalanceDetails(strPartnerGLXConnectionString, ltrialbalancelist, _realmID,
                                                                             CDate(ReportEndDate), mMultistepStatus)

                    Dim rowCount As Integer = trialReport.Rows.Count
                End If

            Catch ex As Exception
                ' Errors while parsing or saving are logged and rethrown, so the caller does not
                ' mark Step 3 complete.
                Dim gErr = ex.Message
                writeOutToLog(ex)
                Throw
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Clears the upload table for the realm, then runs the general ledger extract; it returns True
    ''' only when GetGeneralLedgerData does, and any exception is logged and rethrown to the upload
    ''' click.
    ''' </summary>
    Public Function GL_Loop(_authTicketInfo As QBOnlineHelper.AuthTicketInfo,
                            ByRef mMultistepStatus As frmMultiStepStatus) As Boolean
        Try
            'First delete all records from the general Ledger upload instance table.
            Dim clearhistorysql = "DELETE FROM GeneralLedger_Upload WHERE ActiveFileGUID = @ActiveFileGUID"
            Dim lsqlParameters As List(Of SqlClient.SqlParameter) = Nothing
            lsqlParameters = New List(Of SqlClient.SqlParameter)()
            ' The delete keys on the realm from the login ticket, while later queries use
            ' _realmID; the upload click has already required the two to be equal.
            lsqlParameters.Add(New SqlClient.SqlParameter("@ActiveFileGUID", Trim(_authTicketInfo.realmId.ToString())))

            ' Clearing first means the reconciliation sums below see only the rows saved by this
            ' run.
            Dim deleteResult As String = ExecuteNonQuery(strPartnerGLXConnectionString, clearhistorysql, lsqlParameters)

            writeOutToLog("Clearing out GeneralLedger_Upload. Result is:" & deleteResult)

            Dim startDate As Date = CDate(dtfrom.Text)
            Dim endDate As Date = CDate(dtto.Text)

            ' Lets get the general ledger transactions first
            writeOutToLog("Extract Quickbooks transactions from  " & startDate.ToShortDateString() & " to " &
                          endDate.ToShortDateString() & " starting at " & Now().ToShortTimeString())

            ' Dates go in as invariant yyyyMMdd strings, so the first of a month in any culture
            ' becomes eight digits ending in 01; these strings feed the reconciliation query and
            ' the stored procedure, while the report request itself uses the text boxes.
            If GetGeneralLedgerData(_authTicketInfo, startDate.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture), endDate.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture), mMultistepStatus) Then
                ' write to the log
                writeOutToLog("Extract Quickbooks transactions finished at " & Now.ToLongTimeString())
                UpdateStatus("Completed General Ledger update")
                Return True

            Else
                Return False

            End If
        Catch ex As Exception
            writeOutToLog("GL_Loop error:" & ex.Message)
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Returns True after loading and reconciling the ledger, or when the report has no rows. It
    ''' returns False when ClientID is empty, the fetch fails or any exception occurs, and a
    ''' reconciliation mismatch also closes the form. The Finally empties the Shared collections on
    ''' every exit.
    ''' </summary>
    Public Function GetGeneralLedgerData(_authTicketInfo As QBOnlineHelper.AuthTicketInfo, StartDate As String, EndDate As String, ByRef mMultistepStatus As frmMultiStepStatus) As Boolean

        Dim strGL As String = ""
        Try


            writeOutToLog("QBO Data Retrivial STARTED @ " & Date.Now.ToString())

            Dim generalLedgerReport As Report = Nothing
            Dim ReportStartDate As String
            Dim ReportEndDate As String
            ' These yyyy-MM-dd dates are sent to the report request, separate from the yyyyMMdd
            ' StartDate and EndDate parameters used later for the SQL filters.
            ReportStartDate = CDate(dtfrom.Text).ToString("yyyy-MM-dd")
            ReportEndDate = CDate(dtto.Text).ToString("yyyy-MM-dd")
            If (Not String.IsNullOrEmpty(qboConnection.ClientID)) Then
                Dim qboReportsHelper As New QBOnlineHelper(qboConnection.ClientID, qboConnection.ClientSecret,
                                                                    qboConnection.RedirectURL,
                                                                    qboEnvironment, qboConnection.QueryBaseURL)

                Try
                    If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then

                        generalLedgerReport =
                            qboReportsHelper.GetGeneralLedgerReport(
                                _authTicketInfo, ReportStartDate, ReportEndDate)
                        ' Stores the report's column definitions in the Shared field;
                        ' GetColumnValue and the row dump look values up by these positions, so
                        ' this must happen before the report is parsed.
                        _glRptColumns = generalLedgerReport.Columns
                    End If
                Catch ex As Exception
                    writeOutToLog("There was an error accessing QuickBooks Online ", True)
                    ' Exit Function returns the default False; the Finally below still clears the
                    ' Shared collections.
                    Exit Function
                End Try
            Else
                Return False
            End If

            mMultistepStatus.UpdateStepstatus("Extracting Quickbooks online Transactions", "Complete")
            mMultistepStatus.Refresh()
            writeOutToLog(" Quickbooks returned raw transactions at " & Now().ToLongTimeString())

            ' A report with no rows skips saving, reconciliation and the stored procedure, yet the
            ' function still returns True.
            If generalLedgerReport.Rows IsNot Nothing Then
                strGL = ""
                ' Each realm gets its own dump file, named after the GUID shown on the form, under
                ' the configured log folder.
                strGL = My.Settings.BIGLogLocation & "\" & lblGUID.Text & ".txt"

                ' When deleteIfFileExists returns True the path is blanked, and a blank path makes
                ' the parser skip the row dump.
                If deleteIfFileExists(strGL) Then
                    strGL = ""
                End If

                ' Fills generalLedgerItems with transaction rows and glSummary with one report
                ' total per ledger id.
                GetGeneralLedgerDataFromReport(generalLedgerReport.Rows, strGL)
                ' With no parsed transactions nothing is saved or reconciled, but the function
                ' still returns True.
                If generalLedgerItems.Count > 0 Then
                    _accountingDAL.SaveGeneralLedgerDetails(strPartnerGLXConnectionString, generalLedgerItems, _realmID, "",
                                                          mMultistepStatus)
                    ' we will do a quick check that the data uploaded is the same as the input.Otherwise something has gone wrong in the mapping somewhere and
                    ' would lead to confusion later. Developers should eventually be able to comment this whole reconciliation code out
                    'Start with the reconciliation of the Account balances

                    Dim sqlsumbyAccount As String = "SELECT Accountpk, SUM(CASE WHEN IsNumeric(Amount) = 1 THEN CONVERT(DECIMAL(18, 2), Amount) ELSE 0 END) AS Amount " &
                                             "FROM GeneralLedger_Upload WHERE ActiveFileGUID = '" & Replace(Trim(_realmID.ToString()), "'", "''") & "' " &
                                              "AND CONVERT(DATE, TransactionDate) BETWEEN '" & Replace(StartDate.ToString(), "'", "''") & "' " &
                                             "AND '" & Replace(EndDate.ToString(), "'", "''") & "' GROUP BY Accountpk "

                    ' Sums the saved amounts per account for this realm and range, counting
                    ' non-numeric amounts as 0; the values are built into the SQL text with single
                    ' quotes doubled.
                    Dim AccountbalanceTable As DataTable = getDatabaseRecordsSQL(strPartnerGLXConnectionString, sqlsumbyAccount)

                    For Each aRow In AccountbalanceTable.Rows()
                        ' We will look for the account summary balances in the same dictionary
                        Dim lsearchkey As String = aRow("Accountpk").ToString()
                        ' Absolute values are compared, so sign is ignored: a database sum of
                        ' -250.00 matches a report total of 250.00.
                        Dim glAmount As Decimal = Math.Abs(aRow("Amount"))
                        Dim qbAmount As Decimal
                        Dim amountMatches As Boolean = False

                        ' An account with no report total leaves amountMatches False, so it fails
                        ' with a report amount of 0.
                        If glSummary.ContainsKey(lsearchkey) Then
                            'found a match
                            qbAmount = Math.Abs(glSummary(lsearchkey))
                            If qbAmount = glAmount Then
                                amountMatches = True
                            End If
                        End If
                        If Not amountMatches Then
                            'Lets not save data to the database
                            writeOutToLog("Transaction amounts do not match, please contact your Partner", True)
                            ' The first mismatched account stops the loop; the Catch below logs
                            ' it, closes the form and returns False, and the stored procedure is
                            ' never run.
                            Throw New DataException(
                                String.Format("Transaction amounts do not match account {0}. QBO Amount is {1}.  DB Amount is {2}",
                                              lsearchkey, qbAmount, glAmount))

                        End If

                    Next

                    ' The partner's summary level goes to the stored procedure along with the
                    ' realm, date strings and a QBO source marker.
                    Dim tlsummaryLevel = lPartnerSettings.SummaryLevel
                    Dim lsqlParameters As List(Of SqlClient.SqlParameter) = Nothing
                    lsqlParameters = New List(Of SqlClient.SqlParameter)()
                    lsqlParameters.Add(New SqlClient.SqlParameter("@ActiveFileGUID", Trim(_realmID.ToString())))
                    lsqlParameters.Add(New SqlClient.SqlParameter("@Startdate", StartDate.ToString()))
                    lsqlParameters.Add(New SqlClient.SqlParameter("@EndDate", EndDate.ToString()))
                    lsqlParameters.Add(New SqlClient.SqlParameter("@SOURCEdata", "QBO"))
                    lsqlParameters.Add(New SqlClient.SqlParameter("@SummaryLevel", tlsummaryLevel))


                    ' Runs only after every account in the upload table has reconciled with the
                    ' report.
                    Dim UpdateSQL = "Exec usp_TransformandLoadGeneralLedgerfromUpload @ActiveFileGUID, @StartDate, @EndDate, @SOURCEdata, @SummaryLevel"
                    Dim UpdateResult As String = ExecuteNonQuery(strPartnerGLXConnectionString, UpdateSQL, lsqlParameters)

                End If
            Else
                mMultistepStatus.UpdateStepstatus("Refreshing Quickbooks online Transactions", "Complete")

            End If
            mMultistepStatus.UpdateStepstatus("Refreshing Quickbooks online Transactions", "Complete")
            mMultistepStatus.Refresh()
            Return True
        Catch ex As Exception
            writeOutToLog(ex)
            ' Only a reconciliation mismatch closes the form; other errors are logged and return
            ' False to GL_Loop.
            If TypeOf ex Is DataException Then
                Me.Close()
            End If

        Finally
            ' The lists are Shared, so clearing them here on every exit keeps a later run from
            ' counting rows or totals left over from this one.
            glSummary.Clear()
            generalLedgerItems.Clear()

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Walks a report's row tree and raises each column's entry to the widest text seen, indenting
    ''' three spaces per nesting level; headers, data and summaries count at the current level and
    ''' nested rows at level + 1. The array passed in is changed and returned.
    ''' </summary>
    Private Shared Function GetMaximumRowColumnTextSize(rows As Row(), maximumColumnSize As Integer(),
                                                        level As Integer) As Integer()
        ' max length of values on each column for report
        For rowIndex = 0 To rows.Length - 1
            Dim row As Row = rows(rowIndex)
            Dim header As Header = CType(GetRowProperty(row, ItemsChoiceType1.Header), Header)
            If header IsNot Nothing Then GetMaximumColDataTextSize(header.ColData, maximumColumnSize, level)

            Dim colData As ColData() = CType(GetRowProperty(row, ItemsChoiceType1.ColData), ColData())
            If colData IsNot Nothing Then GetMaximumColDataTextSize(colData, maximumColumnSize, level)

            ' Loop through rows if group or section only
            Dim rows1 As Rows = CType(GetRowProperty(row, ItemsChoiceType1.Rows), Rows)
            If rows1 IsNot Nothing Then GetMaximumRowColumnTextSize(rows1.Row, maximumColumnSize, level + 1)

            Dim summary As Summary = CType(GetRowProperty(row, ItemsChoiceType1.Summary), Summary)
            If summary IsNot Nothing Then GetMaximumColDataTextSize(summary.ColData, maximumColumnSize, level)
        Next
        Return maximumColumnSize
    End Function

    Private Shared Function GetMaximumColDataTextSize(colData As ColData(), maximumColumnSize As Integer(),
                                                      level As Integer) As Integer()
        For colIndex = 0 To colData.Length - 1
            ' Each value is measured with its indent; "Cash" at level 2 counts as 6 + 4 = 10
            ' characters. The array must have at least as many entries as colData.
            maximumColumnSize(colIndex) =
                Math.Max(maximumColumnSize(colIndex), (New String(" "c, level * 3) & colData(colIndex).value).Length)
        Next
        Return maximumColumnSize
    End Function

    ''' <summary>
    ''' Recursively parses general ledger report rows into the Shared generalLedgerItems and
    ''' glSummary. A header row sets the current ledger id, and rows without column data are parsed
    ''' again one level down with that id passed in, so nested transactions inherit their account.
    ''' </summary>
    Private Shared Sub GetGeneralLedgerDataFromReport(rowData As Row(), strFile As String, Optional ledgerID As String = "0")

        If rowData IsNot Nothing Then
            Try
                ' The raw dump is written only in testing mode with a non-empty path; any error
                ' writing it is logged and swallowed so parsing still runs.
                If IsTesting Then
                    If Not strFile = "" Then

                        For rowIndex = 0 To rowData.Length - 1
                            WriteOutData(rowData(rowIndex), CInt(ledgerID), strFile)
                        Next
                    End If
                End If
            Catch ex As Exception
                writeOutToLog("**************  CODE ISSUE  *************************")
                writeOutToLog(
                    "frmQBBOSync: GetGeneralLedgerDataFromReport - Code error while trying to write out QBO result set")
                writeOutToLog("**************  CODE ISSUE  *************************")

            End Try

            Try
                For rowIndex = 0 To rowData.Length - 1

                    Dim row As Row = rowData(rowIndex)
                    'First get teh ledger id and save for later
                    Dim header As Header = CType(GetRowProperty(row, ItemsChoiceType1.Header), Header)
                    If header IsNot Nothing Then
                        If header.ColData IsNot Nothing Then
                            ' The header's first column id becomes the ledger id for this row and
                            ' is passed on to any nested rows.
                            ledgerID = header.ColData(0).id

                            Dim accountName As String = header.ColData(0).value
                            Dim firstSummaryString As String = "Total for " & accountName

                            Dim summary As Summary = CType(GetRowProperty(row, ItemsChoiceType1.Summary), Summary)
                            ' write out the summary section
                            Dim _summaryString As String = summary?.ColData(0).value
                            Dim _summaryBalance As Decimal
                            ' The header row's own summary should read "Total for <account>"; for
                            ' a header "Checking" that is "Total for Checking". If it does not,
                            ' the inner rows are searched for it, and if none matches, the last
                            ' inner summary found is used.
                            If _summaryString <> firstSummaryString Then
                                ' try another row to find the summary we need, there should be an associated line below
                                ' get the inner rows and loop again
                                Dim innerRows() As Row = CType(GetRowProperty(row, ItemsChoiceType1.Rows), Rows).Row
                                For rIndex = 0 To innerRows.Length - 1
                                    Dim innerSummary As Summary = CType(GetRowProperty(innerRows(rIndex), ItemsChoiceType1.Summary), Summary)
                                    If innerSummary Is Nothing Then Continue For
                                    summary = innerSummary
                                    _summaryString = summary.ColData(0).value
                                    If _summaryString = firstSummaryString Then
                                        Exit For
                                    End If
                                Next
                            End If

                            ' The total is read from the chosen summary's Amount column; with no
                            ' summary it stays Nothing, TryParse fails, and no total is recorded
                            ' for this ledger.
                            Dim summaryBalance As String = If(summary Is Nothing, Nothing, GetColumnValue("Amount", summary.ColData))

                            If Decimal.TryParse(summaryBalance, _summaryBalance) Then
                                ' Only the first total for a ledger id is kept; a repeat id later
                                ' in the report is ignored.
                                If Not glSummary.ContainsKey(ledgerID) Then
                                    glSummary.Add(ledgerID, _summaryBalance)
                                End If
                            End If

                        End If

                    End If

                    Dim colData As ColData() = CType(GetRowProperty(row, ItemsChoiceType1.ColData), ColData())
                    ' A row with no column data is treated as a section, and its inner rows are
                    ' parsed with the current ledger id and the same dump path.
                    If colData Is Nothing Then
                        'We have a problem in Quickbooks. Inner rows are not pulling up as expected in the OS and in QBO.
                        ' this is for reports that they have just invented such as resouce lists.
                        ' in such cases, Get the inner rows once again and call this function
                        GetGeneralLedgerDataFromReport(CType(GetRowProperty(row, ItemsChoiceType1.Rows), Rows).Row,
                                                       strFile,
                                                       ledgerID)


                    Else
                        ' Create a Ledger Data entity and save to list, then cleanly split the text from commas
                        Dim ledgerData As New GeneralLedgerData()
                        ' Beginning Balance rows are skipped, so only transaction rows from the
                        ' report reach the upload list.
                        If Not GetColumnValue("Date", colData) = "Beginning Balance" Then
                            ledgerData.LedgerId = ledgerID
                            ' Every field is found by column title through GetColumnValue, so the
                            ' report's column order does not matter; a title the report lacks
                            ' leaves that field Nothing.
                            ledgerData.TxnDate = GetColumnValue("Date", colData)
                            ledgerData.TxnType = GetColumnValue("Transaction Type", colData)
                            ledgerData.ReferenceNumber = GetColumnValue("Num", colData)
                            ledgerData.Name = GetColumnValue("Name", colData)
                            ledgerData.Memo = GetColumnValue("Memo/Description", colData)
                            ledgerData.Split = GetColumnValue("Split", colData)
                            ledgerData.Amount = GetColumnValue("Amount", colData)
                            ledgerData.Bal = GetColumnValue("Balance", colData)
                            ledgerData.ClassName = GetColumnValue("Class", colData)

                            generalLedgerItems.Add(ledgerData)
                        Else
                            If IsTesting Then writeOutToLog("Beginning balance row for: " & ledgerID.ToString())

                        End If

                    End If
                Next
            Catch ex As Exception
                writeOutToLog(ex)
                Throw
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Writes one report row to the dump file: a ledger id line, then one line per element of the
    ''' row. Elements other than Header, ColData and Summary, such as nested Rows, add an empty
    ''' line.
    ''' </summary>
    Private Shared Sub WriteOutData(row As Row, ledgerId As Integer, strFile As String)
        '-----------------------------------------------------------------
        ' write a row to disk
        '-----------------------------------------------------------------
        Dim strConcatLine As New StringBuilder
        strConcatLine.Append("LEDGER ID -- ").AppendLine(ledgerId)
        For lColumnPK = 0 To row.AnyIntuitObjects.Count - 1
            Dim outData As String = Nothing
            ' ItemsElementName runs parallel to AnyIntuitObjects, so its entry at this index names
            ' the kind of element at the same index.
            Select Case row.ItemsElementName(lColumnPK).ToString()
                Case "Header"
                    Dim header As Header = CType(GetRowProperty(row, ItemsChoiceType1.Header), Header)
                    ' This gives us the ledger Id
                    outData = WriteOutQBOReportColData("Header", header?.ColData)
                Case "ColData"
                    Dim colData As ColData() = CType(GetRowProperty(row, ItemsChoiceType1.ColData), ColData())
                    outData = WriteOutQBOReportColData("DataRow", colData)
                Case "Summary"
                    Dim summary As Summary = CType(GetRowProperty(row, ItemsChoiceType1.Summary), Summary)
                    ' write out the summary section
                    outData = WriteOutQBOReportColData("Summary", summary?.ColData)

            End Select
            strConcatLine.AppendLine(outData)

        Next
        ' then write out the line
        writeOutToTextFile(strConcatLine.ToString(), strFile)

    End Sub

    ''' <summary>
    ''' Formats column data as title, index, id and value for each column, tab-separated on one
    ''' line, or "N/A" when there is none. Titles come from _glRptColumns by position, so it must
    ''' already hold the report's columns.
    ''' </summary>
    Private Shared Function WriteOutQBOReportColData(strType As String, colData As ColData()) As String

        Dim strConcatLine As New StringBuilder
        Dim tlColTitle = _glRptColumns(0).ColTitle
        If colData Is Nothing Then
            strConcatLine.AppendLine("N/A")
        Else
            For counter = 0 To colData.Length - 1
                strConcatLine.Append(_glRptColumns(counter).ColTitle & "" & vbTab & counter) _
                    .Append("" & vbTab & colData(counter).id) _
                    .Append("" & vbTab & colData(counter).value) _
                    .Append("" & vbTab & "")

            Next

        End If

        Return strConcatLine.ToString()

    End Function

    ''' <summary>
    ''' Finds the position of the first column whose title matches and returns the value at that
    ''' position in colData; with columns Date, Transaction Type, Num, the field Num reads index 2.
    ''' No matching title returns Nothing.
    ''' </summary>
    Private Shared Function GetColumnValue(field As String, colData As ColData()) As String
        Dim _colpk As Integer = 0

        Dim _columnData As String = Nothing
        For Each column In _glRptColumns
            If column.ColTitle = field Then
                _columnData = colData(_colpk).value
                Exit For
            End If
            _colpk = _colpk + 1
        Next

        Return _columnData
    End Function

    ''' <summary>
    ''' Returns the first element of the requested kind in the row, or Nothing when the row has
    ''' none.
    ''' </summary>
    Private Shared Function GetRowProperty(row As Row, itemsChoiceType As ItemsChoiceType1) As Object
        Dim choiceElementIndex As Integer = GetChoiceElementIndex(row, itemsChoiceType)
        Dim lcolObject As Object = Nothing
        If choiceElementIndex > -1 Then
            lcolObject = CType(row.AnyIntuitObjects(choiceElementIndex), Object)
        End If

        Return lcolObject
    End Function
    ''' <summary>
    ''' Returns the index of the first element name equal to the requested kind, or -1 when the name
    ''' list is Nothing or has no match.
    ''' </summary>
    Private Shared Function GetChoiceElementIndex(row As Row, itemsChoiceType As ItemsChoiceType1) As Integer

        Dim elementIndex As Integer = -1
        If row.ItemsElementName IsNot Nothing Then
            For index As Integer = 0 To row.ItemsElementName.Count - 1
                If row.ItemsElementName(index) = itemsChoiceType Then
                    elementIndex = index
                    Exit For
                End If
            Next
        End If
        Return elementIndex
    End Function

    ''' <summary>
    ''' An empty colour resets the status text to black; any other name goes through getColor. The
    ''' time label is stamped on every update.
    ''' </summary>
    Public Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            statusbar.ForeColor = System.Drawing.Color.Black
        Else
            statusbar.ForeColor = getColor(strcolor)
        End If
        statusbar.Text = strNewStatus
        LastTime.Text = Now().ToShortTimeString
    End Sub

    ''' <summary>
    ''' Queries active and inactive accounts separately and joins them, then replaces the stored
    ''' chart of accounts for the realm. It compares the stored row count with the combined count
    ''' and reports a difference only in the log and a message box, without throwing.
    ''' </summary>
    Private Async Sub GetChartofAccounts(_authTicketInfo As QBOnlineHelper.AuthTicketInfo, Optional secondTry As Boolean = False)
        Dim activeAccounts As List(Of Account)
        Dim inactiveAccounts As List(Of Account)
        If (Not String.IsNullOrEmpty(qboConnection.ClientID)) Then
            Dim qboReportsHelper As New QBOnlineHelper(qboConnection.ClientID, qboConnection.ClientSecret,
                                                                qboConnection.RedirectURL,
                                                                qboEnvironment, qboConnection.QueryBaseURL)
            Try
                If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                    Dim qboqueryStr As String
                    qboqueryStr = "SELECT * FROM Account WHERE Active IN ( true) "
                    activeAccounts = qboReportsHelper _
                        .GetQBOListdata(Of Account)(qboqueryStr, _authTicketInfo, "Account")

                    qboqueryStr = "SELECT * FROM Account WHERE Active IN (false) "
                    inactiveAccounts = qboReportsHelper _
                        .GetQBOListdata(Of Account)(qboqueryStr, _authTicketInfo, "Account")
                End If

            Catch ex As Exception
                MessageBox.Show("There was an error accessing QuickBooks Online " & vbCrLf & vbCrLf & ex.Message,
                                "File Selection", MessageBoxButtons.OK)
                ' A query failure ends the method before the delete, so the previously stored
                ' chart of accounts stays in place.
                Exit Sub
            End Try
        End If

        ' Inactive accounts are appended to the active list, so the save and the count check below
        ' cover both.
        If inactiveAccounts IsNot Nothing Then
            activeAccounts.AddRange(inactiveAccounts)
        End If

        ' Delete and re-add the Chart of Accounts
        _accountingDAL.DeleteDataFromTable(strPartnerGLXConnectionString, _realmID, "ChartofAccounts")
        _accountingDAL.SaveChartofAccountDetails(strPartnerGLXConnectionString, activeAccounts, _realmID,
                                                      DateAndTime.Now)
        ' Check that there are the same number as when the records were pulled from QBO
        Dim checkCountSQL As String = "SELECT COUNT(*) FROM ChartOfAccounts WHERE ActiveFileGUID = @ActiveFileGUID"
        Dim sqlParameters As New List(Of SqlClient.SqlParameter)
        sqlParameters.Add(New SqlClient.SqlParameter("@ActiveFileGUID", _realmID))
        ' The scalar result is converted to Integer for comparison with the combined list count.
        Dim dbAccounts As Integer = ExecuteSqlScalar(strPartnerGLXConnectionString, checkCountSQL, sqlParameters)

        If Not dbAccounts = activeAccounts.Count Then
            writeOutToLog(String.Format("QBO count is {0} and DB count is {1}", activeAccounts.Count, dbAccounts))
            MessageBox.Show("There was an error saving Chart of Accounts to the database. ",
                            "Chart of Accounts Error",
                            MessageBoxButtons.OK)
        End If
        UpdateStatus("Chart of accounts data save successfully")

    End Sub
#End Region

#Region "Variables"
    ''' <summary>
    ''' Shared by every instance of the form: the parser adds to it, SaveGeneralLedgerDetails reads
    ''' it, and GetGeneralLedgerData's Finally clears it.
    ''' </summary>
    Public Shared generalLedgerItems As New List(Of GeneralLedgerData)
    ''' <summary>
    ''' Keyed by the ledger id as the report gives it. The dictionary is cleared in
    ''' GetGeneralLedgerData's Finally.
    ''' </summary>
    Public Shared glSummary As New Dictionary(Of String, Decimal)
    ''' <summary>
    ''' Column definitions of the last general ledger report fetched; GetColumnValue and
    ''' WriteOutQBOReportColData read values by their positions here.
    ''' </summary>
    Shared _glRptColumns As Column()
    ''' <summary>
    ''' Assigned in the constructor, before Load reads the logo, titles and labels from it.
    ''' </summary>
    Private lPartnerSettings As PartnerSettings
#End Region

End Class
