Imports System.Data.SqlClient
''' <summary>
''' Lists the models returned by the caller's query and deletes the ticked ones from both the CYTEZA
''' and GL repositories.
''' </summary>
Public Class frmCYTEZADeleteReportingModel
    Private strSql As String
    Private lPartnerSettings As PartnerSettings
    Private dt As DataTable
    Sub New(ByVal passedSql As String, ByVal passedPartnerSettings As PartnerSettings)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        strSql = passedSql
        lPartnerSettings = passedPartnerSettings
    End Sub

    Private Sub frmCYTEZADeleteReportingModel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CenterToScreen()
        BackColor = Color.White
        Try
            buildGrid()
            UpdateStatus("Select all Models/versions to be deleted")
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try


    End Sub

    Sub UpdateStatus(ByVal strNewStatus As String, Optional ByVal strcolor As String = "")
        'This sub updates the status bar text

        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = getColor(strcolor)
        End If

        Statusbar.Text = strNewStatus
        ' Shows when the status last changed.
        LastTime.Text = Now.ToShortTimeString

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Sub buildGrid()
        'This sub is to bulid a Grid to display and allow the user to
        'Delete Reporting Models CYTEZA SQL Tables
        Try
            ' rowCount is the index of the row just added, so the grid has to be emptied before
            ' the loop starts.
            Dim rowCount As Integer = 0
            ' The caller's query must return the columns Sourcename, ModelName, ModelVersion,
            ' SourceType, SQLSourceName and SourcePk, because each one is read by name below.
            dt = getDatabaseRecordsSQL(lPartnerSettings.cytezaRepositoryConnectionString, strSql)
            dgModels.RowHeadersVisible = False 'This supresses the Current Record Icon
            'Clear the existing rows
            dgModels.Rows.Clear()
            For Each row In dt.Rows
                'Add a new row
                dgModels.Rows.Add()
                'Populate each Column for the row
                dgModels.Rows(rowCount).Cells("SourceName").Value = row("Sourcename").ToString
                dgModels.Rows(rowCount).Cells("ModelName").Value = row("ModelName").ToString
                dgModels.Rows(rowCount).Cells("ModelVersion").Value = row("ModelVersion").ToString
                dgModels.Rows(rowCount).Cells("SourceType").Value = row("SourceType").ToString
                dgModels.Rows(rowCount).Cells("SQLSourceName").Value = row("SQLSourceName").ToString
                dgModels.Rows(rowCount).Cells("SourcePk").Value = row("SourcePk").ToString
                rowCount += 1
            Next
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        'This sub when the user clicks the Delete Model button, will delete all Reporting Tables
        Dim strSQL As String
        Dim row As Object
        Dim blnStatus As Boolean = False 'to check if all SQL Statement sucessfuly executed
        ' Starts True, and any unticked row clears it. With an empty grid it stays True, so the
        ' "ALL" message is shown.
        Dim blnCheckAll As Boolean = True 'checks if user selects delete ALL models
        Dim blnAtLeastOne As Boolean = False 'Makes sure the user selects at least one model to delete
        Try
            For Each row In dgModels.Rows
                ' A box that was never clicked holds Nothing, which compares equal to False, so it
                ' counts as unticked.
                If row.Cells("chkDelete").Value = False Then
                    blnCheckAll = False
                Else
                    blnAtLeastOne = True
                End If
            Next
            'Check if user wants to delete ALL reporitng Models
            If blnCheckAll Then
                UpdateStatus("Deleting ALL Reporting Models is not a valid option", "Red")
                Exit Sub
            End If
            If blnAtLeastOne = False Then
                UpdateStatus("No Reporting Models selected", "Red")
                Exit Sub
            End If
            ' DefaultButton2 makes No the default, so pressing Enter does not confirm the delete.
            Dim msgRtn As MsgBoxResult = MsgBox("Warning! All data associated with these mappings will be permantly deleted", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "OK to Continue")
            If msgRtn = MsgBoxResult.Yes Then
                For Each row In dgModels.Rows
                    If row.Cells("chkDelete").Value = True Then
                        Dim parameterList As List(Of SqlParameter) = Nothing
                        parameterList = New List(Of SqlParameter)
                        writeOutToLog("*************************************************")
                        writeOutToLog("User has selected to delete the following Reporting Model")
                        writeOutToLog("@FileGuid " & row.Cells("sourcepk").Value)
                        parameterList.Add(New SqlParameter("@FileGuid", row.Cells("sourcepk").Value))
                        writeOutToLog("@ModelName " & row.Cells("modelname").Value)
                        parameterList.Add(New SqlParameter("@ModelName", row.Cells("modelname").Value))
                        writeOutToLog("@ModelVersion" & CInt(row.Cells("modelVersion").Value))
                        ' CInt throws on a non-numeric version, and the outer Catch logs it. Rows
                        ' already processed stay deleted.
                        parameterList.Add(New SqlParameter("@ModelVersion", CInt(row.Cells("modelVersion").Value)))
                        writeOutToLog("@SourceType " & row.Cells("SourceType").Value)
                        parameterList.Add(New SqlParameter("@SourceType", row.Cells("SourceType").Value))
                        writeOutToLog("@SQLSourceName " & row.Cells("SQLSourceName").Value)
                        parameterList.Add(New SqlParameter("@SQLSourceName", row.Cells("SQLSourceName").Value))
                        writeOutToLog("*************************************************")
                        'delete the reporting Model
                        strSQL = "Exec sp_DeleteReportingModelCYTEZA @FileGuid, @ModelName, @ModelVersion, @SourceType, @SQLSourceName"
                        ' Any result other than -1 counts as a failure and stops the loop at once.
                        ' Earlier rows remain deleted, and the grid is not rebuilt.
                        If CStr(ExecuteNonQuery(lPartnerSettings.cytezaRepositoryConnectionString, strSQL, parameterList)) <> -1 Then
                            writeOutToLog("Error deleting Reporting Model CYTEZA")
                            UpdateStatus("Error deleting Reporting Model CYTEZA", "Red")
                            Exit Sub
                        End If
                        ' The GL delete runs only after the CYTEZA delete for the same row has
                        ' succeeded.
                        strSQL = "Exec sp_DeleteReportingModelGL  @ModelName, @ModelVersion, @FileGuid"
                        If CStr(ExecuteNonQuery(lPartnerSettings.glxRepositoryConnectionString, strSQL, parameterList)) <> -1 Then
                            writeOutToLog("Error deleting Reporting Model GL")
                            UpdateStatus("Error deleting Reporting Model GL", "Red")
                            Exit Sub
                        End If
                        blnStatus = True
                    End If
                Next
            Else
                Exit Sub
            End If
            ' Reloads from the database, so deleted models drop out and all ticks are cleared.
            buildGrid()
            If blnStatus = True Then
                UpdateStatus("Reporting Models Deleted")
            Else
                UpdateStatus("No Reporting Models selected")
            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

    Private Sub dgModels_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgModels.CellContentClick

    End Sub
End Class
