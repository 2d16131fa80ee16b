' Holds the main form's menu and toolbar handlers, plus the load-history grid, environment mode,
' licence resync, startup version check, company deletion and trial-mode layout. Most menu
' handlers follow one pattern: stop unless lPartnerSettings.isSuccessFulSetup, record module
' access through License.CaptureModuleAccess where needed, confirm a required table exists, then
' open a modal dialog and dispose it. Data is read and written through the glx, cyteza and err
' repository connection strings on lPartnerSettings and through License.strLicenseServerdsn, and
' results go to grids, labels, UpdateStatus or writeOutToLog. Shared form state includes
' lPartnerSettings, iPartnerId, iCustId, strThisRunningVersion and the company GUID that
' lblLicense copies from cboCompanies. SetEnvMode, MyMainForm_Shown and TrialModeCode can end the
' whole process with End.
Imports System.Data.SqlClient
Imports System.IO
Imports Intuit.Ipp.Core
Imports Intuit.Ipp.Data
Imports Intuit.Ipp.QueryFilter
Imports Intuit.Ipp.ReportService
Imports Intuit.Ipp.Security
Imports VistaDB.DDA

Partial Public Class MyMainForm
    Inherits Form

#Region "MapOnly"

    ''' <summary>
    '''     Create the datagrid for the qbdata Load stats
    ''' </summary>
    Private Sub UpdateQBdata()
        dgQBdata.Visible = True
        Dim cnt As Integer
        Dim strSQL As String
        Dim dtBase As DataTable
        ' currDS is used only as a "Loading history..." notice: its progress bar, record counters
        ' and extra label are hidden before it is shown.
        Dim currDS As New frmStatus

        ' Returning here leaves currDS created but never shown, so there is nothing to close.
        If Not lPartnerSettings.isSuccessFulSetup Then
            UpdateStatus("Function not currently available", "")
            Exit Sub
        End If
        currDS.lblDataType.Text = "Loading history..."
        currDS.lblDataType.Visible = True
        currDS.MyProgressBar.Visible = False
        currDS.CurrentRecordNumber.Visible = False
        currDS.lblMaximumRecord.Visible = False
        currDS.Label1.Visible = False
        currDS.Show()
        ' Refresh forces the notice to paint before the query below, which runs on the UI thread
        ' and would otherwise block the repaint.
        currDS.Refresh()
        Dim wstring As String = ""
        ' The selected company GUID is embedded in the SQL text with single quotes doubled, so a
        ' value such as ab'c becomes 'ab''c'. Convert.ToString turns a Nothing selection into a
        ' string instead of throwing.
        wstring = " where activefileguid = '" & Replace(Convert.ToString(cboCompanies.SelectedValue), "'", "''") & "'"
        ' Rows come newest first within each company, so the latest month is the top row.
        strSQL = "select * from vw_Loadstats " & wstring & " order by companyname , TYEAR desc, TMONTH desc"
        dtBase = modSQLFunctions.getDatabaseRecordsSQL(lPartnerSettings.glxRepositoryConnectionString, strSQL)
        writeOutToLog("tabQBdata limied to: " & wstring)
        ' cnt starts at 0 and tracks the index of the row just added, which only lines up because
        ' the grid is emptied first.
        dgQBdata.Rows.Clear()
        If dtBase.Rows.Count > 0 Then
            For Each dr As Object In dtBase.Rows
                dgQBdata.Rows.Add()
                dgQBdata.Rows(cnt).Cells("qbdataCompanyName").Value = dr("CompanyName").ToString
                dgQBdata.Rows(cnt).Cells("TMONTH").Value = dr("TMONTH").ToString
                dgQBdata.Rows(cnt).Cells("TYEAR").Value = dr("TYEAR").ToString
                dgQBdata.Rows(cnt).Cells("transactionsloaded").Value = dr("transactionsloaded").ToString
                ' The view's TTotal column is shown in the grid's CheckSum column.
                dgQBdata.Rows(cnt).Cells("CheckSum").Value = dr("TTotal").ToString
                cnt += 1
            Next
        Else
            ' Only the status line reports the empty result; the grid stays cleared.
            UpdateStatus("No data has yet to be loaded for this company", "Red")
        End If
        currDS.Close()
    End Sub

    Private Sub cboCompanies_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCompanies.SelectedIndexChanged
    End Sub

    Private Sub Tabmappingstats_TabIndexChanged(sender As Object, e As EventArgs) Handles myTabs.TabIndexChanged
    End Sub

#End Region 'MapOnly

#Region "Tools"

    Private Sub ManageCytezaSourceToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ManageCytezaSourceToolStripMenuItem1.Click
        ' Access is recorded under "CytezaSource" for the partner before the dialog opens.
        License.CaptureModuleAccess("CytezaSource", CStr(lPartnerSettings.Partnerid), lPartnerSettings.errRepositoryConnectionString)
        Dim xfrmCytezaSource As New FrmCYTEZASource(lPartnerSettings)
        xfrmCytezaSource.ShowDialog()
    End Sub

    Private Sub ManageModelDefinitionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ManageModelDefinitionToolStripMenuItem.Click
        License.CaptureModuleAccess("CytezaModel", CStr(lPartnerSettings.Partnerid), lPartnerSettings.errRepositoryConnectionString)
        Dim xfrmCytezaModel As frmCYTEZAModel
        ' Partner 8 gets the model form constructed with False and every other partner with True;
        ' the read-only menu further down uses the same rule.
        If iPartnerId = 8 Then
            xfrmCytezaModel = New frmCYTEZAModel(False, lPartnerSettings)
        Else
            xfrmCytezaModel = New frmCYTEZAModel(True, lPartnerSettings)
        End If

        xfrmCytezaModel.ShowDialog()
    End Sub

    Private Sub MiscCountsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MiscCountsToolStripMenuItem.Click
        Dim sSQL As String = ""
        If Not lPartnerSettings.isSuccessFulSetup Then
            UpdateStatus("Function not currently available", "")
            Exit Sub
        End If
        Try
            ' sys.tables with type 'U' lists user tables, so zero rows means miscCounts is absent
            ' and the dialog is never opened.
            sSQL = "select * from sys.tables where name = 'miscCounts' and type = 'U'"
            If modSQLFunctions.getDatabaseRecordsSQL(lPartnerSettings.glxRepositoryConnectionString, sSQL).Rows.Count = 0 Then
                UpdateStatus("Required table: MISCCOUNTS not found on target server", "Red")
                Exit Sub
            End If
            Dim xfrmCounts As New frmCounts(lPartnerSettings.glxRepositoryConnectionString)
            xfrmCounts.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' explicitly.
            xfrmCounts.Dispose()
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

    Private Sub GoalsToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles GoalsToolStripMenuItem.Click
        Dim sSQL As String = ""
        If Not lPartnerSettings.isSuccessFulSetup Then
            UpdateStatus("Function not currently available", "")
            Exit Sub
        End If
        ' Unlike the misc counts handler, this one records module access, and only after the setup
        ' check passes.
        License.CaptureModuleAccess("Goals", CStr(lPartnerSettings.Partnerid), lPartnerSettings.errRepositoryConnectionString)
        Try
            sSQL = "select * from sys.tables where name = 'metricgoals' and type = 'U'"
            If modSQLFunctions.getDatabaseRecordsSQL(lPartnerSettings.glxRepositoryConnectionString, sSQL).Rows.Count = 0 Then
                UpdateStatus("Required table: METRICGOALS not found on target server", "Red")
                Exit Sub
            End If
            Dim xfrmGoals As New frmGoals(lPartnerSettings.glxRepositoryConnectionString)
            xfrmGoals.ShowDialog()
            xfrmGoals.Dispose()
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

#End Region 'Tools

#Region "Environment"

    Public Sub SetEnvMode()
        ' The label shows the setting as typed, while the Select compares it upper-cased, so "dev"
        ' and "DEV" both choose the DEV case.
        lblDevMode.Text = My.Settings.DevMachine
        Select Case UCase(My.Settings.DevMachine)
            Case "DEV"
                strEnv = "DEV"
                lblDevMode.Visible = True
            Case "UAT"
                strEnv = "UAT"
                lblDevMode.Visible = True
            ' Only PROD sets strOrderBy to "ASC" and hides the mode label; DEV and UAT leave
            ' strOrderBy unchanged.
            Case "PROD"
                strEnv = "Prod"
                lblDevMode.Visible = False
                strOrderBy = "ASC"
            Case Else
                strEnv = ""
                ' Any other setting value shows a message and then End stops the application at
                ' once.
                MsgBox("Invalid mode setting", MsgBoxStyle.OkOnly)
                End
        End Select
    End Sub

#End Region 'Environment

#Region "Licensing"
    ''' <summary>
    '''     We have to do some licensing resets. This is due to the fact that a client UAT can potentially have a privledged
    '''     license because our dev partner
    '''     when they install the software sets it up has a higher license amount. What happens then once the client enables
    '''     google is when you go to get a data
    '''     refresh the license will register as being invalid. The people and builds do not match.
    ''' </summary>
    Public Sub ResyncClientUATwithCustomerLicenses()
        ' Builds one list of companies from both repositories and inserts into tblCustomerLicenses
        ' each pk and module pair the licence server lacks. It then runs usp_ResyncActivationCodes
        ' and adds partner licence rows.
        Try

            Dim sSQL As String
            ' GUIDType decides the module id: F gives '2', U gives '17', Q gives '15', and any
            ' other type passes through as its own value. A 'Q' company therefore gets module
            ' '15'.
            sSQL = "SELECT ActiveFileGUID as pk, CompanyName, GUIDType,  case GUIDTYpe when 'F' then '2' when 'U' then '17' when 'Q' then '15' else GUIDTYPE  end  as moduleid  FROM dbo.Company "
            Dim dtClient As New DataTable
            dtClient = getDatabaseRecordsSQL(lPartnerSettings.glxRepositoryConnectionString, sSQL)

            Dim strw As String = ""
            ' Builds a NOT IN filter from every client pk; for pks A and B it becomes " where
            ' Sourcepk not in ('A','B')". With no client rows strw stays blank and the next query
            ' returns every ahapointers row.
            For Each drr As Object In dtClient.Rows
                If strw = "" Then
                    strw = " where  Sourcepk not in ('" & Replace(drr("pk").ToString, "'", "''") & "'"
                Else
                    strw = strw & ",'" & Replace(drr("pk").ToString, "'", "''") & "'"
                End If
            Next

            If strw <> "" Then
                strw = strw & ")"
            End If

            ' Every row taken from ahapointers is typed 'F' with module '17', whatever its source.
            sSQL = " Select distinct Sourcepk as pk, sourcename as CompanyName, 'F' as GUIDType , '17' as moduleid from ahapointers" & strw
            Dim dtServer As New DataTable
            dtServer = getDatabaseRecordsSQL(lPartnerSettings.cytezaRepositoryConnectionString, sSQL)

            Dim dtSelect As DataTable
            ' Copy keeps dtClient untouched; Merge appends the server rows, matched by the shared
            ' aliases pk, CompanyName, GUIDType and moduleid.
            dtSelect = dtClient.Copy

            dtSelect.Merge(dtServer)

            Dim i As Integer = 0
            For Each drr As Object In dtSelect.Rows
                Dim dtExist As New DataTable
                ' One lookup per merged row; a pair already on the licence server is skipped, so
                ' rerunning the method does not add duplicates for existing pairs.
                dtExist = getDatabaseRecordsSQL(License.strLicenseServerdsn, "select * from tblCustomerlicenses where LicenseGuid=" & Q(drr("pk").ToString) & " and ModuleID=" & Q(drr("moduleid").ToString))
                If dtExist.Rows.Count = 0 Then
                    i += 1
                    Dim sSQLup As String
                    ' The row takes customer and partner ids from form state, DateCreated from Now
                    ' in the local culture's text format, and isBeingTransferred 0.
                    sSQLup = "INSERT INTO dbo.tblCustomerLicenses( " & _
                                "LicenseGuid  " & _
                              ",ModuleID  " & _
                              ",QBCompanyName_machinename  " & _
                              ",GUIDType  " & _
                              ",Customerid  " & _
                              ",DateCreated  " & _
                              ",PartnerId  " & _
                              ",isBeingTransferred " & _
                            ") Values (" & Q(drr("pk").ToString) & "," & _
                                                Q(drr("moduleid").ToString) & "," & _
                                                Q(ic(drr("companyname").ToString)) & "," & _
                                                 Q(drr("GUIDType").ToString) & ",'" & _
                                                 iCustId.ToString & "','" & _
                                                 Now.ToString & "','" & _
                                                 iPartnerId.ToString & "',0)"

                    modDBFunctions.ExecuteNonQuerySql_inMSSQL(sSQLup, License.strLicenseServerdsn, True)
                End If
            Next
        Catch ex As Exception
            ' Failures are only logged; the stored procedure and partner licence inserts below
            ' still run because they sit outside the Try.
            writeOutToLog("Issue syncing the UAT environment that we did not anticipate. STOP and contact support to get the UAT environment setup", True)
        End Try
        modDBFunctions.ExecuteNonQuerySql_inMSSQL("exec usp_ResyncActivationCodes", License.strLicenseServerdsn, True)

        UpdateStatus("UAT Licenses are now in sync with your UAT customer database", "")
        Dim i1 As Integer
        ' Twenty passes of five inserts add 100 rows for iPartnerId: twenty each of module C type
        ' M and modules 2, 15, 16 and 17 type F.
        For i1 = 1 To 20
            License.ExecuteNonQuerySql_dtUsage("insert into tblPartnerLicenses (PartnerId,ModuleId,GuidType) values (" & iPartnerId.ToString & ",'C','M')")
            License.ExecuteNonQuerySql_dtUsage("insert into tblPartnerLicenses (PartnerId,ModuleId,GuidType) values (" & iPartnerId.ToString & ",'2','F')")
            License.ExecuteNonQuerySql_dtUsage("insert into tblPartnerLicenses (PartnerId,ModuleId,GuidType) values (" & iPartnerId.ToString & ",'15','F')")
            License.ExecuteNonQuerySql_dtUsage("insert into tblPartnerLicenses (PartnerId,ModuleId,GuidType) values (" & iPartnerId.ToString & ",'16','F')")
            License.ExecuteNonQuerySql_dtUsage("insert into tblPartnerLicenses (PartnerId,ModuleId,GuidType) values (" & iPartnerId.ToString & ",'17','F')")
        Next
    End Sub

