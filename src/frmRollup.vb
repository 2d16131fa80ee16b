' Maps each account of one company file to an account in a standard chart-of-accounts model, using
' a VistaDB database reached through My.Settings.dsTmpFile. On load it imports the standard chart
' from Data\StandardCOA.xml beside the application, seeds one model and a blank entry, binds the
' model combo and calls BuildForm. BuildForm reloads any mapping XML saved earlier in the roaming
' folder and adds empty mapping rows for unmapped accounts. It then fills the dropdown column and
' the grid. Save writes each row's choice back to StandardCOAMapping and exports those rows to the
' XML file that BuildForm reads next time.
Imports System.Environment
Imports VistaDB
Imports VistaDB.Provider

Public Class frmRollup
    Dim dtStandardCOAModels As DataTable
    Dim tblStandardCOA As DataTable

    Private _DataDirectory As String
    Public ReadOnly Property DataDirectory As String
        Get
            Return _DataDirectory
        End Get
    End Property
    ''' <summary>
    ''' Set by the constructor; scopes the mapping inserts, the save update and the XML export to
    ''' one company file.
    ''' </summary>
    Private Property strGuidForCompanyFile As String = "NA"
    ''' <summary>
    ''' Per-model mapping files are named "&lt;model name&gt;-&lt;active guid&gt;.xml" in this
    ''' folder; save writes them and BuildForm reloads them.
    ''' </summary>
    Private strRoamPath As String =
    Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\DesktopToolkit"
    Public Sub New(ByVal m_strGuidForCompanyFile As String)
        InitializeComponent()
        strGuidForCompanyFile = m_strGuidForCompanyFile

    End Sub

    Private Sub frmRollup_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim strAppName As String
        Dim strBuildHead As String
        Dim strBuildTime As String
        strAppName = My.Application.Info.ProductName.ToString()
        CenterToScreen()
        BackColor = Color.White
        Dim strDataFolder As String

        strDataFolder = My.Application.Info.DirectoryPath

        UpdateStatus("Welcome ! ")
        If IsTesting Then writeOutToLog("Looking for File in " & strDataFolder & "\Data\")
        ' When the standard chart file is missing, the load stops here before the combo is bound,
        ' so the grid stays empty.
        If My.Computer.FileSystem.FileExists(strDataFolder & "\Data\StandardCOA.xml") Then
            loadXMLFiletoTempDB(strDataFolder & "\Data\StandardCOA.xml", "StandardCOA", "default")
        Else
            writeOutToLog("Error!! " & strDataFolder & "\Data\StandardCOA.xml was not found")
            UpdateStatus("Unable to find file to load")
            Exit Sub
        End If
        ' Truncating first leaves StandardCOAModels holding exactly one row, ModelId '1', after
        ' every load.
        ExecuteSqlinTempDB("truncate table StandardCOAModels", "default")
        ExecuteSqlinTempDB("insert into StandardCOAModels values ('1', 'AAHA Standard')", "default")
        ' Standard account number 0 is the blank choice; the dropdown query shows it as empty
        ' text, so picking it clears a mapping.
        ExecuteSqlinTempDB("insert into StandardCOA values (1, 0,'','Blank','Blank','Blank','Blank','Blank','Blank')", "default")
        Try
            dtStandardCOAModels = getDatabaseRecords("Select * from StandardCOAModels", My.Settings.dsTmpFile)
            cboModel.DataSource = dtStandardCOAModels
            cboModel.DisplayMember = "ModelName"
            cboModel.ValueMember = "ModelId"
            cboModel.SelectedIndex = 0

            ' BuildForm is called explicitly because the combo events during binding are ignored
            ' until ModelId is a plain value.
            Call BuildForm()
        Catch ex As Exception
            MsgBox("Error: " & Err.Description & vbNewLine &
                   "Error Loading Values from Data Tables.", MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub fillDropDownWithStandardCOAs(Optional ByVal strFilter As String = "")
        Dim sql As String
        dgStandardAccountName.Items.Clear()
        Try
            ' Number 0 is shown as an empty string, and the rows are ordered by number. Only the
            ' currently selected model's accounts are returned.
            tblStandardCOA = getDatabaseRecords("Select standardAccountnum, case when standardaccountnum = 0 then '' else [accountnum-and-name] end as  standardAccountname" &
                                            " from standardCOA " &
                                            "where ModelId = '" & cboModel.SelectedValue & "'" &
                                            " order by standardAccountnum", My.Settings.dsTmpFile)
            dgStandardAccountName.DataSource = tblStandardCOA
            dgStandardAccountName.DisplayMember = "standardAccountname"
            dgStandardAccountName.ValueMember = "standardAccountnum"
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub


    Public Sub BuildForm()
        Dim dt As DataTable
        Dim dr As DataRow
        Dim iRow As Integer

        Dim strXmlFile As String
        ' No model is selected yet, for example when StandardCOA.xml was not loaded, so there is
        ' nothing to build.
        If cboModel.SelectedValue Is Nothing Then
            Exit Sub
        Else
            iRow = 0
            strXmlFile = cboModel.Text & "-" & getActiveGuid() & ".xml"
            Dim sResponse As String
            Try
                If My.Computer.FileSystem.FileExists(strRoamPath & "\" & strXmlFile) Then
                    ' Saved mappings are loaded first, so the insert below skips those accounts
                    ' and keeps their earlier choices.
                    sResponse = loadXMLFiletoTempDB(strRoamPath & "\" & strXmlFile, "StandardCOAMapping", "default")
                End If
                ' The left join with the "s.AccountListid is null" test inserts only accounts that
                ' have no mapping for this model. This lets BuildForm run repeatedly without
                ' duplicating rows. New rows get an empty StandardAccountNum.
                Dim strSql As String = "insert into StandardCOAMapping " &
                    " (select a.ActiveFileGUID, '" & cboModel.SelectedValue & "' as ModelId, a.AccountListid , '' as StandardAccountNum from tblAccounts a " &
                    "Left outer join StandardCOAMapping s on " &
                    "s.ActiveFileGUID = a.ActiveFileGUID And " &
                    "s.ModelId = " &
                    "'" & cboModel.SelectedValue & "' and " &
                    "s.AccountListid = a.AccountListid " &
                    "where a.ActiveFileGUID = '" & strGuidForCompanyFile & "'" &
                    " and s.AccountListid is null)"
                ExecuteSqlinTempDB(strSql, "default")
                Call fillDropDownWithStandardCOAs()
                dt = getDatabaseRecords("Select * from v_StandardCOAMappings where ModelId = '" & cboModel.SelectedValue &
                                        "' and " &
                                        " ActivefileGUID='" & getActiveGuid() & "'", My.Settings.dsTmpFile)
                Me.Cursor = Cursors.WaitCursor
                ' Rows are cleared before refilling, so iRow starting at 0 always points at the
                ' row just added.
                dgValues.Rows.Clear()
                If dt.Rows.Count > 0 Then

                    For Each dr In dt.Rows
                        dgValues.Rows.Add()
                        dgValues.Rows(iRow).Cells("AccountListId").Value = dr("AccountListId")
                        dgValues.Rows(iRow).Cells("QuickbooksAccount").Value = dr("AccountFullName")
                        dgValues.Rows(iRow).Cells("AccountType").Value = dr("AccountType")
                        dgValues.Rows(iRow).Cells("Description").Value = dr("Descr")
                        ' The balance is stored in the cell as a formatted currency string, not a
                        ' number.
                        dgValues.Rows(iRow).Cells("Balance").Value = FormatCurrency(dr("Balance"))
                        dgValues.Rows(iRow).Cells("AccountNumber").Value = dr("AccountNumber")
                        dgValues.Rows(iRow).Cells("StandardAccountnum").Value = dr("StandardAccountnum")
                        ' Only a nonzero number is put into the dropdown cell; for 0 the cell
                        ' stays Nothing, which save writes back as 0.
                        If dr("StandardAccountnum") <> 0 Then
                            dgValues.Rows(iRow).Cells("dgStandardAccountName").Selected = dr("StandardAccountnum")
                            dgValues.Rows(iRow).Cells("dgStandardAccountName").Value = dr("StandardAccountnum")
                        End If
                        iRow = iRow + 1
                    Next
                End If
                dgValues.Columns("Balance").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Me.Cursor = Cursors.Arrow
            Catch ex As Exception
                ' The cursor is restored here too, since the wait cursor was set inside the Try.
                Me.Cursor = Cursors.Arrow
                writeOutToLog(ex, False)
                MsgBox("Error On Save: " & ex.Message, MsgBoxStyle.Critical)
            End Try
        End If
    End Sub

    Private Sub cboModel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboModel.SelectedIndexChanged
        ' While the DataSource is being bound before ValueMember is set, SelectedValue returns the
        ' whole DataRowView, so rebuilding waits until a real ModelId is available.
        If cboModel.SelectedValue.GetType.ToString = "System.Data.DataRowView" Then
            '******* DO NOTHING ********
        Else
            Call BuildForm()
        End If

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim strSQL As String = ""
        Dim vcon As New VistaDB.Provider.VistaDBConnection
        vcon.ConnectionString = My.Settings.dsTmpFile
        Dim standardaccountnum As Integer = 0     'The standardaccountnum selected from list.
        Dim strXmlFile As String
        strXmlFile = cboModel.Text & "-" & getActiveGuid() & ".xml"
        Try
            If dgValues.RowCount > 0 Then
                Using vcom As New VistaDB.Provider.VistaDBCommand
                    vcom.Connection = vcon
                    vcon.Open()
                    For i As Integer = 0 To dgValues.Rows.Count - 1

                        ' An untouched or cleared dropdown saves 0. Otherwise the cell holds the
                        ' ValueMember number, which is converted from its string form to Integer;
                        ' text that is not numeric throws and goes to the Catch.
                        If dgValues.Rows(i).Cells("dgStandardAccountName").Value Is Nothing Then
                            standardaccountnum = 0
                        Else
                            InStr(1, dgValues.Rows(i).Cells("dgStandardAccountName").Value.ToString, "-")
                            standardaccountnum = dgValues.Rows(i).Cells("dgStandardAccountName").Value.ToString
                        End If
                        strSQL = "Update StandardCOAMapping set " &
                             "standardaccountnum = @standardaccountnum" &
                             " where accountlistid = @accountlistid" &
                             " and ModelId = @modelid" &
                             " and " &
                             " ActivefileGUID=@activefileguid"
                        vcom.CommandText = strSQL
                        ' One command object is reused for every row, so the previous row's
                        ' parameters must be removed first.
                        vcom.Parameters.Clear()
                        vcom.Parameters.AddWithValue("@standardaccountnum", standardaccountnum)
                        vcom.Parameters.AddWithValue("@accountlistid", dgValues.Rows(i).Cells("AccountListId").Value.ToString)
                        vcom.Parameters.AddWithValue("@modelid", If(CStr(cboModel.SelectedValue), ""))
                        vcom.Parameters.AddWithValue("@activefileguid", If(strGuidForCompanyFile, ""))
                        vcom.ExecuteNonQuery()
                    Next
                End Using
            End If
            Dim dt As New DataTable
            ' Every mapping row for this model and company is exported, including the ones just
            ' updated.
            dt = getDatabaseRecordsforXML("Select * from StandardCOAMapping where ModelId = '" & cboModel.SelectedValue & "' and " &
                                    " ActivefileGUID='" & strGuidForCompanyFile & "'", My.Settings.dsTmpFile, "StandardCOAMappings")
            ' With the table name set, the written rows are named StandardCOAMapping, the table
            ' BuildForm loads the file back into.
            dt.TableName = "StandardCOAMapping"
            dt.Namespace = "VistaDB"
            dt.WriteXml(strRoamPath & "\" & strXmlFile)

            UpdateStatus("Data Saved")
        Catch ex As Exception
            writeOutToLog(ex, False, strSQL)
            MsgBox("Error On Save: " & ex.Message)
            Exit Sub
        Finally
            vcon.Close()
            vcon.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Handling the event keeps the grid from showing its default error dialog, for example when a
    ''' cell value is not among the dropdown items.
    ''' </summary>
    Private Sub dgValues_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgValues.DataError
        'Do Nothing
    End Sub
    ''' <summary>
    ''' Every status message is paired with the time it was shown.
    ''' </summary>
    Public Sub UpdateStatus(ByVal strNewStatus As String)
        Statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub

    Private Sub dgValues_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgValues.CellEnter
        ' Any cell other than the standard-account dropdown passes focus on with a Tab, so only
        ' the mapping column takes input.
        If dgValues.Columns(e.ColumnIndex).Name = "dgStandardAccountName" Then
            'leave it alone
        Else
            SendKeys.Send("{Tab}")
        End If
    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            Dim filterstring As String
            If txtFilter.Text = "" Then
                filterstring = ""
            Else
                ' Single quotes are doubled so the typed text stays inside the LIKE literal;
                ' matching is on any substring of the display name.
                filterstring = " [standardAccountname] like '%" & txtFilter.Text.Replace("'", "''") & "%'"

            End If
            ' Filtering the DataTable's default view narrows the dropdown items without querying
            ' again. If the table was never loaded, the resulting error is logged.
            tblStandardCOA.DefaultView.RowFilter = filterstring
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Close runs the form's closing events first; Dispose then releases the form.
        Me.Close()
        Dispose()
    End Sub

    Private Sub GroupBox1_Click(sender As Object, e As EventArgs) Handles GroupBox1.Click

    End Sub

    Private Sub SplitContainer1_Panel1_Paint(sender As Object, e As PaintEventArgs) Handles SplitContainer1.Panel1.Paint

    End Sub
End Class
