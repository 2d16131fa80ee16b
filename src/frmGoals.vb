''' <summary>
''' A form for editing the metricGoals table, reached through the connection string passed to the
''' constructor. Load fills the grid through buildMetricList. Double-clicking a row copies it into
''' the edit fields and switches the buttons to edit mode. Add, Update and Delete validate the
''' fields, build SQL text and run it, then call buildMetricList to reload the grid and InitForm to
''' return to add mode. Errors from database work are passed to writeOutToLog, and messages go to
''' the status bar through UpdateStatus.
''' </summary>
Public Class frmGoals
    ''' <summary>
    ''' Connection string used by every query on this form; the constructor sets it before Load can
    ''' run.
    ''' </summary>
    Dim strCYTEZADsn As String = ""
    Public Sub New(ByVal pCytezaDsn As String)
        InitializeComponent()
        strCYTEZADsn = pCytezaDsn
    End Sub
    Private Sub frmGoals_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strApplicationName As String
        strApplicationName = My.Application.Info.ProductName.ToString
        CenterToScreen()
        BackColor = Color.White
        buildMetricList()
    End Sub
    Public Sub buildMetricList()
        ' Index of the grid row just added; it matches the source row only because the grid is
        ' cleared first, so the third record lands in row 2.
        Dim i As Integer = 0

        Dim strSQL As String = ""
        Try
            strSQL = "Select * from metricGoals order by Measurename"
            Dim dt As DataTable = getDatabaseRecordsSQL(strCYTEZADsn, strSQL)
            ' Without clearing, Rows(i) would point at rows left from an earlier load, and new
            ' values would overwrite them instead of the new rows.
            dgMetrics.Rows.Clear()

            For Each row In dt.Rows
                dgMetrics.Rows.Add()
                dgMetrics.Rows(i).Cells("MeasureName").Value = row("MeasureName").ToString
                dgMetrics.Rows(i).Cells("Period").Value = row("Period").ToString
                dgMetrics.Rows(i).Cells("Goal").Value = row("Goal").ToString
                i += 1
            Next
            dgMetrics.AutoResizeColumns()
            dgMetrics.RowHeadersVisible = False
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub
    Private Sub dgMetrics_DoubleClick(sender As Object, e As EventArgs) Handles dgMetrics.DoubleClick
        ' The edit fields are filled only when the measure name cell holds a value.
        If dgMetrics.Rows(dgMetrics.CurrentRow.Index).Cells("measurename").Value IsNot Nothing Then
            txtMeasureName.Text = dgMetrics.Rows(dgMetrics.CurrentRow.Index).Cells("measurename").Value.ToString

            ' Period is read back as text and assigned to a Date property, so this relies on
            ' Visual Basic's implicit string-to-Date conversion.
            DateTimePicker1.Value = dgMetrics.Rows(dgMetrics.CurrentRow.Index).Cells("period").Value.ToString
            txtGoal.Text = dgMetrics.Rows(dgMetrics.CurrentRow.Index).Cells("goal").Value.ToString
            btnDelete.Enabled = True
            ' Edit mode: Add is off and the name box is locked, so Update and Delete match the row
            ' that was loaded.
            btnAdd.Enabled = False
            btnUpdate.Enabled = True
            btnCancel.Enabled = True
            txtMeasureName.Enabled = False
        End If
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' The checks run in order (name present, no comma, goal present, goal numeric), and the
        ' first failure shows a red message and stops.
        If ic(txtMeasureName.Text) = "" Then
            UpdateStatus("Measure Name is Required", "Red")
            Exit Sub
        End If
        If InStr(txtMeasureName.Text, ",") > 0 Then
            UpdateStatus("Measure Name: Comma is an Invalid character", "Red")
            Exit Sub
        End If
        If ic(txtGoal.Text) = "" Then
            UpdateStatus("Goal Value is Required", "Red")
            Exit Sub
        End If
        If Not IsNumeric(txtGoal.Text) Then
            UpdateStatus("Goal Value field should be Numeric", "Red")
            Exit Sub
        End If
        Dim strSQL As String = ""
        Try
            ' Existing rows with the same measure name are looked up first, so a duplicate is
            ' reported rather than inserted.
            strSQL = "Select * from MetricGoals where MeasureName = '" & ic(txtMeasureName.Text) & "'"
            If getDatabaseRecordsSQL(strCYTEZADsn, strSQL).Rows.Count > 0 Then
                UpdateStatus("It Appears this Measure Name already Exist", "Red")
                Exit Sub
            End If

            ' The date is written as yyyyMMdd, and the goal is parsed in the current culture but
            ' written with invariant formatting, so "12,5" typed under a comma-decimal culture
            ' goes into the SQL as 12.5.
            strSQL = "Insert into MetricGoals(MeasureName,period,goal) values('" & ic(txtMeasureName.Text) & "','" & DateTimePicker1.Value.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture) & "'," & CDec(txtGoal.Text).ToString(Globalization.CultureInfo.InvariantCulture) & ")"
            ExecuteNonQuerySql_inMSSQL(strSQL, strCYTEZADsn, True)
            buildMetricList()
            InitForm()
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' An empty colour gives black text, and any other colour name goes through getColor; every
    ''' call also stamps the current time.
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
    ''' <summary>
    ''' Returns the form to add mode: fields empty, date set to now, only Add enabled, name box
    ''' editable, status cleared.
    ''' </summary>
    Sub InitForm()
        txtMeasureName.Text = ""
        txtGoal.Text = ""
        DateTimePicker1.Value = Now
        btnDelete.Enabled = False
        btnAdd.Enabled = True
        btnUpdate.Enabled = False
        btnCancel.Enabled = False
        txtMeasureName.Enabled = True
        DateTimePicker1.Enabled = True
        UpdateStatus("", "")
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Cancel discards edits by reloading the grid and resetting the fields.
        buildMetricList()
        InitForm()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' No is the default button, so pressing Enter cancels the delete.
        If MsgBox("Record will be permantly Deleted. Continue Anyway?", vbQuestion + vbYesNo + vbDefaultButton2, Application.ProductName) = vbNo Then
            UpdateStatus("Delete Cancelled")
            Exit Sub
        End If
        Try
            ' The row is matched by measure name only, which is why the name box stays locked in
            ' edit mode.
            Dim strSQL As String = "delete from metricGoals where measureName = '" & ic(txtMeasureName.Text) & "'"
            ExecuteNonQuerySql_inMSSQL(strSQL, strCYTEZADsn, True)
            buildMetricList()
            InitForm()
            UpdateStatus("Record Deleted")
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        If ic(txtMeasureName.Text) = "" Then
            UpdateStatus("Measure Name is Required", "Red")
            Exit Sub
        End If
        If InStr(txtMeasureName.Text, ",") > 0 Then
            UpdateStatus("Measure Name: Comma is an Invalid character", "Red")
            Exit Sub
        End If
        If txtGoal.Text = "" Then
            UpdateStatus("Goal Value is Required", "Red")
            Exit Sub
        End If
        If Not IsNumeric(txtGoal.Text) Then
            UpdateStatus("Goal Value field should be Numeric", "Red")
            Exit Sub
        End If
        Try
            ' Goal and period use the same invariant formats as the insert, and the row is matched
            ' by measure name.
            Dim strSQL As String = "update metricGoals set goal = '" & CDec(txtGoal.Text).ToString(Globalization.CultureInfo.InvariantCulture) & "', period = '" & DateTimePicker1.Value.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture) & "' where MeasureName = '" & ic(txtMeasureName.Text) & "'"
            ExecuteNonQuerySql_inMSSQL(strSQL, strCYTEZADsn, True)
            buildMetricList()
            InitForm()
            UpdateStatus("Record Updated")
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub
End Class
