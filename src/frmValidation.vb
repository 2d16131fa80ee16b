''' <summary>
''' Lets the user browse and edit lookup values stored in a local database file. The combo box lists
''' rows of tbl_Validations: it shows ValidationName, and its value is tblLookup, which names the
''' table (TBL_VALUES or TBL_VALUEPAIRS) that holds that validation's rows. BuildForm reloads the
''' grid for the current selection, and it runs again after load, after a selection change, and
''' after each successful add or delete. Add and delete read the three text boxes and build SQL for
''' the table chosen by the lookup value. On success they clear the inputs through btnCancel_Click
''' and then rebuild the grid. Double-clicking a grid row copies it into the text boxes and switches
''' the form from add mode to delete mode. Separate buttons load a validation file and export both
''' tables to XML.
''' </summary>
Public Class frmValidation
    ''' <summary>
    ''' Set in BuildForm to the tblLookup found by validation name. btnAdd_Click compares it with
    ''' "TBL_VALUES" only to choose the message wording; the insert's target table comes from the
    ''' combo's value.
    ''' </summary>
    Dim strTabletoValidate As String
    Dim vSelectedValidation As String
    Dim mQBFunctions As QBFunctions

    Private Sub frmValidation_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        CenterToParent()
        Me.BackColor = System.Drawing.Color.White

        Try

            ' The combo is bound before BuildForm runs because BuildForm reads SelectedValue. If
            ' the table is empty, nothing is selected, and BuildForm only posts a status message.
            Dim dt As DataTable = getDatabaseRecords("Select * from tbl_Validations", My.Settings.dsTmpFile)
            cboValidations.DataSource = dt
            cboValidations.DisplayMember = "ValidationName"
            cboValidations.ValueMember = "tblLookup"

            BuildForm()

        Catch ex As Exception
            MsgBox("Error: " & Err.Description & vbNewLine & "Error Loading Values from Data Tables.", MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' This routine has no Handles clause and is reached through btnAdd_Click1. Checks run in this
    ''' order: first value blank, first value over 40 characters, second value blank, second value
    ''' too long, description too long. The first check that fails shows its message, focuses the
    ''' field and exits.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strSql As String
        If txtValueQB.Text.Trim = "" Then
            If strTabletoValidate = "TBL_VALUES" Then
                MsgBox("QB Value to add cannot be blank", MsgBoxStyle.Information)
            Else
                MsgBox("Value1 to add cannot be blank", MsgBoxStyle.Information)
            End If

            txtValueQB.Focus()
            Exit Sub
        End If
        ' Blankness is tested on trimmed text but length on the raw text. So "  abc" counts as 5
        ' characters, and 39 letters plus two spaces (41) is rejected.
        If txtValueQB.Text.Length > 40 Then
            If strTabletoValidate = "TBL_VALUES" Then
                MsgBox("QB Value length cannot be more then 40", MsgBoxStyle.Information)
            Else
                MsgBox("Value1 length cannot be more then 40", MsgBoxStyle.Information)
            End If

            txtValueQB.Focus()
            Exit Sub
        End If

        If txtValueDCL.Text.Trim = "" Then
            If strTabletoValidate = "TBL_VALUES" Then
                MsgBox("DCL Value to add cannot be blank", MsgBoxStyle.Information)
            Else
                MsgBox("Value 2 to add cannot be blank", MsgBoxStyle.Information)
            End If

            txtValueDCL.Focus()
            Exit Sub
        End If
        If txtValueDCL.Text.Length > 40 Then
            If strTabletoValidate = "TBL_VALUES" Then
                MsgBox("DCL Value length cannot be more then 40", MsgBoxStyle.Information)
            Else
                MsgBox("Value 2 length cannot be more then 40", MsgBoxStyle.Information)
            End If

            txtValueDCL.Focus()
            Exit Sub
        End If

        ' The description may be empty; only its length is limited.
        If txtDesc.Text.Length > 40 Then
            MsgBox("Description length cannot be more then 40", MsgBoxStyle.Information)
            txtDesc.Focus()
            Exit Sub
        End If


        ' The comparison is case-insensitive. Any lookup value other than TBL_VALUES inserts into
        ' TBL_VALUEPAIRS. Both statements write the same three text boxes in the same order.
        If UCase(getSelectedValidation()) = "TBL_VALUES" Then
            strSql = "insert into TBL_VALUES (validationName, valueQB, valueDCL, valuedesc) values('" & getSelectedText() & "','" & ic(txtValueQB.Text) & "','" & ic(txtValueDCL.Text) & "','" & ic(txtDesc.Text) & "')"

        Else
            strSql = "insert into TBL_VALUEPAIRS (validationName, value1, value2, valuedesc) values('" & getSelectedText() & "','" & ic(txtValueQB.Text) & "','" & ic(txtValueDCL.Text) & "','" & ic(txtDesc.Text) & "')"
        End If

        Try
            ' A nonzero return is treated as failure, and the form stays as it is so the user can
            ' retry.
            If ExecuteNonQuerySql_inVistaDB(strSql, My.Settings.dsTmpFile) <> 0 Then
                MsgBox("Error: " & Err.Description & vbNewLine & "Unable to saves Values Entered.", MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' Clearing first puts the buttons back in add mode. BuildForm then reloads the grid so
            ' the new row appears.
            btnCancel_Click(sender, e)
            BuildForm()
            MsgBox("Record Added.", MsgBoxStyle.Information)
        Catch ex As Exception
            writeOutToLog(ex, False, strSql)
            MsgBox("Error: " & Err.Description & vbNewLine & "Unable to save Values Entered.", MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Like btnAdd_Click, this is called through a wrapper below. Both value boxes must be filled
    ''' even when only the first one is used in the match.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strSql As String
        If txtValueQB.Text.Trim = "" Then
            MsgBox("Value to delete cannot be blank", MsgBoxStyle.Information)
            txtValueQB.Focus()
            Exit Sub
        End If
        If txtValueDCL.Text.Trim = "" Then
            MsgBox("Value to delete cannot be blank", MsgBoxStyle.Information)
            txtValueDCL.Focus()
            Exit Sub
        End If


        If UCase(getSelectedValidation()) = "TBL_VALUES" Then
            ' For TBL_VALUES the match uses the validation name and valueQB only. Every row with
            ' that value under the selected validation is removed, whatever its second value or
            ' description.
            strSql = "delete from TBL_VALUES where validationName = '" + getSelectedText() + "' and valueQB = '" + ic(txtValueQB.Text) + "'"
        Else
            ' Pair rows must match both values. The description plays no part in either delete.
            strSql = "delete from TBL_VALUEPAIRS where validationName = '" + getSelectedText() + "' and value1 = '" + ic(txtValueQB.Text) + "' and value2 = '" + ic(txtValueDCL.Text) + "'"
        End If

        Try
            If ExecuteNonQuerySql_inVistaDB(strSql, My.Settings.dsTmpFile) <> 0 Then
                MsgBox("Error: " & Err.Description & vbNewLine & "Unable to Delete Value Entered.", MsgBoxStyle.Critical)
                writeOutToLog(strSql, False)
                Exit Sub
            End If
            btnCancel_Click(sender, e)
            BuildForm()
            btnDelete.Enabled = False
            MsgBox("Record Deleted.", MsgBoxStyle.Information)
        Catch ex As Exception
            MsgBox("Error: " & Err.Description & vbNewLine & "Unable to Delete Value Entered.")
            writeOutToLog(ex, False, strSql)
        End Try
    End Sub

    Private Sub showSelected()
        If cboValidations.SelectedValue = Nothing Then

        Else
            dgValues.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Returns the tblLookup of the validation whose name matches the trimmed argument. If several
    ''' rows match, the last one read wins. It returns "" when nothing matches or when the query
    ''' throws, after showing the error.
    ''' </summary>
    Private Function getValidationTable(ByVal vSelected As String)
        Dim dt As Data.DataTable
        Dim vToReturn As String = ""
        Try
            dt = getDatabaseRecords("Select tblLookup from tbl_validations where validationName = '" & ic(Trim(vSelected)) & "'", My.Settings.dsTmpFile)
            If dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    vToReturn = row("tblLookup").ToString
                Next row
            End If
        Catch ex As Exception
            MsgBox("Error in getValidationTable: " & ex.Message.ToString, MsgBoxStyle.Critical)
        End Try

        Return vToReturn
    End Function

    Private Function getSelectedValidation()
        ' Requires a selection, since ToString is called on SelectedValue.
        Return ic(cboValidations.SelectedValue.ToString) 'this is the lookup value to data table
    End Function
    Private Function getSelectedText()
        Return ic(cboValidations.Text) 'this is the validation name
    End Function

    Private Sub cboValidations_SelectedValueChanged(sender As Object, e As EventArgs) Handles cboValidations.SelectedValueChanged
    End Sub

    ''' <summary>
    ''' Cells are read by position: 0 is the description, 1 the first value, 2 the second. This
    ''' matches the column order BuildForm adds for both tables.
    ''' </summary>
    Private Sub dgValues_DoubleClick(sender As Object, e As EventArgs) Handles dgValues.DoubleClick
        If dgValues.Rows.Count = 0 Then
        Else
            txtDesc.Text = dgValues.Rows(dgValues.CurrentRow.Index).Cells(0).Value.ToString
            txtValueQB.Text = dgValues.Rows(dgValues.CurrentRow.Index).Cells(1).Value.ToString
            txtValueDCL.Text = dgValues.Rows(dgValues.CurrentRow.Index).Cells(2).Value.ToString

            ' Entering delete mode disables Add until btnCancel_Click, or a finished add or
            ' delete, restores it.
            btnDelete.Enabled = True
            btnAdd.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' These two Handles wrappers connect the button clicks to the routines above.
    ''' </summary>
    Private Sub btnAdd_Click1(sender As Object, e As EventArgs) Handles btnAdd.Click
        btnAdd_Click(sender, e)
    End Sub

    Private Sub btnDelete_Click1(sender As Object, e As EventArgs) Handles btnDelete.Click
        btnDelete_Click(sender, e)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        txtValueQB.Text = ""
        txtValueDCL.Text = ""
        txtDesc.Text = ""
        btnAdd.Enabled = True
        btnDelete.Enabled = False
    End Sub

    ''' <summary>
    ''' Typing a first value and tabbing away fills an empty second box with the same text. Text
    ''' already in the second box is kept.
    ''' </summary>
    Private Sub txtValueQB_LostFocus(sender As Object, e As EventArgs) Handles txtValueQB.LostFocus

        'QB and DCL values are the same so default the DCL value to QB value if it's blank
        If txtValueDCL.Text.Trim = "" Then
            txtValueDCL.Text = txtValueQB.Text
        End If

    End Sub

    ''' <summary>
    ''' Rows and columns are cleared on every call. Columns are added only when the query returns
    ''' rows, so a validation with no rows leaves an empty grid with no columns.
    ''' </summary>
    Private Sub BuildForm()
        If cboValidations.SelectedValue Is Nothing Then
            UpdateStatus("Select Initialize Lookups to load file")
            Exit Sub
        End If

        ' Assigned here but not read elsewhere in this class.
        vSelectedValidation = cboValidations.SelectedValue.ToString
        strTabletoValidate = getValidationTable(cboValidations.Text)
        Dim dt As DataTable
        Dim dr As DataRow
        Dim vCtr As Integer = 0

        dgValues.Rows.Clear()
        dgValues.Columns.Clear()

        ' A case-insensitive match sends pair validations here. Any other lookup value is
        ' displayed from TBL_VALUES below.
        If UCase(cboValidations.SelectedValue.ToString) = "TBL_VALUEPAIRS" Then
            lblValue1.Text = "Value 1"
            lblValue2.Text = "Value 2"
            Try

                dt = getDatabaseRecords("Select * from TBL_VALUEPAIRS where ValidationName = '" & ic(cboValidations.Text) & "'", My.Settings.dsTmpFile)

                If dt.Rows.Count > 0 Then
                    dgValues.Columns.Add("ValueDesc", "Description")
                    dgValues.Columns.Add("Value1", "Value 1")
                    dgValues.Columns.Add("Value2", "Value 2")

                    For Each dr In dt.Rows
                        ' vCtr tracks the index of the row just added; after the clear, rows start
                        ' at 0.
                        dgValues.Rows.Add()
                        dgValues.Rows(vCtr).Cells("ValueDesc").Value = dr("ValueDesc")
                        dgValues.Rows(vCtr).Cells("Value1").Value = dr("Value1")
                        dgValues.Rows(vCtr).Cells("Value2").Value = dr("Value2")
                        vCtr += 1
                    Next dr

                End If
            Catch ex As Exception
                writeOutToLog(ex, False)
                MsgBox("Error On Save: " & ex.Message, MsgBoxStyle.Critical)
            End Try

            ' Returning here skips the add-button and status update at the end, which only the
            ' TBL_VALUES branch reaches.
            Return
        End If

        lblValue1.Text = "QB Value"
        lblValue2.Text = "New Value"
        Try

            dt = getDatabaseRecords("Select * from TBL_VALUES where ValidationName = '" & ic(cboValidations.Text) & "'", My.Settings.dsTmpFile)

            If dt.Rows.Count > 0 Then
                dgValues.Columns.Add("ValueDesc", "Description")
                dgValues.Columns.Add("ValueQB", "QB Value")
                dgValues.Columns.Add("ValueDCL", "New Value")

                For Each dr In dt.Rows
                    dgValues.Rows.Add()
                    dgValues.Rows(vCtr).Cells("ValueDesc").Value = dr("ValueDesc")
                    dgValues.Rows(vCtr).Cells("ValueQB").Value = dr("ValueQB")
                    dgValues.Rows(vCtr).Cells("ValueDCL").Value = dr("ValueDCL")
                    vCtr += 1
                Next dr

            End If
        Catch ex As Exception
            writeOutToLog(ex, False)

            MsgBox("Error On Save: " & ex.Message, MsgBoxStyle.Critical)
        End Try

        'If the display has any values, then enable add button
        If dgValues.Rows.Count > 0 Then
            ' Add is enabled only when rows are shown. Otherwise its current state is left
            ' unchanged.
            btnAdd.Enabled = True
            UpdateStatus("Enter data to Add or Double Click on Row to update record")

        End If

    End Sub

    Private Sub dgValuePairs_DoubleClick(sender As Object, e As EventArgs)
        txtValueQB.Text = dgValues.Rows(dgValues.CurrentRow.Index).Cells(0).Value.ToString
        txtValueDCL.Text = dgValues.Rows(dgValues.CurrentRow.Index).Cells(1).Value.ToString

        btnDelete.Enabled = True
        btnAdd.Enabled = False
    End Sub


    Private Sub cboValidations_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboValidations.SelectedIndexChanged
        ' Changing the selection reloads the grid, the labels and the cached table name.
        BuildForm()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            Dim dlgResult As System.Windows.Forms.DialogResult = Me.OpenFileDialog1.ShowDialog()
            ' A cancel is detected from the dialog result, or by FileName still
            ' holding the default set in InitializeComponent.
            If dlgResult <> System.Windows.Forms.DialogResult.OK OrElse OpenFileDialog1.FileName = "OpenFileDialog1" Then
                MsgBox("Please select a File to be loaded", MsgBoxStyle.Information)

                Exit Sub
            End If

            ' A return of 0 counts as success, and the combo is then rebound to the reloaded
            ' validation list. Any other return is reported as a possible duplicate in the file.
            If loadValidations(OpenFileDialog1.FileName, "default") = 0 Then
                Dim dt As DataTable = getDatabaseRecords("Select * from tbl_Validations", My.Settings.dsTmpFile)
                cboValidations.DataSource = dt
                cboValidations.DisplayMember = "ValidationName"
                cboValidations.ValueMember = "tblLookup"
            Else
                MsgBox("ERROR: Issue loading the Validation file. Verify there are no duplicate records in file...")
                Exit Sub
            End If

            UpdateStatus("Double Click on row to update a record")
            btnAdd.Enabled = True

        Catch ex As Exception
            writeOutToLog(ex, True, "Unable to open  database! Check to ensure you have permissions to the C:\ProgramData\BrameVel\ directory")
        End Try
    End Sub

    Private Sub dgValues_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgValues.CellContentClick

    End Sub

    Private Sub cboValidations_DisplayMemberChanged(sender As Object, e As EventArgs) Handles cboValidations.DisplayMemberChanged

    End Sub

    Private Sub SaveData_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Exports every row of both tables, not just the selected validation. Each
        ' DataTable.WriteXml call writes one file into the BIGLogLocation folder and replaces any
        ' file of the same name.
        Dim dt As DataTable = getDatabaseRecords("Select * from TBL_VALUES", My.Settings.dsTmpFile)
        dt.WriteXml(My.Settings.BIGLogLocation & "\TBL_VALUES.xml")
        Dim dt1 As DataTable = getDatabaseRecords("Select * from TBL_VALUEPAIRS", My.Settings.dsTmpFile)
        dt1.WriteXml(My.Settings.BIGLogLocation & "\TBL_VALUEPAIRS.xml")

        UpdateStatus("Updates saved")
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Close ends the form, and Dispose then releases its controls.
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Shows the message along with the short time of the update, so the user can tell when the
    ''' status last changed.
    ''' </summary>
    Sub UpdateStatus(ByVal strNewStatus As String)
        statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub
End Class
