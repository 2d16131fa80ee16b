''' <summary>
''' Lists the active file GUIDs recorded in tblFilesinUse for one company name, so the user can copy
''' one into the IDassigned label. The constructor keeps the name, and the Load handler shows it and
''' fills the grid through buildgrid. Save copies the current row's GUID into the label, and Cancel
''' empties it.
''' </summary>
Public Class frmNewFileGUID
    Dim compName As String

    Public Sub New(pCompName As String)

        ' This call is required by the designer.
        InitializeComponent()
        compName = pCompName
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmNewFileGUID_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim companyName As String = My.Application.Info.ProductName.ToString
        Me.CenterToScreen()
        Me.BackColor = Color.White

        dgLicenseGuid.RowHeadersVisible = False
        lblCompName.Text = compName
        buildgrid()

    End Sub

    Private Sub buildgrid()
        Dim strSqlMain As String
        Dim dt As New DataTable
        Dim rowIndex As Integer = 0

        ' Single quotes in the name are doubled, so a name like O'Brien stays inside the SQL
        ' string literal.
        strSqlMain = "Select activefileguid, companyName " _
            & "from tblFilesinUse where companyName = '" & Replace(compName, "'", "''") & "'"

        If GlobalVars.IsTesting = True Then
            writeOutToLog("frmNewFileGUID_buildgrid : " & strSqlMain)
        End If
        Try
            dt = getDatabaseRecords(strSqlMain, My.Settings.dsInformationWarehouse)
            ' The grid is cleared first, so rowIndex, which starts at 0, points at each newly
            ' added row.
            dgLicenseGuid.Rows.Clear()

            If dt.Rows.Count > 0 Then
                For Each drRow In dt.Rows
                    dgLicenseGuid.Rows.Add()
                    dgLicenseGuid.Rows(rowIndex).Cells("fileGUID").Value = drRow("activefileguid")
                    dgLicenseGuid.Rows(rowIndex).Cells("filename").Value = drRow("companyName")

                    rowIndex += 1

                Next
                ' The first row is selected only when rows came back; an empty result leaves
                ' nothing selected.
                dgLicenseGuid.Rows.Item(0).Selected = True
            End If

        Catch ex As Exception
            Call writeOutToLog(ex, True, "Error in btSave_Click")

        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        IDassigned.Text = dgLicenseGuid.CurrentRow.Cells("fileGUID").Value
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        IDassigned.Text = ""
    End Sub
End Class
