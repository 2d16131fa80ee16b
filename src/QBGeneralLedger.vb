' Copies QuickBooks report data into a local VistaDB file and sends journal entries back to
' QuickBooks through one QBFC session. RefreshGeneralLedgerData empties tblCurrentGLData, builds a
' transaction-list-by-date report request, sends it, and hands the report to ParseReportRet, which
' inserts one row per report data row and updates the shared status form. RefreshAccountBalances
' asks for a balance sheet and WalkReportRet writes each account's balance into tblAccounts after
' first zeroing every balance. The two CreateJournalEntry overloads build JournalEntryAdd requests
' from a DataTable or an XML node, post a line to the account numbered 0000 for any imbalance,
' send the request, and walk the reply. The cancel flag is set by ParseReportRet when the status
' form reports a cancel, and is read back by RefreshGeneralLedgerData.
Option Strict Off
Imports System.Xml
Imports QBFC13Lib
Imports VistaDB
Imports VistaDB.Diagnostic
Imports VistaDB.Provider

''' <summary>
''' Needs a QBFunctions object with an open connection and a status form; both are handed in through
''' the constructor before any refresh or journal method is called.
''' </summary>
Public Class QBGeneralLedger
    Implements IDisposable
    ''' <summary>
    ''' Set by Dispose(Boolean) so that repeated Dispose calls skip the guarded block.
    ''' </summary>
    Dim disposedValue As Boolean
    ''' <summary>
    ''' Session taken from QBFunctions.QBConnection; every DoRequests call in this class goes
    ''' through it.
    ''' </summary>
    Private mQBSession As QBFC13Lib.QBSessionManager
    ''' <summary>
    ''' Supplies request objects through SetRequestObject and the QuickBooks country used when
    ''' checking responses.
    ''' </summary>
    Private mQBFunctions As QBFunctions
    ''' <summary>
    ''' Becomes True only when ParseReportRet sees the status form's cancel; it is never reset
    ''' inside this class, so later refreshes on the same instance keep reporting a cancel.
    ''' </summary>
    Private IsCanceled As Boolean = False
    ''' <summary>
    ''' Progress form that ParseReportRet drives and that RefreshGeneralLedgerData marks complete
    ''' when there is no data.
    ''' </summary>
    Private mMultistepStatus As frmMultiStepStatus

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Runs the cleanup body at most once; both branches are empty, so the only effect is
        ' setting the flag below.
        If Not Me.disposedValue Then
            If disposing Then
                '   free other state (managed objects).

            End If

            '   free your own state (unmanaged objects).
            '   set large fields to null.
        End If
        ' Set even when disposing is False, so a later Dispose(True) finds the flag already set
        ' and does nothing.
        Me.disposedValue = True
    End Sub

    '   This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        '   Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Tells the garbage collector not to run a finalizer for this instance once Dispose has
        ' been called.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Lets callers set or clear the cancel flag that ParseReportRet raises on a user cancel.
    ''' </summary>
    Public Sub setIsCanceled(c As Boolean)
        IsCanceled = c
    End Sub

    ''' <summary>
    ''' Read by RefreshGeneralLedgerData right after parsing, to stop without further work when the
    ''' user cancelled.
    ''' </summary>
    Public Function getIsCanceled() As Boolean
        Return IsCanceled
    End Function

    ''' <summary>
    ''' Keeps references to the caller's QBFunctions and status form; the session must already be
    ''' open on lQBFunctions, because it is read here only once.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)
        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions
        mMultistepStatus = lMultistepStatus

    End Sub
    ''' <summary>
    ''' Both dates are passed to Convert.ToDateTime in the query builder, so they must parse; an
    ''' unparseable value throws there and the outer Catch only logs it. Because the table is
    ''' emptied first, any failure after the delete leaves tblCurrentGLData empty.
    ''' </summary>
    Public Sub RefreshGeneralLedgerData(Optional strStartDate As String = "", Optional strEndDate As String = "")
        Dim cnExportDB As VistaDBConnection
        Dim cmd As VistaDBCommand
        Dim rptRequest As IMsgSetRequest
        Dim rptResponse As IMsgSetResponse
        Dim rptRet As IReportRet
        Dim comError As IResponse = Nothing

        Try
            ' The delete uses its own short-lived connection, closed in Finally, before the
            ' QuickBooks request starts; ParseReportRet later opens a fresh one for the inserts.
            cnExportDB = New VistaDBConnection(My.Settings.dsTmpFile)
            Try
            cnExportDB.Open()
            ' Clears every previous row, so the table holds only the rows from this refresh.
            cmd = New VistaDBCommand("delete from tblCurrentGLData", cnExportDB)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            Finally
            cnExportDB.Close()
            End Try
            'Create the message set request object to hold our request
            rptRequest = mQBFunctions.SetRequestObject(True, 13, 0)


            'Add the general ledger report query to the message set request object
            Build_GeneralLedger_ReportQuery(rptRequest, strStartDate, strEndDate)

            'Perform the request and obtain a response from QuickBooks
            rptResponse = mQBSession.DoRequests(rptRequest)

            ' CheckQBResponseForErrors returns the first response through comError; on False its
            ' status decides what happens, and on True its Detail is used as the report.
            If Not QBFunctions.CheckQBResponseForErrors(rptResponse, mQBFunctions.MyQuickBooksCountry, comError) Then
                Dim statusCode As Integer = comError.StatusCode
                Dim statusMessage As String = comError.StatusMessage
                Dim statusSeverity As String = comError.StatusSeverity
                ' Status 1 is treated as an empty report and ends the refresh quietly, status 0
                ' falls through, and any other code becomes an exception that the outer Catch
                ' logs.
                Select Case statusCode
                    Case 1
                        mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
                        Return
                    Case 0
                        'everything is OK let's go on
                    Case Else
                        ' Doubled quote pairs in the message are shown as <empty> so an empty
                        ' quoted value is readable in the log.
                        Throw New Exception("Err in RefreshGeneralLedger: QuickBooks has returned the following important error:" & vbCrLf &
                                            vbCrLf &
                                            "StatusCode: " & statusCode & vbCrLf &
                                            vbCrLf &
                                            "StatusMessage: " & statusMessage.Replace("""""", "<empty>") & vbCrLf &
                                            vbCrLf &
                                            "StatusSeverity: " & statusSeverity)
                End Select
            Else
                Try
                    'Prepare to handle the response we got from QuickBooks 
                    'Get the report ret object and parse the response details
                    rptRet = comError.Detail
                    ' Inserts the rows; a cancel or an error inside it leaves whatever rows were
                    ' already inserted in the table.
                    ParseReportRet(rptRet)
                    ' The return only skips the rest of this method; rows inserted before the
                    ' cancel stay in the table.
                    If getIsCanceled() Then
                        Return
                    End If

                Catch ex As Exception

                    writeOutToLog(ex, True, "Error refreshing transactions from QuickBooks")
                End Try
            End If

        Catch ex As Exception
            ' Errors from the delete, the request or the status check all end here and are logged,
            ' not rethrown, so callers cannot tell a failed refresh from a successful one.
            writeOutToLog(ex, True, "Error refreshing transactions from QuickBooks")
        End Try

    End Sub
    ''' <summary>
    ''' Appends one GeneralDetailReportQuery to the given message set; the columns added here are
    ''' the ones whose colID values ParseReportRet maps to table fields.
    ''' </summary>
    Private Sub Build_GeneralLedger_ReportQuery(ByVal requestMsgSet As QBFC13Lib.IMsgSetRequest, Optional ByVal strStartDate As String = "", Optional ByVal strEndDate As String = "")
        Dim rptGeneral As IGeneralDetailReportQuery
        ' A Nothing message set means SetRequestObject gave no request, so the builder fails with
        ' a message pointing at the connection.
        If requestMsgSet Is Nothing Then
            Throw New ApplicationException("Err in Build_GeneralLedger_ReportQuery: Request Msg Set was passed as nothing to General Ledger Query builder. Check QB Connection")
        End If
        'Create the GeneralDetailReportQuery request
        rptGeneral = requestMsgSet.AppendGeneralDetailReportQueryRq()
        ' Only in testing mode does QuickBooks show the report on screen while answering.
        If GlobalVars.IsTesting Then
            rptGeneral.DisplayReport.SetValue(True)
        End If
        ' Transaction list by date, with every detail level, gives one data row per transaction
        ' line for the period.
        rptGeneral.GeneralDetailReportType.SetValue(ENGeneralDetailReportType.gdrtTxnListByDate)
        rptGeneral.ReportDetailLevelFilter.SetValue(ENReportDetailLevelFilter.rdlfAll)
        ' From and To are both required here; each string goes through Convert.ToDateTime, which
        ' uses the current culture's date format.
        rptGeneral.ORReportPeriod.ReportPeriod.FromReportDate.SetValue(Convert.ToDateTime(strStartDate))
        rptGeneral.ORReportPeriod.ReportPeriod.ToReportDate.SetValue(Convert.ToDateTime(strEndDate))
        ' All transaction types are requested, so no type filtering happens on the QuickBooks
        ' side.
        rptGeneral.ReportTxnTypeFilter.TxnTypeFilterList.Add(ENTxnTypeFilter.ttfAll)
        ' The order of these Add calls does not fix the colID numbers; ParseReportRet relies on
        ' colID values 2 through 19 for its field mapping.
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icModifiedTime)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icNameAccountNumber)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icLastModifiedBy)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icDate)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icAccount)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icMemo)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icTxnNumber)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icName)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icClass)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icClearedStatus)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icSplitAccount)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icDebit)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icCredit)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icAmount)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icTxnType)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icItem)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icRefNumber)
        rptGeneral.IncludeColumnList.Add(ENIncludeColumn.icTxnID)

        ' All accounts are included, and the open balance is reported as of today rather than as
        ' of the period start.
        rptGeneral.IncludeAccounts.SetValue(ENIncludeAccounts.iaAll)
        rptGeneral.ReportOpenBalanceAsOf.SetValue(ENReportOpenBalanceAsOf.robaoToday)


    End Sub
    ''' <summary>
    ''' Turns each report data row into one INSERT whose column list holds only the fields present
    ''' in that row, and updates the progress form as it goes. Any exception is logged and rethrown
    ''' as an ApplicationException carrying the full text.
    ''' </summary>
    Private Sub ParseReportRet(ByVal reportRet As IReportRet)
        ' A report with no data shows a message box and returns before the connection is opened,
        ' so no rows are inserted.
        If reportRet.ReportData Is Nothing Then
            MsgBox("No General Ledger information reported for selected time period", vbInformation)
            Exit Sub
        End If

        ' One connection is opened for the whole loop and closed in Finally, including on cancel
        ' and on error.
        Dim cnExportDB As New VistaDBConnection(My.Settings.dsTmpFile)
        Try
            Dim strSQl As String = ""
            Dim strSQlValues As String = ""


            ' These starting values are overwritten at the top of each row; every row builds its
            ' statement from scratch.
            strSQl = "Insert into tblCurrentGLData("
            strSQlValues = ") values ("
            'First we'll need to open our connection and our command 
            cnExportDB.Open()

            ' The bar runs from 0 to Count - 1 and steps once per row; a report with 5 rows sets
            ' Maximum 4 and the label shows 4.
            mMultistepStatus.MyProgressBar.Minimum = 0
            mMultistepStatus.MyProgressBar.Maximum = reportRet.ReportData.ORReportDataList.Count - 1

            mMultistepStatus.lblMaximumRecord.Text = reportRet.ReportData.ORReportDataList.Count - 1


            ' The record counter and "of" label are shown only now, once the total is known.
            mMultistepStatus.MyProgressBar.Value = 0
            mMultistepStatus.MyProgressBar.Step = 1
            mMultistepStatus.lblDataType.Text = "Extracting QB General Ledger"

            mMultistepStatus.lblMaximumRecord.Visible = True
            mMultistepStatus.lblOF.Visible = True
            mMultistepStatus.CurrentRecordNumber.Visible = True

            'Go through all the returned objects using the autocreated API
            'Use the count property of the collection of objects
            'rather than some constant value
            For i1 As Long = 0 To reportRet.ReportData.ORReportDataList.Count - 1
                    Dim accountRet As IORReportData
                    ' Each element is either a data row or another kind of row; only those whose
                    ' DataRow is set are inserted, but every element still advances the progress
                    ' bar.
                    accountRet = reportRet.ReportData.ORReportDataList.GetAt(i1)

                    ' Resetting the two halves here keeps column names from the previous row out
                    ' of this statement.
                    strSQl = "Insert into tblCurrentGLData("
                    strSQlValues = ") values ("

                    ' Both checks are needed because a data row may exist without any column list.
                    If accountRet.DataRow IsNot Nothing Then
                        If accountRet.DataRow.ColDataList IsNot Nothing Then
                            ' A new command per row, so parameters added for one row never carry
                            ' over to the next.
                            Dim cmd As New VistaDBCommand

                            For iColData As Integer = 0 To accountRet.DataRow.ColDataList.Count - 1
                                Dim objData As IColData
                                objData = accountRet.DataRow.ColDataList.GetAt(iColData)
                                ' colID selects the table column; colIDs not listed here, such as
                                ' 1, 13 and 14, are skipped, so their values never reach the
                                ' table.
                                Select Case objData.colID.GetValue
                                    Case 2
                                        strSQl &= "ModifiedTime,"
                                        strSQlValues &= "@ModifiedTime,"
                                        cmd.Parameters.Add("@ModifiedTime", VistaDBType.DateTime)
                                        ' An empty ModifiedTime comes back as an empty string, and
                                        ' CDate then throws, which the outer Catch turns into an
                                        ' ApplicationException that ends the whole parse.
                                        cmd.Parameters("@ModifiedTime").Value = CDate(fnReturnColumnData(objData))
                                    Case 3
                                        ' Characters 51 to 150 are non-empty only when the value
                                        ' is longer than 50, so a 60-character value is logged in
                                        ' full and then stored as its first 50.
                                        If ic(Mid(fnReturnColumnData(objData), 51, 100)) <> "" Then
                                            writeOutToLog("Data loss - field supported as char 50 has more than 50 characters. Full value on next line" & vbCrLf & fnReturnColumnData(objData))
                                        End If
                                        strSQl &= "NameAccountNumber,"
                                        strSQlValues &= "@NameAccountNumber,"
                                        cmd.Parameters.Add("@NameAccountNumber", VistaDBType.Char)
                                        ' Mid from 1 for 50 caps the stored value at 50
                                        ' characters.
                                        cmd.Parameters("@NameAccountNumber").Value = ic(Mid(fnReturnColumnData(objData), 1, 50))
                                    Case 4
                                        strSQl &= "LastModifiedBy,"
                                        strSQlValues &= "@LastModifiedBy,"
                                        cmd.Parameters.Add("@LastModifiedBy", VistaDBType.Char)
                                        cmd.Parameters("@LastModifiedBy").Value = fnReturnColumnData(objData)

                                    Case 5
                                        strSQl &= "txnDate,"
                                        strSQlValues &= "@txnDate,"
                                        cmd.Parameters.Add("@txnDate", VistaDBType.Char)
                                        ' The text is converted with CDate under the current
                                        ' culture, so a value that does not parse as a date stops
                                        ' the parse.
                                        cmd.Parameters("@txnDate").Value = CDate(fnReturnColumnData(objData))
                                    Case 6
                                        strSQl &= "Account,"
                                        strSQlValues &= "@Account,"
                                        cmd.Parameters.Add("@Account", VistaDBType.Char)
                                        ' The two-argument overload replaces every question mark
                                        ' with the character whose code is 183 before the value is
                                        ' stored.
                                        cmd.Parameters("@Account").Value = fnReturnColumnData(objData, True)
                                    Case 7
                                        strSQl &= "Memo,"
                                        strSQlValues &= "@Memo,"
                                        cmd.Parameters.Add("@Memo", VistaDBType.Char)
                                        ' Memo is capped at 4000 characters; longer memos are cut
                                        ' without a log entry, unlike NameAccountNumber.
                                        cmd.Parameters("@Memo").Value = ic(Mid(fnReturnColumnData(objData), 1, 4000))
                                    Case 8
                                        strSQl &= "TxnNumber,"
                                        strSQlValues &= "@TxnNumber,"
                                        cmd.Parameters.Add("@TxnNumber", VistaDBType.Char)
                                        cmd.Parameters("@TxnNumber").Value = ic(fnReturnColumnData(objData))
                                    Case 9
                                        strSQl &= "Name,"
                                        strSQlValues &= "@Name,"
                                        cmd.Parameters.Add("@Name", VistaDBType.Char)
                                        cmd.Parameters("@Name").Value = ic(fnReturnColumnData(objData))
                                    Case 10
                                        strSQl &= "Class,"
                                        strSQlValues &= "@Class,"
                                        cmd.Parameters.Add("@Class", VistaDBType.Char)
                                        cmd.Parameters("@Class").Value = ic(fnReturnColumnData(objData))
                                    Case 11
                                        strSQl &= "ClearedStatus,"
                                        strSQlValues &= "@ClearedStatus,"
                                        cmd.Parameters.Add("@ClearedStatus", VistaDBType.Char)
                                        cmd.Parameters("@ClearedStatus").Value = ic(fnReturnColumnData(objData))
                                    Case 12
                                        strSQl &= "SplitAccount,"
                                        strSQlValues &= "@SplitAccount,"
                                        cmd.Parameters.Add("@SplitAccount", VistaDBType.Char)
                                        cmd.Parameters("@SplitAccount").Value = ic(fnReturnColumnData(objData))

                                    Case 15
                                        strSQl &= "Amount,"
                                        strSQlValues &= "@Amount,"
                                        cmd.Parameters.Add("@Amount", VistaDBType.Char)
                                        ' Convert.ToDecimal on an empty or non-numeric value
                                        ' throws, which aborts the whole parse through the outer
                                        ' Catch.
                                        cmd.Parameters("@Amount").Value = Convert.ToDecimal(fnReturnColumnData(objData))
                                    Case 16
                                        strSQl &= "TxnType,"
                                        strSQlValues &= "@TxnType,"
                                        cmd.Parameters.Add("@TxnType", VistaDBType.Char)
                                        cmd.Parameters("@TxnType").Value = ic(fnReturnColumnData(objData))
                                    Case 17
                                        strSQl &= "Item,"
                                        strSQlValues &= "@Item,"
                                        cmd.Parameters.Add("@Item", VistaDBType.Char)
                                        cmd.Parameters("@Item").Value = ic(fnReturnColumnData(objData))
                                    Case 18
                                        strSQl &= "RefNumber,"
                                        strSQlValues &= "@RefNumber,"
                                        cmd.Parameters.Add("@RefNumber", VistaDBType.Char)
                                        cmd.Parameters("@RefNumber").Value = ic(fnReturnColumnData(objData))
                                    Case 19
                                        strSQl &= "TxnID,"
                                        strSQlValues &= "@TxnID,"
                                        cmd.Parameters.Add("@TxnID", VistaDBType.Char)
                                        cmd.Parameters("@TxnID").Value = ic(fnReturnColumnData(objData))
                                End Select
                            Next
                            ' Removes the trailing comma; a row with colIDs 5 and 15 ends as
                            ' Insert into tblCurrentGLData(txnDate,Amount) values
                            ' (@txnDate,@Amount).
                            strSQl = Left(strSQl, Len(strSQl) - 1)
                            ' The values half loses its trailing comma and gains the closing
                            ' parenthesis, so joining the halves gives one complete statement.
                            strSQlValues = Left(strSQlValues, Len(strSQlValues) - 1) & ")"
                            strSQl = strSQl & strSQlValues
                            ' The command gets the shared open connection only after all
                            ' parameters are added.
                            cmd.Connection = cnExportDB
                            cmd.CommandText = strSQl
                            Try
                                ' The command is disposed even when the insert fails; the failure
                                ' then reaches the outer Catch and stops the remaining rows.
                                cmd.ExecuteNonQuery()
                            Finally
                                cmd.Dispose()
                            End Try
                        End If
                    End If

                ' Counter shows the zero-based index, so the last row shows Count - 1, matching
                ' the maximum label.
                mMultistepStatus.MyProgressBar.PerformStep()
                mMultistepStatus.CurrentRecordNumber.Text = i1
                mMultistepStatus.Refresh()
                ' DoEvents lets the status form handle its cancel button between rows; without it
                ' the cancel check below would not see a click made during the loop.
                Application.DoEvents()

                    ' On cancel the flag is copied to this class and the method leaves at once;
                    ' Finally still closes the connection.
                    If (mMultistepStatus.getIsCanceled) Then
                        setIsCanceled(True)
                        Exit Sub
                    End If
                Next
            ' Close here and again in Finally; the second call finds the connection already
            ' closed.
            cnExportDB.Close()
        Catch ex As Exception
            writeOutToLog(ex)
            ' Rethrowing lets RefreshGeneralLedgerData's inner Catch log the error a second time
            ' with its own message.
            Throw New ApplicationException("Err in ParseReportRet: " & vbCrLf & ex.ToString)
        Finally
            ' Runs on every exit path, including the cancel exit and the rethrow.
            cnExportDB.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Inserts one data row with a fixed list of fourteen columns; unlike ParseReportRet it has no
    ''' RefNumber or TxnID, and a parameter whose column is absent from the row keeps the value it
    ''' was created with.
    ''' </summary>
    Public Sub InsertRowInDataBase(objdatarow As IDataRow)
        Dim strSQl As String = ""
        Dim cnExportDB As New VistaDBConnection(My.Settings.dsTmpFile)

        ' The column list and the parameter names must stay in the same order, since each name is
        ' matched by position to a column.
        strSQl = "Insert into tblCurrentGLData(ModifiedTime,NameAccountNumber,LastModifiedBy, "
        strSQl &= "txndate,Account,Memo,TxnNumber,Name,Class,ClearedStatus,SplitAccount,"
        strSQl &= "Amount,Txntype,Item) values (@ModifiedTime,@NameAccountNumber,@LastModifiedBy,@txnDate,"
        strSQl &= "@Account,@Memo,@TxnNumber,@Name,@Class,@ClearedStatus,@SplitAccount,@Amount,"
        strSQl &= "@TxnType,@Item)"

        ' Parameters are created up front with no values; the loop below fills only those whose
        ' colID appears in the row.
        Dim command As New VistaDBCommand(strSQl, cnExportDB)
        command.Parameters.Add("@ModifiedTime", VistaDBType.DateTime)
        command.Parameters.Add("@NameAccountNumber", VistaDBType.Char)
        command.Parameters.Add("@LastModifiedBy", VistaDBType.Char)
        command.Parameters.Add("@txnDate", VistaDBType.Char)
        command.Parameters.Add("@Account", VistaDBType.Char)
        command.Parameters.Add("@Memo", VistaDBType.Char)
        command.Parameters.Add("@TxnNumber", VistaDBType.Char)
        command.Parameters.Add("@Name", VistaDBType.Char)
        command.Parameters.Add("@Class", VistaDBType.Char)
        command.Parameters.Add("@ClearedStatus", VistaDBType.Char)
        command.Parameters.Add("@SplitAccount", VistaDBType.Char)
        command.Parameters.Add("@Amount", VistaDBType.Char)
        command.Parameters.Add("@TxnType", VistaDBType.Char)
        command.Parameters.Add("@Item", VistaDBType.Char)

        ' Opened before the loop, so a conversion error in the loop leaves this connection open,
        ' since there is no Finally here.
        cnExportDB.Open()
        ' Same colID mapping, truncation and conversions as ParseReportRet, with colID 19 skipped
        ' because this statement has no TxnID column.
        For iColData As Integer = 0 To objdatarow.ColDataList.Count - 1
            Dim objData As IColData = objdatarow.ColDataList.GetAt(iColData)
            Select Case objData.colID.GetValue
                Case 2
                    command.Parameters("@ModifiedTime").Value = CDate(fnReturnColumnData(objData))
                Case 3
                    command.Parameters("@NameAccountNumber").Value = ic(Mid(fnReturnColumnData(objData), 1, 50))
                Case 4
                    command.Parameters("@LastModifiedBy").Value = fnReturnColumnData(objData)
                Case 5
                    command.Parameters("@txnDate").Value = CDate(fnReturnColumnData(objData))
                Case 6
                    command.Parameters("@Account").Value = fnReturnColumnData(objData, True)
                Case 7
                    command.Parameters("@Memo").Value = ic(Mid(fnReturnColumnData(objData), 1, 4000))
                Case 8
                    command.Parameters("@TxnNumber").Value = ic(fnReturnColumnData(objData))
                Case 9
                    command.Parameters("@Name").Value = ic(fnReturnColumnData(objData))
                Case 10
                    command.Parameters("@Class").Value = ic(fnReturnColumnData(objData))
                Case 11
                    command.Parameters("@ClearedStatus").Value = ic(fnReturnColumnData(objData))
                Case 12
                    command.Parameters("@SplitAccount").Value = ic(fnReturnColumnData(objData))
                Case 15
                    command.Parameters("@Amount").Value = Convert.ToDecimal(fnReturnColumnData(objData))
                Case 16
                    command.Parameters("@TxnType").Value = ic(fnReturnColumnData(objData))
                Case 17
                    command.Parameters("@Item").Value = ic(fnReturnColumnData(objData))
            End Select
        Next

        ' Exactly one statement per call; callers insert rows one at a time.
        command.ExecuteNonQuery()

        cnExportDB.Close()

    End Sub
    ''' <summary>
    ''' Gives the column's value as text, or an empty string when QuickBooks sent no value, so
    ''' callers never see Nothing.
    ''' </summary>
    Public Function fnReturnColumnData(objData As IColData) As String
        If Not objData.value Is Nothing Then
            Return objData.value.GetValue.ToString
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' ReplaceFlag is never read; choosing this overload is what turns on the question-mark
    ''' replacement.
    ''' </summary>
    Public Function fnReturnColumnData(objData As IColData, ReplaceFlag As Boolean) As String
        If Not objData.value Is Nothing Then
            ' Every question mark becomes the character with code 183, so Cash?Bank is stored with
            ' that character between the two words.
            Return Replace(objData.value.GetValue.ToString, "?", Chr(183))
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Asks QuickBooks for a standard balance sheet as of the day before strAsofDate and writes the
    ''' balances into tblAccounts through WalkReportRet. Errors are shown in a message box and
    ''' logged, not rethrown.
    ''' </summary>
    Public Sub RefreshAccountBalances(ByVal strAsofDate As String)
        Try

            Dim rptRequest As IMsgSetRequest
            Dim rptResponse As IMsgSetResponse
            Dim rptRet As QBFC13Lib.IReportRet
            Dim comError As IResponse = Nothing

            'Create the message set request object to hold our request
            rptRequest = mQBFunctions.SetRequestObject(True, 13, 0)

            'Add the general summary report request for the standard balance sheet.
            Dim BalanceSheetRq As IGeneralSummaryReportQuery
            ' A single summary report request goes in the message set, so the first response is
            ' the balance sheet.
            BalanceSheetRq = rptRequest.AppendGeneralSummaryReportQueryRq()
            BalanceSheetRq.GeneralSummaryReportType.SetValue(ENGeneralSummaryReportType.gsrtBalanceSheetStandard)
            ' Date.Parse uses the current culture; an unparseable date throws and reaches the
            ' Catch below.
            Dim dtRptDate As Date = Date.Parse(strAsofDate)
            ' One day earlier, so the balance reflects the close of the previous day: the first of
            ' a month gives the last day of the month before.
            dtRptDate = dtRptDate.AddDays(-1)
            ' With Option Strict Off the Date is turned into text and parsed back, which keeps the
            ' same day.
            BalanceSheetRq.ORReportPeriod.ReportPeriod.ToReportDate.SetValue(Date.Parse(dtRptDate))

            ' Accrual basis, with every row returned, including accounts whose balance is zero.
            BalanceSheetRq.ReportBasis.SetValue(ENReportBasis.rbAccrual)
            BalanceSheetRq.ReturnRows.SetValue(ENReturnRows.rrAll)

            'Perform the request and obtain a response from QuickBooks
            rptResponse = mQBSession.DoRequests(rptRequest)

            ' Same status handling as the ledger refresh, except that status 1 is not treated as
            ' "no data" here and also becomes an exception.
            If Not QBFunctions.CheckQBResponseForErrors(rptResponse, mQBFunctions.MyQuickBooksCountry, comError) Then
                Dim statusCode As Integer = comError.StatusCode
                Dim statusMessage As String = comError.StatusMessage
                Dim statusSeverity As String = comError.StatusSeverity
                ' Only status 0 continues; anything else is thrown and reported by the Catch
                ' below.
                Select Case statusCode
                    Case 0
                        'everything is OK let's go on
                    Case Else
                        Throw New Exception("Err in RefreshAccountBalances: QuickBooks has returned the following important error:" & vbCrLf &
                                            vbCrLf &
                                            "StatusCode: " & statusCode & vbCrLf &
                                            vbCrLf &
                                            "StatusMessage: " & statusMessage.Replace("""""", "<empty>") & vbCrLf &
                                            vbCrLf &
                                            "StatusSeverity: " & statusSeverity)
                End Select
            Else


                'Prepare to handle the response we got from QuickBooks 
                'Get the report ret object and parse the response details
                rptRet = comError.Detail
                ' WalkReportRet zeroes every balance first, so any account missing from this
                ' report ends with a balance of 0.
                WalkReportRet(rptRet)
            End If
        Catch ex As Exception
            ' Err.Number and Err.Description come from the Visual Basic Err object that a Catch
            ' fills in, and the number is shown in decimal and in hex.
            MsgBox("Err in RefreshAccountBalances: Error refreshing balances from QuickBooks = " & Err.Number & " (" & Hex(Err.Number) & ") " & vbCrLf & vbCrLf & "Description: " & Err.Description, , "Error")
            writeOutToLog(ex, True, "Error refreshing balances from QuickBooks")
        End Try

    End Sub
    ''' <summary>
    ''' Zeroes every balance in tblAccounts, then for each report data row finds the account name in
    ''' colID 1 and the amount in colID 2 and updates the row whose Fullname matches. The connection
    ''' is opened and closed around each update, not held across the loop.
    ''' </summary>
    Public Sub WalkReportRet(ByVal ReportRet As IReportRet)
        Dim cnExportDB As New VistaDBConnection(My.Settings.dsTmpFile)
        Dim strSQL As String = ""
        Dim cmd As VistaDBCommand
        Dim strWhere As String = ""
        Dim strAccountName As String = ""
        Dim lngNewBalance As Long = 0
        Dim decNewBalance As Decimal = 0

        ' The reset runs on its own open and close, before any report row is read.
        cnExportDB.Open()
        ' Every account starts at 0 so that accounts absent from the report do not keep an old
        ' balance.
        cmd = New VistaDBCommand("update tblAccounts set Balance = 0", cnExportDB)

        cmd.ExecuteNonQuery()
        cmd.Dispose()
        cnExportDB.Close()

        ' An empty report leaves every balance at 0.
        If Not ReportRet.ReportData Is Nothing Then
            If Not ReportRet.ReportData.ORReportDataList Is Nothing Then

                'Go through all the returned objects using the autocreated API
                'Use the count property of the collection of objects
                'rather than some constant value
                For i1 As Integer = 0 To ReportRet.ReportData.ORReportDataList.Count - 1
                    Dim accountRet As IORReportData
                    accountRet = ReportRet.ReportData.ORReportDataList.GetAt(i1)
                    If Not accountRet.DataRow Is Nothing Then
                        If Not accountRet.DataRow Is Nothing Then
                            ' RowData is read but nothing below uses it.
                            Dim objRowData As Object = accountRet.DataRow.RowData
                            ' The filter, statement and balances are reset per row so that a row
                            ' without colID 1 or 2 cannot reuse the previous row's values.
                            strWhere = ""
                            strSQL = "update tblAccounts set Balance = @Balance"
                            decNewBalance = 0
                            lngNewBalance = 0
                            If Not accountRet.DataRow.ColDataList Is Nothing Then
                                For iColData As Integer = 0 To accountRet.DataRow.ColDataList.Count - 1
                                    Dim objData As IColData
                                    objData = accountRet.DataRow.ColDataList.GetAt(iColData)

                                    ' colID is compared as text, so "1" is the account name column
                                    ' and "2" the balance column; any other column is ignored.
                                    Select Case objData.colID.GetValue.ToString
                                        Case Is = "1"
                                            ' Names ending in " - Other" lose that eight-character
                                            ' suffix: "Checking - Other" is matched as "Checking".
                                            If Right(objData.value.GetValue.ToString, 8) = " - Other" Then
                                                ' Length comes from the raw value, so the cut keeps
                                                ' everything before the last eight characters.
                                                strAccountName = Left(objData.value.GetValue.ToString, objData.value.GetValue.Length - 8)
                                                strWhere = " where Fullname = '" & ic(strAccountName) & "'"
                                            Else
                                                strAccountName = objData.value.GetValue.ToString
                                                strWhere = " where Fullname = '" & ic(objData.value.GetValue.ToString) & "'"
                                            End If
                                        Case Is = "2"
                                            strSQL = "update tblAccounts set Balance = @Balance"
                                            ' The balance is parsed with invariant culture and
                                            ' thousands separators allowed, so "1,234.56" gives
                                            ' 1234.56 whatever the machine's locale.
                                            decNewBalance = Decimal.Parse(objData.value.GetValue.ToString, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture)
                                            ' With Option Strict Off the text is converted to a
                                            ' whole number; a balance of "0.40" gives 0, so the
                                            ' warning below is skipped for it.
                                            lngNewBalance = objData.value.GetValue.ToString
                                    End Select

                                Next
                                ' strWhere is only a marker for a name having been found; the
                                ' update itself matches Fullname through a parameter instead of
                                ' the quoted text.
                                If strWhere <> "" Then
                                    ' A new command per row, bound to the same connection object,
                                    ' which is reopened for each update.
                                    cmd = New VistaDBCommand(strSQL & " where Fullname = @Fullname", cnExportDB)
                                    cmd.Parameters.Add("@Fullname", VistaDBType.Char)
                                    cmd.Parameters("@Fullname").Value = strAccountName
                                Else
                                    ' Rows with no account name, such as headers or totals without
                                    ' colID 1, update nothing.
                                    Continue For
                                End If
                                ' The balance parameter is added after Fullname; VistaDB matches
                                ' parameters by name, so the order of adding does not matter.
                                cmd.Parameters.Add("@Balance", VistaDBType.Decimal)
                                cmd.Parameters("@Balance").Value = decNewBalance
                                Try
                                    ' The connection was closed after the reset and after the
                                    ' previous update, so it must be opened again for each row.
                                    cnExportDB.Open()

                                    ' The warning path runs only when the update did not hit
                                    ' exactly one row and the whole-number balance is non-zero.
                                    If cmd.ExecuteNonQuery <> 1 And lngNewBalance <> 0 Then
                                    ' The message appears only when isValidQBAccount, given the
                                    ' quoted where clause, returns a count above zero.
                                    If isValidQBAccount(strWhere, "default") > 0 Then
                                        MsgBox("Important: Account balance was not updated for : " & strAccountName, vbOKOnly + vbCritical, My.Application.Info.ProductName)
                                    End If
                                    End If

                                Catch exVDB As VistaDBException
                                    ' Only VistaDB errors are caught here, so they are logged and
                                    ' the loop goes on; any other exception leaves the method.
                                    writeOutToLog(exVDB, True)
                                Finally
                                    cmd.Dispose()
                                    cnExportDB.Close()
                                End Try

                            End If
                        End If
                    End If
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds one message set holding a JournalEntryAdd for each run of rows sharing DIST_DAT and
    ''' EVENT_NO, then sends it in a single DoRequests call. Rows must be sorted so that each date
    ''' and event pair is contiguous; a pair that shows up again later starts a second entry.
    ''' </summary>
    Public Sub CreateJournalEntry(ByVal tTbl As DataTable)
        ' Starting values that the first row is expected to differ from, so that the first row
        ' opens the first entry.
        Dim strDate As String = "1/1/2000"
        Dim strEventNo As String = ""
        Dim AcctRefNo As String = ""
        Dim strFullname As String = ""
        Dim OB As Decimal = 0
        Dim roundingGlRef As String = ""
        Dim rw As DataRow
        Dim lngDetailNo As Integer

        Try
            ' The account numbered 0000 gets every balancing line; without it no entry is built at
            ' all.
            roundingGlRef = lookupAccountName("0000", "default")
        Catch ex As Exception
            Throw New ApplicationException("Can NOT find a GL Account named Rounding, acct 0000 This is required")
        End Try

        Dim gqbrequest As IMsgSetRequest
        ' A single request set gathers every entry; nothing is sent until the loop has finished.
        gqbrequest = mQBFunctions.SetRequestObject(False, 13, 0)

        Dim objJournalEntryAddRq As IJournalEntryAdd

        Try
            For Each rw In tTbl.Rows
                ' A change in date or event closes the open entry and starts a new one;
                ' comparisons are late-bound because Option Strict is off.
                If rw("DIST_DAT") <> strDate Or rw("EVENT_NO") <> strEventNo Then
                    ' OB is the running sum of the closed entry's amounts; if it is non-zero, a
                    ' rounding line is added to that entry before the new one is created.
                    If OB <> 0 Then
                        If OB > 0 Then
                            BuildCreditJournalline(objJournalEntryAddRq, roundingGlRef, strEventNo & "was out of balance", OB)
                        Else
                            BuildDebitJournalLine(objJournalEntryAddRq, roundingGlRef, strEventNo & "was out of balance", -OB)

                        End If
                    End If

                    ' The new entry becomes the target of every line added until the next change
                    ' of date or event.
                    objJournalEntryAddRq = gqbrequest.AppendJournalEntryAddRq()
                    objJournalEntryAddRq.TxnDate.SetValue(Date.Parse(CStr(rw("DIST_DAT"))))
                    ' The reference is "CP" followed by the event number.
                    objJournalEntryAddRq.RefNumber.SetValue("CP" & rw("EVENT_NO"))
                    objJournalEntryAddRq.IsAdjustment.SetValue(False)
                    lngDetailNo += 1
                    ' The sum restarts at the first row's amount; rows in the same group add to it
                    ' below.
                    OB = rw("Amt")
                Else
                    ' A debit line is written for a positive amount and a credit line for a
                    ' negative one, so a zero sum means the entry balances.
                    OB += rw("Amt")
                End If

                ' Remembered for the next row's comparison; this runs for every row, whether or
                ' not it began a new entry.
                strDate = rw("DIST_DAT")
                strEventNo = rw("EVENT_NO")
                strFullname = ""
                Try
                    ' If ACCTref is null, the account number stands in for the reference; in both
                    ' branches the name is looked up from ACCT_NO.
                    If IsDBNull(rw("ACCTref")) Then
                        writeOutToLog("Account " & rw("ACCT_NO") & " has no name so making it the account number!", False)
                        AcctRefNo = rw("Acct_no")
                        strFullname = lookupAccountName(AcctRefNo, "default")
                    Else
                        ' In this branch AcctRefNo only feeds the error messages; the line's
                        ' account still comes from the ACCT_NO lookup.
                        AcctRefNo = rw("Acctref")

                        strFullname = lookupAccountName(rw("Acct_no"), "default")
                    End If

                    ' An empty name only raises a message; the line below is still added with an
                    ' empty account.
                    If strFullname = "" Then
                        MsgBox("Acct#:" & rw("ACCT_NO") & "-" & AcctRefNo & " is a Bad Account - fix the account and try again")
                    End If
                Catch ex As Exception
                    writeOutToLog(ex, False)
                    If strFullname = "" Then
                        MsgBox("Acct#:" & rw("ACCT_NO") & "-" & AcctRefNo & " is a Bad Account - fix the account and try again")
                    End If
                    ' A lookup error ends the whole method without sending anything.
                    Exit Sub
                End Try

                ' A non-numeric Amt adds no line, although it was already added to OB above.
                If IsNumeric(rw("amt")) Then
                    ' Credit lines take the absolute value inside BuildCreditJournalline, so
                    ' -25.50 is sent as a credit of 25.50.
                    If Convert.ToDecimal(rw("amt")) < 0 Then

                        BuildCreditJournalline(objJournalEntryAddRq, strFullname, rw("FST_REF"), rw("Amt"))
                    Else
                        BuildDebitJournalLine(objJournalEntryAddRq, strFullname, rw("FST_REF"), rw("Amt"))
                    End If
                End If

            Next
            ' The last group has no following change of date or event, so its balancing line is
            ' added here: amounts 100.00 and -99.99 leave OB at 0.01, which becomes a credit of
            ' 0.01 to the rounding account.
            If OB <> 0 Then
                If OB > 0 Then
                    BuildCreditJournalline(objJournalEntryAddRq, roundingGlRef, strEventNo, OB)
                    OB = OB - OB
                Else
                    BuildDebitJournalLine(objJournalEntryAddRq, roundingGlRef, strEventNo, -OB)
                    OB = OB + OB
                End If
            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
            ' The rethrow keeps only the message; the full exception was logged on the line above.
            Throw New ApplicationException(ex.Message)
        End Try
        Try

            ' The outgoing request XML is written to the log directory before it is sent.
            WriteXMLtoLogDirectory(gqbrequest.ToXMLString, "GeneralLedgerResponse700")

            Dim qbresponse As IMsgSetResponse
            ' All entries go to QuickBooks in one call; how QuickBooks handles an error part way
            ' through depends on the request set's error setting from SetRequestObject.
            qbresponse = mQBSession.DoRequests(gqbrequest)
            ' Walks each response and throws on the first one that failed.
            WalkJournalEntryAddRs(qbresponse)
        Catch ex As Exception
            writeOutToLog(ex, True)
            Throw New ApplicationException(ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Appends a debit line to the given entry; the account text goes into AccountRef.ListID and
    ''' the amount is passed on as given, so callers hand in amounts that are already positive.
    ''' </summary>
    Public Sub BuildDebitJournalLine(ByVal JournalEntryAddRq As IJournalEntryAdd, ByVal strAccountref As String, ByVal strMemo As String, ByVal strAmount As String, Optional ByVal strClassref As String = "")
        Dim ORJournalLine As IORJournalLine
        ORJournalLine = JournalEntryAddRq.ORJournalLineList.Append
        ' Both CreateJournalEntry overloads pass in the name returned by lookupAccountName here.
        ORJournalLine.JournalDebitLine.AccountRef.ListID.SetValue(strAccountref)
        ORJournalLine.JournalDebitLine.Memo.SetValue(strMemo)

        ' The string is converted to the amount type late-bound, with no Abs applied, unlike the
        ' credit builder.
        ORJournalLine.JournalDebitLine.Amount.SetValue(strAmount)
        If strClassref <> "" Then
            ORJournalLine.JournalDebitLine.ClassRef.FullName.SetValue(strClassref)
        End If
    End Sub
    ''' <summary>
    ''' Appends a credit line; the sign of the amount does not matter because it is made positive
    ''' here.
    ''' </summary>
    Public Sub BuildCreditJournalline(ByVal JournalEntryAddRq As IJournalEntryAdd, ByVal strAccountref As String, ByVal strMemo As String, ByVal strAmount As String, Optional ByVal strClassref As String = "")
        Dim ORJournalLine As IORJournalLine
        ORJournalLine = JournalEntryAddRq.ORJournalLineList.Append
        ORJournalLine.JournalCreditLine.AccountRef.ListID.SetValue(strAccountref)
        ' Converted through Decimal to drop the sign, then to Double for the SDK; "-12.34" becomes
        ' 12.34.
        ORJournalLine.JournalCreditLine.Amount.SetValue(Convert.ToDouble(Math.Abs(Convert.ToDecimal(strAmount))))

        ORJournalLine.JournalCreditLine.Memo.SetValue(strMemo)
        If strClassref <> "" Then
            ORJournalLine.JournalCreditLine.ClassRef.FullName.SetValue(strClassref)
        End If
    End Sub
    ''' <summary>
    ''' Goes through every response in the set; a non-zero status, or a success without Detail,
    ''' throws at once and leaves the rest unread.
    ''' </summary>
    Public Sub WalkJournalEntryAddRs(ByVal responseMsgSet As IMsgSetResponse)
        ' A Nothing set or list ends quietly, so a missing reply is not reported as an error here.
        If responseMsgSet Is Nothing Then Exit Sub

        Dim responseList As IResponseList
        responseList = responseMsgSet.ResponseList
        If responseList Is Nothing Then Exit Sub

        'walk the list of responses
        Dim j As Short
        ' Short is enough for the index, since each set holds one response per request added.
        For j = 0 To responseList.Count - 1
            Dim response As IResponse
            response = responseList.GetAt(j)

            'check the status code to test for success of the request
            'statusCode = 0 implies successful, whereas > 0 is failure
            'statusSeverity indicates the severity of the result Info, Warn, Error
            'let's parse what sort of response we got back

            If response.StatusCode = 0 Then
                ' Detail is checked before its type, and a successful response with no Detail is
                ' treated as an error.
                If Not response.Detail Is Nothing Then
                    ' Only JournalEntryAdd replies are walked; successful replies of any other
                    ' type are passed over.
                    If response.Type.GetValue = ENResponseType.rtJournalEntryAddRs Then
                        'upcast to more specific type here, this is safe because we checked with response.Type check above
                        Dim journalEntryRet As IJournalEntryRet
                        journalEntryRet = response.Detail
                        WalkJournalEntryRet(journalEntryRet)
                    End If
                Else
                    ' StatusMessage is the only text carried up, and CreateJournalEntry then
                    ' rethrows it in its own ApplicationException.
                    Throw New ApplicationException(response.StatusMessage)
                End If
            Else
                ' StatusCode greater than zero is a failure; the thrown message is QuickBooks's
                ' own status text.
                Throw New ApplicationException(response.StatusMessage)
            End If
        Next j
    End Sub
    ''' <summary>
    ''' Reads the fields of a returned journal entry into locals; the method returns nothing and
    ''' changes no state in this class.
    ''' </summary>
    Public Sub WalkJournalEntryRet(ByVal JournalEntryRet As IJournalEntryRet)
        If JournalEntryRet Is Nothing Then Exit Sub

        'Go through all the elements of IJournalEntryRet
        'Get value of TxnID
        Dim TxnID As String
        ' TxnID, TxnDate, TimeCreated, TimeModified and EditSequence are read without a Nothing
        ' check, while the fields below are checked first.
        TxnID = JournalEntryRet.TxnID.GetValue

        'Get value of TxnDate
        Dim TxnDate As Date
        TxnDate = JournalEntryRet.TxnDate.GetValue

        'Get value of TimeCreated
        Dim TimeCreated As Date
        TimeCreated = JournalEntryRet.TimeCreated.GetValue

        'Get value of TimeModified
        Dim TimeModified As Date
        TimeModified = JournalEntryRet.TimeModified.GetValue

        'Get value of EditSequence
        Dim EditSequence As String
        EditSequence = JournalEntryRet.EditSequence.GetValue

        'Get value of TxnNumber
        Dim TxnNumber As Integer
        ' Optional fields are read only when QuickBooks sent them, so a reply without them leaves
        ' the defaults.
        If Not JournalEntryRet.TxnNumber Is Nothing Then
            TxnNumber = JournalEntryRet.TxnNumber.GetValue
        End If

        'Get value of RefNumber
        Dim RefNumber As String
        If Not JournalEntryRet.RefNumber Is Nothing Then
            RefNumber = JournalEntryRet.RefNumber.GetValue
        End If

        'Get value of IsAdjustment
        Dim IsAdjustment As Boolean
        If Not JournalEntryRet.IsAdjustment Is Nothing Then
            IsAdjustment = JournalEntryRet.IsAdjustment.GetValue
        End If


        'Walk through all the line items
        'Get value of ORJournalLine
        If Not JournalEntryRet.ORJournalLineList Is Nothing Then
            Dim i As Integer
            ' Each line carries a debit part or a credit part, and both branches below test for
            ' theirs.
            For i = 0 To JournalEntryRet.ORJournalLineList.Count - 1
                Dim ORJournalLine As IORJournalLine
                ORJournalLine = JournalEntryRet.ORJournalLineList.GetAt(i)
                'For Debit Line
                If (Not ORJournalLine.JournalDebitLine Is Nothing) Then
                    If Not ORJournalLine.JournalDebitLine Is Nothing Then
                        'Get value of TxnLineID
                        Dim TxnLineID As String
                        If Not ORJournalLine.JournalDebitLine.TxnLineID Is Nothing Then
                            TxnLineID = ORJournalLine.JournalDebitLine.TxnLineID.GetValue
                        End If
                        'Get value of AccountRef
                        If Not ORJournalLine.JournalDebitLine.AccountRef Is Nothing Then
                            If Not ORJournalLine.JournalDebitLine.AccountRef.ListID Is Nothing Then
                                Dim AccountRef_ListID As String
                                AccountRef_ListID = ORJournalLine.JournalDebitLine.AccountRef.ListID.GetValue
                                ' debit journal line AccountRef listId
                            End If
                            If Not ORJournalLine.JournalDebitLine.AccountRef.FullName Is Nothing Then
                                Dim AccountRef_FullName As String
                                AccountRef_FullName = ORJournalLine.JournalDebitLine.AccountRef.FullName.GetValue
                                ' debit journal line AccountRef fullname
                            End If
                        End If
                        'Get value of Amount
                        If Not ORJournalLine.JournalDebitLine.Amount Is Nothing Then
                            Dim Amount As Double
                            Amount = ORJournalLine.JournalDebitLine.Amount.GetValue
                            ' debit  journal line amount
                        End If
                        'Get value of Memo
                        If Not ORJournalLine.JournalDebitLine.Memo Is Nothing Then
                            Dim Memo As String
                            Memo = ORJournalLine.JournalDebitLine.Memo.GetValue
                            ' debit  journal line Memo
                        End If
                        'Get value of EntityRef
                        If Not ORJournalLine.JournalDebitLine.EntityRef Is Nothing Then
                            If Not ORJournalLine.JournalDebitLine.EntityRef.ListID Is Nothing Then
                                Dim EntityRef_ListID As String
                                EntityRef_ListID = ORJournalLine.JournalDebitLine.EntityRef.ListID.GetValue
                                ' debit  journal line entityref listId
                            End If
                            If Not ORJournalLine.JournalDebitLine.EntityRef.FullName Is Nothing Then
                                Dim EntityRef_FullName As String
                                EntityRef_FullName = ORJournalLine.JournalDebitLine.EntityRef.FullName.GetValue
                                ' debit  journal line entityRef fullname
                            End If
                        End If
                        'Get value of ClassRef
                        If Not ORJournalLine.JournalDebitLine.ClassRef Is Nothing Then
                            If Not ORJournalLine.JournalDebitLine.ClassRef.ListID Is Nothing Then
                                Dim ClassRef_ListID As String
                                ClassRef_ListID = ORJournalLine.JournalDebitLine.ClassRef.ListID.GetValue
                                ' debit  journal line classref listId
                            End If
                            If Not ORJournalLine.JournalDebitLine.ClassRef.FullName Is Nothing Then
                                Dim ClassRef_FullName As String
                                ClassRef_FullName = ORJournalLine.JournalDebitLine.ClassRef.FullName.GetValue
                                ' debit  journal line classref fullname
                            End If
                        End If
                        'Get value of BillableStatus
                        If Not ORJournalLine.JournalDebitLine.BillableStatus Is Nothing Then
                            Dim BillableStatus As ENBillableStatus
                            BillableStatus = ORJournalLine.JournalDebitLine.BillableStatus.GetValue
                            ' debit journal line BillableStatus
                        End If
                    End If
                End If
                'For Credit Line
                If (Not ORJournalLine.JournalCreditLine Is Nothing) Then
                    ' Same reads as the debit block, taken from the credit part of the line.
                    If Not ORJournalLine.JournalCreditLine Is Nothing Then
                        'Get value of TxnLineID
                        Dim TxnLineID As String
                        If Not ORJournalLine.JournalCreditLine.TxnLineID Is Nothing Then
                            TxnLineID = ORJournalLine.JournalCreditLine.TxnLineID.GetValue
                            ' credit Journalline txnlineId
                        End If
                        'Get value of AccountRef
                        If Not ORJournalLine.JournalCreditLine.AccountRef Is Nothing Then
                            If Not ORJournalLine.JournalCreditLine.AccountRef.ListID Is Nothing Then
                                Dim AccountRef_ListID As String
                                AccountRef_ListID = ORJournalLine.JournalCreditLine.AccountRef.ListID.GetValue
                                ' credit journal line accountRef listId
                            End If
                            If Not ORJournalLine.JournalCreditLine.AccountRef.FullName Is Nothing Then
                                Dim AccountRef_FullName As String
                                AccountRef_FullName = ORJournalLine.JournalCreditLine.AccountRef.FullName.GetValue
                                ' credit journal line accountref fullname
                            End If
                        End If
                        'Get value of Amount
                        If Not ORJournalLine.JournalCreditLine.Amount Is Nothing Then
                            Dim Amount As Double
                            Amount = ORJournalLine.JournalCreditLine.Amount.GetValue
                            ' credit journalline amount
                        End If
                        'Get value of Memo
                        If Not ORJournalLine.JournalCreditLine.Memo Is Nothing Then
                            Dim Memo As String
                            Memo = ORJournalLine.JournalCreditLine.Memo.GetValue
                            ' Credit journalline Memo
                        End If
                        'Get value of EntityRef
                        If Not ORJournalLine.JournalCreditLine.EntityRef Is Nothing Then
                            If Not ORJournalLine.JournalCreditLine.EntityRef.ListID Is Nothing Then
                                Dim EntityRef_ListID As String
                                EntityRef_ListID = ORJournalLine.JournalCreditLine.EntityRef.ListID.GetValue
                                ' Credit journal line entityRef ListID
                            End If
                            If Not ORJournalLine.JournalCreditLine.EntityRef.FullName Is Nothing Then
                                Dim EntityRef_FullName As String
                                EntityRef_FullName = ORJournalLine.JournalCreditLine.EntityRef.FullName.GetValue
                                ' Credit journal line EntityRef FullName
                            End If
                        End If
                        'Get value of ClassRef
                        If Not ORJournalLine.JournalCreditLine.ClassRef Is Nothing Then
                            If Not ORJournalLine.JournalCreditLine.ClassRef.ListID Is Nothing Then
                                Dim ClassRef_ListID As String
                                ClassRef_ListID = ORJournalLine.JournalCreditLine.ClassRef.ListID.GetValue
                                ' Credit journalline classref listId
                            End If
                            If Not ORJournalLine.JournalCreditLine.ClassRef.FullName Is Nothing Then
                                Dim ClassRef_FullName As String
                                ClassRef_FullName = ORJournalLine.JournalCreditLine.ClassRef.FullName.GetValue
                                ' credit journalline classref full name
                            End If
                        End If
                        'Get value of BillableStatus
                        If Not ORJournalLine.JournalCreditLine.BillableStatus Is Nothing Then
                            Dim BillableStatus As ENBillableStatus
                            BillableStatus = ORJournalLine.JournalCreditLine.BillableStatus.GetValue
                            ' credit journalline BillableStatus
                        End If
                    End If
                End If
            Next

        End If

        'Get value of DataExtRetList
        Dim DataExtRetList As Object = JournalEntryRet.DataExtRetList
    End Sub
    ''' <summary>
    ''' Builds and sends one JournalEntryAdd from an XML node whose children each hold glaccount,
    ''' glinfo and amount elements. Within a child, glaccount and glinfo must come before amount,
    ''' because the amount uses the name and memo set by the elements before it.
    ''' </summary>
    Public Sub CreateJournalEntry(transaction_childnode As XmlNode, trandate As String, refid As String)
        Dim strDate As String = ""
        Dim strAccountNumber As String = ""
        Dim strFullName As String = ""
        Dim OB As Double = 0
        Dim roundingGlRef As String = ""

        Try
            ' Same rule as the DataTable overload: the account numbered 0000 must exist before any
            ' entry is built.
            roundingGlRef = lookupAccountName("0000", "default")
        Catch ex As Exception
            Throw New ApplicationException("Can NOT find a GL Account named Rounding, acct 0000 This is required" & ex.Message)
        End Try

        Dim qbrequest As IMsgSetRequest
        ' One request set holding one entry for this whole transaction node.
        qbrequest = mQBFunctions.SetRequestObject(False, 13, 0)
        Dim objJournalEntryAddRq As IJournalEntryAdd
        Dim strMemo As String = ""
        Try
            ' The entry is created before the children are read, so every line lands in this one
            ' entry.
            objJournalEntryAddRq = qbrequest.AppendJournalEntryAddRq()
            objJournalEntryAddRq.TxnDate.SetValue(Date.Parse(trandate))
            ' Only the first 11 characters of refid are sent, so a longer id loses its tail.
            objJournalEntryAddRq.RefNumber.SetValue(Left(refid, 11))
            objJournalEntryAddRq.IsAdjustment.SetValue(False)


            ' Each child element is one journal line; the loop assumes every child and grandchild
            ' is an element.
            For Each childNode As Xml.XmlElement In transaction_childnode.ChildNodes

                ' The memo is cleared per child, while the account name carries over from the
                ' previous child if this one has no glaccount.
                strMemo = ""
                For Each valueNode As Xml.XmlElement In childNode.ChildNodes
                    ' Element names are matched exactly, so a differently cased name is skipped.
                    Select Case valueNode.Name.ToString
                        Case "date"
                        ' The account number is kept for messages, and the looked-up name is what
                        ' the line is booked to.
                        Case "glaccount"
                            Try
                                ' InnerXml keeps any markup inside the element, so the text must
                                ' be the bare account number.
                                strAccountNumber = valueNode.InnerXml.ToString
                                strFullName = lookupAccountName(valueNode.InnerXml.ToString, "default")
                                ' A name not found stops the whole entry; nothing is sent for this
                                ' node.
                                If strFullName = "" Then
                                    MsgBox("Account:" & strAccountNumber & " is a not found in QuickBooks chart of Accounts - fix the account and try again")
                                    ' This throw is caught by the Catch just below, which logs,
                                    ' warns and passes it on without sending the request.
                                    Throw New ApplicationException("Account:" & strAccountNumber & " is a not found in QuickBooks chart of Accounts - fix the account and try again")
                                End If

                            Catch ex As Exception
                                writeOutToLog(ex, False)

                                If strFullName = "" Then
                                    MsgBox("Account:" & strAccountNumber & " is a not found in QuickBooks chart of Accounts - fix the account and try again")
                                End If
                                ' Throw with no argument passes the same exception on to the outer
                                ' Catch, which logs it again and wraps its message.
                                Throw
                            End Try
                        ' The memo applies to the amount elements that come after it in the same
                        ' child.
                        Case "glinfo"
                            strMemo = valueNode.InnerXml.ToString
                        Case "amount"
                            ' The text is added to a Double late-bound, before the IsNumeric check
                            ' below, so a non-numeric amount throws here.
                            OB += valueNode.InnerXml.ToString
                            If IsNumeric(valueNode.InnerXml.ToString) Then
                                If Convert.ToDecimal(valueNode.InnerXml.ToString) < 0 Then

                                    ' Commas are removed before the amount is passed on, so
                                    ' "1,250.00" is sent as 1250.00, and a negative value becomes
                                    ' a credit of its absolute value.
                                    BuildCreditJournalline(objJournalEntryAddRq, strFullName, strMemo, Replace(valueNode.InnerXml.ToString, ",", ""))
                                Else
                                    BuildDebitJournalLine(objJournalEntryAddRq, strFullName, strMemo, Replace(valueNode.InnerXml.ToString, ",", ""))
                                End If
                            End If

                    End Select
                Next



            Next

            ' Rounding to cents keeps binary leftovers from making a line: 10.00 plus -9.99 gives
            ' roughly 0.0100000000000007, which becomes 0.01.
            OB = Math.Round(OB, 2)


            ' A sum that rounds to zero adds no balancing line.
            If Math.Round(OB, 2) <> 0 Then
                If OB > 0 Then
                    ' A positive sum means debits exceed credits, so a credit for the rounded sum
                    ' goes to the rounding account; its memo is strDate, which this method never
                    ' sets.
                    BuildCreditJournalline(objJournalEntryAddRq, roundingGlRef, strDate, Math.Round(OB, 2))
                    OB = OB + OB
                Else
                    ' A negative sum is turned positive and posted as a debit to the rounding
                    ' account.
                    BuildDebitJournalLine(objJournalEntryAddRq, roundingGlRef, strDate, Math.Round(OB, 2) * -1)
                    OB = OB - Math.Round(OB, 2)
                End If
            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
            Throw New ApplicationException(ex.Message)
        End Try
        Try

            ' The request XML is logged under a fixed name before sending, so each call overwrites
            ' or adds to the same log entry, depending on WriteXMLtoLogDirectory.
            WriteXMLtoLogDirectory(qbrequest.ToXMLString, "GeneralLedger1189")

            Dim qbresponse As IMsgSetResponse
            ' Sent on the shared session; the reply is walked, and any failed response ends up as
            ' an ApplicationException to the caller.
            qbresponse = mQBSession.DoRequests(qbrequest)
            WalkJournalEntryAddRs(qbresponse)
        Catch ex As Exception
            writeOutToLog(ex, True)
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class
