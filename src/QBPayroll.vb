' Copies payroll data from QuickBooks, through a QBFC session, into VistaDB tables along two
' independent paths. GetPayrollItems queries non-wage payroll items and clears the temp-database
' table. It then writes each item to the information warehouse with UpdatePayrollItemNonWageRecord
' and finally calls updateTmpTblPayrollItemsNonWage. RefreshPayrollData empties
' tblCurrentPayrollData and requests a payroll item detail report for a date range, and
' ParseReportRet inserts one row per report data row. The QBFunctions object passed to New
' supplies the session, request builder and country, while the shared status form shows progress
' and carries the cancel request that ParseReportRet copies into IsCanceled.
Imports QBFC13Lib
Imports VistaDB.Provider

Public Class QBPayroll
    Implements IDisposable

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The check has no body, so a call only sets the flag; the session, QBFunctions and status
        ' form referenced here are not released by this class.
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Read once in New from QBFunctions.QBConnection; RefreshPayrollData sends through this copy,
    ''' while GetPayrollItems reads QBConnection again at call time.
    ''' </summary>
    Private mQBSession As QBSessionManager
    Private mQBFunctions As QBFunctions
    ''' <summary>
    ''' Set to True by ParseReportRet when the status form reports a cancel; nothing in this class
    ''' resets it except setIsCanceled, so a caller reusing the object must clear it.
    ''' </summary>
    Private IsCanceled As Boolean = False
    ''' <summary>
    ''' Shared with the caller: ParseReportRet drives its progress bar and labels and polls its
    ''' cancel flag after every report row.
    ''' </summary>
    Private mMultistepStatus As frmMultiStepStatus

    Public Sub setIsCanceled(ByVal c As Boolean)
        IsCanceled = c
    End Sub

    Public Function getIsCanceled() As Boolean
        Return IsCanceled
    End Function

    ''' <summary>
    ''' The ByRef arguments are only read; the session is captured here, so later changes to
    ''' lQBFunctions.QBConnection don't reach RefreshPayrollData.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)

        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions
        mMultistepStatus = lMultistepStatus

    End Sub

    ''' <summary>
    ''' Status codes 0 and 1 both leave without touching any table, because all database work sits
    ''' in the Else branch; other codes throw to the caller.
    ''' </summary>
    Public Sub GetPayrollItems()

        '*****************************************************
        'This proc updates the master PayrollitemList that will be used throughout the program. 
        '*******************************************************

        Dim oPayrollItemNonWageRetList As IPayrollItemNonWageRetList = Nothing
        Dim oPayrollItemNonWageRet As IPayrollItemNonWageRet = Nothing
        Dim lRequestMsgSet As IMsgSetRequest
        Dim lResponseMsgSet As IMsgSetResponse

        ' Same request settings as RefreshPayrollData; only one query is appended, so the response
        ' holds one entry.
        lRequestMsgSet = mQBFunctions.SetRequestObject(True, 13, 0)
        lRequestMsgSet.AppendPayrollItemNonWageQueryRq()
        lResponseMsgSet = mQBFunctions.QBConnection.DoRequests(lRequestMsgSet)
        Dim res As IResponse = Nothing
        ' res is read in both branches: its status fields when the check fails, its Type and
        ' Detail when it passes.
        If Not QBFunctions.CheckQBResponseForErrors(lResponseMsgSet, mQBFunctions.MyQuickBooksCountry, res) Then

            'Error(s) with what was returned by Quickbooks
            Dim mStatusCode = res.StatusCode
            ' The Replace swaps each pair of double-quote characters in the message for the text
            ' <empty> so a blank value stays visible in the thrown message.
            Dim mStatusMessage = res.StatusMessage
            Dim mStatusSeverity As String = res.StatusSeverity
            Select Case mStatusCode

                Case 3262
                    'Subscriber info needed to run this report is missing. 
                    Throw New System.Exception("Error getting payroll information. Check to make sure this file is subscribed to QuickBooks Payroll service.:" & vbNewLine & vbNewLine & _
                            "StatusCode: " & mStatusCode & vbNewLine & vbNewLine & "StatusMessage: " & mStatusMessage.Replace("""""", "<empty>") & vbNewLine & vbNewLine & "StatusSeverity: " & mStatusSeverity)

                ' Codes 1 and 0 fall out of the Select and end the method, leaving both tables as
                ' they were.
                Case 1
                    'No records available 
                Case 0
                    'success
                Case Else
                    'This needs to return to the main calling routine
                    Throw New System.Exception("Err in UpdateListofVendors: QuickBooks has returned the following important error:" & vbNewLine & vbNewLine & _
                            "StatusCode: " & mStatusCode & vbNewLine & vbNewLine & "StatusMessage: " & mStatusMessage.Replace("""""", "<empty>") & vbNewLine & vbNewLine & "StatusSeverity: " & mStatusSeverity)

            End Select
        Else

            ' Any failure in this block is logged and rethrown unchanged, so the caller decides
            ' whether to stop.
            Try

                ' Emptied before the type check, so an unexpected response type still leaves this
                ' table empty when updateTmpTblPayrollItemsNonWage runs.
                Call modDBFunctions.ExecuteSqlinTempDB("Delete from tblPayrollItemsNonWage", "default")

                If res.Type.GetValue() = ENResponseType.rtPayrollItemNonWageQueryRs Then

                    oPayrollItemNonWageRetList = res.Detail
                    ' A Nothing list throws here; the Catch below logs it and rethrows it to the
                    ' caller.
                    If (oPayrollItemNonWageRetList Is Nothing) Then
                        Throw New ApplicationException("No payroll items")
                    End If

                    'Go through all the returned payroll item objects and add the pertinent information
                    For currentRecord As Integer = 0 To oPayrollItemNonWageRetList.Count - 1
                        ' Zero-based: a list of Count 3 reads indexes 0, 1 and 2, and Count 0 runs
                        ' no iteration.
                        oPayrollItemNonWageRet = oPayrollItemNonWageRetList.GetAt(currentRecord)

                        If Not oPayrollItemNonWageRet Is Nothing Then
                            ' Each item opens its own warehouse connection and replaces its
                            ' earlier row, so one bad item stops the loop with earlier items
                            ' already written.
                            Call UpdatePayrollItemNonWageRecord(oPayrollItemNonWageRet)
                        End If
                    Next

                End If

                ' Runs only after every item was written without an exception.
                Call modDBFunctions.updateTmpTblPayrollItemsNonWage()
            Catch ex As Exception

                Call modStandardFunctions.writeOutToLog(ex)
                ' A bare Throw keeps the original exception and stack trace.
                Throw

            End Try

        End If

    End Sub


    ''' <summary>
    ''' Both dates go through Convert.ToDateTime, so they must be parseable; the empty defaults
    ''' raise a FormatException. Every exception here, including the one thrown for an unknown
    ''' status code, is logged by the outer Catch rather than passed to the caller.
    ''' </summary>
    Public Sub RefreshPayrollData(Optional ByVal strStartDate As String = "", Optional ByVal strEndDate As String = "")

        '*********************************************
        'Get data and populate the 
        'A Payroll Detail Report lists every payroll item transaction.
        '*********************************************
        Try
            'Clean up the table first.
            Dim conn As New VistaDBConnection(My.Settings.dsTmpFile)
            Dim comm As VistaDBCommand = Nothing

            ' The Finally disposes the command and closes the connection even when the delete
            ' fails; in that case the outer Catch logs it and no report is requested.
            Try
                'Clean up the table(s) first in case any partial runs occured previously.
                conn.Open()
                comm = New VistaDBCommand("delete from tblCurrentPayrollData", conn)
                comm.ExecuteNonQuery()
            Finally
                If comm IsNot Nothing Then comm.Dispose()
                conn.Close()
            End Try

            ' Same request settings as GetPayrollItems; the report query is the only request in
            ' the set.
            Dim mMsgRequest As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)
            Dim ioPayroll As IPayrollDetailReportQuery = mMsgRequest.AppendPayrollDetailReportQueryRq()

            'Set field value for ReportPeriod ~ Date
            'Note: Ignore  for all other values of ENPayrollDetailReportType
            ioPayroll.PayrollDetailReportType.SetValue(ENPayrollDetailReportType.pdrtPayrollItemDetail)
            ioPayroll.ReportDetailLevelFilter.SetValue(ENReportDetailLevelFilter.rdlfAll)
            ' Parsing uses the current culture, so the date text must match the machine's date
            ' format.
            ioPayroll.ORReportPeriod.ReportPeriod.FromReportDate.SetValue(Convert.ToDateTime(strStartDate))
            ioPayroll.ORReportPeriod.ReportPeriod.ToReportDate.SetValue(Convert.ToDateTime(strEndDate))
            ioPayroll.ReportDetailLevelFilter.SetValue(ENReportDetailLevelFilter.rdlfAll)

            ' ParseReportRet handles column IDs 2 through 7 with the meanings given there; any
            ' other column ID is skipped.
            ioPayroll.IncludeColumnList.Add(ENIncludeColumn.icDate)
            ioPayroll.IncludeColumnList.Add(ENIncludeColumn.icSourceName)
            ioPayroll.IncludeColumnList.Add(ENIncludeColumn.icPayrollItem)
            ioPayroll.IncludeColumnList.Add(ENIncludeColumn.icAmount)
            ioPayroll.IncludeColumnList.Add(ENIncludeColumn.icNameAccountNumber)
            ioPayroll.IncludeColumnList.Add(ENIncludeColumn.icTxnType)

            Dim resp As IMsgSetResponse = mQBSession.DoRequests(mMsgRequest)
            Dim res As IResponse = Nothing
            If Not QBFunctions.CheckQBResponseForErrors(resp, mQBFunctions.MyQuickBooksCountry, res) Then

                'Error(s) with what was returned by Quickbooks
                Dim mStatusCode = res.StatusCode
                Dim mStatusMessage = res.StatusMessage
                Dim mStatusSeverity As String = res.StatusSeverity
                ' Code 1 marks the step complete and returns; the table stays empty because it was
                ' cleared above, and IsCanceled is unchanged.
                Select Case mStatusCode
                    Case 1
                        'No records available
                        mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
                        Exit Sub
                    ' Permission failure: a dialog explains the QuickBooks setting, then the
                    ' method returns normally, so the caller cannot tell this apart from a run
                    ' with no data.
                    Case 3261
                        'Application isn't allowed access to payroll information in Quickbooks
                        Dim er = New ErrorMessage
                        er.imgErrortype.Image = My.Resources.imgWarning
                        er.txtErrorMessage.Text = "The Reason for this message is that you have not given our application the permissions required within Quickbooks to access personal data. " & vbNewLine & vbNewLine & _
                            "Go into Quickbooks, Edit\Preferences\Intergrated Application\Company Preferences - Select PC Desktop - Properties\Access Rights and make sure to check : Allow this application to access Social Security Numbers and other personal data"
                        er.Label2.Text = "Please do the following to continue..."
                        ' ShowDialog blocks until the user closes the form, and a form shown that
                        ' way is not disposed on close, hence the explicit Dispose.
                        er.ShowDialog()
                        er.Dispose()
                        Exit Sub
                    Case 0
                        'Success
                    Case Else
                        'This needs to return to the main calling routine
                        Throw New System.Exception("Err in RefreshPayroll: QuickBooks has returned the following important error:" & vbNewLine & vbNewLine &
                                "StatusCode: " & mStatusCode & vbNewLine & vbNewLine & "StatusMessage: " &
                                mStatusMessage.Replace("""""", "<empty>") & vbNewLine & vbNewLine & "StatusSeverity: " & mStatusSeverity)

                End Select
            Else
                Try
                    ' For a report query the response detail is the report object itself.
                    Dim oPayrollReportRet As IReportRet = res.Detail

                    'Re-parse XML and specifically extract payroll data
                    ParseReportRet(oPayrollReportRet)

                    ' ParseReportRet has already stopped when the user cancelled; this only ends
                    ' the method early.
                    If getIsCanceled() Then Exit Sub

                Catch ex As Exception
                    ' An error from ParseReportRet is logged and swallowed; rows inserted before
                    ' the failure remain in tblCurrentPayrollData.
                    Call modStandardFunctions.writeOutToLog(ex, True, "Error refreshing transactions from QuickBooks")
                End Try

            End If

        Catch ex As Exception
            Call modStandardFunctions.writeOutToLog(ex, True, "Error refreshing transactions from QuickBooks")
        End Try

    End Sub

    Private Sub ParseReportRet(ByVal reportRet As IReportRet)

        '************************************************************
        'Make sure there are transactions to process
        '************************************************************
        If reportRet.ReportData Is Nothing Then
            ' No report data: the user is told and the method returns, leaving
            ' tblCurrentPayrollData empty after the earlier delete.
            MsgBox("No Payroll information reported for selected time period", vbInformation)
            Exit Sub
        End If

        Dim conn As VistaDB.Provider.VistaDBConnection = Nothing
        Try
            Dim SqlCommandInsert As String = ""
            Dim SqlCommandInsertValues As String = ""

            ' One connection serves every insert in the loop.
            conn = New VistaDB.Provider.VistaDBConnection(My.Settings.dsTmpFile)

            'Open a connection to the database. 
            conn.Open()

            mMultistepStatus.MyProgressBar.Minimum = 0
            ' Zero-based range: 10 rows give Maximum 9 and a label of 9, and the row counter ends
            ' at 9, showing 9 of 9; Math.Max keeps Maximum at 0 when there are no rows.
            mMultistepStatus.MyProgressBar.Maximum = Math.Max(0, reportRet.ReportData.ORReportDataList.Count - 1)
            mMultistepStatus.lblMaximumRecord.Text = reportRet.ReportData.ORReportDataList.Count - 1
            mMultistepStatus.MyProgressBar.Value = 0
            mMultistepStatus.MyProgressBar.Step = 1

            mMultistepStatus.lblDataType.Text = "Extracting QB Payroll data"
            mMultistepStatus.lblMaximumRecord.Visible = True
            mMultistepStatus.lblOF.Visible = True
            mMultistepStatus.CurrentRecordNumber.Visible = True

            'Parse data now to pick off the important data. 
            For lRowID As Long = 0 To reportRet.ReportData.ORReportDataList.Count - 1

                ' Rows without a DataRow or a column list insert nothing but still advance the
                ' progress bar and the cancel check.
                Dim collections As IORReportData = reportRet.ReportData.ORReportDataList.GetAt(lRowID)

                'Build the insert command into the table
                SqlCommandInsert = "Insert into tblCurrentPayrollData("
                SqlCommandInsertValues = ") values ("

                'Parse all the detail collections of the payroll item now. 
                If collections.DataRow IsNot Nothing AndAlso collections.DataRow.ColDataList IsNot Nothing Then

                    ' A fresh command per row, so parameters from one row never reach the next
                    ' insert.
                    Dim mCommand As New VistaDBCommand
                    Dim colCount As Integer

                    For colCount = 0 To collections.DataRow.ColDataList.Count - 1
                        Dim colData As IColData = collections.DataRow.ColDataList.GetAt(colCount)

                        ' Column order decides the order of the column and value lists; an
                        ' unmatched column ID adds nothing.
                        Select Case colData.colID.GetValue()

                            Case 2 'Date
                                SqlCommandInsert &= "PayDate,"
                                SqlCommandInsertValues &= "@PayDate,"
                                ' A column with no value gives an empty string, which CDate cannot
                                ' convert; the exception ends the whole parse through the Catch
                                ' below.
                                mCommand.Parameters.AddWithValue("@PayDate", CDate(fnReturnColumnData(colData)))

                            Case 3 'Source name
                                SqlCommandInsert &= "EmployeeName,"
                                SqlCommandInsertValues &= "@EmployeeName,"
                                mCommand.Parameters.AddWithValue("@EmployeeName", fnReturnColumnData(colData))

                            Case 4 'Payroll item
                                SqlCommandInsert &= "PayrollItem,"
                                SqlCommandInsertValues &= "@PayrollItem,"
                                mCommand.Parameters.AddWithValue("@PayrollItem", RemoveIC(fnReturnColumnData(colData)))

                            Case 5 'Amount
                                SqlCommandInsert &= "Amount,"
                                SqlCommandInsertValues &= "@Amount,"
                                ' Converted with the current culture; an empty value raises a
                                ' FormatException the same way as the date.
                                mCommand.Parameters.AddWithValue("@Amount", Convert.ToDecimal(fnReturnColumnData(colData)))

                            Case 6 'Account number
                                SqlCommandInsert &= "AccountNumber,"
                                SqlCommandInsertValues &= "@AccountNumber,"
                                mCommand.Parameters.AddWithValue("@AccountNumber", RemoveIC(fnReturnColumnData(colData)))

                            Case 7 'Transaction type
                                SqlCommandInsert &= "TransactionType,"
                                SqlCommandInsertValues &= "@TransactionType,"
                                mCommand.Parameters.AddWithValue("@TransactionType", RemoveIC(fnReturnColumnData(colData)))

                        End Select
                    Next

                    'Remove the extra comma generated in the loop above
                    SqlCommandInsert = Left(SqlCommandInsert, Len(SqlCommandInsert) - 1)
                    ' Drops the trailing comma from each list: with Date and Amount matched, the
                    ' statement becomes Insert into tblCurrentPayrollData(PayDate,Amount) values
                    ' (@PayDate,@Amount).
                    SqlCommandInsertValues = Left(SqlCommandInsertValues, Len(SqlCommandInsertValues) - 1) & ")"

                    'Connect to DB
                    SqlCommandInsert &= SqlCommandInsertValues

                    mCommand.Connection = conn
                    mCommand.CommandText = SqlCommandInsert
                    ' Each row commits on its own, with no transaction, so a later failure or
                    ' cancel keeps the rows already inserted.
                    mCommand.ExecuteNonQuery()
                End If

                ' Runs for every report row, inserted or not, so the bar tracks rows read.
                mMultistepStatus.MyProgressBar.PerformStep()
                mMultistepStatus.CurrentRecordNumber.Text = lRowID
                mMultistepStatus.Refresh()
                ' Lets the status form process clicks, such as its cancel button, while this loop
                ' holds the UI thread.
                Application.DoEvents()

                ' A cancel takes effect after the current row is stored; the Finally still closes
                ' the connection.
                If mMultistepStatus.getIsCanceled() Then
                    Call setIsCanceled(True)
                    Exit Sub
                End If

            Next

            conn.Close()

        Catch ex As Exception
            Call modStandardFunctions.writeOutToLog(ex)
            ' Wrapped with the full text of the original; RefreshPayrollData catches this and logs
            ' it without rethrowing.
            Throw New ApplicationException("Err in ParseReportRet: " & vbNewLine & ex.ToString)
        Finally
            If conn IsNot Nothing Then conn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Replaces one item's warehouse row: it deletes by ListId and active file GUID, then inserts.
    ''' Running it twice for the same item leaves one row. It opens and closes its own connection on
    ''' every call.
    ''' </summary>
    Public Sub UpdatePayrollItemNonWageRecord(ByVal objPayrollItemRet As IPayrollItemNonWageRet)

        '**********************************************
        'Update at master table of payrollitems 
        'dtmCreationDate in mod standard functions
        '**********************************************

        Dim SqlCommandInsert As String = ""
        Dim SqlCommandInsertValues As String = ""
        Dim strGuid As String = ""
        Dim strTimeStamp As String = Now.ToString
        Dim objConnection As New VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim objCmd As New VistaDBCommand

        Try

            objConnection.Open()
            objCmd.Connection = objConnection

            ' The GUID scopes rows to the active company file, so the same ListId from another
            ' file is neither deleted nor overwritten.
            strGuid = getActiveGuid()
            ' These two parameters stay on the command and are reused by the insert below, whose
            ' values list names @ListId and @ActiveFileGUID.
            objCmd.Parameters.AddWithValue("@ListId", objPayrollItemRet.ListID.GetValue.ToString)
            objCmd.Parameters.AddWithValue("@ActiveFileGUID", strGuid)
            objCmd.CommandText = "Delete from tblPayrollItemsNonWage where [ListId] = @ListId and ActiveFileGUID = @ActiveFileGUID"
            objCmd.ExecuteNonQuery()

            'Build the insert command into the table

            SqlCommandInsert = "Insert into tblPayrollItemsNonWage ([ListId],[ActiveFileGUID],[TimeCreated],[TimeModified], [EditSequence],[IsActive]"
            SqlCommandInsertValues = ") values (@ListId,@ActiveFileGUID,@TimeCreated,@TimeModified,@EditSequence,@IsActive"
            ' These four fields are read without a Nothing check, so a response missing any of
            ' them fails this item through the general Catch.
            objCmd.Parameters.AddWithValue("@TimeCreated", objPayrollItemRet.TimeCreated.GetValue.ToString)
            objCmd.Parameters.AddWithValue("@TimeModified", objPayrollItemRet.TimeModified.GetValue.ToString)
            objCmd.Parameters.AddWithValue("@EditSequence", objPayrollItemRet.EditSequence.GetValue.ToString)
            objCmd.Parameters.AddWithValue("@IsActive", objPayrollItemRet.IsActive.GetValue.ToString)

            ' Optional fields extend both lists only when present; with Name and NonWageType
            ' present, the insert gains ,[Name],[NonWageType] and ,@Name,@NonWageType.
            If objPayrollItemRet.Name IsNot Nothing Then
                SqlCommandInsert &= ",[Name]"
                SqlCommandInsertValues &= ",@Name"
                objCmd.Parameters.AddWithValue("@Name", objPayrollItemRet.Name.GetValue.ToString)
            End If

            If objPayrollItemRet.NonWageType IsNot Nothing Then
                SqlCommandInsert &= ",[NonWageType]"
                SqlCommandInsertValues &= ",@NonWageType"
                objCmd.Parameters.AddWithValue("@NonWageType", objPayrollItemRet.NonWageType.GetValue.ToString)
            End If

            'Expense Account
            If objPayrollItemRet.ExpenseAccountRef IsNot Nothing Then

                If objPayrollItemRet.ExpenseAccountRef.ListID IsNot Nothing Then
                    SqlCommandInsert &= ",[ExpenseAccountRefListId]"
                    SqlCommandInsertValues &= ",@ExpenseAccountRefListId"
                    objCmd.Parameters.AddWithValue("@ExpenseAccountRefListId", objPayrollItemRet.ExpenseAccountRef.ListID.GetValue.ToString)
                End If

                If objPayrollItemRet.ExpenseAccountRef.FullName IsNot Nothing Then
                    SqlCommandInsert &= ",[ExpenseAccountRefFullName]"
                    SqlCommandInsertValues &= ",@ExpenseAccountRefFullName"
                    objCmd.Parameters.AddWithValue("@ExpenseAccountRefFullName", objPayrollItemRet.ExpenseAccountRef.FullName.GetValue.ToString)
                End If

            End If

            'Liability Account name
            If objPayrollItemRet.LiabilityAccountRef IsNot Nothing Then

                If objPayrollItemRet.LiabilityAccountRef.ListID IsNot Nothing Then
                    SqlCommandInsert &= ",[LiabilityAccountRefListId]"
                    SqlCommandInsertValues &= ",@LiabilityAccountRefListId"
                    objCmd.Parameters.AddWithValue("@LiabilityAccountRefListId", objPayrollItemRet.LiabilityAccountRef.ListID.GetValue.ToString)
                End If

                If objPayrollItemRet.LiabilityAccountRef.FullName IsNot Nothing Then
                    SqlCommandInsert &= ",[LiabilityAccountRefFullName]"
                    SqlCommandInsertValues &= ",@LiabilityAccountRefFullName"
                    objCmd.Parameters.AddWithValue("@LiabilityAccountRefFullName", objPayrollItemRet.LiabilityAccountRef.FullName.GetValue.ToString)
                End If
            End If

            'finally add the command string with the actual values together for one complete sql statement
            SqlCommandInsert = SqlCommandInsert & SqlCommandInsertValues & ")"

            'Connect to DB
            objCmd.CommandText = SqlCommandInsert
            objCmd.ExecuteNonQuery()

        Catch ex As ApplicationException
            ' ApplicationException passes through unchanged; other exceptions are logged and
            ' wrapped with message, stack trace and the original as inner exception.
            Throw
        Catch ex As Exception
            Call modStandardFunctions.writeOutToLog(ex)
            Throw New ApplicationException("Err in UpdatePayrollItemNonWageRecord: The update UpdatePayrollItemNonWageRecord program failed so the Item List may be out of sync!" & vbNewLine & ex.Message & vbNewLine & ex.StackTrace, ex)
        Finally
            ' Runs on success and failure, so every call releases its own connection.
            objConnection.Close()
        End Try


    End Sub

    ''' <summary>
    ''' Returns the column's value as text, or an empty string when the column carries no value;
    ''' callers convert the text to dates or decimals themselves.
    ''' </summary>
    Public Function fnReturnColumnData(ByVal objData As IColData) As String

        'Use to test the value to see if it exists.
        If objData.value IsNot Nothing Then
            fnReturnColumnData = objData.value.GetValue.ToString
        Else
            fnReturnColumnData = ""
        End If

    End Function

End Class
