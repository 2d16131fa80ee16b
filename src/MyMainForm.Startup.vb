' Runs the main form's startup and holds its small helpers. Loading first points the two
' data-source settings at files in the roaming folder and writes a banner of version and machine
' details to the log. It then checks the local databases and the license marker, contacts the
' license server and picks a trial, activation or licensed path before menus and buttons are
' enabled. Form-level fields such as iCustId, iPartnerId, isTrialMode, License and
' lPartnerSettings are filled in that order and read by later steps. The license object must exist
' before partner settings are built, and both before the management object created near the end.
' The rest of the file sets status text, formats tree-node fonts, saves config values, moves an
' old data folder and opens dialogs from menus.
Imports System.Configuration

Partial Public Class MyMainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared read-only auto-properties with no initializer; in this file only
    ''' Is64BitOperatingSystem is read, for the startup log, while machine name and OS version are
    ''' logged straight from System.Environment.
    ''' </summary>
    Public Shared ReadOnly Property Is64BitOperatingSystem As Boolean
    Public Shared ReadOnly Property MachineName As String
    Public Shared ReadOnly Property OSVersion As OperatingSystem

    ''' <summary>
    ''' Load handler that runs the whole startup sequence. Any exception inside the main Try is
    ''' logged, the about box is closed through Invoke and the form is disposed. The logo load
    ''' afterwards has its own Try, so a bad image file only writes to the log.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Both data sources are rebuilt on every load from the roaming path and the configured
        ' file names, e.g. roaming path C:\R and name A.db give "Data Source=C:\R\A.db". This
        ' happens before any database work in this method.
        My.Settings.dsInformationWarehouse = "Data Source=" & GlobalVars.strRoamPath & "\" & My.Settings.ArchiveDBName
        My.Settings.dsTmpFile = "Data Source=" & GlobalVars.strRoamPath & "\" & My.Settings.TmpDBName
        ' The log location is set, and old logs checked, before the first writeOutToLog call. Any
        ' result other than "ok" throws here, outside the Try, so this method's Catch does not
        ' handle it.
        If setDefaultLogLocation() <> "ok" Then
            Throw New Exception("Unable to get a good log directory")
        End If
        Call checkforoutdatelogfile()

        ' Three menu entries start hidden, and the file-type combo becomes select-only, so users
        ' pick a value but cannot type one.
        mnuToolsSyncQuickBooksLists.Visible = False
        AttachToQBToolStripMenuItem.Visible = False
        DetachFromAQBFileToolStripMenuItem.Visible = False
        cboGuidType.DropDownStyle = ComboBoxStyle.DropDownList

        writeOutToLog("####################################################################################################")
        writeOutToLog("####################################################################################################")
        writeOutToLog("*** APPLICATION START *** " & Now())
        writeOutToLog(" ")
        writeOutToLog("***** PC Desktop INFO *****")


        Dim strVersion As String = ""
        strVersion = String.Format("Version {0}", My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & "." & My.Application.Info.Version.Build.ToString & "." & My.Application.Info.Version.Revision.ToString)
        writeOutToLog("Version : " & strVersion)
        writeOutToLog("***** End PC Desktop INFO *****")
        writeOutToLog(" ")
        writeOutToLog("***** WINDOWS Environment ***** ")

        writeOutToLog("Machine name : " & System.Environment.MachineName)
        writeOutToLog("is 64 Bit    : " & Is64BitOperatingSystem)
        writeOutToLog("OS Platform  : " & System.Environment.OSVersion.Platform.ToString)
        writeOutToLog("OS Version   : " & System.Environment.OSVersion.ToString)
        writeOutToLog("***** END WINDOWS Environment ***** ")
        writeOutToLog(" ")
        ' IsTesting is cleared here and may be set again inside ValidateEnvironment when the test
        ' marker file is present.
        GlobalVars.IsTesting = False
        Try
            gMultistepStatus.lblMaximumRecord.Text = "1"
            ' Creates the roaming folder and the databases when they are missing. It rethrows on
            ' failure, which lands in this method's Catch and stops startup.
            ValidateEnvironment(GlobalVars.strRoamPath)
            ' Strips leading spaces from every stored account type in the "default" temp database.
            modDBFunctions.ExecuteSqlinTempDB("Update SQLAccountTypes set accounttype = ltrim(accounttype)", "default")
            ' Stores the log writer's custom folder as the TempDirectory parameter for the active
            ' file; the banner below reads it back.
            UpdateSysParms(getActiveGuid(), "TempDirectory", My.Application.Log.DefaultFileLogWriter.CustomLocation, "")
            'Verify their License File first.
            modDBFunctions.ExecuteSqlInPermDB("Delete from tblFilesinuse where issamplefile = true", False)

            ' ValidateEnvironment inserts LicenseRoot as "PC" under MACHINE when it creates the
            ' database. Any other value, including an empty one, is logged as an invalid license
            ' file, and End stops the process at once.
            If GetSysParm("LicenseRoot", "MACHINE", "", False) <> "PC" Then
                writeOutToLog("Invalid license file discovered. Contact support", True)
                End
            End If

            CenterToScreen()
            Me.BackColor = Global.System.Drawing.Color.White
            Me.Text = My.Application.Info.ProductName.ToString
            UpdateStatus("Welcome ! ")
            'Get the license manager initilized. 
            License = New LicenseManagement
            ' A result of 0 from verifySQLConnection is the success case, and the license cache is
            ' then refreshed. Any other value closes the splash through Invoke and shows the help
            ' dialog with a server message. The application then exits without running the rest of
            ' startup.
            If verifySQLConnection(License.strLicenseServerdsn) = 0 Then
                License.RefreshLicenseCache(GlobalVars.isInternetValid, License.MachineGUID)
            Else
                Me.Invoke(New MethodInvoker(AddressOf frmSplash.Close))
                writeOutToLog("**FrmMain: No internet Connection " & Now())
                Dim myHelpFrm As New frmHelp
                myHelpFrm.lblFieldName.Text = "License Server Issue"
                myHelpFrm.pcBlank.Visible = True
                myHelpFrm.pcBlank.Text = "Unable to reach the license server at this time. Please try back later"
                myHelpFrm.ShowDialog()
                myHelpFrm.Dispose()
                Application.Exit()
                Exit Sub
            End If
            SetEnvMode()

            ' Customer and partner ids come from the license object and are saved as MACHINE
            ' parameters. A customer id of 0 sends startup into the activation branch below.
            iCustId = License.GetCustomerId()
            iPartnerId = License.getPartnerId(License.MachineGUID)
            UpdateSysParms("MACHINE", "iCustId", iCustId, "")
            UpdateSysParms("MACHINE", "iPartnerId", iPartnerId, "")

            writeOutToLog("**************************************************")

            writeOutToLog("Users Customerid is  : " & iCustId)
            writeOutToLog("Users PartnerId  is  : " & iPartnerId)
            writeOutToLog("Users ConsultantId is: " & iConsultantId)
            writeOutToLog("Users Machine GUID is: " & Me.License.MachineGUID)
            writeOutToLog("Users Temp Dir is    : " & GetSysParm("TempDirectory", getActiveGuid(), "", False))
            writeOutToLog("Running in Mode      : " & GlobalVars.strEnv)
            writeOutToLog("**************************************************")

            ' Partner settings are built from the license-server DSN and the partner id. If setup
            ' fails and this is not a partner machine, the splash is closed and the process exits
            ' with code 0. Partner machines carry on, and the same condition disables buttons near
            ' the end of this method.
            lPartnerSettings = New PartnerSettings(License.strLicenseServerdsn.ToString, iPartnerId)
            If lPartnerSettings.isSuccessFulSetup = False And License.isPartner(License.MachineGUID) = False Then
                Me.Invoke(New MethodInvoker(AddressOf frmSplash.Close))
                Environment.Exit(0)
            End If
            buildGuidTypes()

            ' A customer id of 0 means no customer is known for this machine, so the activation
            ' dialog is shown modally. Its wherenext text picks the path: "trial", "sample",
            ' "N/A", or anything else for a completed activation. The ids the dialog returns
            ' replace iCustId and iPartnerId.
            If iCustId = 0 Then
                isTrialMode = True
                lblTrial.Visible = True
                Dim myActiv As New frmActivation(lPartnerSettings)
                myActiv.Customerid = iCustId
                myActiv.lblTitle.Text = "Welcome !"
                myActiv.strShowLicenseImport = True
                Me.Invoke(New MethodInvoker(AddressOf frmSplash.Close))
                Dim usageMode As String = ""
                myActiv.btnClose.Text = "Start a Trial"
                myActiv.lblTitle.Text = "Welcome !"
                myActiv.ShowDialog()
                usageMode = myActiv.wherenext.Text

                iCustId = myActiv.Customerid
                iPartnerId = myActiv.ActPartnerid

                usageMode = myActiv.wherenext.Text
                ' The trial path forces partner id 11 and needs the registration dialog to
                ' succeed, which gives the new customer id. If registration fails, the form is
                ' disposed and loading stops. Partner settings are then reloaded for partner 11
                ' under the same exit rule as before.
                If usageMode = "trial" Then
                    isTrialMode = True
                    lblTrial.Visible = True
                    btnUpdate.Enabled = False
                    iPartnerId = 11
                    writeOutToLog("User is in TRIAL Mode... ")
                    Dim myFrmReg As New frmRegistration(CStr(iCustId), CStr(iPartnerId), License.MachineGUID, "", "", "", True)
                    myFrmReg.ShowDialog()
                    If myFrmReg.gRegOK Then
                        iCustId = myFrmReg.nextCustID
                    Else
                        MsgBox("Sorry we are unable to register you at this time. Please try again later or contact support.")
                        Me.Dispose()
                        Exit Sub
                    End If
                    myFrmReg.Dispose()

                    lPartnerSettings.RefreshPartnerproperties(iPartnerId, True)
                    If lPartnerSettings.isSuccessFulSetup = False And License.isPartner(License.MachineGUID) = False Then
                        Environment.Exit(0)
                    End If
                End If
                ' A successful activation fills a company info object from the dialog and reloads
                ' the partner settings. When the partner flag is False, the company is written to
                ' the partner's repository. A non-empty return is an error message, shown in red,
                ' and loading ends.
                If myActiv.ActivationOK = True Then
                    Dim strAppId As String = ""
                    isTrialMode = False
                    lblTrial.Visible = False
                    Dim curCompanyInfo As New PCCompanyInfo
                    curCompanyInfo.ReportBasis = myActiv.ActRptBasis
                    curCompanyInfo.ActiveFileGUID = myActiv.ActlicGuid
                    curCompanyInfo.CompanyName = myActiv.ActLicName
                    'Get the settings from the partner
                    lPartnerSettings.RefreshPartnerproperties(iPartnerId, True)
                    If lPartnerSettings.isSuccessFulSetup = False And License.isPartner(License.MachineGUID) = False Then
                        Environment.Exit(0)
                    End If


                    If lPartnerSettings.CYTEZAOnly = True Then

                    Else
                        strAppId = UpdateCompanyInformationinDestination(lPartnerSettings.cytezaRepositoryConnectionString, curCompanyInfo, myActiv.Actmoduleid, myActiv.Customerid, iPartnerId)
                        If strAppId <> "" Then
                            UpdateStatus(strAppId, "RED")
                            Exit Sub
                        End If
                    End If

                End If
                myActiv.Dispose()
                ' A restart requested during activation relaunches the application. DoEvents lets
                ' pending messages run and Restart starts a new instance. The current instance
                ' then leaves its message loop and the process.
                If GlobalVars.restartMe = True Then
                    Application.DoEvents()
                    Application.Restart()
                    Application.ExitThread()
                    System.Environment.Exit(0)
                End If
                ' wherenext is checked again after the dialogs close. "trial" and "sample" both
                ' run in trial mode, and "N/A" disposes the form. Any other value counts as
                ' activated, but only when a non-zero customer id came back.
                If usageMode = "trial" Then
                    isTrialMode = True
                    lblTrial.Visible = True
                    writeOutToLog("User is in TRIAL Mode... ")

                ElseIf usageMode = "sample" Then
                    isTrialMode = True
                    lblTrial.Visible = True
                    writeOutToLog("User is using a Sample File ... No Activation Required")

                ElseIf usageMode = "N/A" Then
                    Me.Dispose()
                    Exit Sub
                Else
                    If iCustId = 0 Then
                        MsgBox("Sorry we are unable to register you at this time. Please try again later or contact support.")
                        Me.Dispose()
                        Exit Sub
                    End If
                    isTrialMode = False
                    lblTrial.Visible = False
                    License.RefreshLicenseCache(GlobalVars.isInternetValid, License.MachineGUID)
                End If
            Else
                ' For a known customer, trial state comes from CheckIfInTrial, and the license
                ' cache is refreshed before the splash closes.
                isTrialMode = CheckIfInTrial(iCustId)
                lblTrial.Visible = isTrialMode
                'enusre customers cyteza env and partner id are set
                License.RefreshLicenseCache(GlobalVars.isInternetValid, License.MachineGUID)
                Me.Invoke(New MethodInvoker(AddressOf frmSplash.Close))
            End If
            ' Menus change only when GlobalVars.isInternetValid is True. Admins see the admin menu
            ' and partners the partner menu, non-partners lose the licenses tab, and only partner
            ' ids 1 and 8 see the demo menu.
            If GlobalVars.isInternetValid Then
                If License.isUserAdmin(iCustId) = True Then
                    mnuAdmin.Visible = True
                End If

                If License.isPartner(License.MachineGUID) = True Then
                    mnuPartner.Visible = True
                Else
                    myTabs.TabPages.Remove(TabLicenses)
                End If
                If iPartnerId = 1 Or iPartnerId = 8 Then
                    mnuPartnerDemo.Visible = True
                Else
                    mnuPartnerDemo.Visible = False
                End If
            End If

            '####* Log user Access
            License.CaptureLoginAccess()
            ' Records the login and syncs the login cache, passing the internet flag so the call
            ' can tell whether the server is reachable.
            License.syncSQLoginCache(GlobalVars.isInternetValid)

            ' Only non-trial users get the company list loaded and frmisInitized set. Trial users
            ' have the update button disabled here, though the version check further down sets it
            ' again.
            If Not isTrialMode Then
                If lPartnerSettings.CYTEZAOnly = True Then
                Else
                    updateCompanyList(iCustId, cboGuidType.SelectedValue)
                End If


                frmisInitized = True
                btnUpdate.Enabled = True
            Else
                btnUpdate.Enabled = False
            End If

            ' The title and repository label come from the partner settings and replace the
            ' product name set earlier.
            Me.Text = lPartnerSettings.NametoShow
            lblGLXDSN.Text = lPartnerSettings.glxRepositorydsn

            ' The companies combo accepts typing and suggests and appends matching list items as
            ' the user types.
            Me.cboCompanies.DropDownStyle = ComboBoxStyle.DropDown

            Me.cboCompanies.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Me.cboCompanies.AutoCompleteSource = AutoCompleteSource.ListItems
            ' Partner machines count logged errors for the product in the query. The count is
            ' limited to entries after the stored ErrorReview date when one exists, and single
            ' quotes in that date are doubled before it goes into the SQL.
            If License.isPartner(License.MachineGUID) Then
                Dim strProcessSQL As String = ""
                Dim dtError As DataTable
                Dim strLastReviewDate = GetSysParm("ErrorReview", "MACHINE", "", False)
                If strLastReviewDate = "" Then
                    strProcessSQL = "Select count(*) as cnt From tblErrors where product = 'ElveNix' "
                Else
                    strProcessSQL = "Select count(*) as cnt From tblErrors where ErrorLogdate > '" & Replace(strLastReviewDate, "'", "''") & "' and product = 'ElveNix'"
                End If

                If lPartnerSettings.isSuccessFulSetup = True Then
                    dtError = getDatabaseRecordsSQL(lPartnerSettings.errRepositoryConnectionString, strProcessSQL)
                    ' count(*) returns exactly one row, so Rows(0) holds the total, e.g. "3",
                    ' shown in the notification label.
                    lblNotifications.Text = dtError.Rows(0).Item("cnt").ToString
                    lblNotifications.Visible = True
                Else
                    UpdateStatus("Unable to check for new Errors sent for partner review at this time", "Red")
                End If

            End If

            ' The management object takes the final partner settings. When checkAppVersion returns
            ' True, the update, delete and open buttons are disabled, the label shows UPDATE
            ' REQUIRED, and canUpdate is passed as False to TrialModeCode.
            CYTEZAMgmt = New CYTEZAManagement(lPartnerSettings, "default")
            Dim canUpdate As Boolean = True
            If checkAppVersion() Then
                btnUpdate.Enabled = False
                btnDeleteCompany.Enabled = False
                btnOpenCyteza.Enabled = False
                lblDevMode.Text = "UPDATE REQUIRED"
                canUpdate = False
            Else
                btnUpdate.Enabled = True
                btnDeleteCompany.Enabled = True
                btnOpenCyteza.Enabled = True
            End If
            TrialModeCode(iCustId, canUpdate)
            ' A partner machine whose partner settings failed keeps running, but with the three
            ' buttons disabled and a message asking for server details.
            If License.isPartner(License.MachineGUID) = True And lPartnerSettings.isSuccessFulSetup = False Then
                btnDeleteCompany.Enabled = False
                btnUpdate.Enabled = False
                btnOpenCyteza.Enabled = False
                MsgBox("Unable to reach required repositories, some functions are currently unavailable - Please update you server information then restart the application")
            End If
            License.syncSQLAccessCache(GlobalVars.isInternetValid, lPartnerSettings.errRepositoryConnectionString)
            License.syncSQLErrorsCache(GlobalVars.isInternetValid, lPartnerSettings.errRepositoryConnectionString)
        Catch ex As Exception
            ' A failure anywhere in startup is logged with the flag set, the about box is closed
            ' via Invoke and the form is disposed. The logo step below still runs.
            writeOutToLog(ex, True, "")
            Me.Invoke(New MethodInvoker(AddressOf myAboutBox.Close))
            Me.Dispose()
        End Try

        Try
            ' The logo path comes from the partner settings. A missing or unreadable file is only
            ' logged.
            PictureBox1.Image = Image.FromFile(lPartnerSettings.LogoFilename.ToString)
        Catch ex As Exception
            writeOutToLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the tree depth-first. Root nodes (no parent) get a 12-point bold font, nodes named
    ''' "private" get a 10-point bold font, and every child is visited in turn. A root named
    ''' "private" ends up at 10 points because that check runs second.
    ''' </summary>
    Private Sub ReportTreeviewRecursiveFormat(treeNode As TreeNode)
        If treeNode.Parent Is Nothing Then
            treeNode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 12, System.Drawing.FontStyle.Bold)
            treeNode.Text = treeNode.Text
        End If
        If treeNode.Name = "private" Then
            treeNode.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Bold)
            treeNode.Text = treeNode.Text
        End If
        For Each subNode As TreeNode In treeNode.Nodes
            ReportTreeviewRecursiveFormat(subNode)
        Next
    End Sub

    ''' <summary>
    ''' Sets the status text and stamps the short time of the update. An empty color means black;
    ''' any other name, e.g. "RED" or "Red" as used in startup, is passed to GetColor.
    ''' </summary>
    Public Sub UpdateStatus(ByVal strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            statusbar.ForeColor = Color.Black
        Else
            statusbar.ForeColor = GetColor(strcolor)
        End If
        statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub

    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Prepares local storage under sPath. It detects test mode from BIGTEST.TXT in the current
    ''' directory and creates the roaming folder, permanent database and LicenseRoot=PC marker when
    ''' they are missing. It then runs the version update check and builds the temp database. Any
    ''' exception is logged and rethrown to the caller.
    ''' </summary>
    Private Sub ValidateEnvironment(sPath As String)

        Dim tmpFilePath As String
        Dim archDBFilePath As String
        tmpFilePath = CType(getTmpDBPath("default"), String)
        archDBFilePath = CType(getPermDBPath(), String)

        Try
            Dim testfilepath As String
            testfilepath = My.Computer.FileSystem.CurrentDirectory & "\" & "BIGTEST.TXT"
            ' When the marker file is found, test mode is turned on and the logging option is
            ' checked.
            If My.Computer.FileSystem.FileExists(UCase(testfilepath)) Then
                GlobalVars.IsTesting = True
                IsLogginOn.Checked = True
            End If
            If GlobalVars.IsTesting Then
                writeOutToLog("In test Mode... ")
                writeOutToLog("Roaming Path Is :  " & sPath)
            End If

            writeOutToLog("Checking that Roaming exists")
            ' A newly created roaming folder gets the permanent database and marker at once, so
            ' the file check below finds the database and skips creating it a second time.
            If Not System.IO.Directory.Exists(sPath) Then
                writeOutToLog("Directory Not found.... Creating it")
                System.IO.Directory.CreateDirectory(sPath)
                ''* run commands after the roaming directory is created
                CreatePermanantDatabase()

                ExecuteSqlInPermDB("Insert into tblSysparms (ActiveFileGuid, ParmName, ParmValue, ParmDesc) Values('MACHINE','LicenseRoot','PC','Check db is valid for App')", False)
            End If

            writeOutToLog("Check if Archive Database already exists...")

            ' If the database file is still missing after creation, startup fails with its path in
            ' the message.
            If Not IO.File.Exists(archDBFilePath) Then
                CreatePermanantDatabase()

                ExecuteSqlInPermDB("Insert into tblSysparms (ActiveFileGuid, ParmName, ParmValue, ParmDesc) Values('MACHINE','LicenseRoot','PC','Check db is valid for App')", False)

                If Not System.IO.File.Exists(archDBFilePath) Then
                    Throw New ApplicationException("Archive Data file not found at:" & archDBFilePath)
                End If
            Else
                writeOutToLog("Found: Archive Database already exists...")
            End If

            ' When CheckForVersionUpdates returns False, the method returns early and the temp
            ' database is neither created nor checked.
            If Not ServicePacks.CheckForVersionUpdates() Then
                Exit Sub
            End If

            ' The "default" temp database is created on every call, and its file must exist
            ' afterwards or an exception names the path.
            CreateTempDataBase("default")
            If Not IO.File.Exists(tmpFilePath) Then

                Throw New ApplicationException("Unable to establish a temporary data file at:" & tmpFilePath)
            End If
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in ValidateEnvironment")
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Fills the about box from the license object each time it opens, then disposes it after the
    ''' modal dialog closes.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click

        Dim frmAbout As New myAboutBox
        With frmAbout
            .OKButton.Visible = True
            .lblMachineGUID.Text = License.MachineGUID
            .labelMachineGUID.Visible = True
            .TextBoxDescription.Visible = True
            .lblMachineName.Text = License.GetCustomerName()
            .lblCustomerid.Text = License.GetCustomerId()
            .lblPartner.Text = License.getCustomersPartnerId()
        End With
        frmAbout.ShowDialog()
        frmAbout.Dispose()
    End Sub

    Private Sub ManageServersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ManageServersToolStripMenuItem.Click
        Dim frmServCon As New frmServers
        frmServCon.ShowDialog()
        frmServCon.Dispose()
    End Sub

    Private Sub UpdateLicenseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdateLicenseToolStripMenuItem.Click
        ' The license environment is resynced only when DevMachine is DEV or UAT (any case) and
        ' the user answers Yes, where No is the default button. Otherwise only a status message is
        ' shown.
        If (UCase(My.Settings.DevMachine) = "DEV" Or UCase(My.Settings.DevMachine) = "UAT") Then
            Dim myResponse As MsgBoxResult = MsgBox("This will reset the " & My.Settings.DevMachine & " License Environment back to the default. Continue? ", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, Application.ProductName)
            If (myResponse = MsgBoxResult.Yes) Then
                ResyncClientUATwithCustomerLicenses()
            End If
        Else
            UpdateStatus("This can ONLY be run when in UAT Mode")
        End If
    End Sub

    ''' <summary>
    ''' Saves one value to the executable's config file. CONFIG sets a named connection string and
    ''' saves modified sections with a forced save; APPSET sets a named app setting. The key type is
    ''' matched without case, and any other type does nothing. An unknown keyname gives Nothing, so
    ''' the assignment throws.
    ''' </summary>
    Private Sub updateConnectionStrings(keytype As String, keyname As String, keyValue As String)

        Dim configFile As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration(Application.ExecutablePath)
        Dim strKeyType As String
        strKeyType = UCase(keytype)
        Select Case strKeyType
            Case "CONFIG"
                'Connection strings
                configFile.ConnectionStrings.ConnectionStrings(keyname).ConnectionString = keyValue
                configFile.Save(ConfigurationSaveMode.Modified, True)
            Case "APPSET"
                configFile.AppSettings.Settings(keyname).Value = keyValue
                configFile.Save()
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Moves data from a fixed old ProgramData folder into sPath. The old permanent database file
    ''' is moved to the current permanent database path before the folder copy, and a companion file
    ''' is deleted. If the old folder exists, an existing sPath is first copied to a backup suffixed
    ''' with the date in MMddyyyy form. The old folder is then copied over sPath, overwriting files,
    ''' and deleted.
    ''' </summary>
    Sub SetUpRoamingDir(sPath As String)
        'If File exists in the Old Directory then make sure I move that to the new directory and rename it...
        If My.Computer.FileSystem.FileExists("C:\ProgramData\BrameVel\CustomImport.vdb6") Then
            My.Computer.FileSystem.MoveFile("C:\ProgramData\BrameVel\CustomImport.vdb6", getPermDBPath)
            writeOutToLog("Renamed old CustomImport.vdb6 to new file name...")
        End If
        If My.Computer.FileSystem.FileExists("C:\ProgramData\BrameVel\CustomImport.vdc6") Then
            My.Computer.FileSystem.DeleteFile("C:\ProgramData\BrameVel\CustomImport.vdc6")
        End If
        'Then move there old log files.
        If System.IO.Directory.Exists("C:\ProgramData\BrameVel") Then
            writeOutToLog("Old Directory Found... Copying Files...")
            If System.IO.Directory.Exists(sPath) Then
                My.Computer.FileSystem.CopyDirectory(sPath, sPath & "_" & Format(Now, "MMddyyyy"))
            End If
            My.Computer.FileSystem.CopyDirectory("C:\ProgramData\BrameVel", sPath, True)
            My.Computer.FileSystem.DeleteDirectory("C:\ProgramData\BrameVel", FileIO.DeleteDirectoryOption.DeleteAllContents)

        End If
    End Sub


    ''' <summary>
    ''' The options dialog receives the current partner settings and is disposed once it closes.
    ''' </summary>
    Private Sub OptionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsToolStripMenuItem.Click
        Dim UpdateOptions As FrmOptions

        UpdateOptions = New FrmOptions(lPartnerSettings)
        UpdateOptions.ShowDialog()
        UpdateOptions.Dispose()

    End Sub

End Class
