' Loads mapping source data from one of three sources, picked by radio button: an open QuickBooks
' session, a file, or a partner source row listed in the repository table tblSourceSQL. The
' constructor copies the connection strings and partner id from the settings it is given, and Load
' fills the two combo boxes. The import click runs the branch for the checked source and hands the
' work to CYTEZAManagement. Outcomes are reported through UpdateStatus, while the shared flags
' okToExit and isCanceled decide whether the form closes and whether the caller treats the load as
' finished.
Imports CDSAccess
Imports System.Data.SqlClient
Public Class FrmCYTEZAImport

    Private QBfm As New QBFileManagement
    Private CYTEZAMgmt As CYTEZAManagement
    Private lQBFunctions As QBFunctions
    Private lPartnerSettings As PartnerSettings
    ''' <summary>
    ''' Set to the QuickBooks option text or the file path only after that branch loads without
    ''' error; the partner branch never sets it.
    ''' </summary>
    Public strSourceDataLoaded As String = ""
    Public myLicActivate As New LicActivate
    Private serverdata(0, 2) As String
    Private strDestinationdsn As String = ""
    Dim strServerName, strPort, strDataBase, strUserName As String
    Private mStrCYTEZARepositoryDsn As String
    Private mStrGLXRepositoryDsn As String
    Private mpartnerid As Integer = 0
    Public pLicGuid As String = ""
    Public pModuleid As String = ""
    Public pActivationCode As String = ""
    Public pCustomerId As String = ""
    Public pGuidType As String = ""
    Public QBCompanyName As String = ""
    Private mMultistepStatus As New frmMultiStepStatus
    Public License As LicenseManagement
    Public iCustId As Integer = 0

    Public isCanceled As Boolean = True ' set true on load and false when loaded

    ''' <summary>
    ''' Read in the Finally of BtnImport_Click. Each failure path sets it False so the form stays
    ''' open for another try, and it is reset to True after every click.
    ''' </summary>
    Public okToExit As Boolean = True
    Public errFound As Boolean = False

    Private isActivated As Boolean = False

    ''' <summary>
    ''' lPartnerSettings is kept whole because the import click passes it to CYTEZAManagement and
    ''' buildPartnerDatabases reads its repository DSN name.
    ''' </summary>
    Public Sub New(ByVal PassedpartnerSettings As PartnerSettings)

        InitializeComponent()
        License = New LicenseManagement
        lPartnerSettings = PassedpartnerSettings
        mStrCYTEZARepositoryDsn = PassedpartnerSettings.cytezaRepositoryConnectionString
        mStrGLXRepositoryDsn = PassedpartnerSettings.glxRepositoryConnectionString
        mpartnerid = PassedpartnerSettings.Partnerid
    End Sub
    ''' <summary>
    ''' DropDownList style lets the user pick only the bound rows, so SelectedValue always comes
    ''' from the tables built below.
    ''' </summary>
    Private Sub FrmCYTEZAImport_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        CenterToScreen()
        Me.BackColor = Color.White
        cbQBooks.DropDownStyle = ComboBoxStyle.DropDownList
        cboPartnerDatabase.DropDownStyle = ComboBoxStyle.DropDownList

        buildQBOptions()
        buildPartnerDatabases()

        UpdateStatus("Select a Data Source File to be loaded")

    End Sub

    ''' <summary>
    ''' Returns without binding anything when no repository connection string is set. Otherwise it
    ''' first seeds a 'COA' row from the application settings if none exists, then binds every
    ''' tblSourceSQL row to the combo.
    ''' </summary>
    Private Sub buildPartnerDatabases()

        Dim myDt As New DataTable
        Dim strSql As String

        If mStrCYTEZARepositoryDsn = "" Then
            Exit Sub
        End If
        Dim mpartnerid As Integer = License.getCustomersPartnerId()
        strSql = "Select count(*) as cnt from tblsourcesql where sqlsourcename = 'COA'"
        myDt = getDatabaseRecordsSQL(mStrCYTEZARepositoryDsn, strSql)
        ' A count(*) query always returns exactly one row, so Rows(0) exists even when the table
        ' is empty.
        If myDt.Rows(0)("cnt") = 0 Then
            Dim strSourceSql As String = My.Settings.SourceSqlStatement
            Dim strSourcePKSql As String = My.Settings.SourcePKSQLStatement
            strSql = "Insert into tblSourceSQl (SQLSourceName,DSNName,SourceSQLStatement, SourcePKSqlStatement) " & _
                        "values('COA','" & ic(lPartnerSettings.cytezaRepositorydsn) & "','" & ic(strSourceSql) & "','" & ic(strSourcePKSql) & "')"
            ExecuteNonQuerySql_inMSSQL(strSql, mStrCYTEZARepositoryDsn, True)
        End If
        ' The CASE gives 'COA' for the COA row and 'SRC' for any other name. For example, a row
        ' named Sales yields 'SRC', and that value becomes the first argument to
        ' LoadahaMappingSource.
        strSql = "select  sqlsourcename, CASE sqlsourcename " & _
            " When 'COA' then 'COA' " & _
            " ELSE 'SRC' END as sourcetype from tblSourceSQl"
        myDt = getDatabaseRecordsSQL(mStrCYTEZARepositoryDsn, strSql)
        cboPartnerDatabase.DataSource = myDt
        cboPartnerDatabase.DisplayMember = "sqlsourcename"
        cboPartnerDatabase.ValueMember = "sourcetype"

        ' The COA seed above means the table normally holds at least one row for index 0.
        cboPartnerDatabase.SelectedIndex = 0

    End Sub
 
    Private Sub btnDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDevice.Click
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Title = "Select a file to import"
        Dim iResult As DialogResult = OpenFileDialog1.ShowDialog()
        If iResult = Windows.Forms.DialogResult.OK Then
            txtFileLocation.Text = OpenFileDialog1.FileName
        End If
    End Sub
    ''' <summary>
    ''' A file import needs a path. The other two sources need no typed input.
    ''' </summary>
    Private Sub BtnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnImport.Click
        If rbFile.Checked And txtFileLocation.Text = "" Then
            UpdateStatus("File Name Cannot be Blank", "Red")
            Exit Sub
        End If
        ' A new manager is built on each click, so its isCancelled flag starts fresh for every
        ' import.
        CYTEZAMgmt = New CYTEZAManagement(lPartnerSettings, "default")
        Dim strCommand As String = ""
        Dim sSourceInfo As String = ""
        Dim strCompanyName As String = ""
        Dim strResults As String = ""
        Try
           
            If rbQBooks.Checked = True Then
                Dim isQBRunning As Boolean = QBfm.isQuickBooksSessionRunning()
                ' With no QuickBooks session attached, okToExit is set False so the Finally leaves
                ' the form open.
                If isQBRunning = False Then
                    okToExit = False
                    UpdateStatus("Unable to attach to QB File selected", "Red")
                    Exit Sub
                End If
                ' The company file GUID is stored globally before the sync and account extraction
                ' run.
                GlobalVars.strGuidForCompanyFile = CStr(QBfm.GuidForCompanyFile)
                strCompanyName = CStr(QBfm.CompanyName)
                Dim strSource As String = CStr(cbQBooks.SelectedValue)
                Dim sync As New SyncData
                sync.GetSyncData(strSource)
                mMultistepStatus.AddStep("Extracting QB COA")
                mMultistepStatus.UpdateStepstatus("Extracting QB COA", "Running...")
                mMultistepStatus.Show()
                lQBFunctions = QBfm.mQBFunctions
                Dim accountMgmt As New QBAccountManagement(lQBFunctions, mMultistepStatus)

                accountMgmt.UpdateListofAccounts()

                ' The temporary accounts table is refreshed from the extracted list before the
                ' mapping source is loaded from QuickBooks.
                updateTmpTblAccounts("")
                mMultistepStatus.UpdateStepstatus("Extracting QB COA", "Complete")
                mMultistepStatus.Refresh()


                CYTEZAMgmt.LoadMappingSourceFromQB(strSource, strCompanyName, "")
                strSourceDataLoaded = cbQBooks.Text
                mMultistepStatus.Dispose()
            End If
            If rbFile.Checked Then
                ' The file goes to the local tables first; the model is then read from them.
                strResults = CYTEZAMgmt.loadFiletoLocalDb(txtFileLocation.Text)
                ' An empty string means success. The model is read only after the file has reached
                ' the local tables, and any non-empty text is shown as the error.
                If strResults = "" Then strResults = CYTEZAMgmt.LoadCYTEZAModel(False)
                If strResults <> "" Then
                    UpdateStatus(strResults, "Red")
                    okToExit = False
                    Exit Sub
                End If
                strSourceDataLoaded = txtFileLocation.Text
            End If
            If rbPartner.Checked Then
                Dim mymultistepstatus As New frmMultiStepStatus
                mymultistepstatus.Show()
                Me.Cursor = Cursors.WaitCursor
                Try
                    ' SelectedValue is the sourcetype ('COA' or 'SRC'), and Text is the
                    ' sqlsourcename shown in the combo.
                    strResults = CYTEZAMgmt.LoadahaMappingSource(CStr(cboPartnerDatabase.SelectedValue), cboPartnerDatabase.Text, sSourceInfo, mymultistepstatus, _
                                                     mStrCYTEZARepositoryDsn, mStrGLXRepositoryDsn, My.Settings.DevMachine, "Yes", myLicActivate)
                    Me.Cursor = Cursors.Arrow
                Finally
                    mymultistepstatus.Dispose()
                End Try

                ' Cancellation is checked before the error text, so a cancelled run shows its
                ' message and leaves isCanceled True.
                If CYTEZAMgmt.isCancelled Then
                    okToExit = False
                    isCanceled = True
                    UpdateStatus(strResults, "Red")
                    Exit Sub
                ElseIf strResults <> "" Then
                    UpdateStatus(strResults, "Red")
                    okToExit = False
                    Exit Sub
                End If
            End If
            ' Reached only when no branch exited early, which tells the caller the load completed.
            isCanceled = False

        Catch ex As Exception
            ' A thrown exception leaves okToExit as it was, so the Finally still closes the form
            ' while isCanceled stays True.
            writeOutToLog(ex, True, "Error Loading: CYTEZADataSource " & strCommand)
            mMultistepStatus.Dispose()
        Finally
            Me.Cursor = Cursors.Arrow
            ' The Finally also runs on every Exit Sub inside the Try, so each failure path has
            ' already set okToExit False by this point.
            If okToExit Then
                Me.Close()
            End If
            okToExit = True
        End Try
    End Sub

    
    ''' <summary>
    ''' An empty colour gives black text, and any other name goes through getColor. The time is
    ''' stamped on every call.
    ''' </summary>
    Public Sub UpdateStatus(ByVal strNewStatus As String, Optional ByVal strcolor As String = "")
        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = getColor(strcolor)
        End If

        Statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString

    End Sub

    ''' <summary>
    ''' Binds a single row, so the value is always "QBCOA". That value is passed to GetSyncData and
    ''' LoadMappingSourceFromQB.
    ''' </summary>
    Private Sub buildQBOptions()
        Dim myDt As New DataTable
        Dim oColumn As DataColumn

        oColumn = New DataColumn("Text")
        oColumn.DataType = GetType(System.String)
        myDt.Columns.Add(oColumn)

        oColumn = New DataColumn("Value")
        oColumn.DataType = GetType(System.String)
        myDt.Columns.Add(oColumn)

        myDt.Rows.Add("QB Chart of Accounts", "QBCOA")
        cbQBooks.DataSource = myDt
        cbQBooks.DisplayMember = "Text"
        cbQBooks.ValueMember = "Value"
        cbQBooks.SelectedIndex = 0

    End Sub

    Private Sub cboPartnerDatabase_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboPartnerDatabase.SelectedIndexChanged

    End Sub
End Class
