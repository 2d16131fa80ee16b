' Lists each model found in the rollup definitions with its count of mapped sources, and lets the
' user delete the rdefs of the models they check. The constructor stores the license flag and
' partner settings, and Load fills the grid through buildgrid using the repository connection from
' those settings. The delete handler checks the checkboxes, asks for a yes/no confirmation, then
' runs two stored procedures per checked model against two connections and rebuilds the grid.
' Errors are written to the log, and progress is reported in the status bar.
Imports System.Data
Imports System.Data.SqlClient
Public Class frmCYTEZADeleteModelRdefs
    Dim lPartnerSettings As PartnerSettings
    Dim lIsModuleLicensed As Boolean = False
    Sub New(ByVal isModuleLicensed As Boolean, ByVal passedPartnerSettings As PartnerSettings)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        lIsModuleLicensed = isModuleLicensed
        ' Only the Delete button depends on the license flag, so an unlicensed user can still view
        ' the grid and close the form.
        btnDelete.Enabled = lIsModuleLicensed
        lPartnerSettings = passedPartnerSettings
    End Sub

    Private Sub frmDeleteModelRdefs_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.CenterToScreen()
        Me.BackColor = Color.White

        'Load up the model data and rdefs
        buildgrid()
        UpdateStatus("Select the Model Rdefs that you want to delete")
    End Sub

    Private Sub buildgrid()

        Dim strsql As String
        Dim dtTest As DataTable
        Dim iRowCount As Integer = 0

        Try
            'Get all the models in the rollup definitions with the count of mapped sources, put them into the grid
            strsql = "select modelName, count(sourcepk) as sourceCnt
              from
              (
              select r.modelName as modelname, m.sourcepk as sourcepk from rollupDef r left join mappingdata m  on r.ModelName = m.ModelName group by r.modelName, m.sourcepk
              ) rm
              group by modelName order by modelName"

            ' The inner query groups by model and source, so each distinct source counts once per
            ' model; a model with no mapping rows gets a null sourcepk, which COUNT skips, giving
            ' 0. For example, mapping rows with sources 5, 5 and 7 for one model give a count of
            ' 2.
            dtTest = getDatabaseRecordsSQL(lPartnerSettings.cytezaRepositoryConnectionString, strsql)
            If dtTest.Rows.Count > 0 Then
                dgModelRdefs.RowHeadersVisible = False
                ' The grid is cleared only when rows come back, so if the query returns nothing,
                ' the rows already shown stay in place.
                dgModelRdefs.Rows.Clear()

                For Each glrow In dtTest.Rows
                    dgModelRdefs.Rows.Add()
                    ' iRowCount is the index of the row just added, which holds because Clear left
                    ' the grid empty before the loop.
                    dgModelRdefs.Rows(iRowCount).Cells("ModelName").Value = glrow("ModelName").ToString
                    dgModelRdefs.Rows(iRowCount).Cells("SourceCnt").Value = glrow("sourceCnt").ToString
                    iRowCount = iRowCount + 1
                Next
            Else
                UpdateStatus("No Model Rdefs Found")
                GoTo nextstep
            End If

nextstep:

            'All Finished updating the grid

        Catch ex As Exception
            ' Errors reach only the log, not the status bar.
            writeOutToLog(ex, True)
        End Try
    End Sub
    Private Sub UpdateStatus(ByVal strNewStatus As String, Optional ByVal strcolor As String = "")
        ' An empty color name means black; any other name, such as "Red" from the delete handler,
        ' is resolved through getColor.
        If strcolor = "" Then
            Me.Statusbar.ForeColor = Color.Black
        Else
            Me.Statusbar.ForeColor = getColor(strcolor)
        End If
        Me.Statusbar.Text = strNewStatus
        Me.LastTime.Text = Now.ToShortTimeString
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim strDeleteAll As Boolean = True
        Dim bAtLeastOne As Boolean = False
        Try
            ' The first pass sets strDeleteAll to False if any row is unchecked and sets
            ' bAtLeastOne if any row is checked. With one checked and one unchecked row, both
            ' tests below pass. An empty grid leaves strDeleteAll True, so the delete-all message
            ' is shown.
            For Each drow In dgModelRdefs.Rows
                'First check if they selected delete all list
                If drow.Cells("chkDelete").Value = False Then
                    strDeleteAll = False
                Else
                    bAtLeastOne = True
                End If
            Next
            If strDeleteAll = True Then
                'Cant delete all the rdefs
                UpdateStatus("Deleting ALL Model Rdefs is not a valid option", "Red")
                GoTo nextstep
            End If
            If bAtLeastOne = False Then
                'Nothing selected
                UpdateStatus("No Models Rdefs selected", "Red")
                GoTo nextstep
            End If
            Dim objVerify As New frmVerifyYesNo
            objVerify.ShowDialog()
            ' The dialog is disposed on both the cancel path and the confirm path.
            If objVerify.bVerified = False Then
                UpdateStatus("Process cancelled by user")
                objVerify.Dispose()
                GoTo nextstep

            End If
            objVerify.Dispose()
            For Each drow In dgModelRdefs.Rows
                'If it is checked, delete the model rdefs
                If drow.Cells("chkDelete").Value = True Then
                    ' Each model gets a new parameter list, and the same list is passed to both
                    ' procedure calls.
                    Dim params As List(Of SqlParameter) = Nothing
                    params = New List(Of SqlParameter)
                    writeOutToLog("*************************************************")
                    writeOutToLog("User has selected the following Model to delete from the system")
                    writeOutToLog("@ModelName " & drow.Cells("modelname").Value)
                    params.Add(New SqlParameter("@ModelName", drow.Cells("modelname").Value))
                    writeOutToLog("*************************************************")
                    Dim strsql As String

                    strsql = "Exec sp_DeleteModelRdefGL  @ModelName"
                    ' A call counts as successful only when ExecuteNonQuery returns -1. If the GL
                    ' procedure on the glx connection fails, the CYTEZA procedure is not run for
                    ' that model. Any failure stops the loop, so models deleted earlier stay
                    ' deleted.
                    If ExecuteNonQuery(lPartnerSettings.glxRepositoryConnectionString, strsql, params) <> -1 Then
                        writeOutToLog("Error deleting Model RDEF GL")
                        UpdateStatus("Error deleting  Model RDEF GL", "Red")
                        GoTo nextstep
                    End If
                    strsql = "Exec sp_DeleteModelRdefCYTEZA  @ModelName"
                    If ExecuteNonQuery(lPartnerSettings.cytezaRepositoryConnectionString, strsql, params) <> -1 Then
                        writeOutToLog("Error deleting Model RDEF CYTEZA")
                        UpdateStatus("Error deleting  Model RDEF CYTEZA", "Red")
                        GoTo nextstep
                    End If
                End If
            Next
            ' The grid is rebuilt only after every checked model has passed both calls.
            buildgrid()
            UpdateStatus("Model Deleted... ")

' Every early exit jumps here, which skips the grid rebuild and the final status message.
nextstep:
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub
End Class
