' Handles the main form's licence, activation and company actions. Menu clicks open modal dialogs
' such as licence maintenance, activation, partner activations, SQL servers and transfer, and
' dispose them after they close; some then refresh the licence cache through
' refreshToolkitLicenses. Activation and the update button write company data into the CYTEZA
' repository, after which updateCompanyList reloads cboCompanies and ShowUnmappedCount redraws the
' unmapped-account indicator. The mapping-statistics and licences tabs each build a role-based
' authorization filter, query a repository or the licence server, and fill a grid while a
' frmStatus window shows. Shared state includes lPartnerSettings, iCustId, iConsultantId,
' isTrialMode and GlobalVars flags, and updateCompanyList sets the iConsultantId that
' ShowUnmappedCount and the tab handlers read.
Imports System.IO
Imports System.Reflection
Imports Intuit.Ipp.Exception
Imports VB = Microsoft.VisualBasic
Partial Public Class MyMainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clicking with Ctrl+Shift held asks for a password. The matching value runs licence
    ''' maintenance and restarts the application when GlobalVars.restartMe is set afterwards. A
    ''' wrong password reports the error and exits before the Shift toggle below. The matching value
    ''' falls through, and because Shift is still held it also toggles the GUID text box.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs)

        'Are we okay to debug ourselves
        If My.Computer.Keyboard.CtrlKeyDown And My.Computer.Keyboard.ShiftKeyDown Then
            ' The dialog is modal, so strpwrd is read only once the user has closed it.
            Dim frm As frmPassword = New frmPassword
            frm.ShowDialog()
            Dim ReturnValue As String = frm.strpwrd
            frm.Dispose()

            'Lets see if we should open up License Maintenance
            If ReturnValue = "MAINTENANCE_PASSWORD_PLACEHOLDER" Then

                ' Passing Nothing for sender and e calls the menu handler directly;
                ' GlobalVars.restartMe is checked after it returns.
                UpdateLicenseToolStripMenuItem_Click(Nothing, Nothing)

                If GlobalVars.restartMe Then
                    ' DoEvents lets pending messages be processed, then Restart starts a new
                    ' instance; ExitThread and Environment.Exit(0) end this process outright, so
                    ' nothing after this block runs.
                    Application.DoEvents()
                    Application.Restart()
                    Application.ExitThread()
                    System.Environment.Exit(0)
                End If

            Else
                UpdateStatus("Invalid Password entered", "Red")
                Exit Sub
            End If
        End If

        ' With Shift held, each click flips txtGuidForCompanyFile between visible and hidden. This
        ' also happens after a valid Ctrl+Shift password.
        If My.Computer.Keyboard.ShiftKeyDown Then
            If (Me.txtGuidForCompanyFile.Visible = True) Then
                Me.txtGuidForCompanyFile.Visible = False
            Else
                Me.txtGuidForCompanyFile.Visible = True
            End If
        End If
        ' Re-posts the status bar's own text with an empty colour argument, so only the colour
        ' changes.
        UpdateStatus(statusbar.Text, "")
    End Sub

    ''' <summary>
    ''' Shows the release notes for the current partner settings with chkShow hidden, and disposes
    ''' the dialog once it closes.
    ''' </summary>
    Private Sub ReleaseNotesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReleaseNotesToolStripMenuItem.Click
        Dim frmReleaseNote As New frmReleaseNote(lPartnerSettings)
        frmReleaseNote.chkShow.Visible = False
        frmReleaseNote.ShowDialog()
        frmReleaseNote.Dispose()

    End Sub

    ''' <summary>
    ''' Opens the same licence maintenance dialog as LicensesToolStripMenuItem_Click but does not
    ''' refresh the licence cache afterwards.
    ''' </summary>
    Private Sub CustomerLicensesToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim frm As New frmLicenseMaint()
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub mnuPartner_Click(sender As Object, e As EventArgs) Handles mnuPartner.Click
    End Sub

    Private Sub LicensesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LicensesToolStripMenuItem.Click
        Dim frm As New frmLicenseMaint()
        frm.ShowDialog()
        frm.Dispose()

        ' The cache is refreshed only after the modal dialog closes, so changes made in it are
        ' picked up.
        refreshToolkitLicenses()
    End Sub

    ''' <summary>
    ''' Shows frmActivation preloaded with the current customer id. A "Pending" guid stops with a
    ''' message. A successful activation clears trial mode and, for non-zero modules, writes the
    ''' company to the CYTEZA repository. Licences are then refreshed; module "0" opens CYTEZA and
    ''' ends the application, while any other outcome reloads the company list.
    ''' </summary>
    Private Sub NewActivationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewActivationToolStripMenuItem.Click

        '===========================================================
        'This module is used to active a person whether they are a 
        'ElveNix Partner or Elvenix Cloud Customer. It also
        'is used to activate a Customer to use CYTEZA
        '===========================================================
        Dim strModuleId As String = ""
        Dim strcustomerid As String = ""
        Dim strError As String = ""

        ' isExistingInstall is set to 1 before the dialog opens and is not reset here, even if
        ' activation fails.
        GlobalVars.isExistingInstall = 1
        Try

            Dim clsActivation As New frmActivation(lPartnerSettings)
            clsActivation.Customerid = License.GetCustomerId()
            ' The import button is hidden for activations started from this menu.
            clsActivation.BtnImport.Visible = False

            clsActivation.ShowDialog()

            ' The Pending check runs before ActivationOK is read, and its exit skips the Dispose
            ' and licence refresh below.
            If clsActivation.ActlicGuid = "Pending" Then
                UpdateStatus("This Activation Code must be used when building a new model", "Red")
                Exit Sub
            End If

            If clsActivation.ActivationOK Then
                ' PCCompanyInfo carries the report basis, licence guid and company name from the
                ' dialog into UpdateCompanyInformationinDestination.
                Dim objCRFileInfo = New PCCompanyInfo
                objCRFileInfo.ReportBasis = clsActivation.ActRptBasis
                objCRFileInfo.ActiveFileGUID = clsActivation.ActlicGuid
                objCRFileInfo.CompanyName = clsActivation.ActLicName
                ' isTrialMode is read again by OpenCyteza when it decides whether to auto-load a
                ' cloud model.
                isTrialMode = 0
                Me.lblTrial.Visible = False

                ' strModuleId stays "" when activation fails, so the module-0 branch below is
                ' skipped and the company list is still reloaded.
                strModuleId = clsActivation.Actmoduleid
                strcustomerid = clsActivation.Customerid

                ' Only non-zero modules record the company in the CYTEZA repository. A failure there
                ' exits before the form is disposed and before the licence cache is refreshed.
                If strModuleId <> "0" Then
                    strError = UpdateCompanyInformationinDestination(lPartnerSettings.cytezaRepositoryConnectionString, objCRFileInfo, strModuleId, strcustomerid, iPartnerId)
                    If strError <> "" Then
                        UpdateStatus(strError, "RED")
                        Exit Sub
                    End If
                End If
            Else
                UpdateStatus("Unable to Register Activation Code at this time.", "Red")
            End If
            clsActivation.Dispose()

            refreshToolkitLicenses()

            ' Module 0 is the module OpenCyteza logs access for, so activating it opens CYTEZA straight
            ' away. End then shuts the whole application once that dialog closes, and the company
            ' list below is never refreshed.
            If strModuleId = "0" Then
                OpenCyteza()
                End
            End If
            updateCompanyList(iCustId, cboGuidType.SelectedValue)
            Return
        Catch ex As Exception
            ' Only a fixed message and the current time are logged; the exception itself is not
            ' passed on.
            writeOutToLog("Error Trying to Activate User.... " & DateAndTime.Now, False)
        End Try
    End Sub


    Private Sub IssuePartnerActivationsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles IssuePartnerActivationsToolStripMenuItem.Click
        Dim frm As New frmIssuePartnerActivations
        frm.ShowDialog()
        frm.Dispose()
    End Sub
    Private Sub refreshToolkitLicenses()

        ' The wait cursor covers the RefreshLicenseCache call, which receives the
        ' internet-availability flag and this machine's GUID.
        Me.Cursor = Cursors.WaitCursor
        License.RefreshLicenseCache(GlobalVars.isInternetValid, License.MachineGUID)
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub ManageServersToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ManageServersToolStripMenuItem1.Click
        Dim frm As New frmSQLServers(0)
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub ActivationsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ActivationsToolStripMenuItem.Click
        ' Partner maintenance receives the partner settings and the current customer id.
        Dim frm As New frmPartnerMaint(lPartnerSettings, iCustId)
        frm.ShowDialog()
        frm.Dispose()

    End Sub

    Private Sub TransferLicenseToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim frm As New frmLicenseTransfer
        frm.ShowDialog()
        ' When the transfer dialog reports btransferred, Application.Exit asks all forms to close
        ' and returns, so Dispose below still runs.
        If frm.btransferred Then
            Application.Exit()
        End If
        frm.Dispose()

    End Sub

    ''' <summary>
    ''' Rotates the log by month. If the log was last written in another month, it is renamed with
    ''' that month's number. Example: last written in March and run in April gives
    ''' ObraLio_3.log, replacing any _3 file left from an earlier year.
    ''' </summary>
    Private Sub checkforoutdatelogfile()
        Dim LogTime As String = ""
        Dim logName As String
        ' Month gives 1 to 12, and the result is stored as text. For example, a log last written
        ' in March gives "3", which is compared as a string with the current month's ToString.
        LogTime = VB.DateAndTime.Month(IO.File.GetLastWriteTime(My.Settings.BIGLogLocation + "\ObraLio.log"))
        Try
            If LogTime <> VB.DateAndTime.Month(Now).ToString Then
                ' The existence check guards the move, because the month comparison alone does not
                ' show that the log is there.
                If My.Computer.FileSystem.FileExists(My.Settings.BIGLogLocation + "\ObraLio.log") Then
                    logName = My.Settings.BIGLogLocation + "\ObraLio_" + LogTime + ".log"
                    ' Any earlier ObraLio_<month>.log is deleted first, because MoveFile without
                    ' the overwrite flag fails when the target already exists.
                    If My.Computer.FileSystem.FileExists(logName) Then
                        My.Computer.FileSystem.DeleteFile(logName)
                    End If

                    My.Computer.FileSystem.MoveFile(My.Settings.BIGLogLocation + "\ObraLio.log", logName)

                End If
            End If
        Catch ex As Exception
            writeOutToLog("Error Trying to backup And create Log file.... " & DateAndTime.Now, False)
        End Try

    End Sub

    Private Sub cmdOpenCyteza_Click(sender As Object, e As EventArgs) Handles btnOpenCyteza.Click
        OpenCyteza()
    End Sub

    ''' <summary>
    ''' Logs module 0 access, builds frmCYTEZA with no QuickBooks data object and the repository
    ''' connection strings, and optionally locks it down for an outdated version. It then runs a
    ''' menu action on the hidden form before showing it modally, and afterwards refreshes the main
    ''' form's company data unless the setup is CYTEZA-only.
    ''' </summary>
    Private Sub OpenCyteza(Optional isVersionOk As Boolean = True)


        Try
            '===========================================================
            'This module is used to active Cyteza 
            'it will first pass Log the customerid before executing
            '===========================================================


            Dim clsCytezaForm As frmCYTEZA

            ' Module 0 access is recorded against the customer before the CYTEZA form opens.
            License.CaptureModuleAccess("0", License.GetCustomerName(), lPartnerSettings.errRepositoryConnectionString)
            Dim fqbdata As QBFunctions = Nothing
            ' fqbdata is Nothing, so frmCYTEZA is constructed without a QBFunctions instance.
            clsCytezaForm = New frmCYTEZA(fqbdata, True, "licensed", strahadatabase, My.Settings.DevMachine, iPartnerId, lPartnerSettings.glxRepositoryConnectionString, lPartnerSettings.cytezaRepositoryConnectionString)
            ' The form is kept hidden while the menu handlers below run on it, and ShowDialog
            ' displays it afterwards.
            clsCytezaForm.Hide()
            ' An outdated version still opens CYTEZA, but with model opening, editing, and the rollup
            ' and source pickers disabled.
            If Not isVersionOk Then
                clsCytezaForm.mnuOpenExistingModelFromCloud.Enabled = False
                clsCytezaForm.mnuCytezaToolStripMenuItem.Enabled = False
                clsCytezaForm.EditToolStripMenuItem.Enabled = False
                clsCytezaForm.cboRollupDef.Enabled = False
                clsCytezaForm.cboSource.Enabled = False
                MsgBox("Your partner has determined you need to update to a new version before you can use this again ")
            End If
            ' Partners go to NewModelToolStripMenuItem_Click. Non-partners auto-load a cloud model
            ' only when cytezaAutoLoadModel is set; otherwise the form opens with no action run.
            If Not License.isPartner(License.MachineGUID) And Not isTrialMode Then
                If lPartnerSettings.cytezaAutoLoadModel Then
                    clsCytezaForm.OpenExistingModelFromCloudToolStripMenuItem_Click(Nothing, Nothing)
                End If
            Else
                clsCytezaForm.NewModelToolStripMenuItem_Click(Nothing, Nothing)

            End If
            ' ShowDialog blocks until the user closes CYTEZA, so everything below runs only after
            ' that.
            clsCytezaForm.ShowDialog()
            clsCytezaForm.Dispose()
            ' The company list and unmapped count exist only outside CYTEZA-only setups, so they are
            ' refreshed after the dialog closes only there.
            If lPartnerSettings.CYTEZAOnly = 0 Then
                Call UpdateCompanyList(iCustId, cboGuidType.SelectedValue)
                ShowUnmappedCount()
            End If
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in OpenCYTEZA")
        End Try


    End Sub

    ''' <summary>
    ''' Looks up the selected company's guidtype in the CYTEZA repository and opens the matching
    ''' upload or sync form, logging module access first: U logs module 16, Q 15, F 2 and P 22. The
    ''' mapping transformation then runs for the same company only if okToRunTransformation is True
    ''' after the form closes.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles btnUpdate.Click
        'Update with QB Data
        Dim strActiveFileGuid As String
        Dim strsqlstatement As String = ""
        Dim dtTable As DataTable
        Dim strguidType As String = ""
        Dim strcompanyname As String
        Dim strDatabase As String


        strActiveFileGuid = cboCompanies.SelectedValue
        Try

            ' Single quotes in the guid are doubled before it is placed in the SQL text. For
            ' example, ab'c becomes 'ab''c'.
            strsqlstatement = "Select guidtype from company where activefileguid = '" & Replace(Trim(strActiveFileGuid), "'", "''") & "'"
            dtTable = getDatabaseRecordsSQL(lPartnerSettings.cytezaRepositoryConnectionString, strsqlstatement)
            ' Any row count other than one leaves strguidType empty, and that case falls to Case
            ' Else below.
            If dtTable.Rows.Count = 1 Then
                strguidType = dtTable.Rows(0).Item("GuidType")
            End If
            ' The empty-guid check runs after the lookup and stops before the flag is reset or any
            ' form opens.
            If strActiveFileGuid = "" Then
                UpdateStatus(cboCompanies.Text & " company was not found", "red")
                Exit Sub
            End If
            ' The flag is cleared before any form opens, so the transformation below runs only if
            ' the chosen form sets it again.
            GlobalVars.okToRunTransformation = False
            Select Case strguidType
                Case "U"

                    License.CaptureModuleAccess("16", cboCompanies.Text, lPartnerSettings.errRepositoryConnectionString)
                    Dim frmPCUpload As New frmElveNixUpload(cboCompanies.SelectedValue, cboCompanies.Text, lPartnerSettings)
                    frmPCUpload.ShowDialog()
                    frmPCUpload.Dispose()
                Case "Q"
                    License.CaptureModuleAccess("15", cboCompanies.Text, lPartnerSettings.errRepositoryConnectionString)
                    Dim frmQboSync = New frmQBOSync(cboCompanies.SelectedValue, lPartnerSettings)
                    frmQboSync.ShowDialog()

                Case "F"
                    License.CaptureModuleAccess("2", cboCompanies.Text, lPartnerSettings.errRepositoryConnectionString)
                    Me.Cursor = Cursors.WaitCursor
                    UpdateStatus("", "")
                    ' The frmPeerComparison constructor can already report a showstopper or mark
                    ' itself closed, so both are checked before ShowDialog.
                    Dim frmPC As New frmPeerComparison(0, lPartnerSettings, cboCompanies.SelectedValue, "None")

                    If frmPC.isShowstopper Then
                        Me.Cursor = Cursors.Arrow
                        Exit Sub
                    End If
                    Me.Cursor = Cursors.Arrow
                    If Not frmPC.isclosed Then
                        frmPC.ShowDialog()
                    End If
                    frmPC.Dispose()

                Case "P"
                    License.CaptureModuleAccess("22", cboCompanies.Text, lPartnerSettings.errRepositoryConnectionString)

                    Me.Cursor = Cursors.WaitCursor
                    UpdateStatus("", "")

                    Dim frmPC As New frmSage50Upload(lPartnerSettings, cboCompanies.SelectedValue, cboCompanies.Text)
                    frmPC.ShowDialog()

                    frmPC.Dispose()
                Case Else
                    UpdateStatus("The company was not found", "")
            End Select
            ' The cursor is reset after every branch, including Case Else, which left it
            ' unchanged.
            Me.Cursor = Cursors.Arrow

            strcompanyname = cboCompanies.SelectedValue
            ' Nothing below runs unless okToRunTransformation is True once the chosen form has
            ' closed.
            If Not GlobalVars.okToRunTransformation Then Exit Sub

            Me.Cursor = Cursors.WaitCursor
            ' TransformMapping receives the company guid, both repository connection strings and
            ' gMultistepStatus.
            CYTEZAMgmt.TransformMapping(cboCompanies.SelectedValue, lPartnerSettings.cytezaRepositoryConnectionString, lPartnerSettings.glxRepositoryConnectionString, gMultistepStatus)
            Me.Cursor = Cursors.Arrow
        Catch ex As Exception
            ' The cursor is restored first so an exception inside any branch does not leave it
            ' waiting. The log text then appends the SQL statement and the stack trace.
            Me.Cursor = Cursors.Arrow
            writeOutToLog(ex, True, ex.Message + strsqlstatement + ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Reloads the companies the current user may see for one guid type. Does nothing for CYTEZA-only
    ''' or unsuccessful setups.
    ''' </summary>
    Public Sub updateCompanyList(iCustId As Integer, strguidType As String)
        Dim dtCompanies As DataTable


        UpdateStatus("", "")
        Try
            If lPartnerSettings.CYTEZAOnly = True Or lPartnerSettings.isSuccessFulSetup = False Then Exit Sub
            ' iConsultantId is set before the frmisInitized check, so it is refreshed even when
            ' the list itself is not loaded; ShowUnmappedCount and the tab handlers read it.
            iConsultantId = License.GetConsultantId(iCustId)

            ' Until the form is initialised, the combo box and labels are left untouched.
            If Not frmisInitized Then Exit Sub
            dtCompanies = getCompanyList(lPartnerSettings.cytezaRepositoryConnectionString, iCustId, strguidType, iConsultantId)
            ' DataSource is cleared first because Items.Clear is not allowed while the combo box
            ' is data-bound.
            cboCompanies.DataSource = Nothing
            ' Rows.Count is used as a Boolean, so 0 is False and any positive count is True.
            If dtCompanies.Rows.Count Then
                cboCompanies.Items.Clear()

                cboCompanies.DataSource = dtCompanies
                ' Because ValueMember is ActiveFileGuid, SelectedValue everywhere in this form is
                ' the company guid and the name is only displayed. Selecting index 0 therefore
                ' puts the first row's guid in lblLicense.
                cboCompanies.ValueMember = "ActiveFileGuid"
                cboCompanies.DisplayMember = "CompanyName"
                cboCompanies.SelectedIndex = 0
                lblLicense.Text = cboCompanies.SelectedValue
                btnDeleteCompany.Enabled = True

            Else
                ' With no rows, lblLicense is blanked but btnDeleteCompany is not changed.
                cboCompanies.Items.Clear()
                lblLicense.Text = ""
                UpdateStatus("No Authorized Companies Found", "Red")
            End If
            ' Runs on both branches, after iConsultantId has been set above.
            ShowUnmappedCount()
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

    Private Sub cboServerType_SelectedIndexChanged(sender As Object, e As EventArgs)

        ' Reloads the list using cboGuidType's selection, not this combo box's value.
        updateCompanyList(iCustId, cboGuidType.SelectedValue)
    End Sub

    Private Sub cboCloud_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Same reload as the server-type handler, keyed on cboGuidType's selection.
        updateCompanyList(iCustId, cboGuidType.SelectedValue)
    End Sub
    ''' <summary>
    ''' Builds a role filter: none for partners, the consultant's authorized GUIDs for consultants,
    ''' and the id-0 list for everyone else. It then counts active unmapped income and expense
    ''' accounts in the glx repository and sets the indicator image and label from the result.
    ''' </summary>
    Private Sub ShowUnmappedCount()
        Dim strsql As String
        Dim dtUnmapped As DataTable
        Dim strImagepath As String
        Dim strSqlAuthorization As String = ""

        Try
            If lPartnerSettings.isSuccessFulSetup = False Then Exit Sub
            If License.isPartner(License.MachineGUID) Then
                strSqlAuthorization = ""

            ElseIf License.isConsultant(iCustId) Then
                strSqlAuthorization = modAuthorizations.GetAuthorizedGUIDS(iConsultantId, "SERVER")
                ' The authorization text names Sourcepk, which is replaced with the company guid
                ' on alias C. It stays a WHERE clause because it follows the join directly, unlike
                ' the tab query, which turns it into AND.
                strSqlAuthorization = Replace(strSqlAuthorization, "Sourcepk", "C.ActiveFileGUID")

            Else
                strSqlAuthorization = modAuthorizations.GetAuthorizedGUIDS(0, "SERVER")
                strSqlAuthorization = Replace(strSqlAuthorization, "Sourcepk", "C.ActiveFileGUID")

            End If


            ' Each account scores 1 when standardpk is '0', its type is one of the four P&L types
            ' and it is active, and the sum is the count; three such accounts among ten give 3.
            ' The left join keeps accounts that have no company row.
            strsql = "select sum(detail.nonnmapped) as unmapped
        from
        (
            select c.companyname, model, Case when ( standardpk = '0' and accounttype in ('Income', 'Expense', 'OtherIncome' , 'OtherExpense') and active  <> 0 ) then 1
             else 0 end as nonnmapped
                       From  accounts  left outer join company c  on Accounts.ActiveFileGUID = c.ActiveFileGUID  " & strSqlAuthorization & ") detail"


            dtUnmapped = getDatabaseRecordsSQL(lPartnerSettings.glxRepositoryConnectionString, strsql)
            ' Images are loaded from the images folder under the current path, and a missing file
            ' leaves the previous image in place.
            strImagepath = getCurrentPath()
            Dim strCount As String = "No model"
            ' SUM without GROUP BY yields one row. With no matching accounts its value is null and
            ' ToString gives "", which hides the indicator; every other branch shows it.
            picUnmappedStatus.Visible = True
            If dtUnmapped.Rows.Count = 1 Then

                If My.Computer.FileSystem.FileExists(strImagepath + "\images\cyteza-Unmapped Accounts.jpg") Then
                    picUnmappedStatus.Image = System.Drawing.Image.FromFile(strImagepath + "\images\cyteza-Unmapped Accounts.jpg")
                End If

                strCount = dtUnmapped.Rows(0).Item("unmapped").ToString
                If strCount = "" Then
                    picUnmappedStatus.Visible = False
                    lblUnmappedCount.Visible = False
                    lblUnmappedCount.Visible = False

                ElseIf strCount = 0 Then
                    ' strCount = 0 compares text with a number, so "0" converts and matches. A
                    ' zero count shows the mapped image and a green label, and the label keeps its
                    ' previous text.
                    If My.Computer.FileSystem.FileExists(strImagepath + "\images\cyteza-Mapped Accounts.jpg") Then
                        picUnmappedStatus.Image = System.Drawing.Image.FromFile(strImagepath + "\images\cyteza-Mapped Accounts.jpg")
                    End If
                    lblUnmappedCount.Visible = False
                    lblUnmappedCount.Visible = True
                    lblUnmappedCount.BackColor = Color.Green

                Else
                    ' A positive count shows the unmapped image and puts the count in the label,
                    ' for example "7".
                    If My.Computer.FileSystem.FileExists(strImagepath + "\images\cyteza-Unmapped Accounts.jpg") Then
                        picUnmappedStatus.Image = System.Drawing.Image.FromFile(strImagepath + "\images\cyteza-Unmapped Accounts.jpg")
                    End If

                    lblUnmappedCount.Text = strCount
                    lblUnmappedCount.Visible = True
                End If

            Else
                ' This branch covers any row count other than one and shows "No model" with the
                ' mapped image.
                If My.Computer.FileSystem.FileExists(strImagepath + "\images\cyteza-Mapped Accounts.jpg") Then
                    picUnmappedStatus.Image = System.Drawing.Image.FromFile(strImagepath + "\images\cyteza-Mapped Accounts.jpg")
                End If
                lblUnmappedCount.Visible = True
                lblUnmappedCount.Text = "No model"
            End If

        Catch ex As Exception
            writeOutToLog(ex, True, ex.Message + strsql + ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' On entering the mapping statistics tab, shows a frmStatus window with only its loading
    ''' label. It then fills dgUnmapped with one row per company and model, each holding counts of
    ''' unmapped active P&amp;L, active balance-sheet and inactive accounts.
    ''' </summary>
    Private Sub mappingstats_Enter(sender As Object, e As EventArgs) Handles tabMappingstats.Enter
        Dim frm As New frmStatus
        If lPartnerSettings.isSuccessFulSetup = False Then
            UpdateStatus("Function not currently available", "")
            Exit Sub

        End If

        frm.lblDataType.Text = "Loading history..."
        frm.lblDataType.Visible = True
        frm.MyProgressBar.Visible = False
        frm.CurrentRecordNumber.Visible = False
        frm.lblMaximumRecord.Visible = False
        frm.Label1.Visible = False
        frm.Show()
        frm.Refresh()

        Dim strsqlstatement As String
        Dim rowcounter As Integer = 0
        Dim dtTable As DataTable
        dgUnmapped.Visible = True
        Try
            Dim strSqlAuthorization As String = ""

            If License.isPartner(License.MachineGUID) Then
                strSqlAuthorization = ""

            ElseIf License.isConsultant(iCustId) Then
                strSqlAuthorization = modAuthorizations.GetAuthorizedGUIDS(iConsultantId, "SERVER")
                ' The filter is appended after an existing WHERE join condition, so its where
                ' keyword becomes and, and Sourcepk becomes coa.activefileguid on the accounts
                ' alias.
                strSqlAuthorization = Replace(strSqlAuthorization, "where", "and")
                strSqlAuthorization = Replace(strSqlAuthorization, "Sourcepk", "coa.activefileguid")

            Else
                strSqlAuthorization = modAuthorizations.GetAuthorizedGUIDS(0, "SERVER")
                strSqlAuthorization = Replace(strSqlAuthorization, "where", "and")
                strSqlAuthorization = Replace(strSqlAuthorization, "Sourcepk", "coa.activefileguid")

            End If

            ' Balance-sheet counts are active accounts whose type is outside the four P&L types,
            ' and inactive counts ignore type. Grouping by company and model gives one grid row
            ' for each pair, so two models for one company give two rows.
            strsqlstatement = " Select 
                         detail.companyname
                        ,detail.model
                        ,sum(detail.nonnmapped_active_PL) as Unnmapped_active_PL
                        ,sum(nonnmapped_active_BS) as Unmapped_active_BS
                        , sum(inactive_Accounts) as Unmapped_inactive_Accounts
                        from
                        (
                        Select  c.companyname, model,  
                        Case when ( standardpk = '0' and accounttype in ('Income', 'Expense', 'OtherIncome' , 'OtherExpense') and active  <> 0 ) then 1
                        Else 0 End As nonnmapped_active_PL,

                        Case when ( standardpk = '0' and accounttype not in ('Income', 'Expense', 'OtherIncome' , 'OtherExpense') and active  <> 0 ) then 1
                        Else 0 End As nonnmapped_active_BS,

                        Case when ( standardpk = '0' and active  = 0 ) then 1
                        Else 0 End As inactive_Accounts

                        From accounts coa, company c
                      Where
                        c.activefileguid = coa.activefileguid  " & strSqlAuthorization & "
                          ) detail group by detail.companyname, detail.model "

            dtTable = getDatabaseRecordsSQL(lPartnerSettings.glxRepositoryConnectionString, strsqlstatement)

            dgUnmapped.RowHeadersVisible = False
            ' The grid is cleared first, so each Rows.Add lands at the index rowcounter names.
            dgUnmapped.Rows.Clear()

            If dtTable.Rows.Count > 0 Then
                For Each row As Object In dtTable.Rows

                    dgUnmapped.Rows.Add()
                    dgUnmapped.Rows(rowcounter).Cells("companyName").Value = row("CompanyName").ToString
                    dgUnmapped.Rows(rowcounter).Cells("modelname").Value = row("model").ToString
                    dgUnmapped.Rows(rowcounter).Cells("Unnmapped_active_PL").Value = row("Unnmapped_active_PL").ToString
                    dgUnmapped.Rows(rowcounter).Cells("Unmapped_active_BS").Value = row("Unmapped_active_BS").ToString
                    dgUnmapped.Rows(rowcounter).Cells("Unmapped_inactive_Accounts").Value = row("Unmapped_inactive_Accounts").ToString

                    rowcounter = rowcounter + 1
                Next

            End If


            ' The status window closes only after the grid is filled.
            frm.Close()
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Lists licences from the licence server rather than the CYTEZA repository, with a filter chosen
    ''' by role.
    ''' </summary>
    Private Sub TabLicenses_Enter(sender As Object, e As EventArgs) Handles TabLicenses.Enter
        Dim frm As New frmStatus
        frm.lblDataType.Text = "Loading history..."
        frm.lblDataType.Visible = True
        frm.MyProgressBar.Visible = False
        frm.CurrentRecordNumber.Visible = False
        frm.lblMaximumRecord.Visible = False
        frm.Label1.Visible = False
        frm.Show()
        frm.Refresh()
        Dim strsqlstatement As String

        Dim rowcounter As Integer = 0
        Dim dtTable As DataTable
        Dim strSqlAuthorization As String = ""

        ' Admins see every row, partners see only their own PartnerId taken from this machine's
        ' GUID, and consultants and others get the authorized GUID list with Sourcepk mapped to
        ' LicenseGuid. The admin test comes first, so an admin who is also a partner still sees
        ' all rows.
        If License.isUserAdmin(iCustId) Then
            strSqlAuthorization = ""
        ElseIf License.isPartner(License.MachineGUID) Then
            Dim iPartner As Integer = License.getPartnerId(License.MachineGUID)
            ' The partner id is concatenated as a number, so 12 gives " where PartnerId = 12".
            strSqlAuthorization = " where PartnerId = " & iPartner
        ElseIf License.isConsultant(iCustId) Then
            strSqlAuthorization = modAuthorizations.GetAuthorizedGUIDS(iConsultantId, "SERVER")
            strSqlAuthorization = Replace(strSqlAuthorization, "Sourcepk", "LicenseGuid")
        Else
            strSqlAuthorization = modAuthorizations.GetAuthorizedGUIDS(0, "SERVER")
            strSqlAuthorization = Replace(strSqlAuthorization, "Sourcepk", "LicenseGuid")
        End If

        strsqlstatement = " Select  * from vw_CustomerList " & strSqlAuthorization

        ' License.strLicenseServerdsn sends this query to the licence server rather than to either
        ' repository connection string in lPartnerSettings.
        dtTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, strsqlstatement)

        dgLicenses.RowHeadersVisible = False
        dgLicenses.Rows.Clear()
        If dtTable.Rows.Count > 0 Then
            For Each row As Object In dtTable.Rows

                dgLicenses.Rows.Add()
                ' Grid cell names differ from the view's columns: CompanyName fills Company, and
                ' LicenseGuid fills ActiveFileGUID.
                dgLicenses.Rows(rowcounter).Cells("Company").Value = row("CompanyName").ToString
                dgLicenses.Rows(rowcounter).Cells("Customerid").Value = row("Customerid").ToString
                dgLicenses.Rows(rowcounter).Cells("ModuleName").Value = row("ModuleName").ToString
                dgLicenses.Rows(rowcounter).Cells("ActiveFileGUID").Value = row("LicenseGuid").ToString
                dgLicenses.Rows(rowcounter).Cells("Partnerid").Value = row("PartnerId").ToString
                dgLicenses.Rows(rowcounter).Cells("QBCompanyName_machinename").Value = row("QBCompanyName_machinename").ToString
                rowcounter = rowcounter + 1
            Next

        End If
        frm.Close()
    End Sub

    ''' <summary>
    ''' The button and entering the QB data tab both run the same UpdateQBdata refresh.
    ''' </summary>
    Private Sub btnGetQBData_Click(sender As Object, e As EventArgs) Handles btnGetQBData.Click
        Call UpdateQBdata()
    End Sub

    Private Sub QBdata_Enter(sender As Object, e As EventArgs) Handles TabQBdata.Enter
        Call UpdateQBdata()
    End Sub


End Class
