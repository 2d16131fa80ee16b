''' <summary>
''' Lets an administrator view, add, edit and delete release notes for one fixed product, stored in
''' tblReleaseNotes on the license server database. Loading copies the main form's License into
''' modSQLFunctions, which every query here reads its DSN from, and then fills the version list.
''' Choosing a version calls initform, which loads that version's notes into the grid and puts the
''' form in add mode. Double-clicking a grid row copies the row into the edit fields and switches
''' the form to update/delete mode. Add, update and delete send SQL built from the fields, matching
''' rows by product, version and list order, then reload the form.
''' </summary>
Public Class frmReleaseNoteAdmin
    Private Sub frmReleaseNotesAdmin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        Me.BackColor = Color.White
        ' This must come before createVersionlist, because both query routines read the DSN from
        ' modSQLFunctions.License.
        modSQLFunctions.License = MyMainForm.License

        ' Populate Dates
        DateTimePicker1.Format = DateTimePickerFormat.Custom
        DateTimePicker1.CustomFormat = "MM/dd/yyyy"
        ' The short date string is converted back to a Date, so the picker starts on today with no
        ' time part.
        DateTimePicker1.Value = Now.ToShortDateString

        createVersionlist()

        UpdateStatus("Admin Release Notes")
    End Sub

    Sub createVersionlist()
        Try
            Dim rsNotes As DataTable
            Dim strSQL As String

            strSQL = "Select distinct version from tblreleaseNotes where product = 'ElveNix' order by version desc"
            rsNotes = modSQLFunctions.getDatabaseRecordsSQL(modSQLFunctions.License.strLicenseServerdsn, strSQL)
            ' The list is cleared first so that calls after an add or delete do not duplicate
            ' versions.
            cboVersion.Items.Clear()
            For Each row In rsNotes.Rows
                cboVersion.Items.Add(row("version"))
            Next
        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, False, "Error while creating Release Notes Version list")
        End Try
    End Sub
    Sub initform()
        Try
            Dim i As Integer = 0
            Dim rsNotes As DataTable
            Dim strSQL As String
            Dim strDate As Date
            ' Single quotes in the version are doubled so the literal stays closed; for example,
            ' 2'1 becomes 2''1. Rows come back in list order.
            strSQL = "Select * from tblreleaseNotes where product = 'ElveNix' and version = '" & Replace(cboVersion.Text, "'", "''") & "' order by listorder"
            rsNotes = modSQLFunctions.getDatabaseRecordsSQL(modSQLFunctions.License.strLicenseServerdsn, strSQL)

            dgNotes.Rows.Clear()
            txtlistOrder.Text = ""
            txtNote.Text = ""
            ' i follows the index of the row just appended, since the grid was cleared and
            ' Rows.Add puts each row at the end.
            For Each row In rsNotes.Rows
                dgNotes.Rows.Add()
                dgNotes.Rows(i).Cells("ListOrder").Value = row("Listorder").ToString
                dgNotes.Rows(i).Cells("Note").Value = row("Note").ToString
                dgNotes.Rows(i).Cells("Version").Value = row("Version").ToString
                dgNotes.Rows(i).Cells("ReleaseDate").Value = row("ReleaseDate").ToString
                dgNotes.Rows(i).Cells("DontShowUser").Value = row("DontShowUser")
                ' Each row overwrites the picker, so it ends on the last row's release date. With
                ' no rows it keeps its previous value.
                strDate = row("ReleaseDate").ToString
                DateTimePicker1.Value = strDate.ToShortDateString
                i = i + 1
            Next
            dgNotes.RowHeadersVisible = False
            dgNotes.AutoResizeColumns()

            ' Resets to add mode: only Add and Cancel are enabled.
            cbShow.Checked = False

            btnDelete.Enabled = False
            btnAdd.Enabled = True
            btnUpdate.Enabled = False
            btnCancel.Enabled = True
        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, False, "Error while initializing release form")
        End Try
    End Sub
    Private Sub dgNotes_DoubleClick(sender As Object, e As EventArgs) Handles dgNotes.DoubleClick
        ' ListOrder and Note are read by position as cells 0 and 1, but DontShowUser is read by
        ' name. Clicking an empty row does nothing.
        If dgNotes.Rows(dgNotes.CurrentRow.Index).Cells(0).Value IsNot Nothing Then
            txtlistOrder.Text = dgNotes.Rows(dgNotes.CurrentRow.Index).Cells(0).Value.ToString
            txtNote.Text = dgNotes.Rows(dgNotes.CurrentRow.Index).Cells(1).Value.ToString
            cbShow.Checked = dgNotes.Rows(dgNotes.CurrentRow.Index).Cells("DontShowUser").Value
            btnDelete.Enabled = True
            btnAdd.Enabled = False
            btnUpdate.Enabled = True
            btnCancel.Enabled = True
        End If
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        If cboVersion.Text = "" Then
            UpdateStatus("Version Required")
            Exit Sub
        End If
        If txtlistOrder.Text = "" Then
            UpdateStatus("list Order Required")
            Exit Sub
        End If
        If txtNote.Text = "" Then
            UpdateStatus("Note Required")
            Exit Sub
        End If
        ' The checkbox is stored as 1 or 0 in DontShowUser.
        Dim numshow As Integer = 0
        If cbShow.Checked Then
            numshow = 1
        Else
            numshow = 0
        End If
        Try
            ' The date is sent as yyyyMMdd text in the invariant culture, so it does not depend on
            ' the machine's settings. CInt throws on a non-numeric list order, and the exception
            ' is caught and logged.
            Call ExecuteNonQuerySql_inMSSQL("Insert into tblReleaseNotes(Product,Version,ReleaseDate,listorder,note,DontShowUser) values('ElveNix','" & Replace(cboVersion.Text, "'", "''") & "','" & DateTimePicker1.Value.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture) & "'," & CInt(txtlistOrder.Text) & ",'" & ic(txtNote.Text) & "'," & numshow & ")", modSQLFunctions.License.strLicenseServerdsn, True)
            ' The version list is rebuilt before the grid, so a newly typed version now shows in
            ' the combo.
            createVersionlist()
            initform()
        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' An empty colour gives black text. Any other value is looked up by getColor. The time of the
    ''' change is shown as well.
    ''' </summary>
    Sub UpdateStatus(ByVal strNewStatus As String, Optional ByVal strcolor As String = "")
        If strcolor = "" Then
            Me.Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = modStandardFunctions.getColor(strcolor)

        End If
        Me.Statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        If cboVersion.Text = "" Then
            UpdateStatus("Version Required")
            Exit Sub
        End If
        If txtlistOrder.Text = "" Then
            UpdateStatus("list Order Required")
            Exit Sub
        End If
        If txtNote.Text = "" Then
            UpdateStatus("Note Required")
            Exit Sub
        End If
        Dim numshow As Integer = 0
        If cbShow.Checked Then
            numshow = 1
        Else
            numshow = 0
        End If
        Try
            ' Only note and DontShowUser change. Version and list order pick the row, so editing
            ' the list order box targets a different row, or no row.
            Call ExecuteNonQuerySql_inMSSQL("Update tblReleaseNotes set note = '" & ic(txtNote.Text) & "', DontShowUser = " & numshow & " where product = 'ElveNix' and version = '" & Replace(cboVersion.Text, "'", "''") & "' and listorder = " & CInt(txtlistOrder.Text), modSQLFunctions.License.strLicenseServerdsn, True)
            ' Versions cannot change here, so only the grid is reloaded.
            initform()
        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, True)
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' vbDefaultButton2 makes No the default button, so pressing Enter cancels the delete.
        If MsgBox("OK To Delete Note?", vbYesNo + vbQuestion + vbDefaultButton2) = vbNo Then
            UpdateStatus("Delete Cancelled")
            Exit Sub
        Else
            Try
                Call ExecuteNonQuerySql_inMSSQL("delete from tblReleaseNotes where product = 'ElveNix' and version = '" & Replace(cboVersion.Text, "'", "''") & "' and listorder = " & CInt(txtlistOrder.Text), modSQLFunctions.License.strLicenseServerdsn, True)
                ' Rebuilt because deleting a version's last note removes that version from the
                ' distinct list.
                createVersionlist()
                initform()
            Catch ex As Exception
                modStandardFunctions.writeOutToLog(ex, True)
            End Try
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Reloading the current version throws away unsaved edits and returns to add mode.
        initform()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub cboVersion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboVersion.SelectedIndexChanged
        initform()
    End Sub
End Class
