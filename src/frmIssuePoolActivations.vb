''' <summary>
''' Lets a user move a partner's unassigned license rows, those whose moduleid is "POOL", onto a
''' chosen poolable module. On load it fills the partner list, then the module list. It then counts
''' that partner's pool rows and offers 1 up to that count in the count list. Committing a module
''' choice sets the guidtype letter that Assign writes along with the moduleid. Assign updates that
''' many pool rows one by one and then recounts. getPoolLicCnt must run before buildCounter, because
''' buildCounter reads the iPoolCount that getPoolLicCnt stores.
''' </summary>
Public Class frmIssuePoolActivations
    Inherits System.Windows.Forms.Form

    Public License As LicenseManagement
    ''' <summary>
    ''' Set only in cboModules_SelectionChangeCommitted; btnAssign writes whatever value it holds at
    ''' that moment.
    ''' </summary>
    Dim sGuidType As String = ""
    Dim iPartnerid As Integer = 0
    ''' <summary>
    ''' Number of pool rows for the selected partner, stored by getPoolLicCnt and used by
    ''' buildCounter as the highest selectable count.
    ''' </summary>
    Dim iPoolCount As Integer = 0
    Dim lpartnersettings As PartnerSettings

    ''' <summary>
    ''' The partner id decides which customers buildPartners lists: id 1 sees every customer that
    ''' has a partner id, any other id sees only its own rows.
    ''' </summary>
    Public Sub New(pPartnersettings As PartnerSettings, pPartnerId As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        iPartnerid = pPartnerId
        lpartnersettings = pPartnersettings

    End Sub

    Private Sub frmIssuePartnerActivations_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        License = New LicenseManagement
        Dim pApplicationName As String = My.Application.Info.ProductName.ToString()

        Me.CenterToScreen()
        Me.BackColor = Color.White
        UpdateStatus("")

        Try


            ' buildPartners selects the first row, so cboPartners.SelectedValue is set before
            ' getPoolLicCnt puts it into its query.
            buildPartners()
            buildModules()
            getPoolLicCnt()
            buildCounter()

            cboPartners.DropDownStyle = ComboBoxStyle.DropDownList
            cboModules.DropDownStyle = ComboBoxStyle.DropDownList
            cboCount.DropDownStyle = ComboBoxStyle.DropDownList

            Me.lblModeText.Text = My.Settings.DevMachine

            UpdateStatus("Select the module to add Activations to")
            Try
                ' A missing or unreadable logo is only logged, so the form still opens.
                PictureBox1.Image = Image.FromFile(lpartnersettings.LogoFilename.ToString)
            Catch ex As Exception
                modStandardFunctions.writeOutToLog(ex)
            End Try

        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, True)
        End Try

    End Sub

    Private Sub buildPartners()
        Dim strsql As String = ""

        Try

            If iPartnerid = 1 Then
                strsql = "Select PartnerID, CompanyName from tblCustomers where  partnerid IS NOT NULL"

            Else
                strsql = "Select PartnerID, CompanyName from tblCustomers where partnerId = " & iPartnerid & " order by CompanyName"

            End If

            Dim dttemp As DataTable = License.getDtUsageData(strsql, "")

            cboPartners.Items.Clear()
            If dttemp.Rows.Count > 0 Then
                cboPartners.DataSource = dttemp
                cboPartners.ValueMember = "PartnerID"
                cboPartners.DisplayMember = "CompanyName"
                ' When the query returns no rows the DataSource is left unset, so the partner list
                ' stays empty and SelectedValue has no value.
                cboPartners.SelectedIndex = 0
            End If

        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, True, "Error in FrmPartnerPoolActivations_buildPartners: " & strsql)
        End Try

    End Sub
    Private Sub buildModules()
        Dim strsql As String = ""

        Try
            cboModules.DataSource = Nothing

            strsql = "Select ModuleID, ModuleName from tblModuleNames where ispoolable = 1 order by ModuleName"
            Dim dttemp As DataTable = License.getDtUsageData(strsql, "")
            cboModules.Items.Clear()
            If dttemp.Rows.Count > 0 Then
                cboModules.DataSource = dttemp
                cboModules.ValueMember = "ModuleID"
                cboModules.DisplayMember = "ModuleName"
                ' SelectionChangeCommitted fires only on a user choice, so setting the value here
                ' does not set sGuidType.
                cboModules.SelectedValue = 0

            End If

        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, True, "Error in FrmIssuePartnerActivations_buildModules: " & strsql)
        End Try


    End Sub
    Private Sub buildCounter()

        cboCount.Items.Clear()

        Try
            ' For example, a pool count of 3 gives the items 1, 2 and 3. A count of 0 gives the
            ' single item 0, so SelectedIndex 0 always exists.
            If iPoolCount > 0 Then
                For i = 1 To iPoolCount
                    cboCount.Items.Add(i)
                Next
            Else
                cboCount.Items.Add(0)
            End If
            cboCount.SelectedIndex = 0
        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex)
        End Try

    End Sub
    Public Sub UpdateStatus(ByVal strNewStatus As String, Optional ByVal strcolor As String = "")

        ' An empty colour name means black; any other name is resolved by getColor.
        If strcolor = "" Then
            Me.Statusbar.ForeColor = Color.Black
        Else
            Me.Statusbar.ForeColor = modStandardFunctions.getColor(strcolor)
        End If

        Me.Statusbar.Text = strNewStatus
        Me.LastTime.Text = Now.ToShortTimeString

    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()

    End Sub

    Private Sub btnAssign_Click(sender As Object, e As EventArgs) Handles btnAssign.Click
        Dim strsql As String = ""
        Try
            ' DefaultButton2 makes No the default answer, so pressing Enter does not assign.
            If MsgBox("OK to assign licenses from Pool?", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, Application.ProductName) = vbYes Then

                strsql = "Select ActivationCode  from tblPartnerLicenses where upper(moduleid) = 'POOL' " &
                            " and partnerid = " & cboPartners.SelectedValue

                Dim dttemp As DataTable = modSQLFunctions.getDatabaseRecordsSQL(License.strLicenseServerdsn, strsql)

                ' The count text is converted to a number for the loop bound. With 3 chosen, i
                ' runs from 0 to 2 and updates the first three pool rows returned. Each row is
                ' matched by its ActivationCode.
                For i As Integer = 0 To cboCount.Text.ToString - 1
                    strsql = "update tblPartnerLicenses set moduleid = '" & Replace(cboModules.SelectedValue.ToString, "'", "''") & "' , guidtype = '" & sGuidType & "'" &
                                " where ActivationCode = '" & Replace(dttemp.Rows(i).Item("ActivationCode").ToString, "'", "''") & "'"
                    If GlobalVars.IsTesting Then
                        modStandardFunctions.writeOutToLog("FrmIssuePartnerActivations_btnAssign : " & strsql)
                    End If
                    License.ExecuteNonQuerySql_dtUsage(strsql)
                Next

                ' Rows moved off POOL no longer count, so recounting and rebuilding keeps the
                ' count list within what remains.
                getPoolLicCnt()
                buildCounter()
            End If

            UpdateStatus("Activations Added.")
        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, True, "Error in FrmIssuePartnerActivations_btnAssign: " & strsql)
        End Try

    End Sub

    Private Sub cboModules_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboModules.SelectedIndexChanged
    End Sub
    Private Sub getPoolLicCnt()
        ' Counts the selected partner's rows whose moduleid reads POOL in any letter case,
        ' matching the filter btnAssign uses.
        Dim strsql As String = "Select count(*) as LicCount from [tblPartnerLicenses] where upper(moduleid) = 'POOL' and partnerid = " & cboPartners.SelectedValue



        Try

            Dim dttemp As DataTable = modSQLFunctions.getDatabaseRecordsSQL(License.strLicenseServerdsn, strsql)

            lblLicAvailable.Text = dttemp.Rows(0).Item("LicCount").ToString()
            iPoolCount = CInt(dttemp.Rows(0).Item("LicCount").ToString())

            ' Assign is only enabled when there is at least one pool row to move.
            If iPoolCount = 0 Then
                btnAssign.Enabled = False
            Else
                btnAssign.Enabled = True
            End If

        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, True, "Unable to calculate Pool Licenses available fro Partner " & iPartnerid)
        End Try
    End Sub
    Private Sub cboPartners_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPartners.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Runs only on a user's pick, not on the DataSource binding in buildPartners. It rebuilds the
    ''' modules list first, then the count, then the count list, in the same order as load.
    ''' </summary>
    Private Sub cboPartners_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboPartners.SelectionChangeCommitted
        Try
            buildModules()
            getPoolLicCnt()
            buildCounter()
        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, True, "Error trying to update license options")
        End Try

    End Sub
    Private Sub cboModules_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboModules.SelectionChangeCommitted
        Dim strsql As String = ""

        Try
            strsql = "Select licensebyFile from tblModuleNames where moduleid = '" & Replace(cboModules.SelectedValue.ToString, "'", "''") & "'"

            Dim dttemp As DataTable = License.getDtUsageData(strsql, "")
            Dim GuidType As Boolean

            Dim row As Object
            ' If several rows come back the last one decides; if none come back GuidType stays
            ' False.
            For Each row In dttemp.Rows
                GuidType = CBool(row("licensebyFile").ToString())

            Next

            ' Module ids 15 and 16 take "Q" and "U" whatever their licensebyFile flag. Any other
            ' module gets "F" when licensebyFile is true and "M" otherwise; for example, module 16
            ' always gets "U".
            If cboModules.SelectedValue.ToString = "15" Then
                sGuidType = "Q"
            ElseIf cboModules.SelectedValue.ToString = "16" Then
                sGuidType = "U"
            ElseIf GuidType = True Then
                sGuidType = "F"

            Else
                sGuidType = "M"
            End If

        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, True, "Error in cboModules_SelectionChangeCommitted: " & strsql)

        End Try

    End Sub
End Class
