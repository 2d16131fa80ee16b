' Pulls credit memos from QuickBooks through the QBFC request and response objects and copies each
' one, with its lines, into the tblCreditMemos and tblCreditMemoDetails tables of the VistaDB
' database named by My.Settings.dsTmpFile. UpdateListofCreditMemos builds and sends one credit
' memo query, optionally limited by modification date, then hands the response to
' ParseCreditMemoQueryRq. That method walks each returned memo under a progress form and calls
' UpdateCreditMemoRecords for it. UpdateCreditMemoRecords inserts the header row and then passes
' the same memo and its TxnID to UpdateCreditMemoLineDetails, which inserts one row per line. Both
' insert methods name only the fields that are present, binding values through AddParameter, and
' insert failures reach the caller as ApplicationException.
Imports QBFC13Lib
Imports VistaDB.Provider
Imports VistaDB.Diagnostic
Imports System.IO
Imports VistaDB

Public Class QBCreditMemoManagement
    Implements IDisposable

    ''' <summary>
    ''' Guards Dispose(Boolean); it only records that disposal happened and releases nothing.
    ''' </summary>
    Private disposedValue As Boolean

    ''' <summary>
    ''' The check on disposedValue has an empty body, so every call, first or repeated, just sets
    ''' the flag; neither the QuickBooks session nor any database connection is closed here.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Taken from lQBFunctions.QBConnection when the object is built; the query itself goes through
    ''' mQBFunctions.QBConnection, read again at call time.
    ''' </summary>
    Private mQBSession As QBSessionManager
    Dim mQBFunctions As QBFunctions

    '<<<Start of ReadOnly Data object
    Dim WithEvents dsReadOnlyData As DataSet

    ''' <summary>
    ''' Set to True by ParseCreditMemoQueryRq when the user cancels on the progress form; a cancel
    ''' ends the run without an exception, so getIsCanceled is the only sign that it happened.
    ''' </summary>
    Dim IsCanceled As Boolean = False
    Public Sub setIsCanceled(c As Boolean)
        Me.IsCanceled = c
    End Sub
    Public Function getIsCanceled() As Boolean
        Return Me.IsCanceled
    End Function
    ''' <summary>
    ''' Starts True and changes only through setIsDataOK; no other method in this class reads or
    ''' sets it.
    ''' </summary>
    Dim IsDataOK As Boolean = True
    Public Sub setIsDataOK(d As Boolean)
        Me.IsDataOK = d
    End Sub
    Public Function getIsDataOK() As Boolean
        Return Me.IsDataOK
    End Function

    ''' <summary>
    ''' Keeps both the QBFunctions helper and its current connection; no method here opens a
    ''' session, so the helper's connection must already be usable before UpdateListofCreditMemos is
    ''' called.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions)
        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions

    End Sub
    ''' <summary>
    ''' Sends one credit memo query with line items included and stores every returned memo. An
    ''' empty strModifiedFromdatetime, the default, leaves the filter off, so all credit memos are
    ''' requested; otherwise the string is parsed with DateTime.Parse and only memos modified from
    ''' that time on are asked for. This class only ever inserts rows and never updates them.
    ''' </summary>
    Public Sub UpdateListofCreditMemos(Optional strModifiedFromdatetime As String = "")
        Dim myMsgSet As IMsgSetRequest
        Dim myCmQuery As ICreditMemoQuery

        Dim responseMsgSet As IMsgSetResponse

        Dim response As IResponse

        ' The request object comes from the helper with the arguments 13 and 0; the credit memo
        ' query is the only request appended to it.
        myMsgSet = mQBFunctions.SetRequestObject(True, 13, 0)
        myCmQuery = myMsgSet.AppendCreditMemoQueryRq()

        ' Without line items the returned memos carry no ORCreditMemoLineRetList, and
        ' UpdateCreditMemoLineDetails would then insert no detail rows.
        myCmQuery.IncludeLineItems.SetValue(True)


        If strModifiedFromdatetime <> "" Then
            ' A string that DateTime.Parse cannot read throws here, before the Try below, so that
            ' failure reaches the caller without being logged.
            myCmQuery.ORTxnQuery.TxnFilter.ORDateRangeFilter.ModifiedDateRangeFilter.FromModifiedDate.SetValue(DateTime.Parse(strModifiedFromdatetime), False)
        End If
        responseMsgSet = mQBFunctions.QBConnection.DoRequests(myMsgSet)

        'We need to parse the response
        If Not QBFunctions.CheckQBResponseForErrors(responseMsgSet, mQBFunctions.MyQuickBooksCountry, response) Then
            ' Reached when the helper's check fails: the status values are only copied into locals
            ' and the sub then returns normally, so nothing is written and no exception reaches
            ' the caller.
            Dim StatusCode As Integer = response.StatusCode
            Dim StatusMessage As String = response.StatusMessage
            Dim Severity As String = response.StatusSeverity
            Exit Sub
        End If
        ' Parse and insert errors are logged once more here and rethrown unchanged, including the
        ' ApplicationException raised when a response carries no detail.
        Try
            Call ParseCreditMemoQueryRq(responseMsgSet)

        Catch ex As Exception
            writeOutToLog(ex)
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Walks every response in the set. A response whose Detail is Nothing aborts the whole parse
    ''' with an ApplicationException, so an empty answer is treated as an error rather than as zero
    ''' memos. Only responses whose type value equals 1037 are read as credit memo lists; any other
    ''' response is passed over with nothing written.
    ''' </summary>
    Private Sub ParseCreditMemoQueryRq(ByVal responseMsgSet As IMsgSetResponse)
        Dim responseList As IResponseList
        responseList = responseMsgSet.ResponseList

        Dim responseCount As Integer = responseList.Count
        Dim i As Integer
        For i = 0 To responseList.Count - 1
            Dim response As IResponse
            response = responseList.GetAt(i)


            If Not (response.Detail Is Nothing) Then

                Dim responseType As ENResponseType
                responseType = response.Type.GetValue()
                If response.Type.GetValue() = 1037 Then

                    Dim creditmemoRetList As ICreditMemoRetList
                    creditmemoRetList = response.Detail
                    Dim j As Integer = 0
                    ' A new status form is made for each matching response, and the Finally below
                    ' always closes and disposes it, even on cancel or error.
                    Dim eThemeStatus As New frmStatus
                    With eThemeStatus
                        Try

                            .MyProgressBar.Minimum = 0
                            ' The bar's range is the memo count, so with 3 memos it runs from 0 to
                            ' 3; PerformStep advances by the bar's Step, which this code leaves as
                            ' set on the form.
                            .MyProgressBar.Maximum = creditmemoRetList.Count

                            .lblMaximumRecord.Text = creditmemoRetList.Count
                            .lblDataType.Text = "Loading Credit Memo information"

                            .Show()
                            ' A Nothing entry is skipped but still counts as a step, so the bar
                            ' still ends at its maximum.
                            For j = 0 To creditmemoRetList.Count - 1
                                Dim creditmemoRet As ICreditMemoRet
                                creditmemoRet = creditmemoRetList.GetAt(j)
                                If Not (creditmemoRet Is Nothing) Then
                                    Call UpdateCreditMemoRecords(creditmemoRet)
                                End If

                                .MyProgressBar.PerformStep()
                                ' Shows j, the zero-based index, so with 3 memos the last one
                                ' shows 2 while the maximum label shows 3.
                                .CurrentRecordNumber.Text = j
                                .Refresh()
                                ' DoEvents lets the form repaint and handle its cancel button
                                ' while this loop runs; without it the form's cancel state could
                                ' not change during the run.
                                Application.DoEvents()

                                ' Cancel is checked after the current memo has been inserted, so
                                ' every memo up to and including index j stays in the database.
                                ' Exit Sub leaves the whole parse and skips any later responses,
                                ' while the Finally still closes the form.
                                If .getIsCanceled Then
                                    setIsCanceled(True)
                                    Exit Sub
                                End If
                                creditmemoRet = Nothing
                            Next

                        Catch ex As ApplicationException
                            ' ApplicationException comes from UpdateCreditMemoRecords or its line
                            ' details, which have already logged the cause; it is rethrown
                            ' unchanged.
                            writeOutToLog(ex, True) 'Terminal
                            Throw
                        Catch ex As Exception
                            writeOutToLog(ex)
                            ' Other exceptions, such as failures while reading the QuickBooks
                            ' objects, are also written to the application log before being
                            ' rethrown.
                            My.Application.Log.WriteEntry(ex.Message & vbCrLf & ex.StackTrace, TraceEventType.Error)
                            Throw
                        Finally
                            .Close()
                            .Dispose()
                        End Try
                    End With
                End If
            Else
                Throw New ApplicationException("No data available in the Credit memos")
            End If
        Next i

    End Sub
    Public Sub UpdateCreditMemoRecords(objCMRet As ICreditMemoRet)
        Dim strSQL As String = ""
        Dim strSQLcol As String = ""
        Dim insertApptSQL As String = ""

        Dim objConnection As New VistaDBConnection(My.Settings.dsTmpFile)
        Dim objCreditMemoCommand As New VistaDBCommand
        Try
            objConnection.Open()
            objCreditMemoCommand.Connection = objConnection

            Dim cmd As VistaDBCommand = objCreditMemoCommand
            strSQL = "Insert into tblCreditMemos ([txnID],[InvCM]"
            ' TxnID is read without a Nothing check and becomes @p0, and the literal 'C' is
            ' written into InvCM for every row this class inserts.
            strSQLcol &= ") values (" & AddParameter(cmd, objCMRet.TxnID.GetValue.ToString) & ",'C'"
            Dim RefNumber As String = If(objCMRet.RefNumber Is Nothing, "", objCMRet.RefNumber.GetValue.ToString)
            If Not (objCMRet.RefNumber Is Nothing) Then
                strSQL &= ",[RefNumber]"
                strSQLcol &= "," & AddParameter(cmd, objCMRet.RefNumber.GetValue.ToString)
            End If
            If Not (objCMRet.EditSequence Is Nothing) Then
                strSQL &= ",[EditSequence]"
                strSQLcol &= "," & AddParameter(cmd, objCMRet.EditSequence.GetValue.ToString)
            End If
            If Not (objCMRet.TimeCreated Is Nothing) Then
                strSQL &= ",[TimeCreated]"
                ' Dates and times are passed as their ToString text, so their stored form follows
                ' the current culture's formatting.
                strSQLcol &= "," & AddParameter(cmd, objCMRet.TimeCreated.GetValue.ToString)
            End If
            If Not (objCMRet.TimeModified Is Nothing) Then
                strSQL &= ",[TimeModified]"
                strSQLcol &= "," & AddParameter(cmd, objCMRet.TimeModified.GetValue.ToString)
            End If
            If Not (objCMRet.CustomerRef Is Nothing) Then
                If Not (objCMRet.CustomerRef.ListID Is Nothing) Then
                    strSQL &= ",[CustomerRefID]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.CustomerRef.ListID.GetValue.ToString)
                End If
                If Not (objCMRet.CustomerRef.FullName Is Nothing) Then
                    strSQL &= ",[CustomerRefName]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.CustomerRef.FullName.GetValue.ToString)
                End If
            End If
            If Not (objCMRet.ClassRef Is Nothing) Then
                If Not (objCMRet.ClassRef.ListID Is Nothing) Then
                    strSQL &= ",[ClassRefId]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.ClassRef.ListID.GetValue.ToString)
                End If
                If Not (objCMRet.ClassRef.FullName Is Nothing) Then
                    strSQL &= ",[ClassRefName]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.ClassRef.FullName.GetValue.ToString)
                End If
            End If
            If Not (objCMRet.ShipDate Is Nothing) Then
                strSQL &= ",[ShipDate]"
                strSQLcol &= "," & AddParameter(cmd, objCMRet.ShipDate.GetValue.ToString)
            End If
            If Not (objCMRet.TxnNumber Is Nothing) Then
                strSQL &= ",[TxnNumber]"
                strSQLcol &= "," & AddParameter(cmd, objCMRet.TxnNumber.GetValue.ToString)
            End If
            If Not (objCMRet.TxnDate Is Nothing) Then
                strSQL &= ",[TxnDate]"
                strSQLcol &= "," & AddParameter(cmd, objCMRet.TxnDate.GetValue.ToString)
            End If
            If Not (objCMRet.PONumber Is Nothing) Then
                strSQL &= ",[PONumber]"
                strSQLcol &= "," & AddParameter(cmd, objCMRet.PONumber.GetValue.ToString)
            End If
            If Not (objCMRet.BillAddress Is Nothing) Then
                If Not (objCMRet.BillAddress.Addr1 Is Nothing) Then
                    strSQL &= ",[BillAddr1]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.BillAddress.Addr1.GetValue.ToString)
                End If
                If Not (objCMRet.BillAddress.Addr2 Is Nothing) Then
                    strSQL &= ",[BillAddr2]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.BillAddress.Addr2.GetValue.ToString)
                End If
                If Not (objCMRet.BillAddress.Addr3 Is Nothing) Then
                    strSQL &= ",[BillAddr3]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.BillAddress.Addr3.GetValue.ToString)
                End If
                If Not (objCMRet.BillAddress.Addr4 Is Nothing) Then
                    strSQL &= ",[BillAddr4]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.BillAddress.Addr4.GetValue.ToString)
                End If
                If Not (objCMRet.BillAddress.Addr5 Is Nothing) Then
                    strSQL &= ",[BillAddr5]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.BillAddress.Addr5.GetValue.ToString)
                End If
                If Not (objCMRet.BillAddress.City Is Nothing) Then
                    strSQL &= ",[BillCity]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.BillAddress.City.GetValue.ToString)
                End If
                If Not (objCMRet.BillAddress.State Is Nothing) Then
                    strSQL &= ",[BillState]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.BillAddress.State.GetValue.ToString)
                End If
                If Not (objCMRet.BillAddress.PostalCode Is Nothing) Then
                    strSQL &= ",[BillPostalCode]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.BillAddress.PostalCode.GetValue.ToString)
                End If
                If Not (objCMRet.BillAddress.Country Is Nothing) Then
                    strSQL &= ",[BillCountry]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.BillAddress.Country.GetValue.ToString)
                End If
            End If
            If Not (objCMRet.ShipAddress Is Nothing) Then
                If Not (objCMRet.ShipAddress.Addr1 Is Nothing) Then
                    strSQL &= ",[ShipAddr1]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.ShipAddress.Addr1.GetValue.ToString)
                End If
                If Not (objCMRet.ShipAddress.Addr2 Is Nothing) Then
                    strSQL &= ",[ShipAddr2]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.ShipAddress.Addr2.GetValue.ToString)
                End If
                If Not (objCMRet.ShipAddress.City Is Nothing) Then
                    strSQL &= ",[ShipCity]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.ShipAddress.City.GetValue.ToString)
                End If
                If Not (objCMRet.ShipAddress.State Is Nothing) Then
                    strSQL &= ",[ShipState]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.ShipAddress.State.GetValue.ToString)
                End If
                If Not (objCMRet.ShipAddress.PostalCode Is Nothing) Then
                    strSQL &= ",[ShipPostalCode]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.ShipAddress.PostalCode.GetValue.ToString)
                End If
                If Not (objCMRet.ShipAddress.Country Is Nothing) Then
                    strSQL &= ",[ShipCountry]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.ShipAddress.Country.GetValue.ToString)
                End If
            End If
            If Not (objCMRet.TermsRef Is Nothing) Then
                If Not (objCMRet.TermsRef.ListID Is Nothing) Then
                    strSQL &= ",[TermsRefId]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.TermsRef.ListID.GetValue.ToString)
                End If
                If Not (objCMRet.TermsRef.FullName Is Nothing) Then
                    strSQL &= ",[TermsRefName]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.TermsRef.FullName.GetValue.ToString)
                End If
            End If


            If Not (objCMRet.SalesRepRef Is Nothing) Then
                If Not (objCMRet.SalesRepRef.ListID Is Nothing) Then
                    strSQL &= ",[SalesRepRefId]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.SalesRepRef.ListID.GetValue.ToString)
                End If
                If Not (objCMRet.SalesRepRef.FullName Is Nothing) Then
                    strSQL &= ",[SalesRepRefName]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.SalesRepRef.FullName.GetValue.ToString)
                End If
            End If

            If Not (objCMRet.ShipMethodRef Is Nothing) Then
                If Not (objCMRet.ShipMethodRef.ListID Is Nothing) Then
                    strSQL &= ",[ShipMethodRefId]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.ShipMethodRef.ListID.GetValue.ToString)
                End If
                If Not (objCMRet.ShipMethodRef.FullName Is Nothing) Then
                    strSQL &= ",[ShipMethodRefName]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.ShipMethodRef.FullName.GetValue.ToString)
                End If
            End If


            If Not (objCMRet.FOB Is Nothing) Then
                strSQL &= ",[FOB]"
                strSQLcol &= "," & AddParameter(cmd, objCMRet.FOB.GetValue.ToString)
            End If
            If Not (objCMRet.Subtotal Is Nothing) Then
                strSQL &= ",[SubTotal]"
                ' Amounts and percentages are passed as the raw GetValue result rather than as
                ' text, leaving the type conversion to the provider.
                strSQLcol &= "," & AddParameter(cmd, objCMRet.Subtotal.GetValue)
            End If
            If Not (objCMRet.SalesTaxPercentage Is Nothing) Then
                strSQL &= ",[SalesTaxPercentage]"
                strSQLcol &= "," & AddParameter(cmd, objCMRet.SalesTaxPercentage.GetValue)
            End If
            If Not (objCMRet.SalesTaxTotal Is Nothing) Then
                strSQL &= ",[SalesTaxTotal]"
                strSQLcol &= "," & AddParameter(cmd, objCMRet.SalesTaxTotal.GetValue)
            End If
            If Not (objCMRet.TotalAmount Is Nothing) Then
                strSQL &= ",[TotalAmount]"
                strSQLcol &= "," & AddParameter(cmd, objCMRet.TotalAmount.GetValue)
            End If
            If Not (objCMRet.CreditRemaining Is Nothing) Then
                strSQL &= ",[CreditRemaining]"
                strSQLcol &= "," & AddParameter(cmd, objCMRet.CreditRemaining.GetValue)
            End If
            If Not (objCMRet.CurrencyRef Is Nothing) Then
                If Not (objCMRet.CurrencyRef.ListID Is Nothing) Then
                    strSQL &= ",[CurrencyRefID]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.CurrencyRef.ListID.GetValue.ToString)
                End If
                If Not (objCMRet.CurrencyRef.FullName Is Nothing) Then
                    strSQL &= ",[CurrencyRefName]"
                    strSQLcol &= "," & AddParameter(cmd, objCMRet.CurrencyRef.FullName.GetValue.ToString)
                End If
            End If
            If Not (objCMRet.IsPending Is Nothing) Then
                strSQL &= ",[IsPending]"
                ' The flags are likewise passed as the values GetValue returns, not as text.
                strSQLcol &= "," & AddParameter(cmd, objCMRet.IsPending.GetValue)
            End If
            If Not (objCMRet.IsToBePrinted Is Nothing) Then
                strSQL &= ",[IsToBePrinted]"
                strSQLcol &= "," & AddParameter(cmd, objCMRet.IsToBePrinted.GetValue)
            End If
            If Not (objCMRet.IsToBeEmailed Is Nothing) Then
                strSQL &= ",[IsToBeEmailed]"
                strSQLcol &= "," & AddParameter(cmd, objCMRet.IsToBeEmailed.GetValue)
            End If


            ' Closes the values list. A memo with only TxnID and RefNumber gives: Insert into
            ' tblCreditMemos ([txnID],[InvCM],[RefNumber]) values (@p0,'C',@p1).
            strSQL = strSQL & strSQLcol & ")"
            Try
                objCreditMemoCommand.CommandText = strSQL

                objCreditMemoCommand.ExecuteNonQuery()
                ' Line rows are written only after the header insert succeeds, on their own
                ' connection, and no transaction spans the two, so a failure in the lines leaves
                ' the header row in place. Exceptions from the lines also pass through the ErrorId
                ' test below.
                Call UpdateCreditMemoLineDetails(objCMRet, objCMRet.TxnID.GetValue.ToString)
            Catch ex As VistaDBException
                ' ErrorId 250 is the one case the code reports as a duplicate memo; it shows a
                ' message box and then raises a plain ApplicationException. Any other VistaDB
                ' error is logged with the SQL text and wrapped with its id and LevelMessage.
                If ex.ErrorId = 250 Then
                    MsgBox("Err in UpdateCreditMemoRecords: Duplicate Credit Memos detected. This indicates you probably are " &
                           "using more than a single quickbooks file.")
                    writeOutToLog(ex, False, "Duplicate Credit Memos detected.")
                    Throw New ApplicationException("Duplicate Credit Memos detected")
                Else
                    writeOutToLog(ex, False, strSQL)
                    Throw New ApplicationException("Err in UpdateCreditMemoRecords: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)
                End If


            End Try
        Catch ex As ApplicationException
            ' ApplicationExceptions raised above pass out unchanged, so they are not wrapped
            ' twice. Anything else, such as a failure opening the connection, is logged and
            ' wrapped with its message and stack trace.
            Throw
        Catch ex As Exception
            writeOutToLog(ex)
            Throw New ApplicationException("Err in UpdateCreditMemoRecords: Credit Memos may be out of sync!" & vbCrLf &
                    ex.Message & vbCrLf & ex.StackTrace, ex)
        Finally
            ' Runs on every path through the Try, including the rethrows, so the per-memo
            ' connection is closed each time.
            objConnection.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one tblCreditMemoDetails row per entry of the memo's ORCreditMemoLineRetList, keyed
    ''' by the given txnId and a LineNbr counted from 1. A memo with no line list inserts nothing.
    ''' One connection and one command serve every row: the connection opens on the first row and
    ''' closes in the Finally.
    ''' </summary>
    Public Sub UpdateCreditMemoLineDetails(objCMRet As ICreditMemoRet, txnId As String)
        'Does nothing else than add the sales transaction invoice line records 
        Dim objOrInvoiceLineRet As IORCreditMemoLineRetList
        objOrInvoiceLineRet = objCMRet.ORCreditMemoLineRetList
        Dim objConnection As New VistaDBConnection(My.Settings.dsTmpFile)
        Dim objCommand As New VistaDBCommand
        Dim strSQL As String = ""
        Dim strSQLCol As String = ""

        Try
            If Not (objOrInvoiceLineRet Is Nothing) Then

                For y As Integer = 0 To objOrInvoiceLineRet.Count - 1

                    Dim objORLineRet As IORCreditMemoLineRet = objOrInvoiceLineRet.GetAt(y)
                    strSQL = ""
                    strSQLCol = ""
                    ' Clearing resets the count that AddParameter uses, so each row's names start
                    ' again at @p0 and the command carries only that row's values.
                    objCommand.Parameters.Clear()

                    Dim currentRecStr As String = y + 1
                    ' LineNbr is the one-based position, written straight into the SQL text rather
                    ' than bound as a parameter: the third entry, y = 2, becomes 3.
                    Dim currentRec As Double = currentRecStr
                    strSQL = "Insert into tblCreditMemoDetails ([txnId],[LineNbr]"
                    strSQLCol = ") values (" & AddParameter(objCommand, txnId) & "," & currentRec

                    ' An entry without a CreditMemoLineRet still gets a row, holding only txnId
                    ' and LineNbr.
                    If Not (objORLineRet.CreditMemoLineRet Is Nothing) Then
                        If Not (objORLineRet.CreditMemoLineRet.TxnLineID Is Nothing) Then
                            strSQL &= ",[TxnLineId]"
                            strSQLCol &= "," & AddParameter(objCommand, objORLineRet.CreditMemoLineRet.TxnLineID.GetValue.ToString)
                        End If

                        If Not (objORLineRet.CreditMemoLineRet.ItemRef Is Nothing) Then
                            If Not (objORLineRet.CreditMemoLineRet.ItemRef.ListID Is Nothing) Then
                                strSQL &= ",[ItemRefID]"
                                strSQLCol &= "," & AddParameter(objCommand, objORLineRet.CreditMemoLineRet.ItemRef.ListID.GetValue.ToString)
                            End If
                            If Not (objORLineRet.CreditMemoLineRet.ItemRef.FullName Is Nothing) Then
                                strSQL &= ",[ItemRefName]"
                                strSQLCol &= "," & AddParameter(objCommand, objORLineRet.CreditMemoLineRet.ItemRef.FullName.GetValue.ToString)
                            End If
                            ' Desc, Quantity and UnitOfMeasure are tested inside the ItemRef
                            ' block, so a line with no ItemRef never writes them, even when they
                            ' are present.
                            If Not (objORLineRet.CreditMemoLineRet.Desc Is Nothing) Then
                                strSQL &= ",[Desc]"
                                strSQLCol &= "," & AddParameter(objCommand, objORLineRet.CreditMemoLineRet.Desc.GetValue.ToString)
                            End If
                            If Not (objORLineRet.CreditMemoLineRet.Quantity Is Nothing) Then
                                strSQL &= ",[Quantity]"
                                strSQLCol &= "," & AddParameter(objCommand, objORLineRet.CreditMemoLineRet.Quantity.GetValue)
                            End If
                            If Not (objORLineRet.CreditMemoLineRet.UnitOfMeasure Is Nothing) Then
                                strSQL &= ",[UnitOfMeasure]"
                                strSQLCol &= "," & AddParameter(objCommand, objORLineRet.CreditMemoLineRet.UnitOfMeasure.GetValue.ToString)
                            End If
                        End If

                        ' Rate is stored only when the line's ORRate holds the Rate member; a line
                        ' priced any other way leaves that column out.
                        If Not (objORLineRet.CreditMemoLineRet.ORRate Is Nothing) Then
                            If Not (objORLineRet.CreditMemoLineRet.ORRate.Rate Is Nothing) Then
                                strSQL &= ",[Rate]"
                                strSQLCol &= "," & AddParameter(objCommand, objORLineRet.CreditMemoLineRet.ORRate.Rate.GetValue)
                            End If
                        End If
                        If Not (objORLineRet.CreditMemoLineRet.ClassRef Is Nothing) Then
                            If Not (objORLineRet.CreditMemoLineRet.ClassRef.ListID Is Nothing) Then
                                strSQL &= ",[ClassRefId]"
                                strSQLCol &= "," & AddParameter(objCommand, objORLineRet.CreditMemoLineRet.ClassRef.ListID.GetValue.ToString)
                            End If
                            If Not (objORLineRet.CreditMemoLineRet.ClassRef.FullName Is Nothing) Then
                                strSQL &= ",[ClassRefName]"
                                strSQLCol &= "," & AddParameter(objCommand, objORLineRet.CreditMemoLineRet.ClassRef.FullName.GetValue.ToString)
                            End If
                        End If
                        If Not (objORLineRet.CreditMemoLineRet.Amount Is Nothing) Then
                            strSQL &= ",[Amount]"
                            strSQLCol &= "," & AddParameter(objCommand, objORLineRet.CreditMemoLineRet.Amount.GetValue)
                        End If
                        If Not (objORLineRet.CreditMemoLineRet.SalesTaxCodeRef Is Nothing) Then
                            If Not (objORLineRet.CreditMemoLineRet.SalesTaxCodeRef.ListID Is Nothing) Then
                                strSQL &= ",[SalesTaxRefId]"
                                strSQLCol &= "," & AddParameter(objCommand, objORLineRet.CreditMemoLineRet.SalesTaxCodeRef.ListID.GetValue.ToString)
                            End If
                            If Not (objORLineRet.CreditMemoLineRet.SalesTaxCodeRef.FullName Is Nothing) Then
                                strSQL &= ",[SalesTaxRefName]"
                                strSQLCol &= "," & AddParameter(objCommand, objORLineRet.CreditMemoLineRet.SalesTaxCodeRef.FullName.GetValue.ToString)
                            End If
                        End If

                    End If
                    strSQL &= strSQLCol & ")"
                    If strSQL <> "" Then
                        Try
                            ' Opened lazily on the first row and reused for every later row of
                            ' this memo.
                            If objConnection.State <> System.Data.ConnectionState.Open Then objConnection.Open()
                            objCommand.Connection = objConnection

                            objCommand.CommandText = strSQL
                            objCommand.ExecuteNonQuery()
                        Catch ex As Exception
                            ' A failed row is logged with its SQL and shown in a message box, then
                            ' rethrown, which stops the loop; rows already inserted for this memo
                            ' stay.
                            writeOutToLog(ex, True, strSQL)
                            MsgBox(strSQL)
                            Throw
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
            ' Logs again with the SQL built so far and rethrows; UpdateCreditMemoRecords then
            ' turns the failure into an ApplicationException or passes one through.
            writeOutToLog(ex, False, strSQL & strSQLCol)
            Throw
        Finally
            objConnection.Close()
        End Try
    End Sub

    Private Function AddParameter(cmd As VistaDBCommand, value As Object) As String
        Dim name As String = "@p" & cmd.Parameters.Count
        cmd.Parameters.AddWithValue(name, value)
        Return name
    End Function

End Class
