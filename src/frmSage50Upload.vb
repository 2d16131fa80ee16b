Imports System.ComponentModel
''' <summary>
''' Pulls a Sage company's chart of accounts and general-ledger rows through a login dialog and
''' pushes them to the partner repository, reporting each stage on a multi-step status form.
''' btnGetData_Click drives the run: it checks the dates, gets a connection string from frmSageLogin
''' and has SetupStatusForm pre-list every step. It then loads accounts through LoadSageAcctToLocal
''' and pushes them, and finally extracts and pushes ledger rows one calendar-month chunk at a time
''' through ExtractGLDataFromSage and UpdateDestinationdb. The status form is a shared field that
''' each run disposes, so cancellation and failure are checked between stages and reported through
''' UpdateStatus.
''' </summary>
Public Class frmSage50Upload
    'Function Level Vars
    Dim lMultistepStatus As New frmMultiStepStatus
    Public _CompanyName As String = ""
    Public _ActivefileGUID As String
    Public License As New LicenseManagement
    Private _strCYTEZARepositorydsn As String
    Private _strGLXRepositorydsn As String
    Dim isFrmLoaded As Boolean = False
    Public CYTEZAMgmt As CYTEZAManagement
    Public lPartnerSettings As PartnerSettings

    ''' <summary>
    ''' Copies the two repository connection strings from the partner settings and shows the file
    ''' name, GUID and cloud data source in labels before the form loads.
    ''' </summary>
    Public Sub New(PassedPartnerSettings As PartnerSettings, strGuid As String, strCompanyName As String)
        InitializeComponent()
        _CompanyName = strCompanyName
        _ActivefileGUID = strGuid
        _strCYTEZARepositorydsn = PassedPartnerSettings.cytezaRepositoryConnectionString
        _strGLXRepositorydsn = PassedPartnerSettings.glxRepositoryConnectionString
        lblCloud.Text = PassedPartnerSettings.glxRepositorydsn
        lblQBFileName.Text = _CompanyName
        lblQBGuid.Text = _ActivefileGUID
        lblServerType.Text = My.Settings.DevMachine
        lPartnerSettings = PassedPartnerSettings
        ' The management object is built once here with the "default" argument and later checks
        ' for an existing model after all ledger chunks are pushed.
        CYTEZAMgmt = New CYTEZAManagement(lPartnerSettings, "default")
    End Sub

    ''' <summary>
    ''' Applies a fixed MM/dd/yyyy display to both pickers, and shows the partner logo only if its
    ''' file exists, so a missing logo leaves the default image. Any failure here is logged rather
    ''' than raised, so the form still opens.
    ''' </summary>
    Private Sub frmElveNixUpload_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CenterToScreen()
        BackColor = Color.White

        Try
            ' Set Date Formats
            dtpFrom.Format = DateTimePickerFormat.Custom
            dtpFrom.CustomFormat = "MM/dd/yyyy"
            dtpTo.Format = DateTimePickerFormat.Custom
            dtpTo.CustomFormat = "MM/dd/yyyy"
            If My.Computer.FileSystem.FileExists(lPartnerSettings.LogoFilename) Then PictureBox2.Image = Image.FromFile(lPartnerSettings.LogoFilename)
            Me.Text = lPartnerSettings.GLXFormheader
            isFrmLoaded = True
            UpdateStatus("")
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' The Contains guard avoids the exception DataColumnCollection.Remove throws when the column
    ''' is absent, making the call a no-op for missing columns.
    ''' </summary>
    Private Sub RemoveColumnFromTable(ByRef table As DataTable, columnName As String)

        If table.Columns.Contains(columnName) Then
            table.Columns.Remove(columnName)
        End If
    End Sub

    ''' <summary>
    ''' An empty colour means black text, and any other colour name is resolved through getColor.
    ''' The time label is stamped on every call, so it shows when the message last changed, even for
    ''' an empty message.
    ''' </summary>
    Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            statusbar.ForeColor = Color.Black
        Else
            statusbar.ForeColor = getColor(strcolor)
        End If
        statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Cursor = Cursors.Arrow
        Me.Close()
    End Sub

    Private Sub btnGetData_Click(sender As Object, e As EventArgs) Handles btnGetData.Click

        Try
            ' A reversed range is rejected before the Sage login, so no dialog is shown and no
            ' table is touched.
            If dtpFrom.Value > dtpTo.Value Then
                UpdateStatus("Invalid Dates entered", "red")
                Exit Sub
            End If

            Dim lfSageLoginForm As New frmSageLogin(_ActivefileGUID)
            lfSageLoginForm.txtPassword.Focus()
            ' The login dialog is modal, so isvalidCompany and strConn are read only after it
            ' closes; it is disposed on both branches once they have been read.
            lfSageLoginForm.ShowDialog()

            Dim strSqlConnectionString As String = ""
            If lfSageLoginForm.isvalidCompany = False Then
                UpdateStatus("Unable to login to Sage - No data loaded", "Red")
                lfSageLoginForm.Dispose()
                Exit Sub
            Else
                strSqlConnectionString = lfSageLoginForm.strConn
                lfSageLoginForm.Dispose()
            End If
            Me.Cursor = Cursors.WaitCursor

            ' The shared company-file GUID is set before any extraction so later code that reads
            ' it sees the file chosen for this form.
            strGuidForCompanyFile = _ActivefileGUID
            Dim lStartDate As Date
            Dim lEndDate As Date
            Dim lSageEndDate As Date
            lStartDate = dtpFrom.Value.Date
            lEndDate = dtpTo.Value.Date
            Dim ldatDefaultMaxDate As Date
            Dim lblnDone As Boolean = False

            Dim dt As DataTable
            ' The status steps must be listed before the form is shown, and their labels are built
            ' with the same date formatting that the loop below uses when it marks each step
            ' Running or Complete.
            SetupStatusForm()
            lMultistepStatus.Show()
            lMultistepStatus.UpdateStepstatus("Retrieving COA", "Running...")
            lMultistepStatus.Refresh()
            ' The chart query sums the 42 period net balances into one balance, stamps it with the
            ' current time and aliases glacntnumber as guid. LoadSageAcctToLocal reads these
            ' aliases when it builds rows.
            dt = getDatabaseRecords("Select Accountid, accounttype, accountdescription, accountisInactive, glacntnumber as guid, 
                                    (balance0net+balance1net+balance2net+balance3net+balance4net+balance5net+balance6net+balance7net+balance8net+balance9net+
                                     balance10net+balance11net+balance12net+balance13net+balance14net+balance15net+balance16net+balance17net+balance18net+balance19net+
                                     balance20net+balance21net+balance22net+balance23net+balance24net+balance25net+balance26net+balance27net+balance28net+balance29net+
                                     balance30net+balance31net+balance32net+balance33net+balance34net+balance35net+balance36net+balance37net+balance38net+balance39net+
                                     balance40net+balance41net) as balance, now() as Balanceasofdate from chart;", strSqlConnectionString, "Sage")

            ' Any non-zero result stops the run. The cancel flag tells a user cancel (-2) apart
            ' from an empty chart (-1) or an exception (-99), so the right message is shown.
            If LoadSageAcctToLocal(dt, _ActivefileGUID, lMultistepStatus) <> 0 Then
                Me.Cursor = Cursors.Arrow
                If lMultistepStatus.getIsCanceled = True Then
                    UpdateStatus("Process Cancelled by user...")
                Else
                    UpdateStatus("Error Loading ChartofAccounts - Contact Support", "Red")
                End If
                lMultistepStatus.Dispose()
                Exit Sub
            End If
            lMultistepStatus.UpdateStepstatus("Retrieving COA", "Complete")
            lMultistepStatus.Refresh()

            Dim lCoaResult As Integer = UpdateDestinationdb(lMultistepStatus, "COA")
            If lCoaResult <> 0 Then
                ' A -2 with the status form already disposed means UpdateDestinationdb has shown
                ' the cancel message, so the handler leaves silently instead of overwriting it
                ' with an error.
                If lCoaResult = -2 AndAlso lMultistepStatus.IsDisposed Then Exit Sub
                UpdateStatus("Error Loading ChartofAccounts - Contact Support", "Red")
                lMultistepStatus.Dispose()
                Exit Sub
            End If
            lStartDate = dtpFrom.Value.Date
            ' The first chunk ends at the last day of the start month: for 03/15 that is 03/01
            ' plus one month, less a day, giving 03/31, capped below at the user's end date.
            ldatDefaultMaxDate = DateAdd("d", -1, DateAdd("m", 1, DateSerial(Year(lStartDate), Month(lStartDate), 1)))
            lSageEndDate = lEndDate


            If ldatDefaultMaxDate < lSageEndDate Then
                lSageEndDate = ldatDefaultMaxDate
            Else
                lSageEndDate = lSageEndDate
            End If
            lblnDone = False
            ' Each pass extracts and pushes one chunk. For 03/15 to 05/10 the chunks are
            ' 03/15–03/31, 04/01–04/30 and 05/01–05/10; after the last one the next start, 05/11,
            ' passes the end date and the loop stops.
            Do Until lblnDone = True
                ' The staging table is emptied before each chunk, so each push carries only that
                ' chunk's rows.
                ExecuteSqlinTempDB("truncate table tblCurrentGLData", "default")
                lMultistepStatus.UpdateStepstatus("Extract Sage transactions - " & FormatDateTime(lStartDate, 2).ToString & " : " & FormatDateTime(lSageEndDate, 2).ToString, "Running...")
                ExtractGLDataFromSage(lMultistepStatus, lStartDate, lSageEndDate, strSqlConnectionString)

                ' ExtractGLDataFromSage returns quietly on cancel, so the flag must be checked
                ' here before anything is pushed.
                If lMultistepStatus.getIsCanceled = True Then
                    lMultistepStatus.Dispose()
                    UpdateStatus("Process Cancelled by user...")
                    Exit Sub
                End If
                lMultistepStatus.UpdateStepstatus("Extract Sage transactions - " & FormatDateTime(lStartDate, 2).ToString & " : " & FormatDateTime(lSageEndDate, 2).ToString, "Complete")
                lMultistepStatus.Refresh()
                writeOutToLog("Pushing data to repository for dates: " & lStartDate & " to " & lSageEndDate)
                Dim lPushResult As Integer = UpdateDestinationdb(lMultistepStatus, "GLData", lStartDate, lSageEndDate)
                If lPushResult <> 0 Then
                    ' A failed ledger push clears the shared transformation flag, so later stages
                    ' do not run on partial data.
                    okToRunTransformation = False
                    If lPushResult = -2 AndAlso lMultistepStatus.IsDisposed Then Exit Sub
                    UpdateStatus("Error Loading General Ledger for " & FormatDateTime(lStartDate, 2).ToString & " : " & FormatDateTime(lSageEndDate, 2).ToString & " - Contact Support", "Red")
                    lMultistepStatus.Dispose()
                    Exit Sub
                End If
                If lMultistepStatus.getIsCanceled = True Then
                    lMultistepStatus.Dispose()
                    UpdateStatus("Process Cancelled by user...")
                    Exit Sub
                End If

                ' After the first chunk the start is always the first of a month, so start plus
                ' one month, less a day, is that month's last day; for 04/01 this gives 04/30.
                lStartDate = DateAdd("d", 1, lSageEndDate)
                If lStartDate > lEndDate Then
                    lblnDone = True
                Else
                    lSageEndDate = DateAdd("d", -1, DateAdd("m", 1, lStartDate))

                    If lSageEndDate > lEndDate Then
                        lSageEndDate = lEndDate
                    End If
                End If
            Loop
            lMultistepStatus.UpdateStepstatus("Finalizing Data", "Complete")
            ' A non-empty string from the model check is an error message; it is shown in red and
            ' the run ends before the transformation flag is set to True.
            Dim lstatus As String = CYTEZAMgmt.checkForExistingModel(getActiveGuid, lPartnerSettings.cytezaRepositoryConnectionString, "COA", "SAGE", lMultistepStatus, lPartnerSettings.glxRepositoryConnectionString)
            If lstatus <> "" Then
                lMultistepStatus.Close()
                lMultistepStatus.Dispose()
                UpdateStatus(lstatus, "Red")
                Exit Sub
            End If
            lMultistepStatus.Close()
            lMultistepStatus.Dispose()

            Me.Cursor = Cursors.Arrow
            okToRunTransformation = True
            UpdateStatus("The Data Successfully updated")
            Me.Cursor = Cursors.Arrow


        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            writeOutToLog(ex, True, "Error Retrieving data from Sage")
            lMultistepStatus.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Repeats the month-chunk arithmetic of the click handler only to add one labelled step per
    ''' chunk, between "Retrieving COA" and "Finalizing Data". Changing the chunking in one place
    ''' without the other would give labels that no longer match.
    ''' </summary>
    Sub SetupStatusForm()
        Dim lStartDate As Date
        Dim lEndDate As Date
        Dim lSageEndDate As Date
        Dim ldatDefaultMaxDate As Date
        lEndDate = dtpTo.Value.Date
        Dim lblnDone As Boolean = False

        Try
            ' The previous run disposes the shared form, so a new instance is needed before steps
            ' can be added.
            If lMultistepStatus.IsDisposed Then
                lMultistepStatus = New frmMultiStepStatus
            End If
            lMultistepStatus.AddStep("Retrieving COA")
            lStartDate = dtpFrom.Value.Date
            Do Until lblnDone = True

                ldatDefaultMaxDate = DateAdd("d", -1, DateAdd("m", 1, DateSerial(Year(lStartDate), Month(lStartDate), 1)))
                ' When the current month's last day reaches the end date, this chunk is the last
                ' and is capped at the end date; otherwise the chunk runs to month end and the
                ' next starts the following day.
                If ldatDefaultMaxDate >= lEndDate Then
                    lSageEndDate = lEndDate
                    lblnDone = True
                    lMultistepStatus.AddStep("Extract Sage transactions - " & FormatDateTime(lStartDate, 2).ToString & " : " & FormatDateTime(lSageEndDate, 2).ToString)
                Else
                    lSageEndDate = DateAdd("d", -1, DateAdd("m", 1, DateSerial(Year(lStartDate), Month(lStartDate), 1)))
                    lMultistepStatus.AddStep("Extract Sage transactions - " & FormatDateTime(lStartDate, 2).ToString & " : " & FormatDateTime(lSageEndDate, 2).ToString)

                    lStartDate = DateAdd("d", 1, ldatDefaultMaxDate)
                End If
            Loop
            lMultistepStatus.AddStep("Finalizing Data")

            lMultistepStatus.Refresh()
        Catch ex As Exception
            writeOutToLog(ex, False)
            ' Setup errors are logged without a user prompt and rethrown, so the click handler's
            ' catch ends the run.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the local account table from the Sage chart rows. It returns 0 on success, -1 for
    ''' an empty table, -2 when the user cancels and -99 on any exception, after logging the failing
    ''' insert statement.
    ''' </summary>
    Public Function LoadSageAcctToLocal(dt As DataTable, ByVal strActiveFileGuid As String, lMultistepStatus As frmMultiStepStatus) As Integer
        Dim strInsertSQL As String
        Dim lngSucessCount As Integer = 0
        Dim lblnisActive As Boolean = True
        Dim strAccountType As String = ""
        Try
            ' An empty chart is treated as a failure before the local accounts are deleted, so the
            ' previous table contents stay.
            If dt.Rows.Count = 0 Then Return -1

            lMultistepStatus.MyProgressBar.Minimum = 0
            lMultistepStatus.CurrentRecordNumber.Text = 0
            lMultistepStatus.MyProgressBar.Maximum = dt.Rows.Count - 1
            lMultistepStatus.lblMaximumRecord.Text = CStr(dt.Rows.Count - 1)
            lMultistepStatus.MyProgressBar.Value = 0
            lMultistepStatus.MyProgressBar.Step = 1
            lMultistepStatus.Refresh()
            ' Existing accounts are removed first, so the table holds only this run's chart.
            ExecuteSqlinTempDB("Delete from tblaccounts", "default")
            For Each result In dt.Rows
                ' The active flag defaults to True and is set back to True after each row, so one
                ' inactive account does not mark the rows after it inactive.
                If result("accountisInactive") = 1 Then lblnisActive = False
                ' The numeric Sage account type is mapped to a type name through SAGEAccountTypes;
                ' an unmatched type gives an empty name.
                strAccountType = getAccountTypeName(ic(result("Accounttype").ToString))
                ' The active flag is written unquoted as the text True or False, while the balance
                ' and as-of date are written as quoted text. The tax-line column always gets the
                ' same constant.
                strInsertSQL = "Insert into tblAccounts (AccountListId, ActiveFileGuid, AccountNumber, AccountName, accountType, TaxLineInfoRetTaxLineName, active, balance, balance_asofdate) " & _
                    " Values('" & ic(Trim(result("guid").ToString)) & "','" & ic(strActiveFileGuid) & "','" & ic(Trim(result("Accountid").ToString)) & "','" &
                    ic(Trim(result("accountdescription").ToString)) & "','" & ic(strAccountType) & "','" & "TaxLineInfoRetTaxLineName" & "'," &
                    CStr(lblnisActive) & ",'" & ic(result("Balance").ToString) & "','" & ic(result("Balanceasofdate").ToString) & "')"
                ExecuteSqlinTempDB(strInsertSQL, "default")
                strAccountType = ""
                lngSucessCount = lngSucessCount + 1
                lMultistepStatus.MyProgressBar.PerformStep()
                lMultistepStatus.CurrentRecordNumber.Text = lngSucessCount
                lMultistepStatus.Refresh()
                ' DoEvents lets the status form process its Cancel click between inserts, which is
                ' what makes the check below able to see a cancel.
                Application.DoEvents()
                If lMultistepStatus.getIsCanceled = True Then
                    Return -2
                End If
                lblnisActive = True
            Next
            Return 0
        Catch ex As Exception
            writeOutToLog(ex, True, strInsertSQL)
            Return -99
        End Try

    End Function

    ''' <summary>
    ''' Copies one date range of Sage journal rows into the staging table, reporting progress per
    ''' row. It returns without error on cancel and leaves the caller to check the flag; exceptions
    ''' are logged and rethrown.
    ''' </summary>
    Private Sub ExtractGLDataFromSage(ByRef lMultistepStatus As frmMultiStepStatus, sdt As Date, edt As Date, ByVal strConnectionString As String)
        Dim lngSucessCount As Integer
        Dim dt As DataTable
        Try
            lngSucessCount = 0


            lMultistepStatus.lblDataType.Text = "Requesting " & MonthName(DatePart("m", sdt)) & " Sage Transactions... "
            lMultistepStatus.MyProgressBar.Minimum = 0
            lMultistepStatus.MyProgressBar.Value = 0
            lMultistepStatus.MyProgressBar.Step = 1
            lMultistepStatus.CurrentRecordNumber.Text = 0
            lMultistepStatus.lblMaximumRecord.Text = 0
            lMultistepStatus.lblMaximumRecord.Visible = True
            lMultistepStatus.lblOF.Visible = True
            lMultistepStatus.Refresh()

            ' Only rows flagged for the GL are taken, and the journal number is mapped to a
            ' readable transaction type, with any code outside 0–12 labelled Undefined. The
            ' between filter with yyyy-MM-dd dates includes both end days.
            dt = getDatabaseRecords("Select GLAcntNumber, RowDate, Journal, RowDescription, postorder,Amount ,  Case Journal
                        when 0  then 'General Journal'
                        when 1  then 'Cash Receipts Journal'
                        when 2  then 'Cash Disbursements (Payments) Journal'
                        when 3  then 'Sales Journal'
                        when 4  then 'Purchase Journal'
                        when 5  then 'Payroll Journal'
                        when 6  then 'Cost of Goods Sold Journal'
                        when 7  then 'Inventory Adjustment Journal'
                        when 8  then 'Assembly Adjustments (Build/Unbuild) Journal'
                        when 9  then 'TempBelowZeroInvAdj '
                        when 10  then 'Purchase Orders Journal'
                        when 11  then 'Sales Orders Journal'
                        when 12  then 'Quotes Journal'
                            Else 'Undefined' end as TxnType  From  Jrnlrow where includeinGl = 1" &
                            " And Rowdate between '" & sdt.ToString("yyyy-MM-dd") & "' and '" & edt.ToString("yyyy-MM-dd") & "'", strConnectionString, "Sage")

            ' The progress maximum is set only when rows exist; with none, the labels stay at 0 of
            ' 0 and the loop does nothing.
            If dt.Rows.Count > 0 Then
                lMultistepStatus.MyProgressBar.Maximum = dt.Rows.Count
                lMultistepStatus.lblMaximumRecord.Text = CStr(dt.Rows.Count)
            End If

            For Each result In dt.Rows
                ' Each row becomes a staging insert whose text fields are passed through ic; the
                ' amount is placed unquoted as a numeric literal and postorder is stored as the
                ' transaction id.
                ExecuteSqlinTempDB("Insert into tblCurrentGLData (AccountListId, txndate, Memo, TxnType, txnid, Amount) " &
                    " Values('" & ic(Trim(result("GLAcntNumber").ToString)) & "','" & ic(Trim(result("RowDate").ToString)) & "','" & ic(Trim(result("Rowdescription").ToString)) _
                    & "','" & ic(Trim(result("TxnType").ToString)) & "','" & ic(Trim(result("postorder").ToString)) & "'," & result("Amount").ToString & ")", "default")

                lngSucessCount = lngSucessCount + 1
                lMultistepStatus.MyProgressBar.PerformStep()
                lMultistepStatus.CurrentRecordNumber.Text = lngSucessCount
                lMultistepStatus.Refresh()
                Application.DoEvents()
                If lMultistepStatus.getIsCanceled = True Then
                    Exit Sub
                End If
            Next
        Catch ainv As ApplicationException
            writeOutToLog(ainv.Message.ToString, False, Warningtype.Warning)
            Throw
        Catch ex As Exception
            writeOutToLog(ex.Message.ToString, False)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Pushes either the account table ("COA") or one ledger chunk ("GLDATA") to the repository,
    ''' matching the type without regard to case. The date arguments are used only for ledger
    ''' pushes. Non-zero results from the push routines are passed through, cancellation disposes
    ''' the status form and returns -2, and exceptions return -1.
    ''' </summary>
    Private Function UpdateDestinationdb(ByRef lMultistepStatus As frmMultiStepStatus, ByVal pushtype As String, Optional sdt As Date = #12:00:00 AM#, Optional edt As Date = #12:00:00 AM#) As Integer
        Dim logprefix As String = ""
        Dim excludedAccts As String = ""

        Try
            Cursor = Cursors.WaitCursor

            Select Case UCase(pushtype)
                Case "COA"
                    Cursor = Cursors.WaitCursor
                    lMultistepStatus.UpdateStepstatus("Step 3 - Pushing data", "Running...")
                    lMultistepStatus.Refresh()
                    Dim iserror As Integer = Update_UsersCOA(lPartnerSettings, lMultistepStatus)
                    If iserror <> 0 Then
                        Return iserror
                    End If

                    ' Disposing the form and showing the cancel message here is why the caller
                    ' treats -2 with a disposed form as already handled.
                    If lMultistepStatus.getIsCanceled = True Then
                        lMultistepStatus.Dispose()
                        UpdateStatus("Process Cancelled by user...")
                        Return -2
                    End If

                    lMultistepStatus.UpdateStepstatus("Step 3 - Pushing data", "Complete")
                    lMultistepStatus.Refresh()

                    ' The earlier early return means iserror is always 0 at this point, so only
                    ' the success branch is taken.
                    If iserror = 0 Then
                        Return 0
                    Else
                        Return -3
                    End If

                Case "GLDATA"

                    Dim itErr As Integer = Update_GeneralLedger(lPartnerSettings, "SAGE", sdt, edt)
                    If itErr <> 0 Then
                        Return itErr
                    End If

                    If lMultistepStatus.getIsCanceled = True Then
                        lMultistepStatus.Dispose()
                        UpdateStatus("Process Cancelled by user...")
                        Return -2
                    End If
                    Return itErr
            End Select
        Catch ex As Exception
            writeOutToLog(ex, True, logprefix & excludedAccts)
            Return -1
        Finally
            Me.Cursor = Cursors.Arrow
        End Try
    End Function

    ''' <summary>
    ''' Returns the mapped type name only when exactly one SAGEAccountTypes row matches the id; no
    ''' match or several matches give an empty string. The id is appended unquoted, so it must be
    ''' numeric text.
    ''' </summary>
    Private Function getAccountTypeName(straccountid As String) As String
        Dim strsql As String = "Select SQLAccountType from SAGEAccountTypes where AccountTypeid = " & straccountid
        Dim dt As DataTable
        Try
            dt = getDatabaseRecords(strsql, My.Settings.dsTmpFile)
            If dt.Rows.Count = 1 Then
                Return dt.Rows(0).Item("SQLAccountType").ToString
            Else
                Return ""
            End If
        Catch ex As Exception
            ' A failed lookup is logged without a user prompt and the error is not rethrown.
            writeOutToLog(ex, False, "Unable to find a Name for id: " & straccountid)
        End Try
    End Function

End Class
