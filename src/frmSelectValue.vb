''' <summary>
''' A selection dialog fills the dgGuid grid from the DataTable given to the constructor, laying out
''' columns according to the type string. When the user clicks Select, the current row's cells are
''' copied into the public strSelected fields and iSelectedModelVersion, which the caller reads
''' after the form closes. The designer columns are reused with different meanings in each mode:
''' LicenseGuid holds SQLSourceName for USERDEFINED, ModelName for ROLLUPDEF and sourcename for
''' MODEL. isCanceled starts True and turns False only after a Select completes, so callers should
''' check it before trusting the fields.
''' </summary>
Public Class frmSelectValue

    ''' <summary>
    ''' Only btnSelect_Click writes these output fields, and each mode sets just some of them; the
    ''' rest keep "" or 0.
    ''' </summary>
    Public strSelectedSourcepk As String = ""
    Public strSelectedSourceName As String = ""
    Public strSelectedQBGuid As String = ""
    Public strSelectedModel As String = ""
    Public iSelectedModelVersion As Integer = 0
    Public strSelectedSqlSourceName As String = ""
    Public strSelectedSourceType As String = ""
    Public strSelectedModelSourceType As String = ""

    Public strSQLSourceName As String = ""
    Public strDSNName As String = ""
    Public strSourceSqlStatement As String = ""
    Public strSourcePkSqlStatement As String = ""

    ''' <summary>
    ''' Starts True, so closing the window any way other than a completed Select counts as a cancel.
    ''' </summary>
    Public isCanceled As Boolean = True
    Dim iRowCnt As Integer = 0
    Dim dt As DataTable
    Dim strType As String = ""
    Sub New(ptbl As DataTable, pType As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        dt = ptbl
        ' UCase makes the mode checks case-insensitive, so "model" and "MODEL" behave the same;
        ' any other value adds no rows in Load.
        strType = UCase(pType)

    End Sub
    Private Sub frmSelectValue_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.CenterToScreen()
        Me.BackColor = System.Drawing.Color.White
        UpdateStatus("Select a file")
        Me.dgGuid.RowHeadersVisible = False
        dgGuid.Rows.Clear()
        ' Tracks the index of the row just appended. This works because the grid was cleared
        ' above, so Rows.Add() puts row i at index i.
        Dim i As Integer = 0
        Try

            ' Columns 2 and 3 receive the SQL statement texts, then are hidden so the user sees
            ' only the first two columns.
            If strType = "USERDEFINED" Then
                For Each row In dt.Rows
                    dgGuid.Rows.Add()

                    Me.dgGuid.Rows(i).Cells("LicenseGuid").Value = row("SQLSourceName").ToString()
                    Me.dgGuid.Rows(i).Cells("companyName").Value = row("DSNName").ToString()
                    Me.dgGuid.Rows(i).Cells("GuidType").Value = row("SourceSqlStatement").ToString()
                    Me.dgGuid.Rows(i).Cells("Sourcepk").Value = row("SourcePkSqlStatement").ToString()
                    i = i + 1
                Next
                Me.dgGuid.Columns(2).Visible = False
                Me.dgGuid.Columns(3).Visible = False
            ElseIf strType = "ROLLUPDEF" Then
                ' Only the first column is shown in this mode, relabelled for model names; every
                ' other named column is hidden below.
                Me.dgGuid.Columns(0).HeaderText = "Model Name"
                For Each row In dt.Rows
                    dgGuid.Rows.Add()

                    Me.dgGuid.Rows(i).Cells("LicenseGuid").Value = row("ModelName").ToString()
                    i = i + 1

                Next
                Me.dgGuid.Columns("companyName").Visible = False
                Me.dgGuid.Columns("GUIDType").Visible = False
                ' Columns are looked up by the designer's names: Mono's column lookup is
                ' case-sensitive.
                Me.dgGuid.Columns("ModelVersion").Visible = False
                Me.dgGuid.Columns("sourcePk").Visible = False
                Me.dgGuid.Columns("sourcetype").Visible = False
                Me.dgGuid.Columns("ModelSourceType").Visible = False

            ElseIf strType = "MODEL" Then
                ' Headers and widths are set by position, but values are written by column name
                ' below.
                Me.dgGuid.Columns(0).HeaderText = "Source Name"
                Me.dgGuid.Columns(0).Width = 200
                Me.dgGuid.Columns(1).HeaderText = "Type"
                Me.dgGuid.Columns(1).Width = 40
                Me.dgGuid.Columns(2).HeaderText = "Model Name"
                Me.dgGuid.Columns(2).Width = 175
                Me.dgGuid.Columns(3).HeaderText = "Version"
                Me.dgGuid.Columns(3).Width = 40
                Me.dgGuid.Columns(4).HeaderText = "Guid"
                Me.dgGuid.Columns(5).HeaderText = "SourceType"
                Me.dgGuid.Columns(6).HeaderText = "Modelsourcetype"

                For Each row In dt.Rows

                    dgGuid.Rows.Add()

                    Me.dgGuid.Rows(i).Cells("LicenseGuid").Value = row("sourcename").ToString()
                    Me.dgGuid.Rows(i).Cells("companyName").Value = row("sqlsourcename").ToString()
                    Me.dgGuid.Rows(i).Cells("GUIDType").Value = row("modelname").ToString()
                    Me.dgGuid.Rows(i).Cells("modelversion").Value = row("modelversion").ToString()
                    Me.dgGuid.Rows(i).Cells("sourcepk").Value = row("sourcepk").ToString()
                    Me.dgGuid.Rows(i).Cells("sourcetype").Value = row("sourcetype").ToString()
                    Me.dgGuid.Rows(i).Cells("modelsourcetype").Value = row("modelsourcetype").ToString()
                    i = i + 1

                Next
                ' These three columns are forced visible so that model name, version and source pk
                ' are shown in this mode.
                Me.dgGuid.Columns("GUIDType").Visible = True
                Me.dgGuid.Columns("ModelVersion").Visible = True
                Me.dgGuid.Columns("sourcePk").Visible = True

            End If


        Catch ex As Exception
            ' A failure while filling, such as a missing DataTable column, is logged and leaves
            ' any rows already added in the grid.
            writeOutToLog(ex, True, "Error in : frmCYTEZAGuidSelect_Load - Loading Grid")
        End Try
    End Sub
    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click

        Try

            ' With no rows the click does nothing: the form stays open and isCanceled stays True.
            If Me.dgGuid.Rows.Count = 0 Then
                Exit Sub
            End If
            ' In VB an empty string equals Nothing, so an empty first cell shows a red status and
            ' keeps the form open. A null cell Value makes ToString throw instead, and the Catch
            ' below logs it.
            If Me.dgGuid.Rows(Me.dgGuid.CurrentRow.Index).Cells("LicenseGuid").Value.ToString = Nothing Then
                UpdateStatus("No File has been selected", "Red")
                Exit Sub
            End If
            If strType = "USERDEFINED" Then
                strSelectedSqlSourceName = Me.dgGuid.Rows(Me.dgGuid.CurrentRow.Index).Cells("LicenseGuid").Value.ToString
                strSelectedSourceName = Me.dgGuid.Rows(Me.dgGuid.CurrentRow.Index).Cells("companyName").Value
            ElseIf strType = "ROLLUPDEF" Then
                strSelectedModel = Me.dgGuid.Rows(Me.dgGuid.CurrentRow.Index).Cells("LicenseGuid").Value.ToString

            Else
                ' This branch handles MODEL and any unrecognised type.
                strSelectedSourcepk = Me.dgGuid.Rows(Me.dgGuid.CurrentRow.Index).Cells("sourcepk").Value.ToString
                strSelectedSourceName = Me.dgGuid.Rows(Me.dgGuid.CurrentRow.Index).Cells("LicenseGuid").Value.ToString
                strSelectedSqlSourceName = Me.dgGuid.Rows(Me.dgGuid.CurrentRow.Index).Cells("companyName").Value.ToString
                strSelectedModel = Me.dgGuid.Rows(Me.dgGuid.CurrentRow.Index).Cells("GUIDType").Value.ToString
                ' The string is converted implicitly to Integer, so "3" becomes 3; text that is
                ' not numeric throws, and the Catch leaves isCanceled True.
                iSelectedModelVersion = Me.dgGuid.Rows(Me.dgGuid.CurrentRow.Index).Cells("modelversion").Value.ToString
                strSelectedSourceType = Me.dgGuid.Rows(Me.dgGuid.CurrentRow.Index).Cells("sourcetype").Value.ToString
                strSelectedModelSourceType = Me.dgGuid.Rows(Me.dgGuid.CurrentRow.Index).Cells("modelsourcetype").Value.ToString
            End If
            ' The log block runs in every mode, so fields a mode did not set are logged as empty
            ' or 0.
            writeOutToLog(" ")
            writeOutToLog("####### CYTEZA MODEL LOADED ######## ")
            writeOutToLog("Source Name : " & strSelectedSourceName)
            writeOutToLog("Source PK   : " & strSelectedSourcepk)
            writeOutToLog("Source Type : " & strSelectedSourceType)
            writeOutToLog("Model Name  : " & strSelectedModel)
            writeOutToLog("Model Ver   : " & iSelectedModelVersion)
            writeOutToLog("####### END MODEL ######## ")
            writeOutToLog(" ")
            ' Cleared only after every field assignment has succeeded, then the form closes.
            isCanceled = False
            Me.Close()
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in : btnSelect_Click - No Grid Value Selected")
        End Try

    End Sub


    ''' <summary>
    ''' An empty colour gives black text; any other name is passed to getColor, e.g. "Red" for
    ''' errors. Each update also stamps the current time.
    ''' </summary>
    Public Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            Statusbar.ForeColor = System.Drawing.Color.Black
        Else
            Statusbar.ForeColor = getColor(strcolor)
        End If

        Statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        ' Only the source pk is reset here; every other output field keeps its value.
        strSelectedSourcepk = ""
        isCanceled = True
        Me.Close()
    End Sub
End Class
