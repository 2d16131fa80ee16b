' Drives a push of QuickBooks accounting data from a Windows form to a remote SQL Server
' repository. The constructor checks for an open QuickBooks session and a matching company file,
' and on a first run it imports the chart of accounts. Load then fills in default dates and
' enables sending only when a repository is configured. The send handler validates the dates,
' re-imports and vets the chart of accounts, fetches the trial balance and checks for duplicate
' accounts. It then pushes the chart of accounts, the trial balance and month-sized general ledger
' slices through UpdateDestinationdb, and each stage reports into one shared multi-step status
' window. Closing the form calls closeQBFileSession to end the QuickBooks session.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Intuit.Ipp.QueryFilter
Imports Intuit.Ipp.Core
Imports Intuit.Ipp.Data
Imports Intuit.Ipp.ReportService
Imports VistaDB
Imports System.Deployment.Application

''' <summary>
''' Holds the QuickBooks session, the partner settings, the repository connection strings and one
''' status window that the push steps report into. The public flags isok, isclosed and isShowstopper
''' let the caller see whether construction or the account checks stopped the form.
''' </summary>
Public Class frmPeerComparison
    ''' <summary>
    ''' Supplies the open QuickBooks session, company file GUID and company name; closeQBFileSession
    ''' disposes it, and InitializeQuickBooks replaces and disposes it.
    ''' </summary>
    Public QBfm As New QBFileManagement

    ''' <summary>
    ''' Taken from QBfm's functions in the constructor; it stays Nothing when the constructor exits
    ''' because no session is running, and closeQBFileSession checks for that before ending a
    ''' session.
    ''' </summary>
    Dim mQBSession As QBFC13Lib.QBSessionManager
    Dim mQBFunctions As QBFunctions
    ''' <summary>
    ''' Set only by Update_StandardCOAModels when the status window reports a cancel; the push
    ''' handler polls the status window's own flag instead.
    ''' </summary>
    Dim IsCanceled As Boolean = False
    Public Sub setIsCanceled(ByVal c As Boolean)
        IsCanceled = c
    End Sub

    Public Function getIsCanceled() As Boolean
        Return IsCanceled
    End Function

    ''' <summary>
    ''' Shared progress window. Several paths dispose it, so each user recreates it when IsDisposed
    ''' is true before adding steps.
    ''' </summary>
    Dim lMultistepStatus As New frmMultiStepStatus
    Dim serverdata(,) As String = New String(0, 2) {}
    Dim myrollup As frmCYTEZA
    Public License As LicenseManagement = New LicenseManagement
    Public Security As SecurityManagement
    Public CYTEZAMgmt As CYTEZAManagement
    Public myCYTEZAPointer As CYTEZAPointer = New CYTEZAPointer
    ''' <summary>
    ''' Set True once the duplicate-account dialog has been shown during a push.
    ''' </summary>
    Dim hasAccountDups As Boolean = False

    Dim strglxRDFmodeltoLoadwithQBCOA As String = ""
    Dim strglxPushahabyDefault As Boolean = False
    Dim cytezaAutoloadModel As Boolean = False
    Dim strglxdatabase As String = ""
    Dim strahadatabase As String = ""
    Dim _StrGuid As String = ""
    ''' <summary>
    ''' Set in Load from the partner's GLX repository connection string. The company information
    ''' update, the trial balance load and its check, the standard model copy and the
    ''' chart-of-accounts lookup for mappings all use it.
    ''' </summary>
    Dim strDestinationConnectionString As String = ""
    ''' <summary>
    ''' CYTEZA repository connection, used by the final model check and by the mapping rows read and
    ''' written in verifyMappingDataforMissingAccounts.
    ''' </summary>
    Dim _strCYTEZARepositoryDsn As String = ""
    Dim _strGLXRepositoryDsn As String = ""
    Dim _StrSummaryLevel As String = ""
    ''' <summary>
    ''' Tells the caller that the constructor already closed the form.
    ''' </summary>
    Public isclosed As Boolean = False
    ''' <summary>
    ''' Set by importCOA when bisShowstopper blocks the account import.
    ''' </summary>
    Public isShowstopper As Boolean = False

    Public lPartnerSettings As PartnerSettings

    ''' <summary>
    ''' False only when no QuickBooks session was running at construction; Load skips its date and
    ''' server setup in that case.
    ''' </summary>
    Public isok As Boolean = True
    Dim PCnametoShow As String = "ElveNix"
    Dim logoname As String = "desktopToolkit.jpg"
    ''' <summary>
    ''' Exits early and sets isclosed in three cases: no QuickBooks session is open, a non-empty
    ''' strGuid differs from the open file's GUID, or only activation is wanted. The last two end
    ''' the QuickBooks session first. An empty strGuid skips the file match check.
    ''' </summary>
    Public Sub New(ByVal lbIsActivationonly As Boolean, ByVal PassedPartnerSettings As PartnerSettings, Optional ByVal strGuid As String = "", Optional ByVal strSummaryLevel As String = "None")

        ' This call is required by the designer.
        InitializeComponent()
        lPartnerSettings = PassedPartnerSettings

        ' Add any initialization after the InitializeComponent() call.
        If QBfm.isQuickBooksSessionRunning() = False Then
            isok = False
            Me.Cursor = Cursors.Arrow
            Me.Close()
            isclosed = True
            Exit Sub
        End If
        mQBFunctions = QBfm.mQBFunctions
        mQBSession = mQBFunctions.QBConnection
        lblQBGuid.Text = QBfm.GuidForCompanyFile
        lblQBFileName.Text = QBfm.CompanyName

        _StrGuid = strGuid
        ' Example: if the form was opened for one company while QuickBooks has another file open,
        ' the GUIDs differ, so the session is closed, both GUIDs are logged and the form closes.
        If _StrGuid <> "" And _StrGuid <> QBfm.GuidForCompanyFile Then
            Me.Cursor = Cursors.Arrow
            closeQBFileSession()
            writeOutToLog("***********************************************")
            writeOutToLog("Open Quickbooks Company file does NOT match Drop Down Company selected unable to continue")
            writeOutToLog("Toolkit File Selected: " & _StrGuid)
            writeOutToLog("QB File Opened       : " & QBfm.GuidForCompanyFile)
            writeOutToLog("***********************************************")
            MsgBox("Open Quickbooks Company file does NOT match Drop Down Company selected unable to continue.", MsgBoxStyle.Information, "ElveNix")
            Me.Close()
            isclosed = True
            Exit Sub
        End If
        If lbIsActivationonly = True Then
            Me.Cursor = Cursors.Arrow
            closeQBFileSession()
            Me.Close()
            isclosed = True
            Exit Sub
        End If

        ' The final model check at the end of a push goes through this instance.
        CYTEZAMgmt = New CYTEZAManagement(lPartnerSettings, "default")
        ' The first-run COA import below stores its rows under the active file.
        GlobalVars.strGuidForCompanyFile = QBfm.GuidForCompanyFile

        ' An empty LASTGLSYNCDATE for this GUID marks a first run, which imports the chart of
        ' accounts before the form appears. If that import fails, the constructor returns before
        ' the labels and connection strings below are set, so Load finds lblCloud empty and
        ' disables sending.
        If GetSysParm("LASTGLSYNCDATE", strGuid, "", False) = "" Then
            'Initial Load
            If lMultistepStatus.IsDisposed Then
                lMultistepStatus = New frmMultiStepStatus
            End If

            lMultistepStatus.AddStep("Extracting QB COA")
            lMultistepStatus.UpdateStepstatus("Extracting QB COA", "Running...")
            lMultistepStatus.Show()

            If importCOA(mQBFunctions, lMultistepStatus) Then
                lMultistepStatus.Dispose()
            Else
                lMultistepStatus.Dispose()
                Exit Sub
            End If

        End If
        ' Load treats an empty value in either this label or lblServerType as a missing server and
        ' disables the send button.
        lblCloud.Text = lPartnerSettings.glxRepositorydsn
        lblServerType.Text = My.Settings.DevMachine

        _strCYTEZARepositoryDsn = lPartnerSettings.cytezaRepositoryConnectionString
        _strGLXRepositoryDsn = lPartnerSettings.GLXRepositoryConnectionString
        _StrSummaryLevel = lPartnerSettings.SummaryLevel

    End Sub

    ''' <summary>
    ''' First refreshes the partner properties for the licensed partner id and applies the logo and
    ''' the partner labels, whatever the state of isok. The date defaults and the server check run
    ''' only when isok is True.
    ''' </summary>
    Private Sub frmPeerComparison_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strFilePath As String = ""

        CenterToScreen()
        BackColor = Color.White

        strFilePath = getCurrentPath()

        lPartnerSettings.RefreshPartnerproperties(License.getCustomersPartnerId(), True)

        If My.Computer.FileSystem.FileExists(lPartnerSettings.LogoFilename) Then
            PictureBox2.Image = System.Drawing.Bitmap.FromFile(lPartnerSettings.LogoFilename)
        End If
        lblName.Text = lPartnerSettings.GLXFormlabel
        Me.Text = lPartnerSettings.GLXFormheader
        If isok = True Then
            strDestinationConnectionString = lPartnerSettings.glxRepositoryConnectionString
            lblQBFileName.Text = QBfm.CompanyName

            lblQBGuid.Text = QBfm.GuidForCompanyFile
            GlobalVars.strGuidForCompanyFile = QBfm.GuidForCompanyFile


            If GlobalVars.QBLogging = True Then
                writeOutToLog("*** ElveNix Application Path Is: " & strFilePath)
            End If

            ' Passes today's date and True, whereas the constructor's read passes an empty default
            ' and False; the constructor runs its first-run import only while this parameter comes
            ' back empty.
            GetSysParm("LASTGLSYNCDATE", "", Now.ToShortDateString, True)
            ' Defaults the range to the whole previous month: the from date is the first of last
            ' month, and the to date is one day before the first of this month. Run on any day in
            ' July, for example, this gives 1 June to 30 June.
            Dim LastMonth As Date = DateAdd(DateInterval.Month, -1, Now)

            Dim asofdate As Date = New Date(Now.Year, Now.Month, 1)

            dtfrom.Text = New Date(LastMonth.Year, LastMonth.Month, 1).ToShortDateString()
            dtto.Text = DateAdd(DateInterval.Day, -1, asofdate)


            CenterToParent()
            If lblCloud.Text = "" Or lblServerType.Text = "" Then
                UpdateStatus("Unable to SEND date - No Server Found for Partner - Contact Support", "Red")
                btnPushtoDestination.Enabled = False
                Exit Sub
            End If
            btnPushtoDestination.Enabled = True
            UpdateStatus("Welcome, select your dates and press send info...")


        End If

    End Sub


    ''' <summary>
    ''' Runs the full push. Each failing step sets a red status and returns, and any exception is
    ''' logged and closes the status window. The step labels added here are found again by their
    ''' exact text in UpdateStepstatus, so renaming a label means renaming every call that updates
    ''' it.
    ''' </summary>
    Private Sub btnPushtoDestination_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPushtoDestination.Click
        Dim lTmp As Integer
        Try
            UpdateStatus("")
            If Not IsDate(dtfrom.Text) Then
                UpdateStatus("Date Entered: " & dtfrom.Text & " is invalid", "Red")
                dtfrom.Focus()
                Exit Sub
            End If

            If Not IsDate(dtto.Text) Then
                UpdateStatus("Date Entered: " & dtto.Text & " is invalid", "Red")
                dtto.Focus()
                Exit Sub
            End If
            ' Equal dates pass, which gives a one-day range.
            If CDate(dtfrom.Text) > CDate(dtto.Text) Then
                UpdateStatus("FROM Date must be less the TO date", "Red")
                dtfrom.Focus()
                Exit Sub
            End If
            ' No is the default button, so pressing Enter declines the push.
            Dim AskToPushData As DialogResult = MessageBox.Show("Ok to Push Data?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button2)
            If (AskToPushData = DialogResult.No) Then
                UpdateStatus("Process cancelled by user", "Red")
                Exit Sub
            End If

            If lMultistepStatus.IsDisposed Then
                lMultistepStatus = New frmMultiStepStatus
            End If

            lMultistepStatus.AddStep("Verifying QB COA")
            lMultistepStatus.AddStep("Step 2")
            lMultistepStatus.AddStep("Step 3 - Pushing data")
            lMultistepStatus.AddStep("Step 4")
            lMultistepStatus.Show()

            lMultistepStatus.UpdateStepstatus("Verifying QB COA", "Running...")
            lMultistepStatus.Refresh()

            ' Re-reads the chart of accounts from QuickBooks on every push and runs the
            ' showstopper checks; on a showstopper, importCOA has already disposed the status
            ' window.
            If importCOA(mQBFunctions, lMultistepStatus) = False Then
                Exit Sub
            End If

            lMultistepStatus.UpdateStepstatus("Step 2", "Running...")
            lMultistepStatus.Refresh()
            'Fetch CY data
            Dim QBCOA As QBAccountFormat
            ' Fills the temp trial balance table that Update_TrialBalance later pushes.
            QBCOA = New QBAccountFormat(mQBFunctions, lMultistepStatus)

            QBCOA.FetchTrialBalanceData()
            lMultistepStatus.UpdateStepstatus("Step 2", "Complete")
            lMultistepStatus.Refresh()


            ' Exactly one tblFilesInUse row for the active file must exist; zero or several rows
            ' throw, and the outer Catch logs the exception.
            Dim dtResults As DataTable = getDatabaseRecords("select * from tblFilesInUse where activefileguid = '" & getActiveGuid() & "'", My.Settings.dsInformationWarehouse)
            Dim isUsingAccountNumbers As Boolean
            Dim Reporttype As String
            If dtResults.Rows.Count = 1 Then
                For Each drResults As DataRow In dtResults.Rows
                    isUsingAccountNumbers = drResults("isUsingAccountNumbers")
                Next
            Else
                Throw New ApplicationException("Unable to retrieve status of account numbers from QB File open.")
            End If


            ' Any report type other than "unknown" goes straight to assigning account list ids to
            ' the trial balance, and a failed assignment throws.
            Reporttype = updateReportingType(isUsingAccountNumbers)
            writeOutToLog("QB File is using Report Type : " & Reporttype, False)

            If Reporttype <> "unknown" Then
                If updateTBAcctListID(Reporttype, isUsingAccountNumbers) = False Then
                    writeOutToLog("Unable to Set all AccountListIds in trial Balance", False)
                    Throw New ApplicationException("Unable to Set all AccountListIds in trial Balance")
                End If
            Else
                ' With an unknown report type, the stored rpttype parameter and the use of account
                ' numbers together choose one of six duplicate-check views. NameOnly, DescOnly and
                ' NameDesc each have a FullName variant for files with account numbers and an
                ' AccountName variant otherwise; for example, NameDesc with account numbers
                ' selects the NameDesc_FullName view.
                Dim dtsessionResults As DataTable = getDatabaseRecords("select * from tblSessionData where parmname = 'rpttype'", My.Settings.dsTmpFile)
                Dim checkfordups As String = ""
                Dim Isthereadups As DataTable
                'use v_CheckDuplicateAccts to see if there are duplicate names
                If dtsessionResults.Rows.Count = 1 Then
                    If dtsessionResults.Rows(0)("parmvalue") = "NameOnly" And isUsingAccountNumbers = True Then
                        checkfordups = "Select * from v_CheckDuplicateAcctsNameOnly_FullName"
                    ElseIf dtsessionResults.Rows(0)("parmvalue") = "NameOnly" And isUsingAccountNumbers = False Then
                        checkfordups = "Select * from v_CheckDuplicateAcctsNameOnly_AccountName"
                    ElseIf dtsessionResults.Rows(0)("parmvalue") = "DescOnly" And isUsingAccountNumbers = True Then
                        checkfordups = "Select * from v_CheckDuplicateAcctsDescOnly_FullName"
                    ElseIf dtsessionResults.Rows(0)("parmvalue") = "DescOnly" And isUsingAccountNumbers = False Then
                        checkfordups = "Select * from v_CheckDuplicateAcctsDescOnly_AccountName"
                    ElseIf dtsessionResults.Rows(0)("parmvalue") = "NameDesc" And isUsingAccountNumbers = True Then
                        checkfordups = "Select * from v_CheckDuplicateAcctsNameDesc_FullName"
                    ElseIf dtsessionResults.Rows(0)("parmvalue") = "NameDesc" And isUsingAccountNumbers = False Then
                        checkfordups = "Select * from v_CheckDuplicateAcctsNameDesc_AccountName"

                    Else
                        writeOutToLog("TblSession returned an Unexpected Value: " & dtsessionResults.Rows(0)("parmvalue").ToString, False)
                        Throw New ApplicationException("Unable to Determine which Report Type the open QB file is set to")
                    End If

                Else
                    writeOutToLog("TblSession returned zero or more than 1 value", False)
                    Throw New ApplicationException("Unable to Determine which Report Type the open QB file is set to")
                End If

                Isthereadups = getDatabaseRecords(checkfordups, My.Settings.dsTmpFile)
                ' When duplicates exist, the user edits them in a modal dialog and the push stops.
                ' When the view returns no rows, the code falls through to log and throw, so this
                ' branch never continues the push.
                If Isthereadups.Rows.Count <> 0 Then
                    'show the dup names in a frm to allow the user to update
                    Dim DupsInAcctsfrm As New frmAccountDups(Isthereadups, dtsessionResults.Rows(0)("parmvalue"), isUsingAccountNumbers)
                    DupsInAcctsfrm.ShowDialog()
                    DupsInAcctsfrm.Dispose()
                    hasAccountDups = True
                    lMultistepStatus.Dispose()
                    UpdateStatus("Duplicate Accounts Found", "Red")
                    Exit Sub
                End If
                writeOutToLog("View returned unexpected results: " & checkfordups, False)
                Throw New ApplicationException("4:Unable to validate your chart of accounts.")
            End If

            UpdateStatus("Checking network connection...")
            Me.Refresh()
            Me.Cursor = Cursors.WaitCursor
            ' Any nonzero result from verifySQLConnection counts as a failed connection.
            If verifySQLConnection(strDestinationConnectionString) <> 0 Then
                UpdateStatus("Could not make a connection to the destination repository. Please contact support", "Red")
                lMultistepStatus.dgSteps.Rows.Clear()
                lMultistepStatus.Dispose()
                Me.Cursor = Cursors.Arrow
                Me.Refresh()
                Exit Sub
            End If

            writeOutToLog("User selected to push Peer Comparison data to: " & lblCloud.Text.ToString & ": " & lblServerType.Text.ToString)

            Me.Cursor = Cursors.WaitCursor

            ' Records company information for the active file in the destination first. Codes -99,
            ' -1 and -2 get a specific message; any other nonzero code returns with no status
            ' text.
            lTmp = Update_CompanyInformationinDestination(strDestinationConnectionString, "2", getActiveGuid(), "", 0, 1, Nothing)
            If lTmp <> 0 Then
                lMultistepStatus.Dispose()
                If lTmp = -99 Then
                    UpdateStatus("Error updating Compnay information", "Red")
                ElseIf lTmp = -1 Then
                    UpdateStatus("Unexpected result from FilesInUse", "Red")
                ElseIf lTmp = -2 Then
                    UpdateStatus("Invalid ModuleId Found", "Red")
                End If

                Exit Sub
            End If
            UpdateStatus("Validated the connection to the destination, extracting financials from QuickBooks..")


            Dim sdtTrailingMonth, EndDt, sdtCopy As Date

            Dim sdtCurr As Date
            Dim edtCurr As Date 'last day of the month for start date

            'Collecting and loading the GL needs first be done at the start month, last day of the month level.
            'This will priming your trailing calculation.  Therefore, we need to start your sdt at the last day of the previous 
            'month that starts your trailing 12 month period.
            'TrailingMonth is the real trailing monthyear for the full parm list, but is 13 months prior to the start_date 
            'because of the need to prime the data and due to the nature of the self-joining QB GL records in the GLG tbl.

            EndDt = CDate(dtto.Text.ToString)

            ' This first pass only builds the list of monthly extract steps, so the status window
            ' shows them all up front. The second loop below walks the same slices and updates the
            ' steps by the same labels.
            Dim bisComplete As Boolean = False
            sdtCopy = CDate(dtfrom.Text.ToString)
            While bisComplete = False
                '2.We must first create an acc list from the tmp tbl coa.  This coa will be the basis for all TB and GL mapping
                'We need to update the CompanyInformation to show a successful COA pull.  This ensures that the correct model is mapped to all transactions.
                '3.We must loop through all the months
                '       a. first blanking out the the month trans
                '       b. loading the month trans
                '       c. update the CompanyInformation to show a successful pull
                sdtCurr = DateAdd("d", -1, DateAdd("m", 1, DateSerial(Year(sdtCopy), Month(sdtCopy), 1)))
                ' Carries the to date out of this loop as the upper bound for the extract loop.
                sdtTrailingMonth = EndDt
                ' Example: from 15 March to 10 May gives three slices: 15 March to 31 March, 1
                ' April to 30 April, and 1 May to 10 May. Each slice ends at its month end except
                ' the last, which is cut at the to date.
                If (sdtCurr >= EndDt) Then
                    edtCurr = EndDt
                    bisComplete = True
                    lMultistepStatus.AddStep("Extract Quickbooks transactions - " & FormatDateTime(sdtCopy, DateFormat.ShortDate).ToString & " : " & FormatDateTime(edtCurr, DateFormat.ShortDate).ToString)
                Else
                    edtCurr = DateAdd("d", -1, DateAdd("m", 1, DateSerial(Year(sdtCopy), Month(sdtCopy), 1)))
                    lMultistepStatus.AddStep("Extract Quickbooks transactions - " & FormatDateTime(sdtCopy, DateFormat.ShortDate).ToString & " : " & FormatDateTime(edtCurr, DateFormat.ShortDate).ToString)
                    sdtCopy = DateAdd("d", 1, sdtCurr)

                End If


            End While

            lMultistepStatus.Show()
            ' Runs ahead of verifyMappingDataforMissingAccounts, which reads the destination
            ' ChartOfAccounts table for this file to find accounts lacking mappings.
            lTmp = UpdateDestinationdb(lMultistepStatus, "COA")


            If lTmp <> 0 Then
                UpdateStatus("Error Loading ChartofAccounts - Contact Support", "Red")
                lMultistepStatus.Dispose()
                Exit Sub
            Else

                If verifyMappingDataforMissingAccounts("COA^COA") <> 0 Then
                    UpdateStatus("Error Updating Mapping Data with new Accounts - Contact Support", "Red")
                    lMultistepStatus.Dispose()
                    Exit Sub
                End If

            End If


            If lTmp = 0 Then
                lMultistepStatus.UpdateStepstatus("Step 4", "Running...")

                ' Update_TrialBalance returns a Boolean, which arrives here as 0 for success and
                ' -1 for failure because True converts to -1 in Visual Basic.
                lTmp = UpdateDestinationdb(lMultistepStatus, "TB")

                If lTmp <> 0 Then
                    UpdateStatus("Error Loading Trial Balance - Contact Support", "Red")
                    lMultistepStatus.Dispose()
                    Exit Sub
                End If
                lMultistepStatus.UpdateStepstatus("Step 4", "Complete")
                lMultistepStatus.Refresh()

                ' Restarts from the from date. The first slice ends at that month's end, or at the
                ' to date if that comes sooner, which reproduces the labels the first loop added.
                sdtCopy = CDate(dtfrom.Text.ToString)
                sdtCurr = DateAdd("d", -1, DateAdd("m", 1, DateSerial(Year(sdtCopy), Month(sdtCopy), 1)))

                If sdtCurr < sdtTrailingMonth Then
                    edtCurr = sdtCurr
                Else
                    edtCurr = sdtTrailingMonth
                End If
                If lTmp = 0 Then
                    bisComplete = False
                    While bisComplete = False
                        lMultistepStatus.UpdateStepstatus("Extract Quickbooks transactions - " & FormatDateTime(sdtCopy, DateFormat.ShortDate).ToString & " : " & FormatDateTime(edtCurr, DateFormat.ShortDate).ToString, "Running...")

                        ' Errors inside the extract are logged there and not rethrown, so the
                        ' checks after this call are what stop the push.
                        ExtractDataFromQuickBooks(lMultistepStatus, sdtCopy, edtCurr)

                        If lMultistepStatus.getIsCanceled() Then
                            lMultistepStatus.Dispose()
                            UpdateStatus("Process Cancelled by user...")
                            Exit Sub
                        End If

                        ' Every extracted ledger row must carry an account list id; any row
                        ' without one aborts the whole push through the outer Catch.
                        If getDatabaseRecords("Select * from tblCurrentGLData where accountlistid = '' or accountlistid is null", My.Settings.dsTmpFile).Rows.Count > 0 Then
                            Throw New ApplicationException("Unable to validate your General Ledger.")
                        End If

                        lMultistepStatus.UpdateStepstatus("Extract Quickbooks transactions - " & FormatDateTime(sdtCopy, DateFormat.ShortDate).ToString & " : " & FormatDateTime(edtCurr, DateFormat.ShortDate).ToString, "Complete")
                        lMultistepStatus.Refresh()

                        writeOutToLog("Pushing data to repository for dates: " & sdtCopy & " to " & edtCurr)

                        ' Each slice is pushed right after its extract, so a failure in a later
                        ' month leaves the earlier months already loaded.
                        lTmp = UpdateDestinationdb(lMultistepStatus, "GLData", sdtCopy, edtCurr)


                        If lTmp <> 0 Then
                            ' Cleared on any ledger load failure, and set True only after the
                            ' final model check succeeds.
                            GlobalVars.okToRunTransformation = False
                            UpdateStatus("Error Loading General Ledger for " & FormatDateTime(sdtCopy, DateFormat.ShortDate).ToString & " : " & FormatDateTime(edtCurr, DateFormat.ShortDate).ToString & " - Contact Support", "Red")
                            lMultistepStatus.Dispose()
                            Exit Sub
                        End If
                        If lMultistepStatus.getIsCanceled() Then
                            lMultistepStatus.Dispose()
                            UpdateStatus("Process Cancelled by user...")
                            Exit Sub
                        End If

                        ' After the first slice, sdtCopy is always the first of a month, so adding
                        ' a month and subtracting a day gives that month's last day; the bound
                        ' check then trims the final slice to the to date.
                        sdtCopy = DateAdd("d", 1, edtCurr)
                        If sdtCopy > sdtTrailingMonth Then
                            bisComplete = True
                        Else
                            edtCurr = DateAdd("d", -1, DateAdd("m", 1, sdtCopy))

                            If edtCurr > sdtTrailingMonth Then
                                edtCurr = sdtTrailingMonth
                            End If
                        End If

                    End While
                End If
            Else
                lMultistepStatus.Dispose()
                Exit Sub
            End If

            lMultistepStatus.UpdateStepstatus("Finalizing Data", "Running...")

            ' An empty message means the model check passed; any returned text is shown to the
            ' user as the failure.
            Dim Errmessage As String = CYTEZAMgmt.checkForExistingModel(getActiveGuid, _strCYTEZARepositoryDsn, "COA", "QB", lMultistepStatus, "")
            If Errmessage <> "" Then
                lMultistepStatus.Close()
                lMultistepStatus.Dispose()
                UpdateStatus(Errmessage, "Red")
                Exit Sub
            Else

                lMultistepStatus.Close()
                lMultistepStatus.Dispose()
                Me.Cursor = Cursors.Arrow
                GlobalVars.okToRunTransformation = True
                UpdateStatus("The Data Successfully updated")
            End If
            Me.Cursor = Cursors.Arrow


        Catch ex As Exception
            writeOutToLog(ex, True, "Error pushing data to target location.")

            ' Cleared before closing the window, as importCOA also does on a showstopper.
            lMultistepStatus.bCheckForCloseMsg = False
            lMultistepStatus.Close()
            lMultistepStatus.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Pulls ledger transactions for one date slice into the temp GL table, then assigns account
    ''' ids to them. The ByRef parameter shadows the form's status window field, so progress goes to
    ''' the window the caller passes.
    ''' </summary>
    Private Sub ExtractDataFromQuickBooks(ByRef lMultistepStatus As frmMultiStepStatus, ByVal sdt As Date, ByVal edt As Date)

        Try
            Dim QBGL As QBGeneralLedger = New QBGeneralLedger(mQBFunctions, lMultistepStatus)

            Dim res As Boolean

            lMultistepStatus.lblDataType.Text = "Requesting " & MonthName(DatePart("m", sdt)) & " Quickbooks Transactions... "
            ' Resets the progress bar and the record counters to zero before each slice, so the
            ' previous month's counts do not carry over.
            lMultistepStatus.MyProgressBar.Minimum = 0
            lMultistepStatus.MyProgressBar.Maximum = 0
            lMultistepStatus.MyProgressBar.Value = 0
            lMultistepStatus.MyProgressBar.Step = 1
            lMultistepStatus.CurrentRecordNumber.Text = 0
            lMultistepStatus.lblMaximumRecord.Text = 0
            lMultistepStatus.lblMaximumRecord.Visible = True
            lMultistepStatus.lblOF.Visible = True
            lMultistepStatus.Refresh()

            QBGL.RefreshGeneralLedgerData(sdt, edt)

            ' On a cancel from either the ledger fetch or the status window, the temp GL table is
            ' emptied so no partial slice is left behind.
            If QBGL.getIsCanceled() = True Or lMultistepStatus.getIsCanceled() Then
                Dim strsql As String = "Delete from tblCurrentGLData"
                ExecuteSqlinTempDB(strsql, "default")
                QBGL.Dispose()
                Exit Sub
            Else
                ' A failed account id update is logged, and the method returns without raising
                ' anything to the caller.
                res = updateGLAcctIds()

                If res = False Then
                    writeOutToLog("Error Updating GL Account List Ids", True)
                    Exit Sub
                End If
            End If

            QBGL.Dispose()

        Catch ex As ApplicationException

            writeOutToLog(ex.Message.ToString, True, Warningtype.Warning)


        Catch ex As Exception
            writeOutToLog(ex.Message.ToString, True)

        End Try

    End Sub


    ''' <summary>
    ''' Dispatches one push by a case-insensitive type: COA, TB or GLDATA. Returns 0 on success, the
    ''' callee's nonzero code on its failure, -2 when the user cancelled and -1 on an exception. A
    ''' type matching no case leaves the Select and returns the Integer default 0. The Finally
    ''' resets the cursor on every path.
    ''' </summary>
    Public Function UpdateDestinationdb(ByRef lMultistepStatus As frmMultiStepStatus, ByVal pushtype As String, Optional ByVal sdt As Date = Nothing, Optional ByVal edt As Date = Nothing) As Integer
        Dim sqllocThere, sqlThere As String
        sqllocThere = ""
        sqlThere = ""
        Try

            Me.Cursor = Cursors.WaitCursor

            Select Case UCase(pushtype)
                Case "COA"
                    Me.Cursor = Cursors.WaitCursor
                    lMultistepStatus.UpdateStepstatus("Step 3 - Pushing data", "Running...")
                    lMultistepStatus.Refresh()

                    Dim iRes As Integer = 0

                    ' A nonzero code from the account push is passed straight back to the caller,
                    ' which treats any nonzero value as a failed chart-of-accounts load.
                    iRes = modSQLFunctions.Update_UsersCOA(lPartnerSettings, lMultistepStatus)
                    If iRes <> 0 Then
                        Return iRes
                    End If

                    If lMultistepStatus.getIsCanceled() Then
                        lMultistepStatus.Dispose()
                        UpdateStatus("Process Cancelled by user...")
                        Return -2
                    End If
                    lMultistepStatus.UpdateStepstatus("Step 3 - Pushing data", "Complete")
                    lMultistepStatus.Refresh()

                    If iRes = 0 Then
                        Return 0
                    Else
                        Return -3
                    End If

                Case "TB"

                    Return Update_TrialBalance()

                Case "GLDATA"
                    Dim iRes As Integer = 0

                    ' sdt and edt bound the slice the caller has just extracted.
                    iRes = modSQLFunctions.Update_GeneralLedger(lPartnerSettings, "QBD", sdt, edt)

                    If iRes <> 0 Then
                        Return iRes
                    End If

                    If lMultistepStatus.getIsCanceled() Then
                        lMultistepStatus.Dispose()
                        UpdateStatus("Process Cancelled by user...")
                        Return -2
                    End If

                    Return iRes
            End Select

        Catch ex As Exception
            writeOutToLog(ex, True, sqllocThere & sqlThere)
            Return -1

        Finally
            Me.Cursor = Cursors.Arrow
        End Try

    End Function

    ''' <summary>
    ''' Replaces this file's trial balance in the destination with the temp table and verifies the
    ''' load; True means failure and False means success. The row count and balance sum are taken
    ''' from the temp table first. After the delete and the bulk copy, the destination rows stamped
    ''' with this run's timestamp must match both, for example 120 rows summing to 0 on each side;
    ''' otherwise the mismatch is logged and True is returned.
    ''' </summary>
    Public Function Update_TrialBalance() As Boolean
        Dim sqllocThere As String = ""
        Dim actualData As DataTable
        Dim sqllocThere2 As String = ""
        ' A single timestamp is written into Balance_asofDate and LastUpdated and used again in
        ' the verification query, so the check counts only the rows from this load.
        Dim strUpdate As Date = Now
        Dim strTBSelect As String = "Select '" & getActiveGuid() & "' as ActiveFileGuid,
                            AccountListId,
                                         AccountName, '" & strUpdate & "' as Balance_asofDate, 
                                         Balance, '" & strUpdate & "' as LastUpdated
                                 From tblTrialBalance"

        Dim strSumSelect As String = "Select sum(balance) as balanceTot , count(*) as cnt  from tblTrialBalance "

        Dim dtcheckresults As DataTable
        Dim checksum As Double = 0
        Dim checkcnt As Integer = 0
        Try


            dtcheckresults = getDatabaseRecords(strSumSelect, My.Settings.dsTmpFile)
            If dtcheckresults.Rows.Count <> 0 Then
                checksum = dtcheckresults.Rows(0)("balanceTot")
                checkcnt = dtcheckresults.Rows(0)("cnt")
            Else
                Return True

            End If


            actualData = getDatabaseRecords(strTBSelect, My.Settings.dsTmpFile)
            ' An empty temp table gets one fresh fetch from QuickBooks before the push.
            If actualData.Rows.Count = 0 Then
                Dim QBCOA As QBAccountFormat

                QBCOA = New QBAccountFormat(mQBFunctions, lMultistepStatus)

                QBCOA.FetchTrialBalanceData()
                actualData = getDatabaseRecords(strTBSelect, My.Settings.dsTmpFile)
            End If

            sqllocThere = "Delete from Sql Trial Balance"
            Dim sqlConn As SqlConnection = New SqlConnection(strDestinationConnectionString)
            Dim sqlComm As SqlCommand = sqlConn.CreateCommand()
            ' Deletes every existing row for the active file, so reloading the same file replaces
            ' its trial balance rather than adding to it.
            sqllocThere2 = "Delete From TrialBalance Where ActiveFileGUID = @ActiveFileGUID "
            sqlComm.CommandText = sqllocThere2
            sqlComm.Parameters.AddWithValue("@ActiveFileGUID", If(getActiveGuid(), ""))
            sqlConn.Open()
            Cursor = Cursors.WaitCursor
            Dim myDataReader As SqlDataReader = sqlComm.ExecuteReader()
            sqlConn.Close()
            sqlConn.Dispose()

            sqllocThere = "Loading to SQL Trial Balance"
            Dim sqlres As Boolean = ImportBulkCopy(strDestinationConnectionString, "TrialBalance", actualData)

            Dim checkResult As DataTable
            If sqlres = True Then
                Dim strcheckTB As String = "Select count(*) as scnt, sum(balance) as sbalance from TrialBalance where ActiveFileGuid = '" & getActiveGuid() & "' and Balance_asofDate = '" & strUpdate & "'"

                checkResult = getDatabaseRecordsSQL(strDestinationConnectionString, strcheckTB)
                ' Both values must match exactly; the sums are compared as Doubles with no
                ' tolerance.
                If checkResult.Rows(0)("scnt") <> checkcnt Or checkResult.Rows(0)("sbalance") <> checksum Then
                    writeOutToLog("Trial balance Load Error : Vista Count = " & checkcnt & " SQL Count = " & checkResult.Rows(0)("sCnt"))
                    writeOutToLog("Trial balance Load Error : Vista Balance = " & checksum & " SQL Balance = " & checkResult.Rows(0)("sbalance"))
                    Return True
                Else
                    Return False
                End If

            Else
                Return True
            End If

        Catch ex As Exception
            writeOutToLog(ex, True, sqllocThere)
            Return True

        Finally
            Me.Cursor = Cursors.Arrow
        End Try
    End Function

    ''' <summary>
    ''' Copies the temp StandardCOAModels rows into the destination table after deleting all of that
    ''' table's rows, with no filter by file. Each row gets its own connection and a parameterized
    ''' insert. Returns False on success and True on failure or cancel; on a cancel it also sets the
    ''' form's IsCanceled flag. It reports into the form's status window field, so that window must
    ''' not be disposed.
    ''' </summary>
    Public Function Update_StandardCOAModels() As Boolean
        Dim sqllocThere As String = ""
        Dim strsql As String = ""
        Dim actualData As DataTable
        Dim sqlRow As DataRow
        Try

            lMultistepStatus.MyProgressBar.Minimum = 0
            lMultistepStatus.lblDataType.Text = "Updating standard COA models..."
            lMultistepStatus.Refresh()
            Dim curRecnum As Integer = 0

            Dim sqlConn As SqlConnection = New SqlConnection(strDestinationConnectionString)
            Dim sqlComm As SqlCommand = sqlConn.CreateCommand()
            sqllocThere = "Delete from StandardCOAModels"
            sqlComm.CommandText = sqllocThere
            sqlConn.Open()
            Cursor = Cursors.WaitCursor
            Dim myDataReader As SqlDataReader = sqlComm.ExecuteReader()
            sqlConn.Close()
            sqlConn.Dispose()

            sqllocThere = "Select * From StandardCOAModels"
            actualData = getDatabaseRecords(sqllocThere, My.Settings.dsTmpFile)
            lMultistepStatus.MyProgressBar.Maximum = actualData.Rows.Count()
            lMultistepStatus.lblMaximumRecord.Text = actualData.Rows.Count()
            ' Starts the bar at 1 when there are rows; each insert then advances it by one step.
            lMultistepStatus.MyProgressBar.Value = If(actualData.Rows.Count > 0, 1, 0)
            lMultistepStatus.Refresh()
            For Each sqlRow In actualData.Rows

                sqllocThere = "INSERT INTO [dbo].[StandardCOAModels]   ([ModelId],[ModelName])"
                strsql = " values (@ModelId, @ModelName)"



                Dim myConn As SqlConnection = New SqlConnection(strDestinationConnectionString)
                sqlComm = myConn.CreateCommand()
                sqllocThere &= strsql
                sqlComm.CommandText = sqllocThere
                sqlComm.Parameters.AddWithValue("@ModelId", sqlRow("ModelId"))
                sqlComm.Parameters.AddWithValue("@ModelName", sqlRow("ModelName").ToString)
                myConn.Open()

                myDataReader = sqlComm.ExecuteReader()
                myConn.Close()
                myConn.Dispose()

                curRecnum = curRecnum + 1
                lMultistepStatus.MyProgressBar.PerformStep()
                lMultistepStatus.CurrentRecordNumber.Text = curRecnum
                lMultistepStatus.Refresh()
                ' Lets the status window process a click on its cancel button between inserts.
                Application.DoEvents()
                If lMultistepStatus.getIsCanceled = True Then
                    Me.setIsCanceled(True)
                    Return True
                End If

            Next

            Return False

        Catch ex As Exception
            writeOutToLog(ex, True, sqllocThere & strsql)
            Return True

        Finally
            Me.Cursor = Cursors.Arrow
        End Try

    End Function

    ''' <summary>
    ''' An empty color resets the text to black, and any other name goes through getColor. The time
    ''' label records when the status last changed.
    ''' </summary>
    Public Sub UpdateStatus(ByVal strNewStatus As String, Optional ByVal strcolor As String = "")
        If strcolor = "" Then
            statusbar.ForeColor = System.Drawing.Color.Black
        Else
            statusbar.ForeColor = getColor(strcolor)
        End If


        statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub


    ''' <summary>
    ''' Disposes the status window, ends the QuickBooks session and closes the form; the Closing
    ''' handler calls closeQBFileSession a second time during Close.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        lMultistepStatus.Dispose()
        closeQBFileSession()
        Me.Close()
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the options dialog modally with the current partner settings and disposes it
    ''' afterward.
    ''' </summary>
    Private Sub btnOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim ofrmOptions As FrmOptions = New FrmOptions(lPartnerSettings)
        ofrmOptions.ShowDialog()
        ofrmOptions.Dispose()
    End Sub

    ''' <summary>
    ''' Returns True at the first failed check of the temp account table, after a warning dialog
    ''' that lists the offending account names. The checks run in this order: no accounts at all,
    ''' names containing "- OTHER" in any case, descriptions of exactly two single quotes, and
    ''' descriptions of exactly one single quote. An exception also returns True, so a check that
    ''' cannot run blocks the import as well.
    ''' </summary>
    Public Function bisShowstopper() As Boolean
        Try


            Dim dtCheckQF As DataTable = getDatabaseRecords("Select * from tblAccounts", My.Settings.dsTmpFile)
            If dtCheckQF.Rows.Count = 0 Then
                Dim warnMessage As ErrorMessage
                warnMessage = New ErrorMessage
                warnMessage.Text = "Warning Message"
                warnMessage.imgErrortype.Image = My.Resources.imgWarning
                warnMessage.lblHeader.Text = "No Account records were Extracted"
                warnMessage.Label2.Text = ""
                warnMessage.txtErrorMessage.Text = "No Account records were Extracted from the attached QuickBooks File - This Product is unable to continue"

                warnMessage.ShowDialog()

                warnMessage.Dispose()
                Return True
            End If

            ' Upper-casing the name makes the match case-insensitive, so "Expense - Other" and
            ' "expense - other" both hit.
            dtCheckQF = getDatabaseRecords("select * from tblaccounts where upper(accountName) like '%- OTHER%'", My.Settings.dsTmpFile)
            If dtCheckQF.Rows.Count > 0 Then
                Dim msg As String = ""
                For Each dr As DataRow In dtCheckQF.Rows
                    msg &= dr("accountname").ToString & vbNewLine
                Next


                Dim warnMessage As ErrorMessage
                warnMessage = New ErrorMessage
                warnMessage.Text = "Warning Message"
                warnMessage.imgErrortype.Image = My.Resources.imgWarning
                warnMessage.lblHeader.Text = "Account Name Issue"
                warnMessage.Label2.Text = ""
                warnMessage.txtErrorMessage.Text = "This Product does not support Accounts that contain: '- Other' in the Account name. Please Update the following Account Names in your Quickbooks File  " & vbNewLine & vbNewLine & msg

                warnMessage.ShowDialog()

                warnMessage.Dispose()
                Return True
            End If

            ' In SQL each doubled quote inside a literal stands for one quote, so this literal
            ' compares against a two-character value of two single quotes, and the one below
            ' compares against a single quote.
            dtCheckQF = getDatabaseRecords("select * from tblaccounts where descr = ''''''", My.Settings.dsTmpFile)
            If dtCheckQF.Rows.Count > 0 Then
                Dim msg As String = ""
                For Each dr As DataRow In dtCheckQF.Rows
                    msg &= dr("accountname").ToString & vbNewLine
                Next


                Dim warnMessage As ErrorMessage
                warnMessage = New ErrorMessage
                warnMessage.Text = "Warning Message"
                warnMessage.imgErrortype.Image = My.Resources.imgWarning
                warnMessage.lblHeader.Text = "Account Description Issue"
                warnMessage.Label2.Text = ""
                warnMessage.txtErrorMessage.Text = "This Product does not support Account Descriptions that are only '' (Two Single Quotes). Please Update the following Account Names in your Quickbooks File  " & vbNewLine & vbNewLine & msg

                warnMessage.ShowDialog()

                warnMessage.Dispose()
                Return True
            End If

            dtCheckQF = getDatabaseRecords("select * from tblaccounts where descr = ''''", My.Settings.dsTmpFile)
            If dtCheckQF.Rows.Count > 0 Then
                Dim msg As String = ""
                For Each dr As DataRow In dtCheckQF.Rows
                    msg &= dr("accountname").ToString & vbNewLine
                Next


                Dim warnMessage As ErrorMessage
                warnMessage = New ErrorMessage
                warnMessage.Text = "Warning Message"
                warnMessage.imgErrortype.Image = My.Resources.imgWarning
                warnMessage.lblHeader.Text = "Account Description Issue"
                warnMessage.Label2.Text = ""
                warnMessage.txtErrorMessage.Text = "This Product does not support Account Descriptions that are only a single quote. Please Update the following Account Names in your Quickbooks File  " & vbNewLine & vbNewLine & msg

                warnMessage.ShowDialog()

                warnMessage.Dispose()
                Return True
            End If


            Return False
        Catch ex As Exception
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Returns False without touching QBfm when QuickBooks is not running. Otherwise it replaces
    ''' QBfm with a new instance, opens it, and disposes it in the Finally whether or not opening
    ''' worked. The result is True unless opening threw, in which case a help dialog is shown and
    ''' the error logged. The return type is undeclared, so the result is an Object holding a
    ''' Boolean.
    ''' </summary>
    Private Function InitializeQuickBooks()
        writeOutToLog("Verify QB is Running")

        Dim booQBRunning As Boolean = True

        If isQBRunning() = False Then
            writeOutToLog("Verified: NOT Running")

            Return False
        Else
            writeOutToLog("Verified: QB is Running")
        End If

        Try
            QBfm = New QBFileManagement

            QBfm.OpenQB_and_SetProperties()

        Catch errorException As Exception
            booQBRunning = False
            Dim frmHelp As frmHelp = New frmHelp
            frmHelp.SetHelpfield("pcInitializeQB")
            frmHelp.ShowDialog()
            frmHelp.Dispose()

            writeOutToLog(errorException, False, "Envir: Sorry unable to get the Quickbooks preferences." & errorException.Message)
        Finally
            QBfm.Dispose()
        End Try

        Return booQBRunning

    End Function
    ''' <summary>
    ''' Clears the global company GUID on every call. Only when a session object was set does it end
    ''' the session, close the connection and dispose QBfm. Errors are logged and swallowed, so a
    ''' form close does not fail here.
    ''' </summary>
    Private Sub closeQBFileSession()
        Try
            GlobalVars.strGuidForCompanyFile = ""
            'closing QB File session
            If Not mQBSession Is Nothing Then
                mQBSession.EndSession()
                mQBSession.CloseConnection()
                QBfm.Dispose()
            End If

        Catch ex As Exception
            writeOutToLog(ex, False, "Issue Closing QB File")
        End Try


    End Sub


    ''' <summary>
    ''' Ends the QuickBooks session whichever way the form is closed, including the Close calls made
    ''' inside the constructor.
    ''' </summary>
    Private Sub frmPeerComparison_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        closeQBFileSession()


    End Sub
    ''' <summary>
    ''' Refreshes the account list from QuickBooks, rebuilds the temp account table and runs
    ''' bisShowstopper; it returns True only when all of these succeed. On a showstopper it closes
    ''' and disposes the passed status window, clears the status text and sets isShowstopper. On an
    ''' exception it logs and returns False. The parameters arrive as Object and are cast, so an
    ''' argument of another type fails the cast and lands in the Catch.
    ''' </summary>
    Private Function importCOA(mQBFunctions As Object, lMultistepStatus As Object) As Boolean
        Try
            isShowstopper = False

            Dim msqbf As QBFunctions = mQBFunctions

            Dim mlms As frmMultiStepStatus = lMultistepStatus

            'GetQBaccounts (ascending order by account number)
            Dim QBAM As New QBAccountManagement(msqbf, mlms)

            lMultistepStatus = mlms
            mQBFunctions = msqbf

            QBAM.UpdateListofAccounts()
            ' Runs after the account list refresh and before bisShowstopper, which reads
            ' tblAccounts from the temp store.
            updateTmpTblAccounts("")
            lMultistepStatus.UpdateStepstatus("Verifying QB COA")

            lMultistepStatus.Refresh()

            '== This function checks for Show Stoppers:
            '-- there are no accounts returned
            If bisShowstopper() = True Then
                lMultistepStatus.bCheckForCloseMsg = False
                lMultistepStatus.Close()
                lMultistepStatus.Dispose()


                UpdateStatus("")

                isShowstopper = True

                Return False
            End If

            Return True


        Catch ex As Exception
            writeOutToLog(ex, True)
            Return False

        End Try
    End Function
    ''' <summary>
    ''' Adds placeholder mapping rows, with standard key '0', for chart-of-accounts entries of the
    ''' open file that have none. Returns 0 on success, including when nothing is missing or no
    ''' model exists for strsourcename, and -1 after logging an exception; the push handler treats
    ''' any nonzero value as failure.
    ''' </summary>
    Private Function verifyMappingDataforMissingAccounts(ByVal strsourcename As String) As Integer


        Dim strsql As String


        Try


            ' The join ignores sourcename, so a mapping under any source name counts as
            ' present. The chart of accounts is in GLX, the mapping in the CYTEZA repository:
            ' accounts with rows there are skipped below.
            strsql = "Select md.modelname, coa.ActiveFileGUID, coa.accountlistid from ChartOfAccounts coa 
                        Left Join mappingdata md on (md.Sourcepk = coa.ActiveFileGUID) And md.rowpk =  coa.AccountListID
                        where coa.ActiveFileGUID = '" & lblQBGuid.Text & "' and md.modelname is null"

            Dim dtResults As DataTable = getDatabaseRecordsSQL(strDestinationConnectionString, strsql)
            ' Holds every row key already mapped for this file in the CYTEZA repository, under any
            ' source name; accounts in this list are skipped in the insert loop.
            Dim lstMapped As List(Of String) = getParameterizedRecordsSQL(_strCYTEZARepositoryDsn, "select distinct rowpk from mappingdata where sourcepk = @SourcePk",
                New List(Of SqlClient.SqlParameter) From {New SqlClient.SqlParameter("@SourcePk", lblQBGuid.Text)}).Rows.Cast(Of DataRow).Select(Function(r) r("rowpk").ToString).ToList


            If dtResults.Rows.Count > 0 Then
                'we need to update the mapping data with this data.
                strsql = "select distinct modelname, modelversion from mappingdata where sourcepk = '" & lblQBGuid.Text & "' and sourcename = '" & strsourcename & "'"
                Dim dtModelresults As DataTable = getDatabaseRecordsSQL(_strCYTEZARepositoryDsn, strsql)
                Dim strmodelname, strmodelVersion As String

                If dtModelresults.Rows.Count > 0 Then
                    For Each drModels As DataRow In dtModelresults.Rows
                        strmodelname = drModels("modelname").ToString()
                        strmodelVersion = drModels("modelversion").ToString()

                        ' Each missing account gets one row per model and version. Example: two
                        ' model versions and three unmapped accounts, one of which already appears
                        ' in lstMapped, give four inserts.
                        For Each drresults As DataRow In dtResults.Rows
                            If lstMapped.Contains(drresults("accountlistid").ToString) Then Continue For
                            Dim pParms As List(Of SqlClient.SqlParameter) = New List(Of SqlClient.SqlParameter)
                            pParms.Add(New SqlClient.SqlParameter("@ModelName", strmodelname))
                            pParms.Add(New SqlClient.SqlParameter("@ModelVersion", strmodelVersion))
                            pParms.Add(New SqlClient.SqlParameter("@SourceName", strsourcename))
                            pParms.Add(New SqlClient.SqlParameter("@SourcePk", lblQBGuid.Text))
                            pParms.Add(New SqlClient.SqlParameter("@RowPk", drresults("accountlistid").ToString))

                            ExecuteNonQuery(_strCYTEZARepositoryDsn, "insert into mappingdata(modelname, modelversion, sourcename, sourcepk,standardpk,rowpk) 
                                        values(@ModelName, @ModelVersion, @SourceName, @SourcePk, '0', @RowPk)", pParms)
                        Next

                    Next

                End If
            End If

            Return 0


        Catch ex As Exception
            writeOutToLog(ex, True)
            Return -1

        End Try


    End Function


End Class
