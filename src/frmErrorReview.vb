' Shows error records from a partner's error repository database in a grid, and lets the user save
' attached error files to a chosen folder or delete selected records. The constructor takes the
' repository connection string from the passed partner settings. On load the form restores the
' saved folder, fills the partner combo box and then fills the grid. Picking another partner
' refreshes the shared settings object, swaps the connection string and reloads the grid. The grid
' fill, save and delete paths all read that one connection string field, and an empty value makes
' showErrors stop with a red status.
Imports System.IO
Public Class frmErrorReview
    ''' <summary>
    ''' Changed whenever a partner is picked; an empty value means no usable repository for the
    ''' current partner.
    ''' </summary>
    Private _strErrRepositoryConnectionString As String
    ''' <summary>
    ''' Kept so a partner change can refresh its properties and read the new repository connection
    ''' string from it.
    ''' </summary>
    Dim lpartnersettings As PartnerSettings

    Public Sub New(passedPartnerSettings As PartnerSettings)

        ' This call is required by the designer.
        InitializeComponent()
        lpartnersettings = passedPartnerSettings
        ' Set before Load runs, so the first grid fill uses the repository of the partner passed
        ' in.
        _strErrRepositoryConnectionString = passedPartnerSettings.errRepositoryConnectionString
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmErrorReview_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CenterToScreen()
        BackColor = Color.White
        Try
            ' If no folder was saved, lblDir keeps its designer text, and that text becomes the
            ' save target.
            Dim tmpErrorDir As String = GetSysParm("ErrorFileSaveDir", "MACHINE", "", False)
            If tmpErrorDir <> "" Then lblDir.Text = tmpErrorDir
            ' Records the current time under the ErrorReview machine parameter each time the form
            ' opens.
            UpdateSysParms("MACHINE", "ErrorReview", CStr(Now), "")
            UpdateStatus("Existing Error File")

            ' The partner list is built first but does not change the connection string, so the
            ' grid still shows the constructor's partner.
            buildPartnerList()
            showErrors()

            dgErrors.RowHeadersVisible = False
        Catch ex As Exception
            writeOutToLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' With no colour name the status text is black; otherwise getColor maps the name. Each update
    ''' also stamps the current time.
    ''' </summary>
    Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = getColor(strcolor)
        End If
        Statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub


    Private Sub btnDir_Click(sender As Object, e As EventArgs) Handles btnDir.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            Dim diTemp As DirectoryInfo = New DirectoryInfo(FolderBrowserDialog1.SelectedPath)
            lblDir.Text = FolderBrowserDialog1.SelectedPath
            ' Saved so the next Load restores this folder.
            UpdateSysParms("MACHINE", "ErrorFileSaveDir", lblDir.Text, "")
        End If
    End Sub

    ''' <summary>
    ''' Rows are saved in grid order. The first nonzero return stops the loop, so files saved before
    ''' it stay on disk.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnSavetoDisk.Click
        Dim filesFound = False
        For i As Integer = 0 To dgErrors.Rows.Count - 1
            ' Ticked rows without files are skipped, because hasFiles is only set by showErrors
            ' when the filename is not empty.
            If dgErrors.Rows(i).Cells("action").Value = True And
                dgErrors.Rows(i).Cells("hasFiles").Value = True Then
                If saveErrorFileToDisk(dgErrors.Rows(i).Cells("ErrId").Value,
                                       dgErrors.Rows(i).Cells("filename").Value,
                                       lblDir.Text,
                                       _strErrRepositoryConnectionString) <> 0 Then
                    Call UpdateStatus("Issue saving file to disk", "Red")
                    Exit Sub
                Else
                    filesFound = True
                End If
            End If
        Next

        If filesFound = True Then
            Call UpdateStatus("File(s) Saved")
        Else
            Call UpdateStatus("No Files saved to disk", "Red")
        End If
    End Sub

    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        Dim strErrId As String
        Dim filesFound As Boolean = False
        Try
            ' DefaultButton2 makes No the default answer.
            If MsgBox("OK to Delete File(s) selected from Server?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "PCDesktop") = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                Dim i As Integer = 0
                For i = 0 To dgErrors.Rows.Count - 1

                    If dgErrors.Rows(i).Cells("action").Value = True Then
                        strErrId = dgErrors.Rows(i).Cells("ErrId").Value

                        ' Doubling quotes keeps the ErrId inside the SQL string literal. Each
                        ' ticked row is deleted by its own statement, and the grid is reloaded
                        ' once after the loop.
                        Call ExecuteNonQuerySql_inMSSQL("Delete from tblerrors where ErrId = '" & Replace(strErrId, "'", "''") & "'",
                                                            _strErrRepositoryConnectionString, True)
                        filesFound = True
                    End If
                Next
                Call showErrors()
                Me.Cursor = Cursors.Arrow
            End If
            ' If the user answers No, filesFound stays False, so the status reads No Records
            ' Selected.
            If filesFound = True Then
                Call UpdateStatus("Records Deleted")
            Else
                Call UpdateStatus("No Records Selected", "Red")
            End If
        Catch ex As Exception
            ' The cursor is also reset here because the failure can happen mid-loop while the wait
            ' cursor is showing.
            writeOutToLog(ex, True)
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

    Private Sub buildPartnerList()
        Try
            ' A stored id of 1 lists every customer that has a partner. Any other id, for example
            ' 7, lists only rows where partnerid = 7.
            Dim tmpPartnerid As Integer = GetSysParm("iPartnerId", "MACHINE", "", False)
            Dim strSql As String
            If tmpPartnerid = 1 Then
                strSql = "Select customerid, companyname, partnerid from tblCustomers where partnerid is not null  order by companyname"
            Else
                strSql = "Select customerid, companyname, partnerid from tblCustomers where partnerid = " &
                tmpPartnerid & " order by companyname"
            End If
            ' The list comes from the license server, not from the error repository.
            Dim dt As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, strSql)
            If dt.Rows.Count = 0 Then
                Call UpdateStatus("No Partners found to build list", "Red")
                Exit Sub
            End If
            cboPartners.DataSource = dt
            cboPartners.DisplayMember = "CompanyName"
            ' With partnerid as the value, SelectedValue hands a partner id to
            ' RefreshPartnerproperties.
            cboPartners.ValueMember = "Partnerid"

            For X As Integer = 0 To cboPartners.Items.Count - 1
                ' The row's partnerid is compared against the stored partner id; if several items
                ' match, the last one stays selected.
                If DirectCast(cboPartners.Items(X), DataRowView).Row("partnerid").ToString = tmpPartnerid.ToString Then
                    cboPartners.SelectedIndex = X
                End If
            Next

        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the grid from the current repository, newest errorLogDate first, keeping only rows
    ''' for one product value.
    ''' </summary>
    Private Sub showErrors()
        Dim strSql As String = ""
        Dim dt As DataTable
        Dim i As Integer = 0
        Try
            ' The grid is cleared before any early exit, so rows from a previous partner never
            ' remain on screen.
            dgErrors.Rows.Clear()
            dgErrors.Refresh()
            If _strErrRepositoryConnectionString = "" Then
                Call UpdateStatus("Unable to locate Partner Repository or Error Table not found", "Red")
                Exit Sub
            End If

            strSql = " select * from tblErrors where product = 'ElveNix' order by errorLogDate desc "

            dt = getDatabaseRecordsSQL(_strErrRepositoryConnectionString, strSql)
            If dt.Rows.Count = 0 Then
                Call UpdateStatus("No Error Records Found")
                Exit Sub
            End If

            If dt.Rows.Count > 0 Then
                For Each dr In dt.Rows
                    ' Because the grid was just emptied, index i is the row that was just added.
                    dgErrors.Rows.Add()
                    dgErrors.Rows(i).Cells("companyname").Value = dr("companyname").ToString
                    dgErrors.Rows(i).Cells("machineName").Value = dr("machineName").ToString
                    dgErrors.Rows(i).Cells("ErrorDate").Value = dr("ErrorLogDate").ToString
                    dgErrors.Rows(i).Cells("errormsg").Value = dr("errormsg").ToString
                    dgErrors.Rows(i).Cells("FileName").Value = dr("filename").ToString
                    dgErrors.Rows(i).Cells("MachineGuid").Value = dr("MachineGuid").ToString
                    dgErrors.Rows(i).Cells("ErrId").Value = dr("Errid").ToString
                    ' Rows with an empty filename keep hasfiles unset, so the save loop passes
                    ' over them.
                    If dgErrors.Rows(i).Cells("FileName").Value <> "" Then dgErrors.Rows(i).Cells("hasfiles").Value = True
                    i += 1
                Next
            End If
            ' An empty status shows that the load succeeded.
            Call UpdateStatus("")
        Catch ex As Exception
            writeOutToLog(ex, True, strSql)
        End Try
    End Sub

    Private Sub cboPartners_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboPartners.SelectionChangeCommitted
        Try
            lpartnersettings.RefreshPartnerproperties(cboPartners.SelectedValue, False)
            If lpartnersettings.isSuccessFulSetup Then
                _strErrRepositoryConnectionString = lpartnersettings.errRepositoryConnectionString
            Else
                ' The empty string makes showErrors clear the grid and report the missing
                ' repository instead of querying.
                _strErrRepositoryConnectionString = ""
            End If
            Call showErrors()
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub

    Private Sub cboPartners_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPartners.SelectedIndexChanged

    End Sub
End Class
