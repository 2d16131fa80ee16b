' Loads unpaid invoices from QuickBooks into local VistaDB tables through the QBFC request API,
' one page at a time, while updating a multi-step status form. GetListofOpenInvoices clears
' tblInvoices and tblInvoiceDetails, sends an iterator-based invoice query and passes each
' returned page to ParseInvoiceQueryRq. That method calls UpdateInvoiceRecords for each invoice,
' which inserts the header row and then calls UpdateInvoiceLineDetails for its lines. The caller
' must assign frmCommunicate before the query starts. Cancellation and data-error state live in
' two flags that steps set and callers read through the get/set pairs, and failures are logged and
' rethrown up the chain.
Imports System.Windows.Forms
Imports VistaDB.Provider
Imports System.Data
Imports QBFC13Lib

Public Class QBInvoiceManagement
    Implements IDisposable

    ''' <summary>
    ''' Set by Dispose(Boolean) so that repeated Dispose calls pass through the guard and do nothing
    ''' further.
    ''' </summary>
    Private disposedValue As Boolean
    ''' <summary>
    ''' Taken from the QBFunctions connection in the constructor. The query methods reach the
    ''' session through mQBFunctions.QBConnection instead.
    ''' </summary>
    Private mQBSession As QBSessionManager
    ''' <summary>
    ''' Builds request message sets and checks responses for errors. Every QuickBooks call in this
    ''' class goes through it.
    ''' </summary>
    Private mQBFunctions As QBFunctions
    Private WithEvents dsReadOnlyData As DataSet
    ''' <summary>
    ''' Set by GetListofOpenInvoices or ParseInvoiceQueryRq when the user cancels. Callers read it
    ''' after the load returns to tell an early stop apart from a full load.
    ''' </summary>
    Private IsCanceled As Boolean = False
    ''' <summary>
    ''' Starts True and is cleared by ParseInvoiceQueryRq when any invoice fails. While it is False,
    ''' the parse loop stops at the next invoice it processes.
    ''' </summary>
    Private IsDataOK As Boolean = True
    ''' <summary>
    ''' Read from settings when the object is created. It serves as the page size, so any change
    ''' must happen before GetListofOpenInvoices is called.
    ''' </summary>
    Public iterationNumber As Integer = My.Settings.IterationCount
    ''' <summary>
    ''' Must be assigned by the caller before GetListofOpenInvoices runs, or that method throws. It
    ''' shows the step text, the progress bar, the record counters and the cancel button.
    ''' </summary>
    Public frmCommunicate As frmMultiStepStatus

    ''' <summary>
    ''' Standard dispose pattern. The disposing branch is empty, so the only effect is to mark the
    ''' object disposed.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Lets a caller reset or set the cancel flag, for example to clear it before a second load on
    ''' the same instance.
    ''' </summary>
    Public Sub setIsCanceled(ByVal c As Boolean)
        IsCanceled = c
    End Sub

    Public Function getIsCanceled() As Boolean
        Return IsCanceled
    End Function

    ''' <summary>
    ''' The flag persists across calls, so a caller must set it back to True before starting a new
    ''' load after a failure.
    ''' </summary>
    Public Sub setIsDataOK(ByVal d As Boolean)
        IsDataOK = d
    End Sub

    Public Function getIsDataOK() As Boolean
        Return IsDataOK
    End Function

    ''' <summary>
    ''' The connection and the helper must already be set up on lQBFunctions, because the session is
    ''' read from it here and used for every later request.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions)
        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions
    End Sub

    '****************** INVOICE SECTION ****************************

    Public Sub GetListofOpenInvoices(ByVal strARAccountlistid As String, ByVal strCustomerlistid As String, Optional ByVal strModifiedFromdatetime As String = "", Optional ByVal bIncludeLineitems As Boolean = False)
        'WE NEED TO DO THIS IN ONE ITERATION TO GET THE COUNT OF RECORDS BEFOR WE START THE READ!

        If frmCommunicate Is Nothing Then
            ' Checked before the tables are cleared, so a missing form leaves the existing temp
            ' data untouched.
            Throw New Exception("frmCommunicate was not created before updating list of invoices !")
        End If
        ' Both tables are emptied before any data is read, so a failure or cancel later on leaves
        ' only the pages loaded so far.
        ExecuteSqlinTempDB("Delete from tblInvoices", "default")
        ExecuteSqlinTempDB("Delete from tblInvoiceDetails", "default")

        Dim mymsgRq As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)
        Dim myCustomerQueryRq As IInvoiceQuery = mymsgRq.AppendInvoiceQueryRq
        myCustomerQueryRq.IncludeLineItems.SetValue(bIncludeLineitems)
        ' itStart opens a new iterator on the QuickBooks side. Later pages reuse this same request
        ' object, switched to itContinue with the returned iterator ID.
        myCustomerQueryRq.iterator.SetValue(ENiterator.itStart)

        Dim invoiceFilter As IInvoiceFilter = myCustomerQueryRq.ORInvoiceQuery.InvoiceFilter
        ' iterationNumber caps each page. With 100, an 850-invoice result arrives as nine pages,
        ' with the last one holding 50.
        invoiceFilter.MaxReturned.SetValue(iterationNumber)

        ' Paid invoices are excluded, so only open invoices reach the tables.
        invoiceFilter.PaidStatus.SetValue(ENPaidStatus.psNotPaidOnly)
        ' An empty string means no date filter. A non-empty value goes through DateTime.Parse, so
        ' an unparsable string throws here, after the tables have already been cleared.
        If strModifiedFromdatetime <> "" Then invoiceFilter.ORDateRangeFilter.ModifiedDateRangeFilter.FromModifiedDate.SetValue(DateTime.Parse(strModifiedFromdatetime), False)
        ' An empty account or customer ListID means that filter is not added, so all AR accounts
        ' or customers are included.
        If strARAccountlistid <> "" Then invoiceFilter.AccountFilter.ORAccountFilter.ListIDList.Add(strARAccountlistid)
        If strCustomerlistid <> "" Then invoiceFilter.EntityFilter.OREntityFilter.ListIDList.Add(strCustomerlistid)
        frmCommunicate.UpdateStepstatus("Getting open invoices from QuickBooks for Parameters Entered", "Running...")
        frmCommunicate.lblDataType.Visible = False
        frmCommunicate.lblOF.Visible = False

        ' Sends the first page request. Each loop pass handles the response it holds, then either
        ' fetches the next page or exits.
        Dim myMsgSet As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(mymsgRq)

        ' Running count of invoices already parsed. It is passed to ParseInvoiceQueryRq so the
        ' counter on the form shows a cumulative total rather than the page size.
        Dim iResults As Integer = 0
        ' Runs once per page and ends only through Exit While, an exception, or a Return on
        ' cancel.
        While (True)

            Dim myResponse As IResponse = Nothing

            ' A False result means the helper found a problem and filled myResponse. Only a
            ' nonzero status code is treated as fatal, so a zero code falls through to the paging
            ' check without parsing that page.
            If Not (QBFunctions.CheckQBResponseForErrors(myMsgSet, mQBFunctions.MyQuickBooksCountry, myResponse)) Then
                Dim iCode As Integer = myResponse.StatusCode
                Dim strMessage As String = myResponse.StatusMessage
                Dim strSeverity As String = myResponse.StatusSeverity
                If iCode <> 0 Then
                    ' Any pair of double-quote characters in the message is shown as "<empty>" so
                    ' the error text stays readable in the exception.
                    Throw New Exception("Err in UpdateListofInvocies: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & "StatusCode: " & iCode & vbCrLf & vbCrLf & "StatusMessage: " & strMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & "StatusSeverity: " & strSeverity)
                End If
            Else

                Try
                    ' Only the first response in the set is read, because the request message set
                    ' holds just the one invoice query.
                    Dim tmpResponse As IResponse = myMsgSet.ResponseList.GetAt(0)
                    If tmpResponse.StatusCode = 0 Then
                        ' TryCast gives Nothing if the detail is not an invoice list, and the
                        ' Count on the next line then throws into the Catch below.
                        Dim iobjInvoiceAdd As IInvoiceRetList = TryCast(tmpResponse.Detail, IInvoiceRetList)

                        Dim Iresult As Integer = iobjInvoiceAdd.Count
                        ' Runs only while the label still reads 0. Once the total has been written
                        ' on the first page, later pages skip the setup.
                        If frmCommunicate.lblMaximumRecord.Text = 0 Then
                            'InitializeStatus of formcommunication
                            frmCommunicate.MyProgressBar.Minimum = 0
                            frmCommunicate.CurrentRecordNumber.Text = 0
                            ' The first page has already returned Iresult records, and
                            ' iteratorRemainingCount counts what is still queued, so the total
                            ' is their sum. With 100 returned and 250 remaining, the bar
                            ' runs to 350.
                            frmCommunicate.MyProgressBar.Maximum = tmpResponse.iteratorRemainingCount + Iresult
                            frmCommunicate.lblMaximumRecord.Text = tmpResponse.iteratorRemainingCount + Iresult
                            frmCommunicate.MyProgressBar.Value = 0
                            frmCommunicate.MyProgressBar.Step = 0
                            frmCommunicate.lblDataType.Visible = True
                            frmCommunicate.lblMaximumRecord.Visible = True
                            frmCommunicate.CurrentRecordNumber.Visible = True
                            frmCommunicate.lblOF.Visible = True
                            frmCommunicate.btnCancel.Visible = True
                            frmCommunicate.lblDataType.Text = "Loading Invoice Records..."
                            frmCommunicate.Refresh()
                        End If
                        ' iResults still holds the count from before this page, which lets the
                        ' method compute the counter after the page.
                        ParseInvoiceQueryRq(iobjInvoiceAdd, iResults)
                        ' Cancellation is checked once per page through the status form. Returning
                        ' here ends the load with only the pages parsed so far in the tables.
                        If frmCommunicate.getIsCanceled = True Then
                            setIsCanceled(True)
                            Return
                        End If
                        ' With pages of 100, iResults goes 0, 100, 200, and so on, matching what
                        ' the form shows after each page.
                        iResults += iobjInvoiceAdd.Count
                    End If

                Catch ex As Exception
                    writeOutToLog(ex)
                    Throw
                End Try
            End If

            ' The remaining count comes from the response the error check filled in. Zero means
            ' this was the last page.
            If myResponse.iteratorRemainingCount > 0 Then
                ' Continuation needs the iterator ID from the previous response. The same request
                ' object is re-sent with only the iterator fields changed.
                myCustomerQueryRq.iteratorID.SetValue(myResponse.iteratorID)
                myCustomerQueryRq.iterator.SetValue(ENiterator.itContinue)
                myMsgSet = mQBFunctions.QBConnection.DoRequests(mymsgRq)
            Else
                Exit While
            End If

        End While
        frmCommunicate.UpdateStepstatus("Gettimg open invoices from QuickBooks for Parameters Entered", "Complete")
        myCustomerQueryRq.iterator.SetValue(ENiterator.itStop)

    End Sub

    ''' <summary>
    ''' iCurCnt is the number of invoices handled before this page. Progress is updated only after
    ''' the whole page is inserted, so a failure mid-page leaves the bar at the previous page.
    ''' </summary>
    Private Sub ParseInvoiceQueryRq(ByVal objListofInvoices As IInvoiceRetList, ByVal iCurCnt As Integer)
        Dim frmStatus As New frmStatus

        Try
            ' Each invoice is inserted one at a time through UpdateInvoiceRecords, which opens and
            ' closes its own database connection.
            For y As Integer = 0 To objListofInvoices.Count - 1
                Dim objInvoiceRet As IInvoiceRet
                objInvoiceRet = objListofInvoices.GetAt(y)
                If objInvoiceRet IsNot Nothing Then
                    UpdateInvoiceRecords(objInvoiceRet)
                    ' Stops the page as soon as the data-error flag is cleared, without touching
                    ' the progress bar.
                    If getIsDataOK() = False Then Return
                End If
                ' Lets the UI handle pending messages between inserts so the form stays responsive
                ' and a cancel click can be seen.
                Application.DoEvents()
                If frmStatus.getIsCanceled() Then
                    setIsCanceled(True)
                    Return
                End If

                objInvoiceRet = Nothing

            Next
            ' Setting Step to the page size makes a single PerformStep move the bar by the whole
            ' page, for example from 200 to 300 after a page of 100.
            frmCommunicate.MyProgressBar.Step = objListofInvoices.Count
            frmCommunicate.MyProgressBar.PerformStep()
            ' Shows the cumulative count, for example 200 plus 100 gives 300.
            frmCommunicate.CurrentRecordNumber.Text = iCurCnt + objListofInvoices.Count
            frmCommunicate.Refresh()

        Catch ex As ApplicationException
            ' ApplicationException is what UpdateInvoiceRecords raises for insert failures,
            ' including duplicates. It is logged with the extra flag and still rethrown to the
            ' caller.
            writeOutToLog(ex, True)
            setIsDataOK(False)
            Throw
        Catch ex As Exception
            ' Any other failure also marks the data as bad and is written to the application log
            ' as a warning before being rethrown.
            setIsDataOK(False)
            writeOutToLog(ex)
            My.Application.Log.WriteEntry(ex.Message & vbCrLf & ex.StackTrace, System.Diagnostics.TraceEventType.Warning)
            Throw
        Finally
            ' The status form created at the top is closed and disposed on every exit path,
            ' including Return and exceptions.
            frmStatus.Close()
            frmStatus.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Builds one INSERT for tblInvoices from whichever QBFC fields are present, runs it, then
    ''' inserts the invoice's lines. Column names and values are appended in step, so each optional
    ''' field adds exactly one column and one value, and absent fields leave their columns to the
    ''' table defaults.
    ''' </summary>
    Public Sub UpdateInvoiceRecords(ByVal objInvoiceRet As QBFC13Lib.IInvoiceRet)

        Dim strSQL As String = ""
        Dim strSQLVALUES As String = ""
        Dim tmpCust As ICustomerRef
        ' A new connection is created and opened for every invoice and closed in Finally, so no
        ' connection is held between invoices.
        Dim dsMaindata As New VistaDBConnection(My.Settings.dsTmpFile)
        Dim dCMD As New VistaDBCommand

        Try

            dsMaindata.Open()
            dCMD.Connection = dsMaindata

            ' txnID and InvCM are always written, and InvCM is always 'I' for rows from this
            ' method.
            strSQL = "Insert into tblInvoices ([txnID],[InvCM]"
            ' The values list starts with the closing parenthesis of the column list. Joining the
            ' two strings later then yields "Insert into tblInvoices ([txnID],[InvCM],[RefNumber])
            ' values (<id>,'I',<ref>)" for an invoice with only a RefNumber.
            strSQLVALUES = ") values ('" & ic(objInvoiceRet.TxnID.GetValue.ToString) & "','I'"
            Dim strNum = If(objInvoiceRet.RefNumber Is Nothing, "", objInvoiceRet.RefNumber.GetValue.ToString)

            ' Each QBFC field object is Nothing when QuickBooks did not return it, so every field
            ' is checked before GetValue is called.
            If objInvoiceRet.RefNumber IsNot Nothing Then
                strSQL += ",[RefNumber]"
                strSQLVALUES += ",'" & ic(objInvoiceRet.RefNumber.GetValue.ToString) & "'"
            End If

            If objInvoiceRet.EditSequence IsNot Nothing Then
                strSQL += ",[EditSequence]"
                strSQLVALUES += ",'" & ic(objInvoiceRet.EditSequence.GetValue.ToString) & "'"
            End If

            If objInvoiceRet.TimeCreated IsNot Nothing Then
                strSQL += ",[TimeCreated]"
                strSQLVALUES += ",'" & ic(objInvoiceRet.TimeCreated.GetValue.ToString) & "'"
            End If

            If objInvoiceRet.TimeModified IsNot Nothing Then
                strSQL += ",[TimeModified]"
                strSQLVALUES += ",'" & ic(objInvoiceRet.TimeModified.GetValue.ToString) & "'"
            End If

            If objInvoiceRet.CustomerRef IsNot Nothing Then
                tmpCust = objInvoiceRet.CustomerRef
                If tmpCust.ListID IsNot Nothing Then
                    strSQL += ",[CustomerRefID]"
                    strSQLVALUES += ",'" & ic(tmpCust.ListID.GetValue.ToString) & "'"
                End If

                If tmpCust.FullName IsNot Nothing Then
                    strSQL += ",[CustomerRefName]"
                    strSQLVALUES += ",'" & ic(tmpCust.FullName.GetValue.ToString) & "'"
                End If
            End If

            If objInvoiceRet.ARAccountRef IsNot Nothing Then
                If objInvoiceRet.ARAccountRef.ListID IsNot Nothing Then
                    strSQL += ",[ARAccountListID]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.ARAccountRef.ListID.GetValue.ToString) & "'"
                End If
            End If

            If objInvoiceRet.ClassRef IsNot Nothing Then
                If objInvoiceRet.ClassRef.ListID IsNot Nothing Then
                    strSQL += ",[ClassRefId]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.ClassRef.ListID.GetValue.ToString) & "'"
                End If

                If objInvoiceRet.ClassRef.FullName IsNot Nothing Then
                    strSQL += ",[ClassRefName]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.ClassRef.FullName.GetValue.ToString) & "'"
                End If
            End If

            If objInvoiceRet.ShipDate IsNot Nothing Then
                strSQL += ",[ShipDate]"
                strSQLVALUES += ",'" & ic(objInvoiceRet.ShipDate.GetValue.ToString) & "'"
            End If

            If objInvoiceRet.TxnNumber IsNot Nothing Then
                strSQL += ",[TxnNumber]"
                strSQLVALUES += ",'" & ic(objInvoiceRet.TxnNumber.GetValue.ToString) & "'"
            End If

            If objInvoiceRet.TxnDate IsNot Nothing Then
                strSQL += ",[TxnDate]"
                strSQLVALUES += ",'" & ic(objInvoiceRet.TxnDate.GetValue.ToString) & "'"
            End If

            If objInvoiceRet.PONumber IsNot Nothing Then
                strSQL += ",[PONumber]"
                strSQLVALUES += ",'" & ic(objInvoiceRet.PONumber.GetValue.ToString) & "'"
            End If

            If objInvoiceRet.BillAddress IsNot Nothing Then
                If Not objInvoiceRet.BillAddress.Addr1 Is Nothing Then
                    strSQL += ",[BillAddr1]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.BillAddress.Addr1.GetValue.ToString) & "'"
                End If
                If Not objInvoiceRet.BillAddress.Addr2 Is Nothing Then
                    strSQL += ",[BillAddr2]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.BillAddress.Addr2.GetValue.ToString) & "'"
                End If
                If Not objInvoiceRet.BillAddress.Addr3 Is Nothing Then
                    strSQL += ",[BillAddr3]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.BillAddress.Addr3.GetValue.ToString) & "'"
                End If
                If Not objInvoiceRet.BillAddress.Addr4 Is Nothing Then
                    strSQL += ",[BillAddr4]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.BillAddress.Addr4.GetValue.ToString) & "'"
                End If
                If Not objInvoiceRet.BillAddress.Addr5 Is Nothing Then
                    strSQL += ",[BillAddr5]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.BillAddress.Addr5.GetValue.ToString) & "'"
                End If

                If Not objInvoiceRet.BillAddress.City Is Nothing Then
                    strSQL += ",[BillCity]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.BillAddress.City.GetValue.ToString) & "'"
                End If
                If Not objInvoiceRet.BillAddress.State Is Nothing Then
                    strSQL += ",[BillState]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.BillAddress.State.GetValue.ToString) & "'"
                End If
                If Not objInvoiceRet.BillAddress.PostalCode Is Nothing Then
                    strSQL += ",[BillPostalCode]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.BillAddress.PostalCode.GetValue.ToString) & "'"
                End If
                If Not objInvoiceRet.BillAddress.Country Is Nothing Then
                    strSQL += ",[BillCountry]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.BillAddress.Country.GetValue.ToString) & "'"
                End If

            End If

            If objInvoiceRet.ShipAddress IsNot Nothing Then
                If objInvoiceRet.ShipAddress.Addr1 IsNot Nothing Then
                    strSQL += ",[ShipAddr1]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.ShipAddress.Addr1.GetValue.ToString) & "'"
                End If
                If objInvoiceRet.ShipAddress.Addr2 IsNot Nothing Then
                    strSQL += ",[ShipAddr2]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.ShipAddress.Addr2.GetValue.ToString) & "'"
                End If
                If objInvoiceRet.ShipAddress.City IsNot Nothing Then
                    strSQL += ",[ShipCity]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.ShipAddress.City.GetValue.ToString) & "'"
                End If
                If objInvoiceRet.ShipAddress.State IsNot Nothing Then
                    strSQL += ",[ShipState]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.ShipAddress.State.GetValue.ToString) & "'"
                End If
                If objInvoiceRet.ShipAddress.PostalCode IsNot Nothing Then
                    strSQL += ",[ShipPostalCode]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.ShipAddress.PostalCode.GetValue.ToString) & "'"
                End If
                If objInvoiceRet.ShipAddress.Country IsNot Nothing Then
                    strSQL += ",[ShipCountry]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.ShipAddress.Country.GetValue.ToString) & "'"
                End If
            End If

            If objInvoiceRet.TermsRef IsNot Nothing Then
                If objInvoiceRet.TermsRef.ListID IsNot Nothing Then
                    strSQL += ",[TermsRefId]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.TermsRef.ListID.GetValue.ToString) & "'"
                End If

                If objInvoiceRet.TermsRef.FullName IsNot Nothing Then
                    strSQL += ",[TermsRefName]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.TermsRef.FullName.GetValue.ToString) & "'"
                End If
            End If

            If objInvoiceRet.SalesRepRef IsNot Nothing Then
                If objInvoiceRet.SalesRepRef.ListID IsNot Nothing Then
                    strSQL += ",[SalesRepRefId]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.SalesRepRef.ListID.GetValue.ToString) & "'"
                End If

                If objInvoiceRet.SalesRepRef.FullName IsNot Nothing Then
                    strSQL += ",[SalesRepRefName]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.SalesRepRef.FullName.GetValue.ToString) & "'"
                End If
            End If

            If objInvoiceRet.ShipMethodRef IsNot Nothing Then
                If objInvoiceRet.ShipMethodRef.ListID IsNot Nothing Then
                    strSQL += ",[ShipMethodRefId]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.ShipMethodRef.ListID.GetValue.ToString) & "'"
                End If

                If objInvoiceRet.ShipMethodRef.FullName IsNot Nothing Then
                    strSQL += ",[ShipMethodRefName]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.ShipMethodRef.FullName.GetValue.ToString) & "'"
                End If
            End If

            If objInvoiceRet.FOB IsNot Nothing Then
                strSQL += ",[FOB]"
                strSQLVALUES += ",'" & ic(objInvoiceRet.FOB.GetValue.ToString) & "'"
            End If

            ' Amounts, the tax percentage and the boolean flags below are appended without
            ' surrounding quotes, unlike the text and date fields above.
            If objInvoiceRet.Subtotal IsNot Nothing Then
                strSQL += ",[SubTotal]"
                strSQLVALUES += "," & ic(objInvoiceRet.Subtotal.GetValue.ToString)
            End If

            If objInvoiceRet.SalesTaxPercentage IsNot Nothing Then
                strSQL += ",[SalesTaxPercentage]"
                strSQLVALUES += "," & ic(objInvoiceRet.SalesTaxPercentage.GetValue.ToString)
            End If

            If objInvoiceRet.SalesTaxTotal IsNot Nothing Then
                strSQL += ",[SalesTaxTotal]"
                strSQLVALUES += "," & ic(objInvoiceRet.SalesTaxTotal.GetValue.ToString)
            End If

            If objInvoiceRet.AppliedAmount IsNot Nothing Then
                strSQL += ",[AppliedAmount]"
                strSQLVALUES += "," & ic(objInvoiceRet.AppliedAmount.GetValue.ToString)
            End If

            If objInvoiceRet.BalanceRemaining IsNot Nothing Then
                strSQL += ",[BalanceRemaining]"
                strSQLVALUES += "," & ic(objInvoiceRet.BalanceRemaining.GetValue.ToString)
            End If

            If objInvoiceRet.CurrencyRef IsNot Nothing Then
                If objInvoiceRet.CurrencyRef.ListID IsNot Nothing Then
                    strSQL += ",[CurrencyRefID]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.CurrencyRef.ListID.GetValue.ToString) & "'"
                End If

                If objInvoiceRet.CurrencyRef.FullName IsNot Nothing Then
                    strSQL += ",[CurrencyRefName]"
                    strSQLVALUES += ",'" & ic(objInvoiceRet.CurrencyRef.FullName.GetValue.ToString) & "'"
                End If
            End If

            ' The paid filter on the query means this field normally carries the unpaid value.
            If objInvoiceRet.IsPaid IsNot Nothing Then
                strSQL += ",[isPaid]"
                strSQLVALUES += "," & ic(objInvoiceRet.IsPaid.GetValue.ToString)
            End If


            If objInvoiceRet.IsToBePrinted IsNot Nothing Then
                strSQL += ",[IsToBePrinted]"
                strSQLVALUES += "," & ic(objInvoiceRet.IsToBePrinted.GetValue.ToString)
            End If

            If objInvoiceRet.IsToBeEmailed IsNot Nothing Then
                strSQL += ",[IsToBeEmailed]"
                strSQLVALUES += "," & ic(objInvoiceRet.IsToBeEmailed.GetValue.ToString)
            End If

            ' Closes the values list. The statement is valid only because both lists gained the
            ' same number of entries.
            strSQL = strSQL + strSQLVALUES + ")"
            Try
                dCMD.CommandText = strSQL
                dCMD.ExecuteNonQuery()
                ' Lines are inserted only after the header row succeeds, so a failed header insert
                ' leaves no detail rows for that invoice.
                UpdateInvoiceLineDetails(objInvoiceRet)

            Catch ex As VistaDB.Diagnostic.VistaDBException
                ' VistaDB error 250 is treated here as a duplicate invoice. The user is shown a
                ' message box before the ApplicationException stops the load.
                If ex.ErrorId = 250 Then
                    MsgBox("Err in UpdateInvoiceRecords: Duplicate Invoice detected. This indicates you probably are using more than a single quickbooks file.  To continue, delete ALL of your Invoice mappings and then refresh again")
                    writeOutToLog(ex, False, "Duplicate Invoice detected.")
                    Throw New ApplicationException("Duplicate UpdateInvoiceRecords detected")
                Else
                    ' Other database errors are logged with the failing SQL and wrapped with the
                    ' VistaDB error number.
                    writeOutToLog(ex, False, strSQL)
                    Throw New ApplicationException("Err in UpdateInvoiceRecords: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)
                End If

            End Try

        Catch ex As ApplicationException
            ' ApplicationExceptions raised above, including those from the line-detail insert,
            ' pass through unchanged rather than being wrapped a second time by the general
            ' handler below.
            Throw
        Catch ex As Exception
            writeOutToLog(ex, False, strSQL)
            Throw New ApplicationException("Err in UpdateInvoiceRecords: The update Invoice program failed so the Invoices may be out of sync!" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, ex)

        Finally
            ' Closes the connection on success and on every failure path.
            dsMaindata.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one tblInvoiceDetails row per line of the invoice. Each row is keyed by the
    ''' invoice's txnId, its RefNumber and a line number.
    ''' </summary>
    Public Sub UpdateInvoiceLineDetails(ByVal objInvoiceRet As QBFC13Lib.IInvoiceRet)

        Dim objInvoiceLineRetList As IORInvoiceLineRetList
        objInvoiceLineRetList = objInvoiceRet.ORInvoiceLineRetList
        Dim dsMaindata As New VistaDBConnection(My.Settings.dsTmpFile)
        Dim dCMD As New VistaDBCommand
        Dim strSQL As String = ""
        Dim strSQLVALUES As String = ""
        Dim tmpItem As IInvoiceLineRet

        Try

            ' When the invoice has no line list, for example because line items were not requested
            ' in the query, no detail rows are written.
            If objInvoiceLineRetList IsNot Nothing Then
                For X As Integer = 0 To objInvoiceLineRetList.Count - 1
                    Dim objInvoiceLineRet As IORInvoiceLineRet
                    objInvoiceLineRet = objInvoiceLineRetList.GetAt(X)
                    strSQL = ""
                    strSQLVALUES = ""
                    ' Line numbers are 1-based and follow the order of the returned list, so the
                    ' third line gets LineNbr 3.
                    Dim lineNumber As String = X + 1
                    strSQL = "Insert into tblInvoiceDetails ([txnId],[RefNumber],[LineNbr]"
                    ' RefNumber is written as a SQL NULL when the invoice has none, so the header
                    ' and detail rows can differ on that column.
                    strSQLVALUES = ") values (" & Q(objInvoiceRet.TxnID.GetValue.ToString) & "," & If(objInvoiceRet.RefNumber Is Nothing, "NULL", Q(objInvoiceRet.RefNumber.GetValue.ToString)) & "," & lineNumber
                    ' Only plain invoice lines add detail columns. A list entry of the other kind
                    ' still produces a row holding just txnId, RefNumber and LineNbr.
                    If objInvoiceLineRet.InvoiceLineRet IsNot Nothing Then
                        tmpItem = objInvoiceLineRet.InvoiceLineRet
                        If tmpItem.TxnLineID IsNot Nothing Then
                            strSQL += ",[TxnLineId]"
                            strSQLVALUES += ",'" & ic(tmpItem.TxnLineID.GetValue.ToString) & "'"
                        End If

                        If tmpItem.ItemRef IsNot Nothing Then
                            If tmpItem.ItemRef.ListID IsNot Nothing Then
                                strSQL += ",[ItemRefID]"
                                strSQLVALUES += ",'" & ic(tmpItem.ItemRef.ListID.GetValue.ToString) & "'"
                            End If

                            If tmpItem.ItemRef.FullName IsNot Nothing Then
                                strSQL += ",[ItemRefName]"
                                strSQLVALUES += ",'" & ic(tmpItem.ItemRef.FullName.GetValue.ToString) & "'"
                            End If

                            ' Desc, Quantity and UnitOfMeasure sit inside the ItemRef check, so a
                            ' line without an item reference stores none of them.
                            If tmpItem.Desc IsNot Nothing Then
                                strSQL += ",[Desc]"
                                strSQLVALUES += ",'" & ic(tmpItem.Desc.GetValue.ToString) & "'"
                            End If

                            ' Quantity, Rate and Amount are appended as numeric literals, without
                            ' quotes and without going through ic.
                            If tmpItem.Quantity IsNot Nothing Then
                                strSQL += ",[Quantity]"
                                strSQLVALUES += "," & tmpItem.Quantity.GetValue.ToString
                            End If
                            If tmpItem.UnitOfMeasure IsNot Nothing Then
                                strSQL += ",[UnitOfMeasure]"
                                strSQLVALUES += ",'" & ic(tmpItem.UnitOfMeasure.GetValue.ToString) & "'"
                            End If

                        End If

                        If tmpItem.ORRate IsNot Nothing Then
                            If tmpItem.ORRate.Rate IsNot Nothing Then
                                strSQL += ",[Rate]"
                                strSQLVALUES += "," & tmpItem.ORRate.Rate.GetValue.ToString
                            End If
                        End If

                        If tmpItem.ClassRef IsNot Nothing Then
                            If tmpItem.ClassRef.ListID IsNot Nothing Then
                                strSQL += ",[ClassRefId]"
                                strSQLVALUES += ",'" & ic(tmpItem.ClassRef.ListID.GetValue.ToString) & "'"
                            End If

                            If tmpItem.ClassRef.FullName IsNot Nothing Then
                                strSQL += ",[ClassRefName]"
                                strSQLVALUES += ",'" & ic(tmpItem.ClassRef.FullName.GetValue.ToString) & "'"
                            End If
                        End If

                        If tmpItem.Amount IsNot Nothing Then
                            strSQL += ",[Amount]"
                            strSQLVALUES += "," & tmpItem.Amount.GetValue.ToString
                        End If

                        If tmpItem.SalesTaxCodeRef IsNot Nothing Then
                            If tmpItem.SalesTaxCodeRef.ListID IsNot Nothing Then
                                strSQL += ",[SalesTaxRefId]"
                                strSQLVALUES += ",'" & ic(tmpItem.SalesTaxCodeRef.ListID.GetValue.ToString) & "'"
                            End If

                            If tmpItem.SalesTaxCodeRef.FullName IsNot Nothing Then
                                strSQL += ",[SalesTaxRefName]"
                                strSQLVALUES += ",'" & ic(tmpItem.SalesTaxCodeRef.FullName.GetValue.ToString) & "'"
                            End If

                        End If

                    End If
                    ' strSQL now holds the full statement, columns and values together, which is
                    ' why the log at the bottom gets strSQL joined with strSQLVALUES.
                    strSQL += strSQLVALUES + ")"

                    ' strSQL always holds the INSERT text by this point, so this branch runs for
                    ' every line.
                    If strSQL <> "" Then
                        Try
                            ' The connection is opened and closed once per line, so an invoice
                            ' with five lines opens it five times.
                            dsMaindata.Open()
                            dCMD.Connection = dsMaindata
                            dCMD.CommandText = strSQL
                            dCMD.ExecuteNonQuery()
                        Catch ex As Exception
                            writeOutToLog(ex, True, strSQL)
                            ' Shows the failing statement to the user before the exception is
                            ' rethrown to UpdateInvoiceRecords.
                            MsgBox(strSQL)
                            Throw
                        Finally
                            dsMaindata.Close()
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
            ' Logs again at method level and rethrows. UpdateInvoiceRecords then wraps anything
            ' that is not an ApplicationException.
            writeOutToLog(ex, False, strSQL & strSQLVALUES)

            Throw
        End Try

    End Sub

End Class
