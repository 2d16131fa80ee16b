''' <summary>
''' A picker form that fills a grid from a DataTable given to the constructor and hands the user's
''' choice back through public fields, which the caller reads after the form closes. The constructor
''' stores the table and an upper-cased type code. Load uses that code to choose the source column
''' for the hidden key cell: "ActiveFileGuid" for COA, "sourcepk" for SRC. Select copies the current
''' row's name and key into strSelectedSourceName and strSelectedSourcepk, logs them and closes.
''' Cancel clears the key, sets isCanceled and closes, so callers should check isCanceled before
''' using the selection.
''' </summary>
Public Class frmCYTEZAGuidSelect

    ' This Form list companies that we can pull CYTEZA Report information from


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
    ''' Stays False unless Cancel is clicked. Closing the form any other way leaves it False and the
    ''' key fields at their defaults.
    ''' </summary>
    Public isCanceled As Boolean = False
    Private iRowCnt As Integer = 0
    Private dt As DataTable
    Dim strType As String = ""

    Public Sub New(ptbl As DataTable, pType As String)
        ' This call is required by the designer.
        InitializeComponent()
        dt = ptbl
        ' Upper-casing makes the "COA" and "SRC" comparisons in Load and Select case-insensitive,
        ' so "coa" behaves like "COA".
        strType = UCase(pType)
    End Sub

    Private Sub frmCYTEZAGuidSelect_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.CenterToScreen()
        Me.BackColor = System.Drawing.Color.White
        UpdateStatus("Select a file")
        Me.dgGuid.RowHeadersVisible = False
        dgGuid.Rows.Clear()
        Dim RowCnt As Integer = 0
        Try
            ' Load CoA stuff
            If strType = "COA" Then
                ' RowCnt matches each new row's index only because the grid was cleared just
                ' before this loop.
                For Each row In dt.Rows
                    dgGuid.Rows.Add()
                    dgGuid.Rows(RowCnt).Cells("LicenseGuid").Value = row("ActiveFileGuid").ToString
                    dgGuid.Rows(RowCnt).Cells("companyName").Value = row("CompanyName").ToString
                    RowCnt = RowCnt + 1
                Next
                ' Columns are hidden by position, not by name, so reordering the designer columns
                ' changes which ones are hidden.
                dgGuid.Columns(0).Visible = False
                dgGuid.Columns(2).Visible = False

            Else
                ' Load Peer Companison stuff
                If strType = "SRC" Then
                    For Each row In dt.Rows
                        dgGuid.Rows.Add()
                        dgGuid.Rows(RowCnt).Cells("LicenseGuid").Value = row("sourcepk").ToString
                        dgGuid.Rows(RowCnt).Cells("companyName").Value = row("CompanyName").ToString
                        row("PCCustomerid").ToString()
                        RowCnt = RowCnt + 1
                    Next
                    dgGuid.Columns(0).Visible = False
                    dgGuid.Columns(2).Visible = False

                Else
                    ' Any other type code leaves the grid with no data rows.
                    MsgBox("Coding error")
                End If
            End If


        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, True, "Error in : frmCYTEZAGuidSelect_Load - Loading Grid")
        End Try
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        Try
            If Me.dgGuid.Rows.Count = 0 Then
                Exit Sub
            End If
            ' If the cell holds Nothing, ToString throws instead of matching, and the Catch logs
            ' the error without closing the form.
            If dgGuid.Rows(dgGuid.CurrentRow.Index).Cells("LicenseGuid").Value.ToString = Nothing Then
                UpdateStatus("No File has been selected", "Red")
                Exit Sub
            End If

            If strType = "COA" Then
                strSelectedSourceName = dgGuid.Rows(dgGuid.CurrentRow.Index).Cells("companyName").Value.ToString
                strSelectedSourcepk = dgGuid.Rows(dgGuid.CurrentRow.Index).Cells("LicenseGuid").Value.ToString
            Else
                ' SRC reads the same cells as COA. The two differ only in which source column
                ' filled LicenseGuid during Load.
                If strType = "SRC" Then
                    strSelectedSourceName = dgGuid.Rows(dgGuid.CurrentRow.Index).Cells("companyName").Value.ToString
                    strSelectedSourcepk = dgGuid.Rows(dgGuid.CurrentRow.Index).Cells("LicenseGuid").Value.ToString
                End If
            End If

            modStandardFunctions.writeOutToLog(" ")
            modStandardFunctions.writeOutToLog("####### CYTEZA MODEL LOADED ######## ")
            modStandardFunctions.writeOutToLog("Source Name : " + strSelectedSourceName)
            modStandardFunctions.writeOutToLog("Source PK   : " + strSelectedSourcepk)
            ' Nothing in this form sets these next three fields, so they log whatever a caller
            ' assigned, or else their defaults.
            modStandardFunctions.writeOutToLog("Source Type : " + strSelectedSourceType)
            modStandardFunctions.writeOutToLog("Model Name  : " + strSelectedModel)
            modStandardFunctions.writeOutToLog("Model Ver   : " & iSelectedModelVersion)
            modStandardFunctions.writeOutToLog("####### END MODEL ######## ")
            modStandardFunctions.writeOutToLog(" ")
            Me.Close()
        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, True, "Error in : btnSelect_Click - No Grid Value Selected")
        End Try

    End Sub
    ''' <summary>
    ''' An empty colour resets the text to black, so a plain status clears an earlier red warning.
    ''' The time stamp refreshes on every call.
    ''' </summary>
    Public Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            Me.Statusbar.ForeColor = Color.Black
        Else
            Me.Statusbar.ForeColor = modStandardFunctions.getColor(strcolor)
        End If
        Me.Statusbar.Text = strNewStatus
        Me.LastTime.Text = Now().ToShortTimeString
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Clearing the key means a caller that only tests the key for emptiness still sees no
        ' selection.
        strSelectedSourcepk = ""
        isCanceled = True
        Me.Close()
    End Sub
End Class
