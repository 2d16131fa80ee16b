''' <summary>
''' For each chart-of-accounts source listed in the CYTEZA repository, the form checks that the GLX
''' repository holds chart-of-accounts rows for that source key and then runs the CYTEZA-to-GLX
''' mapping transform, reporting progress on its status bar. The constructor must receive the
''' partner settings, because both connection strings come from them.
''' </summary>
Public Class frmTransformData

    Dim lPartnerSettings As PartnerSettings
    Dim strPartnerid As String = 0
    Dim CYTEZAMgmt As CYTEZAManagement
    Public gMultistepStatus As frmMultiStepStatus = New frmMultiStepStatus

    Public Sub New(PassedpartnerSettings As PartnerSettings)
        InitializeComponent()

        lPartnerSettings = PassedpartnerSettings
    End Sub 'New


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try

            'Get Chart of Account Guid for Partner
            Dim strSQL As String = "SELECT modelname, max(modelversion) as modelversion, modelSourceType, sourceName, sourcetype, sqlsourceName, sourcepk FROM [dbo].[ahapointers]  where SQLSourceName = 'COA' group by modelname,  modelSourceType, sourceName, sourcetype, sqlsourceName, sourcepk order by sourcename"
            Dim objDataTBl = modSQLFunctions.getDatabaseRecordsSQL(lPartnerSettings.cytezaRepositoryConnectionString, strSQL)

            For Each Row In objDataTBl.Rows
                ' Doubling single quotes keeps a key that contains an apostrophe inside the SQL
                ' string literal.
                strSQL = "Select count(*) as cnt from ChartofAccounts where activeFileguid = '" & Row("sourcepk").ToString.Replace("'", "''") & "'"
                objDataTBl = modSQLFunctions.getDatabaseRecordsSQL(lPartnerSettings.glxRepositoryConnectionString, strSQL)
                ' If any source has an empty chart of accounts, the whole run stops there: later
                ' sources are not processed and the completion message is not shown.
                If objDataTBl.Rows(0).Item("cnt") = 0 Then
                    MsgBox("No records in Chart of accounts for activafileguid = '" & Row("sourcepk").ToString & "'")
                    Exit Sub
                End If
                lblCompanyName.Text = Row("sourceName").ToString
                'Transform Data From CYTEZA to GLX
                CYTEZAMgmt = New CYTEZAManagement(lPartnerSettings, "default")
                CYTEZAMgmt.TransformMapping(Row("sourcepk").ToString, lPartnerSettings.cytezaRepositoryConnectionString, lPartnerSettings.glxRepositoryConnectionString, gMultistepStatus)

            Next
            UpdateStatus("Transformation process completed")

        Catch ex As Exception
            ' Any failure ends the loop at the current source and is passed to writeOutToLog.
            writeOutToLog(ex, True)
        End Try


    End Sub
    Private Sub frmTransformData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim p_strVersionNumberString As String = My.Application.Info.ProductName.ToString

        Me.CenterToScreen()

        Me.BackColor = System.Drawing.Color.White

        UpdateStatus("Transform data into Accounts table")

    End Sub

    Private Sub cboPartners_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub cboPartners_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' An empty colour name gives black text, and any other name is resolved through getColor;
    ''' LastTime shows when the status last changed.
    ''' </summary>
    Public Sub UpdateStatus(ByVal strNewStatus As String, Optional strcolor As String = "")

        If strcolor = "" Then
            Me.statusbar.ForeColor = System.Drawing.Color.Black
        Else
            Me.statusbar.ForeColor = getColor(strcolor)
        End If

        Me.statusbar.Text = strNewStatus
        LastTime.Text = Now().ToShortTimeString()

    End Sub

End Class
