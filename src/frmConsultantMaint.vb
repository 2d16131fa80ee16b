''' <summary>
''' Lists the customers assigned to the current partner in a grid, and lets the user link or unlink
''' a consultant id for each customer by clicking a row. getpartnerCustomers fills the grid from
''' tblcustomers and ticks isConsult for each customer whose consultantid is non-zero. Clicking a
''' ticked row asks for confirmation if a consultant record exists, then zeroes that customer's
''' consultantid and deletes the matching tblconsultants record. Clicking an unticked row writes a
''' new id, one above the highest consultantid in tblcustomers. The click handler updates the
''' clicked row in place, while btnAdd_Click and btnRemove_Click use the form-level ids and reload
''' the whole grid.
''' </summary>
Public Class frmConsultantMaint
    ''' <summary>
    ''' Customer and consultant ids that btnAdd_Click and btnRemove_Click put into their SQL; the
    ''' grid click handler reads the row's cells instead.
    ''' </summary>
    Dim iCustomerid As Integer
    Dim iConsultantid As Integer
    Private Sub frmConsultantMaint_Load(sender As Object, e As EventArgs) Handles Me.Load
        My.Application.Info.ProductName.ToString()
        Me.CenterToScreen()
        Me.BackColor = System.Drawing.Color.White
        dgCustomers.RowHeadersVisible = False
        dgCustomers.AllowUserToAddRows = False
        getpartnerCustomers()

        UpdateStatus("Check or uncheck to Add/Delete a Consultant")
    End Sub
    ''' <summary>
    ''' Rebuilds the grid row by row from the tblcustomers rows whose assignedbypartnerid matches
    ''' the partner id found for this machine's GUID, sorted by company name; a failure is logged
    ''' and leaves whatever rows were already added.
    ''' </summary>
    Sub getpartnerCustomers()
        Dim sql As String
        Dim dt As DataTable
        Dim i As Integer = 0

        Try
            sql = "Select * from tblcustomers where assignedbypartnerid = " & modSQLFunctions.License.getPartnerId(modSQLFunctions.License.MachineGUID) & " order by companyname"
            dt = modSQLFunctions.License.getDtUsageData(sql, "")
            ' The grid is unbound first because Rows.Clear is not allowed on a data-bound grid.
            dgCustomers.DataSource = Nothing
            dgCustomers.Rows.Clear()
            ' AllowUserToAddRows is off, so there is no placeholder row and each appended row's
            ' index equals i.
            For Each row In dt.Rows
                dgCustomers.Rows.Add()
                dgCustomers.Rows(i).Cells("companyname").Value = row("companyname").ToString
                dgCustomers.Rows(i).Cells("customerid").Value = row("customerid").ToString
                ' A null consultantid is shown as 0, the same value that means no consultant.
                dgCustomers.Rows(i).Cells("consultantid").Value = If(IsDBNull(row("consultantid")), 0, row("consultantid").ToString)
                ' Only a non-null, non-zero id ticks isConsult; 0 or null leaves the box unticked.
                If Not IsDBNull(row("consultantid")) AndAlso row("consultantid") <> 0 Then dgCustomers.Rows(i).Cells("isConsult").Value = True
                i += 1
            Next
        Catch ex As Exception
            WriteOutToLog(ex, True, "Error loading tblCustomers")
        End Try
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs)

        Dim strsql As String
        Dim dt As DataTable
        Dim newConsultantid As Integer = 0
        Try
            ' The new id is one above the highest consultantid in the whole table, not just this
            ' partner's customers: a max of 7 gives 8, and an all-null column gives 0 + 1 = 1.
            strsql = "Select max(consultantid) as maxConsultid from tblcustomers"
            dt = modSQLFunctions.License.getDtUsageData(strsql, "")
            If dt.Rows.Count = 1 Then
                newConsultantid = If(IsDBNull(dt.Rows(0)("maxConsultid")), 0, dt.Rows(0)("maxConsultid")) + 1
            End If
            ' The form-level iCustomerid picks the customer, and the reload afterwards makes the
            ' tick show the new id.
            strsql = "update tblcustomers set consultantid = " & newConsultantid & " where customerid = " & iCustomerid
            modDBFunctions.ExecuteNonQuerySql_inMSSQL(strsql, modSQLFunctions.License.strLicenseServerdsn, True)
            getpartnerCustomers()
        Catch ex As Exception
            WriteOutToLog(ex, True, "Error saving Consulultant")
        End Try
    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs)
        Dim strsql As String
        Try
            ' Confirmation is asked only when a tblConsultants record exists; otherwise the unlink
            ' goes ahead without asking.
            strsql = "Select * from tblConsultants where consultantid = " & iConsultantid
            If getDatabaseRecordsSQL(modSQLFunctions.License.strLicenseServerdsn, strsql).Rows.Count > 0 Then
                ' DefaultButton2 makes No the default answer, so pressing Enter cancels.
                If MsgBox("This will reset all links previously defined to this consultant. Is this what you want to do? ", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Question, Application.ProductName) = MsgBoxResult.No Then Exit Sub
            End If
            ' The customer's link is zeroed before the consultant record is deleted; if the update
            ' throws, the delete is skipped.
            strsql = "update tblcustomers set consultantid = 0 where customerid = " & iCustomerid
            modDBFunctions.ExecuteNonQuerySql_inMSSQL(strsql, modSQLFunctions.License.strLicenseServerdsn, True)

            strsql = "Delete from tblconsultants where consultantid = " & iConsultantid
            modDBFunctions.ExecuteNonQuerySql_inMSSQL(strsql, modSQLFunctions.License.strLicenseServerdsn, True)

            getpartnerCustomers()
        Catch ex As Exception
            ' strsql holds the last statement built, so the log shows which step failed.
            WriteOutToLog(ex, True, "Error Removing Consulultant " & strsql)
        End Try

    End Sub

    ''' <summary>
    ''' An empty color name gives black text; any other name goes through getColor. The time of each
    ''' update is shown next to the message.
    ''' </summary>
    Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")

        If strcolor = "" Then Statusbar.ForeColor = System.Drawing.Color.Black Else Statusbar.ForeColor = modStandardFunctions.getColor(strcolor)
        Statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub


    Private Sub btnClear_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub dgCustomers_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgCustomers.CellMouseClick
        Dim strsql As String
        Dim dt As DataTable
        ' Hides the form-level iConsultantid inside this handler; it stays 0 if the max query does
        ' not return exactly one row, and 0 is then written as the no-consultant value.
        Dim iConsultantid As Integer = 0
        ' A header click has RowIndex -1 and is ignored; the row acted on is CurrentRow, not
        ' e.RowIndex.
        If e.RowIndex < 0 OrElse dgCustomers.CurrentRow Is Nothing Then Exit Sub
        ' The tick decides the action: a ticked row is unlinked, an unticked row is linked.
        If dgCustomers.Rows(dgCustomers.CurrentRow.Index).Cells("isConsult").Value = True Then
            Try
                strsql = "Select * from tblConsultants where consultantid = " & dgCustomers.Rows(dgCustomers.CurrentRow.Index).Cells("Consultantid").Value
                dt = getDatabaseRecordsSQL(modSQLFunctions.License.strLicenseServerdsn, strsql)
                If dt.Rows.Count > 0 Then
                    If MsgBox("This will reset all companies previously defined to this consultant. Is this what you want to do? ", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Question, Application.ProductName) = MsgBoxResult.No Then Exit Sub
                End If
                strsql = "update tblcustomers set consultantid = 0 where customerid = " & dgCustomers.Rows(dgCustomers.CurrentRow.Index).Cells("Customerid").Value
                modDBFunctions.ExecuteNonQuerySql_inMSSQL(strsql, modSQLFunctions.License.strLicenseServerdsn, True)

                strsql = "Delete from tblconsultants where consultantid = " & dgCustomers.Rows(dgCustomers.CurrentRow.Index).Cells("Consultantid").Value
                modDBFunctions.ExecuteNonQuerySql_inMSSQL(strsql, modSQLFunctions.License.strLicenseServerdsn, True)
                ' Only the tick is changed here; the hidden Consultantid cell keeps its last value.
                dgCustomers.Rows(dgCustomers.CurrentRow.Index).Cells("isConsult").Value = False

            Catch ex As Exception
                WriteOutToLog(ex, True, "Error Removing Consulultant " & strsql)
            End Try
        Else

            Try
                ' Uses the same id rule as btnAdd_Click: the highest consultantid in tblcustomers
                ' plus one.
                strsql = "Select max(consultantid) as maxConsultid from tblcustomers"
                dt = modSQLFunctions.License.getDtUsageData(strsql, "")
                If dt.Rows.Count = 1 Then
                    iConsultantid = If(IsDBNull(dt.Rows(0)("maxConsultid")), 0, dt.Rows(0)("maxConsultid")) + 1
                End If
                strsql = "update tblcustomers set consultantid = " & iConsultantid & " where customerid = " & dgCustomers.Rows(dgCustomers.CurrentRow.Index).Cells("Customerid").Value
                modDBFunctions.ExecuteNonQuerySql_inMSSQL(strsql, modSQLFunctions.License.strLicenseServerdsn, True)
                ' Both cells are set in place instead of reloading the grid, so a second click on
                ' this row unlinks the id just written.
                dgCustomers.Rows(dgCustomers.CurrentRow.Index).Cells("isConsult").Value = True
                dgCustomers.Rows(dgCustomers.CurrentRow.Index).Cells("Consultantid").Value = iConsultantid
            Catch ex As Exception
                WriteOutToLog(ex, True, "Error saving Consulultant")
            End Try
        End If

    End Sub

    Private Sub dgCustomers_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgCustomers.CellContentClick


    End Sub
End Class
