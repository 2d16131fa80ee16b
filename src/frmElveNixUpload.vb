' Uploads a CSV of chart-of-accounts or general-ledger rows for one company file into a staging
' table, has the server validate it, and commits it once no issues are found. The user picks a
' file type and a file. ImportCSV checks the header against the staging table's schema, parses
' each line with nusplit into a DataTable, saves it through QBODAL and shows any validation issues
' in the grid. Save is enabled only after a validation that returns no issues, and any change of
' file type disables it again. SaveData then commits the staged rows for the file GUID. One
' frmMultiStepStatus window is shared by these steps and is recreated whenever an earlier step has
' disposed it.
Imports System.IO
Public Class frmElveNixUpload
    ''' <summary>
    ''' Both ImportCSV and SaveData dispose this window when they finish, so each checks IsDisposed
    ''' and creates a new one before using it.
    ''' </summary>
    Dim lMultistepStatus As New frmMultiStepStatus
    Public _CompanyName As String = ""
    Public _ActivefileGUID As String
    Public License As New LicenseManagement
    Dim _strCYTEZARepositorydsn As String
    Dim _strGLXRepositorydsn As String
    ''' <summary>
    ''' Set at the end of Load. Until then, cboFileType_SelectedIndexChanged leaves the date group
    ''' and message alone, so selecting index 0 while the drop-down is built changes nothing
    ''' visible.
    ''' </summary>
    Dim isFrmLoaded As Boolean = False
    Public CYTEZAMgmt As CYTEZAManagement
    Public lPartnerSettings As PartnerSettings

    ''' <summary>
    ''' The repository connection strings are copied out of the partner settings here, and every
    ''' later database call on this form uses these copies.
    ''' </summary>
    Public Sub New(ByVal strActivefileGUID As String, ByVal strCompanyName As String, ByVal PassedPartnerSettings As PartnerSettings)
        InitializeComponent()
        _CompanyName = strCompanyName
        _ActivefileGUID = strActivefileGUID
        _strCYTEZARepositorydsn = PassedPartnerSettings.cytezaRepositoryConnectionString
        _strGLXRepositorydsn = PassedPartnerSettings.glxRepositoryConnectionString
        lblCloud.Text = PassedPartnerSettings.glxRepositorydsn
        lblServerType.Text = My.Settings.DevMachine
        lblQBFileName.Text = _CompanyName
        lblQBGuid.Text = _ActivefileGUID
        lPartnerSettings = PassedPartnerSettings
        CYTEZAMgmt = New CYTEZAManagement(lPartnerSettings, "default")
    End Sub


    Private Sub frmElveNixUpload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CenterToScreen()
        BackColor = Color.White
        buildDropDowns()
        ' Validate is enabled once a file is picked, and Save once a validation returns no issues.
        btnSave.Enabled = False
        btnValidate.Enabled = False
        ' SaveData passes the pickers' Text, not their Value, to the general-ledger delete and
        ' commit, so this format is what the data layer receives.
        dtpFrom.Format = DateTimePickerFormat.Custom
        dtpFrom.CustomFormat = "MM/dd/yyyy"
        dtpTo.Format = DateTimePickerFormat.Custom
        dtpTo.CustomFormat = "MM/dd/yyyy"
        ' The logo is optional; if the file is missing, the picture box keeps its designer image.
        If My.Computer.FileSystem.FileExists(lPartnerSettings.LogoFilename) Then
            PictureBox2.Image = Image.FromFile(lPartnerSettings.LogoFilename)
        End If
        Me.Text = lPartnerSettings.GLXFormheader
        lblName.Text = lPartnerSettings.GLXFormlabel
        lblGLXLabel.Text = lPartnerSettings.NametoShow
        isFrmLoaded = True
        UpdateStatus("Select a File Type to upload", "")
    End Sub

    ''' <summary>
    ''' Handles Validate. The header line fixes the column count and names: it must match the
    ''' staging table's columns minus the audit columns, and its first name must be TransactionID or
    ''' Accountpk for the chosen type. Each later line becomes one row. The rows are saved to
    ''' staging, and the server's validation result decides whether Save is offered.
    ''' </summary>
    Public Sub ImportCSV(sender As Object, e As EventArgs) Handles btnValidate.Click
        Dim intNumrows As Long
        Dim intNumcolumns As Long
        Dim arrFile() As String
        Dim intRow As Integer
        Dim intCol As Integer
        Dim arrData(,) As String = New String(1, 1) {}
        Dim arrColumns() As String
        Dim strFileFullPath As String
        ' True only while the header line is handled, so the header is never added as a data row.
        Dim blSkipImport As Boolean = False
        Dim countrec As Integer = 0
        Try
            If txtFileToUpload.Text.ToString = "" Then
                Exit Sub
            End If
            strFileFullPath = txtFileToUpload.Text

            If System.IO.File.Exists(strFileFullPath) = True Then
                If lMultistepStatus.IsDisposed Then
                    lMultistepStatus = New frmMultiStepStatus
                End If
                Dim dtTable As DataTable

                Dim lstr As String = System.IO.File.ReadAllText(strFileFullPath)

                ' Lines end in CRLF or LF; CRLF is made LF first, so the text splits on line
                ' feeds alone and no value keeps a carriage return.
                arrFile = lstr.Replace(vbCrLf, vbLf).Split(vbLf)
                intNumrows = UBound(arrFile)

                ' The header is split on plain commas, so header names are taken literally, quotes
                ' included, and must not contain commas.
                arrColumns = arrFile(0).Split(","c)

                intNumcolumns = UBound(arrColumns)

                ReDim arrData(intNumrows, intNumcolumns)
                ' TOP 0 returns only the staging table's schema, which is used here to count its
                ' columns. The table name is the drop-down value itself.
                dtTable = getDatabaseRecordsSQL(_strGLXRepositorydsn, "SELECT TOP 0 * FROM " + cboFileType.SelectedValue)

                Dim intTableColumnCount As Integer = 0

                ' These audit columns do not come from the file, so they are dropped before
                ' counting. A name the table lacks is ignored.
                RemoveColumnFromTable(dtTable, "ActiveFileGUID")
                RemoveColumnFromTable(dtTable, "ModifiedTime")
                RemoveColumnFromTable(dtTable, "Lastmodifiedby")
                RemoveColumnFromTable(dtTable, "DateTimeModified")
                RemoveColumnFromTable(dtTable, "LastUpdated")

                intTableColumnCount = dtTable.Columns.Count

                ' UBound is one less than the field count. Example: a staging table of 12 columns
                ' that holds three of these audit columns leaves 9, so the header must have 9
                ' fields (UBound 8).
                If intNumcolumns + 1 <> intTableColumnCount Then
                    lMultistepStatus.Dispose()
                    UpdateStatus("File being uploaded does not have the correct number of columns", "Red")
                    Exit Sub
                End If

                lMultistepStatus.AddStep("Reading File for Input")
                lMultistepStatus.AddStep("Uploading data for Validation")
                lMultistepStatus.Show()
                lMultistepStatus.UpdateStepstatus("Reading File for Input", "Running")
                lMultistepStatus.Refresh()
                Dim dtUpload As New DataTable

                ' Upload columns take the header names in file order, and all are of type String.
                For intHeaderCol As Long = 0 To intNumcolumns
                    arrColumns = arrFile(0).Split(","c)
                    dtUpload.Columns.Add(arrColumns(CInt(intHeaderCol)))
                Next

                lMultistepStatus.MyProgressBar.Minimum = 0
                lMultistepStatus.CurrentRecordNumber.Text = 0
                ' The maximum treats the header and the empty piece after a final line break as
                ' non-data. Example: h, LF, r1, LF, r2, LF splits into 4 pieces with UBound 3, so
                ' the bar expects 2 rows.
                lMultistepStatus.MyProgressBar.Maximum = intNumrows - 1
                lMultistepStatus.lblMaximumRecord.Text = intNumrows - 1
                lMultistepStatus.MyProgressBar.Value = 0
                lMultistepStatus.MyProgressBar.Step = 1
                lMultistepStatus.Refresh()

                For intRow = 0 To intNumrows

                    ' Quoted fields may contain commas. Each line must yield at least as many
                    ' fields as the header. Extra fields are ignored, and too few raise an
                    ' exception that the general Catch logs.
                    arrColumns = nusplit(arrFile(intRow), """", ",")

                    ' Blank lines, including the empty piece left after the last line break,
                    ' parse to one field and are skipped.
                    If arrColumns.Length > 1 Then

                        Dim dr As DataRow = dtUpload.NewRow()
                        For intCol = 0 To intNumcolumns
                            arrData(intRow, intCol) = arrColumns(intCol)
                            dr.Item(intCol) = Replace(arrData(intRow, intCol), vbLf, "")
                        Next
                        '***************************** CHECK First column header is TxnID or Accountpk depending on what we are validating  *************************************
                        If intRow = 0 Then
                            Select Case cboFileType.SelectedValue
                                Case "GeneralLedger_upload"
                                    If UCase(arrColumns(0)) = UCase("TransactionID") Then
                                        blSkipImport = True
                                    Else
                                        writeOutToLog("Expected the first column header to be TransactionID but it is: " & arrColumns(0) & ". Please check and update the input csv", True, Warningtype.Warning)
                                        Throw New ApplicationException("Bad input file")
                                    End If
                                Case "ChartOfAccounts_upload"
                                    If UCase(arrColumns(0)) = UCase("Accountpk") Then
                                        blSkipImport = True
                                    Else
                                        writeOutToLog("Expected the first column header to be Accountpk but it is: " & arrColumns(0) & ". Please check and update the input csv", True, Warningtype.Warning)
                                        Throw New ApplicationException("Bad input file")
                                    End If
                                Case Else
                            End Select
                        Else
                            blSkipImport = False
                        End If
                        '***************************** END CHECK First column header is TxnID or Accountpk depending on what we are validating  *************************************
                        If blSkipImport = False Then
                            dtUpload.Rows.Add(dr)
                            countrec = countrec + 1
                            lMultistepStatus.MyProgressBar.PerformStep()
                            lMultistepStatus.CurrentRecordNumber.Text = countrec
                            lMultistepStatus.Refresh()
                            ' DoEvents lets the status window repaint while a long file is read.
                            Application.DoEvents()
                        End If
                    End If

                Next
                lMultistepStatus.UpdateStepstatus("Reading File for Input", "Complete")
                lMultistepStatus.Refresh()
                lMultistepStatus.CurrentRecordNumber.Text = 0
                lMultistepStatus.MyProgressBar.Value = 0
                lMultistepStatus.UpdateStepstatus("Uploading data for Validation", "Running")
                lMultistepStatus.Refresh()
                Dim objDAL As New QBODAL
                Dim dtValidationResults As DataTable = Nothing
                objDAL.DeleteDataFromTable(_strGLXRepositorydsn, _ActivefileGUID, cboFileType.SelectedValue, "", "")
                Select Case cboFileType.SelectedValue
                    Case "GeneralLedger_upload"
                        objDAL.SaveGeneralLedgerUploadDetails(_strGLXRepositorydsn, dtUpload, _ActivefileGUID, "", lMultistepStatus)
                        ' These QBODAL calls, not this form's own GetGLValidationResults and
                        ' GetCOAValidationResults, produce the result that decides the outcome.
                        dtValidationResults = objDAL.GetGLValidationResults(_strGLXRepositorydsn, _ActivefileGUID)
                    Case "ChartOfAccounts_upload"
                        objDAL.SaveChartofAccountUploadDetails(_strGLXRepositorydsn, dtUpload, _ActivefileGUID, lMultistepStatus)
                        dtValidationResults = objDAL.GetCOAValidationResults(_strGLXRepositorydsn, _ActivefileGUID)
                    Case Else
                End Select
                lMultistepStatus.UpdateStepstatus("Uploading data for Validation", "Complete")
                lMultistepStatus.Refresh()
                ' Nothing means neither case ran or the data layer returned no table. An empty
                ' table means no issues, and that is the only path that enables Save.
                If dtValidationResults Is Nothing Then
                    UpdateStatus("Uploaded, " & dtUpload.Rows.Count.ToString & " rows, Validation Not completed.", "")
                ElseIf dtValidationResults.Rows.Count <> 0 Then
                    ' Save is hidden as well as disabled, so the user must fix the file and
                    ' validate again.
                    GridView1.DataSource = dtValidationResults
                    btnSave.Enabled = False
                    btnSave.Visible = False
                    UpdateStatus("Uploaded, " & dtUpload.Rows.Count & " but we found " & dtValidationResults.Rows.Count.ToString & " issues .", "Red")
                Else
                    btnSave.Enabled = True
                    btnSave.Visible = True
                    UpdateStatus("Uploaded, " & dtUpload.Rows.Count & " With no issues found.", "")

                End If

            Else
                UpdateStatus("Unable To find file selected.", "Red")
            End If
            ' Reached after both the found-file and the missing-file branches.
            lMultistepStatus.Dispose()
            Exit Sub

        Catch ex As ApplicationException
            writeOutToLog("Bad input file")
            lMultistepStatus.Dispose()
            Exit Sub
        Catch ex As Exception
            writeOutToLog(ex, True)
            lMultistepStatus.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Commits the validated staging rows for this file GUID. General-ledger commits pass the From
    ''' and To dates to both the delete and the commit. Chart-of-accounts commits pass empty dates,
    ''' then ask CYTEZAMgmt whether an existing model blocks further processing.
    ''' </summary>
    Protected Sub SaveData(sender As Object, e As EventArgs)
        Dim objDAL As New QBODAL
        Dim lstrMsg As String
        If lMultistepStatus.IsDisposed Then lMultistepStatus = New frmMultiStepStatus

        Try
            Select Case cboFileType.SelectedValue
                Case "GeneralLedger_upload"
                    objDAL.DeleteDataFromTable(_strGLXRepositorydsn, _ActivefileGUID, "GeneralLedger", dtpFrom.Text, dtpTo.Text)
                    objDAL.CommitGeneralLedgerUpload(_strGLXRepositorydsn, _ActivefileGUID, dtpFrom.Text, dtpTo.Text)
                Case "ChartOfAccounts_upload"
                    objDAL.DeleteDataFromTable(_strGLXRepositorydsn, _ActivefileGUID, "ChartofAccounts", "", "")
                    objDAL.CommitChartofAccountUpload(_strGLXRepositorydsn, _ActivefileGUID)
                    'check if we have an active model, if we do prompt the user that 
                    'the data is uploaded but we won't run the model until active model is deleted.
                    lstrMsg = CYTEZAMgmt.checkForExistingModel(_ActivefileGUID, _strCYTEZARepositorydsn, "COA", "UPL", lMultistepStatus, _strGLXRepositorydsn)
                    ' The data is already committed at this point. A non-empty message is shown in
                    ' red instead, and okToRunTransformation is left unchanged.
                    If lstrMsg <> "" Then
                        lMultistepStatus.Close()
                        lMultistepStatus.Dispose()
                        UpdateStatus(lstrMsg, "Red")
                        Exit Sub

                    End If

                Case Else
            End Select
            lMultistepStatus.Dispose()
            ' Global flag, set only after a commit that the model check did not stop.
            GlobalVars.okToRunTransformation = True
            UpdateStatus("Data Saved To repository", "")

        Catch ex As Exception
            ' Errors are only logged, and the status bar keeps its previous text.
            writeOutToLog(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Removing only when present makes the call a no-op for tables without that column.
    ''' </summary>
    Private Sub RemoveColumnFromTable(ByRef table As DataTable, columnName As String)
        If table.Columns.Contains(columnName) Then
            table.Columns.Remove(columnName)
        End If
    End Sub


    ''' <summary>
    ''' Splits one line into fields. A field that starts with the qualifier runs to the next
    ''' qualifier that is not followed by another one. Doubled qualifiers are kept as two
    ''' characters, and the enclosing pair is dropped. An empty line gives one empty field, and a
    ''' trailing delimiter gives a final empty field.
    ''' </summary>
    Public Function nusplit(String2Parse As String, Qualifier As String, Delimiter As String) As String()
        ' InStr positions are 1-based and Substring indexes are 0-based, so a found position used
        ' as a Substring start points at the character after the match. The arithmetic below
        ' relies on this.
        Dim foundDel As Integer
        Dim foundQual As Integer
        Dim startPosition As Integer
        Dim returnCollection As New List(Of String)()

        startPosition = 0
        foundQual = 0
        foundDel = 0

        If String2Parse.Length = 0 Then
            returnCollection.Add("")
        Else
            ' Example: for the 7-character line "a,b",c the closing quote is at position 5.
            ' Substring(5,1) is a comma, so the loop is skipped, Substring(1,3) gives a,b and the
            ' next delimiter is found at 6.
            If String2Parse.Substring(0, 1) = Qualifier Then
                foundQual = InStr(2, String2Parse, Qualifier)
                If foundQual < String2Parse.Length Then
                    ' A qualifier right after the found one forms a doubled pair inside the field,
                    ' so the search resumes past the pair.
                    Do While String2Parse.Substring(foundQual, 1) = Qualifier
                        foundQual = InStr(foundQual + 2, String2Parse, Qualifier)
                        If foundQual = 0 Or foundQual = String2Parse.Length Then Exit Do
                    Loop
                End If
                ' With no closing qualifier, the rest of the line is the field, and the search for
                ' the next delimiter starts at the line's end.
                If foundQual = 0 Then
                    returnCollection.Add(String2Parse.Substring(1))
                    foundQual = String2Parse.Length
                Else
                    returnCollection.Add(String2Parse.Substring(1, foundQual - 2))
                End If
                foundDel = InStr(foundQual, String2Parse, Delimiter)
            Else
                foundQual = InStr(String2Parse, Delimiter)
                If foundQual = 0 Then
                    returnCollection.Add(String2Parse)
                Else
                    returnCollection.Add(String2Parse.Substring(0, foundQual - 1))
                End If
                foundDel = foundQual
            End If
        End If
        Do While foundDel > 0
            ' A delimiter as the last character means one more, empty, field.
            If foundDel = String2Parse.Length Then
                returnCollection.Add("")
                foundDel = 0
            Else
                ' The character after the delimiter opens a quoted field. The search for its
                ' closing qualifier starts past that opening one and skips doubled pairs, as for
                ' the first field.
                If String2Parse.Substring(foundDel, 1) = Qualifier Then
                    foundQual = InStr(foundDel + 2, String2Parse, Qualifier)
                    Do While foundQual < String2Parse.Length
                        If String2Parse.Substring(foundQual, 1) <> Qualifier Then
                            Exit Do
                        Else
                            foundQual = InStr(foundQual + 2, String2Parse, Qualifier)
                            If foundQual = String2Parse.Length Then Exit Do
                        End If
                    Loop
                    If foundQual = 0 Then
                        returnCollection.Add(String2Parse.Substring(foundDel + 1))
                        foundQual = String2Parse.Length
                    Else
                        returnCollection.Add(String2Parse.Substring(foundDel + 1, foundQual - foundDel - 2))
                    End If
                    foundDel = InStr(foundQual, String2Parse, Delimiter)
                Else
                    ' An unquoted field runs from just after this delimiter to the next one.
                    ' Example: in a,,b the second field starts at index 2 and the next comma is at
                    ' position 3, so its length is 0 and the field is empty; the third field is b.
                    startPosition = foundDel
                    foundQual = InStr(foundDel + 1, String2Parse, Delimiter)
                    If foundQual = 0 Then
                        returnCollection.Add(String2Parse.Substring(startPosition))
                    Else
                        returnCollection.Add(String2Parse.Substring(startPosition, foundQual - startPosition - 1))
                    End If
                    foundDel = foundQual
                End If
            End If
        Loop
        Return returnCollection.ToArray()
    End Function

    ''' <summary>
    ''' An empty colour means black, and any other name goes through getColor. The time of each
    ''' update is shown beside the message.
    ''' </summary>
    Public Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            statusbar.ForeColor = Color.Black
        Else
            statusbar.ForeColor = getColor(strcolor)
        End If
        statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub

    ''' <summary>
    ''' Checks every row of ChartOfAccounts_upload, whatever GUID is passed. Returns rows whose
    ''' Balance is not a decimal(10,2), whose Balance_asofdate is not a date, or whose Account_Type
    ''' exceeds 50 characters.
    ''' </summary>
    Public Function GetCOAValidationResults(partnerdsn As String, strguid As String) As DataTable
        Dim dtReturn As DataTable

        Try

            ' TRY_CONVERT yields NULL when a value does not convert, and COALESCE swaps that NULL
            ' for a sentinel; matching the sentinel flags the row. NULL columns are flagged too.
            Dim lstrsql As String = "With ValidationQuery As ( " &
                                 "Select   [Accountpk], Account_Number, Account_Name, Account_Type, FullName,'' as sublevel ,Account_Description ,Balance ,Balance_asofdate , " &
                                "case Active when 'true' then 1  when '1' then 1   Else 0 End As Active_acct  , [ParentAccountpk] " &
                                "From ChartOfAccounts_upload" &
                                " )  " &
                                "Select * From ValidationQuery " &
                                "Where   COALESCE(TRY_CONVERT(Decimal(10, 2), Balance), 99999999999.23) = 99999999999.23 Or   COALESCE(TRY_CONVERT(DateTime,Balance_asofdate),'08/21/1902') = '08/21/1902'  or  len(Account_Type) > 50 "
            dtReturn = getDatabaseRecordsSQL(partnerdsn, lstrsql)

        Catch ex As Exception
            ' Only the message of the original exception is carried over; it is not kept as the
            ' inner exception.
            Throw New Exception("Oops, we encountered an error executing validation query. Check your data. exact error was:" & ex.Message)
        End Try
        Return dtReturn

    End Function
    ''' <summary>
    ''' Uses the same sentinel test as GetCOAValidationResults. It checks Amount as decimal(10,2)
    ''' and TransactionDate as a date on every row of GeneralLedger_upload.
    ''' </summary>
    Public Function GetGLValidationResults(partnerdsn As String, strguid As String) As DataTable
        Dim dtReturn As DataTable

        Try

            Dim lstrsql As String = "With ValidationQuery As ( " &
                                 "SELECT ActiveFileGUID, TransactionID, Accountpk, TxnType, TransactionDate, ReferenceNumber, Name, Class, " &
                                " Amount, Item, Memo, ModifiedTime, Lastmodifiedby, TxnNumber " &
                                "From GeneralLedger_upload" &
                                " )  " &
                                "Select * From ValidationQuery " &
                                "Where   COALESCE(TRY_CONVERT(Decimal(10, 2), Amount), 99999999999.23) = 99999999999.23 Or   COALESCE(TRY_CONVERT(DateTime,TransactionDate),'08/21/1902') = '08/21/1902'  "
            dtReturn = getDatabaseRecordsSQL(partnerdsn, lstrsql)

        Catch ex As Exception
            Throw New Exception("Oops, we encountered an error executing validation query. Check your data. exact error was:" & ex.Message)
        End Try
        Return dtReturn

    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "Text File|*.txt;*.csv"
        OpenFileDialog1.Title = "Select a file to import"

        If (OpenFileDialog1.ShowDialog() = DialogResult.OK) Then
            txtFileToUpload.Text = OpenFileDialog1.FileName
            btnValidate.Enabled = True
            UpdateStatus("Click on Validate Data to begin process", "")
        Else
            ' Cancelling disables Validate, but the path box keeps what it held.
            btnValidate.Enabled = False
            UpdateStatus("Please select a valid file to continue", "")
        End If
    End Sub
    ''' <summary>
    ''' The values are staging table names. ImportCSV puts them into SQL and matches on them to
    ''' choose the save and validation calls, so a new entry needs matching cases there.
    ''' </summary>
    Public Sub buildDropDowns()
        Dim dt As New DataTable
        dt.Columns.Add("Text", GetType(String))
        dt.Columns.Add("Value", GetType(String))
        dt.Rows.Add("Chart Of Accounts", "ChartOfAccounts_upload")
        dt.Rows.Add("General Ledger", "GeneralLedger_upload")

        cboFileType.DataSource = Nothing

        cboFileType.DataSource = dt
        cboFileType.DisplayMember = "Text"
        cboFileType.ValueMember = "Value"

        ' The DropDownList style allows only listed values to be chosen.
        cboFileType.SelectedIndex = 0
        cboFileType.DropDownStyle = ComboBoxStyle.DropDownList
    End Sub
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        SaveData(sender, e)
    End Sub

    Private Sub cboFileType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFileType.SelectedIndexChanged
        ' Save is disabled on any change, so a validation done for one file type cannot be
        ' committed as another.
        btnSave.Enabled = False
        If isFrmLoaded = True Then
            Select Case cboFileType.SelectedValue
                Case "GeneralLedger_upload"
                    ' Only the general-ledger commit uses the date range, so the date group is
                    ' shown just for it.
                    gbDates.Visible = True
                    txtMsg.Text = "Uploaded file will replace data with Transactions dates between the From and To dates below"
                    txtMsg.Visible = True
                Case Else
                    gbDates.Visible = False
                    txtMsg.Visible = False
            End Select
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
