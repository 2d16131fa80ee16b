' A Windows form for viewing and editing the miscCounts rows of one company at a time. Each row is
' keyed by company guid, value name and date. Load fills the company list, then InitForm resets
' the edit fields and buildValueGrid shows that company's rows. Double-clicking a row copies it
' into the edit fields and locks the key fields. Add, Update and Delete each run their SQL, then
' rebuild the grid and call InitForm. Every query uses the DSN passed to the constructor and takes
' the company guid from cboCompanies.SelectedValue.
Imports System.ComponentModel
Imports System.Windows.Forms.ComboBox

Public Class frmCounts

    ''' <summary>
    ''' Set only by the constructor and passed to every database helper, so each query in this form
    ''' runs against this one DSN.
    ''' </summary>
    Dim strCYTEZADsn As String = ""

    Sub New(pCytezaDsn As String)
        InitializeComponent()
        strCYTEZADsn = pCytezaDsn
    End Sub
    Private Sub frmMiscCounts_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Dim strProdName = My.Application.Info.ProductName.ToString()
        CenterToScreen()
        BackColor = Color.White

        Try

            ' The result is bound to the combo with ActiveFileGuid as its value, so SelectedValue
            ' is the guid that every later query matches against peercomparisonGuid.
            Dim dt As DataTable = getCompanyList(strCYTEZADsn, License.GetCustomerId(), "A", 0)
            If dt.Rows.Count <> 0 Then
                cboCompanies.Items.Clear()
                cboCompanies.DataSource = dt
                cboCompanies.ValueMember = "ActiveFileGuid"
                cboCompanies.DisplayMember = "CompanyName"
                ' Selecting the first company by code does not raise SelectionChangeCommitted, so
                ' the grid for it is built explicitly below.
                cboCompanies.SelectedIndex = 0
            Else
                UpdateStatus("No Authorized Companies Found", "Red")
                ' With no companies, the method returns before InitForm and buildValueGrid, so the
                ' grid stays empty and the buttons keep their designer state.
                Exit Sub
            End If

            InitForm()
            buildValueGrid()
            ' Set after InitForm, because InitForm ends by clearing the status text.
            UpdateStatus("Double Click a Row to Update")

        Catch ex As Exception
            writeOutToLog(ex, True) 'write exception error to the log file
        End Try

    End Sub
    Private Sub buildValueGrid()
        ' *******************************************************************************************
        ' Routine: buildValueGrid
        ' Description: 
        '  This routine will build the grid with the selected company's values
        ' ******************************************************************************************
        Dim strSQL As String = ""
        Dim dt As DataTable
        Dim iCount As Integer = 0
        ' Cleared before the query, so a failing query leaves an empty grid instead of the
        ' previous company's rows.
        dgValues.Rows.Clear()
        Try

            ' Rows come newest date first.
            strSQL = "Select * from miscCounts where PeerComparisonGUID = '" & ic(cboCompanies.SelectedValue) & "' order by date desc"
            dt = getDatabaseRecordsSQL(strCYTEZADsn, strSQL)
            ' iCount matches the index of the row just added, because the grid was emptied above.
            For Each drow In dt.Rows
                dgValues.Rows.Add()
                dgValues.Rows(iCount).Cells("ValueName").Value = drow("ValueName").ToString
                ' The date is stored as its default string form, and the double-click handler
                ' converts that text back into a date.
                dgValues.Rows(iCount).Cells("AsOfDate").Value = drow("Date").ToString
                dgValues.Rows(iCount).Cells("Value").Value = drow("Value").ToString
                iCount += 1
            Next
            dgValues.AutoResizeColumns()
            dgValues.RowHeadersVisible = False
        Catch ex As Exception
            writeOutToLog(ex, True) 'write exception error to the log file
        End Try

    End Sub
    Public Sub UpdateStatus(ByVal strNewStatus As String, Optional ByVal strcolor As String = "")
        '*****************************************************************************************
        '* Routine: UpdateStatus
        '* Description, this updates the status bar at the bottom
        '****************************************************************************************
        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = getColor(strcolor)
        End If
        Statusbar.Text = strNewStatus
        ' The time shown tells when the status text last changed.
        LastTime.Text = Now().ToShortTimeString
    End Sub
    Private Sub dgValues_DoubleClick(sender As Object, e As EventArgs) Handles dgValues.DoubleClick
        ' ************************************************************************************************
        ' Routine: datagrid values_Doubleclick
        ' Description:
        '  This routine will read the selected row from the grid into the fields
        ' ************************************************************************************************

        If dgValues.CurrentRow Is Nothing Then
            Exit Sub
        End If

        ' Only the name cell is tested for Nothing; the date and value cells are read as if they
        ' are filled.
        If Not dgValues.Rows(dgValues.CurrentRow.Index).Cells("valueName").Value Is Nothing Then
            cboValueName.Text = dgValues.Rows(dgValues.CurrentRow.Index).Cells("valueName").Value.ToString
            ' The grid's date text is assigned to the picker's Date value by implicit conversion.
            DateTimePicker1.Value = dgValues.Rows(dgValues.CurrentRow.Index).Cells("asofDate").Value.ToString
            txtValue.Text = dgValues.Rows(dgValues.CurrentRow.Index).Cells("value").Value.ToString
            btnDelete.Enabled = True
            ' Add is disabled because a loaded row already exists under this key. Update and
            ' Delete match the row by the locked name and date.
            btnAdd.Enabled = False
            btnUpdate.Enabled = True
            btnCancel.Enabled = True
            ' Locks the key fields for update and delete; InitForm unlocks both again.
            cboValueName.Enabled = False
            DateTimePicker1.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Raised only when the user picks a company, not when SelectedIndex is set in code.
    ''' </summary>
    Private Sub cboCompanies_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboCompanies.SelectionChangeCommitted
        '****************************************************************************************************
        '  this routine will rebuild the grid for the selected company
        '*****************************************************************************************************
        buildValueGrid()
        InitForm()
    End Sub
    Public Sub InitForm()
        ' Initialize all fields for adds
        txtValue.Text = ""
        cboValueName.Text = ""
        ' Now carries a time of day, but every query formats only the date, so only the date part
        ' matters.
        DateTimePicker1.Value = Now()
        btnDelete.Enabled = False
        btnAdd.Enabled = True
        btnUpdate.Enabled = False
        btnCancel.Enabled = False
        DateTimePicker1.Enabled = True
        cboValueName.Enabled = True

        Dim strSQL As String
        Dim drow As Object
        Dim dt As DataTable

        Try

            ' There is no company filter, so the list offers value names used by any company.
            strSQL = "Select valuename from miscCounts group by valuename order by valuename"
            dt = getDatabaseRecordsSQL(strCYTEZADsn, strSQL)
            cboValueName.Items.Clear()
            For Each drow In dt.Rows
                cboValueName.Items.Add(drow("valueName").ToString)
            Next

        Catch ex As Exception
            writeOutToLog(ex, True) 'write exception error to the log file
        End Try
        ' Clears the status, so any caller that wants a message must set it after calling
        ' InitForm.
        UpdateStatus("")
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim strInsertSQL As String
        '************************************************************************************************************ 
        ' Subroutine: btnAdd_Click
        ' Inputs: none
        ' Outputs: none
        ' Purpose: Insert a new record into misc counts 
        '
        '*****************************************************************************************************************

        If cboValueName.Text.Length > 63 Then
            UpdateStatus("Value Name is too long", "Red")
            Exit Sub
        End If

        If ic(cboValueName.Text) = "" Then
            UpdateStatus("Value Name is Required", "Red")
            Exit Sub
        End If

        If txtValue.Text = "" Then
            UpdateStatus("Value is Required", "Red")
            Exit Sub
        End If
        ' IsNumeric accepts text in the current culture. CDbl and the invariant ToString below
        ' then write it with a dot, so in a comma-decimal culture "1,5" is stored as 1.5.
        If Not IsNumeric(txtValue.Text) Then
            UpdateStatus("Value field should be Numeric", "Red")
            Exit Sub
        End If

        strInsertSQL = ""
        Try
            ' Looks for an existing row with the same company, name and eight-digit yyyyMMdd date.
            ' The insert only runs when none is found.
            strInsertSQL = "Select * from miscCounts where peercomparisonGuid = '" & ic(cboCompanies.SelectedValue) & "' and valuename = '" & ic(cboValueName.Text) & "' and date = '" & DateTimePicker1.Value.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture) & "'"

            Dim dt As DataTable = getDatabaseRecordsSQL(strCYTEZADsn, strInsertSQL)
            If dt.Rows.Count > 0 Then
                UpdateStatus("It Appears this Value Name and Date already Exist", "Red")
                Exit Sub
            End If
            strInsertSQL = "Insert into misccounts(peercomparisonGuid,valuename,date,value) values('" & ic(cboCompanies.SelectedValue) & "','" & ic(cboValueName.Text) & "','" & DateTimePicker1.Value.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture) & "'," & CDbl(txtValue.Text).ToString(Globalization.CultureInfo.InvariantCulture) & ")"
            ExecuteNonQuerySql_inMSSQL(strInsertSQL, strCYTEZADsn, True)

            ' The grid is rebuilt before InitForm, and the form is reset for the next add.
            buildValueGrid()
            InitForm()
        Catch ex As Exception
            writeOutToLog(ex, True) 'write exception error to the log file
        End Try


    End Sub


    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim strSQL As String


        '  **************************************************************************************
        ' Subroutine: btnDelete_Click
        '  Input: none
        '  Output: none
        '  Purpose: to delete this record
        '
        '*******************************************************************************************

        If MsgBox("Record will be permantly Deleted. Continue Anyway?", vbDefaultButton2 + vbQuestion + vbYesNo, Application.ProductName) = vbNo Then
            UpdateStatus("Delete Cancelled")
            Exit Sub
        End If
        Try
            ' The key comes from the fields that the double-click loaded and locked, so this
            ' deletes the row that was selected.
            strSQL = "delete from misccounts where peercomparisonGuid = '" & ic(cboCompanies.SelectedValue) & "' and valuename = '" & ic(cboValueName.Text) & "' and date = '" & DateTimePicker1.Value.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture) & "'"
            ExecuteNonQuerySql_inMSSQL(strSQL, strCYTEZADsn, True)

            buildValueGrid()
            InitForm()
            ' Set after InitForm, because InitForm clears the status.
            UpdateStatus("Record Deleted")

        Catch ex As Exception
            writeOutToLog(ex, True) 'write exception error to the log file
        End Try


    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        Dim strSQL As String


        '  **************************************************************************************
        ' Subroutine: btnUpdate_Click
        '  Input: none
        '  Output: none
        '  Purpose: to Update this record
        '
        '*******************************************************************************************

        If ic(cboValueName.Text) = "" Then
            UpdateStatus("Value Name is Required", "Red")
            Exit Sub
        End If

        If txtValue.Text = "" Then
            UpdateStatus("Value is Required", "Red")
            Exit Sub
        End If
        If Not IsNumeric(txtValue.Text) Then
            UpdateStatus("Value field should be Numeric", "Red")
            Exit Sub
        End If
        Try

            ' The value is written in invariant form, for example 2.5. Only the row matching the
            ' company, name and formatted date is changed.
            strSQL = "update misccounts set value = '" & CDbl(txtValue.Text).ToString(Globalization.CultureInfo.InvariantCulture) & "' where peercomparisonGuid = '" & ic(cboCompanies.SelectedValue) & "' and valuename = '" & ic(cboValueName.Text) & "' and date = '" & DateTimePicker1.Value.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture) & "'"

            ExecuteNonQuerySql_inMSSQL(strSQL, strCYTEZADsn, True)

            buildValueGrid()
            InitForm()
            ' Set after InitForm, because InitForm clears the status.
            UpdateStatus("Record Updated")

        Catch ex As Exception
            writeOutToLog(ex, True) 'write exception error to the log file
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilding the grid and calling InitForm drops any loaded row, unlocks the key fields and
    ''' returns the form to add mode.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        '  **************************************************************************************
        ' Subroutine: btnCancel_Click
        '  Input: none
        '  Output: none
        '  Purpose: to initialize the form
        '
        '*******************************************************************************************
        buildValueGrid()
        InitForm()
    End Sub

    ''' <summary>
    ''' Closes the form without saving whatever is in the edit fields.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        '  **************************************************************************************
        ' Subroutine: btnClose_Click
        '  Input: none
        '  Output: none
        '  Purpose: to close the form
        '
        '*******************************************************************************************

        Close()
    End Sub
End Class