#End Region 'Licensing

#Region "New Menu Items"



    Private Sub ManagePartnerScreensToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ManagePartnerScreensToolStripMenuItem.Click
        ' Opened with the current customer id and isLicensed True; the read-only variant below
        ' passes customer 0 and False.
        Dim frmPartnerEdit As New frmPartnerPCData(lPartnerSettings, False, iCustId)
        frmPartnerEdit.isLicensed = True
        frmPartnerEdit.ShowDialog()
        frmPartnerEdit.Dispose()
        ' Partner properties are reloaded after the dialog; a successful setup re-enables the
        ' delete, update and open buttons, but a failed one does not disable them.
        lPartnerSettings.RefreshPartnerproperties(License.getCustomersPartnerId(), True)
        If lPartnerSettings.isSuccessFulSetup Then
            btnDeleteCompany.Enabled = True
            btnUpdate.Enabled = True
            btnOpenCyteza.Enabled = True
        End If
    End Sub

    Private Sub ConsultantMaintToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConsultantMaintToolStripMenuItem.Click
        Dim frmPartnerEdit As New frmConsultantLicenses
        frmPartnerEdit.ShowDialog()
        frmPartnerEdit.Dispose()
    End Sub

    ''' <summary>
    ''' Runs once the form is shown. Partner machines may see the latest release note; other
    ''' machines must run exactly the major.minor version in lPartnerSettings.MinAppVersion, or the
    ''' process ends after a notice.
    ''' </summary>
    Private Sub MyMainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Dim dt As DataTable
            dt = modSQLFunctions.getDatabaseRecordsSQL(License.strLicenseServerdsn, "Select  count(*) as cnt from INFORMATION_SCHEMA.tables where table_name = 'tblReleaseNotes'")
            ' Stops quietly when the licence server has no tblReleaseNotes table.
            If dt.Rows(0)("cnt") = 0 Then Exit Sub
            If License.isPartner(License.MachineGUID) Then
                ' An aggregate with no GROUP BY returns one row, so the branch below is taken
                ' whenever the query succeeds.
                dt = modSQLFunctions.getDatabaseRecordsSQL(License.strLicenseServerdsn, "Select max(version) as version from tblreleaseNotes where product = 'ElveNix'")
                If dt.Rows.Count = 1 Then
                    strUpdateVersion = dt.Rows(0)("Version").ToString
                    ' No note is shown when the running version already equals the latest
                    ' release-note version.
                    If strUpdateVersion = strThisRunningVersion Then
                        Exit Sub
                    End If


                    ' The note is also skipped when the latest version equals the value GetSysParm
                    ' returns for ReleaseNotes on the MACHINE scope.
                    If Not dt.Rows(0)("Version").ToString = modDBFunctions.GetSysParm("ReleaseNotes", "MACHINE", "", False) Then
                        Dim frmReleaseNote As New frmReleaseNote(lPartnerSettings)
                        frmReleaseNote.cboVersion.Visible = False
                        frmReleaseNote.lblVersion.Visible = True
                        frmReleaseNote.lblVersion.Text = dt.Rows(0)("Version").ToString
                        frmReleaseNote.chkShow.Visible = True
                        frmReleaseNote.ShowDialog()
                        frmReleaseNote.Dispose()
                    End If
                End If
            Else
                ' if we are null then get out
                If lPartnerSettings.MinAppVersion = "" Then
                    Exit Sub
                Else
                    Dim mm As String
                    mm = String.Format(My.Application.Info.Version.Major() & "." & My.Application.Info.Version.Minor())
                    ' A plain string comparison, so "3.4" matches only a setting of exactly "3.4".
                    If mm = lPartnerSettings.MinAppVersion Then
                        Exit Sub
                    Else
                        Dim frmReleaseNote As New frmReleaseNote(lPartnerSettings)
                        frmReleaseNote.cboVersion.Visible = False
                        frmReleaseNote.lblVersion.Visible = True
                        frmReleaseNote.lblVersion.Text = lPartnerSettings.MinAppVersion
                        frmReleaseNote.cboVersion.Text = lPartnerSettings.MinAppVersion
                        frmReleaseNote.chkShow.Visible = True
                        frmReleaseNote.initform()
                        frmReleaseNote.ShowDialog()
                        frmReleaseNote.Dispose()
                        ' A setting without a dot gets ".0" appended because Version needs at
                        ' least major and minor, so "3" becomes 3.0. Running 3.4 against 3.0 takes
                        ' the downgrade path; running 2.9 takes the upgrade path. Both paths end
                        ' the process.
                        If New Version(mm) > New Version(If(lPartnerSettings.MinAppVersion.Contains("."), lPartnerSettings.MinAppVersion, lPartnerSettings.MinAppVersion & ".0")) Then
                            writeOutToLog("The version you have installed is higher than the partner supports. You must downgrade to continue")
                            Dim mhelp As New frmHelp
                            mhelp.lblFieldName.Text = "Your Partner does not support this version. Install Version: " & lPartnerSettings.MinAppVersion
                            mhelp.ShowDialog()
                            mhelp.Dispose()
                            End
                        Else
                            Dim mhelp As New frmHelp
                            mhelp.lblFieldName.Text = "Your Partner does not support this version anymore. Install Version: " & lPartnerSettings.MinAppVersion
                            mhelp.ShowDialog()
                            mhelp.Dispose()
                            writeOutToLog("The version you have installed is lower than the partner supports. You must upgrade to continue")
                            End
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any exception, including a MinAppVersion that Version cannot parse, is logged
            ' without stopping and startup continues.
            writeOutToLog("Error Trying to show release notes.... ", False)
        End Try
    End Sub

    Private Sub ReleaseNotesToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ReleaseNotesToolStripMenuItem1.Click
        Dim xfrmListNote As New frmReleaseNoteAdmin
        xfrmListNote.ShowDialog()
        xfrmListNote.Dispose()
    End Sub

#End Region 'New Menu Items

#Region "AutoUpdate"

    Private Sub CheckForUpdatesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click
        Try
            ' The download runs only when CheckUpdateRequirement returns False for the running
            ' version.
            If Not CheckUpdateRequirement(strThisRunningVersion) Then
                Cursor = Cursors.WaitCursor
                Dim filename As String = ""
                UpdateStatus("DownLoading File....", "")
                Refresh()
                ' The returned file name is shown in the status line, or an error message when no
                ' name comes back.
                filename = DownLoadfilefromWeb("max")
                If filename = "" Then
                    UpdateStatus("Issue while downloading file. Contact Support", "Red")
                Else
                    UpdateStatus("New MSI File Downloaded at: " & filename, "")
                End If
                Cursor = Cursors.Arrow
            Else
                UpdateStatus("You are running the most current version", "")
            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub


#End Region 'AutoUpdate

#Region "PartnerOnBoarding"

    Private Sub PartnerOnBoardToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PartnerOnBoardToolStripMenuItem.Click
        ' The onboarding form is given Nothing rather than the current partner settings.
        Dim frmAddDeactivate As New frmPartnerNew(Nothing)
        frmAddDeactivate.ShowDialog()
        frmAddDeactivate.Dispose()
    End Sub


#End Region 'PartnerOnBoarding

#Region "Initial Load"


    Private Sub cboCompanies_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboCompanies.SelectionChangeCommitted
        ' SelectionChangeCommitted fires only for user changes, so lblLicense follows user picks;
        ' the clipboard copy and company deletion both read this label.
        lblLicense.Text = cboCompanies.SelectedValue
    End Sub


#End Region 'Initial Load

#Region "Company"

    Private Sub getLastLoadDate()
        Dim strWhere As String = ""
        Dim strSQL As String
        Dim dtBase As DataTable


        ' Runs the same load-statistics query as UpdateQBdata for the selected company and clears
        ' dgQBdata, but adds no rows.
        strWhere = " where activefileguid = '" & Replace(Convert.ToString(cboCompanies.SelectedValue), "'", "''") & "'"
        strSQL = "select * from vw_Loadstats " & strWhere & " order by companyname , TYEAR desc, TMONTH desc"
        dtBase = modSQLFunctions.getDatabaseRecordsSQL(lPartnerSettings.glxRepositoryConnectionString, strSQL)
        writeOutToLog("tabQBdata limied to: " & strWhere)
        dgQBdata.Rows.Clear()
        If dtBase.Rows.Count > 0 Then
        End If
    End Sub

#End Region 'Company

#Region "Menus"

    Private Sub ManageModelreadOnlyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ManageModelreadOnlyToolStripMenuItem.Click
        Dim xfrmCytezaModel As frmCYTEZAModel
        ' Same partner-8 rule as the licensed model menu, without recording module access.
        If iPartnerId = 8 Then
            xfrmCytezaModel = New frmCYTEZAModel(False, lPartnerSettings)
        Else
            xfrmCytezaModel = New frmCYTEZAModel(True, lPartnerSettings)
        End If

        xfrmCytezaModel.ShowDialog()
    End Sub
    Private Sub CustomizeElveNixReadOnlyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CustomizeElveNixReadOnlyToolStripMenuItem.Click
        ' The read-only customisation screen is opened for customer 0 with isLicensed False.
        Dim xfrmCustomizeCyteza As New frmPartnerPCData(lPartnerSettings, False, 0)
        xfrmCustomizeCyteza.isLicensed = False
        xfrmCustomizeCyteza.ShowDialog()
        xfrmCustomizeCyteza.Dispose()
    End Sub

    Private Sub UpdateGLTransactionYearToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdateGLTransactionYearToolStripMenuItem.Click
        Dim maxyear As Integer
        Try
            ' The prompt defaults to the current year.
            maxyear = DateAndTime.Year(Date.Now)
            Dim nYear As String = InputBox("Input Max Year for GL", "Update GL", maxyear)
            ' Non-numeric input is logged rather than sent; the year travels as a SqlParameter,
            ' not as text inside the SQL.
            If IsNumeric(nYear) Then
                Dim sQLString As String
                sQLString = "EXEC usp_UpdateTransactionYear @MaxYear"
                Dim alParameterList As New List(Of SqlParameter)
                alParameterList.Add(New SqlParameter("@MaxYear", nYear))
                ExecuteNonQuery(lPartnerSettings.glxRepositoryConnectionString, sQLString, alParameterList)
                MsgBox("GL Transaction Dates Updated Successfully")
            Else
                writeOutToLog("Invalid max Year ", True)
            End If

        Catch ex As Exception
            writeOutToLog(ex, False)
        End Try
    End Sub

    Private Sub ReviewErrorsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReviewErrorsToolStripMenuItem.Click
        If Not lPartnerSettings.isSuccessFulSetup Then
            UpdateStatus("Function not currently available", "")
            Exit Sub
        End If

        Dim xfrmError As New frmErrorReview(lPartnerSettings)
        xfrmError.ShowDialog()
        xfrmError.Dispose()
        ' The notification count resets to 0 once the review dialog closes.
        lblNotifications.Text = 0
    End Sub

#End Region 'Menus

#Region "CustomerSelection"

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        ' Copies the licence GUID shown in lblLicense, trimmed of surrounding spaces.
        My.Computer.Clipboard.SetText(Trim(lblLicense.Text))
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnDeleteCompany.Click
        Try
            Dim iresult As MsgBoxResult
            Dim strsql As String
            Dim dtCo As DataTable
            Dim strGuidType As String

            ' DefaultButton2 makes No the default choice, so pressing Enter cancels the deletion.
            iresult = MsgBox("Warning! You will need a new activation code to  re-add a company. Okay to proceed?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Deleting a Company")

            Select Case iresult
                Case MsgBoxResult.Yes


                    ' The GUID type is read from the cyteza repository, and exactly one matching
                    ' company row is required before anything is deleted.
                    strsql = "Select GuidType from company where activefileguid = '" & Replace(lblLicense.Text, "'", "''") & "'"
                    dtCo = getDatabaseRecordsSQL(lPartnerSettings.cytezaRepositoryConnectionString, strsql)
                    If dtCo.Rows.Count <> 1 Then
                        UpdateStatus("Unable to locate Company Guid Id", "Red")
                        Exit Sub
                    Else
                        strGuidType = dtCo.Rows(0)("GuidType").ToString
                    End If
                    ' The activation code is looked up before any deletion so it is on hand for
                    ' the tblPartnerLicenses update below.
                    Dim strActivationCode As String = lookupActivationCodeByGuidType(lblLicense.Text, strGuidType)
                    Dim alParameterList As New List(Of SqlParameter)
                    alParameterList.Add(New SqlParameter("@guid", Trim(lblLicense.Text)))

                    Cursor = Cursors.WaitCursor

                    ' Deletion runs in this order: the GL store, then the CYTEZA store, then the
                    ' licence tables. A non-zero result throws, so each later step runs only after
                    ' every earlier step returned 0.
                    Dim intRet As Integer = ExecuteSqlScalar(lPartnerSettings.glxRepositoryConnectionString, "exec sp_DeleteCompanyGL @guid", alParameterList)
                    If intRet <> 0 Then
                        Throw New Exception("Failed to delete company")
                    End If
                    intRet = ExecuteSqlScalar(lPartnerSettings.cytezaRepositoryConnectionString, "exec sp_DeleteCompanyCYTEZA @guid", alParameterList)
                    If intRet <> 0 Then
                        Throw New Exception("Failed to delete company")
                    End If

                    ' The licence rows for this GUID are removed from tblCustomerLicenses.
                    strsql = "Delete from tblCustomerLicenses  where LicenseGuid = '" & ic(lblLicense.Text) & "'"
                    If IsTesting Then writeOutToLog("frmPartnerDeactivate_btnDeactivate_Click : " & strsql)
                    License.ExecuteNonQuerySql_dtUsage(strsql)

                    ' The partner licence holding this activation code has its customer id,
                    ' licence GUID and notes set to null.
                    strsql = "Update tblPartnerLicenses set Customerid = null, licenseGuid = null, notes = null where ActivationCode = '" & ic(strActivationCode) & "'"
                    If IsTesting Then writeOutToLog("frmPartnerDeactivate_btnDeactivate_Click : " & strsql)
                    License.ExecuteNonQuerySql_dtUsage(strsql)

                    ' The company list is reloaded so the deleted company no longer appears.
                    updateCompanyList(iCustId, cboGuidType.SelectedValue)
                    Cursor = Cursors.Arrow
                Case MsgBoxResult.No
                    Exit Sub
            End Select
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub
    Private Sub lblNotifications_MouseHover(sender As Object, e As EventArgs) Handles lblNotifications.MouseHover
        ToolTip1.SetToolTip(lblNotifications, "New Notifications")
    End Sub

    Public Sub TrialModeCode(icustid As Integer, isVersionOk As Boolean)
        Dim dtCustomerSince As Date  'this determines if you are outside of trial period
        Try
            Dim sSQLLoc As String
            Dim dtLoc As DataTable

            ' The customer id is an Integer, so it is appended to the SQL without quotes.
            sSQLLoc = "Select CustomerSince from tblCustomers where customerid = " & icustid

            ' There are four paths. Trial with CYTEZAOnly shows the trial panel. CYTEZAOnly without
            ' trial opens CYTEZA and ends the process. Trial without CYTEZAOnly shows the panel with the
            ' partner number. Anything else shows the normal tabs and company list.
            If isTrialMode And lPartnerSettings.CYTEZAOnly Then

                ' CustomerSince is read only in this branch; the trial-without-only-mode branch
                ' below shows dtCustomerSince at its default value.
                dtLoc = getDatabaseRecordsSQL(License.strLicenseServerdsn, sSQLLoc)
                If dtLoc.Rows.Count = 1 Then
                    dtCustomerSince = CDate(dtLoc.Rows(0)("CustomerSince"))
                Else
                    lblTrialMessage.Text = "Your trial appears to be over, you must activate a license to continue"
                    btnOpenMapperinTrial.Enabled = False
                End If
                myTabs.Visible = False
                mnuTools.Visible = False
                ' The trial panel is placed, shown and docked to fill the form while the tabs and
                ' tools menu are hidden.
                plTrialMode.Left = 12
                plTrialMode.Top = 21
                plTrialMode.Visible = True
                plTrialMode.Dock = DockStyle.Fill
                lblTrialMessage.Text = "Thanks for taking the time to do a trial run of our CYTEZA tool  !"
                lblTrialStarted.Text = "Your trial started on : " & dtCustomerSince.ToShortDateString
                Me.Height = 540
                ' DateDiff counts whole days, so a trial that began 31 days ago is over (31 > 30)
                ' and the open button is disabled, while one that began 30 days ago stays enabled.
                If CShort(DateDiff(DateInterval.Day, dtCustomerSince, Now)) > 30 Then
                    lblTrialMessage.Text = "Your trial is over, you must activate a license to continue"
                    btnOpenMapperinTrial.Enabled = False
                End If
            ElseIf lPartnerSettings.CYTEZAOnly Then
                ' End terminates the process as soon as OpenCyteza returns, so the main form is never
                ' used in this mode.
                OpenCyteza(isVersionOk)
                End
            ElseIf isTrialMode Then
                lblTrialStarted.Text = "Your trial started on : " & dtCustomerSince.ToShortDateString
                lblTrialMessage.Text = "You do not have a valid trial. You are set to trial with partner #: " & lPartnerSettings.Partnerid.ToString
                plTrialMode.Visible = True
                Me.Height = 540
            Else
                Me.Height = 540
                myTabs.Dock = DockStyle.Fill
                plTrialMode.Visible = False
                ' Only the normal path loads the company list and the unmapped count.
                updateCompanyList(icustid, cboGuidType.SelectedValue)
                ShowUnmappedCount()
            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub


#End Region 'CustomerSelection

#Region "Manage Trial Run"

    Private Sub Button1_Click_2(sender As Object, e As EventArgs) Handles btnOpenMapperinTrial.Click
        ' The trial panel's button always calls OpenCyteza with True.
        OpenCyteza(True)
    End Sub

#End Region 'Manage Trial Run

End Class
