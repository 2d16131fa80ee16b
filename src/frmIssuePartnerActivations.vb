''' <summary>
''' Lets a user add activation rows for a partner to tblPartnerLicenses. At load, a
''' LicenseManagement instance is created and used to fill three drop-downs: partners from
''' tblCustomers, a module list headed by a pool entry, and a count from 1 to 50. Changing the
''' module selection looks up that module and sets sGuidType, which the Assign button then writes
''' into every inserted row. After a Yes/No confirmation, Assign runs one insert per counted
''' activation. Errors go to writeOutToLog along with the SQL that was being run.
''' </summary>
Public Class frmIssuePartnerActivations
    Public License As LicenseManagement
    ''' <summary>
    ''' Type code written with each insert. cboModules_SelectedIndexChanged keeps it in step with
    ''' the selected module, and it is empty for the pool entry.
    ''' </summary>
    Private sGuidType As String = ""
    Private Sub frmIssuePartnerActivations_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Created first because every build method below queries through it.
        License = New LicenseManagement()

        Dim strTitle As String = My.Application.Info.ProductName.ToString
        Me.CenterToScreen()
        Me.BackColor = Color.White
        UpdateStatus("")


        buildPartners()
        buildModules()
        buildCounter()

        cboPartners.DropDownStyle = ComboBoxStyle.DropDownList
        cboModules.DropDownStyle = ComboBoxStyle.DropDownList
        cboCount.DropDownStyle = ComboBoxStyle.DropDownList

        lblModeText.Text = My.Settings.DevMachine

    End Sub

    Private Sub buildPartners()
        Dim sSQL As String = ""

        Try

            sSQL = "Select PartnerID, CompanyName from tblCustomers where partnerId is not null order by CompanyName"

            With cboPartners
                Dim dt As DataTable = License.getDtUsageData(sSQL, "")
                .Items.Clear()
                ' With no rows, the list is left cleared and unbound.
                If dt.Rows.Count > 0 Then
                    .DataSource = dt
                    .ValueMember = "PartnerID"
                    .DisplayMember = "CompanyName"
                    .SelectedValue = 1
                End If
            End With
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in FrmIssuePartnerActivations_buildPartners: " & sSQL)
        End Try

    End Sub
    Private Sub buildModules()

        Dim sSQL As String = ""
        Dim dt As DataTable
        Dim dt2 As DataTable

        Try

            dt2 = New DataTable
            dt2.Columns.Add("Text", GetType(String))
            dt2.Columns.Add("Value", GetType(String))

            ' Added ahead of the modules so that index 0, selected below, is the pool entry.
            dt2.Rows.Add("Add to Pool Licenses", "POOL")

            sSQL = "Select ModuleID, ModuleName from tblModuleNames  order by ModuleName"
            dt = License.getDtUsageData(sSQL, "")


            If dt.Rows.Count > 0 Then

                ' Each module becomes a row that shows its name and carries its ID as the value.
                For Each temp In dt.Rows
                    dt2.Rows.Add(temp("ModuleName"), temp("ModuleID"))
                Next

            End If

            With cboModules
                .Items.Clear()
                .DataSource = dt2
                .DisplayMember = "Text"
                .ValueMember = "Value"
                .SelectedIndex = 0
            End With

        Catch ex As Exception
            writeOutToLog(ex, True, "Error in FrmIssuePartnerActivations_buildModules: " & sSQL)
        End Try

    End Sub
    Private Sub buildCounter()
        Dim strEntry As Integer
        cboCount.Items.Clear()
        ' Fills the list with 1 to 50, and selecting index 0 makes one activation the default.
        For strEntry = 1 To 50
            cboCount.Items.Add(strEntry)
        Next

        cboCount.SelectedIndex = 0

    End Sub
    Public Sub UpdateStatus(ByVal strNewStatus As String, Optional strcolor As String = "")

        ' An empty colour name means plain black; any other name is mapped through getColor.
        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = getColor(strcolor)
        End If

        Statusbar.Text = strNewStatus
        ' Stamps the time of this status change next to the message.
        LastTime.Text = Now.ToShortTimeString

    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnAssign_Click(sender As Object, e As EventArgs) Handles btnAssign.Click
        Dim strSQLPart As String = ""
        Try

            If MsgBox("OK to add Activation codes to this Partner?", vbCritical + vbYesNo + vbDefaultButton2, Application.ProductName) = vbYes Then

                ' One insert runs per activation, so a count of 3 adds three identical rows.
                For i As Integer = 1 To CInt(cboCount.Text.ToString)

                    ' Single quotes in the text values are doubled, so a value O'Neil becomes
                    ' O''Neil; the partner ID goes in unquoted.
                    strSQLPart = "insert into tblPartnerLicenses (PartnerId,ModuleId,GuidType) values (" & cboPartners.SelectedValue.ToString & ",'" & cboModules.SelectedValue.ToString.Replace("'", "''") & "','" & sGuidType.Replace("'", "''") & "')"
                    If IsTesting Then writeOutToLog("FrmIssuePartnerActivations_btnAssign : " & strSQLPart)

                    License.ExecuteNonQuerySql_dtUsage(strSQLPart)
                Next

                UpdateStatus("Activations Added.")
            End If

        Catch ex As Exception
            writeOutToLog(ex, True, "Error in FrmIssuePartnerActivations_btnAssign: " & strSQLPart)
        End Try

    End Sub

    ''' <summary>
    ''' Binding the module list at load raises this handler, so sGuidType matches the default
    ''' selection before Assign is used.
    ''' </summary>
    Private Sub cboModules_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboModules.SelectedIndexChanged
        Dim strSQLPart As String = ""
        Try
            strSQLPart = "Select licensebyFile from tblModuleNames where moduleid = '" & cboModules.SelectedValue.ToString.Replace("'", "''") & "'"
            Dim dt As DataTable = License.getDtUsageData(strSQLPart, "")

            Dim bOnlyFile As Boolean
            For Each row In dt.Rows
                ' Only the last row's value is kept; with no rows, bOnlyFile stays False and the
                ' module gets M.
                bOnlyFile = row("licensebyFile").ToString
            Next

            ' Modules 15 and 16 get fixed codes and the pool entry gets an empty code. Every other
            ' module gets F when it is licensed by file, or M otherwise.
            If cboModules.SelectedValue.ToString = "15" Then
                sGuidType = "Q"
            ElseIf cboModules.SelectedValue.ToString = "16" Then
                sGuidType = "U"
            ElseIf cboModules.SelectedValue.ToString = "POOL" Then
                sGuidType = String.Empty
            Else
                If bOnlyFile = True Then
                    sGuidType = "F"
                Else
                    sGuidType = "M"
                End If
            End If

        Catch ex As Exception
            writeOutToLog(ex, True, "Error in cboModules_SelectionChangeCommitted: " & strSQLPart)
        End Try

    End Sub
End Class
