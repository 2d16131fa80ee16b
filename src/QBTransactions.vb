Imports QBFC13Lib
Imports EO.WebBrowser
Imports VistaDB
Imports VistaDB.Provider
Imports VistaDB.Diagnostic
Imports VB = Microsoft.VisualBasic

Public Class QBTransactions
    Implements IDisposable

    Private disposedValue As Boolean
    Private mQBSession As QBSessionManager ' to make this thread safe we create it locally
    Private mQBFunctions As QBFunctions
    Private IsCanceled As Boolean = False ' for cancel operations. For example if processing a lot of records, user can cancel
    Private mMultistepStatus As frmMultiStepStatus


    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Sub setIsCanceled(c As Boolean)
        IsCanceled = c
    End Sub

    ''' <summary>
    ''' A cancel ends RefreshTransactionData without an exception, so callers check this after it
    ''' returns to tell a cancel from a completed import.
    ''' </summary>
    Public Function getIsCanceled() As Boolean
        getIsCanceled = IsCanceled
    End Function


    ' we pass a pointer to QBFunctions here just so we can check if we are still connected
    Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)
        mQBSession = lQBFunctions.QBConnection ' QBSession
        mQBFunctions = lQBFunctions
        mMultistepStatus = lMultistepStatus

    End Sub

    ''' <summary>
    ''' The TransactionQueryRq aggregates and returns a list of transaction records in a company. The list consists of transaction records from all transaction types and Some list transactions.
    ''' D not expect to receive transfers in the TransactionQueryRq response. Likewise, any deposit that you receive in the TransactionQueryRq response is part of another transaction such as a sales receipt or payment receipt.
    ''' For details of fields returned by this request, see this topic .
    ''' For a description of supported namefilters for this request, see this topic .
    ''' For a description of supported modified date range filters for this request, see this topic .
    ''' </summary>
    ''' <param name="strStartDate"></param>
    ''' <param name="strEndDate"></param>
    ''' <remarks></remarks>
    Public Sub RefreshTransactionData(Optional ByVal strStartDate As String = "", Optional ByVal strEndDate As String = "")

        ' start the query
        Dim requestMsgSet As QBFC13Lib.IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)
        Dim transactionQuery As ITransactionQuery = requestMsgSet.AppendTransactionQueryRq

        'Set the FromTxnDate & ToTxnDate to get transactions within the date range
        If strStartDate <> "" OrElse strEndDate <> "" Then
            With transactionQuery.ORTransactionQuery.TransactionFilter.TransactionDateRangeFilter.ORTransactionDateRangeFilter.TxnDateRange
                ' Any date given must parse with Convert.ToDateTime under the current culture. An
                ' empty string leaves that end of the range open.
                If strStartDate <> "" Then .FromTxnDate.SetValue(Convert.ToDateTime(strStartDate))
                If strEndDate <> "" Then .ToTxnDate.SetValue(Convert.ToDateTime(strEndDate))
            End With
        End If

        'Include Line Items
        transactionQuery.ORTransactionQuery.TransactionFilter.TransactionDetailLevelFilter.SetValue(QBFC13Lib.ENTransactionDetailLevelFilter.tdlfAll)

        'Perform request
        Dim responseMsgSet As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(requestMsgSet)

        'Interpret the Response Message and store it
        Dim oResponse As IResponse = Nothing
        ' oResponse is filled in by the check and is read below only on this failure path.
        If QBFunctions.CheckQBResponseForErrors(responseMsgSet, mQBFunctions.MyQuickBooksCountry, oResponse) = False Then
            'Try to display the response message
            Dim nStatusCode As Integer = oResponse.StatusCode
            Dim sStatusMessage As String = oResponse.StatusMessage
            Dim sStatusSeverity As String = oResponse.StatusSeverity

            'status code = 1 doesn't trigger this - it just exits the error trapping function with false and throws us to the code below
            If nStatusCode <> 1 AndAlso nStatusCode <> 0 Then
                Throw New Exception("Err in UpdateListofVendors: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & "StatusCode: " & nStatusCode & vbCrLf & vbCrLf & "StatusMessage: " & sStatusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & "StatusSeverity: " & sStatusSeverity)
            ElseIf nStatusCode = 1 Then
                'No matching records, so clear the TransactionData table
                modDBFunctions.ExecuteSqlinTempDB("Delete from tblTransactions", "default")
            End If
        Else
            'Parse the response into the classes
            Try
                'Clear the TransactionData table
                modDBFunctions.ExecuteSqlinTempDB("Delete from tblTransactions", "default")

                ParseTransactionQueryRs(responseMsgSet)
            Catch ex As Exception
                writeOutToLog(ex)
                Throw
            End Try
        End If

    End Sub

    Private Sub ParseTransactionQueryRs(ByVal responseMsgSet As IMsgSetResponse)

        Dim responseList = responseMsgSet.ResponseList
        Dim count As Integer = responseList.Count
        'if we were able to send a good response to QuickBooks, this statement will work. Otherwise there must have been and error somewhere, and its logged as a application error
        For i As Integer = 0 To responseList.Count - 1
            'Display the response status code
            Dim oResponse As IResponse = responseList.GetAt(i)


            If oResponse.Detail IsNot Nothing Then

                oResponse.Type.GetValue()
                ' Only responses of this type are parsed. Any other response with a Detail is
                ' passed over without an error.
                If oResponse.Type.GetValue = 1377 Then

                    ' The Data type is corrent, so parse the data
                    ' Goes goes through the list of the data object
                    ' Expected to have one or more transaction record
                    Dim data As ITransactionRetList = oResponse.Detail
                    Dim iCount As Integer = 0

                    'holds the transaction currently being processed
                    Dim objTransactionRet As ITransactionRet

                    Dim dummystatus As New frmStatus

                    Try

                        'This procedure extracts transaction data
                        With mMultistepStatus
                            .MyProgressBar.Minimum = 0
                            .CurrentRecordNumber.Text = 0
                            ' Maximum and the label are zero-based like CurrentRecordNumber. With
                            ' 50 records both show 49, and PerformStep stops at Maximum.
                            .MyProgressBar.Maximum = data.Count - 1
                            .lblMaximumRecord.Text = data.Count - 1
                            .MyProgressBar.Value = 0
                            .MyProgressBar.Step = 1
                            .lblDataType.Text = "Extracting QB Transactions..."
                            .Refresh()
                        End With

                        For iCount = 0 To data.Count - 1
                            objTransactionRet = data.GetAt(iCount)

                            If Not objTransactionRet Is Nothing Then
                                Call UpdateTransactionRecord(objTransactionRet)
                            End If
                            'set the record number
                            mMultistepStatus.MyProgressBar.PerformStep()
                            mMultistepStatus.CurrentRecordNumber.Text = iCount
                            mMultistepStatus.Refresh()

                            ' The cancel check below only sees a click on the status window if
                            ' pending window messages are pumped here.
                            Application.DoEvents()

                            ' if user clicks cancel, go back to main form
                            If mMultistepStatus.getIsCanceled = True Then
                                setIsCanceled(True)
                                ' A cancel returns normally and leaves the rows already inserted
                                ' in tblTransactions. Any later responses in the list are not
                                ' processed.
                                Exit Sub
                            End If
                            objTransactionRet = Nothing
                        Next
                    Catch ex As ApplicationException
                        writeOutToLog(ex, True)
                        Throw
                    Catch ex As Exception
                        writeOutToLog(ex)
                        My.Application.Log.WriteEntry(ex.Message & vbCrLf & ex.StackTrace, TraceEventType.Error)
                        Throw
                    Finally
                        dummystatus.Close()
                        dummystatus.Dispose()
                    End Try
                End If
            Else
                ' A response with no Detail stops the whole loop, so later responses in the list
                ' are never read.
                Throw New ApplicationException("No data available in the Transaction Table")
            End If
        Next
    End Sub

    Public Sub UpdateTransactionRecord(ByVal objTransactionRet As ITransactionRet)
        'Values are passed to the SQL statement below as parameters
        Dim q As String = ""
        Dim v As String = ""
        Dim strGUID As String = ""

        ' Each record opens and closes its own connection to the temporary database file. The
        ' Finally block below closes it on every path, including the early exit.
        Dim dbsqlconn As New VistaDB.Provider.VistaDBConnection(My.Settings.dsTmpFile)
        Dim dbSQLCommand As New VistaDBCommand()
        Dim strCurrentDate As String = Now.ToString


        Try
            dbsqlconn.Open()
            dbSQLCommand.Connection = dbsqlconn

            ' Every row is stamped with the active file GUID so that rows can be tied to the
            ' company file they came from.
            strGUID = getActiveGuid()

            ' if an account was not returned from QB, the user lacks the privileges for it,
            ' so we don't list that transaction either.
            If objTransactionRet.AccountRef Is Nothing Then
                Exit Sub
            End If

            ' The column list in q and the placeholder list in v are built in step. Any new field
            ' must add its column and its parameter together and in the same order.
            q = "Insert into tblTransactions ([TxnId],[ActiveFileGUID]"
            dbSQLCommand.Parameters.AddWithValue("@p0", objTransactionRet.TxnID.GetValue.ToString)
            dbSQLCommand.Parameters.AddWithValue("@p1", strGUID)
            v = ") values (@p0,@p1"

            If objTransactionRet.TimeCreated IsNot Nothing Then
                q = q & ",[TimeCreated]"
                ' Values are passed as strings, so dates and amounts take the current culture's
                ' ToString format before the database converts them.
                v = fAppendParameter(dbSQLCommand, v, objTransactionRet.TimeCreated.GetValue.ToString)
            End If

            If objTransactionRet.TimeModified IsNot Nothing Then
                q = q & ",[TimeModified]"
                v = fAppendParameter(dbSQLCommand, v, objTransactionRet.TimeModified.GetValue.ToString)
            End If
            If objTransactionRet.TxnType IsNot Nothing Then
                q = q & ",[TxnType]"
                v = fAppendParameter(dbSQLCommand, v, objTransactionRet.TxnType.GetValue.ToString) '64 char
            End If
            If objTransactionRet.TxnLineID IsNot Nothing Then
                q = q & ",[TxnLineID]"
                v = fAppendParameter(dbSQLCommand, v, objTransactionRet.TxnLineID.GetValue.ToString) '64 char
            End If
            If objTransactionRet.EntityRef IsNot Nothing Then
                If objTransactionRet.EntityRef.ListID IsNot Nothing Then
                    q = q & ",[EntityRefId]"
                    v = fAppendParameter(dbSQLCommand, v, objTransactionRet.EntityRef.ListID.GetValue.ToString) '64 char
                End If
                If objTransactionRet.EntityRef.FullName IsNot Nothing Then
                    q = q & ",[EntityRefName]"
                    v = fAppendParameter(dbSQLCommand, v, objTransactionRet.EntityRef.FullName.GetValue.ToString) '64 char
                End If

            End If
            If objTransactionRet.AccountRef IsNot Nothing Then
                If objTransactionRet.AccountRef.ListID IsNot Nothing Then
                    q = q & ",[AccountRefId]"
                    v = fAppendParameter(dbSQLCommand, v, objTransactionRet.AccountRef.ListID.GetValue.ToString) '64 char
                End If
                If objTransactionRet.AccountRef.FullName IsNot Nothing Then
                    q = q & ",[AccountRefName]"
                    v = fAppendParameter(dbSQLCommand, v, objTransactionRet.AccountRef.FullName.GetValue.ToString) '64 char
                End If
            End If
            If objTransactionRet.TxnDate IsNot Nothing Then
                q = q & ",[TxnDate]"
                v = fAppendParameter(dbSQLCommand, v, objTransactionRet.TxnDate.GetValue.ToString)
            End If
            If objTransactionRet.RefNumber IsNot Nothing Then
                q = q & ",[RefNumber]"
                v = fAppendParameter(dbSQLCommand, v, objTransactionRet.RefNumber.GetValue.ToString) '16 char
            End If
            If objTransactionRet.Amount IsNot Nothing Then
                q = q & ",[Amount]"
                v = fAppendParameter(dbSQLCommand, v, objTransactionRet.Amount.GetValue.ToString)
            End If
            If objTransactionRet.CurrencyRef IsNot Nothing Then
                If objTransactionRet.CurrencyRef.ListID IsNot Nothing Then
                    q = q & ",[CurrencyRefId]"
                    v = fAppendParameter(dbSQLCommand, v, objTransactionRet.CurrencyRef.ListID.GetValue.ToString) '64 char
                End If
                If objTransactionRet.CurrencyRef.FullName IsNot Nothing Then
                    q = q & ",[CurrencyRefName]"
                    v = fAppendParameter(dbSQLCommand, v, objTransactionRet.CurrencyRef.FullName.GetValue.ToString) '64 char
                End If
            End If
            If objTransactionRet.ExchangeRate IsNot Nothing Then
                q = q & ",[ExchangeRate]"
                v = fAppendParameter(dbSQLCommand, v, objTransactionRet.ExchangeRate.GetValue.ToString)
            End If
            If objTransactionRet.AmountInHomeCurrency IsNot Nothing Then
                q = q & ",[AmountInHomeCurrency]"
                v = fAppendParameter(dbSQLCommand, v, objTransactionRet.AmountInHomeCurrency.GetValue.ToString)
            End If
            If objTransactionRet.Memo IsNot Nothing Then
                q = q & ",[Memo]"
                ' Only the first 4000 characters of the memo are stored. Shorter memos pass
                ' through whole.
                v = fAppendParameter(dbSQLCommand, v, Mid(objTransactionRet.Memo.GetValue.ToString, 1, 4000)) '4095 char
            End If


            'combine the field names and the values into the insert SQL statement
            q = q & v & ")"

            Try

                dbSQLCommand.CommandText = q
                dbSQLCommand.ExecuteNonQuery()


            Catch vdbexception As VistaDBException
                ' Error 250 is handled as a duplicate TxnId. It is logged with its own message and
                ' raised as an ApplicationException.
                If vdbexception.ErrorId = 250 Then
                    ' duplicate txnid
                    writeOutToLog(vdbexception, True, "Duplicate transaction record detected.")
                    Throw New ApplicationException("Duplicate Vendor detected")
                Else
                    writeOutToLog(vdbexception, False, q & v)
                    Throw New ApplicationException("Err in UpdateVendorRecord: SQL error # " & vdbexception.ErrorId & " Message " & vdbexception.LevelMessage, vdbexception)
                End If
            End Try

        Catch ex As ApplicationException
            Throw
        Catch ex As Exception
            writeOutToLog(ex, False, q & v)
            Throw New ApplicationException("Err in UpdateVendorRecord: The update Vendor program failed so the Vendor List may be out of sync!" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, ex)
        Finally
            dbsqlconn.Close()
        End Try

    End Sub

    Private Shared Function fAppendParameter(ByVal cmd As VistaDBCommand, ByVal v As String, ByVal value As String) As String
        Dim strName As String = "@p" & cmd.Parameters.Count.ToString
        cmd.Parameters.AddWithValue(strName, value)
        Return v & "," & strName
    End Function
End Class
